' Frames Modbus RTU traffic over a physical channel. Send appends a two-byte CRC from
' DriverCommon.CRC and transmits the frame. DataReceived checks the minimum length, cuts trailing
' bytes beyond the length implied by the function code, and verifies the CRC. For register reads
' it also checks the exact length, then strips the CRC and passes the rest to OnDataReceived.
' Every rejected frame goes to OnError and sets mResetCOM, so the next Send first clears the
' channel's input buffer.
Imports Landador.Extensions

Namespace Driver

    Friend Class DataLinkRTU
        Inherits DataLink

        ''' <summary>
        ''' This starts True, so the very first Send also clears the input buffer.
        ''' </summary>
        Private mResetCOM As Boolean = True

        Public Sub New(ByVal channel As Landador.DriverIO.ChannelPh)
            MyBase.new(channel)
        End Sub

#Region "Comunicazione PH"

        ''' <summary>
        ''' The CRC is recomputed over all but the last two bytes and compared with them in order.
        ''' The input needs at least two bytes; DataReceived only calls this with five or more.
        ''' </summary>
        Shared Function IsCrcOK(bytes As Byte()) As Boolean
            Dim len As Integer = bytes.Length
            Dim CRC As Byte() = DriverCommon.CRC(bytes, len - 2)
            Return (bytes(len - 2) = CRC(0)) AndAlso (bytes(len - 1) = CRC(1))
        End Function

        Protected Overrides Sub DataReceived(sender As Object, e As DriverIO.DataEventArgs)

            Dim bytesList As New List(Of Byte)
            bytesList.AddRange(e.Bytes)

            ' Frames under five bytes cannot hold an address, a function code, one data byte and
            ' the two CRC bytes.
            If (bytesList.Count < 5) Then
                OnError(Risorse.TestiCommon.ControlloLunghezza.FormatWith(BitConverter.ToString(e.Bytes)) & vbCrLf &
                        Risorse.TestiCommon.ComErrorPochiByte)
                mResetCOM = True
                Exit Sub
            End If

            ' The count starts at 2 for the address and function bytes. A defined code that is not
            ' listed below keeps it at 2, which turns trimming off.
            Dim received_length As Integer = 2
            If ([Enum].IsDefined(GetType(FunctionCode), bytesList(1))) Then
                Select Case CType(bytesList(1), FunctionCode)

                    Case FunctionCode.ReadCoilStatus, FunctionCode.ReadInputStatus,
                         FunctionCode.ReadHoldingRegisters, FunctionCode.ReadInputRegisters,
                         FunctionCode.ReadFileRecord, FunctionCode.WriteFileRecord
                        ' Here the length is the byte count at index 2 plus itself and the two CRC
                        ' bytes. Example: a count of 4 gives 2 + 4 + 3 = 9 bytes.
                        received_length += bytesList(2) + 3

                    Case FunctionCode.ForceSingleCoil, FunctionCode.PresetSingleRegister,
                         FunctionCode.ForceMultipleCoils, FunctionCode.PresetMultipleRegisters
                        ' A write reply is four bytes of address and value plus the CRC, which
                        ' makes eight bytes in total.
                        received_length += 6
                End Select

                ' Extra bytes after the expected end are cut off so that the CRC is read from the
                ' right position.
                If (received_length > 2 AndAlso bytesList.Count > received_length) Then
                    bytesList.RemoveRange(received_length, bytesList.Count - received_length)
                End If
            End If

            If Not IsCrcOK(bytesList.ToArray()) Then
                OnError(Risorse.TestiCommon.ControlloLunghezza.FormatWith(BitConverter.ToString(bytesList.ToArray)) & vbCrLf &
                        Risorse.TestiCommon.ComErrorCRC)
                mResetCOM = True
                Exit Sub
            End If

            'CRC non necessario
            Select Case bytesList(1)
                Case FunctionCode.ReadHoldingRegisters, FunctionCode.ReadInputRegisters
                    ' Trimming has already capped the frame at count + 5 bytes, so this check only
                    ' rejects register replies that are too short.
                    If Not (bytesList.Count = bytesList(2) + 5) Then
                        OnError(Risorse.TestiCommon.ControlloLunghezza.FormatWith(BitConverter.ToString(bytesList.ToArray)) & vbCrLf &
                            Risorse.TestiCommon.ComErrorPochiByte)
                        mResetCOM = True
                        Exit Sub
                    End If
            End Select
            ' Drops the CRC; the payload passed up still starts with the slave address.
            bytesList.RemoveRange(bytesList.Count - 2, 2)

            OnDataReceived(bytesList.ToArray())
        End Sub

        Public Overrides Function Send(bytes() As Byte) As Boolean
            ' The buffer is cleared only after an error, so bytes left over from a failed exchange
            ' are not taken as the next reply.
            If mResetCOM Then
                MyBase.mChannelPh.ClearInputBuffer()
                mResetCOM = False
            End If

            ' The outgoing frame is the request bytes followed by the CRC computed over them. The
            ' two copies go to separate regions, so their order does not matter.
            Dim length As Integer = bytes.Length + 2 'CRC(2)
            Dim btSend((length) - 1) As Byte
            Dim CRC As Byte() = DriverCommon.CRC(bytes, bytes.Length)
            CRC.CopyTo(btSend, bytes.Length)
            bytes.CopyTo(btSend, 0)

            Return MyBase.mChannelPh.Send(btSend)
        End Function
#End Region

    End Class

End Namespace
