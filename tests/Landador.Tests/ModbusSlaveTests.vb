Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Xml.Serialization
Imports Landador.Modbus

Public Class ModbusSlaveTests
    Implements IDisposable

    Private ReadOnly mSlaves As New ModbusSlaves()
    Private ReadOnly mArea As New MemoryArea With {.Name = "HR", .AreaType = MemoryAreaType.HoldingRegisters, .StartAddress = 1, .Size = 10}
    Private ReadOnly mMaster As TcpClient

    Public Sub New()
        Dim libera As New TcpListener(IPAddress.Loopback, 0)
        libera.Start()
        Dim porta = CType(libera.LocalEndpoint, IPEndPoint).Port
        libera.Stop()
        Dim slave As New ModbusSlave With {.Name = "S1", .Port = porta}
        slave.MemoryAreas.Add(mArea)
        mSlaves.Add(slave)
        mSlaves.ConnectAll()
        mMaster = New TcpClient("127.0.0.1", porta)
        mMaster.GetStream().ReadTimeout = 5000
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        mMaster.Close()
        mSlaves.DisconnectAll()
    End Sub

    ''' <summary>Invia un PDU in un frame MBAP e ritorna il PDU di risposta.</summary>
    Private Function richiesta(ParamArray pdu As Byte()) As Byte()
        Dim frame(pdu.Length + 6) As Byte
        frame(1) = 7
        frame(5) = CByte(pdu.Length + 1)
        frame(6) = 1
        Array.Copy(pdu, 0, frame, 7, pdu.Length)
        Dim stream = mMaster.GetStream()
        stream.Write(frame, 0, frame.Length)
        Dim header = leggi(stream, 7)
        Assert.Equal(7, CInt(header(1)))
        Return leggi(stream, header(5) - 1)
    End Function

    Private Shared Function leggi(stream As Stream, n As Integer) As Byte()
        Dim b(n - 1) As Byte
        Dim letti = 0
        While letti < n
            Dim r = stream.Read(b, letti, n - letti)
            If r = 0 Then Throw New EndOfStreamException()
            letti += r
        End While
        Return b
    End Function

    <Fact>
    Public Sub Master_LeggeIlValoreDellaVariabile_ClientNumberContaLaConnessione()
        Dim v As New Variable With {.Name = "0", .AddressBase1 = 3, .DataType = ModbusSlaveDataType.TYPE_LONG}
        mArea.Variables.Add(v)
        v.Value = 123456
        Assert.Equal(New Byte() {3, 4, 0, 1, &HE2, &H40}, richiesta(3, 0, 2, 0, 2))
        Assert.Equal(1, mSlaves("S1").ClientNumber)
        mMaster.Close()
        Dim limite = Now.AddSeconds(5)
        While mSlaves(0).ClientNumber > 0 AndAlso Now < limite
            Threading.Thread.Sleep(20)
        End While
        Assert.Equal(0, mSlaves(0).ClientNumber)
    End Sub

    <Fact>
    Public Sub ScrittureFC6eFC16_NotificanoLaVariabile()
        Dim intero As New Variable With {.Name = "0", .AddressBase1 = 1, .DataType = ModbusSlaveDataType.TYPE_INT}
        Dim reale As New Variable With {.Name = "1", .AddressBase1 = 5, .DataType = ModbusSlaveDataType.TYPE_REAL}
        Dim bit As New Variable With {.Name = "2", .AddressBase1 = 8, .DataType = ModbusSlaveDataType.TYPE_BOOLEAN, .Bit = 3}
        Dim scritti As New List(Of Object)
        For Each v In {intero, reale, bit}
            mArea.Variables.Add(v)
            AddHandler v.Written, Sub(s, e) scritti.Add(CType(s, Variable).Value)
        Next
        Assert.Equal(New Byte() {6, 0, 0, &HFF, &HFE}, richiesta(6, 0, 0, &HFF, &HFE))
        ' 2.5F = &H40200000, parola alta per prima; il registro 8 ha il bit 3 acceso.
        Assert.Equal(New Byte() {16, 0, 4, 0, 4}, richiesta(16, 0, 4, 0, 4, 8, &H40, &H20, 0, 0, 0, 0, 0, 8))
        Assert.Equal(New Object() {CShort(-2), 2.5F, True}, scritti.ToArray())
    End Sub

    <Fact>
    Public Sub FuoriAreaECodiceSconosciuto_RispondonoConEccezione()
        Assert.Equal(New Byte() {&H83, 2}, richiesta(3, 0, 8, 0, 3))
        Assert.Equal(New Byte() {&H86, 2}, richiesta(6, 0, 10, 0, 1))
        Assert.Equal(New Byte() {&H82, 2}, richiesta(2, 0, 0, 0, 1))
        Assert.Equal(New Byte() {&H87, 1}, richiesta(7))
    End Sub

    <Fact>
    Public Sub Slaves_SalvatiERicaricatiConXmlSerializer()
        mArea.Variables.Add(New Variable With {.Name = "0", .AddressBase1 = 2, .DataType = ModbusSlaveDataType.TYPE_STRING, .Length = 5})
        mSlaves(0).MemoryAreas.Add(New MemoryArea With {.Name = "C", .AreaType = MemoryAreaType.Coils, .StartAddress = 101, .Size = 8})
        Dim xs As New XmlSerializer(GetType(ModbusSlaves))
        Dim sw As New StringWriter()
        xs.Serialize(sw, mSlaves)
        Dim letti = CType(xs.Deserialize(New StringReader(sw.ToString())), ModbusSlaves)

        Dim slave = letti("S1")
        Assert.Equal(mSlaves(0).Port, slave.Port)
        Assert.Equal(MemoryAreaType.Coils, slave.MemoryAreas("C").AreaType)
        Assert.Equal(101, slave.MemoryAreas("C").StartAddress)
        Dim v = slave.MemoryAreas("HR").Variables.GetVariable("0")
        Assert.Equal(ModbusSlaveDataType.TYPE_STRING, v.DataType)
        Assert.Same(slave, v.MemoryArea.Slave)
        v.Value = "Ciao!!"
        Assert.Equal("Ciao!", v.Value)
    End Sub

End Class
