Imports System.Data
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports Landador.Data.Layer
Imports Campo = Landador.Driver
Imports Db = Landador.Database.Driver

''' <summary>
''' Il modulo database del programma: una variabile di campo letta dal dispositivo Modbus di prova,
''' mappata su un campo di una tabella (DatabaseProject → Connessione → Dispositivo → Variabile),
''' scritta dal driver avviato nei database veri (.ci/start-databases) e in SQLite e file di testo.
''' Senza licenza database vale la tolleranza demo di DatabaseProject.IsLicenzaDatabaseOK.
''' </summary>
Public Class DatabaseTests
  Implements IDisposable

  Private Const MARIADB As String = "Server=127.0.0.1;Port=3306;Database=landador_test;User ID=landador;Password=landador"
  Private Const POSTGRESQL As String = "Host=127.0.0.1;Port=5432;Database=landador_test;Username=landador;Password=landador"

  Private Shared ReadOnly mPorta As Integer = avviaDispositivo()
  Private ReadOnly mApp As Landador.LandadorApplication = Applicazione.Pronta()
  Private ReadOnly mTabella As String = "T" & System.Guid.NewGuid().ToString("N").Substring(0, 8)
  Private ReadOnly mCartella As String = Path.Combine(Path.GetTempPath(), "landador_" & System.Guid.NewGuid().ToString("N"))

  Private Shared Function avviaDispositivo() As Integer
    Dim l As New TcpListener(IPAddress.Loopback, 0)
    l.Start()
    Dim porta As Integer = CType(l.LocalEndpoint, IPEndPoint).Port
    l.Stop()
    ModbusDevice.ModbusDevice.Start({"unit=1", $"tcp={porta}"})
    Return porta
  End Function

  Public Sub New()
    Directory.CreateDirectory(mCartella)
    mApp.Progetto = New Campo.Project
  End Sub

  Public Sub Dispose() Implements IDisposable.Dispose
    mApp.DriverAvviato = False
    mApp.Progetto.DisconnectAll()
    For Each conn In mApp.Progetto.DatabaseProject.Connessioni.Where(Function(c) c.TipoConnessione = Db.DatabaseTypes.MySql OrElse c.TipoConnessione = Db.DatabaseTypes.PostgreSQL)
      Using dl = lettore(conn)
        dl.Sql = dl.ReplaceDelimiters($"DROP TABLE IF EXISTS [{mTabella}]")
        dl.ExecuteNonQuery()
      End Using
    Next
  End Sub

  ''' <summary>Connessione FIELD → dispositivo DEV (unità 1) → variabili sui registri di tenuta.</summary>
  Private Function variabiliDiCampo(ParamArray registri As Integer()) As List(Of Campo.Variabile)
    Dim conn As New Campo.Connessione With {.Name = "FIELD", .TipoConnessione = Campo.TipiConnessione.ConnTCP, .HostRemoto = "127.0.0.1", .PortaRemota = mPorta}
    mApp.Progetto.Connessioni.Add(conn)
    Dim disp As New Campo.Dispositivo With {.Name = "DEV", .Indirizzo = 1, .Attivo = True}
    conn.Dispositivi.Add(disp)
    Dim vars As New List(Of Campo.Variabile)
    For Each r In registri
      Dim v As New Campo.Variabile With {.Name = "HR" & r, .Tipo = 4, .Indirizzo = r + 1, .Datatype = Campo.ProtocolDataType.TYPE_INT, .RefreshTime = 100, .Attivo = True}
      disp.Variabili.Add(v)
      vars.Add(v)
    Next
    Return vars
  End Function

  ''' <summary>Connessione DB → tabella mTabella con la chiave (Timestamp o ID) e un campo INT16 per variabile di campo.</summary>
  Private Function tabella(ByVal tipo As Db.DatabaseTypes, ByVal stringa As String, ByVal vars As List(Of Campo.Variabile), Optional ByVal dueVie As Boolean = False) As Db.Dispositivo
    Dim conn As New Db.Connessione With {.Name = "DB", .TipoConnessione = tipo, .StringaConnessione = stringa, .WatchTime = 1}
    mApp.Progetto.DatabaseProject.Connessioni.Add(conn)
    Dim disp As New Db.Dispositivo With {.Name = mTabella, .BidirectionalUpdate = dueVie, .SamplingTime = Landador.Controlli.SyncTimer.Intervals.i1sec}
    conn.Dispositivi.Add(disp)
    disp.Variabili.Add(New Db.Variabile With {.Name = If(dueVie, Db.Variabile.IDName, Db.Variabile.TimestampName), .TipoDati = If(dueVie, 3, 8)})
    For Each v In vars
      Dim dbVar As New Db.Variabile With {.Name = v.Name, .TipoDati = Landador.Data.DatabaseDataType.INT16}
      disp.Variabili.Add(dbVar)
      mApp.Progetto.DatabaseMappings.Add(New Landador.Mapping.Mapping(New Landador.Mapping.ModbusMap(v), New Landador.Mapping.DatabaseMap(dbVar)))
    Next
    mApp.Progetto.CheckMappings()
    Return disp
  End Function

  ''' <summary>
  ''' Start: tabelle connesse (e trigger armati) prima della prima lettura del campo, come nella
  ''' finestra, dove gli eventi del campo passano dal suo thread dopo Start.
  ''' </summary>
  Private Sub avvia(Optional ByVal tabellePrima As Boolean = True)
    mApp.DriverAvviato = True
    If Not tabellePrima Then mApp.Progetto.ConnectAll() : Return
    mApp.Progetto.DatabaseProject.ConnectAll()
    For Each conn As Campo.Connessione In mApp.Progetto.Connessioni
      conn.Connetti()
    Next
  End Sub

  ''' <summary>Una connessione propria per leggere: quella del driver è in uso dai suoi timer.</summary>
  Private Shared Function lettore(ByVal conn As Db.Connessione) As DataLayer
    lettore = DataLayerFactory.GetInstance(CType(conn.TipoConnessione, DatabaseTypes), conn.StringaConnessione, False)
    lettore.Open()
  End Function

  Private Shared Function leggi(ByVal dl As DataLayer, ByVal sql As String) As DataTable
    dl.Sql = dl.ReplaceDelimiters(sql)
    leggi = dl.ExecuteDataTable()
    Assert.False(dl.IsError, dl.LastError)
  End Function

  Private Shared Function attendi(ByVal condizione As Func(Of Boolean), Optional ByVal secondi As Integer = 10) As Boolean
    Dim fine As Date = Now.AddSeconds(secondi)
    While Now < fine
      If condizione() Then Return True
      Threading.Thread.Sleep(100)
    End While
    Return condizione()
  End Function

  <Theory>
  <InlineData(Db.DatabaseTypes.MySql)>
  <InlineData(Db.DatabaseTypes.PostgreSQL)>
  <InlineData(Db.DatabaseTypes.SQLite)>
  <InlineData(Db.DatabaseTypes.TextFile)>
  Public Sub Campionamento_ScriveRigheConTimestampEValori(ByVal tipo As Db.DatabaseTypes)
    ModbusDevice.ModbusDevice.HoldingRegisters(10) = 1234
    Dim vars = variabiliDiCampo(10, 11)
    vars(1).Tipo = 3 ' registro d'ingresso fuori dal dispositivo: qualità cattiva
    vars(1).Indirizzo = 20000
    Dim stringa As String
    Select Case tipo
      Case Db.DatabaseTypes.MySql : stringa = MARIADB
      Case Db.DatabaseTypes.PostgreSQL : stringa = POSTGRESQL
      Case Db.DatabaseTypes.SQLite : stringa = "Data Source=" & Path.Combine(mCartella, "prova.db")
      Case Else : stringa = "Data Source=" & mCartella
    End Select
    Dim disp = tabella(tipo, stringa, vars)
    avvia()
    Assert.True(attendi(Function() vars(0).Status = Campo.StatoEnum.Connesso), "campo " & vars(0).Status.ToString())
    Dim t As DataTable
    Using dl = lettore(disp.Connessione)
      Assert.True(attendi(Function() leggi(dl, $"SELECT * FROM [{mTabella}]").Select($"HR10 = 1234").Length >= 2), dl.LastError)
      t = leggi(dl, $"SELECT * FROM [{mTabella}]")
    End Using
    Assert.Equal({"Timestamp", "HR10", "HR11"}, t.Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName))
    Dim riga = t.Select("HR10 = 1234").Last()
    Assert.True(riga.IsNull("HR11"))
    Dim ts As Date = Convert.ToDateTime(riga("Timestamp"), Globalization.CultureInfo.InvariantCulture)
    Assert.InRange(ts, Now.AddSeconds(-10), Now.AddSeconds(1))
    Assert.Equal(0, ts.Millisecond)
  End Sub

  ' Finestra database: una tabella nuova dalla sua finestra ha il campionamento proposto (30 sec) e il campo Timestamp.
  <Fact>
  Public Sub FinestraDatabase_NuovaTabellaCampionataOgni30Secondi()
    Dim conn As New Db.Connessione With {.Name = "DB", .TipoConnessione = Db.DatabaseTypes.TextFile, .StringaConnessione = "Data Source=" & mCartella}
    mApp.Progetto.DatabaseProject.Connessioni.Add(conn)
    Using owner As New Windows.Forms.Form, main As New Landador.Database.Finestre.frmDatabaseMain
      owner.Show()
      main.Show(owner)
      Using fd As New Landador.Database.Finestre.frmDispositivi(main.GetNodoConnessione(conn))
        fd.Show(main)
        fd.txtNome.Text = "TAB"
        fd.NavigationBar.btnOK.PerformClick()
      End Using
      main.Close()
    End Using
    Dim disp = conn.GetDispositivo("TAB")
    Assert.Equal(Landador.Controlli.SyncTimer.Intervals.i30sec, disp.SamplingTime)
    Assert.Equal({Db.Variabile.TimestampName}, disp.Variabili.Select(Function(v) v.Name))
  End Sub

  ' Finestra database: il doppio clic su una riga apre le proprietà di quel campo, sull'intestazione nulla.
  <Fact>
  Public Sub FinestraDatabase_DoppioClicSullaRigaApreIlCampo()
    Dim disp = tabella(Db.DatabaseTypes.TextFile, "Data Source=" & mCartella, variabiliDiCampo(10))
    Dim aperta As Db.Variabile = Nothing
    Using owner As New Windows.Forms.Form, main As New Landador.Database.Finestre.frmDatabaseMain, t As New Windows.Forms.Timer With {.Interval = 100}
      owner.Show()
      main.Show(owner)
      main.TV.SelectedNode = main.GetNodoDispositivo(disp)
      Dim g = main.grdVariabili
      Dim doppioClic = Sub(tipo As C1.Win.C1FlexGrid.HitTestTypeEnum, riga As Integer)
                         Dim y = Enumerable.Range(0, g.Height).First(Function(i) g.HitTest(30, i).Type = tipo AndAlso g.HitTest(30, i).Row = riga)
                         GetType(Windows.Forms.Control).GetMethod("OnMouseDown", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(g, {New Windows.Forms.MouseEventArgs(Windows.Forms.MouseButtons.Left, 2, 30, y, 0)})
                       End Sub
      AddHandler t.Tick, Sub()
                           Dim f = Windows.Forms.Application.OpenForms.OfType(Of Landador.Database.Finestre.frmVariabili)().FirstOrDefault()
                           If f IsNot Nothing Then aperta = f.Variabile : f.Close()
                         End Sub
      t.Start()
      doppioClic(C1.Win.C1FlexGrid.HitTestTypeEnum.ColumnHeader, 0)
      Assert.Null(aperta)
      doppioClic(C1.Win.C1FlexGrid.HitTestTypeEnum.Cell, 2)
      main.Close()
    End Using
    Assert.Same(disp.Variabili(1), aperta)
  End Sub

  ' Finestra di mappatura: una mappatura tolta sparisce dal progetto e i suoi capi non si passano più valori.
  <Fact>
  Public Sub Mappatura_TolteNonPassaPiuValori()
    Dim disp = tabella(Db.DatabaseTypes.TextFile, "Data Source=" & mCartella, variabiliDiCampo(40))
    Dim m = mApp.Progetto.DatabaseMappings(0)
    Landador.Controlli.Renderer.Utils.SetManagerRenderer(Landador.Controlli.Renderer.Utils.RendererType.Office_2007)
    Using frm As New Windows.Forms.Form, ctl As New Landador.Database.DatabaseControl
      frm.Controls.Add(ctl)
      frm.Show()
      ctl.UpdateTV(mApp.Progetto.DatabaseProject, mApp.Progetto.DatabaseMappings)
      Assert.Equal(2, ctl.grd.Rows.Count)
      ctl.grd.Rows(1).Selected = True
      ctl.cmsElimina.PerformClick()
    End Using
    Assert.Empty(mApp.Progetto.DatabaseMappings)
    Assert.Empty(mApp.Progetto.DatabaseProject.DictionaryVars)
    Assert.Null(m.Map1.MappedVar)
    Assert.Null(m.Map2.MappedVar)
  End Sub

  ' Finestra di mappatura, rilasci fuori dalle righe: righe spostate sull'intestazione o oltre l'ultima riga
  ' restano dove sono; variabili di campo rilasciate sull'ultima riga mappano solo le righe che ci sono.
  <Fact>
  Public Sub Mappatura_RilascioFuoriDalleRigheNonPerdeMappature()
    Dim campo = variabiliDiCampo(50, 51)
    Dim disp = tabella(Db.DatabaseTypes.TextFile, "Data Source=" & mCartella, campo)
    Dim mappe = mApp.Progetto.DatabaseProject.DictionaryVars
    Landador.Controlli.Renderer.Utils.SetManagerRenderer(Landador.Controlli.Renderer.Utils.RendererType.Office_2007)
    Using owner As New Windows.Forms.Form, frm As New Landador.Finestre.frmDatabaseMapping(mApp)
      owner.Show()
      frm.Show(owner)
      Dim g = frm.ctlDatabase.grd
      Dim rilascia = Sub(dati As Object, riga As Integer)
                       Dim y = Enumerable.Range(0, g.Height).First(Function(i) g.HitTest(30, i).Row = riga)
                       Dim p = g.PointToScreen(New Drawing.Point(30, y))
                       GetType(Windows.Forms.Control).GetMethod("OnDragDrop", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(g, {New Windows.Forms.DragEventArgs(New Windows.Forms.DataObject(dati), 0, p.X, p.Y, Windows.Forms.DragDropEffects.Move, Windows.Forms.DragDropEffects.Move)})
                     End Sub
      g.Rows(1).Selected = True
      g.Rows(2).Selected = True
      rilascia("InternalDrop", 0)
      rilascia("InternalDrop", 2)
      Assert.Equal("FIELD.DEV.HR50", mappe(disp.Variabili(1)).Map1.ParametersToString)
      Assert.Equal("FIELD.DEV.HR51", mappe(disp.Variabili(2)).Map1.ParametersToString)
      rilascia(campo, 2)
      frm.Close()
    End Using
    ' L'albero di campo della finestra lega connessione e dispositivo a FormMain, qui forse già chiusa da un altro test.
    mApp.Progetto.Connessioni(0).Target = Nothing
    mApp.Progetto.Connessioni(0).Dispositivi(0).Target = Nothing
    Assert.Equal("FIELD.DEV.HR50", mappe(disp.Variabili(2)).Map1.ParametersToString)
    Assert.Equal(2, mApp.Progetto.DatabaseMappings.Count)
  End Sub

  ' Finestra database, menu Modifica sulla griglia dei campi: la riga 1 di una tabella a due vie (ID) non si
  ' può togliere, come il Timestamp delle altre; Proprietà sulla griglia vuota di una connessione non fa nulla.
  <Fact>
  Public Sub FinestraDatabase_MenuModificaSullaGrigliaDeiCampi()
    Dim disp = tabella(Db.DatabaseTypes.TextFile, "Data Source=" & mCartella, variabiliDiCampo(10), dueVie:=True)
    Using owner As New Windows.Forms.Form, main As New Landador.Database.Finestre.frmDatabaseMain
      owner.Show()
      main.Show(owner)
      main.TabControl.SelectedTab = main.tpVariabili
      Dim g = main.grdVariabili
      Dim clic = Sub(y As Integer) GetType(Windows.Forms.Control).GetMethod("OnMouseDown", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(g, {New Windows.Forms.MouseEventArgs(Windows.Forms.MouseButtons.Left, 1, 30, y, 0)})
      main.TV.SelectedNode = main.GetNodoDispositivo(disp)
      clic(Enumerable.Range(0, g.Height).First(Function(i) g.HitTest(30, i).Type = C1.Win.C1FlexGrid.HitTestTypeEnum.Cell AndAlso g.HitTest(30, i).Row = 1))
      Assert.Same(g, main.ActiveControl)
      Assert.False(main.msEditElimina.Enabled)
      main.TV.SelectedNode = main.GetNodoConnessione(disp.Connessione)
      clic(g.Height - 5)
      main.msEditProprietà.PerformClick()
      main.Close()
    End Using
  End Sub

  ' Tabella a trigger: un campione sul fronte di salita della variabile di trigger (il primo valore letto non conta).
  <Fact>
  Public Sub Trigger_ScriveSulFronteDiSalita()
    ModbusDevice.ModbusDevice.HoldingRegisters(30) = 0
    ModbusDevice.ModbusDevice.HoldingRegisters(31) = 55
    Dim disp = tabella(Db.DatabaseTypes.SQLite, "Data Source=" & Path.Combine(mCartella, "trigger.db"), variabiliDiCampo(30, 31))
    disp.Variabili(1).TipoDati = Landador.Data.DatabaseDataType.BOOLEAN
    disp.TriggerVar = disp.Variabili(1).ToString()
    avvia()
    Using dl = lettore(disp.Connessione)
      Dim righe = Function() leggi(dl, $"SELECT * FROM [{mTabella}]").Rows.Count
      Assert.True(attendi(Function() disp.Variabili(1).Status = Db.StatoEnum.Connesso))
      Threading.Thread.Sleep(1500)
      Assert.Equal(0, righe())
      ModbusDevice.ModbusDevice.HoldingRegisters(30) = 1
      Assert.True(attendi(Function() righe() = 1))
      ModbusDevice.ModbusDevice.HoldingRegisters(30) = 0
      Threading.Thread.Sleep(1500)
      Assert.Equal(1, righe())
      Assert.Equal(55, CInt(leggi(dl, $"SELECT * FROM [{mTabella}]").Rows(0)("HR31")))
    End Using
  End Sub

  ' Tabella a due vie: il valore del campo va nella riga 1, un valore cambiato nel database torna al campo.
  <Fact>
  Public Sub DueVie_ValoreCambiatoNelDatabaseScrittoAlCampo()
    ModbusDevice.ModbusDevice.HoldingRegisters(20) = 5
    Dim disp = tabella(Db.DatabaseTypes.MySql, MARIADB, variabiliDiCampo(20), dueVie:=True)
    avvia()
    Using dl = lettore(disp.Connessione)
      Assert.True(attendi(Function() leggi(dl, $"SELECT * FROM [{mTabella}] WHERE [ID] = 1 AND [HR20] = 5").Rows.Count = 1), dl.LastError)
      dl.Sql = dl.ReplaceDelimiters($"UPDATE [{mTabella}] SET [HR20] = 77 WHERE [ID] = 1")
      dl.ExecuteNonQuery()
    End Using
    Assert.True(attendi(Function() ModbusDevice.ModbusDevice.HoldingRegisters(20) = 77))
  End Sub

  ' Connessione fallita: DatabaseError (nel log) e nuovi tentativi ogni WatchTime finché il database non c'è,
  ' anche dove il provider non segnala la chiusura (PostgreSQL).
  <Theory>
  <InlineData(Db.DatabaseTypes.MySql, MARIADB)>
  <InlineData(Db.DatabaseTypes.PostgreSQL, POSTGRESQL)>
  Public Sub ConnessioneFallita_SollevaDatabaseErrorERiprova(ByVal tipo As Db.DatabaseTypes, ByVal stringa As String)
    Dim disp = tabella(tipo, stringa.Replace("Password=landador", "Password=sbagliata"), variabiliDiCampo(10))
    Dim errori As Integer
    AddHandler disp.Connessione.DataLayer.DatabaseError, Sub(s, e) errori += 1
    avvia(tabellePrima:=False)
    Assert.True(attendi(Function() errori >= 2))
    Assert.Equal(Db.StatoEnum.Errore, disp.Connessione.Status)
  End Sub

  ' Stop durante un campione (la tabella bloccata da un'altra connessione lo trattiene): la disconnessione
  ' attende che finisca, il campione è scritto e la connessione resta Disconnesso, senza errori.
  <Fact>
  Public Sub Arresto_DuranteUnCampioneLoLasciaFinire()
    Dim disp = tabella(Db.DatabaseTypes.MySql, MARIADB, variabiliDiCampo(10))
    avvia()
    Using dl = lettore(disp.Connessione), processi = lettore(disp.Connessione)
      Assert.True(attendi(Function() leggi(dl, $"SELECT * FROM [{mTabella}]").Rows.Count > 0), dl.LastError)
      Dim righe = leggi(dl, $"SELECT * FROM [{mTabella}]").Rows.Count
      leggi(dl, $"LOCK TABLES [{mTabella}] WRITE")
      Assert.True(attendi(Function() leggi(processi, "SELECT INFO FROM information_schema.PROCESSLIST WHERE INFO LIKE 'INSERT%'").Rows.Count = 1))
      Dim sblocco As New Threading.Thread(Sub()
                                              Threading.Thread.Sleep(1000)
                                              leggi(dl, "UNLOCK TABLES")
                                            End Sub)
      sblocco.Start()
      mApp.DriverAvviato = False
      disp.Connessione.Disconnetti()
      sblocco.Join()
      Threading.Thread.Sleep(500)
      Assert.Equal(Db.StatoEnum.Disconnesso, disp.Connessione.Status)
      Assert.Equal(righe + 1, leggi(dl, $"SELECT * FROM [{mTabella}]").Rows.Count)
    End Using
  End Sub

  ' Senza la licenza database (Reg.License la rifiuta) si scrivono i 100 campioni demo e poi nessuno.
  <Fact>
  Public Sub SenzaLicenza_DopoICampioniDemoNonScrivePiu()
    Assert.False(mApp.License.Option3LicenseIsOK)
    Dim disp = tabella(Db.DatabaseTypes.TextFile, "Data Source=" & mCartella, variabiliDiCampo(10))
    disp.SamplingTime = Landador.Controlli.SyncTimer.Intervals.MILLI_5
    avvia(tabellePrima:=False)
    Dim csv As String = Path.Combine(mCartella, mTabella & ".csv")
    ' Letto senza impedire la scrittura: un file aperto dal test farebbe perdere un campione al driver.
    Dim righe = Function()
                  If Not File.Exists(csv) Then Return 0
                  Using r As New StreamReader(New FileStream(csv, FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
                    Return r.ReadToEnd().Split({Environment.NewLine}, StringSplitOptions.RemoveEmptyEntries).Length - 1
                  End Using
                End Function
    Assert.True(attendi(Function() righe() >= 100))
    Threading.Thread.Sleep(1000)
    Assert.Equal(100, righe())
  End Sub

End Class
