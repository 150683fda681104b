Imports System.Net
Imports System.Net.Sockets

Namespace DriverIO

    ''' <summary>
    ''' Modbus TCP su UDP: un datagramma è un frame MBAP.
    ''' </summary>
    Public Class ChannelUDP
        Inherits ChannelPh

        Private ReadOnly mParameters As TCPParameters
        Private mClient As UdpClient

        Public Sub New(ByVal parameters As TCPParameters)
            mParameters = parameters
        End Sub

        Protected Overrides Sub Open()
            ' Connect fixes the default peer, so Write can call Send without an endpoint, and
            ' Receive only takes datagrams from that host and port.
            mClient = New UdpClient()
            mClient.Connect(mParameters.Host, mParameters.Port)
        End Sub

        Protected Overrides Sub Close()
            mClient?.Close()
        End Sub

        Protected Overrides Sub Write(ByVal bytes As Byte())
            mClient.Send(bytes, bytes.Length)
        End Sub

        Protected Overrides Sub ReadFrames()
            Dim remote As IPEndPoint = Nothing
            Do
                Try
                    ' Each datagram goes to OnFrame whole, with no MBAP length check. The loop has
                    ' no exit of its own and ends only when Receive raises an exception the filter
                    ' does not catch, as after the client is closed.
                    OnFrame(mClient.Receive(remote))
                Catch ex As SocketException When Not mClosed AndAlso
                    (ex.SocketErrorCode = SocketError.ConnectionRefused OrElse ex.SocketErrorCode = SocketError.ConnectionReset)
                    ' nessuno in ascolto (ICMP): la richiesta andrà in timeout
                End Try
            Loop
        End Sub

    End Class

End Namespace
