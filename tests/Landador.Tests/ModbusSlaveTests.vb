Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Windows.Forms
Imports System.Xml.Serialization
Imports Landador.Modbus
Imports Landador.ModbusUI

''' <summary>
''' Each test gets a new slave S1 listening on a free loopback port, with one area of ten holding
''' registers, and a raw TCP client that exchanges hand-built Modbus TCP frames with it. Dispose
''' closes the client and stops the slave.
''' </summary>
Public Class ModbusSlaveTests
    Implements IDisposable

    Private ReadOnly mSlaves As New ModbusSlaves()
    ''' <summary>
    ''' Traced through the requests below: PDU address 0 is register 1 of the area, so a variable's
    ''' PDU address is its AddressBase1 minus 1, and addresses 10 and above are outside the area.
    ''' </summary>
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
        ' The slave is already listening when the client connects. The 5 s read timeout turns a
        ' missing reply into an exception instead of a hang.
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
        ' The frame is the 7-byte MBAP header followed by the PDU. Byte 1 is the low byte of
        ' transaction id 7 and byte 5 is the length (the PDU plus the unit byte). Byte 6 is unit
        ' id 1, and the protocol id stays 0.
        Dim frame(pdu.Length + 6) As Byte
        frame(1) = 7
        frame(5) = CByte(pdu.Length + 1)
        frame(6) = 1
        Array.Copy(pdu, 0, frame, 7, pdu.Length)
        Dim stream = mMaster.GetStream()
        stream.Write(frame, 0, frame.Length)
        Dim header = leggi(stream, 7)
        ' The reply must echo transaction id 7.
        Assert.Equal(7, CInt(header(1)))
        ' The length field counts the unit byte, so the PDU is one byte shorter. Only its low byte
        ' is read.
        Return leggi(stream, header(5) - 1)
    End Function

    ''' <summary>
    ''' Read may return fewer bytes than asked, so it loops until n bytes arrive. A return of 0
    ''' means the peer closed and raises EndOfStreamException.
    ''' </summary>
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
        ' TYPE_LONG spans two registers. 123456 is 0x0001E240, sent high word first as 00 01 E2 40
        ' after byte count 4. The request reads 2 registers at PDU address 2, which is
        ' AddressBase1 3.
        Assert.Equal(New Byte() {3, 4, 0, 1, &HE2, &H40}, richiesta(3, 0, 2, 0, 2))
        ' ClientNumber counts open connections. After the client closes, the slave notices this on
        ' its own schedule, so the count is polled for up to 5 s.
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
            AddHandler v.Written, Sub(s, e) scritti.Add(e.Value)
        Next
        ' FC6 writes 0xFFFE at PDU address 0, the TYPE_INT at AddressBase1 1, read as -2, and the
        ' reply echoes the request. The FC16 that follows writes 4 registers (8 bytes) from PDU
        ' address 4, covering the real at 5–6 and register 8. Its reply echoes the address and the
        ' count.
        Assert.Equal(New Byte() {6, 0, 0, &HFF, &HFE}, richiesta(6, 0, 0, &HFF, &HFE))
        ' 2.5F = &H40200000, parola alta per prima; il registro 8 ha il bit 3 acceso.
        Assert.Equal(New Byte() {16, 0, 4, 0, 4}, richiesta(16, 0, 4, 0, 4, 8, &H40, &H20, 0, 0, 0, 0, 0, 8))
        ' The Written events arrive in write order, with each value typed by its variable's
        ' DataType.
        Assert.Equal(New Object() {CShort(-2), 2.5F, True}, scritti.ToArray())
    End Sub

    <Fact>
    Public Sub FuoriAreaECodiceSconosciuto_RispondonoConEccezione()
        ' Exceptions set bit 7 of the function code. Reading 3 registers from address 8 runs past
        ' the area and writing at address 10 lies outside it, so both get code 2. FC2 finds no
        ' discrete-input area and also gets 2, while the unsupported FC7 gets 1.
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
        ' A full round trip through XML serialisation, then the checks run on the new objects.
        Dim letti = CType(xs.Deserialize(New StringReader(sw.ToString())), ModbusSlaves)

        Dim slave = letti("S1")
        Assert.Equal(mSlaves(0).Port, slave.Port)
        Assert.Equal(MemoryAreaType.Coils, slave.MemoryAreas("C").AreaType)
        Assert.Equal(101, slave.MemoryAreas("C").StartAddress)
        Dim v = slave.MemoryAreas("HR").Variables.GetVariable("0")
        Assert.Equal(ModbusSlaveDataType.TYPE_STRING, v.DataType)
        ' After deserialisation the back-references from variable to area to slave point at the
        ' new slave.
        Assert.Same(slave, v.MemoryArea.Slave)
        v.Value = "Ciao!!"
        ' Length 5 caps the string, so a longer value is cut to five characters.
        Assert.Equal("Ciao!", v.Value)
    End Sub

    ''' <summary>
    ''' L'altro capo di una mappatura, al posto della variabile di campo (Driver.Variabile non si
    ''' compila ancora): tiene ciò che riceve.
    ''' </summary>
    Private Class Campo
        Inherits Landador.Mapping.Map
        ''' <summary>
        ''' Collects every value the mapping writes to this end, in order.
        ''' </summary>
        Public ReadOnly Scritti As New List(Of Object)
        Public Overrides ReadOnly Property Parameters As List(Of String)
            Get
                Return New List(Of String) From {"C", "D", "V"}
            End Get
        End Property
        Public Overrides Sub Write(o As Object)
            Scritti.Add(o)
        End Sub
        Public Overrides ReadOnly Property IsWritable As Boolean
            Get
                Return True
            End Get
        End Property
        Public Overrides Function GetValue() As Object
            Return Nothing
        End Function
        Public Overrides Function GetQuality() As Landador.Mapping.Quality
            Return Landador.Mapping.Quality.Good
        End Function
        Public Overrides Function GetValueToString() As String
            Return String.Empty
        End Function
    End Class

    <Fact>
    Public Sub Mappatura_IlValoreDelCampoArrivaAlMaster_LaScritturaFC6ArrivaAlCampo()
        Dim v As New Variable With {.Name = "0", .AddressBase1 = 2, .DataType = ModbusSlaveDataType.TYPE_INT}
        mArea.Variables.Add(v)
        Dim campo As New Campo()
        Dim m As New Landador.Mapping.Mapping(campo, New Landador.Mapping.ModbusSlaveMap(v))
        ' Come Project.CheckMappings a ogni chiusura dell'editor: la mappa sostituita non scrive più.
        m.Map2 = New Landador.Mapping.ModbusSlaveMap(v)
        ' ParametersMap2 names the slave, the area and the variable.
        Assert.Equal({"S1", "HR", "0"}, m.ParametersMap2)
        ' Come ModbusMap quando la variabile di campo si aggiorna.
        campo.MappedVar.Write(CShort(-5))
        ' The value written on the field side reaches the slave register: FC3 at PDU address 1
        ' (AddressBase1 2) returns 0xFFFB, which is -5.
        Assert.Equal(New Byte() {3, 2, &HFF, &HFB}, richiesta(3, 0, 1, 0, 1))
        richiesta(6, 0, 1, 0, 42)
        ' The FC6 write of 42 comes back to the field side as a Short, and exactly once.
        Assert.Equal(New Object() {CShort(42)}, campo.Scritti.ToArray())
    End Sub

    ''' <summary>
    ''' Un rilascio sul bit 2 del registro 3: prima due soli booleani (tolgono i bit 2 e 3), poi
    ''' tre registri da 4 (tolgono l'intero in 4 e il reale in 6-7); le mappature tolte spariscono
    ''' da lista e dizionario.
    ''' </summary>
    <Fact>
    Public Sub ControlloSlave_EliminaVariabiliTogliePostiEMappatureDelRilascio()
        ' Each variable gets its own mapping, held both in the dictionary and in the list. The
        ' control must keep the two in step when it removes variables.
        Dim dizionario As New Dictionary(Of Variable, Landador.Mapping.Mapping)
        Dim mappature As New List(Of Landador.Mapping.Mapping)
        Dim vars = {New Variable With {.Name = "b2", .AddressBase1 = 3, .DataType = ModbusSlaveDataType.TYPE_BOOLEAN, .Bit = 2},
                    New Variable With {.Name = "b5", .AddressBase1 = 3, .DataType = ModbusSlaveDataType.TYPE_BOOLEAN, .Bit = 5},
                    New Variable With {.Name = "i", .AddressBase1 = 4, .DataType = ModbusSlaveDataType.TYPE_INT},
                    New Variable With {.Name = "r", .AddressBase1 = 6, .DataType = ModbusSlaveDataType.TYPE_REAL}}
        For Each v In vars
            mArea.Variables.Add(v)
            Dim m As New Landador.Mapping.Mapping(New Campo(), New Landador.Mapping.ModbusSlaveMap(v))
            mappature.Add(m)
            dizionario.Add(v, m)
        Next
        Using f As New Form()
            Dim ctl As New ModbusSlaveControl With {.Dock = DockStyle.Fill}
            f.Controls.Add(ctl)
            f.Show()
            ctl.UpdateTV(mSlaves, dizionario, mappature)
            Dim inizio As UShort, bit As Integer
            ' The drop handler takes the register and bit under the drop point from GetStartingRow
            ' and then performs the first removal.
            AddHandler ctl.DragDrop, Sub(s, e)
                                         Assert.True(ctl.GetStartingRow(inizio, bit))
                                         ctl.EliminaVariabili(True, inizio, 0)
                                     End Sub
            ' Righe: indirizzo 1, 2, poi i 16 bit del registro 3.
            Dim grd = ctl.Controls.OfType(Of DataGridView)().Single()
            ' Rows 0 and 1 are registers 1 and 2, and the bits of register 3 start at row 2, so
            ' row 4 is bit 2 of register 3. The point is converted to screen coordinates because
            ' DragEventArgs carries screen positions.
            Dim p = grd.PointToScreen(grd.GetRowDisplayRectangle(4, False).Location + New Drawing.Size(5, 5))
            Dim rilascio As New DragEventArgs(New DataObject(New List(Of String) From {"x", "y"}), 0, p.X, p.Y, DragDropEffects.Move, DragDropEffects.Move)
            ' OnDragDrop is protected, so it is invoked by reflection. The asserts that follow
            ' show the drop on the grid reached the handler registered on the control.
            GetType(Control).GetMethod("OnDragDrop", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(grd, {rilascio})
            Assert.Equal(3US, inizio)
            Assert.Equal(2, bit)
            ' The second removal starts at register 4 and covers 3 registers.
            ctl.EliminaVariabili(False, 4US, 3)
        End Using
        ' Only b5 remains, in the area and in the dictionary, and the one mapping left in the list
        ' is b5's.
        Assert.Equal({"b5"}, mArea.Variables.Select(Function(v) v.Name))
        Assert.Equal({"b5"}, dizionario.Keys.Select(Function(v) v.Name))
        Assert.Same(dizionario(vars(1)), mappature.Single())
    End Sub

End Class
