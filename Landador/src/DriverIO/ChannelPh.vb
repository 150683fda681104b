Imports System.Threading

Namespace DriverIO

    ''' <summary>
    ''' Canale fisico: Connect e Receive sono asincroni. Un thread di lettura raccoglie i frame
    ''' completi; Receive ne attende uno per volta entro il tempo di SetTimeout. I callback arrivano
    ''' su thread del pool e mai dopo Disconnect. Gli errori di linea hanno come sender il canale.
    ''' </summary>
    Public MustInherit Class ChannelPh
        Implements IDisposable

#Region "Callback"
        Public Property DataReceivedCallback As DataEventHandler
        Public Property ErrorCallback As MsgEventHandler
        Public Property ConnectedCallback As EventHandler
        Public Property TimeoutCallback As EventHandler
        Public Property LogCallback As LogEventHandler
#End Region

        Private ReadOnly mLock As New Object
        ' linea chiusa (da Disconnect o da un errore): niente più frame né invii
        Protected mClosed As Boolean
        ' Disconnect chiamato: niente più callback
        Private mStopped As Boolean
        Private mTimeout As Integer = 1000
        Private mDeadline As Integer
        Private ReadOnly mTimer As Timer
        ' frame arrivati dopo l'ultimo Send; Send li scarta (risposte in ritardo)
        Private ReadOnly mFrames As New Queue(Of Byte())
        Private mArmed As Boolean
        Private mConnecting As Boolean

        Protected Sub New()
            mTimer = New Timer(AddressOf timerElapsed)
        End Sub

        Public Sub SetTimeout(ByVal ms As Integer)
            mTimeout = ms
        End Sub

#Region "Connessione"
        ''' <summary>
        ''' Apre la linea in un thread del pool: ConnectedCallback, ErrorCallback o, allo scadere del
        ''' timeout, TimeoutCallback.
        ''' </summary>
        Public Sub Connect()
            SyncLock mLock
                mConnecting = True
                startTimer()
            End SyncLock
            ThreadPool.QueueUserWorkItem(
                Sub()
                    Try
                        Open()
                    Catch ex As Exception
                        If endConnecting() Then OnLineError(ex.Message)
                        Return
                    End Try
                    If endConnecting() Then
                        Dim t As New Thread(AddressOf readLoop) With {.IsBackground = True, .Name = Me.GetType().Name}
                        t.Start()
                        raise(Sub() ConnectedCallback?.Invoke(Me, EventArgs.Empty))
                    Else
                        Close()
                    End If
                End Sub)
        End Sub

        Private Function endConnecting() As Boolean
            SyncLock mLock
                If Not mConnecting OrElse mClosed Then Return False
                mConnecting = False
                mTimer.Change(Timeout.Infinite, Timeout.Infinite)
                Return True
            End SyncLock
        End Function

        ''' <summary>Apre la linea (bloccante); un errore è un'eccezione.</summary>
        Protected MustOverride Sub Open()
        ''' <summary>Chiude la linea; un thread fermo in lettura ne esce con un'eccezione.</summary>
        Protected MustOverride Sub Close()
        ''' <summary>Legge finché la linea è aperta e passa i frame completi a OnFrame.</summary>
        Protected MustOverride Sub ReadFrames()
        Protected MustOverride Sub Write(ByVal bytes As Byte())

        Public Sub Disconnect()
            mStopped = True
            shutDown()
        End Sub

        Private Function shutDown() As Boolean
            SyncLock mLock
                If mClosed Then Return False
                mClosed = True
                mArmed = False
                mConnecting = False
                mTimer.Change(Timeout.Infinite, Timeout.Infinite)
            End SyncLock
            Try
                Close()
            Catch
            End Try
            Return True
        End Function

        Private Sub readLoop()
            Try
                ReadFrames()
                OnLineError("Connection closed by the remote host")
            Catch ex As Exception
                OnLineError(ex.Message)
            End Try
        End Sub

        ''' <summary>Errore della linea: la chiude e lo segnala con il canale come sender.</summary>
        Protected Sub OnLineError(ByVal msg As String)
            If shutDown() Then raise(Sub() ErrorCallback?.Invoke(Me, New MsgEventArgs(msg)))
        End Sub
#End Region

#Region "Trasmissione"
        Public Function Send(ByVal bytes As Byte()) As Boolean
            SyncLock mLock
                If mClosed Then Return False
                mFrames.Clear()
            End SyncLock
            LogCallback?.Invoke(Me, New LogEventArgs(bytes, True))
            Try
                Write(bytes)
                Return True
            Catch ex As Exception
                OnLineError(ex.Message)
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Attende un frame: arriva con DataReceivedCallback, o TimeoutCallback dopo SetTimeout ms.
        ''' Si può richiamare dall'interno dei callback.
        ''' </summary>
        Public Sub Receive()
            SyncLock mLock
                If mClosed Then Return
                mArmed = True
                If mFrames.Count > 0 Then
                    deliver()
                Else
                    startTimer()
                End If
            End SyncLock
        End Sub

        Public Overridable Sub ClearInputBuffer()
            SyncLock mLock
                mFrames.Clear()
                mDiscardRtu = True
            End SyncLock
        End Sub

        ''' <summary>Un frame completo letto dalla linea.</summary>
        Protected Sub OnFrame(ByVal frame As Byte())
            SyncLock mLock
                If mClosed Then Return
                mFrames.Enqueue(frame)
                If mArmed Then deliver()
            End SyncLock
        End Sub

        ' chiamata con mLock preso
        Private Sub deliver()
            mArmed = False
            mTimer.Change(Timeout.Infinite, Timeout.Infinite)
            Dim frame As Byte() = mFrames.Dequeue()
            raise(Sub()
                      LogCallback?.Invoke(Me, New LogEventArgs(frame, False))
                      DataReceivedCallback?.Invoke(Me, New DataEventArgs(frame))
                  End Sub)
        End Sub

        ' chiamata con mLock preso
        Private Sub startTimer()
            mDeadline = Environment.TickCount + mTimeout
            mTimer.Change(mTimeout, Timeout.Infinite)
        End Sub

        Private Sub timerElapsed(ByVal state As Object)
            Dim connecting As Boolean
            SyncLock mLock
                ' un timer di un'attesa precedente non conta
                If mClosed OrElse Not (mArmed OrElse mConnecting) OrElse mDeadline - Environment.TickCount > 15 Then Return
                connecting = mConnecting
                mArmed = False
            End SyncLock
            If connecting Then shutDown()
            raise(Sub() TimeoutCallback?.Invoke(Me, EventArgs.Empty))
        End Sub

        Private Sub raise(ByVal callback As Action)
            ThreadPool.QueueUserWorkItem(Sub()
                                             If Not mStopped Then callback()
                                         End Sub)
        End Sub
#End Region

#Region "RTU"
        ''' <summary>
        ''' Millisecondi di silenzio fra due caratteri che chiudono un frame RTU.
        ''' </summary>
        Public Property ReadIntervalTimeout As Integer = 30
        ''' <summary>
        ''' Chiamata dopo ogni blocco di bytes RTU ricevuto: -2 chiude il frame.
        ''' </summary>
        Public Property CheckIncomingData As CheckIncomingDataHandler
        Private mDiscardRtu As Boolean

        ''' <summary>
        ''' Raccoglie frame RTU. read(buffer, ms) dà i bytes letti, 0 se nessuno arriva entro ms,
        ''' -1 se la linea è chiusa.
        ''' </summary>
        Protected Sub ReadRtuFrames(ByVal read As Func(Of Byte(), Integer, Integer))
            Dim buffer(255) As Byte
            Dim frame As New List(Of Byte)
            Dim silence As Integer
            Do
                ' attese brevi, così dopo Close il thread non resta fermo in una chiamata nativa
                Dim wait As Integer = Math.Max(1, Math.Min(ReadIntervalTimeout - silence, 50))
                Dim n As Integer = read(buffer, wait)
                If n < 0 OrElse mClosed Then Return
                If mDiscardRtu Then
                    frame.Clear()
                    mDiscardRtu = False
                End If
                If n = 0 Then
                    silence += wait
                    If silence >= ReadIntervalTimeout AndAlso frame.Count > 0 Then
                        OnFrame(frame.ToArray())
                        frame.Clear()
                    End If
                Else
                    silence = 0
                    frame.AddRange(buffer.Take(n))
                    If CheckIncomingData IsNot Nothing AndAlso CheckIncomingData(frame.ToArray()) = -2 Then
                        OnFrame(frame.ToArray())
                        frame.Clear()
                    End If
                End If
            Loop
        End Sub
#End Region

#Region "IDisposable"
        Public Sub Dispose() Implements IDisposable.Dispose
            Disconnect()
            mTimer.Dispose()
        End Sub
#End Region

    End Class

End Namespace
