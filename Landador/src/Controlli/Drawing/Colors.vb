Namespace Controlli.Drawing

    Public Class Colors

        ''' <summary>
        ''' Colore scurito della percentuale indicata (0 = uguale, 100 = nero).
        ''' </summary>
        Public Shared Function DarkColor(ByVal c As Color, ByVal amount As Integer) As Color
            Dim f As Double = 1 - Math.Max(0, Math.Min(100, amount)) / 100
            Return Color.FromArgb(c.A, CInt(c.R * f), CInt(c.G * f), CInt(c.B * f))
        End Function

    End Class

End Namespace
