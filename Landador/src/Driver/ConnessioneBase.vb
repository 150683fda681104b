Imports System.ComponentModel
Imports System.Threading
Imports System.Timers
Namespace Driver
Public MustInherit Class ConnessioneBase
    Protected WithEvents tmrUtilizzoRete As New System.Timers.Timer(30000)
    ''' <summary>
    ''' Runs on a thread-pool thread every 30 s, because AutoReset stays True. Each tick closes one
    ''' measurement interval and opens the next.
    ''' </summary>
    Private Sub tmrUtilizzoRete_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles tmrUtilizzoRete.Elapsed
        Try
            'se scatta il timer registra la fine dell'intervallo di test
            mUtilizzoRete = (tmrUtilizzoRete.Interval - mTempoInattivita) / tmrUtilizzoRete.Interval
            ' Average busy time per command. For example, 9000 ms busy over 45 commands gives 200
            ' ms. With zero commands it is 0, and the interval closes like any other.
            mTempoPerComando = If(mNumComandi = 0, 0, CInt((tmrUtilizzoRete.Interval - mTempoInattivita) / mNumComandi))
            mTempoInattivita = 0
            mNumComandi = 0
            OnUtilizzoReteChanged()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Resets all four figures, so counts gathered before this call are discarded.
    ''' </summary>
    Protected Sub startUtilizzoRete()
        'parte un new intervallo quando è inviato un comando
        tmrUtilizzoRete.Start()
        mTempoInattivita = 0
        mNumComandi = 0
        mTempoPerComando = 0
        mUtilizzoRete = 0
    End Sub
    ''' <summary>
    ''' spazio time in cui la rete e ferma
    ''' </summary>
    ''' <remarks></remarks>
    Protected mTempoInattivita As Double
    ''' <summary> 
    ''' numero dei comandi scambiati
    ''' </summary>
    ''' <remarks></remarks>
    Protected mNumComandi As Integer
    Protected mUtilizzoRete As Double
    ''' <summary>
    ''' Tempo di risposta di un SingleOperation, in millisecondi
    ''' </summary>
    ''' <remarks></remarks>
    Protected mTempoPerComando As Integer
    Public ReadOnly Property UtilizzoRete() As Double
        Get
            Return mUtilizzoRete
        End Get
    End Property

    ''' <summary>
    ''' Tempo medio di risposta al singolo comando, in millisecondi
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property TempoPerComando() As Integer
        Get
            Return mTempoPerComando
        End Get
    End Property
    ''' <summary>
    ''' Used to subscribe to communication events.
    ''' </summary>
    ''' <remarks></remarks>
    Public Event StatusChanged As EventHandler
    ''' <summary>
    ''' Used to trigger a StatusChanged event. 
    ''' The event will be triggered in the context that created the connection object.
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub OnStatusChanged()
        Dim args As EventArgs = EventArgs.Empty

        ' With no target, the handlers run on the calling thread; with no handler nothing is posted.
        If mTarget Is Nothing OrElse StatusChangedEvent Is Nothing Then
            RaiseEvent StatusChanged(Me, args)
        Else
            ' Marshals to the thread owning mTarget and returns without waiting for the handlers.
            mTarget.BeginInvoke(StatusChangedEvent, New Object() {Me, args})
        End If
    End Sub

    Public Sub New()
    End Sub

    Public Event UtilizzoReteChanged As EventHandler

    Protected Sub OnUtilizzoReteChanged()
        ' Without a target or a handler this event is never raised, unlike StatusChanged.
        If Not mTarget Is Nothing AndAlso UtilizzoReteChangedEvent IsNot Nothing Then
            mTarget.BeginInvoke(UtilizzoReteChangedEvent, New Object() {Me, EventArgs.Empty})
        End If
    End Sub

    Protected mTarget As System.ComponentModel.ISynchronizeInvoke

End Class

End Namespace
