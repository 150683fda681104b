' Builds Modbus requests for register and coil reads and writes and for file record reads and
' writes. It sends them through a DataLink and routes the replies to callbacks the caller sets.
' Each request method stores the slave address, area, start, count and function code in fields,
' overwriting those of any earlier request. When the DataLink delivers a reply to dataReceived, it
' is checked against those fields. Replies from the wrong slave, with another function code, or
' flagged as exceptions are either waited past through Receive or reported to ErrorCallback.
' Multi-byte fields are written high byte first by reversing BitConverter's output.
Imports Landador.Utils

Namespace Driver

    Friend Class ModbusAP
        Implements IDisposable

#Region "Costanti"
        ''' <summary>
        ''' This message is raised on the second consecutive reply from a wrong slave address.
        ''' </summary>
        Friend Const BAD_SLAVE_ADDRESS As String = "Bad Slave Address!!"
#End Region

#Region "Membri"
        ''' <summary>
        ''' Every callback is optional; the On* helpers skip any that are Nothing.
        ''' </summary>
        Private mReadResponseCallback As Landador.DriverIO.DataEventHandler = Nothing
        Private mWriteResponseCallback As EventHandler = Nothing
        Private mErrorCallback As Landador.DriverIO.MsgEventHandler = Nothing
        Private mReadFileResponseCallback As Landador.DriverIO.DataEventHandler = Nothing
        Private mWriteFileResponseCallback As EventHandler = Nothing

        Private mDataLink As DataLink

        Private mSlaveAddress As Byte
        Private mArea As ProtocolArea
        Private mStartAddress As UInt16
        Private mNumberOfPoint As UInt16
        ''' <summary>
        ''' This holds Errore until the first request sets it; dataReceived compares it with the
        ''' reply's function byte.
        ''' </summary>
        Private mFunctionCode As FunctionCode = FunctionCode.Errore
#End Region

#Region "Costruttore"
        Public Sub New(ByVal dataLink As DataLink)
            mDataLink = dataLink
            ' From here on, the DataLink hands each received frame to dataReceived, with byte 0
            ' holding the slave address.
            mDataLink.DataReceivedCallback = AddressOf dataReceived
        End Sub
#End Region

#Region "Proprietà"
        Public Property ReadResponseCallback() As Landador.DriverIO.DataEventHandler
            Get
                Return mReadResponseCallback
            End Get
            Set(ByVal value As Landador.DriverIO.DataEventHandler)
                mReadResponseCallback = value
            End Set
        End Property

        Public Property WriteResponseCallback() As EventHandler
            Get
                Return mWriteResponseCallback
            End Get
            Set(ByVal value As EventHandler)
                mWriteResponseCallback = value
            End Set
        End Property

        Public Property ErrorCallback() As Landador.DriverIO.MsgEventHandler
            Get
                Return mErrorCallback
            End Get
            Set(ByVal value As Landador.DriverIO.MsgEventHandler)
                mErrorCallback = value
            End Set
        End Property

        Public Property ReadFileResponseCallback() As Landador.DriverIO.DataEventHandler
            Get
                Return mReadFileResponseCallback
            End Get
            Set(ByVal value As Landador.DriverIO.DataEventHandler)
                mReadFileResponseCallback = value
            End Set
        End Property
        Public Property WriteFileResponseCallback() As EventHandler
            Get
                Return mWriteFileResponseCallback
            End Get
            Set(ByVal value As EventHandler)
                mWriteFileResponseCallback = value
            End Set
        End Property

        Public ReadOnly Property DataLink As DataLink
            Get
                Return mDataLink
            End Get
        End Property
#End Region

#Region "Lettura"
        Private Sub dataReceived(ByVal sender As Object, ByVal e As Landador.DriverIO.DataEventArgs)
            ' Static keeps its value per instance across calls. The first reply from another slave
            ' is ignored and Receive is called again; a second consecutive one is reported as
            ' BAD_SLAVE_ADDRESS and dropped.
            Static bErrorAlreadySent As Boolean = False
            ' Verifico lo Slave Address
            If e.Bytes(0) <> mSlaveAddress Then
                If bErrorAlreadySent Then
                    bErrorAlreadySent = False
                    OnError(BAD_SLAVE_ADDRESS)
                    Exit Sub
                Else
                    bErrorAlreadySent = True
                    mDataLink.Receive()
                    Exit Sub
                End If
            End If
            ' A frame from the expected slave resets the flag, so the next wrong address is again
            ' ignored once.
            bErrorAlreadySent = False
            ' Verifico se è un messaggio di familgia di Errore
            If (e.Bytes(1) And &H80) > 0 Then ' Errore
                ' errore nel messaggio di risposta
                Dim strError As String

                Dim drMainCode As Landador.Risorse.DefinitionDS.MainCodesRow
                ' The exception code at byte 2 is looked up in the configured MainCodes with
                ' protocol 0. An unknown code produces "Undefined error", and the raw frame in hex
                ' is appended either way.
                drMainCode = LandadorApplication.Config.Definition.MainCodes.FindByMainCodeProtocol(e.Bytes(2), 0)
                If drMainCode Is Nothing Then
                    strError = "Modbus Error - ""Undefined error"""
                Else
                    strError = "Modbus Error - """ & drMainCode.Errors & """"
                End If
                strError &= vbCrLf & "Byte: " & BitConverter.ToString(e.Bytes)
                OnError(strError)
                Exit Sub
            End If
            ' Verifico che la lunzione del messaggio combacii con quella della richiesta
            If e.Bytes(1) <> CType(mFunctionCode, Byte) Then
                ' A function code other than the last request's is not reported; the link simply
                ' waits for another frame.
                mDataLink.Receive()
                Exit Sub
            End If
            ' In base alla risposta eseguo le diverse Funcation Code
            Select Case CType(e.Bytes(1), FunctionCode)
                Case FunctionCode.ReadCoilStatus, FunctionCode.ReadInputStatus, FunctionCode.ReadHoldingRegisters, FunctionCode.ReadInputRegisters
                    ' This skips the address, the function and the byte-count bytes. Example: 01
                    ' 03 04 AA BB CC DD yields AA BB CC DD.
                    Dim respBytes(e.Bytes.Length - 3 - 1) As Byte
                    Array.Copy(e.Bytes, 3, respBytes, 0, respBytes.Length)
                    OnReadResponse(respBytes)

                Case FunctionCode.ForceSingleCoil, FunctionCode.PresetSingleRegister _
                      , FunctionCode.ForceMultipleCoils, FunctionCode.PresetMultipleRegisters
                    ' Write echoes carry nothing for the caller, so only the completion is
                    ' signalled.
                    OnWriteResponse()

                Case FunctionCode.ReadFileRecord
                    ' This skips the address, the function, the response length, the sub-response
                    ' length and the reference type, five bytes in all.
                    Dim respBytes(e.Bytes.Length - 5 - 1) As Byte
                    Array.Copy(e.Bytes, 5, respBytes, 0, respBytes.Length)
                    OnReadFileResponse(respBytes)

                Case FunctionCode.WriteFileRecord
                    OnWriteFileResponse()

            End Select

        End Sub

        ''' <summary>
        ''' These helpers pass Me as the sender, so handlers see this ModbusAP rather than the
        ''' DataLink.
        ''' </summary>
        Protected Sub OnReadResponse(ByVal bytes() As Byte)
            If mReadResponseCallback IsNot Nothing Then
                mReadResponseCallback(Me, New Landador.DriverIO.DataEventArgs(bytes))
            End If
        End Sub
        Protected Sub OnWriteResponse()
            If (mWriteResponseCallback IsNot Nothing) Then
                mWriteResponseCallback(Me, New EventArgs())
            End If
        End Sub

        Protected Sub OnError(ByVal strError As String)
            If mErrorCallback IsNot Nothing Then
                mErrorCallback(Me, New Landador.DriverIO.MsgEventArgs(strError))
            End If
        End Sub

        Protected Sub OnReadFileResponse(ByVal bytes() As Byte)
            If mReadFileResponseCallback IsNot Nothing Then
                mReadFileResponseCallback(Me, New Landador.DriverIO.DataEventArgs(bytes))
            End If
        End Sub
        Protected Sub OnWriteFileResponse()
            If (mWriteFileResponseCallback IsNot Nothing) Then
                mWriteFileResponseCallback(Me, New EventArgs())
            End If
        End Sub

        Public Sub ReadRequest(ByVal slaveAddress As Byte, ByVal area As ProtocolArea,
                               ByVal startAddress As UInt16, ByVal numberOfPoint As UInt16)

            ' The fields are stored before sending because getReadCommand builds the frame from
            ' them and dataReceived checks the reply against them.
            mSlaveAddress = slaveAddress
            mArea = area
            mStartAddress = startAddress
            mNumberOfPoint = numberOfPoint
            mDataLink.SendAndReceive(getReadCommand())
        End Sub

        Private Function getReadCommand() As Byte()
            ' Builds a six-byte frame: address, function, start high and low, count high and low.
            ' The function is picked from mArea.
            Dim uiSend(5) As Byte
            uiSend(0) = mSlaveAddress
            Select Case mArea
                Case ProtocolArea.OutputRegister
                    mFunctionCode = FunctionCode.ReadHoldingRegisters
                Case ProtocolArea.InputRegister
                    mFunctionCode = FunctionCode.ReadInputRegisters
                Case ProtocolArea.InputCoil
                    mFunctionCode = FunctionCode.ReadInputStatus
                Case ProtocolArea.OutputCoil
                    mFunctionCode = FunctionCode.ReadCoilStatus
            End Select
            uiSend(1) = CType(mFunctionCode, Byte)
            Dim bStart As Byte() = BitConverter.GetBytes(mStartAddress)
            ' BitConverter gives the low byte first on little-endian hosts; reversing it puts
            ' start 0x0102 on the wire as 01 02.
            Array.Reverse(bStart)
            bStart.CopyTo(uiSend, 2)
            Dim bSize As Byte() = BitConverter.GetBytes(mNumberOfPoint)
            Array.Reverse(bSize)
            bSize.CopyTo(uiSend, 4)

            Return uiSend
        End Function
#End Region


#Region "Scrittura"
        Public Sub RegisterWriteRequest(ByVal slaveAddress As Byte, ByVal startAddress As UInt16, ByVal numberOfPoint As UInt16, ByVal bytesToWrite As Byte(), Optional ByVal isPresetSingle As Boolean = False)
            Dim frame As Byte()
            mSlaveAddress = slaveAddress
            mArea = ProtocolArea.OutputRegister
            mStartAddress = startAddress
            mNumberOfPoint = numberOfPoint

            ' Function 06 is used only when writing one point and the caller asks for it;
            ' otherwise a single register still goes out as a multiple write.
            If (numberOfPoint = 1 AndAlso isPresetSingle) Then
                frame = getPresetSingleRegisterCommand(bytesToWrite)
            Else
                frame = getPresetMultipleRegistersCommand(bytesToWrite)
            End If

            mDataLink.SendAndReceive(frame)
        End Sub

        Private Function getPresetMultipleRegistersCommand(ByVal bytesToWrite() As Byte) As Byte()
            ' The frame is seven header bytes plus the data. Example: two registers as four bytes
            ' give an 11-byte frame with 4 at index 6.
            Dim uiSend(7 + bytesToWrite.Length - 1) As Byte
            uiSend(0) = mSlaveAddress
            mFunctionCode = FunctionCode.PresetMultipleRegisters
            uiSend(1) = CType(mFunctionCode, Byte)
            Dim bStart As Byte() = BitConverter.GetBytes(mStartAddress)
            Array.Reverse(bStart)
            bStart.CopyTo(uiSend, 2)
            Dim bSize As Byte() = BitConverter.GetBytes(mNumberOfPoint)
            Array.Reverse(bSize)
            bSize.CopyTo(uiSend, 4)

            uiSend(6) = CType(bytesToWrite.Length, Byte)
            bytesToWrite.CopyTo(uiSend, 7)

            Return uiSend
        End Function
        Private Function getPresetSingleRegisterCommand(ByVal bytesToWrite() As Byte) As Byte()
            ' Here the start address fills bytes 2 and 3. bytesToWrite is copied as given into
            ' bytes 4 and 5, so it must already be in wire order and two bytes long.
            Dim uiSend(5) As Byte
            uiSend(0) = mSlaveAddress
            mFunctionCode = FunctionCode.PresetSingleRegister
            uiSend(1) = CType(mFunctionCode, Byte)
            Dim bStart As Byte() = BitConverter.GetBytes(mStartAddress)
            Array.Reverse(bStart)
            bStart.CopyTo(uiSend, 2)

            bytesToWrite.CopyTo(uiSend, 4)

            Return uiSend
        End Function

        Public Sub CoilWriteRequest(ByVal slaveAddress As Byte, ByVal startAddress As UInt16, ByVal numberOfPoint As UInt16, ByVal values() As Boolean, Optional ByVal isForceSingle As Boolean = False)
            Dim frame As Byte()
            mSlaveAddress = slaveAddress
            mArea = ProtocolArea.OutputCoil
            mStartAddress = startAddress
            mNumberOfPoint = numberOfPoint

            ' For a single-coil write only values(0) is sent.
            If (numberOfPoint = 1 AndAlso isForceSingle) Then
                frame = getForceSingleCoilCommand(values(0))
            Else
                frame = getForceMultipleCoilsCommand(values)
            End If
            mDataLink.SendAndReceive(frame)
        End Sub

        Private Function getForceMultipleCoilsCommand(ByVal values As Boolean()) As Byte()
            ' length is the number of data bytes that hold the packed coil bits. It is derived
            ' from DriverCommon.CeilingModulo divided by 8.
            Dim length As Integer = DriverCommon.CeilingModulo(8, values.Length) \ 8
            Dim uiSend(7 + length - 1) As Byte
            Dim cntByte, cntBitInByte As Integer

            For c As Integer = 0 To values.Length - 1
                cntByte = c \ 8
                cntBitInByte = c Mod 8
                ' Coil c goes into data byte c \ 8 at bit c Mod 8. For example, coil 10 lands in
                ' byte 8, bit 2.
                SetBit(uiSend(cntByte + 7), cntBitInByte, values(c))
            Next
            uiSend(6) = CType(length, Byte)

            uiSend(0) = mSlaveAddress
            mFunctionCode = FunctionCode.ForceMultipleCoils
            uiSend(1) = CType(mFunctionCode, Byte)
            Dim bStart As Byte() = BitConverter.GetBytes(mStartAddress)
            Array.Reverse(bStart)
            bStart.CopyTo(uiSend, 2)
            ' The quantity field is taken from values.Length rather than numberOfPoint.
            Dim bSize As Byte() = BitConverter.GetBytes(CShort(values.Length))
            Array.Reverse(bSize)
            bSize.CopyTo(uiSend, 4)

            Return uiSend
        End Function

        Private Function getForceSingleCoilCommand(ByVal value As Boolean) As Byte()
            Dim uiSend(5) As Byte
            If value Then
                ' An on coil is sent as FF 00 and an off coil as 00 00; byte 5 always stays zero.
                uiSend(4) = &HFF
            Else
                uiSend(4) = 0
            End If
            uiSend(0) = mSlaveAddress
            mFunctionCode = FunctionCode.ForceSingleCoil
            uiSend(1) = CType(mFunctionCode, Byte)
            Dim bStart As Byte() = BitConverter.GetBytes(mStartAddress)
            Array.Reverse(bStart)
            bStart.CopyTo(uiSend, 2)
            Return uiSend
        End Function
#End Region

#Region "Read/Write File"
        Public Sub ReadFileRequest(ByVal slaveAddress As Byte, ByVal fileNumber As UInt16, ByVal recordNumber As UInt16, ByVal recordLength As UInt16)
            ' Builds a fixed ten-byte request for a single sub-request. Byte 2 is the byte count 7
            ' and byte 3 is reference type 6, followed by the file, record and length, each high
            ' byte first. mArea, mStartAddress and mNumberOfPoint are not changed here.
            Dim uiSend(0 To 9) As Byte
            mSlaveAddress = slaveAddress
            uiSend(0) = slaveAddress
            mFunctionCode = FunctionCode.ReadFileRecord
            uiSend(1) = CType(mFunctionCode, Byte)
            uiSend(2) = &H7
            uiSend(3) = &H6
            Dim fn As Byte() = BitConverter.GetBytes(fileNumber)
            Array.Reverse(fn)
            fn.CopyTo(uiSend, 4)
            Dim rn As Byte() = BitConverter.GetBytes(recordNumber)
            Array.Reverse(rn)
            rn.CopyTo(uiSend, 6)
            Dim rl As Byte() = BitConverter.GetBytes(recordLength)
            Array.Reverse(rl)
            rl.CopyTo(uiSend, 8)
            mDataLink.SendAndReceive(uiSend)
        End Sub
        Public Sub WriteFileRequest(ByVal slaveAddress As Byte, ByVal fileNumber As UInt16, ByVal recordNumber As UInt16, ByVal recordLength As UInt16, ByVal bytes As Byte())
            ' The frame is ten bytes plus two per record word. Example: recordLength 3 gives 16
            ' bytes, with 13 in byte 2, and bytes must then hold six bytes.
            Dim uiSend(0 To 10 + recordLength * 2 - 1) As Byte
            mSlaveAddress = slaveAddress
            uiSend(0) = slaveAddress
            mFunctionCode = FunctionCode.WriteFileRecord
            uiSend(1) = CType(mFunctionCode, Byte)
            uiSend(2) = CType(7 + recordLength * 2, Byte)
            uiSend(3) = &H6
            Dim fn As Byte() = BitConverter.GetBytes(fileNumber)
            Array.Reverse(fn)
            fn.CopyTo(uiSend, 4)
            Dim rn As Byte() = BitConverter.GetBytes(recordNumber)
            Array.Reverse(rn)
            rn.CopyTo(uiSend, 6)
            Dim rl As Byte() = BitConverter.GetBytes(recordLength)
            Array.Reverse(rl)
            rl.CopyTo(uiSend, 8)
            bytes.CopyTo(uiSend, 10)

            mDataLink.SendAndReceive(uiSend)
        End Sub
#End Region

#Region "IDisposable Support"
        Private disposedValue As Boolean ' Per rilevare chiamate ridondanti

        ' IDisposable
        Protected Overridable Sub Dispose(disposing As Boolean)
            ' Disposing with disposing True drops every callback and the DataLink reference, so no
            ' handler of this instance is called through them afterwards.
            If Not Me.disposedValue Then
                If disposing Then
                    mReadResponseCallback = Nothing
                    mWriteResponseCallback = Nothing
                    mErrorCallback = Nothing
                    mReadFileResponseCallback = Nothing
                    mWriteFileResponseCallback = Nothing
                    mDataLink = Nothing
                End If
            End If
            ' The flag is set even when disposing is False, so later calls do nothing.
            Me.disposedValue = True
        End Sub

#Region " IDisposable Support "
        ' Questo codice è aggiunto da Visual Basic per implementare in modo corretto il modello Disposable.
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Non modificare questo codice. Inserire il codice di pulitura in Dispose(disposing As Boolean).
            Dispose(True)
        End Sub
#End Region

#End Region

    End Class

End Namespace
