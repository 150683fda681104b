Imports System.Net
Imports System.Net.Sockets
Imports System.Threading.Tasks
Imports Landador.Driver
Imports Landador.DriverIO

''' <summary>Il dispositivo Modbus di prova (in processo) su TCP, RTU su TCP e una coppia pty di socat.</summary>
Public Class ModbusDeviceFixture
    Implements IDisposable

    ''' <summary>
    ''' Three ports are chosen once for the fixture, which xUnit shares across the whole collection.
    ''' </summary>
    Public ReadOnly TcpPort As Integer = freePort(), RtuTcpPort As Integer = freePort(), UdpPort As Integer = freePort()
    ''' <summary>
    ''' The process id in the path keeps links from separate test runs apart.
    ''' </summary>
    Public ReadOnly PtyA As String = $"/tmp/landador-{Process.GetCurrentProcess().Id}-ttyA"
    Private ReadOnly mSocat As Process

    Public Sub New()
        Dim ptyB = PtyA.Replace("ttyA", "ttyB")
        ' uscite rediritte, così socat non tiene aperte quelle del runner
        mSocat = Process.Start(New ProcessStartInfo("socat", $"pty,raw,echo=0,link={PtyA} pty,raw,echo=0,link={ptyB}") With
                               {.UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True})
        ' Waits up to 50 × 100 ms = 5 s for socat to create both links, then goes on either way.
        For i = 1 To 50
            If IO.File.Exists(PtyA) AndAlso IO.File.Exists(ptyB) Then Exit For
            Threading.Thread.Sleep(100)
        Next
        ' The device listens on ptyB while the channels use PtyA. It seeds holding registers 0 and
        ' 1 with 1234 and 5678, which every read below expects.
        ModbusDevice.ModbusDevice.Start({"unit=1", $"tcp={TcpPort}", $"rtutcp={RtuTcpPort}", $"udp={UdpPort}", $"serial={ptyB}", "hr:0=1234", "hr:1=5678"})
    End Sub

    Private Shared Function freePort() As Integer
        ' Port 0 makes the OS pick a free port, which is read and released at once.
        Dim l As New TcpListener(IPAddress.Loopback, 0)
        l.Start()
        freePort = CType(l.LocalEndpoint, IPEndPoint).Port
        l.Stop()
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' WaitForExit comes before deleting the links, so the process has ended.
        mSocat.Kill()
        ' ucciso, socat non toglie i suoi link
        mSocat.WaitForExit()
        IO.File.Delete(PtyA)
        IO.File.Delete(PtyA.Replace("ttyA", "ttyB"))
    End Sub
End Class

''' <summary>
''' Every class marked with this collection name receives the same ModbusDeviceFixture, so socat and
''' the device start once for all of them.
''' </summary>
<CollectionDefinition("ModbusDevice")>
Public Class ModbusDeviceCollection
    Implements ICollectionFixture(Of ModbusDeviceFixture)
End Class

<Collection("ModbusDevice")>
Public Class DriverIOTests

    Private ReadOnly mDevice As ModbusDeviceFixture

    Public Sub New(device As ModbusDeviceFixture)
        mDevice = device
    End Sub

    ' Legge HR 0..1 dall'unità 1: frame RTU con CRC
    Private Shared ReadOnly RtuRequest As Byte() = withCrc({1, 3, 0, 0, 0, 2})

    Private Shared Function withCrc(bytes As Byte()) As Byte()
        ' The CRC is taken over the whole array and appended after it.
        Return bytes.Concat(DriverCommon.CRC(bytes, bytes.Length)).ToArray()
    End Function

    ''' <summary>Connette, invia, attende il frame; "timeout" o "error" se arriva quel callback.</summary>
    Private Shared Function exchange(channel As ChannelPh, request As Byte(), Optional timeout As Integer = 2000) As Object
        ' TrySetResult keeps only the first callback's result: the reply bytes, or "timeout" /
        ' "error". The reply wait allows 2 s more than the channel's own timeout.
        Dim connected As New TaskCompletionSource(Of Object), reply As New TaskCompletionSource(Of Object)
        channel.SetTimeout(timeout)
        channel.ConnectedCallback = Sub(s, e) connected.TrySetResult(Nothing)
        channel.DataReceivedCallback = Sub(s, e) reply.TrySetResult(e.Bytes)
        channel.TimeoutCallback = Sub(s, e) reply.TrySetResult("timeout")
        channel.ErrorCallback = Sub(s, e) reply.TrySetResult("error")
        channel.Connect()
        Assert.True(connected.Task.Wait(3000), "connessione")
        Assert.True(channel.Send(request))
        channel.Receive()
        Assert.True(reply.Task.Wait(timeout + 2000), "nessun callback")
        Return reply.Task.Result
    End Function

    <Fact>
    Public Sub Tcp_LeggeHoldingRegisters_FrameMbapIntero()
        Using ch As New ChannelTCP(New TCPParameters("127.0.0.1", mDevice.TcpPort))
            ' MBAP request with transaction id 7, length 6, unit 1, function 3, start 0, count 2.
            ' The reply echoes id 7, with length 7, byte count 4, then 0x04D2 = 1234 and 0x162E =
            ' 5678.
            Dim reply = exchange(ch, {0, 7, 0, 0, 0, 6, 1, 3, 0, 0, 0, 2})
            Assert.Equal(New Byte() {0, 7, 0, 0, 0, 7, 1, 3, 4, &H4, &HD2, &H16, &H2E}, reply)
            Assert.True(ch.SocketConnected)
        End Using
    End Sub

    <Fact>
    Public Sub RtuSuTcp_FrameChiusoDaCheckIncomingData()
        Using ch As New ChannelSerialOnTcp(New TCPParameters("127.0.0.1", mDevice.RtuTcpPort))
            ' senza CheckIncomingData la pausa di 1500 ms arriverebbe dopo il timeout
            ch.ReadIntervalTimeout = 1500
            ' Returns -2 once the last two bytes match the CRC of the bytes before them, and -3
            ' otherwise.
            ch.CheckIncomingData = Function(b) If(b.Length > 2 AndAlso DriverCommon.CRC(b, b.Length - 2).SequenceEqual(b.Skip(b.Length - 2)), -2, -3)
            Assert.Equal(withCrc({1, 3, 4, &H4, &HD2, &H16, &H2E}), exchange(ch, RtuRequest, 1000))
        End Using
    End Sub

    <Fact>
    Public Sub SerialeRtu_SuPtyDiSocat()
        ' The variable names the socat pty for port 9, which is checked and then opened at 9600
        ' baud, 8N1.
        Environment.SetEnvironmentVariable("LANDADOR_COM9", mDevice.PtyA)
        Assert.True(RS232.IsPortAvailable(9))
        Using ch As New ChannelSerialPortAPI(New SerialParameters(9, 9600, 8, StopBitEnum.One, ParityEnum.noParity))
            Assert.Equal(withCrc({1, 3, 4, &H4, &HD2, &H16, &H2E}), exchange(ch, RtuRequest))
        End Using
    End Sub

    <Fact>
    Public Sub Tcp_NessunaRisposta_Timeout()
        Using ch As New ChannelTCP(New TCPParameters("127.0.0.1", mDevice.TcpPort))
            Dim watch = Stopwatch.StartNew()
            ' l'unità 9 non risponde
            Assert.Equal("timeout", exchange(ch, {0, 1, 0, 0, 0, 6, 9, 3, 0, 0, 0, 1}, 300))
            ' With a 300 ms timeout, the callback must come after at least 250 ms and within 2 s.
            Assert.InRange(watch.ElapsedMilliseconds, 250, 2000)
        End Using
    End Sub

    <Fact>
    Public Sub Tcp_ErroriDiLinea_ConIlCanaleComeSender()
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        Dim port = CType(listener.LocalEndpoint, IPEndPoint).Port
        ' Only the first connection is accepted, and it is closed at once. In the second pass the
        ' listener is stopped, so the connection is refused.
        Task.Run(Sub() listener.AcceptSocket().Close())
        ' prima il peer chiude la connessione, poi (listener fermo) la connessione è rifiutata
        For Each closeListener In {False, True}
            If closeListener Then listener.Stop()
            Using ch As New ChannelTCP(New TCPParameters("127.0.0.1", port))
                Dim failed As New TaskCompletionSource(Of Object)
                ch.ErrorCallback = Sub(s, e) failed.TrySetResult(s)
                ch.Connect()
                Assert.True(failed.Task.Wait(3000))
                Assert.Same(ch, failed.Task.Result)
                Assert.False(ch.SocketConnected)
            End Using
        Next
    End Sub

End Class

Public Class DriverCommonTests

    <Fact>
    Public Sub CrcSwapBcd()
        ' Only the first 6 bytes are used, so the trailing 99 is excluded; 01 03 00 00 00 01 gives
        ' 84 0A.
        Assert.Equal(New Byte() {&H84, &HA}, DriverCommon.CRC({1, 3, 0, 0, 0, 1, 99}, 6))
        ' Rounds the second value up to a multiple of the first: 10 → 16, while 8 stays 8.
        Assert.Equal(16, DriverCommon.CeilingModulo(8, 10))
        Assert.Equal(8, DriverCommon.CeilingModulo(8, 8))
        ' BCD is read low byte first: &H34 then &H12 gives 1234.
        Assert.Equal(1234, DriverCommon.BCD2Integer(&H34, &H12))
        Assert.Equal(New Byte() {&H34, &H12}, DriverCommon.Integer2BCD(1234))
        Dim b As Byte() = {1, 2, 3, 4, 5, 6, 7, 8}
        DriverCommon.SwapByte(b)
        Assert.Equal(New Byte() {2, 1, 4, 3, 6, 5, 8, 7}, b)
        ' SwapWord swaps the two 16-bit words in each 4-byte group, and SwapDword then swaps the
        ' two 4-byte halves of the 8 bytes.
        DriverCommon.SwapWord(b)
        Assert.Equal(New Byte() {4, 3, 2, 1, 8, 7, 6, 5}, b)
        DriverCommon.SwapDword(b)
        Assert.Equal(New Byte() {8, 7, 6, 5, 4, 3, 2, 1}, b)
    End Sub

End Class
