' Models one configured field device that belongs to a connection. It holds addressing, retry,
' timeout and byte-swap settings and owns the device's variable collection. It also publishes five
' internal tags through LandadorApplicationOpc: a refresh command and four read/write request and
' error counters. Each assignment to Status is passed on to the variables and starts or stops a
' repeating timer; while the device is connected, that timer returns variables in Errore to
' Indefinito every WatchTime seconds. Setting Online to False starts a one-shot timer that sets
' the device back online after WatchTime seconds. When Target is set, the timer handlers, error
' logging and both events run on the Target thread through BeginInvoke.
Imports Landador.McLog
Imports Landador.Risorse
Imports Landador.Extensions
Imports System.Xml.Serialization
Imports System.IO
Imports System.Timers
Imports System.ComponentModel
Imports System.Text.RegularExpressions
Namespace Driver
    Public Class Dispositivo : Implements IParentObject
#Region " Costanti "
        ''' <summary>
        ''' Ranges for callers that validate configuration; the setters in this class store values
        ''' as given. WatchTime is in seconds and is multiplied by 1000 for timer intervals.
        ''' </summary>
        Public Const IndirizzoMin As Integer = 1
        Public Const IndirizzoMax As Integer = 255
        Public Const RetryMin As Integer = 0
        Public Const RetryMax As Integer = 8
        Public Const TimeoutMin As Integer = 0
        Public Const TimeoutMax As Integer = 32000
        Public Const WatchTimeMin As Integer = 1
        Public Const WatchTimeMax As Integer = 600
        Public Const MaxByteDataMin As Integer = 2
        Public Const MaxByteDataMax As Integer = 250
        ''' <summary>
        ''' Prefix for the internal tag names, which gives names such as Property.Refresh and
        ''' Property.ReadErrors.
        ''' </summary>
        Public Const PROP As String = "Property"
#End Region

#Region " Variabili locali "
        ' Config
        Private mName As String
        Private mIndirizzo As Integer
        Private mRetries As Integer = 3
        Private mTimeout As Integer = 1000
        Private mWatchTime As Integer = 30

        Private mMaxByteData As Integer = 2
        Private mAttivo As Boolean
        Private mDescription As String = String.Empty
        ' Opzioni avanzate
        Private mSwapByte As Boolean
        Private mSwapWord As Boolean
        Private mSwapDword As Boolean


        Private mRefreshTime As Integer = 1000
        Private mEnableRefreshTime As Boolean

        ''' <summary>
        ''' The collection is created with this device as its owner. mVariabiliOrdinate is a
        ''' separate sorted copy that only UpdateOrdinamento rebuilds.
        ''' </summary>
        Private ReadOnly mVariabili As New Variabili(Me)
        Private ReadOnly mVariabiliOrdinate As New List(Of Variabile)

        ' Run Time
        Private mOnline As Boolean
        Private mStato As StatoEnum
        Private mParent As Connessione   ' Percorso della connessione

        ''' <summary>
        ''' mTmrPresenza runs once and sets mOnline back to True; mTmrPresenzaVar repeats and clears
        ''' variable errors while the status is Connesso.
        ''' </summary>
        Private WithEvents mTmrPresenza As System.Timers.Timer
        Private WithEvents mTmrPresenzaVar As System.Timers.Timer
        ''' <summary>
        ''' Holds the five internal tags so that AddTags and RemoveTags can handle them together.
        ''' </summary>
        Private ReadOnly mVariabiliInterne As List(Of VarInternal)
        Private ReadOnly mVariableRefresh As VarInternal
        Private ReadOnly mVariableReadRequests As VarInternal
        Private ReadOnly mVariableReadErrors As VarInternal
        Private ReadOnly mVariableWriteRequests As VarInternal
        Private ReadOnly mVariableWriteErrors As VarInternal
        ''' <summary>
        ''' Each counter is copied into its matching internal tag by the Counter* property setters.
        ''' </summary>
        Private mCounterReadRequests As UInt32
        Private mCounterReadErrors As UInt32
        Private mCounterWriteRequests As UInt32
        Private mCounterWriteErrors As UInt32

        ''' <summary>
        ''' Thread that handles events, timers and error logging; while it is Nothing, events are
        ''' not raised at all.
        ''' </summary>
        Private mTarget As ISynchronizeInvoke

        Private mUseFC05WriteCoil As Boolean
        Private mUseFC06WriteRegister As Boolean

        ' comandi dispositivo
        Private ReadOnly mCommands As Commands

        Private mLogEnabled As Boolean

#End Region

#Region " Log"

        Private ReadOnly Property LandadorApplication() As Landador.LandadorApplication
            Get
                Return modMain.LandadorApplication
            End Get
        End Property

        Private ReadOnly Property Logger() As Log
            Get
                Return modMain.LandadorApplication.Logger
            End Get
        End Property

        Friend Sub writeTrace(ByVal str As String)
            ' The device's own log flag is passed to the logger with each message.
            Logger.WriteTrace(testoLog(str), mLogEnabled)
        End Sub

        Friend Sub writeError(ByVal str As String)
            ' Errors can be logged from timer or I/O threads. When Target is on another thread,
            ' the call is queued there and this call returns without writing anything.
            If mTarget IsNot Nothing AndAlso mTarget.InvokeRequired Then
                mTarget.BeginInvoke(New writeErrorDelegate(AddressOf writeError), New Object() {str})
            Else
                Logger.WriteError(testoLog(str), mLogEnabled)
            End If
        End Sub

        Friend Sub writeDati(ByVal str As String)
            Logger.WriteDati(testoLog(str), mLogEnabled)
        End Sub

        Friend Sub writeInfo(ByVal str As String)
            Logger.WriteInfo(testoLog(str), mLogEnabled)
        End Sub

        Friend Function testoLog(ByVal msg As String) As String
            ' Requires a Connessione, because the parent's name is part of every log line.
            Return TestiCommon.ConnessioneDispositivo.FormatWith(mParent.Name, mName, msg)
        End Function

        Private Delegate Sub writeErrorDelegate(ByVal str As String)

#End Region

#Region " Event Handlers "
        Public Event StatusChanged As EventHandler
        Public Event VarChanged As EventHandler
        ''' <summary>
        ''' Raised only when Target is set and a handler is attached, and always asynchronously
        ''' through BeginInvoke. Handlers run on the Target thread after this method returns.
        ''' </summary>
        Protected Sub OnStatusChanged()
            If mTarget IsNot Nothing AndAlso StatusChangedEvent IsNot Nothing Then
                mTarget.BeginInvoke(StatusChangedEvent, New Object() {Me, EventArgs.Empty})
            End If
        End Sub
        Friend Sub OnVarChanged()
            ' Same rule as OnStatusChanged: without a Target, nothing is raised.
            If Target IsNot Nothing AndAlso VarChangedEvent IsNot Nothing Then
                Target.BeginInvoke(VarChangedEvent, New Object() {Me, EventArgs.Empty})
            End If
        End Sub


        ' Verifica che esista una variabile
        Public Function IsPresent(ByVal name As String) As Boolean
            ' Linear scan that stops at the first variable with an equal name.
            For Each var As Variabile In mVariabili
                If var.Name = name Then Return True
            Next
            Return False
        End Function
        ' Restituisce una variabile
        Public Function GetVariabile(ByVal name As String) As Variabile
            For Each var As Variabile In mVariabili
                ' With duplicate names, the variable earliest in the collection is returned;
                ' Nothing means no variable matched.
                If var.Name = name Then Return var
            Next
            Return Nothing
        End Function
        ' Refresh all Var
        Public Sub Refresh()
            ' Each variable handles its own refresh; this loop just goes through the whole
            ' collection.
            For Each var In Me.Variabili
                var.Refresh()
            Next
        End Sub

        '  Verifica che la variabile sia compatibile con il  dispositivo
        Public Overridable Function IsVariableCompatible(ByVal var As Variabile) As Boolean
            ' The base device accepts every variable; derived devices can override this to reject
            ' some.
            Return True
        End Function
#End Region

#Region " Timer "
        Public ReadOnly Property ItemID() As String Implements IParentObject.ItemID
            Get

                ' Empty until the device is attached to a connection; otherwise the connection's
                ' ItemID, a dot and the device name, e.g. Conn1 and Dev1 give Conn1.Dev1.
                If mParent Is Nothing Then
                    Return String.Empty
                Else
                    Return mParent.ItemID & "." & mName
                End If
            End Get
        End Property
        Private Sub mTmrPresenzaVar_Timer(ByVal source As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles mTmrPresenzaVar.Elapsed
            ' Re-enters itself on the Target thread. The Target setter also sets the timer's
            ' SynchronizingObject, so Elapsed usually already arrives on that thread.
            If mTarget IsNot Nothing AndAlso mTarget.InvokeRequired Then
                mTarget.BeginInvoke(New ElapsedEventHandler(AddressOf mTmrPresenzaVar_Timer), New Object() {source, e})
            Else
                For Each var As Variabile In mVariabili
                    ' Only Errore is reset and other states stay as they are, so while connected
                    ' an error mark lasts no longer than about one WatchTime period.
                    If var.Status = StatoEnum.Errore Then
                        var.Status = StatoEnum.Indefinito
                    End If
                Next
            End If
        End Sub

        Private Sub mTmrPresenza_Timer(ByVal source As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles mTmrPresenza.Elapsed
            If mTarget IsNot Nothing AndAlso mTarget.InvokeRequired Then
                mTarget.BeginInvoke(New ElapsedEventHandler(AddressOf mTmrPresenza_Timer), New Object() {source, e})
            Else
                ' The watch time after going offline has passed, so the device counts as online
                ' again. AutoReset is False, so this runs once for each Online = False.
                mOnline = True
            End If
        End Sub
#End Region

#Region " Config "

        Public Property Name() As String
            Get
                Return mName
            End Get
            Set(ByVal value As String)
                ' Tags are removed before the name changes and added back after it, so their
                ' registration follows the name, which is also part of ItemID.
                RemoveTags()
                mName = value
                AddTags()
                OnStatusChanged()
            End Set
        End Property

        Public Property Indirizzo() As Integer
            Get
                Return mIndirizzo
            End Get
            Set(ByVal value As Integer)
                mIndirizzo = value
            End Set
        End Property

        Public Property Retries() As Integer
            Get
                Return mRetries
            End Get
            Set(ByVal value As Integer)
                mRetries = value
            End Set
        End Property

        Public Property Timeout() As Integer
            Get
                Return mTimeout
            End Get
            Set(ByVal value As Integer)
                mTimeout = value
            End Set
        End Property

        Public Property WatchTime() As Integer
            Get
                Return mWatchTime
            End Get
            Set(ByVal value As Integer)
                mWatchTime = value
            End Set
        End Property

        Public Overridable Property MaxByteData() As Integer
            Get
                Return mMaxByteData
            End Get
            Set(ByVal value As Integer)
                mMaxByteData = value
            End Set
        End Property

        Public Property Attivo() As Boolean
            Get
                Return mAttivo
            End Get
            Set(ByVal value As Boolean)
                mAttivo = value
            End Set
        End Property

        Public Property Description() As String
            Get
                Return mDescription
            End Get
            Set(ByVal value As String)
                mDescription = value
            End Set
        End Property

        Public Property SwapByte() As Boolean
            Get
                Return mSwapByte
            End Get
            Set(ByVal value As Boolean)
                mSwapByte = value
            End Set
        End Property

        Public Property SwapWord() As Boolean
            Get
                Return mSwapWord
            End Get
            Set(ByVal value As Boolean)
                mSwapWord = value
            End Set
        End Property

        Public Property SwapDword() As Boolean
            Get
                Return mSwapDword
            End Get
            Set(ByVal value As Boolean)
                mSwapDword = value
            End Set
        End Property


#End Region

#Region "Impostazioni lavorative"
        <XmlIgnore()> Public ReadOnly Property VariabiliOrdinate() As List(Of Variabile)
            Get
                Return mVariabiliOrdinate
            End Get
        End Property


        <XmlIgnore()> Public Property Target() As ISynchronizeInvoke
            Get
                Return mTarget
            End Get
            Set(ByVal value As ISynchronizeInvoke)
                mTarget = value
                ' From now on the timers raise Elapsed on the Target; setting Nothing sends them
                ' back to thread-pool threads.
                mTmrPresenza.SynchronizingObject = mTarget
                mTmrPresenzaVar.SynchronizingObject = mTarget
            End Set
        End Property

        <XmlIgnore()> Public Property Connessione() As Connessione
            Get
                Return mParent
            End Get
            Set(ByVal value As Connessione)
                ' Only the reference is stored; tags are added when AddTags is called or the name
                ' is set.
                mParent = value
            End Set
        End Property


        <XmlIgnore()> Public Property Online() As Boolean
            Get
                Return mOnline
            End Get
            Set(ByVal value As Boolean)
                If value Then
                    ' Going online cancels any pending timer that would have restored the online
                    ' state.
                    mOnline = True      ' Se si aspetta online allora è online
                    mTmrPresenza.Stop()
                Else
                    mOnline = False     ' Torna online allo scadere del WatchTime
                    ' For example, WatchTime 30 gives a 30000 ms wait before mTmrPresenza sets
                    ' mOnline back to True. Setting Interval again on a running timer restarts the
                    ' wait.
                    mTmrPresenza.Interval = mWatchTime * 1000
                    mTmrPresenza.Start()
                    writeTrace(TestiCommon.Offline)
                End If
            End Set
        End Property

        <XmlIgnore()> Public Property Status() As StatoEnum
            Get
                Return mStato
            End Get
            Set(ByVal value As StatoEnum)

                ' Disconnesso is copied to every variable; Indefinito and Errore both put every
                ' variable in Indefinito; Connesso leaves the variable states unchanged.
                If value = StatoEnum.Disconnesso Then
                    For Each var As Variabile In Variabili
                        var.Status = value
                    Next

                ElseIf value = StatoEnum.Indefinito Then
                    For Each var As Variabile In Variabili
                        var.Status = StatoEnum.Indefinito
                    Next
                ElseIf value = StatoEnum.Errore Then
                    For Each var As Variabile In Variabili
                        ' tutte le variabili vengono messe in indefinito
                        var.Status = StatoEnum.Indefinito
                    Next

                End If

                If value = StatoEnum.Connesso Then  'Qualità buona
                    ' Started only when the timer is not running, so repeated Connesso assignments
                    ' keep the current period. A new WatchTime takes effect only after a
                    ' non-Connesso status has stopped the timer.
                    If Not mTmrPresenzaVar.Enabled Then
                        mTmrPresenzaVar.Interval = mWatchTime * 1000
                        mTmrPresenzaVar.Start()
                    End If
                Else    ' qualità non connesso
                    mTmrPresenzaVar.Stop()
                End If
                ' The event fires only on a real change, but the variable updates and timer
                ' handling above run on every assignment.
                If value <> mStato Then
                    mStato = value
                    OnStatusChanged()
                End If
            End Set
        End Property
        ' imposta le abilitazione del log e aggiorna il log
        <XmlIgnore()> Public Property LogEnabled() As Boolean
            Get
                Return mLogEnabled
            End Get
            Set(ByVal value As Boolean)
                mLogEnabled = value
                ' The application is asked to recheck logging after any device flag changes.
                Me.LandadorApplication.CheckLogAll()
            End Set
        End Property

        <XmlIgnore()> Public Property CounterReadRequests As UInt32
            Get
                Return mCounterReadRequests
            End Get
            Set(value As UInt32)
                ' The internal tag is written only when the value actually changes; the same rule
                ' holds for the other three counters.
                If value <> mCounterReadRequests Then
                    mCounterReadRequests = value
                    mVariableReadRequests.Value = mCounterReadRequests
                End If
            End Set
        End Property
        <XmlIgnore()> Public Property CounterReadErrors As UInt32
            Get
                Return mCounterReadErrors
            End Get
            Set(value As UInt32)
                If value <> mCounterReadErrors Then
                    mCounterReadErrors = value
                    mVariableReadErrors.Value = mCounterReadErrors
                End If
            End Set
        End Property

        <XmlIgnore()> Public Property CounterWriteRequests As UInt32
            Get
                Return mCounterWriteRequests
            End Get
            Set(value As UInt32)
                If value <> mCounterWriteRequests Then
                    mCounterWriteRequests = value
                    mVariableWriteRequests.Value = mCounterWriteRequests
                End If
            End Set
        End Property
        <XmlIgnore()> Public Property CounterWriteErrors As UInt32
            Get
                Return mCounterWriteErrors
            End Get
            Set(value As UInt32)
                If value <> mCounterWriteErrors Then
                    mCounterWriteErrors = value
                    mVariableWriteErrors.Value = mCounterWriteErrors
                End If
            End Set
        End Property
        Public Sub ResetCounter()
            ' Goes through the setters, so each counter that was nonzero also sets its tag to
            ' zero.
            CounterReadRequests = 0
            CounterReadErrors = 0
            CounterWriteRequests = 0
            CounterWriteErrors = 0
        End Sub
#End Region

#Region " Refresh Time"
        Public Property RefreshTime As Integer
            Get
                Return mRefreshTime
            End Get
            Set(value As Integer)
                mRefreshTime = value
            End Set
        End Property


        Public Property EnableRefreshTime As Boolean
            Get
                Return mEnableRefreshTime
            End Get
            Set(value As Boolean)
                mEnableRefreshTime = value
            End Set
        End Property

#End Region
        Public ReadOnly Property Variabili() As Variabili
            Get
                Return mVariabili
            End Get
        End Property

#Region " New e ToString"
        Public ReadOnly Property Index() As Integer
            Get
                ' -1 when the device is detached; otherwise its position in the parent's device
                ' list, which is also -1 if the device is not in that list.
                If Connessione Is Nothing Then
                    Return -1
                Else
                    Return Connessione.Dispositivi.IndexOf(Me)
                End If
            End Get
        End Property
        Public Sub New()
            ' Timers and internal tags must exist before Status is set at the end, because the
            ' Status setter uses mTmrPresenzaVar.
            mTmrPresenza = New System.Timers.Timer
            mTmrPresenzaVar = New System.Timers.Timer
            mVariabiliInterne = New List(Of VarInternal)
            mCommands = New Commands(Me)
            ' creo variabili
            mVariableRefresh = New VarInternal(PROP & ".Refresh", String.Empty, True, False, Me)
            mVariableReadRequests = New VarInternal(PROP & ".ReadRequests", String.Empty, False, 0UI, Me)
            mVariableReadErrors = New VarInternal(PROP & ".ReadErrors", String.Empty, False, 0UI, Me)
            mVariableWriteRequests = New VarInternal(PROP & ".WriteRequests", String.Empty, False, 0UI, Me)
            mVariableWriteErrors = New VarInternal(PROP & ".WriteErrors", String.Empty, False, 0UI, Me)

            ' Order of the internal tags in AddTags and RemoveTags: Refresh first, then the four
            ' counters.
            mVariabiliInterne.Add(mVariableRefresh)
            mVariabiliInterne.Add(mVariableReadRequests)
            mVariabiliInterne.Add(mVariableReadErrors)
            mVariabiliInterne.Add(mVariableWriteRequests)
            mVariabiliInterne.Add(mVariableWriteErrors)

            ' Starts online with the one-shot presence timer idle; the variable timer repeats once
            ' it is started.
            mOnline = True             ' Inizializza ad ONLINE
            mTmrPresenza.AutoReset = False
            mTmrPresenzaVar.AutoReset = True


            ' Set through the property so every variable becomes Disconnesso and the variable
            ' timer is stopped. StatusChanged cannot fire here because Target is still Nothing.
            Status = StatoEnum.Disconnesso      ' Imposta con Qualità "non Connessa"
        End Sub
        Public Overrides Function ToString() As String
            Return mName
        End Function

        Friend Sub AddTags()
            ' mi assicuro che i tag variabili interne siano aggiunti
            If mParent IsNot Nothing Then
                For Each var As VarInternal In mVariabiliInterne
                    LandadorApplicationOpc.AddTag(var, Quality.Good) ' per vedere dispositivo
                Next
                For Each var As Variabile In mVariabili
                    LandadorApplicationOpc.AddTag(var, Quality.NotConnected)
                Next
            End If
        End Sub
        ' funzione di pulizia da sovrascrivere nel caso di dispositivi con tag di sistema
        Friend Overridable Sub RemoveTags()
            ' Unlike AddTags, this runs even without a parent, and it removes every tag with
            ' Quality.Good.
            For Each var As VarInternal In mVariabiliInterne
                LandadorApplicationOpc.RemoveTag(var, Quality.Good)
            Next
            For Each var As Variabile In mVariabili
                LandadorApplicationOpc.RemoveTag(var, Quality.Good)
            Next

        End Sub

#End Region
        Friend Overridable Function WriteVarInternal(ByVal var As VarInternal,
                                   ByRef newVal As Object) As Boolean
            ' trattazione variabili azionabili da server
            If var Is mVariableRefresh Then
                ' semplicemente se il valore passato è true facciamo refresh
                ' indipendentemente dal programma in esecuzione
                Dim val As Boolean
                Try
                    ' Any value that CBool cannot convert counts as False, so the write still goes
                    ' ahead.
                    val = CBool(newVal)
                Catch ex As Exception
                    val = False
                End Try
                ' The refresh runs on the calling thread for every variable in the collection.
                If val Then
                    Refresh()
                End If
                ' resetto il refresh perchè è un comando
                var.Value = False
                ' Refresh acts as a command: the tag and the ByRef value passed back are both
                ' reset to False, so the written value always reads as released.
                newVal = False 'valore da scrivere su server
            End If
            ' Returns True for every internal variable; only the Refresh tag is acted on here.
            Return True

        End Function
        Private Function IParentObject_WriteVarInternal(ByVal var As VarInternal,
                                   ByRef newVal As Object) As Boolean Implements IParentObject.WriteVarInternal
            ' Forwards to the overridable method, so overrides in derived devices also apply
            ' through the interface.
            Return Me.WriteVarInternal(var, newVal)

        End Function

        ' Restituisce un nome non presente nella collezione di variabili.
        ' 1. Verifica se il nome è già presente
        ' 2. Se esiste una terminazione numerica, incrementa il valore mantenendo
        '    gli zeri precedenti.
        Public Function GetUniqueVarName(ByVal name As String) As String
            Dim nomeConSuffisso As String
            ' A name that is free is returned unchanged.
            If Not IsPresent(name) Then
                Return name
            Else    'Devo trovare il valore successivo
                ' For example, with Var09 taken, the suffix 09 (two digits) becomes 10 formatted
                ' 00, giving Var10, and Var007 gives Var008. A suffix of 99 grows to 100, because
                ' the format only sets the minimum width.
                Dim r As New Regex("\d+$")
                Dim result As Match = r.Match(name)
                ' The suffix is limited to five digits, which keeps CInt within Integer range.
                If result.Success And result.Length < 6 Then
                    Dim nomeSenzaSuffisso As String = name.Substring(0, name.Length - result.Length)
                    Dim valore As Integer = CInt(result.Value) + 1
                    Dim formato As String = New String("0"c, result.Length)
                    ' Counts upward until a free name is found; the loop ends only by returning.
                    Do
                        nomeConSuffisso = nomeSenzaSuffisso & valore.ToString(formato)
                        If Not IsPresent(nomeConSuffisso) Then Return nomeConSuffisso
                        valore += 1
                    Loop
                Else    ' Non ha terminazione numerica aggiungo il valore
                    ' Names with no numeric ending, or with six or more digits, get _1, _2 and so
                    ' on, e.g. Tag becomes Tag_1 and Var123456 becomes Var123456_1.
                    Dim valore As Integer = 1
                    Do
                        nomeConSuffisso = name & "_" & valore
                        If Not IsPresent(nomeConSuffisso) Then Return nomeConSuffisso
                        valore += 1
                    Loop
                End If
            End If
        End Function

        ' duplicazione del dispositivo esclusa la parte runTime
        Public Function DeepClone() As Dispositivo
            ' XmlSerializer copies only the public state it can serialize. XmlIgnore members such
            ' as Target, Connessione, Status and the counters are not carried over, and the clone
            ' gets fresh timers from its own constructor.
            Dim mstream As New MemoryStream()
            Dim xs As New XmlSerializer(Me.GetType())
            xs.Serialize(mstream, Me)
            'resetta l'inizio
            mstream.Position = 0

            Return DirectCast(xs.Deserialize(mstream), Dispositivo)

        End Function


        Public Property UseFC05WriteCoil() As Boolean
            Get
                Return mUseFC05WriteCoil
            End Get
            Set(ByVal value As Boolean)
                mUseFC05WriteCoil = value
            End Set
        End Property
        Public Property UseFC06WriteRegister() As Boolean
            Get
                Return mUseFC06WriteRegister
            End Get
            Set(ByVal value As Boolean)
                mUseFC06WriteRegister = value
            End Set
        End Property
        Public ReadOnly Property Commands As Commands
            Get
                Return mCommands
            End Get
        End Property
#Region " Ordinamento variabili"

        Public Sub UpdateOrdinamento()
            ' The sorted copy is cleared before refilling so that removed variables do not remain.
            mVariabiliOrdinate.Clear()
            ' copio lista
            mVariabiliOrdinate.AddRange(mVariabili)
            ' The shared Default comparer is switched to Key ordering before the copy is sorted;
            ' mVariabili keeps its own order.
            ComparaVariabile.Default.OrdinaPer(ComparaVariabile.TipoComparazione.Key)
            'su copia ord
            mVariabiliOrdinate.Sort(ComparaVariabile.Default)
            For Each var As Variabile In mVariabiliOrdinate
                ' Every variable's command link is cleared first, and then each command updates
                ' its own variables, so only links set by current commands remain.
                var.SetCommand(Nothing, False)
            Next
            For Each cmd As Command In Commands
                cmd.UpdateVariabili()
            Next
        End Sub

#End Region

    End Class
End Namespace
