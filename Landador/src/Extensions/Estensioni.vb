Imports System.Runtime.CompilerServices

Namespace Extensions

    ''' <summary>
    ''' Metodi di estensione usati in tutto il programma.
    ''' </summary>
    Public Module Estensioni

#Region " String "
        <Extension>
        Public Function FormatWith(ByVal s As String, ByVal ParamArray args() As Object) As String
            Return String.Format(s, args)
        End Function

        <Extension>
        Public Function IsEmptyOrWhiteSpace(ByVal s As String) As Boolean
            Return String.IsNullOrWhiteSpace(s)
        End Function

        <Extension>
        Public Function IsNotEmptyOrWhiteSpace(ByVal s As String) As Boolean
            Return Not String.IsNullOrWhiteSpace(s)
        End Function

        ''' <summary>
        ''' Toglie gli ultimi <paramref name="count"/> caratteri (es. il separatore finale).
        ''' </summary>
        <Extension>
        Public Function RemoveRight(ByVal s As String, ByVal count As Integer) As String
            If count >= s.Length Then Return String.Empty
            Return s.Substring(0, s.Length - count)
        End Function
#End Region

#Region " Byte / SByte "
        ''' <summary>
        ''' Reinterpreta i bit del byte come valore con segno (&amp;HFF diventa -1).
        ''' </summary>
        <Extension>
        Public Function ToSByte(ByVal b As Byte) As SByte
            Return CSByte(If(b > 127, CInt(b) - 256, CInt(b)))
        End Function

        ''' <summary>
        ''' Reinterpreta i bit del valore con segno come byte (-5 diventa 251).
        ''' </summary>
        <Extension>
        Public Function ToByte(ByVal s As SByte) As Byte
            Return CByte(If(s < 0, CInt(s) + 256, CInt(s)))
        End Function
#End Region

#Region " NumericUpDown "
        ''' <summary>
        ''' Imposta il valore riportandolo entro Minimum..Maximum.
        ''' </summary>
        <Extension>
        Public Sub SetValue(ByVal ctl As NumericUpDown, ByVal value As Decimal)
            ctl.Value = Math.Min(Math.Max(value, ctl.Minimum), ctl.Maximum)
        End Sub

        ''' <summary>
        ''' Imposta i limiti del controllo e li aggiunge al suo tooltip.
        ''' </summary>
        <Extension>
        Public Sub AddMinMaxToToolTip(ByVal ctl As NumericUpDown, ByVal tt As ToolTip, ByVal min As Decimal, ByVal max As Decimal)
            ctl.Maximum = max
            ctl.Minimum = min
            Dim testo As String = tt.GetToolTip(ctl)
            tt.SetToolTip(ctl, If(testo.Length > 0, testo & " ", "") & "[{0} - {1}]".FormatWith(min, max))
        End Sub
#End Region

    End Module

End Namespace
