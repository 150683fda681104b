Imports Landador.Driver
Imports Dev = ModbusDevice.ModbusDevice

''' <summary>
''' Il driver Modbus master per intero (Project → Connessione → Dispositivo → Variabile, ConnectAll)
''' contro il dispositivo di prova in processo.
''' </summary>
<Collection("ModbusDevice")>
Public Class DriverTests

    ''' <summary>
    ''' Fixture shared by every test in the ModbusDevice collection. The tests take only its
    ''' listening ports (TcpPort, UdpPort, RtuTcpPort) and the pseudo-terminal path PtyA from it,
    ''' and they set the device's memory directly through the shared Dev members.
    ''' </summary>
    Private ReadOnly mDevice As ModbusDeviceFixture

    ''' <summary>
    ''' xUnit creates a new instance for each test, so Applicazione.Pronta runs before every test
    ''' body.
    ''' </summary>
    Public Sub New(device As ModbusDeviceFixture)
        mDevice = device
        Applicazione.Pronta()
    End Sub

#Region "Progetto di prova"
    Private Shared Function connessione(project As Project, tipo As TipiConnessione, port As Integer) As Connessione
        ' The name comes from the count taken before Add, so connections are named C0, C1, and so
        ' on within a project. The host is always loopback, and the port picks the fixture
        ' listener for the transport.
        Dim c As New Connessione With {.Name = "C" & project.Connessioni.Count, .TipoConnessione = tipo,
                                       .HostRemoto = "127.0.0.1", .PortaRemota = port, .WatchTime = 1}
        project.Connessioni.Add(c)
        Return c
    End Function

    Private Shared Function dispositivo(c As Connessione, Optional unit As Integer = 1) As Dispositivo
        ' Timeout 300 with Retries 2 is what the timeout test counts on: one request plus two
        ' retries gives three read requests and about 900 ms before the device goes offline. The
        ' unit defaults to 1, and the timeout test passes 9 to get no answer.
        Dim d As New Dispositivo With {.Name = "D" & c.Dispositivi.Count, .Indirizzo = unit, .Attivo = True,
                                       .MaxByteData = 240, .Timeout = 300, .Retries = 2}
        c.Dispositivi.Add(d)
        Return d
    End Function

    Private Shared Function variabile(d As Dispositivo, area As Integer, indirizzo As Integer, tipo As ProtocolDataType,
                                      Optional bit As Integer = 0, Optional length As Integer = 0) As Variabile
        ' As the tests use them, area 4 is holding registers, 3 is input registers, 0 is coils and
        ' 1 is discrete inputs. Addresses are base 1, so address 101 reads
        ' Dev.HoldingRegisters(100). Names follow creation order (V0, V1, …), and the command test
        ' depends on that.
        Dim v As New Variabile With {.Name = "V" & d.Variabili.Count, .Tipo = area, .Indirizzo = indirizzo,
                                     .Datatype = tipo, .Bit = bit, .Attivo = True, .RefreshTime = 100}
        ' Length is set only for a positive argument, so other types keep the default that
        ' Variabile gives them.
        If length > 0 Then v.Length = length
        d.Variabili.Add(v)
        Return v
    End Function

    ''' <summary>Aspetta la condizione al più 5 s.</summary>
    Private Shared Function attendi(condizione As Func(Of Boolean)) As Boolean
        ' Polls every 20 ms and returns False after 5 s instead of throwing. Callers either assert
        ' the result or let the following asserts report which value was wrong.
        Dim watch = Stopwatch.StartNew()
        Do Until condizione()
            If watch.ElapsedMilliseconds > 5000 Then Return False
            Threading.Thread.Sleep(20)
        Loop
        Return True
    End Function
#End Region

    <Fact>
    Public Sub Tcp_LeggeOgniAreaEOgniTipo()
        ' These are base-0 device addresses, one below the variables' base-1 addresses. Worked
        ' values: &HFFFE as a signed word is -2; &H0001 then &HE240 gives &H0001E240 = 123456 with
        ' the high word first; &H3FC0 then 0 is the IEEE single 1.5; &H1234 read as BCD is 1234;
        ' &H20 has only bit 5 set.
        Dev.HoldingRegisters(100) = CUShort(1234)
        Dev.HoldingRegisters(101) = &HFFFE
        Dev.HoldingRegisters(102) = &H1 : Dev.HoldingRegisters(103) = &HE240
        Dev.HoldingRegisters(104) = &H3FC0 : Dev.HoldingRegisters(105) = 0
        Dev.HoldingRegisters(106) = &H1234
        Dev.HoldingRegisters(107) = &H20
        ' Three registers carry the five expected characters, two per register with the high byte
        ' first. The trailing 0 byte falls outside the length of 5.
        Dev.HoldingRegisters(108) = &H4845 : Dev.HoldingRegisters(109) = &H4C4C : Dev.HoldingRegisters(110) = &H4F00
        ' The same 123456 stored low word first, read by the SwapWord device below.
        Dev.HoldingRegisters(120) = &HE240 : Dev.HoldingRegisters(121) = &H1
        Dev.InputRegisters(200) = 65000
        Dev.Coils(300) = True : Dev.Coils(301) = False
        Dev.Inputs(400) = True

        Dim p As New Project
        Dim c = connessione(p, TipiConnessione.ConnTCP, mDevice.TcpPort)
        Dim d = dispositivo(c)
        ' Each expected value has the exact type the driver stores: Short for TYPE_INT, Integer
        ' for TYPE_LONG and TYPE_BCD, Single for TYPE_REAL, UShort for TYPE_UINT. Equals fails on
        ' a type mismatch even when the numbers are equal.
        Dim attesi As New Dictionary(Of Variabile, Object) From {
            {variabile(d, 4, 101, ProtocolDataType.TYPE_INT), 1234S},
            {variabile(d, 4, 102, ProtocolDataType.TYPE_INT), -2S},
            {variabile(d, 4, 103, ProtocolDataType.TYPE_LONG), 123456},
            {variabile(d, 4, 105, ProtocolDataType.TYPE_REAL), 1.5F},
            {variabile(d, 4, 107, ProtocolDataType.TYPE_BCD), 1234},
            {variabile(d, 4, 108, ProtocolDataType.TYPE_BOOLEAN, bit:=5), True},
            {variabile(d, 4, 108, ProtocolDataType.TYPE_BOOLEAN, bit:=4), False},
            {variabile(d, 4, 109, ProtocolDataType.TYPE_STRING, length:=5), "HELLO"},
            {variabile(d, 3, 201, ProtocolDataType.TYPE_UINT), 65000US},
            {variabile(d, 0, 301, ProtocolDataType.TYPE_BOOLEAN), True},
            {variabile(d, 0, 302, ProtocolDataType.TYPE_BOOLEAN), False},
            {variabile(d, 1, 401, ProtocolDataType.TYPE_BOOLEAN), True}}
        ' A second device on the same connection and unit differs only by SwapWord, so it reads
        ' registers 120-121 low word first.
        Dim swap = dispositivo(c)
        swap.SwapWord = True
        attesi.Add(variabile(swap, 4, 121, ProtocolDataType.TYPE_LONG), 123456)

        p.ConnectAll()
        Try
            ' The wait result is ignored. If time runs out, the loop below reports the variable
            ' whose value or status differs.
            attendi(Function() attesi.Keys.All(Function(v) v.Status = StatoEnum.Connesso AndAlso attesi(v).Equals(v.Value)))
            For Each v In attesi.Keys
                Assert.Equal(attesi(v), v.Value)
                Assert.Equal(StatoEnum.Connesso, v.Status)
            Next
            Assert.True(d.CounterReadRequests > 0)
            Assert.Equal(0UI, d.CounterReadErrors)
        Finally
            ' Being in Finally, the connections close even when an assertion fails, before the
            ' next test uses the shared device.
            p.DisconnectAll()
        End Try
    End Sub

    <Fact>
    Public Sub Tcp_ScriveRegistroBitECoil()
        ' Register 140 starts at &H101, so the expected &H109 shows that writing bit 3 leaves bits
        ' 0 and 8 set.
        Dev.HoldingRegisters(130) = 0 : Dev.HoldingRegisters(140) = &H101 : Dev.Coils(310) = False
        Dim p As New Project
        Dim d = dispositivo(connessione(p, TipiConnessione.ConnTCP, mDevice.TcpPort))
        Dim registro = variabile(d, 4, 131, ProtocolDataType.TYPE_INT)
        Dim bit = variabile(d, 4, 141, ProtocolDataType.TYPE_BOOLEAN, bit:=3)
        Dim coil = variabile(d, 0, 311, ProtocolDataType.TYPE_BOOLEAN)
        p.ConnectAll()
        Try
            ' Writes begin only after the first reads have connected every variable.
            Assert.True(attendi(Function() d.Variabili.All(Function(v) v.Status = StatoEnum.Connesso)))
            ' A TYPE_INT variable accepts the Integer 4321 and reads it back as Short 4321S.
            Assert.True(registro.WriteValue(CObj(4321)))
            Assert.True(bit.WriteValue(CObj(True)))
            Assert.True(coil.WriteValue(CObj(True)))
            Assert.True(attendi(Function() Dev.HoldingRegisters(130) = 4321 AndAlso Dev.HoldingRegisters(140) = &H109 AndAlso Dev.Coils(310)))
            Assert.True(attendi(Function() bit.Value.Equals(True) AndAlso registro.Value.Equals(4321S)))
            ' There is one write request per WriteValue call, including the single bit inside a
            ' register.
            Assert.Equal(3UI, d.CounterWriteRequests)
        Finally
            p.DisconnectAll()
        End Try
    End Sub

    <Fact>
    Public Sub Tcp_Timeout_RitentaPoiDispositivoOffline()
        Dim p As New Project
        ' l'unità 9 non risponde
        Dim d = dispositivo(connessione(p, TipiConnessione.ConnTCP, mDevice.TcpPort), unit:=9)
        Dim v = variabile(d, 4, 1, ProtocolDataType.TYPE_INT)
        ' Timed from before ConnectAll, so the range below covers the connect plus all three
        ' timed-out attempts.
        Dim watch = Stopwatch.StartNew()
        p.ConnectAll()
        Try
            Assert.True(attendi(Function() Not d.Online AndAlso d.CounterReadErrors > 0))
            Assert.InRange(watch.ElapsedMilliseconds, 800, 3000)
            ' The three requests are the first try plus Retries 2, and together they count as a
            ' single read error.
            Assert.Equal(3UI, d.CounterReadRequests)
            Assert.Equal(1UI, d.CounterReadErrors)
            Assert.Equal(StatoEnum.Errore, d.Status)
            Assert.NotEqual(StatoEnum.Connesso, v.Status)
        Finally
            p.DisconnectAll()
        End Try
    End Sub

    ''' <summary>Anche con l'opzione file attiva, se nessun comando file è in corso.</summary>
    <Theory>
    <InlineData(False)>
    <InlineData(True)>
    Public Sub Tcp_RispostaDiEccezione_VariabiliInErrore(leggeScriveFile As Boolean)
        Dim p As New Project
        Dim c = connessione(p, TipiConnessione.ConnTCP, mDevice.TcpPort)
        c.ReadWriteFile = leggeScriveFile
        Dim d = dispositivo(c)
        Dim buona = variabile(d, 4, 101, ProtocolDataType.TYPE_INT)
        ' indirizzo 10000 e 10001: oltre la memoria del dispositivo, eccezione 02
        Dim fuori = variabile(d, 3, 10000, ProtocolDataType.TYPE_LONG)
        p.ConnectAll()
        Try
            ' An exception reply puts only the out-of-range variable in error. The in-range
            ' variable on the same device stays connected.
            Assert.True(attendi(Function() fuori.Status = StatoEnum.Errore AndAlso buona.Status = StatoEnum.Connesso))
            Assert.True(d.CounterReadErrors >= 1UI)
            ' The device stays online after an exception reply, unlike after the timeouts of the
            ' previous test.
            Assert.True(d.Online)
        Finally
            p.DisconnectAll()
        End Try
    End Sub

    ''' <summary>Una connessione con l'intervallo di misura dell'uso della rete di 1500 ms.</summary>
    Private Class ConnessioneMisuraBreve
        Inherits Connessione
        Public Sub New()
            ' tmrUtilizzoRete is reachable from the subclass. An interval of 1500 fits three
            ' measurements inside the 5 s sleep below.
            tmrUtilizzoRete.Interval = 1500
        End Sub
    End Class

    ''' <summary>
    ''' Intervalli di misura dell'uso della rete senza comandi (l'unica variabile è disattivata):
    ''' ognuno si chiude da sé e la sua inattività (1002 ms a ogni giro di polling a vuoto) non passa
    ''' al successivo; prima si sommava e l'uso scendeva di un intervallo intero a ogni misura.
    ''' </summary>
    <Fact>
    Public Sub UtilizzoRete_IntervalliSenzaComandi()
        Dim p As New Project
        Dim c As New ConnessioneMisuraBreve With {.Name = "C0", .TipoConnessione = TipiConnessione.ConnTCP,
                                                  .HostRemoto = "127.0.0.1", .PortaRemota = mDevice.TcpPort, .WatchTime = 1}
        p.Connessioni.Add(c)
        ' With the only variable disabled, the device has nothing to poll, so every interval is
        ' idle time.
        variabile(dispositivo(c), 4, 1, ProtocolDataType.TYPE_INT).Attivo = False
        p.ConnectAll()
        Try
            ' tre misure: al più due giri a vuoto per intervallo, uso non sotto (1500 - 2004) / 1500
            Threading.Thread.Sleep(5000)
            ' With at most two idle rounds per interval, the lowest expected usage is (1500 -
            ' 2004) / 1500 = -0.336, and -0.5 leaves a margin below that.
            Assert.InRange(c.UtilizzoRete, -0.5, 1)
        Finally
            p.DisconnectAll()
        End Try
    End Sub

    <Theory>
    <InlineData(TipiConnessione.ConnComOnTcp)>
    <InlineData(TipiConnessione.ConnUDP)>
    Public Sub RtuSuTcpEUdp_LeggonoEScrivono(tipo As TipiConnessione)
        Dev.HoldingRegisters(150) = 7 : Dev.HoldingRegisters(151) = 0
        Dim p As New Project
        ' UDP uses the fixture's UDP port, and ConnComOnTcp uses its RTU-over-TCP port.
        Dim d = dispositivo(connessione(p, tipo, If(tipo = TipiConnessione.ConnUDP, mDevice.UdpPort, mDevice.RtuTcpPort)))
        Dim letta = variabile(d, 4, 151, ProtocolDataType.TYPE_UINT)
        Dim scritta = variabile(d, 4, 152, ProtocolDataType.TYPE_UINT)
        p.ConnectAll()
        Try
            Assert.True(attendi(Function() letta.Status = StatoEnum.Connesso AndAlso letta.Value.Equals(7US)))
            ' The written number depends on the enum value of the connection type, so each theory
            ' case puts its own value into register 151, which was reset to 0 above.
            scritta.WriteValue(CObj(999 + tipo))
            Assert.True(attendi(Function() Dev.HoldingRegisters(151) = 999 + tipo))
        Finally
            p.DisconnectAll()
        End Try
    End Sub

    <Fact>
    Public Sub SerialeRtu_SuPtyDiSocat()
        Dev.HoldingRegisters(160) = 4242
        ' The test relies on COM port 8 being resolved through LANDADOR_COM8, which points at the
        ' fixture's pseudo-terminal end, so no real serial port is needed.
        Environment.SetEnvironmentVariable("LANDADOR_COM8", mDevice.PtyA)
        Dim p As New Project
        Dim c = connessione(p, TipiConnessione.ConnCOM, 0)
        c.PortaCOM = 8
        Dim v = variabile(dispositivo(c), 4, 161, ProtocolDataType.TYPE_INT)
        p.ConnectAll()
        Try
            Assert.True(attendi(Function() v.Status = StatoEnum.Connesso AndAlso v.Value.Equals(4242S)))
        Finally
            p.DisconnectAll()
        End Try
    End Sub

    <Fact>
    Public Sub Progetto_SalvatoERipristinato()
        ' The temp file is named after the process id, so concurrent test processes do not share
        ' it.
        Dim file = IO.Path.Combine(IO.Path.GetTempPath(), $"landador-{Process.GetCurrentProcess().Id}.mosX")
        Dim p As New Project
        Dim c = connessione(p, TipiConnessione.ConnComOnTcp, 1503)
        Dim d = dispositivo(c, unit:=7)
        d.SwapWord = True
        variabile(d, 4, 109, ProtocolDataType.TYPE_STRING, length:=5)
        variabile(d, 3, 12, ProtocolDataType.TYPE_BOOLEAN, bit:=9)
        p.Save(file)
        ' The file is deleted right after Restore, so every check below runs only on the restored
        ' objects.
        Dim r = Project.Restore(file)
        IO.File.Delete(file)

        Dim rc = r.Connessioni.Single()
        Assert.Equal(TipiConnessione.ConnComOnTcp, rc.TipoConnessione)
        Assert.Equal(1503, rc.PortaRemota)
        Dim rd = rc.Dispositivi.Single()
        ' Restore rebuilds the parent links: the device points back to its connection and each
        ' checked variable to its device.
        Assert.Same(rc, rd.Connessione)
        Assert.Equal(7, rd.Indirizzo)
        Assert.True(rd.SwapWord)
        Assert.Equal({"V0", "V1"}, rd.Variabili.Select(Function(v) v.Name))
        Assert.Same(rd, rd.Variabili(0).Dispositivo)
        Assert.Equal(ProtocolDataType.TYPE_STRING, rd.Variabili(0).Datatype)
        Assert.Equal(5, rd.Variabili(0).Length)
        Assert.Equal(9, rd.Variabili(1).Bit)
        Assert.Equal(3, rd.Variabili(1).Tipo)
        Assert.True(rd.Variabili(0).Handle > 0)
    End Sub

    <Fact>
    Public Sub Simulazione_SenzaDispositivi_ValoriScrivibili()
        Dev.HoldingRegisters(170) = 5
        Dim p As New Project
        ' nessuno ascolta sulla porta 1
        Dim d = dispositivo(connessione(p, TipiConnessione.ConnTCP, 1))
        Dim v = variabile(d, 4, 171, ProtocolDataType.TYPE_INT)
        Dim ingresso = variabile(d, 3, 171, ProtocolDataType.TYPE_REAL)
        ' ConnectAll(True) runs in simulation: nothing listens on port 1, yet the connection and
        ' the variables report Connesso.
        p.ConnectAll(True)
        Try
            Assert.Equal(StatoEnum.Connesso, p.Connessioni(0).Status)
            Assert.Equal(StatoEnum.Connesso, v.Status)
            Assert.True(v.WriteValue(CObj(77)))
            Assert.Equal(77S, v.Value)
            ' anche un'area di sola lettura, come consente la griglia in simulazione
            Assert.True(ingresso.WriteValue(CObj(2.5F)))
            Assert.Equal(2.5F, ingresso.Value)
            ' The register that address 171 maps to must still hold 5 after 300 ms.
            Threading.Thread.Sleep(300)
            Assert.Equal(5US, Dev.HoldingRegisters(170))
        Finally
            p.DisconnectAll()
        End Try
        Assert.Equal(StatoEnum.Disconnesso, v.Status)
    End Sub

    ''' <summary>Un comando a scrittura singola: la scrittura tocca solo il registro o la coil della variabile.</summary>
    <Fact>
    Public Sub Comando_SingleVarWrite_ScriveSoloLaSuaVariabile()
        ' Register 180 holds V0 and lies inside the command block, so its &H1111 must survive the
        ' bit write to register 182. Register 182 starts at &HF00, and setting bit 2 gives &HF04.
        Dev.HoldingRegisters(180) = &H1111 : Dev.HoldingRegisters(181) = 0 : Dev.HoldingRegisters(182) = &HF00
        For i = 320 To 329 : Dev.Coils(i) = False : Next
        Dim p As New Project
        Dim d = dispositivo(connessione(p, TipiConnessione.ConnTCP, mDevice.TcpPort))
        variabile(d, 4, 181, ProtocolDataType.TYPE_INT)
        Dim bit = variabile(d, 4, 183, ProtocolDataType.TYPE_BOOLEAN, bit:=2)
        Dim coil = variabile(d, 0, 321, ProtocolDataType.TYPE_BOOLEAN)
        variabile(d, 0, 326, ProtocolDataType.TYPE_BOOLEAN)
        ' The block of three registers from base-1 address 181 covers V0 and the bit variable at
        ' 183. SingleVarWrite limits a write to the variable's own register.
        Dim registri As New Command With {.Indirizzo = 181, .Tipo = 4, .Lunghezza = 3, .SingleVarWrite = True}
        ' Commands find their variables by name, and these names match the ones the variabile
        ' helper gives in creation order.
        registri.NomeVariabili.AddRange({"V0", "V1"})
        Dim coils As New Command With {.Indirizzo = 321, .Tipo = 0, .Lunghezza = 10, .SingleVarWrite = True}
        coils.NomeVariabili.AddRange({"V2", "V3"})
        d.Commands.Add(registri)
        d.Commands.Add(coils)
        p.ConnectAll()
        Try
            Assert.True(attendi(Function() d.Variabili.All(Function(v) v.Status = StatoEnum.Connesso)))
            bit.WriteValue(CObj(True))
            coil.WriteValue(CObj(True))
            attendi(Function() Dev.HoldingRegisters(182) <> &HF00 AndAlso Dev.Coils(320))
            Assert.Equal(&HF04US, Dev.HoldingRegisters(182))
            Assert.Equal(&H1111US, Dev.HoldingRegisters(180))
            Assert.True(Dev.Coils(320))
        Finally
            p.DisconnectAll()
        End Try
    End Sub

    ''' <summary>Dopo un ordinamento della griglia per nome, una nuova partenza legge ancora per indirizzo.</summary>
    <Fact>
    Public Sub Riavvio_DopoOrdinamentoPerNome_LeggeInOrdineDiIndirizzo()
        Dim p As New Project
        Dim d = dispositivo(connessione(p, TipiConnessione.ConnTCP, mDevice.TcpPort))
        ' Names B, A, C at addresses 1, 3, 5 make the name order differ from the address order.
        For Each nv In {("B", 1), ("A", 3), ("C", 5)}
            variabile(d, 4, nv.Item2, ProtocolDataType.TYPE_INT).Name = nv.Item1
        Next
        ' The second start runs after the shared default comparer has been switched to sort by
        ' name.
        For Each prova In {1, 2}
            p.ConnectAll()
            Try
                Assert.True(attendi(Function() d.Variabili.All(Function(v) v.Status = StatoEnum.Connesso)), "avvio " & prova)
            Finally
                p.DisconnectAll()
            End Try
            ' come il clic sull'intestazione Nome della griglia variabili
            ComparaVariabile.Default.OrdinaPer(ComparaVariabile.TipoComparazione.Name)
        Next
    End Sub

    ''' <summary>
    ''' Risposte di un'altra unità con un'altra funzione: alla seconda la linea si riconnette e il
    ''' frame è scartato (prima lo si elaborava dopo lo smontaggio e il processo cadeva).
    ''' </summary>
    <Fact>
    Public Sub RispostaDaAltraUnita_RiconnetteSenzaElaborarla()
        ' A fake Modbus TCP server on a free loopback port. After each connection closes, the
        ' outer loop accepts the next one, so the driver can reconnect.
        Dim listener As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        listener.Start()
        Threading.Tasks.Task.Run(Sub()
                                     Do
                                         Dim s = listener.AcceptSocket(), b(259) As Byte
                                         Do While s.Receive(b) > 0
                                             ' Each reply echoes the transaction id with a length
                                             ' of 5, but answers as unit b(6)+1 with function 4
                                             ' and data bytes 0 and 42. For unit 1 the reply comes
                                             ' from unit 2.
                                             s.Send({b(0), b(1), 0, 0, 0, 5, CByte(b(6) + 1), 4, 2, 0, 42})
                                         Loop
                                     Loop
                                 End Sub)
        Dim p As New Project
        Dim c = connessione(p, TipiConnessione.ConnTCP, CType(listener.LocalEndpoint, Net.IPEndPoint).Port)
        Dim v = variabile(dispositivo(c), 4, 1, ProtocolDataType.TYPE_INT)
        p.ConnectAll()
        Try
            Threading.Thread.Sleep(1500)
            ' After 1.5 s the connection is up again, while the variable is not Connesso because
            ' no mismatched frame was taken as its value.
            Assert.Equal(StatoEnum.Connesso, c.Status)
            Assert.NotEqual(StatoEnum.Connesso, v.Status)
        Finally
            p.DisconnectAll()
            listener.Stop()
        End Try
    End Sub

End Class
