Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports System.Xml.Serialization

Namespace Modbus

    ''' <summary>
    ''' Server Modbus TCP sulla propria porta: risponde ai codici funzione 1-4 dalle sue aree e
    ''' applica 5, 6, 15 e 16 ai coil e agli holding register. Lo unit id non è controllato.
    ''' </summary>
    Public Class ModbusSlave

        ''' <summary>
        ''' Modbus exception codes, sent in the second byte of an error response.
        ''' </summary>
        Private Const ILLEGAL_FUNCTION As Byte = 1
        Private Const ILLEGAL_DATA_ADDRESS As Byte = 2
        Private Const ILLEGAL_DATA_VALUE As Byte = 3

        Private ReadOnly mMemoryAreas As MemoryAreas
        ''' <summary>
        ''' Open connections, kept so Disconnect can close them. The accept and serve tasks run on
        ''' pool threads, so the list is always used under SyncLock on itself.
        ''' </summary>
        Private ReadOnly mClients As New List(Of TcpClient)
        ''' <summary>
        ''' Nothing while stopped. Connect, Disconnect and the accept loop all use it as the running
        ''' flag.
        ''' </summary>
        Private mListener As TcpListener
        Private mClientNumber As Integer
        ''' <summary>
        ''' Set by ModbusSlaves on insert and cleared on removal; while it is Nothing, WriteLog
        ''' drops its messages.
        ''' </summary>
        Friend Parent As ModbusSlaves

        Public Sub New()
            mMemoryAreas = New MemoryAreas(Me)
        End Sub

#Region "Proprieta"

        Public Property Name As String = String.Empty

        ''' <summary>
        ''' 502 is the standard Modbus TCP port.
        ''' </summary>
        Public Property Port As Integer = 502

        Public ReadOnly Property MemoryAreas As MemoryAreas
            Get
                Return mMemoryAreas
            End Get
        End Property

        ''' <summary>
        ''' Master collegati in questo momento.
        ''' </summary>
        <XmlIgnore>
        Public ReadOnly Property ClientNumber As Integer
            Get
                Return Volatile.Read(mClientNumber)
            End Get
        End Property

#End Region

#Region "Server"

        Public Sub Connect()
            ' A slave that is already listening ignores a second call.
            If mListener IsNot Nothing Then Exit Sub
            Dim listener As New TcpListener(IPAddress.Any, Port)
            ' Dopo uno Stop la porta torna libera anche con connessioni ancora in TIME_WAIT.
            listener.Server.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReuseAddress, True)
            ' Start throws if the port is taken. The field is assigned only after Start, so a
            ' failed start leaves the slave stopped and Connect can be called again.
            listener.Start()
            mListener = listener
            WriteLog(String.Format(ModbusUI.TestiModbusSlave.InAscolto, Name, Port), TipoLog.Info)
            ' The task is not awaited, so Connect returns once the listener has started and the
            ' accept loop runs on its own.
            Dim t = accetta(listener)
        End Sub

        Public Sub Disconnect()
            Dim listener = mListener
            If listener Is Nothing Then Exit Sub
            ' The field is cleared before Stop. When the stopped listener makes the accept loop
            ' fail, the loop sees the change and skips the error log.
            mListener = Nothing
            listener.Stop()
            Dim clients As TcpClient()
            ' The list is copied under the lock and the clients are closed outside it. Each closed
            ' client makes its serve task fail its read and then remove itself, and that removal
            ' takes the same lock.
            SyncLock mClients
                clients = mClients.ToArray()
            End SyncLock
            For Each client In clients
                client.Close()
            Next
            WriteLog(String.Format(ModbusUI.TestiModbusSlave.Fermato, Name), TipoLog.Info)
        End Sub

        Private Async Function accetta(listener As TcpListener) As Task
            Do
                Dim client As TcpClient
                Try
                    ' ConfigureAwait(False) runs every continuation on the thread pool instead of
                    ' the caller's context.
                    client = Await listener.AcceptTcpClientAsync().ConfigureAwait(False)
                Catch ex As Exception
                    ' An error from a listener that is still current is logged. The loop ends in
                    ' both cases, and while mListener is still set, Connect does nothing until
                    ' Disconnect has run.
                    If mListener Is listener Then WriteLog(String.Format("{0}: {1}", Name, ex.Message), TipoLog.Error)
                    Exit Do
                End Try
                ' Not awaited, so each master is served at the same time as the loop accepts the
                ' next one.
                Dim t = servi(client)
            Loop
        End Function

        Private Async Function servi(client As TcpClient) As Task
            ' Read before the loop so the disconnect message still has the address after the
            ' socket is closed.
            Dim remoto = client.Client.RemoteEndPoint.ToString()
            SyncLock mClients
                mClients.Add(client)
            End SyncLock
            Interlocked.Increment(mClientNumber)
            WriteLog(String.Format(ModbusUI.TestiModbusSlave.ClientConnesso, Name, remoto), TipoLog.Info)
            Try
                Dim stream = client.GetStream()
                ' The 7-byte MBAP header: transaction id (2 bytes), protocol id (2), length (2),
                ' unit id (1).
                Dim header(6) As Byte
                Do
                    If Not Await leggi(stream, header) Then Exit Do
                    ' MBAP: transazione, protocollo (0), lunghezza (unit id + PDU), unit id.
                    Dim lunghezza = header(4) * 256 + header(5)
                    ' A non-zero protocol id or a length outside 2..254 closes the connection
                    ' without an answer. The minimum 2 is unit id plus function code; the maximum
                    ' 254 is unit id plus the 253-byte PDU limit.
                    If header(2) <> 0 OrElse header(3) <> 0 OrElse lunghezza < 2 OrElse lunghezza > 254 Then Exit Do
                    ' The length counts the unit id already read, so the PDU has lunghezza - 1
                    ' bytes; a length of 6 gives the 5-byte PDU of function, address and quantity.
                    Dim pdu(lunghezza - 2) As Byte
                    If Not Await leggi(stream, pdu) Then Exit Do
                    Dim risposta = elabora(pdu)
                    Dim frame(risposta.Length + 6) As Byte
                    ' The transaction and protocol ids are echoed so the master can pair the
                    ' response with its request.
                    Array.Copy(header, frame, 4)
                    ' The length field counts unit id plus PDU: a 2-byte exception response gives
                    ' 3.
                    frame(4) = CByte((risposta.Length + 1) >> 8)
                    frame(5) = CByte((risposta.Length + 1) And &HFF)
                    frame(6) = header(6)
                    Array.Copy(risposta, 0, frame, 7, risposta.Length)
                    ' The next request is read only after this write completes, so requests on one
                    ' connection are answered strictly in order.
                    Await stream.WriteAsync(frame, 0, frame.Length).ConfigureAwait(False)
                Loop
            Catch ex As Exception
                ' Connessione chiusa dal master o da Disconnect.
            End Try
            ' Reached both on a normal end and after an exception, so the list, the counter and
            ' the log always follow the open connections.
            client.Close()
            SyncLock mClients
                mClients.Remove(client)
            End SyncLock
            Interlocked.Decrement(mClientNumber)
            WriteLog(String.Format(ModbusUI.TestiModbusSlave.ClientDisconnesso, Name, remoto), TipoLog.Info)
        End Function

        ''' <summary>
        ''' ReadAsync can return fewer bytes than requested, so it is repeated until the buffer is
        ''' full. A read of 0 bytes means the master closed the connection, and the result is False.
        ''' </summary>
        Private Shared Async Function leggi(stream As NetworkStream, buffer As Byte()) As Task(Of Boolean)
            Dim letti = 0
            While letti < buffer.Length
                Dim n = Await stream.ReadAsync(buffer, letti, buffer.Length - letti).ConfigureAwait(False)
                If n = 0 Then Return False
                letti += n
            End While
            Return True
        End Function

#End Region

#Region "Protocollo"

        ''' <summary>
        ''' Il PDU di risposta a una richiesta.
        ''' </summary>
        Private Function elabora(pdu As Byte()) As Byte()
            ' The function code selects the table. An unsupported code gets an illegal-function
            ' response before the length is checked.
            Dim fc = pdu(0)
            Dim tipo As MemoryAreaType
            Select Case fc
                Case Driver.FunctionCode.ReadCoilStatus, Driver.FunctionCode.ForceSingleCoil, Driver.FunctionCode.ForceMultipleCoils : tipo = MemoryAreaType.Coils
                Case Driver.FunctionCode.ReadInputStatus : tipo = MemoryAreaType.DiscreteInputs
                Case Driver.FunctionCode.ReadHoldingRegisters, Driver.FunctionCode.PresetSingleRegister, Driver.FunctionCode.PresetMultipleRegisters : tipo = MemoryAreaType.HoldingRegisters
                Case Driver.FunctionCode.ReadInputRegisters : tipo = MemoryAreaType.InputRegisters
                Case Else : Return eccezione(fc, ILLEGAL_FUNCTION)
            End Select
            ' Every supported request has at least the function code, the address and a second
            ' 16-bit field, so any shorter PDU is rejected.
            If pdu.Length < 5 Then Return eccezione(fc, ILLEGAL_DATA_VALUE)
            ' Both fields are big-endian. For codes 5 and 6 the second field is the value to
            ' write, not a quantity.
            Dim indirizzo = pdu(1) * 256 + pdu(2)
            Dim quantita = pdu(3) * 256 + pdu(4)
            Dim valori As UShort()

            Select Case fc
                Case Driver.FunctionCode.ReadCoilStatus, Driver.FunctionCode.ReadInputStatus, Driver.FunctionCode.ReadHoldingRegisters, Driver.FunctionCode.ReadInputRegisters
                    ' Limits from the Modbus specification: 2000 bits for coils and discrete
                    ' inputs, 125 registers for register reads.
                    If quantita < 1 OrElse quantita > If(fc <= Driver.FunctionCode.ReadInputStatus, 2000, 125) Then Return eccezione(fc, ILLEGAL_DATA_VALUE)
                    Dim area = trovaArea(tipo, indirizzo, quantita)
                    If area Is Nothing Then Return eccezione(fc, ILLEGAL_DATA_ADDRESS)
                    ' The request address is base 0 and StartAddress is base 1: with StartAddress
                    ' 101 and address 104, the offset is 104 + 1 - 101 = 4. trovaArea has already
                    ' checked the range.
                    valori = area.Leggi(indirizzo + 1 - area.StartAddress, quantita)
                    Dim dati = If(fc <= Driver.FunctionCode.ReadInputStatus, impaccaBit(valori), impaccaRegistri(valori))
                    ' The response is function code, byte count, then data; 10 coils pack into 2
                    ' bytes, giving a 4-byte PDU.
                    Dim risposta(dati.Length + 1) As Byte
                    risposta(0) = fc
                    risposta(1) = CByte(dati.Length)
                    Array.Copy(dati, 0, risposta, 2, dati.Length)
                    Return risposta
                Case Driver.FunctionCode.ForceSingleCoil
                    ' Only FF00 (on) and 0000 (off) are accepted as coil values.
                    If quantita <> &HFF00 AndAlso quantita <> 0 Then Return eccezione(fc, ILLEGAL_DATA_VALUE)
                    valori = {If(quantita = 0, 0US, 1US)}
                Case Driver.FunctionCode.PresetSingleRegister
                    valori = {CUShort(quantita)}
                Case Else
                    ' Write limits from the specification: 1968 coils or 123 registers.
                    Dim maxQuantita = If(fc = Driver.FunctionCode.ForceMultipleCoils, 1968, 123)
                    ' Expected byte count: 10 coils need (10 + 7) \ 8 = 2 bytes, and 3 registers
                    ' need 6.
                    Dim byteAttesi = If(fc = Driver.FunctionCode.ForceMultipleCoils, (quantita + 7) \ 8, quantita * 2)
                    ' The declared byte count must match the quantity, and the PDU must really
                    ' hold that many bytes after it.
                    If quantita < 1 OrElse quantita > maxQuantita OrElse pdu.Length < 6 OrElse pdu(5) <> byteAttesi OrElse pdu.Length < 6 + byteAttesi Then
                        Return eccezione(fc, ILLEGAL_DATA_VALUE)
                    End If
                    ReDim valori(quantita - 1)
                    For i As Integer = 0 To quantita - 1
                        If fc = Driver.FunctionCode.ForceMultipleCoils Then
                            ' Coils are packed least significant bit first: coil i is bit i Mod 8
                            ' of data byte i \ 8.
                            valori(i) = CUShort((pdu(6 + i \ 8) >> (i Mod 8)) And 1)
                        Else
                            valori(i) = CUShort(pdu(6 + 2 * i) * 256 + pdu(7 + 2 * i))
                        End If
                    Next
            End Select

            ' The whole written range must lie inside one area of the right type; otherwise
            ' nothing is written.
            Dim areaScritta = trovaArea(tipo, indirizzo, valori.Length)
            If areaScritta Is Nothing Then Return eccezione(fc, ILLEGAL_DATA_ADDRESS)
            ' True marks the write as coming from a master, so every variable it touches raises
            ' Written.
            areaScritta.Scrivi(indirizzo + 1 - areaScritta.StartAddress, valori, True)
            ' La risposta a 5, 6, 15 e 16 ripete codice, indirizzo e valore o quantità.
            Dim eco(4) As Byte
            ' The first five PDU bytes are the function code, the address, and the value or
            ' quantity.
            Array.Copy(pdu, eco, 5)
            Return eco
        End Function

        ''' <summary>
        ''' L'area del tipo dato che contiene tutti gli elementi richiesti (indirizzo in base 0).
        ''' </summary>
        Private Function trovaArea(tipo As MemoryAreaType, indirizzo As Integer, quantita As Integer) As MemoryArea
            ' Areas are scanned in collection order and the first one holding the whole range is
            ' used, so where areas overlap the earlier one wins.
            For Each area As MemoryArea In mMemoryAreas
                ' In base 1 the range indirizzo+1 .. indirizzo+quantita must lie within
                ' StartAddress .. StartAddress+Size-1. With StartAddress 1 and Size 10, address 5
                ' with quantity 5 (6..10) fits, and quantity 6 does not.
                If area.AreaType = tipo AndAlso indirizzo + 1 >= area.StartAddress AndAlso
                   indirizzo + quantita <= area.StartAddress + area.Size - 1 Then
                    Return area
                End If
            Next
            Return Nothing
        End Function

        Private Shared Function eccezione(fc As Byte, codice As Byte) As Byte()
            ' The error response sets the high bit of the function code: 3 becomes &H83.
            Return {CByte(fc Or &H80), codice}
        End Function

        Private Shared Function impaccaBit(valori As UShort()) As Byte()
            ' One bit per value, rounded up to whole bytes, least significant bit first as in
            ' write requests.
            Dim dati((valori.Length + 7) \ 8 - 1) As Byte
            For i As Integer = 0 To valori.Length - 1
                If valori(i) <> 0 Then dati(i \ 8) = CByte(dati(i \ 8) Or (1 << (i Mod 8)))
            Next
            Return dati
        End Function

        Private Shared Function impaccaRegistri(valori As UShort()) As Byte()
            ' Two bytes per register, high byte first.
            Dim dati(valori.Length * 2 - 1) As Byte
            For i As Integer = 0 To valori.Length - 1
                dati(2 * i) = CByte(valori(i) >> 8)
                dati(2 * i + 1) = CByte(valori(i) And &HFF)
            Next
            Return dati
        End Function

#End Region

        Friend Sub WriteLog(messaggio As String, tipo As TipoLog)
            ' Messages reach listeners through the Log event of the owning collection.
            Parent?.OnLog(Me, New McLog.Log.LogEventArgs(messaggio, tipo))
        End Sub

    End Class

End Namespace
