Namespace Utils

    Public NotInheritable Class Debug

        Private Sub New()
        End Sub

        ''' <summary>
        ''' Traccia di debug (solo nelle build Debug).
        ''' </summary>
        Public Shared Sub Write(ByVal text As String)
            System.Diagnostics.Debug.WriteLine(text)
        End Sub

    End Class

End Namespace
