Imports System.IO

Namespace DriverIO

    Public Class TCPParameters
        Public ReadOnly Property Host As String
        Public ReadOnly Property Port As Integer
        Public Sub New(ByVal host As String, ByVal port As Integer)
            Me.Host = host
            Me.Port = port
        End Sub
    End Class

    ''' <summary>
    ''' Valori come System.IO.Ports.Parity, nell'ordine delle righe della tabella Config.Parity.
    ''' </summary>
    Public Enum ParityEnum
        noParity = 0
        oddParity = 1
        evenParity = 2
        markParity = 3
        spaceParity = 4
    End Enum

    ''' <summary>
    ''' Valori come System.IO.Ports.StopBits.
    ''' </summary>
    Public Enum StopBitEnum
        One = 1
        Two = 2
    End Enum

    Public Class SerialParameters
        Public ReadOnly Property PortNumber As Integer
        Public ReadOnly Property BaudRate As Integer
        Public ReadOnly Property DataBits As Integer
        Public ReadOnly Property StopBits As StopBitEnum
        Public ReadOnly Property Parity As ParityEnum
        Public Sub New(ByVal portNumber As Integer, ByVal baudRate As Integer, ByVal dataBits As Integer,
                       ByVal stopBits As StopBitEnum, ByVal parity As ParityEnum)
            Me.PortNumber = portNumber
            Me.BaudRate = baudRate
            Me.DataBits = dataBits
            Me.StopBits = stopBits
            Me.Parity = parity
        End Sub
    End Class

    ''' <summary>
    ''' Porte COM numerate 1..n. Fuori da Windows COMn è il device della variabile d'ambiente
    ''' LANDADOR_COMn (per esempio un capo di una coppia pty di socat), altrimenti /dev/ttyS(n-1).
    ''' </summary>
    Public Class RS232
        Public Shared Function PortName(ByVal portNumber As Integer) As String
            If Path.DirectorySeparatorChar = "\"c Then Return "COM" & portNumber
            Dim name As String = Environment.GetEnvironmentVariable("LANDADOR_COM" & portNumber)
            If String.IsNullOrEmpty(name) Then name = "/dev/ttyS" & (portNumber - 1)
            Return name
        End Function

        Public Shared Function IsPortAvailable(ByVal portNumber As Integer) As Boolean
            If Path.DirectorySeparatorChar = "\"c Then Return Ports.SerialPort.GetPortNames().Contains(PortName(portNumber))
            Return File.Exists(PortName(portNumber))
        End Function
    End Class

End Namespace
