Imports System.Windows.Forms
Imports Landador
Imports Landador.Driver
Imports Landador.Finestre

''' <summary>
''' I dialoghi di configurazione (connessioni, dispositivi, variabili, comandi, opzioni) aperti dai
''' comandi della finestra principale, e i comandi Modifica e Importa/Esporta che lavorano sul
''' progetto.
''' </summary>
Public Class DialogsTests

#Region " Finestra principale e dialoghi modali "
    ''' <summary>
    ''' La finestra principale come la crea il programma all'avvio (Init, poi mostrata), con un
    ''' progetto nuovo. Le preferenze salvate che avvierebbero la comunicazione sono spente.
    ''' </summary>
    Private Shared Function finestra() As frmMain
        ' The application object and its main form are shared by every test in the process, so
        ' this helper builds the form only once and otherwise resets the state that an earlier
        ' test may have left behind.
        Dim app As LandadorApplication = Applicazione.Pronta()
        ' Un progetto modificato da un test precedente farebbe chiedere di salvarlo all'avvio.
        app.Modificato = False
        ' Init and Show run only when no main form exists yet or the previous one was closed;
        ' every later call reuses the same window.
        If LandadorApplication.FormMain Is Nothing OrElse LandadorApplication.FormMain.IsDisposed Then
            app.Init(True, True)
            With app.Setting
                .Avviato = False
                .CaricaUltimaConf = False
                .AvviaRidotto = False
            End With
            LandadorApplication.FormMain.Show()
        End If
        ' Both flags are cleared on every call, not just after Init, because tests set
        ' DriverAvviato and add connections. Clicking File New then gives each test an empty
        ' project in the reused window.
        app.DriverAvviato = False
        app.Modificato = False
        Dim f As frmMain = LandadorApplication.FormMain
        f.msFileNuovo.PerformClick()
        ' Lets the messages queued by the New command be processed before the test reads the tree.
        Application.DoEvents()
        Return f
    End Function

    ''' <summary>
    ''' Esegue comando (che apre un dialogo modale di tipo T) e, appena il dialogo è visibile,
    ''' vi esegue azione; un errore nell'azione chiude il dialogo e fa fallire il test.
    ''' </summary>
    Private Shared Sub conDialogo(Of T As Form)(ByVal comando As Action, ByVal azione As Action(Of T))
        ' The timer is a Windows Forms timer, so its Tick runs on the UI thread through the
        ' message loop that ShowDialog pumps inside comando. That is how the action can reach the
        ' modal dialog while comando is still blocked.
        Dim fatto As Boolean, errore As Exception = Nothing
        Using tm As New Timer With {.Interval = 50}
            AddHandler tm.Tick, Sub()
                                    ' Only a visible form counts, so a hidden or closed instance
                                    ' of the same type is never picked. The fatto flag and Stop
                                    ' make the action run just once, even if clicking inside it
                                    ' raises another tick.
                                    Dim f As T = Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(x) x.Visible)
                                    If f Is Nothing OrElse fatto Then Return
                                    fatto = True
                                    tm.Stop()
                                    Try
                                        azione(f)
                                    Catch ex As Exception
                                        errore = ex
                                        ' Closing the dialog lets ShowDialog return, so comando
                                        ' ends and the test does not hang on a failed assertion.
                                        f.Close()
                                    End Try
                                End Sub
            tm.Start()
            comando()
        End Using
        ' The error is rethrown only after the dialog's loop has ended, with the original
        ' exception as the inner one.
        If errore IsNot Nothing Then Throw New Exception(errore.Message, errore)
        ' fatto stays False when comando returns without a visible T ever appearing, for example
        ' when the command opened nothing.
        Assert.True(fatto, GetType(T).Name & " non si è aperto")
    End Sub

    ''' <summary>
    ''' Looks up nodes by key: the first name is a connection at the root and the optional second
    ''' name is one of its devices. Making the tree the active control matters because the edit
    ''' commands depend on focus; the copy test focuses a grid instead to act on grid rows.
    ''' </summary>
    Private Shared Function nodo(ByVal f As frmMain, ByVal ParamArray nomi() As String) As TreeNode
        Dim n As TreeNode = f.TV.Nodes(nomi(0))
        If nomi.Length > 1 Then n = n.Nodes(nomi(1))
        f.TV.SelectedNode = n
        f.ActiveControl = f.TV
        Return n
    End Function
#End Region

#Region " Connessioni (lavoro 11) "
    <Fact>
    Public Sub Connessioni_QuattroTipiEModificheLimitateDaAvviato()
        Dim f As frmMain = finestra()
        Dim app As LandadorApplication = modMain.LandadorApplication
        Dim nomi() As String = {"Tcp", "Udp", "Com", "ComSuTcp"}
        For tipo As Integer = 0 To 3
            ' A per-iteration copy for the lambda. The combo index 0-3 also becomes the numeric
            ' TipoConnessione, as the second assertion after the loop checks.
            Dim t As Integer = tipo
            conDialogo(Of frmConnessioni)(Sub() f.msAddConnessione.PerformClick(),
                Sub(d)
                    d.txtNome.Text = nomi(t)
                    d.cmbTipoConnessione.SelectedIndex = t
                    d.txtRemoteHost.Text = "localhost"
                    ' Ports are 1502 to 1505, so Udp (t = 1) gets 1503, which is checked below;
                    ' only ComSuTcp (t = 3) has ReadWriteFile set.
                    d.txtRemotePort.Value = 1502 + t
                    d.chkReadWriteFile.Checked = (t = 3)
                    d.NavigationBar.btnOK.PerformClick()
                End Sub)
        Next
        Assert.Equal(nomi, app.Progetto.Connessioni.Select(Function(c) c.Name).ToArray)
        Assert.Equal({0, 1, 2, 3}, app.Progetto.Connessioni.Select(Function(c) CInt(c.TipoConnessione)).ToArray)
        Assert.Equal(1503, app.Progetto.Connessioni(1).PortaRemota)
        Assert.Equal({False, False, False, True}, app.Progetto.Connessioni.Select(Function(c) c.ReadWriteFile).ToArray)
        ' The tree's root nodes appear in the same order as the project's connections.
        Assert.Equal(nomi, f.TV.Nodes.Cast(Of TreeNode).Select(Function(n) n.Text).ToArray)

        ' Con la comunicazione avviata il nome resta, la descrizione cambia.
        nodo(f, "Udp")
        ' Simulates running communication. The Finally resets it because the form and application
        ' are shared with the following tests.
        app.DriverAvviato = True
        Try
            conDialogo(Of frmConnessioni)(Sub() f.msEditProprietà.PerformClick(),
                Sub(d)
                    Assert.False(d.txtNome.Enabled)
                    Assert.False(d.txtRemotePort.Enabled)
                    Assert.True(d.txtDescrizione.Enabled)
                    d.txtDescrizione.Text = "in linea"
                    ' Text is typed into the disabled name box to prove that OK does not apply it;
                    ' the Name stays "Udp" below.
                    d.txtNome.Text = "Altro"
                    d.NavigationBar.btnOK.PerformClick()
                End Sub)
        Finally
            app.DriverAvviato = False
        End Try
        Assert.Equal("Udp", app.Progetto.Connessioni(1).Name)
        Assert.Equal("in linea", app.Progetto.Connessioni(1).Description)
    End Sub
#End Region

#Region " Dispositivi, variabili, comandi (lavori 12-14) "
    ''' <summary>
    ''' Every device starts at address 1. Adding through the form creates the "Linea" tree node that
    ''' nodo selects; the copy test relies on this fixed name to get "Linea_1".
    ''' </summary>
    Private Shared Function linea(ByVal f As frmMain, ByVal ParamArray dispositivi() As String) As Connessione
        Dim c As New Connessione With {.Name = "Linea"}
        For Each nome As String In dispositivi
            c.Dispositivi.Add(New Dispositivo With {.Name = nome, .Indirizzo = 1})
        Next
        f.AddConnessione(c)
        Return c
    End Function

    ''' <summary>
    ''' Variables default to an active OutputRegister integer with bit -1 and RefreshTime 1000, the
    ''' same bit value the accepted CSV rows use.
    ''' </summary>
    Private Shared Function variabile(ByVal nome As String, ByVal indirizzo As Integer, Optional ByVal area As ProtocolArea = ProtocolArea.OutputRegister,
                                      Optional ByVal tipo As ProtocolDataType = ProtocolDataType.TYPE_INT, Optional ByVal bit As Integer = -1) As Variabile
        Return New Variabile With {.Name = nome, .Indirizzo = indirizzo, .Tipo = area, .TipoDati = tipo, .Bit = bit, .Attivo = True, .RefreshTime = 1000}
    End Function

    <Fact>
    Public Sub Dispositivi_NuovoConIValoriDelDialogoEModifica()
        Dim f As frmMain = finestra()
        Dim c As Connessione = linea(f)
        nodo(f, "Linea")
        conDialogo(Of frmDispositivi)(Sub() f.msAddDispositivo.PerformClick(),
            Sub(d)
                d.txtNome.Text = "Pompa"
                d.txtIndirizzo.Value = 7
                d.NavigationBar.btnOK.PerformClick()
            End Sub)
        Dim disp As Dispositivo = c.GetDispositivo("Pompa")
        ' Only the name and the address 7 were typed; 1000, 30, 32, 1000 and 3 are the values the
        ' dialog fills in by itself for a new device.
        Assert.Equal({7, 1000, 30, 32, 1000, 3}, {disp.Indirizzo, disp.Timeout, disp.WatchTime, disp.MaxByteData, disp.RefreshTime, disp.Retries})
        ' The node holds the very instance the connection returns, not a copy.
        Assert.Same(disp, CType(f.TV.Nodes("Linea").Nodes("Pompa"), NodoDispositivo).Dispositivo)

        nodo(f, "Linea", "Pompa")
        conDialogo(Of frmDispositivi)(Sub() f.msEditProprietà.PerformClick(),
            Sub(d)
                ' The retries combo holds strings, so the item is chosen as "5".
                d.cmbMaxRetries.SelectedItem = "5"
                d.chkSwapWord.Checked = True
                d.txtNome.Text = "Pompa2"
                d.NavigationBar.btnOK.PerformClick()
            End Sub)
        ' Compared as strings because the fields have different types; MaxByteData still 32 shows
        ' that fields left untouched keep their value.
        Assert.Equal({"Pompa2", "5", "True", "32"}, {disp.Name, CStr(disp.Retries), CStr(disp.SwapWord), CStr(disp.MaxByteData)})
    End Sub

    <Fact>
    Public Sub Variabili_ScalaturaDuplicaERinominaSeguitaDaiComandi()
        Dim f As frmMain = finestra()
        Dim app As LandadorApplication = modMain.LandadorApplication
        Dim disp As Dispositivo = linea(f, "Pompa").Dispositivi(0)
        nodo(f, "Linea", "Pompa")
        conDialogo(Of frmVariabili)(Sub() f.msAddVariabile.PerformClick(),
            Sub(d)
                d.txtNome.Text = "V1"
                d.txtIndirizzo.Value = 5
                d.chkScalingEnabled.Checked = True
                d.txtScaledHigh.Text = "100"
                d.NavigationBar.btnOK.PerformClick()
            End Sub)
        Dim v1 As Variabile = disp.GetVariabile("V1")
        Assert.Equal({5, ProtocolArea.OutputRegister, ProtocolDataType.TYPE_INT}, {v1.Indirizzo, CType(v1.Tipo, ProtocolArea), CType(v1.TipoDati, ProtocolDataType)})
        Assert.True(v1.Scaling.Enabled)
        ' Only ScaledHigh was typed: the raw range 0 to 1000 and ScaledLow 0 are the dialog's
        ' defaults.
        Assert.Equal({0.0, 1000.0, 0.0, 100.0}, {v1.Scaling.RowLow, v1.Scaling.RowHigh, v1.Scaling.ScaledLow, v1.Scaling.ScaledHigh})

        ' A command that names V1 checks that a rename is carried into the command's list of
        ' variable names.
        Dim cmd As New Command
        cmd.NomeVariabili.Add("V1")
        disp.Commands.Add(cmd)
        ' The dialog is built directly on v1 and shown modally with the main form as owner,
        ' instead of through a menu.
        conDialogo(Of frmVariabili)(Sub() Call New frmVariabili(app, f.GetNodoDispositivo(disp), v1).ShowDialog(f),
            Sub(d)
                ' Duplicate proposes the next free name V2, and the copy takes address 6 (5 + 1)
                ' and the same scaling. First then goes back to V1, and the rename to Portata is
                ' applied by OK.
                d.btnDuplica.PerformClick()
                Assert.Equal("V2", d.txtNome.Text)
                d.NavigationBar.btnFirst.PerformClick()
                d.txtNome.Text = "Portata"
                d.NavigationBar.btnOK.PerformClick()
            End Sub)
        Assert.Equal({"Portata", "V2"}, disp.Variabili.Select(Function(v) v.Name).ToArray)
        Assert.Equal(6, disp.Variabili(1).Indirizzo)
        Assert.Equal(100.0, disp.Variabili(1).Scaling.ScaledHigh)
        Assert.Equal({"Portata"}, cmd.NomeVariabili.ToArray)

        ' Da un intero a una variabile di bit: il suo bit resta dopo il cambio di tipo dato.
        disp.Variabili.Add(variabile("Allarme", 7, tipo:=ProtocolDataType.TYPE_BOOLEAN, bit:=5))
        ' Opened on the first variable; Last moves to Allarme, whose bit 5 must show as combo
        ' index 5. Cancel leaves the project as it was.
        conDialogo(Of frmVariabili)(Sub() Call New frmVariabili(app, f.GetNodoDispositivo(disp), disp.Variabili(0)).ShowDialog(f),
            Sub(d)
                d.NavigationBar.btnLast.PerformClick()
                Assert.Equal(5, d.cmbBit.SelectedIndex)
                d.NavigationBar.btnCancel.PerformClick()
            End Sub)
    End Sub

    <Fact>
    Public Sub Variabili_ScalaturaDecimaleNellaCulturaDellaLingua()
        Dim f As frmMain = finestra()
        Dim disp As Dispositivo = linea(f, "Pompa").Dispositivi(0)
        nodo(f, "Linea", "Pompa")
        ' The culture belongs to the UI thread that all tests share, so it is restored in Finally.
        Dim prima As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        Try
            ' Come setLanguage: l'inglese usa la cultura invariante, l'italiano it-IT.
            For Each c In {(Globalization.CultureInfo.InvariantCulture, "12.5", "V1"), (New Globalization.CultureInfo("it-IT"), "12,5", "V2")}
                ' Set before the dialog opens, so its text box parses "12.5" under the invariant
                ' culture and "12,5" under it-IT; both must give 12.5.
                Threading.Thread.CurrentThread.CurrentCulture = c.Item1
                conDialogo(Of frmVariabili)(Sub() f.msAddVariabile.PerformClick(),
                    Sub(d)
                        d.txtNome.Text = c.Item3
                        d.chkScalingEnabled.Checked = True
                        d.txtScaledHigh.Text = c.Item2
                        ' Checked before OK, so a parse failure is reported with the text that was
                        ' typed.
                        Assert.True(d.txtScaledHigh.IsValid, c.Item2)
                        d.NavigationBar.btnOK.PerformClick()
                    End Sub)
            Next
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = prima
        End Try
        Assert.Equal({12.5, 12.5}, disp.Variabili.Select(Function(v) v.Scaling.ScaledHigh).ToArray)
    End Sub

    <Fact>
    Public Sub Comandi_BloccoConLeVariabiliDellAreaNonUsateDaAltri()
        Dim f As frmMain = finestra()
        Dim disp As Dispositivo = linea(f, "Pompa").Dispositivi(0)
        ' A, B and C are holding registers at 1-3, and K is a coil at address 1 in another area,
        ' so K must never appear in the register command's list.
        For Each v As Variabile In {variabile("A", 1), variabile("B", 2), variabile("C", 3), variabile("K", 1, ProtocolArea.OutputCoil, ProtocolDataType.TYPE_BOOLEAN)}
            disp.Variabili.Add(v)
        Next
        nodo(f, "Linea", "Pompa")
        conDialogo(Of frmCommands)(Sub() f.msAddCommand.PerformClick(),
            Sub(d)
                ' All'ultimo indirizzo la lunghezza massima è 1; tornando in basso torna a 127.
                d.txtIndirizzoIniziale.Value = 65536
                Assert.Equal(1D, d.txtLunghezza.Maximum)
                d.txtIndirizzoIniziale.Value = 1
                ' Length 10 from address 1 covers A, B and C but not K. Indices 0 and 2 are
                ' therefore A and C.
                d.txtLunghezza.Value = 10
                Assert.Equal(3, d.lstVariabili.ListCount)
                d.lstVariabili.SetSelected(0, True)
                d.lstVariabili.SetSelected(2, True)
                d.chkWriteOnFirstVar.Checked = True
                d.NavigationBar.btnOK.PerformClick()
            End Sub)
        Dim cmd As Command = disp.Commands.Single
        Assert.Equal({1, 10, 4}, {cmd.Indirizzo, cmd.Lunghezza, cmd.Tipo})
        Assert.Equal({"A", "C"}, cmd.NomeVariabili.ToArray)
        Assert.True(cmd.WriteOnFirstVar)
        ' In modifica la lista esclude le variabili di un altro blocco e segue la lunghezza.
        Dim altro As New Command
        altro.NomeVariabili.Add("B")
        disp.Commands.Add(altro)
        conDialogo(Of frmCommands)(Sub() Call New frmCommands(modMain.LandadorApplication, f.GetNodoDispositivo(disp), cmd).ShowDialog(f),
            Sub(d)
                Assert.Equal(2, d.lstVariabili.ListCount)
                Assert.Equal({0, 1}, d.lstVariabili.SelectedIndices.ToArray)
                ' Length 2 covers addresses 1 and 2 only, so C at address 3 drops out of the list
                ' and out of the command.
                d.txtLunghezza.Value = 2
                Assert.Equal(1, d.lstVariabili.ListCount)
                d.NavigationBar.btnOK.PerformClick()
            End Sub)
        Assert.Equal(2, cmd.Lunghezza)
        Assert.Equal({"A"}, cmd.NomeVariabili.ToArray)
    End Sub

    <Fact>
    Public Sub Comandi_NuovoSenzaLeVariabiliDiUnAltroBlocco()
        Dim f As frmMain = finestra()
        Dim disp As Dispositivo = linea(f, "Pompa").Dispositivi(0)
        ' A1 is already taken by the command added next, so a new command lists only A2. It lands
        ' at index 1 behind that command.
        disp.Variabili.Add(variabile("A1", 1))
        disp.Variabili.Add(variabile("A2", 2))
        Dim altro As New Command
        altro.NomeVariabili.Add("A1")
        disp.Commands.Add(altro)
        nodo(f, "Linea", "Pompa")
        conDialogo(Of frmCommands)(Sub() f.msAddCommand.PerformClick(),
            Sub(d)
                Assert.Equal(1, d.lstVariabili.ListCount)
                d.lstVariabili.SetSelected(0, True)
                d.NavigationBar.btnOK.PerformClick()
            End Sub)
        Assert.Equal({"A2"}, disp.Commands(1).NomeVariabili.ToArray)
    End Sub
#End Region

#Region " Navigazione (lavoro 15) "
    <Fact>
    Public Sub Navigazione_PrimoPrecedenteSuccessivoUltimoApplicandoLeModifiche()
        Dim f As frmMain = finestra()
        Dim c As Connessione = linea(f, "D1", "D2", "D3")
        ' Starting on D1 means Previous is disabled; on D3, Next is disabled.
        nodo(f, "Linea", "D1")
        conDialogo(Of frmDispositivi)(Sub() f.msEditProprietà.PerformClick(),
            Sub(d)
                Dim nb As Controlli.NavigationBar = d.NavigationBar
                Assert.False(nb.btnPrevious.Enabled)
                nb.btnLast.PerformClick()
                Assert.Equal("D3", d.txtNome.Text)
                Assert.False(nb.btnNext.Enabled)
                nb.btnPrevious.PerformClick()
                Assert.Equal("D2", d.txtNome.Text)
                ' The change to D2 is applied by moving to the next item, so the final Cancel does
                ' not undo it.
                d.txtDescrizione.Text = "modificato"
                nb.btnNext.PerformClick()
                Assert.Equal("D3", d.txtNome.Text)
                nb.btnFirst.PerformClick()
                Assert.Equal("D1", d.txtNome.Text)
                nb.btnCancel.PerformClick()
            End Sub)
        Assert.Equal("modificato", c.GetDispositivo("D2").Description)
    End Sub
#End Region

#Region " Copia, taglia, incolla, elimina (lavoro 16) "
    <Fact>
    Public Sub CopiaIncollaElimina_NomiUniciEMappatureVerificate()
        Dim f As frmMain = finestra()
        Dim app As LandadorApplication = modMain.LandadorApplication
        linea(f, "Pompa").Dispositivi(0).Variabili.Add(variabile("V1", 1))
        ' Activating the form and focusing the tree makes the edit commands act on tree nodes.
        f.Activate()
        f.TV.Focus()
        ' Connessione: la copia prende un nome nuovo e porta con sé i dispositivi.
        nodo(f, "Linea")
        f.msEditCopia.PerformClick()
        f.msEditIncolla.PerformClick()
        ' A pasted connection gets a "_1" suffix and carries its devices and their variables.
        Assert.Equal({"Linea", "Linea_1"}, app.Progetto.Connessioni.Select(Function(c) c.Name).ToArray)
        Dim copia As Connessione = app.Progetto.Connessioni(1)
        Assert.Equal("V1", copia.Dispositivi(0).Variabili(0).Name)
        ' Dispositivo incollato in una connessione che ne ha già uno con lo stesso nome.
        nodo(f, "Linea", "Pompa")
        f.msEditCopia.PerformClick()
        nodo(f, "Linea_1")
        f.msEditIncolla.PerformClick()
        Assert.Equal({"Pompa", "Pompa_1"}, copia.Dispositivi.Select(Function(d) d.Name).ToArray)
        ' Variabile tagliata dalla griglia e incollata due volte in un altro dispositivo.
        Dim grd = CType(f.Controls.Find("grdVariabili", True)(0), C1.Win.C1FlexGrid.C1FlexGrid)
        nodo(f, "Linea_1", "Pompa")
        f.TabControl.SelectedTab = f.tpVariabili
        grd.Focus()
        grd.Row = 1
        f.msEditTaglia.PerformClick()
        Assert.Empty(copia.Dispositivi(0).Variabili)
        nodo(f, "Linea", "Pompa")
        f.msEditIncolla.PerformClick()
        f.msEditIncolla.PerformClick()
        ' Each paste into a device that already has V1 makes a name by raising the number, V2 then
        ' V3, not by adding "_1".
        Assert.Equal({"V1", "V2", "V3"}, app.Progetto.Connessioni(0).Dispositivi(0).Variabili.Select(Function(v) v.Name).ToArray)

        ' Eliminare la connessione toglie la mappatura della sua variabile verso lo slave.
        Dim area As New Modbus.MemoryArea With {.Name = "HR", .AreaType = Modbus.MemoryAreaType.HoldingRegisters, .StartAddress = 1, .Size = 10}
        Dim slave As New Modbus.ModbusSlave With {.Name = "S1"}
        slave.MemoryAreas.Add(area)
        app.Progetto.Slaves.Add(slave)
        Dim mv As New Modbus.Variable With {.Name = "0", .AddressBase1 = 1, .DataType = Modbus.ModbusSlaveDataType.TYPE_INT}
        area.Variables.Add(mv)
        app.Progetto.Mappings.Add(New Mapping.Mapping(New Mapping.ModbusMap(copia.Dispositivi(1).Variabili(0)), New Mapping.ModbusSlaveMap(mv)))
        app.Progetto.CheckMappings()
        Assert.Single(app.Progetto.Mappings)
        nodo(f, "Linea_1")
        ' Deleting Linea_1 removes both the mapping and the slave variable it pointed to.
        f.msEditElimina.PerformClick()
        Assert.Equal({"Linea"}, app.Progetto.Connessioni.Select(Function(c) c.Name).ToArray)
        Assert.Empty(app.Progetto.Mappings)
        Assert.Empty(area.Variables)
        ' Un dispositivo scelto nella sua griglia: si elimina quello cliccato.
        f.AddDispositivo(app.Progetto.Connessioni(0), New Dispositivo With {.Name = "Valvola"})
        f.TabControl.SelectedTab = f.tpDispositivi
        nodo(f, "Linea", "Pompa")
        f.grdDisp.Focus()
        f.grdDisp.Row = 2
        f.msEditElimina.PerformClick()
        Assert.Equal({"Pompa"}, app.Progetto.Connessioni(0).Dispositivi.Select(Function(d) d.Name).ToArray)
    End Sub
#End Region

#Region " Importazione ed esportazione CSV (lavoro 17) "
    ''' <summary>
    ''' Le righe che il programma scrive nel log, raccolte al posto del controllo della finestra.
    ''' </summary>
    Private Class RigheLog
        Implements McLog.ILogControl
        ''' <summary>
        ''' Each line is the log type's name, then a space, then the message, so callers can filter
        ''' on prefixes such as "Info" and "Error". The time stamp is dropped.
        ''' </summary>
        Public ReadOnly Righe As New List(Of String)
        Public Property ColumnsWidth As List(Of Integer) Implements McLog.ILogControl.ColumnsWidth
        ''' <summary>
        ''' Required by the interface; the color is ignored.
        ''' </summary>
        Public WriteOnly Property HeaderBackColor As Drawing.Color Implements McLog.ILogControl.HeaderBackColor
            Set(value As Drawing.Color)
            End Set
        End Property
        Public Sub AddLine(dataOra As Date, tipo As McLog.TipoLog, messaggio As String) Implements McLog.ILogControl.AddLine
            Righe.Add(tipo.ToString & " " & messaggio)
        End Sub
    End Class

    Private Shared Function chiama(ByVal f As frmMain, ByVal metodo As String, ByVal ParamArray argomenti() As Object) As Object
        ' Calls a non-public instance method of frmMain by name. Exceptions thrown inside it
        ' arrive wrapped in a TargetInvocationException.
        Return GetType(frmMain).GetMethod(metodo, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(f, argomenti)
    End Function

    ''' <summary>
    ''' Importa testo in disp rispondendo in ordine con i bottoni indicati a ogni richiesta sui
    ''' duplicati; restituisce le righe di log dell'importazione.
    ''' </summary>
    Private Shared Function importa(ByVal f As frmMain, ByVal disp As Dispositivo, ByVal testo As String, ByVal ParamArray risposte() As String) As List(Of String)
        ' The logger's control is swapped for the collector only while doImport runs and is
        ' restored in Finally.
        Dim log As New RigheLog, prima As McLog.ILogControl = LandadorApplication.Logger.LogControl
        Dim coda As New Queue(Of String)(risposte)
        Using tm As New Timer With {.Interval = 50}
            AddHandler tm.Tick, Sub()
                                    Dim m As frmMsgCopia = Application.OpenForms.OfType(Of frmMsgCopia)().FirstOrDefault(Function(x) x.Visible)
                                    If m Is Nothing Then Return
                                    ' Each visible duplicate prompt is answered with the next
                                    ' queued button name; once the queue is empty, btnAnnulla is
                                    ' clicked.
                                    Dim nome As String = If(coda.Count > 0, coda.Dequeue(), "btnAnnulla")
                                    CType(m.Controls.Find(nome, True)(0), Button).PerformClick()
                                End Sub
            tm.Start()
            LandadorApplication.Logger.LogControl = log
            Try
                chiama(f, "doImport", disp, testo)
            Finally
                LandadorApplication.Logger.LogControl = prima
            End Try
        End Using
        ' Fails when fewer prompts appeared than answers were given.
        Assert.Empty(coda)
        Return log.Righe
    End Function

    <Fact>
    Public Sub Csv_EsportatoEReimportatoDaLeStesseVariabili_DuplicatiChiesti()
        Dim f As frmMain = finestra()
        Dim c As Connessione = linea(f, "A", "B")
        Dim a As Dispositivo = c.Dispositivi(0), b As Dispositivo = c.Dispositivi(1)
        a.Variabili.Add(variabile("Livello", 1))
        a.Variabili.Add(variabile("Allarme", 2, bit:=3, tipo:=ProtocolDataType.TYPE_BOOLEAN))
        a.Variabili.Add(variabile("Marcia", 5, ProtocolArea.OutputCoil, ProtocolDataType.TYPE_BOOLEAN))
        a.Variabili.Add(variabile("Ingresso", 7, ProtocolArea.InputRegister, ProtocolDataType.TYPE_REAL))
        a.Variabili(0).Description = "serbatoio nord"
        a.Variabili(3).Attivo = False
        a.Variabili(3).RefreshTime = 250
        ' Export starts with a header line naming the fields, separated by semicolons and ended by
        ' CR LF.
        Dim testo As String = CStr(chiama(f, "getExportStr", a))
        Assert.StartsWith("Name;RefreshTime;Tipo;Indirizzo;TipoDati;Bit;Attivo;Description" & vbCrLf, testo)

        ' Importing into the empty device b raises no duplicate prompt, so no answers are queued.
        importa(f, b, testo)
        ' Joins every exported field, so the comparison covers the whole variable and not just its
        ' name.
        Dim riga As Func(Of Variabile, String) = Function(v) String.Join(";", v.Name, v.RefreshTime, v.Tipo, v.Indirizzo, v.TipoDati, v.Bit, v.Attivo, v.Description)
        Assert.Equal(a.Variabili.Select(riga).ToArray, b.Variabili.Select(riga).ToArray)

        ' Di nuovo nello stesso dispositivo: Rinomina per il primo, Sovrascrivi per il secondo,
        ' Tralascia tutti per gli altri.
        b.Variabili(1).Description = "da sovrascrivere"
        ' Livello is renamed to Livello_1 and added at the end. Allarme is replaced by the
        ' imported row, whose description is empty. TralasciaAll skips Marcia and Ingresso without
        ' further prompts. Two Info lines are logged.
        Dim righe = importa(f, b, testo, "btnRinomina", "btnSovrascrivi", "btnTralasciaAll")
        Assert.Equal({"Livello", "Allarme", "Marcia", "Ingresso", "Livello_1"}, b.Variabili.Select(Function(v) v.Name).ToArray)
        Assert.Equal(String.Empty, b.Variabili(1).Description)
        Assert.Equal(2, righe.Where(Function(r) r.StartsWith("Info")).Count)
    End Sub

    <Fact>
    Public Sub Csv_RigheErrateScartateEIntestazioneVerificata()
        Dim f As frmMain = finestra()
        Dim disp As Dispositivo = linea(f, "A").Dispositivi(0)
        ' The header is "Nome;Tipo" instead of the exported one, so the whole text is refused with
        ' a single error line and no variable is added.
        Dim righe = importa(f, disp, "Nome;Tipo" & vbCrLf & "X;1000;OutputRegister;1;TYPE_INT;-1;True;" & vbCrLf)
        Assert.Empty(disp.Variabili)
        Assert.Equal("Error " & Risorse.TestiCommon.ImportErrorCSV, righe.Single)

        ' Each bad row breaks one field: RefreshTime "abc", area "Registri", bit 16, TYPE_INT on a
        ' coil, address 0. The errors are logged in row order. Only Buona, a boolean InputRegister
        ' at bit 15, is kept.
        righe = importa(f, disp, String.Join(vbCrLf,
            "Name;RefreshTime;Tipo;Indirizzo;TipoDati;Bit;Attivo;Description",
            "Numero;abc;OutputRegister;1;TYPE_INT;-1;True;",
            "Area;1000;Registri;1;TYPE_INT;-1;True;",
            "Bit;1000;OutputRegister;1;TYPE_BOOLEAN;16;True;",
            "Coil;1000;OutputCoil;1;TYPE_INT;-1;True;",
            "Indirizzo;1000;OutputRegister;0;TYPE_INT;-1;True;",
            "Buona;1000;InputRegister;2;TYPE_BOOLEAN;15;True;ok") & vbCrLf)
        Assert.Equal({"Buona"}, disp.Variabili.Select(Function(v) v.Name).ToArray)
        Assert.Equal(15, disp.Variabili(0).Bit)
        Dim errori = righe.Where(Function(r) r.StartsWith("Error")).ToArray
        Assert.Equal(5, errori.Length)
        Assert.Contains("RefreshTime" & Risorse.TestiCommon.ImportErrorIntValue, errori(0))
        Assert.Contains(Risorse.TestiComuni.Tipo & Risorse.TestiCommon.ImportErrorNotCompatible, errori(1))
        Assert.Contains("Bit > 15", errori(2))
        Assert.Contains(Risorse.TestiComuni.TipoDato & Risorse.TestiCommon.ImportErrorNotCompatible, errori(3))
        Assert.Contains(Risorse.TestiComuni.Indirizzo & " < 1", errori(4))
    End Sub
#End Region

#Region " Opzioni del progetto (lavoro 19) "
    <Fact>
    Public Sub Opzioni_IndirizziEFormatoDataArrivanoAGriglieELog()
        Dim f As frmMain = finestra()
        Dim app As LandadorApplication = modMain.LandadorApplication
        Try
            conDialogo(Of frmOpzioni)(Sub() f.msStrumentiOpzioni.PerformClick(),
                Sub(d)
                    d.chkAddressHexFormat.Checked = True
                    d.chkAddressStartFromZero.Checked = True
                    d.chkUpdateValueOnlyOnChange.Checked = True
                    ' Format index 2 must reach the project options, the logger and the
                    ' application settings, and must start with "yyyy-MM-dd".
                    d.cmbDateTimeFormatIndex.SelectedIndex = 2
                    d.NavigationBar.btnOK.PerformClick()
                End Sub)
            With app.Progetto.OpzioniProgetto
                Assert.True(.AddressHexFormat AndAlso .AddressStartFromZero AndAlso .UpdateValueOnlyOnChange)
                Assert.Equal(2, .DateTimeFormat.Index)
                Assert.Equal(.DateTimeFormat.DateTimeMs, LandadorApplication.Logger.DateTimeFormat)
                Assert.StartsWith("yyyy-MM-dd", .DateTimeFormat.DateTimeMs)
            End With
            Assert.Equal(2, app.Setting.DateTimeFormat.Index)
            Dim grd = CType(f.Controls.Find("grdVariabili", True)(0), C1.Win.C1FlexGrid.C1FlexGrid)
            ' With hex addresses starting from zero, column 8 of the variables grid becomes
            ' IndirizzoBase0, with the .NET format X4 (four uppercase hex digits).
            Assert.Equal({"IndirizzoBase0", "X4"}, {grd.Cols(8).Name, grd.Cols(8).Format})
        Finally
            ' The settings object is shared, so the date format is set back to index 0 for the
            ' tests that follow.
            app.Setting.DateTimeFormat.Index = 0
        End Try
    End Sub
#End Region

End Class
