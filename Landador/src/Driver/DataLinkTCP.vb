' Wraps Modbus frames for TCP in a six-byte header. Send fills only byte 1, a rolling counter, and
' byte 5, the payload length; the other header bytes stay zero. DataReceived checks the minimum
' length and the length byte. It then checks that byte 1 echoes the counter of the last Send; if
' not, it reports the mismatch and calls Receive to wait for another reply. Accepted replies lose
' the header and go to OnDataReceived.
Imports Landador.Extensions

Namespace Driver

    Friend Class DataLinkTCP
        Inherits DataLink

        Friend Const TcpCounterError As String = "TCP Counter Error"

        ''' <summary>
        ''' Starting at 255 makes the first request go out with counter 0.
        ''' </summary>
        Private mCounter As Byte = 255

#Region "Costruttori"
        Public Sub New(ByVal channel As Landador.DriverIO.ChannelPh)
            MyBase.new(channel)
        End Sub
#End Region

#Region "Comunicazione PH"
        Protected Overrides Sub DataReceived(ByVal sender As Object, ByVal e As Landador.DriverIO.DataEventArgs)

            ' Eight bytes is the six-byte header plus at least an address byte and a function
            ' byte.
            If e.Bytes.Length < 8 Then
                OnError(Risorse.TestiCommon.ControlloLunghezza.FormatWith(BitConverter.ToString(e.Bytes)) & vbCrLf &
                        Risorse.TestiCommon.ComErrorPochiByte)
                Return
            End If

            ' Byte 5 must equal the bytes after the header; for example, a 12-byte reply must
            ' carry 6 there.
            If e.Bytes(5) <> CByte(e.Bytes.Length - 6) Then
                OnError(Risorse.TestiCommon.ControlloLunghezza.FormatWith(BitConverter.ToString(e.Bytes)) & vbCrLf &
                        Risorse.TestiCommon.strTCPerror)
                Return
            End If

            ' A reply whose counter is not the last sent value is reported, and reading continues
            ' for the matching reply.
            If e.Bytes(1) <> mCounter Then
                OnError(TcpCounterError & vbCrLf &
                        Risorse.TestiCommon.ControlloLunghezza.FormatWith(BitConverter.ToString(e.Bytes)))
                Receive()
                Return
            End If
            Dim respBytes(0 To e.Bytes.Length - 6 - 1) As Byte
            Array.Copy(e.Bytes, 6, respBytes, 0, respBytes.Length)
            OnDataReceived(respBytes)

        End Sub

        Public Overrides Function Send(bytes() As Byte) As Boolean
            ' Bytes 0, 2, 3 and 4 of the header are left at zero.
            Dim btSend(0 To bytes.Length + 6 - 1) As Byte
            btSend(1) = getNextCounter()
            btSend(5) = CByte(bytes.Length)

            bytes.CopyTo(btSend, 6)

            Return MyBase.mChannelPh.Send(btSend)
        End Function

        Private Function getNextCounter() As Byte
            ' The sum is computed as Integer, so 255 + 1 = 256 becomes 0 without a Byte overflow.
            mCounter = (mCounter + 1) Mod 256
            getNextCounter = mCounter
        End Function
#End Region

        Public ReadOnly Property Counter As Byte
            Get
                Return mCounter
            End Get
        End Property

    End Class

End Namespace
