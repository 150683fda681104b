Namespace DriverIO

    ''' <summary>
    ''' Un frame completo ricevuto (o da passare al livello superiore).
    ''' </summary>
    Public Class DataEventArgs
        Inherits EventArgs
        Public ReadOnly Property Bytes As Byte()
        Public Sub New(ByVal bytes As Byte())
            Me.Bytes = bytes
        End Sub
    End Class

    Public Delegate Sub DataEventHandler(ByVal sender As Object, ByVal e As DataEventArgs)

    Public Class MsgEventArgs
        Inherits EventArgs
        Public ReadOnly Property Message As String
        Public Sub New(ByVal msg As String)
            Message = msg
        End Sub
    End Class

    Public Delegate Sub MsgEventHandler(ByVal sender As Object, ByVal e As MsgEventArgs)

    ''' <summary>
    ''' Bytes scambiati sulla linea: Send = True se inviati, False se ricevuti.
    ''' </summary>
    Public Class LogEventArgs
        Inherits EventArgs
        Public ReadOnly Property Bytes As Byte()
        Public ReadOnly Property Send As Boolean
        Public Sub New(ByVal bytes As Byte(), ByVal send As Boolean)
            Me.Bytes = bytes
            Me.Send = send
        End Sub
    End Class

    Public Delegate Sub LogEventHandler(ByVal sender As Object, ByVal e As LogEventArgs)

    ''' <summary>
    ''' Esamina i bytes accumulati: -2 = frame completo, -3 = incompleto o non valido, continua a leggere.
    ''' </summary>
    Public Delegate Function CheckIncomingDataHandler(ByVal bytes As Byte()) As Integer

End Namespace
