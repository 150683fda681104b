Imports System.Net.Sockets

Namespace DriverIO

    ''' <summary>
    ''' Client Modbus TCP: ogni frame è un ADU intero, l'intestazione MBAP di 6 bytes più i bytes
    ''' indicati dal suo campo lunghezza.
    ''' </summary>
    Public Class ChannelTCP
        Inherits ChannelPh

        Protected ReadOnly mParameters As TCPParameters
        Protected mSocket As Socket

        Public Sub New(ByVal parameters As TCPParameters)
            mParameters = parameters
        End Sub

        ''' <summary>
        ''' False quando il peer ha chiuso o resettato la connessione (lo rileva il thread di lettura)
        ''' o un invio è fallito.
        ''' </summary>
        Public ReadOnly Property SocketConnected As Boolean
            Get
                Return Not mClosed AndAlso mSocket IsNot Nothing AndAlso mSocket.Connected
            End Get
        End Property

        Protected Overrides Sub Open()
            Dim client As New TcpClient() With {.NoDelay = True}
            mSocket = client.Client
            client.Connect(mParameters.Host, mParameters.Port)
        End Sub

        Protected Overrides Sub Close()
            mSocket?.Close()
        End Sub

        Protected Overrides Sub Write(ByVal bytes As Byte())
            mSocket.Send(bytes)
        End Sub

        Protected Overrides Sub ReadFrames()
            Dim header(5) As Byte
            Do While readExact(header, 0, 6)
                Dim frame(6 + header(4) * 256 + header(5) - 1) As Byte
                header.CopyTo(frame, 0)
                If Not readExact(frame, 6, frame.Length - 6) Then Exit Do
                OnFrame(frame)
            Loop
        End Sub

        ''' <summary>False se il peer ha chiuso la connessione.</summary>
        Private Function readExact(ByVal buffer As Byte(), ByVal offset As Integer, ByVal count As Integer) As Boolean
            Do While count > 0
                Dim n As Integer = mSocket.Receive(buffer, offset, count, SocketFlags.None)
                If n = 0 Then Return False
                offset += n
                count -= n
            Loop
            Return True
        End Function

    End Class

    ''' <summary>
    ''' Frame Modbus RTU (con CRC) su un socket TCP, come con i convertitori seriale/Ethernet.
    ''' </summary>
    Public Class ChannelSerialOnTcp
        Inherits ChannelTCP

        Public Sub New(ByVal parameters As TCPParameters)
            MyBase.New(parameters)
        End Sub

        Protected Overrides Sub ReadFrames()
            ReadRtuFrames(Function(buffer, ms)
                              If Not mSocket.Poll(ms * 1000, SelectMode.SelectRead) Then Return 0
                              Dim n As Integer = mSocket.Receive(buffer)
                              Return If(n = 0, -1, n)
                          End Function)
        End Sub

    End Class

End Namespace
