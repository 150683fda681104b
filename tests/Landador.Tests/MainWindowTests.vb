Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection
Imports System.Windows.Forms
Imports C1.Win.C1FlexGrid
Imports Landador
Imports Landador.Finestre

''' <summary>
''' La finestra principale come la apre il programma (Init nell'evento Startup, poi la form di
''' LandadorApplication), comandata dai suoi menu; impostazioni in una cartella dati temporanea.
''' </summary>
Public Class MainWindowTests
    Implements IDisposable

    ''' <summary>
    ''' Shared, so one simulated Modbus TCP device serves every test in the class. It is started
    ''' once, when the field is first initialised.
    ''' </summary>
    Private Shared ReadOnly mPorta As Integer = avviaDispositivo()
    ''' <summary>
    ''' Each test instance gets its own new folder under the temp path. Dispose deletes it.
    ''' </summary>
    Private ReadOnly mCartella As String = Path.Combine(Path.GetTempPath(), "landador-mw-" & System.Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' Read before the constructor changes the variables, so Dispose can put the original values
    ''' back, including Nothing when they were unset.
    ''' </summary>
    Private ReadOnly mXdg As String() = {Environment.GetEnvironmentVariable("XDG_CONFIG_HOME"), Environment.GetEnvironmentVariable("XDG_DESKTOP_DIR")}
    ''' <summary>
    ''' The application object is shared across the process. avvia resets the state a new process
    ''' would start with before each Init.
    ''' </summary>
    Private ReadOnly mApp As LandadorApplication = modMain.LandadorApplication
    ''' <summary>
    ''' Filled by avvia and read back by chiudi.
    ''' </summary>
    Private mCulture As Globalization.CultureInfo()

    Public Sub New()
        ' Pointing XDG_CONFIG_HOME at this folder sends the settings the application writes into
        ' it, so they disappear with the folder.
        Directory.CreateDirectory(mCartella)
        ' Anche la cartella da cui partono i dialoghi dei file (Desktop) deve esistere.
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", mCartella)
        Environment.SetEnvironmentVariable("XDG_DESKTOP_DIR", mCartella)
    End Sub

    ''' <summary>
    ''' Restores the two environment variables, then deletes the folder recursively with every
    ''' settings and project file the test wrote.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", mXdg(0))
        Environment.SetEnvironmentVariable("XDG_DESKTOP_DIR", mXdg(1))
        Directory.Delete(mCartella, True)
    End Sub

#Region "Aiuti"
    ''' <summary>
    ''' Binding a listener to port 0 makes the OS pick a free port. The port is read and released,
    ''' then the device is started on it with holding register 100 preset to 1234, the value
    ''' StartStop_ValoriStatoEContatoriDalDispositivo expects to read.
    ''' </summary>
    Private Shared Function avviaDispositivo() As Integer
        Dim l As New TcpListener(IPAddress.Loopback, 0)
        l.Start()
        avviaDispositivo = CType(l.LocalEndpoint, IPEndPoint).Port
        l.Stop()
        ModbusDevice.ModbusDevice.Start({$"tcp={avviaDispositivo}", "hr:100=1234"})
    End Function

    ''' <summary>Come My.MyApp: Init nell'evento Startup, poi la form principale.</summary>
    Private Function avvia() As frmMain
        ' Un processo nuovo parte con il progetto non modificato e il driver fermo.
        mApp.Modificato = False
        mApp.DriverAvviato = False
        ' Init and the language menus change the thread cultures. They are saved here so chiudi
        ' can restore them.
        mCulture = {Threading.Thread.CurrentThread.CurrentCulture, Threading.Thread.CurrentThread.CurrentUICulture}
        mApp.Init(True, True)
        Dim f As frmMain = LandadorApplication.FormMain
        f.Show()
        ' Lets the messages queued by Show be handled before the test inspects the form.
        Application.DoEvents()
        Return f
    End Function

    ''' <summary>File › Esci, poi Shutdown (Logger.Dispose) come fa My.MyApp.</summary>
    Private Sub chiudi(f As frmMain)
        ' The guard skips the click when a test has already closed the form, for example through
        ' the tray's Esci.
        If Not f.IsDisposed Then f.msFileEsci.PerformClick()
        Application.DoEvents()
        LandadorApplication.Logger.Dispose()
        ' La lingua scelta dalla finestra non passa ai test che seguono.
        Threading.Thread.CurrentThread.CurrentCulture = mCulture(0)
        Threading.Thread.CurrentThread.CurrentUICulture = mCulture(1)
        ' With Culture set to Nothing, the resource classes go back to the thread's UI culture.
        ' UpdateLanguage then refreshes the database module's texts, so a language picked in one
        ' test does not carry over.
        Risorse.TestiCommon.Culture = Nothing
        Risorse.TestiComuni.Culture = Nothing
        Risorse.OPCError.Culture = Nothing
        Database.modMain.UpdateLanguage()
    End Sub

    ''' <summary>
    ''' Polls the condition for up to 5 seconds and pumps messages between polls, so UI timers and
    ''' queued updates can progress. It returns a final evaluation, so a timeout fails the caller's
    ''' assert. NuovoValore also uses it as a pumped pause.
    ''' </summary>
    Private Shared Function attendi(condizione As Func(Of Boolean)) As Boolean
        Dim limite = Now.AddSeconds(5)
        Do Until condizione() OrElse Now > limite
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
        Return condizione()
    End Function

    ''' <summary>Risponde al prossimo dialogo modale (file o messaggio) come l'utente.</summary>
    Private Shared Sub rispondi(azione As Action(Of Form))
        ' Arm it before the click that opens the dialog, because PerformClick blocks until the
        ' dialog closes. The dialog's message loop delivers Tick. The timer is disposed before
        ' azione runs, so only the first modal form found gets an answer.
        Dim t As New Timer With {.Interval = 100}
        AddHandler t.Tick, Sub()
                               Dim modale = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(x) x.Modal)
                               If modale Is Nothing Then Return
                               t.Dispose()
                               azione(modale)
                           End Sub
        t.Start()
    End Sub

    Private Shared Sub scegliFile(file As String)
        rispondi(Sub(d)
                     ' Types the path into the first editable combo box of the file dialog and
                     ' presses its accept button, as the user would.
                     d.Controls.OfType(Of ComboBox).First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = file
                     CType(d.AcceptButton, Button).PerformClick()
                 End Sub)
    End Sub

    ''' <summary>
    ''' The project has one TCP connection to the simulated device on mPorta and one active device
    ''' at address 1, refreshed every 100 ms. It holds three active variables at address 101 that
    ''' differ only in Tipo and TipoDati. Their order Registro, Bobina, Contatore is what the
    ''' sorting test expects before any click.
    ''' </summary>
    Private Function scriviProgetto(nome As String) As String
        Dim p As New Driver.Project
        Dim c As New Driver.Connessione With {.Name = "Conn1", .TipoConnessione = Driver.TipiConnessione.ConnTCP, .HostRemoto = "127.0.0.1", .PortaRemota = mPorta}
        p.Connessioni.Add(c)
        Dim d As New Driver.Dispositivo With {.Name = "Disp1", .Indirizzo = 1, .Attivo = True, .EnableRefreshTime = True, .RefreshTime = 100}
        c.Dispositivi.Add(d)
        For Each v In {("Registro", 4, 2), ("Bobina", 0, 0), ("Contatore", 3, 2)}
            d.Variabili.Add(New Driver.Variabile With {.Name = v.Item1, .Tipo = v.Item2, .Indirizzo = 101, .TipoDati = v.Item3, .Attivo = True})
        Next
        Dim file = Path.Combine(mCartella, nome)
        p.Save(file)
        Return file
    End Function

    ''' <summary>File › Apri sul progetto di prova, poi il dispositivo selezionato nell'albero.</summary>
    Private Function apri(f As frmMain, file As String) As Driver.Dispositivo
        ' The answer is armed before the click, since File › Apri waits on the modal dialog.
        scegliFile(file)
        f.msFileApri.PerformClick()
        ' In a project written by scriviProgetto, the first node is Conn1 and its first child is
        ' Disp1.
        Dim nodo = CType(f.TV.Nodes(0).Nodes(0), NodoDispositivo)
        f.TV.SelectedNode = nodo
        ' With the variables tab shown, the grid lists the selected device's variables. DoEvents
        ' lets it refresh before the caller reads the grid.
        f.TabControl.SelectedTab = f.tpVariabili
        Application.DoEvents()
        Return nodo.Dispositivo
    End Function

    Private Shared Function griglia(f As frmMain) As C1FlexGrid
        ' The grid is looked up by control name inside the tab page.
        Return CType(f.tpVariabili.Controls("grdVariabili"), C1FlexGrid)
    End Function
#End Region

    <Fact>
    Public Sub Avvio_FinestraConAlberoSchedeMenuEBarre()
        Dim f = avvia()
        Try
            Assert.True(f.Visible)
            Assert.Equal({"tpConnessioni", "tpDispositivi", "tpVariabili", "tpComandi", "tpLog"}, f.TabControl.TabPages.Cast(Of TabPage).Select(Function(t) t.Name))
            ' Only Available items are compared, so menu entries hidden on a fresh start are left
            ' out.
            Assert.Equal({"msFile", "msEdit", "msAdd", "msStrumenti", "msStart", "msAiuto"},
                         f.mnuStrip.Items.Cast(Of ToolStripItem).Where(Function(i) i.Available).Select(Function(i) i.Name))
            ' On a fresh start the driver is stopped, so only Start is enabled.
            Assert.True(f.tsStart.Enabled AndAlso Not f.tsStop.Enabled)
            Assert.Equal(Configurazione.App.VersioneFormattata, f.slVer.Text)
            Assert.Same(f.ctlLogger, LandadorApplication.Logger.LogControl)
            Assert.Equal(0, f.TV.Nodes.Count)
            Assert.Equal(0, mApp.Progetto.Connessioni.Count)
        Finally
            chiudi(f)
        End Try
    End Sub

    <Fact>
    Public Sub Preferenze_RestanoFraUnAvvioELAltro()
        ' The first run opens a project, turns on three options and widens a column, then closes
        ' so these choices are saved. The second run must bring them all back from the settings.
        Dim file = scriviProgetto("pref.mosX")
        Dim f = avvia()
        apri(f, file)
        f.msStrumentiAvvio.PerformClick()
        f.msStrumentiRidotto.PerformClick()
        f.msStrumentiTopMost.PerformClick()
        f.grdConnessioni.Cols(1).Width = 177
        chiudi(f)

        f = avvia()
        Try
            Assert.True(f.msStrumentiAvvio.Checked AndAlso f.msStrumentiUltimoProgetto.Checked AndAlso f.msStrumentiRidotto.Checked)
            Assert.True(f.TopMost)
            Assert.Equal(file, mApp.Progetto.File)
            ' Starting with the last project loads it and starts the driver on its own. The
            ' reduced option keeps the window hidden until the tray's show command is used.
            Assert.True(mApp.DriverAvviato)
            Assert.False(f.Visible)
            f.cmNiVisualizza.PerformClick()
            Assert.Equal(177, f.grdConnessioni.Cols(1).Width)
            ' Recent entries show a two-digit index before the full path.
            Assert.Equal("01 - " & file, f.msFileProgettiRecenti.DropDownItems(0).Text)
        Finally
            chiudi(f)
        End Try
    End Sub

    <Fact>
    Public Sub Lingua_StrumentiItalianoEnglishCambianoITesti()
        Dim f = avvia()
        Try
            ' The language is switched on the running window: menu and grid captions change
            ' without a restart, and the choice is stored in Setting.Language.
            f.msStrumentiItaliano.PerformClick()
            Assert.Equal("&Strumenti", f.msStrumenti.Text)
            Assert.Equal("Nome", f.grdConnessioni.Cols(1).Caption)
            f.msStrumentiInglese.PerformClick()
            Assert.Equal("&Tools", f.msStrumenti.Text)
            Assert.Equal("Name", f.grdConnessioni.Cols(1).Caption)
            Assert.True(f.msStrumentiInglese.Checked AndAlso Not f.msStrumentiItaliano.Checked)
            Assert.Equal(Languages.ENGLISH, mApp.Setting.Language)
        Finally
            chiudi(f)
        End Try
    End Sub

    <Fact>
    Public Sub Lingua_SalvataValeDallAvvio()
        ' Each tuple holds a saved language, a thread UI culture of the other language, and texts
        ' expected in the saved language. The saved language must win over the culture the process
        ' starts with.
        For Each l In {(Languages.ITALIAN, "en", "Seriale (COM)", "Tempo di refresh [ms]", "Data/Ora", "Stringa di connessione - MYSQL"),
                       (Languages.ENGLISH, "it-IT", "Serial (COM)", "Refresh time [ms]", "Date/Time", "Connection string - MYSQL")}
            ' The settings file is edited on disk before avvia, so Init reads the new language.
            Dim s = Settings.RestoreOrEmpty(mApp.FileImpostazioni)
            s.Language = l.Item1
            s.Save(mApp.FileImpostazioni)
            ' Il processo parte con la cultura dell'altra lingua.
            Threading.Thread.CurrentThread.CurrentUICulture = New Globalization.CultureInfo(l.Item2)
            Dim f = avvia()
            Try
                Assert.Equal(l.Item3, f.grdConnessioni.Cols("TipoConnessione").DataMap(Driver.TipiConnessione.ConnCOM))
                Assert.Equal(l.Item4, griglia(f).Cols("CurrentRefreshTime").Caption)
                Assert.Equal(l.Item5, f.ctlLogger.lvLog.Columns(0).Text)
                Dim titolo As String = Nothing
                ' The MySQL connection string dialog is opened outside the main form. The
                ' responder records its title and closes it, which shows that this dialog follows
                ' the saved language too.
                rispondi(Sub(d)
                             titolo = d.Text
                             d.Close()
                         End Sub)
                Data.Connection.DataConnection.ConfigureConnectionString(Data.Connection.DataSources.MYSQL, String.Empty)
                Assert.Equal(l.Item6, titolo)
            Finally
                chiudi(f)
            End Try
        Next
    End Sub

    <Fact>
    Public Sub Tray_NascondiMostraEsci()
        Dim f = avvia()
        Try
            ' The tray icon is visible from start-up. Hide and show toggle the form, and Esci
            ' disposes it.
            Assert.True(f.NI.Visible)
            f.cmNiNascondi.PerformClick()
            Assert.False(f.Visible)
            f.cmNiVisualizza.PerformClick()
            Assert.True(f.Visible)
            f.cmNiEsci.PerformClick()
            Assert.True(f.IsDisposed)
        Finally
            chiudi(f)
        End Try
    End Sub

    <Fact>
    Public Sub Start_RifiutatoLasciaIlDriverFermo()
        Dim f = avvia()
        Try
            ' Progetto nuovo senza connessioni: Start mostra l'errore e non avvia nulla.
            rispondi(Sub(d) d.DialogResult = DialogResult.OK)
            f.msStart.PerformClick()
            Assert.False(mApp.DriverAvviato)
        Finally
            chiudi(f)
        End Try
    End Sub

    <Fact>
    Public Sub Posizione_LaFinestraRiapreDoveEraStata()
        Dim f = avvia()
        ' The bounds set here must be saved by chiudi and applied by the next avvia.
        f.SetBounds(60, 50, 900, 700)
        Application.DoEvents()
        chiudi(f)
        f = avvia()
        Try
            Assert.Equal(New Drawing.Rectangle(60, 50, 900, 700), f.Bounds)
        Finally
            chiudi(f)
        End Try
    End Sub

    <Fact>
    Public Sub Tray_EsciTogliePrimaLIcona()
        Dim f = avvia()
        Try
            ' Lasciata al finalizzatore, l'icona bloccava l'uscita del processo.
            Dim tolta As Boolean
            ' The flag is set only when the icon's Disposed event fires, which must happen during
            ' the Esci click itself.
            AddHandler f.NI.Disposed, Sub() tolta = True
            f.cmNiEsci.PerformClick()
            Assert.True(tolta)
        Finally
            chiudi(f)
        End Try
    End Sub

    <Fact>
    Public Sub ApriSalvaNuovo_IlProgettoTornaDalFile()
        Dim file = scriviProgetto("giro.mosX")
        Dim f = avvia()
        Try
            apri(f, file)
            Assert.Equal("Conn1", f.TV.Nodes(0).Text)
            Assert.Equal("Disp1", f.TV.Nodes(0).Nodes(0).Text)
            ' A changed description plus the Modificato flag must add "*" to the title. Saving
            ' clears the flag, and the file read back from disk holds the new text.
            mApp.Progetto.Connessioni(0).Description = "modificata"
            mApp.Modificato = True
            Assert.EndsWith("*", f.Text)
            f.msFileSalva.PerformClick()
            Assert.False(mApp.Modificato)
            Assert.Equal("modificata", Driver.Project.Restore(file).Connessioni(0).Description)
            ' File › Nuovo empties both the tree and the project.
            f.msFileNuovo.PerformClick()
            Assert.Equal(0, f.TV.Nodes.Count)
            Assert.Equal(0, mApp.Progetto.Connessioni.Count)
        Finally
            chiudi(f)
        End Try
    End Sub

    <Fact>
    Public Sub ProgettiRecenti_RiapreIlProgetto()
        Dim file = scriviProgetto("recente.mosX")
        Dim f = avvia()
        Try
            apri(f, file)
            f.msFileNuovo.PerformClick()
            Assert.Equal(0, f.TV.Nodes.Count)
            ' The first recent entry is the project opened above, so clicking it reloads the same
            ' file.
            f.msFileProgettiRecenti.DropDownItems(0).PerformClick()
            Assert.Equal("Conn1", f.TV.Nodes(0).Text)
            Assert.Equal(file, mApp.Progetto.File)
        Finally
            chiudi(f)
        End Try
    End Sub

    <Fact>
    Public Sub SalvaConNome_ScriveIlNuovoFile()
        Dim file = scriviProgetto("primo.mosX"), copia = Path.Combine(mCartella, "copia.mosX")
        Dim f = avvia()
        Try
            apri(f, file)
            scegliFile(copia)
            f.msFileSalvaConNome.PerformClick()
            Assert.Equal("Disp1", Driver.Project.Restore(copia).Connessioni(0).Dispositivi(0).Name)
            ' After Salva con nome, the new file is first in the recent list and the one it came
            ' from moves to second place.
            Assert.Equal({"01 - " & copia, "02 - " & file}, f.msFileProgettiRecenti.DropDownItems.Cast(Of ToolStripItem).Select(Function(i) i.Text))
        Finally
            chiudi(f)
        End Try
    End Sub

    <Fact>
    Public Sub Esci_ChiedeDiSalvareESalvaLeImpostazioni()
        Dim file = scriviProgetto("esci.mosX")
        Dim f = avvia()
        apri(f, file)
        mApp.Modificato = True
        ' Cancel at the save prompt stops the exit, so the form is still alive.
        rispondi(Sub(d) d.DialogResult = DialogResult.Cancel)
        f.msFileEsci.PerformClick()
        Assert.False(f.IsDisposed)
        ' No answers the prompt that chiudi's Esci click raises. The program then exits without
        ' saving the project but saves the settings, whose only recent file is the one opened.
        rispondi(Sub(d) d.DialogResult = DialogResult.No)
        chiudi(f)
        Assert.True(f.IsDisposed)
        Assert.Equal({file}, Settings.Restore(Of Settings)(mApp.FileImpostazioni).FileRecenti)
    End Sub

    <Fact>
    Public Sub Ordinamento_ClicSullIntestazioneOrdinaLeVariabili()
        Dim f = avvia()
        Try
            apri(f, scriviProgetto("ordina.mosX"))
            Dim g = griglia(f)
            ' Rows start at 1 to skip the header row. Column 2 holds the variable name.
            Dim nomi = Function() Enumerable.Range(1, g.Rows.Count - 1).Select(Function(r) CStr(g.GetData(r, 2))).ToArray()
            Assert.Equal({"Registro", "Bobina", "Contatore"}, nomi())
            ' Scans x across row y=3 for the first pixel in the header of column 2. Adding 10
            ' moves the click past the column's edge into the header.
            Dim x = Enumerable.Range(0, g.Width).First(Function(i) g.HitTest(i, 3).Type = HitTestTypeEnum.ColumnHeader AndAlso g.HitTest(i, 3).Column = 2) + 10
            ' OnMouseDown is protected, so it is invoked by reflection to get a left click at (x,
            ' 3) without real mouse input. The asserts show the first click sorts ascending and
            ' the second descending.
            Dim clic = Sub() GetType(Control).GetMethod("OnMouseDown", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(g, {New MouseEventArgs(MouseButtons.Left, 1, x, 3, 0)})
            clic()
            Assert.Equal({"Bobina", "Contatore", "Registro"}, nomi())
            clic()
            Assert.Equal({"Registro", "Contatore", "Bobina"}, nomi())
        Finally
            chiudi(f)
        End Try
    End Sub

    <Fact>
    Public Sub StartStop_ValoriStatoEContatoriDalDispositivo()
        Dim f = avvia()
        Try
            Dim d = apri(f, scriviProgetto("start.mosX"))
            Dim g = griglia(f)
            f.msStart.PerformClick()
            Assert.True(mApp.DriverAvviato AndAlso f.msStop.Visible AndAlso Not f.msFileNuovo.Enabled)
            ' The first grid row reads the 1234 preset in the device, so polling reaches the
            ' device and column 3 shows the read value.
            Assert.True(attendi(Function() CStr(g.GetData(1, 3)) = "1234"))
            Assert.Equal(Driver.StatoEnum.Connesso, d.Connessione.Status)
            ' The device info panel shows a read request counter that must rise above 0 once
            ' polling runs.
            Assert.True(attendi(Function() f.pnlInfoDevice.Visible AndAlso CInt(f.lblReadRequests.Text) > 0))
            f.msStop.PerformClick()
            Assert.False(mApp.DriverAvviato)
            ' The disconnect happens after msStop returns, so the status is polled.
            Assert.True(attendi(Function() d.Connessione.Status = Driver.StatoEnum.Disconnesso))
        Finally
            chiudi(f)
        End Try
    End Sub

    <Fact>
    Public Sub NuovoValore_ScrittoLentamenteArrivaIntero()
        Dim f = avvia()
        Try
            Dim d = apri(f, scriviProgetto("lento.mosX"))
            f.msStart.PerformClick()
            Assert.True(attendi(Function() d.Variabili(0).Status = Driver.StatoEnum.Connesso))
            Dim g = griglia(f)
            ' Column 4 is the cell where a new value is typed for the first variable.
            g.Select(g.GetCellRange(1, 4))
            ' Un tasto ogni 0,6 s (WM_CHAR, poi WM_KEYDOWN di Invio), come lo passa il ciclo dei messaggi
            ' al controllo con il fuoco: fra l'uno e l'altro la finestra rinfresca la lista delle variabili.
            For Each tasto In {(&H102, AscW("4"c)), (&H102, AscW("3"c)), (&H102, AscW("2"c)), (&H102, AscW("1"c)), (&H100, Keys.Enter)}
                ' Once the first character has opened the editor, the next messages go to the
                ' editor; before that they go to the grid.
                Dim c As Control = If(g.Editor, g)
                Dim m = Message.Create(c.Handle, tasto.Item1, New IntPtr(tasto.Item2), IntPtr.Zero)
                ' Mimics the message loop: the control's pre-processing gets the message first,
                ' and only if it is not consumed there is it delivered to the window procedure
                ' through WindowTarget.
                If c.PreProcessControlMessage(m) <> PreProcessControlState.MessageProcessed Then c.WindowTarget.OnMessage(m)
                ' A 600 ms pumped pause lets the window refresh the variables between keys. The
                ' asserts then require the whole 4321 to reach both the register and the grid.
                Dim fino = Now.AddMilliseconds(600)
                attendi(Function() Now > fino)
            Next
            Assert.True(attendi(Function() ModbusDevice.ModbusDevice.HoldingRegisters(100) = 4321))
            Assert.True(attendi(Function() CStr(g.GetData(1, 3)) = "4321"))
        Finally
            ' The device is shared by every test, so its register goes back to the preset value.
            ModbusDevice.ModbusDevice.HoldingRegisters(100) = 1234
            chiudi(f)
        End Try
    End Sub

    <Fact>
    Public Sub Simulazione_ValoriScrittiSenzaDispositivo()
        Dim f = avvia()
        Try
            Dim d = apri(f, scriviProgetto("simula.mosX"))
            ' Simulation is enabled before Start. A value typed in the grid then reaches the
            ' variable only: the device register keeps 1234 and no read request is counted.
            f.msStrumentiSimulation.PerformClick()
            f.msStart.PerformClick()
            Assert.Equal(Driver.StatoEnum.Connesso, d.Variabili(0).Status)
            griglia(f).SetData(1, 4, "55")
            Assert.Equal(55US, d.Variabili(0).Value)
            Assert.Equal(1234US, ModbusDevice.ModbusDevice.HoldingRegisters(100))
            Assert.Equal(0UI, d.CounterReadRequests)
            ' The status bar text is set after Start returns, so it is polled. The simulation menu
            ' stays disabled while the driver runs.
            Assert.True(attendi(Function() f.slSimulation.Text = "Simulation Mode"))
            Assert.False(f.msStrumentiSimulation.Enabled)
        Finally
            chiudi(f)
        End Try
    End Sub

    <Fact>
    Public Sub Log_PerDispositivoEPerTutti()
        Dim f = avvia()
        Try
            Dim d = apri(f, scriviProgetto("log.mosX"))
            ' Tasto destro sull'albero: il menu si apre con le voci del nodo selezionato.
            f.TV.Focus()
            ' Shows the tree's context menu as a right click would, then enables the log for the
            ' selected device only, not for its connection.
            f.cmsTV.Show(f.TV, 10, 10)
            f.cmLogSingolo.PerformClick()
            Assert.True(d.LogEnabled)
            Assert.False(d.Connessione.LogEnabled)
            f.msStart.PerformClick()
            Dim righe = Function() f.ctlLogger.Controls.OfType(Of ListView).Single().Items.Cast(Of ListViewItem)
            ' Log lines for the device carry both the connection and the device name in column 2.
            Assert.True(attendi(Function() righe().Any(Function(r) r.SubItems(2).Text.Contains("Conn1") AndAlso r.SubItems(2).Text.Contains("Disp1: =>"))))
            ' cmLogAll toggles: the first click enables every log, the second clears them.
            f.cmLogAll.PerformClick()
            Assert.True(LandadorApplication.Logger.LogAll AndAlso d.Connessione.LogEnabled AndAlso d.LogEnabled)
            f.cmLogAll.PerformClick()
            Assert.False(LandadorApplication.Logger.LogAll OrElse d.LogEnabled)
        Finally
            chiudi(f)
        End Try
    End Sub

#Region "Regole di LandadorApplication"
    <Fact>
    Public Sub CheckLogAll_VeroSoloConTuttiIlLogAttivi()
        Dim f = avvia()
        Try
            Dim d = apri(f, scriviProgetto("regole.mosX"))
            ' LogAll is true only while both the connection log and the device log are on. The
            ' project has one of each, so turning off either one clears it.
            d.Connessione.LogEnabled = True
            Assert.False(LandadorApplication.Logger.LogAll)
            d.LogEnabled = True
            Assert.True(LandadorApplication.Logger.LogAll)
            d.Connessione.LogEnabled = False
            Assert.False(LandadorApplication.Logger.LogAll)
        Finally
            chiudi(f)
        End Try
    End Sub

    <Fact>
    Public Sub GetDataType_TipoDelValore()
        ' The values and the expected types line up by position, for example Short to TYPE_INT,
        ' UShort to TYPE_UINT, Integer to TYPE_LONG and UInteger to TYPE_ULONG.
        Assert.Equal(New Driver.ProtocolDataType() {Driver.ProtocolDataType.TYPE_BOOLEAN, Driver.ProtocolDataType.TYPE_INT, Driver.ProtocolDataType.TYPE_UINT,
                      Driver.ProtocolDataType.TYPE_LONG, Driver.ProtocolDataType.TYPE_REAL, Driver.ProtocolDataType.TYPE_DOUBLE,
                      Driver.ProtocolDataType.TYPE_ULONG, Driver.ProtocolDataType.TYPE_ULONG64, Driver.ProtocolDataType.TYPE_LONG64,
                      Driver.ProtocolDataType.TYPE_STRING},
                     New Object() {True, 1S, 1US, 1, 1.0F, 1.0R, 1UI, 1UL, 1L, "x"}.Select(Function(v) mApp.GetDataType(v)).ToArray())
    End Sub
#End Region

End Class
