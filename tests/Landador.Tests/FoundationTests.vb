Imports System.IO
Imports Landador.Extensions
Imports Landador.McLog
Imports Landador.Utils

Public Class FoundationTests

    Private Shared Function FileTemp() As String
        ' A fresh path under the temp folder that is not created here. It serves as a folder for
        ' Settings and as a file for ServiceSettings.
        Return Path.Combine(Path.GetTempPath(), "landador-" & System.Guid.NewGuid().ToString("N"))
    End Function

    <Fact>
    Public Sub Settings_SalvatoERipristinato()
        Dim file As String = Path.Combine(FileTemp(), "Impostazioni.xml")
        Dim s As New Landador.Settings(file) With {
            .Language = Landador.Languages.ITALIAN, .Avviato = True, .CaricaUltimaConf = True, .AvviaRidotto = True,
            .SettingsLog = New ImpostazioniLog With {.Trace = False}}
        s.FileRecenti.Add("impianto.mosX")
        s.DateTimeFormat.Index = 2
        ' Save writes into a folder that did not exist before.
        s.Save()

        Dim r = Landador.Settings.Restore(file)
        Assert.Equal(file, r.File)
        Assert.Equal({"impianto.mosX"}, r.FileRecenti)
        Assert.Equal(Landador.Languages.ITALIAN, r.Language)
        Assert.True(r.Avviato AndAlso r.CaricaUltimaConf AndAlso r.AvviaRidotto)
        Assert.Equal(2, r.DateTimeFormat.Index)
        Assert.False(r.SettingsLog.Trace)
    End Sub

    <Fact>
    Public Sub ServiceSettings_FileRovinatoDaValoriPredefiniti()
        Dim file As String = FileTemp()
        ' A truncated XML document: Restore must throw, while RestoreOrEmpty returns defaults
        ' bound to the same file.
        IO.File.WriteAllText(file, "<ServiceSettings><ProjectFile>")
        Assert.ThrowsAny(Of Exception)(Function() Landador.ServiceSettings.Restore(file))
        Dim r = Landador.ServiceSettings.RestoreOrEmpty(file)
        Assert.Equal(file, r.File)
        Assert.True(r.StartAppOnStart)
    End Sub

    <Fact>
    Public Sub FormatWith_RiempieISegnaposto()
        Assert.Equal("Var: T1 - Valore: 5", "Var: {0} - Valore: {1}".FormatWith("T1", 5))
        ' RemoveRight(2) drops the trailing comma and space.
        Assert.Equal("a, b", "a, b, ".RemoveRight(2))
    End Sub

    <Fact>
    Public Sub LinearTransformation_FEInversa()
        ' Maps 0..1000 onto 4..20. F(500) = 4 + 500 × 16 / 1000 = 12, and Finv(8) = (8 - 4) × 1000
        ' / 16 = 250.
        Dim lt As New LinearTransformation(0, 1000, 4, 20)
        Assert.Equal(12.0, lt.F(500), 9)
        Assert.Equal(250.0, lt.Finv(8), 9)
    End Sub

    <Fact>
    Public Sub GetBitSetBit_ByteERegistro()
        Dim b(1) As Byte
        SetBit(b(1), 3, True)
        Assert.Equal(CByte(8), b(1))
        Dim r As Short = 0
        ' Bit 15 of a Short is its sign bit, so setting it gives Short.MinValue (-32768) and
        ' clearing it gives 0 again.
        SetBit(r, 15, True)
        Assert.Equal(Short.MinValue, r)
        Assert.True(GetBit(r, 15))
        SetBit(r, 15, False)
        Assert.Equal(0S, r)
    End Sub

    <Fact>
    Public Sub MisuraConSegno_AndataERitorno()
        ' Esponente con segno nel quarto byte: passa da ToByte/ToSByte e GetBit.
        Dim bytes = Landador.Driver.Converter.SignedMesurementToBytes(-1.5F)
        ' The round trip is compared to 4 decimal places.
        Assert.Equal(-1.5F, Landador.Driver.Converter.BytesToSignedMesurement(bytes, 0), 4)
    End Sub

    <Fact>
    Public Sub Log_ScriveSuFileESulControllo()
        Dim ctl As New LoggerControl()
        Dim log As New Log("Test") With {.LogControl = ctl}
        log.Impostazioni = New ImpostazioniLog With {.Cartella = FileTemp()}
        log.WriteInfo("connesso", True)
        ' With LogAll off, this trace line reaches neither the file nor the control. The same call
        ' after LogAll = True is written.
        log.WriteTrace("nascosta", False)
        log.LogAll = True
        log.WriteTrace("con LogAll", False)
        ' The path is taken before Dispose, and the lines are read only after it.
        Dim file As String = log.File
        log.Dispose()

        Dim righe = IO.File.ReadAllLines(file)
        ' The file holds only the Info entry and the trace written after LogAll. The first ends
        ' with a tab, the level, a tab and the message.
        Assert.Equal(2, righe.Length)
        Assert.EndsWith(vbTab & "Info" & vbTab & "connesso", righe(0))
        Assert.EndsWith("con LogAll", righe(1))
        Assert.Equal(2, ctl.lvLog.Items.Count)
        ' The control gets the same two entries, with the message in SubItems(2).
        Assert.Equal("connesso", ctl.lvLog.Items(0).SubItems(2).Text)
    End Sub

End Class
