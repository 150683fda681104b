Imports System.ComponentModel

Namespace Controlli

    ''' <summary>
    ''' Timer sincronizzato con l'orologio: Elapsed scatta ai multipli esatti dell'intervallo contati
    ''' dalla mezzanotte (es. ogni 30 sec alle :00 e alle :30), con SignalTime pari a quell'istante.
    ''' </summary>
    Public Class SyncTimer
        Inherits Component

#Region " Intervalli "
        ''' <summary>
        ''' Intervalli in secondi; MILLI_5 (0) è l'intervallo minimo di 5 ms.
        ''' </summary>
        Public Enum Intervals As Integer
            MILLI_5 = 0
            i1sec = 1
            SEC_1 = 1
            i2sec = 2
            i3sec = 3
            i4sec = 4
            i5sec = 5
            i6sec = 6
            i10sec = 10
            i12sec = 12
            i15sec = 15
            i20sec = 20
            i30sec = 30
            i1min = 60
            i2min = 120
            i3min = 180
            i4min = 240
            i5min = 300
            i6min = 360
            i10min = 600
            i12min = 720
            i15min = 900
            i20min = 1200
            i30min = 1800
        End Enum

        Public Shared Function IntervalsToString(ByVal i As Intervals) As String
            If i = Intervals.MILLI_5 Then Return "5 ms"
            If i < Intervals.i1min Then Return CInt(i) & " sec"
            Return CInt(i) \ 60 & " min"
        End Function

        ''' <summary>
        ''' Tabella degli intervalli: colonna "ID" (valore dell'enum) e "Name" (testo).
        ''' </summary>
        Public Shared Function GetIntervalsDataTable() As DataTable
            Dim dt As New DataTable
            dt.Columns.Add("ID", GetType(Integer))
            dt.Columns.Add("Name", GetType(String))
            For Each v As Integer In [Enum].GetValues(GetType(Intervals)).Cast(Of Integer)().Distinct()
                dt.Rows.Add(v, IntervalsToString(CType(v, Intervals)))
            Next
            Return dt
        End Function
#End Region

#Region " Variabili private "
        Private WithEvents mTimer As New Timers.Timer With {.AutoReset = False}
        Private mInterval As Intervals = Intervals.i1sec
        Private mEnabled As Boolean
        Private mProssimo As DateTime
#End Region

        Public Event Elapsed(ByVal sender As Object, ByVal e As ElapsedEventArgs)

#Region " Proprietà "
        Public Property Interval As Intervals
            Get
                Return mInterval
            End Get
            Set(ByVal value As Intervals)
                mInterval = value
                If mEnabled Then programma()
            End Set
        End Property

        Public ReadOnly Property Enabled As Boolean
            Get
                Return mEnabled
            End Get
        End Property

        ''' <summary>
        ''' Oggetto (di solito un form) attraverso cui si solleva Elapsed.
        ''' </summary>
        Public Property SynchronizingObject As ISynchronizeInvoke
            Get
                Return mTimer.SynchronizingObject
            End Get
            Set(ByVal value As ISynchronizeInvoke)
                mTimer.SynchronizingObject = value
            End Set
        End Property
#End Region

#Region " Start/Stop "
        Public Sub Start()
            mEnabled = True
            programma()
        End Sub

        Public Sub [Stop]()
            mEnabled = False
            mTimer.Stop()
        End Sub
#End Region

#Region " Temporizzazione "
        Private ReadOnly Property periodo As TimeSpan
            Get
                If mInterval = Intervals.MILLI_5 Then Return TimeSpan.FromMilliseconds(5)
                Return TimeSpan.FromSeconds(CInt(mInterval))
            End Get
        End Property

        ''' <summary>
        ''' Fissa il prossimo multiplo dell'intervallo dopo l'ora attuale e arma il timer.
        ''' </summary>
        Private Sub programma()
            Dim adesso As DateTime = DateTime.Now
            Dim p As Long = periodo.Ticks
            mProssimo = adesso.Date.AddTicks(((adesso - adesso.Date).Ticks \ p + 1) * p)
            mTimer.Interval = Math.Max(1, (mProssimo - adesso).TotalMilliseconds)
            mTimer.Start()
        End Sub

        Private Sub mTimer_Elapsed(ByVal sender As Object, ByVal e As Timers.ElapsedEventArgs) Handles mTimer.Elapsed
            If Not mEnabled Then Exit Sub
            Dim segnale As DateTime = mProssimo
            ' Il timer può scattare un attimo prima: si attende l'istante esatto prima di riprogrammare.
            Dim anticipo As TimeSpan = segnale - DateTime.Now
            If anticipo > TimeSpan.Zero Then Threading.Thread.Sleep(anticipo)
            programma()
            RaiseEvent Elapsed(Me, New ElapsedEventArgs(segnale))
        End Sub
#End Region

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then mTimer.Dispose()
            MyBase.Dispose(disposing)
        End Sub

    End Class

    ''' <summary>
    ''' Argomenti di SyncTimer.Elapsed: SignalTime è l'istante (allineato all'intervallo) del campione.
    ''' </summary>
    Public Class ElapsedEventArgs
        Inherits EventArgs

        Public ReadOnly Property SignalTime As DateTime

        Public Sub New(ByVal signalTime As DateTime)
            Me.SignalTime = signalTime
        End Sub
    End Class

End Namespace
