Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports Landador.Driver
Imports Landador.Modbus

''' <summary>
''' Il gateway: una variabile di campo letta dal dispositivo di prova, mappata su un holding
''' register di uno slave del progetto, letta e scritta da un master Modbus TCP su 127.0.0.1.
''' </summary>
Public Class GatewayTests

    ''' <summary>Il dispositivo di prova (in processo), solo su TCP, avviato una volta.</summary>
    Private Shared ReadOnly mPortaDispositivo As Integer = avviaDispositivo()

    Public Sub New()
        ' xUnit runs this for each test, so the application is ready before every test body.
        Applicazione.Pronta()
    End Sub

    Private Shared Function avviaDispositivo() As Integer
        ' The function name holds the result: the free port, which is passed to the in-process
        ' device as tcp=port alongside unit 1.
        avviaDispositivo = portaLibera()
        ModbusDevice.ModbusDevice.Start({"unit=1", $"tcp={avviaDispositivo}"})
    End Function

    Private Shared Function portaLibera() As Integer
        ' Binding port 0 makes the OS pick a free loopback port. The port is read and then
        ' released for the caller.
        Dim l As New TcpListener(IPAddress.Loopback, 0)
        l.Start()
        portaLibera = CType(l.LocalEndpoint, IPEndPoint).Port
        l.Stop()
    End Function

    ''' <summary>
    ''' Un progetto con la connessione al dispositivo di prova (il suo holding register 2, base 1) e uno
    ''' slave con 10 holding register da 1, su cui la variabile di campo è mappata al registro 3
    ''' come fa frmModbusMapping.
    ''' </summary>
    Private Function progetto(portaSlave As Integer) As Project
        Dim p As New Project()
        Dim conn As New Connessione With {.Name = "Conn", .TipoConnessione = TipiConnessione.ConnTCP, .HostRemoto = "127.0.0.1", .PortaRemota = mPortaDispositivo}
        p.Connessioni.Add(conn)
        Dim disp As New Dispositivo With {.Name = "Disp", .Indirizzo = 1, .Attivo = True}
        conn.Dispositivi.Add(disp)
        ' Base-1 address 2 is the device's HoldingRegisters(1), which the first test sets and then
        ' checks.
        Dim v As New Variabile With {.Name = "Livello", .Tipo = ProtocolArea.OutputRegister, .Indirizzo = 2, .Datatype = ProtocolDataType.TYPE_INT, .Attivo = True}
        disp.Variabili.Add(v)
        Dim slave As New ModbusSlave With {.Name = "Slave1", .Port = portaSlave}
        Dim area As New MemoryArea With {.Name = "Area1", .AreaType = MemoryAreaType.HoldingRegisters, .StartAddress = 1, .Size = 10}
        slave.MemoryAreas.Add(area)
        p.Slaves.Add(slave)
        ' AddressBase1 3 is register 2 in the base-0 addressing a Modbus master sends.
        Dim mv As New Variable With {.Name = "0", .AddressBase1 = 3, .DataType = ModbusSlaveDataType.TYPE_INT}
        area.Variables.Add(mv)
        Dim m As New Landador.Mapping.Mapping(New Landador.Mapping.ModbusMap(v), New Landador.Mapping.ModbusSlaveMap(mv))
        p.Mappings.Add(m)
        ' DictionaryVars indexes the mapping by slave variable, and the restore test expects it to
        ' be rebuilt.
        p.DictionaryVars.Add(mv, m)
        Return p
    End Function

    Private Shared Function richiesta(stream As NetworkStream, ParamArray pdu As Byte()) As Byte()
        ' The frame is an MBAP header plus the PDU. Bytes 0-4 stay 0, byte 5 counts the unit plus
        ' the PDU, and byte 6 is unit 1. For {3, 0, 2, 0, 1} the frame is 12 bytes with byte 5 =
        ' 6. Only the low length byte is set.
        Dim frame(pdu.Length + 6) As Byte
        frame(5) = CByte(pdu.Length + 1)
        frame(6) = 1
        Array.Copy(pdu, 0, frame, 7, pdu.Length)
        stream.Write(frame, 0, frame.Length)
        Dim header = leggi(stream, 7)
        ' The reply's byte 5 counts the unit id plus the PDU, so header(5) - 1 bytes remain, and
        ' they are the response PDU.
        Return leggi(stream, header(5) - 1)
    End Function

    Private Shared Function leggi(stream As NetworkStream, n As Integer) As Byte()
        Dim b(n - 1) As Byte
        Dim letti = 0
        ' Read can return fewer bytes than asked for, so it loops. A result of 0 means the peer
        ' closed.
        While letti < n
            Dim r = stream.Read(b, letti, n - letti)
            If r = 0 Then Throw New EndOfStreamException()
            letti += r
        End While
        Return b
    End Function

    Private Shared Function attendi(condizione As Func(Of Boolean)) As Boolean
        Dim limite = Now.AddSeconds(8)
        ' Polls for up to 8 s. The condition's last evaluation is returned, so a success at the
        ' deadline still counts.
        While Not condizione() AndAlso Now < limite
            Threading.Thread.Sleep(50)
        End While
        Return condizione()
    End Function

    <Fact>
    Public Sub Master_LeggeIlCampoDalloSlave_LaSuaScritturaArrivaAlDispositivo()
        ModbusDevice.ModbusDevice.HoldingRegisters(1) = 4321
        Dim porta = portaLibera()
        Using p = progetto(porta)
            p.ConnectAll()
            Try
                Using master As New TcpClient("127.0.0.1", porta)
                    Dim s = master.GetStream()
                    s.ReadTimeout = 5000
                    ' Reads one register at base-0 address 2. The reply 3, 2, &H10, &HE1 carries
                    ' &H10E1 = 4321. It is polled because the slave has the field value only after
                    ' the driver's first read.
                    Assert.True(attendi(Function() richiesta(s, 3, 0, 2, 0, 1).SequenceEqual(New Byte() {3, 2, &H10, &HE1})), "valore del campo nello slave")
                    ' Writes &H012C = 300 to register 2 with function 6. The reply echoes the
                    ' request.
                    Assert.Equal(New Byte() {6, 0, 2, &H1, &H2C}, richiesta(s, 6, 0, 2, &H1, &H2C))
                    Assert.True(attendi(Function() ModbusDevice.ModbusDevice.HoldingRegisters(1) = 300), "scrittura del master nel dispositivo")
                    ' Fuori dall'area (registri 10-11 in base 0): eccezione 02.
                    Assert.Equal(New Byte() {&H83, 2}, richiesta(s, 3, 0, 9, 0, 2))
                End Using
            Finally
                p.DisconnectAll()
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' frmModbusMapping: un booleano e tre interi trascinati sul registro 1 vanno a 1.0, 2, 3 e 4,
    ''' senza buchi; il registro 3 mappato prima è sostituito, la variabile del registro 5 resta.
    ''' </summary>
    <Fact>
    Public Sub Trascinamento_BooleanoEInteriSenzaBuchi()
        Dim app = Applicazione.Pronta()
        ' The application's project is swapped for a test one. The Finally block disposes the test
        ' project and restores the original.
        Dim prima = app.Progetto
        app.Progetto = progetto(1502)
        Try
            Dim disp = app.Progetto.Connessioni(0).Dispositivi(0)
            disp.Variabili.Insert(0, New Variabile With {.Name = "Allarme", .Tipo = ProtocolArea.OutputRegister, .Indirizzo = 1, .Datatype = ProtocolDataType.TYPE_BOOLEAN})
            For Each nome In {"Portata", "Pressione"}
                disp.Variabili.Add(New Variabile With {.Name = nome, .Tipo = ProtocolArea.OutputRegister, .Indirizzo = 3, .Datatype = ProtocolDataType.TYPE_INT})
            Next
            ' The drag payload, in list order: Allarme, Livello, Portata, Pressione.
            Dim vars = disp.Variabili.Cast(Of Variabile).ToList()
            Dim area = app.Progetto.Slaves(0).MemoryAreas(0)
            ' A slave variable at register 5, beyond the four registers the drop fills, must keep
            ' its place.
            area.Variables.Add(New Variable With {.Name = "x", .AddressBase1 = 5, .DataType = ModbusSlaveDataType.TYPE_INT})
            Using owner As New Windows.Forms.Form(), f As New Landador.Finestre.frmModbusMapping(app)
                ' Il renderer delle barre, come lo imposta la finestra principale.
                Landador.Controlli.Renderer.Utils.SetManagerRenderer(Landador.Controlli.Renderer.Utils.RendererType.Office_2007)
                owner.Show()
                f.Show(owner)
                Dim grd = f.ModbusSlave.Controls.OfType(Of Windows.Forms.DataGridView)().Single()
                ' A drop point 5 pixels inside row 0 of the slave grid, in screen coordinates as
                ' DragEventArgs carries them.
                Dim p = grd.PointToScreen(grd.GetRowDisplayRectangle(0, False).Location + New Drawing.Size(5, 5))
                Dim rilascio As New Windows.Forms.DragEventArgs(New Windows.Forms.DataObject(vars), 0, p.X, p.Y, Windows.Forms.DragDropEffects.Move, Windows.Forms.DragDropEffects.Move)
                ' OnDragDrop is protected, so reflection calls it to run the grid's drop handling
                ' without a real drag.
                GetType(Windows.Forms.Control).GetMethod("OnDragDrop", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(grd, {rilascio})
            End Using
            ' Bit -1 marks a whole-register variable. The boolean takes bit 0 of register 1 and
            ' the integers take registers 2-4, while x stays at 5.
            Assert.Equal({"5.-1", "1.0", "2.-1", "3.-1", "4.-1"}, area.Variables.Select(Function(v) $"{v.AddressBase1}.{v.Bit}"))
            ' There are four mappings: the earlier one to register 3 is gone, and the dropped
            ' variables account for the rest.
            Assert.Equal(4, app.Progetto.Mappings.Count)
        Finally
            app.Progetto.Dispose()
            app.Progetto = prima
        End Try
    End Sub

    <Fact>
    Public Sub Mappature_SalvateERicaricate()
        Dim nomeFile = Path.Combine(Path.GetTempPath(), "landador-" & System.Guid.NewGuid().ToString("N") & ".mosX")
        ' Port 1502 is never opened here, because the project is only saved.
        progetto(1502).Save(nomeFile)
        Using p = Project.Restore(nomeFile)
            Dim m = p.Mappings.Single()
            ' Each side of a mapping is stored as a name path: connection, device and variable, or
            ' slave, area and variable.
            Assert.Equal({"Conn", "Disp", "Livello"}, m.ParametersMap1)
            Assert.Equal({"Slave1", "Area1", "0"}, m.ParametersMap2)
            Dim mv = p.Slaves("Slave1").MemoryAreas("Area1").Variables("0")
            Assert.Same(m, p.DictionaryVars(mv))
            ' Restore links Map1 back to the same Map2 object.
            Assert.Same(m.Map2, m.Map1.MappedVar)
            Assert.Equal(3, mv.AddressBase1)
        End Using
        File.Delete(nomeFile)
    End Sub

End Class
