Imports System.IO

Namespace Utils

    Public NotInheritable Class FileUtils

        Private Sub New()
        End Sub

        Public Shared Function ReadFromFile(ByVal path As String) As String
            Return File.ReadAllText(path)
        End Function

        ''' <summary>
        ''' Scrive il testo nel file: lo sovrascrive se <paramref name="sovrascrivi"/>, altrimenti
        ''' lo accoda.
        ''' </summary>
        Public Shared Sub WriteToFile(ByVal text As String, ByVal path As String, ByVal sovrascrivi As Boolean)
            If sovrascrivi Then
                File.WriteAllText(path, text)
            Else
                File.AppendAllText(path, text)
            End If
        End Sub

    End Class

End Namespace
