Namespace Utils

    ''' <summary>
    ''' Retta per i punti (x1, y1) e (x2, y2): F da grezzo a scalato, Finv il contrario.
    ''' </summary>
    Public Class LinearTransformation

        Private ReadOnly mM As Double
        Private ReadOnly mQ As Double

        Public Sub New(ByVal x1 As Double, ByVal x2 As Double, ByVal y1 As Double, ByVal y2 As Double)
            mM = (y2 - y1) / (x2 - x1)
            mQ = y1 - mM * x1
        End Sub

        Public Function F(ByVal x As Double) As Double
            Return mM * x + mQ
        End Function

        Public Function Finv(ByVal y As Double) As Double
            Return (y - mQ) / mM
        End Function

    End Class

End Namespace
