Imports System.Globalization
Imports System.Text.RegularExpressions
Imports Landador.RegularExpressions

Namespace Controlli

    ''' <summary>
    ''' TextBox validato da un'espressione regolare e, se impostati MinValue/MaxValue, da un range numerico.
    ''' </summary>
    Public Class RegExTextBox2
        Inherits TextBox

#Region " Variabili private "
        Private mPattern As String = String.Empty
        Private mRegExType As RegExp.Patterns
        Private mRegExMsgType As RegExp.Patterns
        Private mMinValue As String = String.Empty
        Private mMaxValue As String = String.Empty
#End Region

#Region " Proprietà "
        Public Property Pattern As String
            Get
                Return mPattern
            End Get
            Set(ByVal value As String)
                mPattern = If(value, String.Empty)
            End Set
        End Property

        ''' <summary>
        ''' Tipo di espressione: imposta il Pattern corrispondente.
        ''' </summary>
        Public Property RegExType As RegExp.Patterns
            Get
                Return mRegExType
            End Get
            Set(ByVal value As RegExp.Patterns)
                mRegExType = value
                mPattern = RegExp.GetPattern(value)
            End Set
        End Property

        ''' <summary>
        ''' Tipo del messaggio restituito da GetErrorMessage.
        ''' </summary>
        Public Property RegExMsgType As RegExp.Patterns
            Get
                Return mRegExMsgType
            End Get
            Set(ByVal value As RegExp.Patterns)
                mRegExMsgType = value
            End Set
        End Property

        ''' <summary>
        ''' Valore minimo (numero nella cultura corrente); vuoto = nessun limite.
        ''' </summary>
        Public Property MinValue As String
            Get
                Return mMinValue
            End Get
            Set(ByVal value As String)
                mMinValue = If(value, String.Empty)
            End Set
        End Property

        ''' <summary>
        ''' Valore massimo (numero nella cultura corrente); vuoto = nessun limite.
        ''' </summary>
        Public Property MaxValue As String
            Get
                Return mMaxValue
            End Get
            Set(ByVal value As String)
                mMaxValue = If(value, String.Empty)
            End Set
        End Property

        ''' <summary>
        ''' Il testo soddisfa il pattern e, se impostato, il range MinValue..MaxValue.
        ''' </summary>
        Public ReadOnly Property IsValid As Boolean
            Get
                Return matchPattern() AndAlso inRange()
            End Get
        End Property
#End Region

#Region " Messaggio di errore "
        Public Function GetErrorMessage() As String
            If matchPattern() AndAlso Not inRange() Then
                If CultureInfo.CurrentUICulture.TwoLetterISOLanguageName = "en" Then
                    Return String.Format("The value must lie between {0} and {1}.", mMinValue, mMaxValue)
                End If
                Return String.Format("Il valore deve essere compreso tra {0} e {1}.", mMinValue, mMaxValue)
            End If
            Return RegExp.GetErrorMessage(mRegExMsgType)
        End Function
#End Region

#Region " Validazione "
        Private Function matchPattern() As Boolean
            Return Regex.IsMatch(Text, mPattern)
        End Function

        Private Function inRange() As Boolean
            If mMinValue.Length = 0 AndAlso mMaxValue.Length = 0 Then Return True
            Dim v, limite As Double
            If Not Double.TryParse(Text, NumberStyles.Float, CultureInfo.CurrentCulture, v) Then Return False
            ' Un limite che non si legge come Double (es. Double.MaxValue arrotondato) non limita.
            If Double.TryParse(mMinValue, NumberStyles.Float, CultureInfo.CurrentCulture, limite) AndAlso v < limite Then Return False
            If Double.TryParse(mMaxValue, NumberStyles.Float, CultureInfo.CurrentCulture, limite) AndAlso v > limite Then Return False
            Return True
        End Function
#End Region

    End Class

End Namespace
