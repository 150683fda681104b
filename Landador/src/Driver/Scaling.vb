Imports System.Xml.Serialization
Imports Landador.Utils
Namespace Driver
Public Class Scaling
    Private mParent As Variabile

    ''' <summary>
    ''' Until a bound setter runs, conversions use the 0..1000 to 0..1000 bounds below.
    ''' </summary>
    Private mLT As New LinearTransformation(0, 1000, 0, 1000)

    Private mEnabled As Boolean
    Private mRowHigh As Double = 1000
    Private mRowLow As Double = 0
    Private mScaledHigh As Double = 1000
    Private mScaledLow As Double = 0

    Public Property ScaledLow As Double
        Get
            Return mScaledLow
        End Get
        Set(value As Double)
            mScaledLow = value
            setLT()
        End Set
    End Property

    Public Property ScaledHigh As Double
        Get
            Return mScaledHigh
        End Get
        Set(value As Double)
            mScaledHigh = value
            setLT()
        End Set
    End Property

    Public Property RowLow As Double
        Get
            Return mRowLow
        End Get
        Set(value As Double)
            mRowLow = value
            setLT()
        End Set
    End Property

    Public Property RowHigh As Double
        Get
            Return mRowHigh
        End Get
        Set(value As Double)
            mRowHigh = value
            setLT()
        End Set
    End Property

    ''' <summary>
    ''' Changing Enabled does not rebuild the transformation.
    ''' </summary>
    Public Property Enabled As Boolean
        Get
            Return mEnabled
        End Get
        Set(value As Boolean)
            mEnabled = value
        End Set
    End Property

    ''' <summary>
    ''' Not serialized. After loading, Parent must be assigned before a conversion runs with Enabled
    ''' set, since the IsScalable check reads it.
    ''' </summary>
    <XmlIgnore>
    Public Property Parent As Variabile
        Get
            Return mParent
        End Get
        Set(value As Variabile)
            mParent = value
        End Set
    End Property
    ''' <summary>
    ''' Imposta il parametro LT (Linear Trasformation) solo se i valori di scaling esterno e
    ''' interno sono differenti. In caso contrario quando si assegna il primo valore a una delle
    ''' proprietà LowRow, LowScaled, High Row o HighScaled viene istanziato automaticamente LT
    ''' dato che l'altro valore non è ancora stato assegnato
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub setLT()
        ' A zero-width range on either side keeps the previous transformation. Setting one bound
        ' equal to its pair changes nothing until they differ again.
        If (mRowLow = mRowHigh) OrElse (mScaledLow = mScaledHigh) Then Exit Sub

        mLT = New LinearTransformation(mRowLow, mRowHigh, mScaledLow, mScaledHigh)
    End Sub


    Private Sub New()
    End Sub

    Public Sub New(variable As Variabile)
        mParent = variable
    End Sub

    Public Function GetScaledValue(value As Object) As Object

        ' When disabled or not scalable, the input object is returned unchanged. Otherwise a
        ' non-numeric value fails CDbl, and the result is a Double.
        If Not mEnabled OrElse Not mParent.IsScalable Then Return value

        Return mLT.F(CDbl(value))
    End Function

    Public Function GetRowValue(value As Object) As Object

        If Not mEnabled OrElse Not mParent.IsScalable Then Return value

        ' Inverse of GetScaledValue under the same bounds.
        Return mLT.Finv(CDbl(value))

    End Function
End Class
End Namespace
