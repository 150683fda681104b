Imports System.IO
Imports System.Windows.Forms
Imports Landador.McLog
Imports Landador.Reg
Imports Landador.Update

''' <summary>
''' Each test drives licensing, the update check or the log settings dialog through its public entry
''' points and checks only the visible outcome. Tests that write the shared registration file put
''' back its earlier content afterwards.
''' </summary>
Public Class LicenceTests

    <Fact>
    Public Async Function Licenza_RifiutaLaRegistrazioneEIlDatabaseSiFermaDopoLaTolleranza() As Task
        Dim app = Applicazione.Pronta()
        Dim file As String = License.FileRegistrazione
        ' Keeps the registration file's earlier bytes, or Nothing when the file is absent, so the
        ' Finally block can either restore it or delete the file this test created.
        Dim prima() As Byte = If(IO.File.Exists(file), IO.File.ReadAllBytes(file), Nothing)
        Try
            ' Saves a registration built from the assembly GUID, this machine's installation code
            ' and its name, together with a code the test expects to be refused.
            Call New ApplicationInfo(Landador.AssemblyVersion.GUID, License.CodiceInstallazione, "ABCD-EFGH-1234-WXYZ", Environment.MachineName).Save(file)
            ' The check reads the file just saved: the asserts show the code is loaded into Info
            ' while Option3LicenseIsOK stays False.
            Await app.License.CheckIfLicenseIsValid()
            Assert.Equal("ABCD-EFGH-1234-WXYZ", app.License.Info.RegistrationCode)
            Assert.False(app.License.Option3LicenseIsOK)
            app.License.Registra("QWER-TYUI-0000")
            Assert.False(app.License.Option3LicenseIsOK)

            Dim prj As New Landador.Database.Driver.DatabaseProject
            ' Calls the database licence check 101 times on one DatabaseProject. The asserts
            ' require the first 100 calls to pass and the 101st to fail, so the tolerance is
            ' counted per call on that instance.
            Dim esiti = Enumerable.Range(1, 101).Select(Function(i) prj.IsLicenzaDatabaseOK()).ToList()
            Assert.True(esiti.Take(100).All(Function(b) b))
            Assert.False(esiti(100))
        Finally
            ' Restores the earlier registration, or deletes the file when none existed, so later
            ' tests see the machine as before.
            If prima Is Nothing Then IO.File.Delete(file) Else IO.File.WriteAllBytes(file, prima)
        End Try
    End Function

    <Fact>
    Public Sub Licenza_SenzaRegistrazioneZeroPuntiLicenziati()
        Dim app = Applicazione.Pronta()
        ' With no registration, UpdateVariableTags must leave the licensed tag count at 0.
        app.UpdateVariableTags()
        Assert.False(app.License.Option3LicenseIsOK)
        Assert.Equal(0, app.VariableLicenseTags.Value)
    End Sub

    <Fact>
    Public Sub CodiceInstallazione_SiDecodificaConBase32()
        Dim codice As String = License.CodiceInstallazione
        Dim ic As New InstallationCode(codice)
        Assert.Equal(Landador.AssemblyVersion.GUID.Substring(0, 8), ic.ApplicationID)
        Assert.Equal(8, ic.HardwareID.Length)
        Assert.Equal(3, ic.MajorVersion)
        Assert.Equal(36, ic.MinorVersion)
        ' Il seme casuale cambia il testo, non il contenuto.
        Assert.True(ic = New InstallationCode(License.CodiceInstallazione))

        ' Replaces the last character with one that surely differs ("A" when it ends in "0",
        ' otherwise "0"). The decoder must then reject the whole code, giving -1 for both versions
        ' and an empty ApplicationID.
        Dim rovinato As New InstallationCode(codice.Substring(0, codice.Length - 1) & If(codice.EndsWith("0"), "A", "0"))
        Assert.Equal(-1, rovinato.MajorVersion)
        Assert.Equal(-1, rovinato.MinorVersion)
        Assert.Equal(String.Empty, rovinato.ApplicationID)
    End Sub

    <Fact>
    Public Sub Aggiornamenti_NuovaStessaONonRaggiungibile()
        ' A GUID in the name gives each run its own temporary file.
        Dim file As String = Path.Combine(Path.GetTempPath(), "landador-" & System.Guid.NewGuid().ToString("N") & ".txt")
        Dim versione As String = Nothing
        Try
            ' The first line is read as the version. "99.1" is above the running version, so
            ' Verifica reports an update and returns the text through the ByRef versione.
            IO.File.WriteAllText(file, "99.1" & vbLf & "note")
            Assert.Equal(CheckUpdate.Esito.Aggiornamento, CheckUpdate.Verifica(file, versione))
            Assert.Equal("99.1", versione)
            ' A file holding exactly the running version gives UltimaVersione.
            IO.File.WriteAllText(file, Landador.AssemblyVersion.Version)
            Assert.Equal(CheckUpdate.Esito.UltimaVersione, CheckUpdate.Verifica(file, versione))
        Finally
            IO.File.Delete(file)
        End Try
        ' Nothing listens on port 1 of the loopback address. The connection failure must come back
        ' as NonRaggiungibile, not as an exception.
        Assert.Equal(CheckUpdate.Esito.NonRaggiungibile, CheckUpdate.Verifica("http://127.0.0.1:1/landador/34.txt", versione))
    End Sub

    <Fact>
    Public Sub OpzioniDebug_OKCambiaLeImpostazioniDelLog()
        ' ShowSettingForm is modal and blocks this thread. The WinForms Timer's Tick is still
        ' delivered by the dialog's own message loop, so every 100 ms the handler looks for the
        ' dialog by its title and acts as the user.
        Using lg As New Log("LicenceTests"), t As New Timer With {.Interval = 100}
            AddHandler t.Tick,
                Sub()
                    Dim frm As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.Text = Landador.MLS.OpzioniDebug)
                    If frm Is Nothing Then Exit Sub
                    ' Stopping first keeps a later tick from acting on the same dialog again.
                    t.Stop()
                    Dim chk = frm.Controls.OfType(Of FlowLayoutPanel)().SelectMany(Function(p) p.Controls.OfType(Of CheckBox)())
                    ' Only the trace box is cleared. The asserts after the dialog closes check
                    ' that trace alone changed while info and data stay on.
                    chk.First(Function(c) c.Text = Landador.MLS.LogTrace).Checked = False
                    CType(frm.AcceptButton, Button).PerformClick()
                End Sub
            t.Start()
            Assert.Equal(DialogResult.OK, lg.ShowSettingForm(Nothing, Nothing, True, True, True, True, True, True, String.Empty))
            Assert.False(lg.Impostazioni.Trace)
            Assert.True(lg.Impostazioni.Info)
            Assert.True(lg.Impostazioni.Dati)
        End Using
    End Sub

End Class
