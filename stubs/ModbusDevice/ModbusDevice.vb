' Stand-in for a Modbus field device (a PLC or I/O module that the Landador driver polls as master).
' It keeps coils, discrete inputs, input registers and holding registers (addresses 0..9999) in
' memory and answers function codes 1-6, 15 and 16, with exception replies 01 (illegal function) and
' 02 (illegal address), over Modbus TCP, UDP, RTU on a TCP socket and RTU on a serial line (a pty).
' Usage: ModbusDevice [unit=1] [tcp=PORT] [udp=PORT] [rtutcp=PORT] [serial=PTY_PATH]
'                     [hr:ADDR=VALUE] [ir:ADDR=VALUE] [co:ADDR=0|1] [di:ADDR=0|1] [tick=ADDR]
' tick=ADDR makes input register ADDR count up once a second. Each write received is printed.
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

Public Module ModbusDevice

    Public Const Size As Integer = 10000
    Public ReadOnly Coils(Size - 1) As Boolean, Inputs(Size - 1) As Boolean
    Public ReadOnly InputRegisters(Size - 1) As UShort, HoldingRegisters(Size - 1) As UShort
    Public UnitId As Byte = 1
    Private ReadOnly mLock As New Object
    Private mTick As Timer

    Sub Main(args As String())
        Start(args)
        Thread.Sleep(Timeout.Infinite)
    End Sub

    ''' <summary>Applies the presets and starts the listeners given on the command line.</summary>
    Public Sub Start(args As String())
        For Each arg In args
            Dim kv = arg.Split("="c), key = kv(0), value = kv(1)
            Dim area = key.Split(":"c)
            Select Case area(0)
                Case "unit" : UnitId = CByte(value)
                Case "hr" : HoldingRegisters(CInt(area(1))) = CUShort(value)
                Case "ir" : InputRegisters(CInt(area(1))) = CUShort(value)
                Case "co" : Coils(CInt(area(1))) = value = "1"
                Case "di" : Inputs(CInt(area(1))) = value = "1"
                Case "tick"
                    Dim a = CInt(value)
                    mTick = New Timer(Sub()
                                          SyncLock mLock
                                              InputRegisters(a) = CUShort((InputRegisters(a) + 1) Mod 65536)
                                          End SyncLock
                                      End Sub, Nothing, 1000, 1000)
                Case "tcp", "rtutcp"
                    Dim listener As New TcpListener(IPAddress.Loopback, CInt(value))
                    listener.Start()
                    Dim rtu = key = "rtutcp"
                    background(Sub()
                                   Do
                                       Dim s = listener.AcceptSocket()
                                       background(Sub() If rtu Then serveRtuSocket(s) Else serveTcp(s))
                                   Loop
                               End Sub)
                Case "udp"
                    Dim udp As New UdpClient(New IPEndPoint(IPAddress.Loopback, CInt(value)))
                    background(Sub()
                                   Do
                                       Dim remote As IPEndPoint = Nothing
                                       Dim request = udp.Receive(remote)
                                       Dim reply = mbap(request)
                                       If reply IsNot Nothing Then udp.Send(reply, reply.Length, remote)
                                   Loop
                               End Sub)
                Case "serial"
                    ' a pty made raw by socat (Mono's SerialPort cannot open a pty: its DTR/RTS ioctl
                    ' fails); two streams, since a FileStream has one buffer for both directions
                    Dim line As New IO.FileStream(value, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.ReadWrite)
                    Dim lineOut As New IO.FileStream(value, IO.FileMode.Open, IO.FileAccess.Write, IO.FileShare.ReadWrite)
                    background(Sub() serveRtu(Function(buffer) line.Read(buffer, 0, buffer.Length),
                                              Sub(b)
                                                  lineOut.Write(b, 0, b.Length)
                                                  lineOut.Flush()
                                              End Sub))
            End Select
            If {"tcp", "udp", "rtutcp", "serial"}.Contains(key) Then Console.WriteLine($"ModbusDevice unit {UnitId}: {key} {value}")
        Next
    End Sub

    Private Sub background(work As ThreadStart)
        ' a line that closes ends its own thread only
        Dim t As New Thread(Sub()
                                Try
                                    work()
                                Catch ex As Exception When Not TypeOf ex Is ThreadAbortException
                                    Console.WriteLine(ex.Message)
                                End Try
                            End Sub) With {.IsBackground = True}
        t.Start()
    End Sub

#Region "Transports"
    Private Sub serveTcp(s As Socket)
        Using s
            Dim header(6) As Byte
            While readExact(s, header)
                Dim body(header(4) * 256 + header(5) - 2) As Byte
                If Not readExact(s, body) Then Exit While
                Dim reply = mbap(header.Concat(body).ToArray())
                If reply IsNot Nothing Then s.Send(reply)
            End While
        End Using
    End Sub

    Private Function readExact(s As Socket, buffer As Byte()) As Boolean
        Dim done = 0
        While done < buffer.Length
            Dim n = s.Receive(buffer, done, buffer.Length - done, SocketFlags.None)
            If n = 0 Then Return False
            done += n
        End While
        Return True
    End Function

    ''' <summary>MBAP request (header with unit id, then PDU) to MBAP reply, or Nothing.</summary>
    Private Function mbap(request As Byte()) As Byte()
        Dim pdu = Process(request(6), request.Skip(7).ToArray())
        If pdu Is Nothing Then Return Nothing
        Dim reply = request.Take(7).Concat(pdu).ToArray()
        reply(4) = CByte((pdu.Length + 1) >> 8)
        reply(5) = CByte((pdu.Length + 1) And 255)
        Return reply
    End Function

    Private Sub serveRtuSocket(s As Socket)
        Using s
            serveRtu(Function(buffer) s.Receive(buffer), Sub(b) s.Send(b))
        End Using
    End Sub

    ''' <summary>A request ends where its CRC matches; read blocks and gives 0 when the line closes.</summary>
    Private Sub serveRtu(read As Func(Of Byte(), Integer), write As Action(Of Byte()))
        Dim buffer(255) As Byte, frame As New List(Of Byte)
        Do
            Dim n = read(buffer)
            If n = 0 Then Return
            frame.AddRange(buffer.Take(n))
            Dim f = frame.ToArray()
            ' Frames are not split by the 3.5-character silence that the RTU standard uses; the
            ' CRC test alone ends a frame.
            If f.Length >= 4 AndAlso crc(f, f.Length - 2).SequenceEqual(f.Skip(f.Length - 2)) Then
                frame.Clear()
                Dim pdu = Process(f(0), f.Skip(1).Take(f.Length - 3).ToArray())
                If pdu Is Nothing Then Continue Do
                Dim reply = {f(0)}.Concat(pdu).ToList()
                reply.AddRange(crc(reply.ToArray(), reply.Count))
                write(reply.ToArray())
            ElseIf f.Length > 256 Then
                frame.Clear()
            End If
        Loop
    End Sub

    Public Function crc(bytes As Byte(), length As Integer) As Byte()
        Dim value = &HFFFF
        For i = 0 To length - 1
            value = value Xor bytes(i)
            For b = 1 To 8
                value = If((value And 1) = 1, (value >> 1) Xor &HA001, value >> 1)
            Next
        Next
        Return {CByte(value And 255), CByte(value >> 8)}
    End Function
#End Region

#Region "Function codes"
    ''' <summary>Reply PDU for a request PDU, or Nothing when the request is for another unit.</summary>
    Public Function Process(unit As Byte, pdu As Byte()) As Byte()
        ' Unit 0, which the Modbus serial line standard makes a broadcast that every device
        ' executes without replying, gets no reply and no action here, like any other unit that is
        ' not UnitId.
        If unit <> UnitId Then Return Nothing
        Dim fc = pdu(0)
        If pdu.Length < 5 OrElse Not {1, 2, 3, 4, 5, 6, 15, 16}.Contains(fc) Then Return exception(fc, 1)
        Dim address = pdu(1) * 256 + pdu(2), count = pdu(3) * 256 + pdu(4)
        If fc = 5 OrElse fc = 6 Then count = 1
        ' This checks only that the span fits in the 10000 addresses. Unlike the Modbus standard,
        ' no exception 03 is given for a quantity of 0, for one above the standard's limits (such
        ' as 2000 bits or 125 registers for a read), or for a byte count in 15 and 16 that does
        ' not match the quantity.
        If address + count > Size Then Return exception(fc, 2)
        SyncLock mLock
            Select Case fc
                Case 1, 2
                    Dim bits = If(fc = 1, Coils, Inputs)
                    Dim data((count + 7) \ 8 - 1) As Byte
                    For i = 0 To count - 1
                        If bits(address + i) Then data(i \ 8) = data(i \ 8) Or CByte(1 << (i Mod 8))
                    Next
                    Return {fc, CByte(data.Length)}.Concat(data).ToArray()
                Case 3, 4
                    Dim regs = If(fc = 3, HoldingRegisters, InputRegisters)
                    Dim reply As New List(Of Byte) From {fc, CByte(count * 2)}
                    For i = 0 To count - 1
                        reply.Add(CByte(regs(address + i) >> 8))
                        reply.Add(CByte(regs(address + i) And 255))
                    Next
                    Return reply.ToArray()
                Case 5
                    ' Any value whose high byte is FF turns the coil on, and any other value
                    ' clears it. The standard accepts only FF00 and 0000 and answers other values
                    ' with exception 03.
                    Coils(address) = pdu(3) = &HFF
                    Console.WriteLine($"write coil {address} = {If(Coils(address), 1, 0)}")
                    Return pdu
                Case 6
                    HoldingRegisters(address) = CUShort(pdu(3) * 256 + pdu(4))
                    Console.WriteLine($"write hr {address} = {HoldingRegisters(address)}")
                    Return pdu
                Case 15
                    For i = 0 To count - 1
                        Coils(address + i) = (pdu(6 + i \ 8) And (1 << (i Mod 8))) <> 0
                        Console.WriteLine($"write coil {address + i} = {If(Coils(address + i), 1, 0)}")
                    Next
                Case 16
                    For i = 0 To count - 1
                        HoldingRegisters(address + i) = CUShort(pdu(6 + 2 * i) * 256 + pdu(7 + 2 * i))
                        Console.WriteLine($"write hr {address + i} = {HoldingRegisters(address + i)}")
                    Next
            End Select
            Return pdu.Take(5).ToArray()
        End SyncLock
    End Function

    Private Function exception(fc As Byte, code As Byte) As Byte()
        Return {CByte(fc Or &H80), code}
    End Function
#End Region

End Module
