Imports System.IO
Imports System.IO.Ports
Imports System.Runtime.InteropServices

Namespace DriverIO

    ''' <summary>
    ''' Modbus RTU su porta seriale. Sotto Mono l'evento DataReceived di SerialPort non arriva, perciò
    ''' il thread di lettura legge con ReadTimeout = ReadIntervalTimeout.
    ''' </summary>
    Public Class ChannelSerialPortAPI
        Inherits ChannelPh

        Private ReadOnly mParameters As SerialParameters
        Private mPort As SerialPort
        ' Mono non apre con SerialPort una pseudo-tty (per esempio di socat): l'ioctl dei segnali
        ' DTR/RTS fallisce. Allora la linea, già raw, si usa come file, uno per leggere e uno per
        ' scrivere (un FileStream ha un solo buffer per le due direzioni), e poll dice se ci sono bytes.
        Private mPty, mPtyOut As FileStream

        <StructLayout(LayoutKind.Sequential)>
        Private Structure PollFd
            Public Fd As Integer
            Public Events As Short
            Public Revents As Short
        End Structure

        <DllImport("libc")>
        Private Shared Function poll(ByRef fd As PollFd, ByVal count As UInteger, ByVal timeout As Integer) As Integer
        End Function

        Public Sub New(ByVal parameters As SerialParameters)
            mParameters = parameters
        End Sub

        Protected Overrides Sub Open()
            With mParameters
                mPort = New SerialPort(RS232.PortName(.PortNumber), .BaudRate, CType(.Parity, Parity), .DataBits, CType(.StopBits, StopBits))
            End With
            Try
                mPort.Open()
            Catch ex As IOException When Type.GetType("Mono.Runtime") IsNot Nothing
                ' buffer minimo: le letture vanno dirette al file
                mPty = New FileStream(mPort.PortName, FileMode.Open, FileAccess.Read, FileShare.ReadWrite, 1)
                mPtyOut = New FileStream(mPort.PortName, FileMode.Open, FileAccess.Write, FileShare.ReadWrite, 1)
                mPort = Nothing
            End Try
        End Sub

        Protected Overrides Sub Close()
            mPort?.Close()
            mPty?.Close()
            mPtyOut?.Close()
        End Sub

        Protected Overrides Sub Write(ByVal bytes As Byte())
            If mPty Is Nothing Then
                mPort.Write(bytes, 0, bytes.Length)
            Else
                mPtyOut.Write(bytes, 0, bytes.Length)
                mPtyOut.Flush()
            End If
        End Sub

        Protected Overrides Sub ReadFrames()
            ReadRtuFrames(Function(buffer, ms)
                              If mClosed Then Return -1
                              If mPty IsNot Nothing Then
                                  Dim fd As New PollFd With {.Fd = mPty.SafeFileHandle.DangerousGetHandle().ToInt32(), .Events = 1}
                                  If poll(fd, 1, ms) <= 0 Then Return 0
                                  Dim n As Integer = mPty.Read(buffer, 0, buffer.Length)
                                  Return If(n = 0, -1, n)
                              End If
                              mPort.ReadTimeout = ms
                              Try
                                  Return mPort.Read(buffer, 0, buffer.Length)
                              Catch ex As TimeoutException
                                  Return 0
                              End Try
                          End Function)
        End Sub

        Public Overrides Sub ClearInputBuffer()
            If mPort IsNot Nothing AndAlso mPort.IsOpen Then mPort.DiscardInBuffer()
            MyBase.ClearInputBuffer()
        End Sub

    End Class

End Namespace
