Imports System.IO

Namespace Configurazione

    ''' <summary>
    ''' Guida in HTML: apre un argomento della cartella della lingua corrente nel browser di
    ''' sistema.
    ''' </summary>
    Public Class HTMLHelp

        Private mCartella As String

        Public Sub New(ByVal cartella As String)
            mCartella = cartella
        End Sub

        ''' <summary>
        ''' Cartella dei file della guida nella lingua corrente.
        ''' </summary>
        Public Property Cartella As String
            Get
                Return mCartella
            End Get
            Set(value As String)
                mCartella = value
            End Set
        End Property

        ''' <summary>
        ''' Apre l'argomento (percorso relativo, anche con "\"); False se il file non c'è o non
        ''' si apre.
        ''' </summary>
        Public Function VisualizzaTopic(ByVal topic As String, ByVal owner As IWin32Window) As Boolean
            Dim file As String = Path.Combine(mCartella, topic.Replace("\"c, Path.DirectorySeparatorChar))
            If Not IO.File.Exists(file) Then Return False
            Try
                If Environment.OSVersion.Platform = PlatformID.Unix Then
                    Process.Start("xdg-open", """" & file & """")
                Else
                    Process.Start(file)
                End If
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

    End Class

End Namespace
