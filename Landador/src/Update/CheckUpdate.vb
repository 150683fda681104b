Imports System.Net
Imports Landador.Extensions

Namespace Update
    ''' <summary>
    ''' Controllo degli aggiornamenti: confronta la versione installata con la più recente letta
    ''' dall'indirizzo di aggiornamento delle impostazioni (un file o un indirizzo http).
    ''' </summary>
    Friend Class CheckUpdate

        ''' <summary>
        ''' Result of Verifica; ShowUpdateForm treats any value other than the first two as
        ''' unreachable.
        ''' </summary>
        Friend Enum Esito
            Aggiornamento
            UltimaVersione
            NonRaggiungibile
        End Enum

        Public Shared Sub ShowUpdateForm(ByVal productId As Integer, ByVal owner As IWin32Window)
            ' The configured address is formatted with productId, so each product reads its own
            ' version document.
            Dim indirizzo As String = modMain.LandadorApplication.Setting.UpdateAddress.FormatWith(productId)
            ' Filled by Verifica through ByRef; it stays Nothing if the download fails.
            Dim versione As String = Nothing
            Select Case Verifica(indirizzo, versione)
                Case Esito.Aggiornamento
                    MessageBox.Show(owner, MLS.AggiornamentoDisponibile.FormatWith(versione, AssemblyVersion.Version), MLS.VerificaAggiornamenti, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Case Esito.UltimaVersione
                    MessageBox.Show(owner, MLS.UltimaVersione.FormatWith(AssemblyVersion.Version), MLS.VerificaAggiornamenti, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Case Else
                    MessageBox.Show(owner, MLS.AggiornamentoNonRaggiungibile.FormatWith(indirizzo), MLS.VerificaAggiornamenti, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Select
        End Sub

        ''' <summary>
        ''' Legge la versione più recente (la prima riga del documento all'indirizzo) e la
        ''' confronta con AssemblyVersion.Version.
        ''' </summary>
        Friend Shared Function Verifica(ByVal indirizzo As String, ByRef versioneRecente As String) As Esito
            Dim recente As System.Version = Nothing
            Try
                Using wc As New WebClient()
                    ' WebClient reads both http addresses and file URIs; the first non-empty line,
                    ' trimmed, is the version, and an empty document leaves no element 0, so the
                    ' indexing throws and is caught below.
                    versioneRecente = wc.DownloadString(indirizzo).Split({vbCr, vbLf}, StringSplitOptions.RemoveEmptyEntries)(0).Trim()
                End Using
            Catch ex As Exception
                ' Any download or parsing error maps to NonRaggiungibile.
                Return Esito.NonRaggiungibile
            End Try
            ' A first line that is not a version, such as "v1.2", is reported as unreachable too.
            If Not System.Version.TryParse(versioneRecente, recente) Then Return Esito.NonRaggiungibile
            ' Version compares field by field: 1.10.0 is newer than 1.9.5 because 10 > 9, while a
            ' published "1.2" is older than an installed "1.2.0", since a missing field counts as
            ' -1, so it gives UltimaVersione.
            Return If(recente > System.Version.Parse(AssemblyVersion.Version), Esito.Aggiornamento, Esito.UltimaVersione)
        End Function

    End Class
End Namespace
