' Drives one Modbus connection: Connetti builds a channel, data link and ModbusAP stack for the
' chosen transport (UDP, TCP, serial, or serial over TCP), points their callbacks back into this
' class and connects. Once the channel reports it is connected, initPolling resets a read position
' for each device and polling walks the devices round-robin, sending one read or write request per
' step for a batch of adjacent variables. Each reply, error or timeout callback decodes or records
' the outcome, advances the read position and the device, and calls polling again, either at once
' or after tmrDelay. When nothing is due, tmrPolling wakes polling at the nearest refresh
' deadline, and after a channel error tmrErrore reconnects after WatchTime seconds. With
' ReadWriteFile on, a nonzero File.Command internal tag makes polling run a Modbus file-record
' transfer, one record per request, before ordinary polling resumes.
Imports Landador.DriverIO
Imports System.Threading
Imports System.Timers
Imports System.ComponentModel
Imports System.IO
Imports System.Xml.Serialization
Imports Landador.Utils
Imports Landador.Extensions

Namespace Driver
	
	Partial Public Class Connessione
		Inherits ConnessioneBase
		Implements IParentObject
		
		''' <summary>
		''' Public bounds for the settings below: remote port, watch time in seconds (errorCallback
		''' and timeoutCallback multiply it by 1000 for tmrErrore), delay in milliseconds (used
		''' directly as tmrDelay.Interval) and serial read interval timeout.
		''' </summary>
		Public Const PortaRemotaMin As Integer = 1
		Public Const PortaRemotaMax As Integer = 65535
		Public Const WatchTimeMin As Integer = 1
		Public Const WatchTimeMax As Integer = 600
		Public Const DelayMin As Integer = 0
		Public Const DelayMax As Integer = 1000
		Public Const ReadIntervalTimeoutMin As Integer = 1
		Public Const ReadIntervalTimeoutMax As Integer = 1000
		
		''' <summary>
		''' Polling granularity in milliseconds. It is the first tmrPolling interval, the starting
		''' value of mTimeToNextPolling, and the floor in pollingDispositivo below which a remaining
		''' refresh time is ignored when choosing the next wake-up.
		''' </summary>
		Private Const MsTimerPolling As Double = 5
		''' <summary>
		''' Prefix of the internal file-transfer tag names, giving names such as File.Command and
		''' File.Bytes.
		''' </summary>
		Private Const FILE As String = "File"
		
		#Region " Private Members "
		
		''' <summary>
		''' Devices polled round-robin; mDispositivoCorrente and each entry of mVariabiliCorrenti
		''' index into this collection by position.
		''' </summary>
		Private ReadOnly mDispositivi As New Dispositivi(Me)
		
		Private mParent As Connessioni = Nothing
		Private mName As String
		Private mEnabled As Boolean = True
		Private mWatchTime As Integer = 30
		Private mDelay As Integer
		Private mDescription As String
		
		''' <summary>
		''' Holds the seven File.* internal variables but not mVariableRefresh. AddTags and
		''' RemoveTags publish this list only while ReadWriteFile is set, whereas the Refresh tag is
		''' always published.
		''' </summary>
		Private ReadOnly mVariabiliInterne As New List(Of VarInternal)
		''' <summary>
		''' Momentary Refresh tag: WriteVarInternal runs Refresh on a true write and then forces the
		''' tag back to False.
		''' </summary>
		Private mVariableRefresh As VarInternal
		''' <summary>
		''' These File.* variables form the tag interface of a file transfer. initDownload reads the
		''' parameters when a transfer starts, and the callbacks write back State, Command and, for
		''' downloads, Bytes.
		''' </summary>
		Private mVariableFileCommand As VarInternal
		Private mVariableFileState As VarInternal
		Private mVariableFileSlaveAddress As VarInternal
		Private mVariableFileFileNumber As VarInternal
		Private mVariableFileRecordsNumber As VarInternal
		Private mVariableFileRecordsLength As VarInternal
		Private mVariableFileBytes As VarInternal
		
		''' <summary>
		''' Backing field for Status. Disconnetti writes it directly inside its lock, skipping the
		''' device updates done by the Status setter, and polling and the response callbacks check
		''' it before acting.
		''' </summary>
		Private mStato As StatoEnum
		
		''' <summary>
		''' True only for a plain serial channel. A ChannelSerialOnTcp channel is not a
		''' ChannelSerialPortAPI, so logConnetti reports it as host and port.
		''' </summary>
		Private Function isSerialPort() As Boolean
			Return TypeOf mChannelPh Is ChannelSerialPortAPI
		End Function
		
		''' <summary>
		''' Hard cast of the current channel; Connetti calls it only in the ConnCOM case, right
		''' after getNewSerialPort built the channel.
		''' </summary>
		Private Function getSerialPort() As ChannelSerialPortAPI
			Return CType(mChannelPh, ChannelSerialPortAPI)
		End Function
		
		Private Function getNewSerialPort(parameters As SerialParameters) As ChannelSerialPortAPI
			Return New ChannelSerialPortAPI(parameters)
		End Function
		
		''' <summary>
		''' Protocol stack rebuilt on each non-simulated Connetti and disposed by Disconnetti.
		''' ModbusAP sends requests through the DataLink, which frames them onto the physical
		''' channel; all three layers report errors to errorCallback.
		''' </summary>
		Private mChannelPh As ChannelPh
		Private mDataLink As DataLink
		Private mModbusAp As ModbusAP
		
		''' <summary>
		''' One-shot timer (initPolling clears AutoReset). polling arms it only when a full round of
		''' devices had nothing to send, so that polling wakes at the nearest refresh deadline.
		''' </summary>
		Private WithEvents tmrPolling As New Timers.Timer(MsTimerPolling)
		''' <summary>
		''' Reconnect timer, armed for WatchTime seconds after a channel error or a timeout while
		''' connecting; its handler stops it and calls Connetti.
		''' </summary>
		Private WithEvents tmrErrore As New Timers.Timer
		''' <summary>
		''' Gap of mDelay milliseconds between devices, used only when mDelay is above zero;
		''' initTimers replaces this instance on each non-simulated connect.
		''' </summary>
		Private WithEvents tmrDelay As New Timers.Timer
		
		''' <summary>
		''' Milliseconds until the next variable falls due. polling resets it to 1000 on each pass,
		''' and pollingDispositivo lowers it across all devices visited in that pass.
		''' </summary>
		Private mTimeToNextPolling As Double = MsTimerPolling
		Private mRetry As Short ' ripetizioni tx del dispositivo Modbus corrente  
		Private mDispositivoCorrente As Integer  ' indice del dispositivo corrente
		''' <summary>
		''' One read position per device, indexing that device's VariabiliOrdinate. It is Nothing
		''' until the first initPolling, and errorCallback treats Nothing as a connection-level
		''' error.
		''' </summary>
		Private mVariabiliCorrenti As Integer() ' array con indici delle variabili correnti
		''' <summary>
		''' The batch carried by the request in flight. The response and error callbacks act on this
		''' list, and updateVarList rebuilds it only when the next request is prepared.
		''' </summary>
		Private ReadOnly mCurrentVars As New List(Of Variabile)
		''' <summary>
		''' Batch size that variabileSuccessiva adds to the read position to step past every
		''' variable just handled.
		''' </summary>
		Private mNumVariabili As Integer ' numero variabili inviate sul dispositivo corrente
		''' <summary>
		''' Quantity field of the request: the registers or coils spanned by the batch, or the
		''' command length for a command.
		''' </summary>
		Private mNumElem As Integer ' numero totale di elementi su cui agire
		
		Private mTipoConnessione As TipiConnessione
		''' <summary>
		''' The default 502 is the standard Modbus TCP port.
		''' </summary>
		Private mPortaRemota As Integer = 502
		Private mHostRemoto As String = "Server"
		
		' parametri porta COM
		Private mPortaCOM As Integer = 1
		''' <summary>
		''' Serial defaults, passed to SerialParameters in Connetti; ReadIntervalTimeout is applied
		''' to the serial or serial-over-TCP channel after the channel is built.
		''' </summary>
		Private mBaudRate As Integer = 9600
		Private mStopBits As StopBitEnum = StopBitEnum.One
		Private mParity As ParityEnum = ParityEnum.noParity
		Private mReadIntervalTimeout As Integer = 30
		Private mDataBits As Integer = 8
		
		''' <summary>
		''' Enables the File.* tags and the file-transfer path in polling. The file response
		''' callbacks are attached only if this flag is set when Connetti runs.
		''' </summary>
		Private mReadWriteFile As Boolean
		
		''' <summary>
		''' ReadOnly and False, so logCallback always logs frames as hyphen-separated hex rather
		''' than ASCII text.
		''' </summary>
		Private ReadOnly mIsASCII As Boolean = False
		''' <summary>
		''' Set by every Connetti call, even when the connection is disabled. In simulation no
		''' channel exists, and Disconnetti only changes Status.
		''' </summary>
		Private mIsSimulation As Boolean = False
		''' <summary>
		''' Passed as the enable flag by writeTrace, writeError, writeDati and writeInfo; exception
		''' logging passes True instead.
		''' </summary>
		Private mLogEnabled As Boolean
		
		''' <summary>
		''' Values accepted on File.Command. WriteVarInternal maps anything outside None..Upload to
		''' None, and a non-None value makes polling start a transfer.
		''' </summary>
		Friend Enum FileCommand
			None = 0
			Download = 1
			Upload = 2
		End Enum
		
		''' <summary>
		''' The final values of File.State are negative. While a transfer runs, nextFileRequest
		''' stores the 1-based number of the record being requested, so the third record shows State
		''' 3.
		''' </summary>
		Friend Enum FileState
			ErrorConfig = -4
			ErrorTimeout = -3
			[Error] = -2
			NoError = -1
		End Enum
		
		' variabili per trasferimento file
		Private mSlaveAddress As Byte
		''' <summary>
		''' Transfer parameters copied from the File.* tags by initDownload, so tag writes made
		''' later do not alter a transfer already running.
		''' </summary>
		Private mFileNumber As UShort
		Private ReadOnly mRecordsNumber As New List(Of UShort)
		Private ReadOnly mRecordsLength As New List(Of UShort)
		''' <summary>
		''' Bytes gathered during a download, appended record by record and published to File.Bytes
		''' at the end or when the transfer is aborted.
		''' </summary>
		Private ReadOnly mFileBytes As New List(Of Byte)
		''' <summary>
		''' Index of the next record in mRecordsNumber. The file response callbacks increment it,
		''' and the transfer ends when it equals the record count.
		''' </summary>
		Private mCurrentCommandIndex As Integer
		''' <summary>
		''' Upload payload split per record, where record i holds mRecordsLength(i) * 2 bytes.
		''' </summary>
		Private ReadOnly mFileBytesArray As New List(Of Byte())
		
		#End Region
		
		#Region " Constructor "
		
		''' <summary>
		''' The internal variables are created before the first Status assignment. That assignment
		''' then runs its setter over a still empty device list and raises OnStatusChanged.
		''' </summary>
		Public Sub New()
			
			addInternalVariables()
			
			Status = StatoEnum.Disconnesso
			
		End Sub
		
		''' <summary>
		''' The third constructor argument is False only for File.State; the fourth gives each tag
		''' its initial value.
		''' </summary>
		Private Sub addInternalVariables()
			
			mVariableRefresh = New VarInternal("Refresh", String.Empty, True, False, Me)
			
			' New UShort(0) {} is a one-element array holding 0, so RecordsNumber and
			' RecordsLength are both built from a single zero entry.
			Dim initialRecords As UShort() = New UShort(0) {}
			Dim initialBytes As Byte() = New Byte(0) {}
			mVariableFileCommand = New VarInternal(FILE & ".Command", String.Empty, True, CInt(FileCommand.None), Me)
			mVariableFileState = New VarInternal(FILE & ".State", String.Empty, False, FileState.NoError, Me)
			mVariableFileSlaveAddress = New VarInternal(FILE & ".SlaveAddress", String.Empty, True, CByte(1), Me)
			mVariableFileFileNumber = New VarInternal(FILE & ".FileNumber", String.Empty, True, CUShort(0), Me)
			mVariableFileRecordsNumber = New VarInternal(FILE & ".RecordsNumber", String.Empty, True, initialRecords, Me)
			mVariableFileRecordsLength = New VarInternal(FILE & ".RecordsLength", String.Empty, True, initialRecords, Me)
			mVariableFileBytes = New VarInternal(FILE & ".Bytes", String.Empty, True, initialBytes, Me)
			mVariabiliInterne.Add(mVariableFileCommand)
			mVariabiliInterne.Add(mVariableFileState)
			mVariabiliInterne.Add(mVariableFileSlaveAddress)
			mVariabiliInterne.Add(mVariableFileFileNumber)
			mVariabiliInterne.Add(mVariableFileRecordsNumber)
			mVariabiliInterne.Add(mVariableFileRecordsLength)
			mVariabiliInterne.Add(mVariableFileBytes)
			
		End Sub
		
		#End Region
		
		#Region " Logging "
		
		Private ReadOnly Property LandadorApplication As LandadorApplication
			Get
				Return modMain.LandadorApplication
			End Get
		End Property
		
		Private ReadOnly Property Logger As Landador.McLog.Log
			Get
				Return modMain.LandadorApplication.Logger
			End Get
		End Property
		
		Private Sub writeTrace(ByVal str As String)
			Logger.WriteTrace(testoLog(str), mLogEnabled)
		End Sub
		
		''' <summary>
		''' When Target needs marshalling, the method re-posts itself with BeginInvoke onto Target's
		''' thread, where InvokeRequired is False and the logger is called. The caller does not wait
		''' for the write.
		''' </summary>
		Private Sub writeError(ByVal str As String)
			
			' 27/08/2014
			' aggiunto check invokerequired per evitare eccezioni nella
			' scrittura del traces viewer ogni qualvota due connessioni
			' provano a scrivere nella stessa listview
			
			If mTarget IsNot Nothing AndAlso mTarget.InvokeRequired Then
				mTarget.BeginInvoke(New writeErrorDelegate(AddressOf writeError), New Object() {str})
			Else
				Logger.WriteError(testoLog(str), mLogEnabled)
			End If
			
		End Sub
		
		''' <summary>
		''' Delegate type matching writeError, needed to hand writeError to BeginInvoke.
		''' </summary>
		Private Delegate Sub writeErrorDelegate(ByVal str As String)
		
		Private Sub writeDati(ByVal str As String)
			Logger.WriteDati(testoLog(str), mLogEnabled)
		End Sub
		
		Private Sub writeInfo(ByVal str As String)
			Logger.WriteInfo(testoLog(str), mLogEnabled)
		End Sub
		
		#End Region
		
		
		#Region " Wrapper Properties "
		
		''' <summary>
		''' While attached to a parent, tags are removed before the rename and added again
		''' afterwards, so each side of the change runs with the name current at that moment.
		''' </summary>
		Public Property Name() As String
			Get
				Return mName
			End Get
			Set(ByVal value As String)
				If mParent Is Nothing Then
					mName = value
				Else
					RemoveTags()
					mName = value
					AddTags()
				End If
			End Set
		End Property
		
		''' <summary>
		''' While the driver is running the change takes effect at once: enabling connects again in
		''' the last used simulation mode, and disabling disconnects. Connetti itself returns early
		''' while Enabled is False.
		''' </summary>
		Public Property Enabled() As Boolean
			Get
				Return mEnabled
			End Get
			Set(ByVal value As Boolean)
				mEnabled = value
				If modMain.LandadorApplication.DriverAvviato Then
					If mEnabled Then
						Connetti(mIsSimulation)
					Else
						Disconnetti()
					End If
				End If
			End Set
		End Property

		Public ReadOnly Property ItemID As String Implements IParentObject.ItemID
			Get
				Return mName
			End Get
		End Property
		
		Public Property WatchTime() As Integer
			Get
				Return mWatchTime
			End Get
			Set(ByVal value As Integer)
				mWatchTime = value
			End Set
		End Property
		
		Public Property Delay() As Integer
			Get
				Return mDelay
			End Get
			Set(ByVal value As Integer)
				mDelay = value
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
		
		<XmlIgnore()>
		Public Property Target() As ISynchronizeInvoke
			Get
				Return mTarget
			End Get
			Set(ByVal value As ISynchronizeInvoke)
				mTarget = value
			End Set
		End Property
		
		''' <summary>
		''' Setting Disconnesso marks every device Disconnesso, and setting Errore marks every
		''' device Indefinito; other states leave devices untouched. The field is written before
		''' OnStatusChanged runs, so handlers see the new value.
		''' </summary>
		<XmlIgnore()>
		Public Property Status() As StatoEnum
			Get
				Return mStato
			End Get
			Friend Set(ByVal value As StatoEnum)
				Select Case value
					Case StatoEnum.Disconnesso
						For Each d As Dispositivo In Dispositivi
							d.Status = StatoEnum.Disconnesso
						Next
					Case StatoEnum.Errore
						For Each d As Dispositivo In Dispositivi
							d.Status = StatoEnum.Indefinito
						Next
				End Select
				mStato = value
				OnStatusChanged()
			End Set
		End Property
		
		<XmlIgnore()>
		Public Property Parent As Connessioni
			Get
				Return mParent
			End Get
			Set(value As Connessioni)
				mParent = value
			End Set
		End Property
		
		''' <summary>
		''' The setter also notifies the application through CheckLogAll.
		''' </summary>
		<XmlIgnore()>
		Public Property LogEnabled As Boolean
			Get
				Return mLogEnabled
			End Get
			Set(value As Boolean)
				mLogEnabled = value
				LandadorApplication.CheckLogAll()
			End Set
		End Property
		
		Public ReadOnly Property Dispositivi As Dispositivi
			Get
				Return mDispositivi
			End Get
		End Property
		
		''' <summary>
		''' Linear search by exact name using =; GetUniqueDispName relies on it to test candidate
		''' names.
		''' </summary>
		Public Function IsPresent(ByVal name As String) As Boolean
			For Each d As Dispositivo In mDispositivi
				If d.Name = name Then
					Return True
				End If
			Next
			Return False
		End Function
		
		''' <summary>
		''' Returns the first device with the given name, or Nothing when none matches.
		''' </summary>
		Public Function GetDispositivo(ByVal name As String) As Dispositivo
			For Each d As Dispositivo In mDispositivi
				If d.Name = name Then
					Return d
				End If
			Next
			Return Nothing
		End Function
		
		''' <summary>
		''' Copies the object through an in-memory XmlSerializer round trip, so the clone is built
		''' by the public constructor and receives only what serializes. XmlIgnore members such as
		''' Target, Status, Parent and LogEnabled are not carried over.
		''' </summary>
		Public Function DeepClone() As Connessione
			
			Dim ms As New MemoryStream
			Dim xml As New XmlSerializer(Me.GetType)
			xml.Serialize(ms, Me)
			' Rewinds the stream so that Deserialize reads the document just written instead of
			' starting at its end.
			ms.Position = 0
			Return CType(xml.Deserialize(ms), Connessione)
			
		End Function
		
		Friend ReadOnly Property VariableRefresh() As VarInternal
			Get
				Return mVariableRefresh
			End Get
		End Property
		
		Public Property TipoConnessione() As TipiConnessione
			Get
				Return mTipoConnessione
			End Get
			Set(ByVal value As TipiConnessione)
				mTipoConnessione = value
			End Set
		End Property
		
		Public Property PortaRemota() As Integer
			Get
				Return mPortaRemota
			End Get
			Set(ByVal value As Integer)
				mPortaRemota = value
			End Set
		End Property
		
		Public Property HostRemoto() As String
			Get
				Return mHostRemoto
			End Get
			Set(ByVal value As String)
				mHostRemoto = value
			End Set
		End Property
		
		Public Property PortaCOM() As Integer
			Get
				Return mPortaCOM
			End Get
			Set(ByVal value As Integer)
				mPortaCOM = value
			End Set
		End Property
		
		Public Property BaudRate() As Integer
			Get
				Return mBaudRate
			End Get
			Set(ByVal value As Integer)
				mBaudRate = value
			End Set
		End Property
		
		Public Property DataBits() As Integer
			Get
				Return mDataBits
			End Get
			Set(ByVal value As Integer)
				mDataBits = value
			End Set
		End Property
		
		Public Property StopBits() As StopBitEnum
			Get
				Return mStopBits
			End Get
			Set(ByVal value As StopBitEnum)
				mStopBits = value
			End Set
		End Property
		
		Public Property Parity() As ParityEnum
			Get
				Return mParity
			End Get
			Set(ByVal value As ParityEnum)
				mParity = value
			End Set
		End Property
		
		Public Property ReadIntervalTimeout() As Integer
			Get
				Return mReadIntervalTimeout
			End Get
			Set(ByVal value As Integer)
				mReadIntervalTimeout = value
			End Set
		End Property
		
		''' <summary>
		''' Tags are removed under the old flag value and added under the new one, because AddTags
		''' and RemoveTags include the File.* tags only while the flag is set.
		''' </summary>
		Public Property ReadWriteFile() As Boolean
			Get
				Return mReadWriteFile
			End Get
			Set(ByVal value As Boolean)
				If mParent IsNot Nothing Then
					RemoveTags()
					mReadWriteFile = value
					AddTags()
				Else
					mReadWriteFile = value
				End If
			End Set
		End Property
		
		#End Region
		
		#Region " Wrapper Timers "
		
		Public ReadOnly Property IsSimulation() As Boolean
			Get
				Return mIsSimulation
			End Get
		End Property
		
		''' <summary>
		''' Stops itself first so the reconnect runs once. Connetti is called without an argument,
		''' so it always reconnects outside simulation.
		''' </summary>
		Private Sub tmrErroreElapsed(ByVal source As Object, ByVal e As ElapsedEventArgs) Handles tmrErrore.Elapsed
			tmrErrore.Stop()
			Connetti()
		End Sub
		
		''' <summary>
		''' Ends the gap between devices started by pollingNextDevice or timeoutCallback, and
		''' continues with the device already selected.
		''' </summary>
		Private Sub tmrDelayElapsed(ByVal source As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles tmrDelay.Elapsed
			writeTrace("Delay End")
			tmrDelay.Stop()
			polling()
		End Sub
		
		''' <summary>
		''' Adds the elapsed interval to mTempoInattivita on each tick and polls only while
		''' Connesso, so a tick after Disconnetti does nothing further.
		''' </summary>
		Private Sub tmrPolling_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles tmrPolling.Elapsed
			mTempoInattivita += tmrPolling.Interval
			If mStato = StatoEnum.Connesso Then
				polling()
			End If
		End Sub
		
		#End Region
		
		#Region " CallBack "
		
		''' <summary>
		''' Start of polling after a connect. Status becomes Connesso before initPolling, because
		''' polling runs only while mStato is Connesso.
		''' </summary>
		Private Sub connectedCallback(ByVal sender As Object, ByVal e As EventArgs)
			
			writeTrace(Risorse.TestiComuni.connesso)
			Status = StatoEnum.Connesso
			If initPolling() Then
				polling()
			End If
			
		End Sub
		
		''' <summary>
		''' Errors come from the channel, the data link and ModbusAP, and are handled in order of
		''' priority. Each branch ends the current step and decides how polling continues.
		''' </summary>
		Private Sub errorCallback(ByVal sender As Object, ByVal e As Landador.DriverIO.MsgEventArgs)
			
			' An error raised by the physical channel itself, or any error before the first
			' initPolling, counts as connection-level. The code disconnects, shows Errore and, if
			' the driver is running, schedules a reconnect after WatchTime seconds; for example,
			' 30 gives a tmrErrore interval of 30000 ms.
			If sender Is mChannelPh OrElse mVariabiliCorrenti Is Nothing Then
				
				writeError(e.Message)
				
				Disconnetti()
				' Status is set after Disconnetti, which leaves it Disconnesso; the Errore setter
				' then marks the devices Indefinito.
				Status = StatoEnum.Errore
				
				tmrErrore.Interval = WatchTime * 1000
				
				If modMain.LandadorApplication.DriverAvviato Then
					writeTrace(Risorse.TestiCommon.WaitWatchTime.FormatWith(WatchTime))
					tmrErrore.Start()
				End If
				
				Exit Sub
			End If
			
			' With ReadWriteFile on, an error during a file command ends that command here and
			' the variable handling below is skipped. A download keeps the bytes received so far.
			If mReadWriteFile AndAlso isFileCommand() Then
				
				writeError(e.Message)
				
				If CType(mVariableFileCommand.Value, FileCommand) = FileCommand.Download Then
					' file in lettura
					mVariableFileBytes.Value = mFileBytes.ToArray()
				End If
				mVariableFileCommand.Value = FileCommand.None
				mVariableFileState.Value = FileState.Error
				
				' File.Command is now None, so this polling call returns to ordinary variable
				' polling.
				polling()
				Exit Sub
			End If
			
			' A bad-slave-address reply tears down and rebuilds the whole stack instead of moving
			' on to the next variable.
			If e.Message = ModbusAP.BAD_SLAVE_ADDRESS Then
				writeError(e.Message)
				Disconnetti()
				Connetti()
				Exit Sub
			End If
			
			' TCP counter errors are only logged and counted on the current device. This branch
			' neither advances the read position nor calls polling.
			If e.Message.StartsWith(DataLinkTCP.TcpCounterError) Then
				' Eliminato in data 25/06/2018 in quanto il controllo era stato messo poichè il campo Indirizzo veniva usato dal comando Open che durava molto a lungo sul MicroStep Nuovo,
				' questo però portava a degli errori sul counter e si entrava in una spirale negativa.
				' Oggi, tramite Pulse, si è modificato il Refresh Tag dei Commands, inserendo un Watch Time configurabile dall'esterno e mettendolo, di default, a 2000ms.
				' Questo consentirà al MicroStep Nuovo di completare l'operazione in tempo.
				dispositivoCorrente.writeError(e.Message)
				dispositivoCorrente.CounterReadErrors += CUInt(1)
				Return
			End If
			
			' A generic error on a variable request. The log text lists every name in the batch,
			' for example "msg Var: A - B".
			Dim str = e.Message
			If mCurrentVars.Count > 0 Then
				str &= " Var: " & mCurrentVars(0).Name
				For i = 1 To mCurrentVars.Count - 1
					str &= " - " & mCurrentVars(i).Name
				Next
				' Only variables being read are marked Errore; a variable with a pending write
				' keeps its status. daScrivere skips any variable already in Errore.
				For i = 0 To mCurrentVars.Count - 1
					If Not mCurrentVars(i).Scrivi Then
						mCurrentVars(i).Status = StatoEnum.Errore
					End If
				Next
				
				' The first variable's InScrittura, set while the write frame was built, decides
				' whether the error counts as a write error or a read error.
				With dispositivoCorrente
					If mCurrentVars(0).InScrittura Then
						.CounterWriteErrors += CUInt(1)
					Else
						.CounterReadErrors += CUInt(1)
					End If
				End With
			End If
			
			' The batch is then skipped: the read position moves past it and polling continues on
			' the next device.
			dispositivoCorrente.writeError(str)
			variabileSuccessiva(mDispositivoCorrente)
			pollingNextDevice()
			
		End Sub
		
		''' <summary>
		''' Called by the channel when no reply arrives within the timeout set by readRequest,
		''' writeRequest or Connetti.
		''' </summary>
		Private Sub timeoutCallback(ByVal sender As Object, ByVal e As EventArgs )
			
			' gestione file
			If mReadWriteFile Then
				writeError("Timeout")
				Dim cmd As FileCommand = CType(mVariableFileCommand.Value, FileCommand)
				If cmd <> FileCommand.None Then
					If cmd = FileCommand.Download Then
						mVariableFileBytes.Value = mFileBytes.ToArray
					End If
					mVariableFileCommand.Value = FileCommand.None
					mVariableFileState.Value = FileState.ErrorTimeout
					' On a connected line polling resumes here, so the retry below is skipped.
					If mStato = StatoEnum.Connesso Then
						polling()
						Exit Sub
					End If
				End If
			End If
			
			Try
				If mStato = StatoEnum.Connesso Then
					
					' A dropped TCP socket is handled as a reconnect rather than as a device
					' timeout.
					If mTipoConnessione = TipiConnessione.ConnTCP AndAlso Not DirectCast(mChannelPh, ChannelTCP).SocketConnected Then
						Disconnetti()
						Connetti()
						Exit Sub
					End If
					
					With dispositivoCorrente
						
						.writeTrace("Timeout Retry " & mRetry.ToString)
						
						' Retries counts the extra attempts. With Retries = 2, the first two
						' timeouts resend (mRetry becomes 1, then 2) and the third marks the
						' device offline, three attempts in all.
						If mRetry >= .Retries Then
							
							' mRetry is reset here rather than through variabileSuccessiva, so the
							' failed device keeps its read position; only the device index moves
							' on below.
							mRetry = 0
							' pollingDispositivo skips an offline device. In this class only
							' initPolling and Disconnetti set Online back to True.
							.Online = False
							.Status = StatoEnum.Errore
							.writeError("Timeout")
							' incremento contatore errori
							Try
								' 23/10/2018
								' Se succede il timeout allora dobbiamo vedere se era una write o una read
								If .VariabiliOrdinate(mVariabiliCorrenti(mDispositivoCorrente)).InScrittura Then
									.CounterWriteErrors += CUInt(1)
								Else
									.CounterReadErrors += CUInt(1)
								End If
							Catch ex As Exception
							End Try
							
							' passaggio al dispositivo successivo
							dispositivoSuccessivo()
							If mDelay > 0 Then
								tmrDelay.Start()
							Else
								polling()
							End If
							
						Else
							
							' Below the limit, polling searches again from the unchanged read
							' position of the same device, which normally resends the same
							' request.
							mRetry += CType(1, Short)
							.writeTrace("Retry N. " & mRetry.ToString)
							polling()
							
						End If
						
					End With
					
				Else
					
					' Not connected yet: a timeout during connection setup is treated like a
					' channel error, with a reconnect after WatchTime seconds.
					Disconnetti()
					Status = StatoEnum.Errore
					tmrErrore.Interval = WatchTime * 1000
					writeError("Timeout")
					If modMain.LandadorApplication.DriverAvviato Then
						writeTrace(Risorse.TestiCommon.WaitWatchTime.FormatWith(WatchTime))
						tmrErrore.Start()
					End If
					Exit Sub
					
				End If
				
			Catch ex As Exception
				Logger.WriteException(testoLog(ex.ToString), True)
			End Try
			
		End Sub
		
		''' <summary>
		''' Decodes the reply into the batch and advances the read position past it.
		''' </summary>
		Private Sub readResponseCallback(ByVal sender As Object, ByVal e As Landador.DriverIO.DataEventArgs)
			If mStato = StatoEnum.Connesso Then
				getVarValue(e.Bytes, mCurrentVars, mNumElem)
				variabileSuccessiva( _
					mDispositivoCorrente)
				' If the first batch variable has ReadModifyWrite set, the read half of a
				' read-modify-write has just finished. polling is then called on the same device
				' without moving on; its search for a pending write starts from the already
				' advanced position and wraps around.
				If mCurrentVars(0).ReadModifyWrite Then
					polling()
					Exit Sub
				End If
			End If
			' Ordinary reads, and replies that arrive while not connected, hand over to the next
			' device.
			pollingNextDevice()
		End Sub
		
		Private Sub writeResponseCallback(ByVal sender As Object, ByVal e As EventArgs)
			
			' 12/01/2012
			' aggiunta gestione RereadAferWrite
			' 26/04/2012
			' AGGIUNTO UPDATE VALUE AFTER WRITE
			
			For Each va As Variabile In mCurrentVars
				
				' 26/04/2012
				' PROBLEMA UPDATE VALUE AFTER WRITE
				' NON SI PUO' AGGIORNARE IL VALORE DELLA VARIABILE DOPO AVERLA SCRITTA IN QUANTO
				' CONTINUEREBBE A RISULTARE CON WRITEREQUEST CHECK COL CHE IN BASE AL TIMELASTWRITE
				' DOVREBBE BASTARE AD EVITARE QUESTO PROBLEMA IN CASO DI COMANDI. NEL CASO DI UN
				' VARIABILE NON SAREBBE MAI SCRITTA. ANZI DOVREMMO ELIMINARE DAL CONTROLLO SU NUMERO
				' VARIABILI NON AGGIORNATE DOPO LA SCRITTURA ANCHE TUTTE QUELLE IN SOLO SCRITTURA
				
				If mParent.Project.OpzioniProgetto.UpdateValueAfterWrite OrElse va.SoloInScrittura _
					Then
					
					va.Value = va.ValueToWrite
					va.Status = StatoEnum.Connesso
					
				End If
				
			Next
			
			' RereadAfterWrite asks for a refresh of the first variable only, or of the command's
			' first variable when the batch is a command.
			If mParent.Project.OpzioniProgetto.RereadAfterWrite Then
				
				If mCurrentVars(0).IsCommand Then
					' se la prima e' un comando allora e' un unica variabile.
					' Rileggiamo il comando.
					
					mCurrentVars(0).Command.Variabili(0).Refresh()
					
				Else
					
					With mCurrentVars(0)
						' 26/04/2012
						' PROBLEMA UPDATE VALUE AFTER WRITE
						' FORZO CONTROLLO IN SOLO SCRITTURA SUPERFLUO, VEDI SOPRA!!!!
						If Not .SoloInScrittura Then
							.Refresh()
						End If
					End With
					
				End If
				
			End If
			
			' The frame builders set InScrittura. Clearing it here ends the write for the error
			' counters and for the reconnect path in pollingDispositivo.
			For Each va As Variabile In mCurrentVars
				va.InScrittura = False
			Next
			
			' If the connection dropped meanwhile, the read position is left unchanged.
			If mStato <> StatoEnum.Connesso Then
				Return
			End If
			
			variabileSuccessiva(mDispositivoCorrente)
			pollingNextDevice()
			
		End Sub
		
		Private Sub logCallback(ByVal sender As Object, ByVal e As Landador.DriverIO.LogEventArgs)
			dataLog(e.Bytes, e.Send, mIsASCII)
		End Sub
		
		#End Region

		
		#Region " Polling "
		
		''' <summary>
		''' Marks the current device Connesso, or Disconnesso if the connection state is
		''' Disconnesso, then moves to the next device. That device is polled at once, or after
		''' mDelay milliseconds through tmrDelay. Both replies and generic errors from errorCallback
		''' come through here.
		''' </summary>
		Private Sub pollingNextDevice()
			With dispositivoCorrente
				.Status = StatoEnum.Connesso
				If mStato = StatoEnum.Disconnesso Then
					.Status = StatoEnum.Disconnesso
				End If
				dispositivoSuccessivo()
				
				If mDelay > 0 Then
					writeTrace("Delay Start")
					tmrDelay.Start()
				Else
					polling()
				End If
			End With
		End Sub
		
		''' <summary>
		''' Runs on each non-simulated Connetti. Assigning a new WithEvents timer moves the Handles
		''' tmrDelay.Elapsed handler onto it. With a Target, the new tmrDelay always raises on
		''' Target's thread, while tmrPolling, tmrErrore and tmrUtilizzoRete get Target only the
		''' first time tmrPolling has none.
		''' </summary>
		Private Sub initTimers()
			If tmrDelay IsNot Nothing Then tmrDelay.Dispose()
			tmrDelay = New Timers.Timer
			If Target IsNot Nothing Then
				tmrDelay.SynchronizingObject = Target
				If tmrPolling.SynchronizingObject Is Nothing Then
					tmrPolling.SynchronizingObject = Target
					tmrErrore.SynchronizingObject = Target
					tmrUtilizzoRete.SynchronizingObject = Target
				End If
			End If
		End Sub
		
		''' <summary>
		''' Prepares polling after each connect. It needs at least one device, starts at device 0
		''' with that device's timeout, resets every read position and sets Online according to
		''' whether a device has variables. On failure it returns False with Status set to Errore.
		''' </summary>
		Private Function initPolling() As Boolean
			
			Try
				If mDispositivi.Count = 0 Then
					
					writeError(Risorse.TestiCommon.InitPolling.FormatWith(Name))
					Disconnetti()
					Status = StatoEnum.Errore
					Return False
					
				End If
				
				mDispositivoCorrente = 0
				mChannelPh.SetTimeout(dispositivoCorrente.Timeout)
				
				' 2006-04-04 polling su diff
				' inizializzazione degli indici delle variabili correnti
				ReDim mVariabiliCorrenti(mDispositivi.Count - 1)
				Dim i As Integer
				Dim dev As Dispositivo
				For i = 0 To mDispositivi.Count - 1
					
					mVariabiliCorrenti(i) = 0
					dev = mDispositivi(i)
					If dev.Variabili.Count = 0 Then
						
						writeError(Risorse.TestiCommon.InitPolling2.FormatWith(dev.Name))
						dev.Status = StatoEnum.Errore
						dev.Online = False
						
					Else
						
						dev.Online = True
						
					End If
					
				Next
				
				' 2013-02-14 visualizzazione corretta rx per quando non
				' ci sono comandi non in scrittura
				' se verra' creato un aggiornamento sara' da verificare il comportamento
				' quando e' non in scrittura
				tmrPolling.AutoReset = False
				
				startUtilizzoRete()
				
				' tmrDelay is one-shot. Its Interval is set only when mDelay is above zero, and
				' callers start it only in that case.
				tmrDelay.AutoReset = False
				If mDelay > 0 Then tmrDelay.Interval = mDelay
				
				Return True
				
			Catch ex As Exception
				Logger.WriteException(testoLog("initPolling - " & ex.ToString), True)
				Status = StatoEnum.Errore
				Return False
			End Try
			
		End Function
		
		''' <summary>
		''' One polling step: it either starts a file transfer, sends one request for the first
		''' device with something due, or arms tmrPolling when a full round found nothing.
		''' </summary>
		Private Sub polling()
			
			If mStato = StatoEnum.Connesso Then
				
				' A pending file command takes precedence. If initDownload rejects the
				' configuration (it sets ErrorConfig and clears the command), ordinary polling
				' carries on in the same call.
				If mReadWriteFile AndAlso isFileCommand() Then
					If initDownload() Then
						Exit Sub
					End If
				End If
				
				Try
					Dim disp0 As Integer = mDispositivoCorrente
					mTimeToNextPolling = 1000
					
					' pollingDispositivo returns True when the device sent nothing (idle, offline,
					' inactive, without variables or failed), so the loop moves on. It returns
					' False once a request is in flight, and the reply callback then continues the
					' chain.
					Do While pollingDispositivo()
						dispositivoSuccessivo()
						' Back at the starting device after a full round, polling sleeps until the
						' nearest refresh deadline plus 2 ms. For example, 120 ms remaining gives
						' 122, and 1002 when nothing falls due within a second.
						If disp0 = mDispositivoCorrente Then
							
							' 2013-02-14 visualizzazione corretta rx per quando non 
							' ci sono comandi non in scrittura
							' se verra' creato un aggiornamento sara' da verificare il comportamento
							' quando e' non in scrittura
							tmrPolling.Interval = mTimeToNextPolling + 2
							tmrPolling.Start()
							Exit Do
							
						End If
					Loop
				Catch ex As Exception
					Logger.WriteException(testoLog(ex.ToString), True)
				End Try
				
			End If
			
		End Sub
		
		''' <summary>
		''' Decides whether a variable has a write to send: it must be active, not in Errore, and
		''' have Scrivi set. A command member qualifies always with SingleVarWrite, only as the
		''' command's first variable with WriteOnFirstVar, and always otherwise.
		''' </summary>
		Private Function daScrivere(v As Variabile) As Boolean
			' 04/05/2015 passata id reset attivata la variabile non interna
			If Not v.IsActive OrElse v.Status = StatoEnum.Errore OrElse Not v.Scrivi Then
				Return False
			ElseIf v.IsCommand Then
				With v.Command
					If .SingleVarWrite Then
						Return True
					ElseIf .WriteOnFirstVar Then
						If v.IsBeginCommand Then
							Return True
						Else
							Return False
						End If
					Else
						Return True
					End If
				End With
			Else
				Return True
			End If
		End Function
		
		''' <summary>
		''' Polls the current device: it looks for a write first, then for a due read, starting each
		''' time at the device's saved read position and wrapping once around VariabiliOrdinate. It
		''' returns True when nothing was sent and False when a request was sent or a reconnect
		''' began.
		''' </summary>
		Private Function pollingDispositivo() As Boolean
			
			Try
				
				With dispositivoCorrente
					
					Dim n_var As Integer
					Dim vars As List(Of Variabile) = Nothing
					Dim iVar As Integer
					
					Dim started_once As Boolean = False
					Dim var As Variabile = Nothing
					
					' ----------------------------------------------
					' Ricerca prossima variabile da acquisire o scrivere
					' ----------------------------------------------
					If .Online AndAlso .Attivo Then
						
						n_var = .VariabiliOrdinate.Count
						
						If n_var = 0 Then
							.Online = False
							' 18/09/2009: Messo return perchè se online = false si entra nelle Do Loop e n_var = 0 dà Div/0
							Return True
						End If
						
						vars = .VariabiliOrdinate
						
						iVar = mVariabiliCorrenti(mDispositivoCorrente)
						var = vars(iVar)
						' Write search: it visits start, start+1, ... modulo the count, so with 4
						' variables from position 2 it checks 2, 3, 0, 1; arriving back at the
						' start means no write is pending. Inactive variables met on the way are
						' shown Disconnesso.
						Do Until daScrivere(var)
							If Not var.IsActive AndAlso Not var.Status = StatoEnum.Disconnesso Then
								' 04/05/2015 aggiunto controllo se var diversa da disconnesso
								var.Status = StatoEnum.Disconnesso
							End If
							iVar = (iVar + 1) Mod n_var
							var = vars(iVar)
							If iVar = mVariabiliCorrenti(mDispositivoCorrente) Then
								started_once = True
								Exit Do
							End If
						Loop
						
						' reset flag started once
						' questo ciclo serve per cercare una coppia tra quelle gia' inviate
						' ovvero comando gia' avviato o singola variabile
						If started_once Then
							started_once = False
							
							var = vars(iVar)
							Do Until var.IsActive AndAlso var.Status <> StatoEnum.Errore _
								AndAlso var.MsTrascorsi >= var.CurrentRefreshTime _
								AndAlso (Not var.IsCommand OrElse var.IsBeginCommand) _
								AndAlso Not var.SoloInScrittura
								If Not var.IsActive AndAlso Not var.Status = StatoEnum.Disconnesso _
									Then
								' 04/05/2015 aggiunto controllo se var diversa da disconnesso
									var.Status = StatoEnum.Disconnesso
								End If
								
								If var.SoloInScrittura Then
									If var.Status <> StatoEnum.Connesso Then
										var.Status = StatoEnum.Connesso
									End If
								End If
								
								iVar = (iVar + 1) Mod n_var
								var = vars(iVar)
								
								If iVar = mVariabiliCorrenti(mDispositivoCorrente) Then
									started_once = True
									Exit Do
								End If
								
							Loop
						End If
						
					Else
						' Inactive or offline device: nothing is sent, and an inactive device is
						' shown Disconnesso.
						If Not .Attivo Then
							.Status = StatoEnum.Disconnesso
						End If
						' 2019-09-27
						' Modificato cancellando il codice che disabilitava il device quando era staccato
						' Questo faceva si che il Pulse non avesse il tempo di disabilitarlo o riabilitarlo. In teoria
						' bisogna trovare un modo dall'esterno per disabilitare il device disconnesso (ReadWrite dalla driver trace??)
						
						started_once = True
						
					End If
					
					If started_once Then
						
						' se e' stata gia' inviato un comando od una singola variabile allora si controlla i tempi delle varie
						' gia' scritte in modo da poter conteggiare il tempo di attesa prima di poter
						' inviare il prossimo comando che gia' si trova sotto scadenza di refresh. In questo
						' modo si ottimizza il risultato (valido per valori al di la' di 10 millisecondi)
						' quando la linea e' libera, ovvero tutti i dispositivi sono online e le variabili attive
						' sono in refresh nella maggior parte dei casi. Non valido per sistemi ad iseriti quindi
						' va a scapito dei dispositivi che reagiscono piu' velocemente.
						
						If vars IsNot Nothing Then
							' Lowers mTimeToNextPolling to the nearest remaining refresh time,
							' counting a command once through its first variable; for example, a
							' refresh of 500 ms with 380 elapsed gives 120. Remaining times of 5
							' ms or less are ignored, so an overdue variable does not shorten the
							' wait.
							For Each vTime As Variabile In vars
								If vTime.IsActive AndAlso vTime.Status <> StatoEnum.Errore Then
									' if var is command then skip not beginning variables
									If Not vTime.IsCommand OrElse vTime.IsBeginCommand Then
										
										' 20/11/2012
										' gestito delay
										Dim d As Double = vTime.CurrentRefreshTime - vTime.MsTrascorsi
										If d > MsTimerPolling AndAlso d < mTimeToNextPolling Then
											mTimeToNextPolling = d
										End If
										
									End If
								End If
							Next
						End If
						
						Return True
						
					Else
						
						' The chosen position is stored before updateVarList, which builds a read
						' batch from the positions after it.
						mVariabiliCorrenti(mDispositivoCorrente) = iVar
						
						'---------------------------------------------------------------------- 
						'       INVIO  DATA LINK   
						'----------------------------------------------------------------------
						' -----------------------------------------------------------
						' trovata la variabile da scrivere o leggere: inizio polling
						' -----------------------------------------------------------
						updateVarList(var)
						
						' 27/11/2008 aggiunto controllo connessione scheda se TCP
						If mTipoConnessione = TipiConnessione.ConnTCP AndAlso Not DirectCast(mChannelPh, ChannelTCP).SocketConnected Then
							writeTrace("Socket {0}!".FormatWith(Risorse.TestiComuni.disconnesso))
							
							' 05/05/2015
							' in caso di disconnessione prima di effettuare realmente la scrittura
							' aggiornamento flag scrittura in corso e richiamo funzione scrivi variabile con valore da scrivere
							' il calore sara' rinfrescato al riavvio della comunicazione
							If var.InScrittura Then
								var.InScrittura = False
								var.WriteValue(var.ValueToWrite)
							End If
							
							Disconnetti()
							Connetti()
							Return False
						End If
						
						If var.Scrivi Then ' scrittura
							
							' Read-modify-write runs in two passes. The first sends a read of the
							' target and sets ReadModifyWrite; after readResponseCallback polls
							' the same device again, this branch sends the write built from the
							' freshly read values and clears the flag.
							If checkReadModifyWrite(mCurrentVars) Then
								
								If var.ReadModifyWrite Then
									
									' 08/10/2013 read modify write su comando
									If var.IsCommand Then
										.writeTrace(Risorse.TestiCommon.ScritturaComando.FormatWith(var.Name, var.ValueToWrite.ToString))
									Else
										.writeTrace(Risorse.TestiCommon.ScritturaVariabile.FormatWith(var.Name, var.ValueToWrite.ToString))
									End If
									
									writeRequest(mCurrentVars, mNumElem)
									var.ReadModifyWrite = False
									
								Else
									
									readRequest(var, mNumElem)
									var.ReadModifyWrite = True
									Return False
									
								End If
								
							Else
								
								' se e' un comando non si permette la scrittura delle variabili interne
								For Each vw As Variabile In mCurrentVars
									.writeTrace(Risorse.TestiCommon.ScritturaVariabile.FormatWith( _
										vw.Name, vw.ValueToWrite.ToString))
								Next
								writeRequest(mCurrentVars, mNumElem)
								
							End If
							
						Else
							
							' lettura
							' la readrequest non si fa per le variabili in sola scrittura
							readRequest(var, mNumElem )
							
						End If
						
					End If
					
					Return False
					
				End With
				
			Catch ex As Exception
				Logger.WriteException(testoLog(ex.ToString), True)
				' An exception skips the device for this round.
				Return True
			End Try
			
		End Function
		
		''' <summary>
		''' Sends a read for the variable, or for its command block, using the device's timeout, and
		''' counts it in the traffic statistics before any reply arrives.
		''' </summary>
		Private Sub readRequest(ByVal var As Variabile, ByVal numElem As Integer)
			
			' ----------------------------------------------
			' impostazione timeout
			' ----------------------------------------------
			mChannelPh.SetTimeout(var.Dispositivo.Timeout)
			
			Dim indirizzo As Integer
			' A read-modify-write of a single-variable command write reads the variable's own
			' register, the one writeRequest writes.
			If var.IsCommand AndAlso Not (var.Scrivi AndAlso var.Command.SingleVarWrite) Then
				indirizzo = var.Command.Indirizzo
			Else
				indirizzo = var.Indirizzo
			End If
			
			With var
				' Configured addresses are sent minus one, so Indirizzo 1 goes out as protocol
				' address 0. The quantity is the batch size computed by updateVarList.
				mModbusAp.ReadRequest( _
						CByte(.Dispositivo.Indirizzo), _
						CType(.Tipo, ProtocolArea), _
						CUShort(indirizzo - 1), _
						CUShort(numElem))
			End With
			
			' aggiunta info per statistiche traffico
			var.Dispositivo.CounterReadRequests += CUInt(1)
			mNumComandi += 1
			
		End Sub
		
		''' <summary>
		''' Sends the batch as a coil or register write, starting at the first variable's address,
		''' or at the command's address unless the command writes single variables.
		''' </summary>
		Private Sub writeRequest(ByVal vars As List(Of Variabile), ByVal numElem As Integer)
			
			Dim var As Variabile = vars(0)
			
			With var.Dispositivo
				
				mChannelPh.SetTimeout( .Timeout)
				
				Dim indirizzo As UShort
				If var.IsCommand AndAlso Not var.Command.SingleVarWrite Then
					indirizzo = CUShort(var.Command.Indirizzo - 1)
				Else
					indirizzo = CUShort(var.Indirizzo - 1)
				End If
				
				' UseFC05WriteCoil and UseFC06WriteRegister are passed on, so ModbusAP can use the
				' single-coil or single-register function codes. Other areas send nothing.
				Select Case vars(0).Tipo
					
					Case ProtocolArea.OutputCoil
						mModbusAp.CoilWriteRequest(CByte(.Indirizzo), indirizzo, CUShort(numElem), _
							getCoilWriteRequestBool(vars), .UseFC05WriteCoil)
					Case ProtocolArea.OutputRegister
						mModbusAp.RegisterWriteRequest(CByte(.Indirizzo), indirizzo, CUShort(numElem), _
							getRegisterWriteRequestBytes(vars), .UseFC06WriteRegister)
					Case Else
						' bad address
				End Select
				
				' aggiunta info per statistiche traffico
				.CounterWriteRequests += CUInt(1)
				mNumComandi += 1
				
			End With
			
		End Sub
		
		''' <summary>
		''' Builds the register payload for writeRequest: a buffer of two bytes per register
		''' spanning the whole batch, with each variable's bytes placed at its register offset.
		''' </summary>
		Private Function getRegisterWriteRequestBytes(ByVal vars As List(Of Variabile)) As Byte()
			
			' se una delle variabili e' comando allora tutte le variabili sono comando
			Dim isCommand As Boolean = vars(0).IsBeginCommand AndAlso Not vars(0).Command.SingleVarWrite
			
			' gestione comando o variabile
			Dim varIniz, varTxLen As Integer
			' A command writes its whole block, pre-filled with the command's last read bytes, so
			' registers outside the batch keep their values. Otherwise the span runs from the
			' first variable to the end of the last; for example, first at 10 and last at 12 with
			' 1 element gives (12 - 10 + 1) * 2 = 6 bytes.
			If isCommand Then
				varIniz = vars(0).Command.Indirizzo
				varTxLen = vars(0).Command.Lunghezza * 2
			Else
				varIniz = vars(0).Indirizzo
				varTxLen = (vars(vars.Count - 1).Indirizzo - varIniz + vars(vars.Count - 1).NumeroElementi) * 2
			End If
			
			Dim i As Integer
			Dim prevOffset, currOffset As Integer
			prevOffset = -1
			Dim Value As Short
			Dim arBytesDaTrasmettere As Byte() = New Byte(varTxLen - 1) {}
			If isCommand Then
				vars(0).Command.Bytes.CopyTo(arBytesDaTrasmettere, 0)
			End If
			For i = 0 To vars.Count - 1
				
				Dim var As Variabile = vars(i)
				' Marks the write as in progress; writeResponseCallback clears the flag.
				var.InScrittura = True
				
				' A nonzero ByteOffset places the value one byte further into its register.
				If var.ByteOffset = 0 Then
					currOffset = (var.Indirizzo - varIniz) * 2
				Else
					currOffset = ((var.Indirizzo - varIniz) * 2) + 1
				End If
				
				' scrittura bit
				If var.TipoDati = ProtocolDataType.TYPE_BOOLEAN Then
					
					' Bits that share a register build up together. A new offset reloads
					' RegisterValue, the value read last, and later bits at the same offset are
					' set into the same Value, so only the bits being written change.
					If currOffset <> prevOffset Then
						Value = var.RegisterValue
					End If
					SetBit(Value, var.Bit, CBool(var.ValueToWrite))
					' After the optional SwapByte, the array is reversed so that the high byte
					' comes first, as Modbus sends registers.
					Dim bytes As Byte() = BitConverter.GetBytes(Value)
					If var.Dispositivo.SwapByte Then DriverCommon.SwapByte(bytes)
					Array.Reverse(bytes) ' big endian => little endian
					bytes.CopyTo(arBytesDaTrasmettere, currOffset)
					
				Else
					' Other types use BytesToWrite as already encoded by the variable. A Nothing
					' value leaves those bytes as zero, or as the command's bytes.
					If var.BytesToWrite IsNot Nothing Then
						var.BytesToWrite.CopyTo(arBytesDaTrasmettere, currOffset)
					End If
				End If
				prevOffset = currOffset
			Next
			Return arBytesDaTrasmettere
		End Function
		
		''' <summary>
		''' Builds the coil payload: values are packed into bytes by address offset, then unpacked
		''' into one Boolean per coil for CoilWriteRequest.
		''' </summary>
		Private Function getCoilWriteRequestBool(ByVal vars As List(Of Variabile)) As Boolean()
			
			' gestione comando o variabile
			Dim varIniz, varLen As Integer
			With vars(0)
				' A span that is not a command counts one coil per address, so first at 20 and
				' last at 27 gives 8.
				If .IsCommand AndAlso Not .Command.SingleVarWrite Then
					varIniz = .Command.Indirizzo
					varLen = .Command.Lunghezza
				Else
					varIniz = .Indirizzo
					varLen = vars(vars.Count - 1).Indirizzo - varIniz + 1
				End If
			End With
			
			Dim k As Integer = DriverCommon.CeilingModulo(8, varLen) \ 8 ' numero dei byte
			
			Dim i As Integer
			Dim ii As Integer = 0
			Dim jj As Integer = 0
			Dim arValoriDaTrasmettere() As Boolean = New Boolean(varLen - 1) {}
			Dim arBytesDaTrasmettere() As Byte = New Byte(k - 1) {}
			For i = 0 To vars.Count - 1
				
				Dim var As Variabile = vars(i)
				var.InScrittura = True
				
				' For a command, the packing bytes start as the command's last read coil states,
				' so coils outside the batch keep those states.
				If var.IsBeginCommand AndAlso Not var.Command.SingleVarWrite Then
					var.Command.Bytes.CopyTo(arBytesDaTrasmettere, 0)
				End If
				
				' An offset of 11 from the start lands in byte 1, bit 3.
				ii = (var.Indirizzo - varIniz) \ 8 ' numero del byte
				jj = (var.Indirizzo - varIniz) Mod 8  ' numero del bit
				
				' Without a ValueToWrite, the current value is written back.
				If var.ValueToWrite Is Nothing Then
					SetBit(arBytesDaTrasmettere(ii), jj, CBool(var.Value))
				Else
					SetBit(arBytesDaTrasmettere(ii), jj, CBool(var.ValueToWrite))
				End If
				
			Next
			
			For i = 0 To varLen - 1
				ii = i \ 8
				jj = i Mod 8
				arValoriDaTrasmettere(i) = GetBit(arBytesDaTrasmettere(ii), jj)
			Next
			
			Return arValoriDaTrasmettere
			
		End Function
		
		''' <summary>
		''' Decodes a read reply into the batch, using offsets from the first variable or from its
		''' command's start address. Only active variables are updated.
		''' </summary>
		Private Sub getVarValue(ByVal lBytesValori As Byte(), ByVal variabili As List(Of Variabile), ByVal numElem As Integer)
			
			Dim i, j, indirizzoIniziale, jj, currOffset As Integer
			
			If variabili(0).IsBeginCommand Then
				indirizzoIniziale = variabili(0).Command.Indirizzo
			Else
				indirizzoIniziale = variabili(0).Indirizzo
			End If
			
			Select Case variabili(0).Tipo
				Case ProtocolArea.InputRegister, ProtocolArea.OutputRegister
					
					' The raw reply is kept in the command's Bytes, which the write builders reuse
					' as the base of a command write and for read-modify-write.
					If variabili(0).IsBeginCommand Then
						lBytesValori.CopyTo(variabili(0).Command.Bytes, 0)
					End If
					
					Try
						For j = 0 To variabili.Count - 1
							
							If variabili(j).IsActive Then
								
								Dim lArrayALunghezza As Integer = variabili(j).NumeroElementi * 2 'size in bytes
								
								currOffset = (variabili(j).Indirizzo - indirizzoIniziale) * 2 'offset in bytes from data start
								Dim lArray As Byte() 'bytes array with var value
								' Strings take NumeroElementi * 2 raw bytes, decoded as ASCII with
								' NUL characters trimmed from both ends.
								If variabili(j).TipoDati = ProtocolDataType.TYPE_STRING Then
									lArray = New Byte(lArrayALunghezza - 1) {}
									System.Array.Copy(lBytesValori, currOffset, lArray, 0, lArrayALunghezza)
								Else
									' With a ByteOffset, the value starts one byte in and is two
									' bytes shorter; a 2-register value at byte offset 4 reads
									' bytes 5 and 6.
									If variabili(j).ByteOffset = 0 Then
										lArray = New Byte(lArrayALunghezza - 1) {}
										System.Array.Copy(lBytesValori, currOffset, lArray, 0, lArrayALunghezza)
									Else
										lArray = New Byte(lArrayALunghezza - 3) {}
										System.Array.Copy(lBytesValori, currOffset + 1, lArray, 0, lArrayALunghezza - 2)
									End If
									System.Array.Reverse(lArray) ' big endian = little endian
									' After reversal into BitConverter order, the first variable's
									' device swap options apply, in the order byte, word, dword.
									With variabili(0).Dispositivo
										If .SwapByte Then
											' 03/03/2015 gestito swap byte, mancante!!!!
											DriverCommon.SwapByte(lArray)
										End If
										If .SwapWord Then
											DriverCommon.SwapWord(lArray)
										End If
										If .SwapDword Then
											DriverCommon.SwapDword(lArray)
										End If
									End With
								End If
								
								' With UpdateValueOnlyOnChange on, a value is assigned only when
								' it differs or ToUpdate is set; otherwise only SetLastReadTime is
								' called.
								Dim forceUpdate As Boolean = Not mParent.Project.OpzioniProgetto.UpdateValueOnlyOnChange _
									OrElse variabili(j).ToUpdate
								
								Select Case variabili(j).TipoDati
									
									Case ProtocolDataType.TYPE_STRING
										
										Dim s As String = System.Text.Encoding.ASCII.GetString(lArray).Trim(ControlChars.NullChar)
										If forceUpdate OrElse s <> CType(variabili(j).Value, String) Then
											variabili(j).Value = s
											variabili(j).Status = StatoEnum.Connesso
										Else
											variabili(j).SetLastReadTime()
										End If
										
									Case ProtocolDataType.TYPE_BOOLEAN
										
										' The whole register is kept in RegisterValue for later
										' bit writes, and the bit selected by Bit becomes the
										' value.
										variabili(j).RegisterValue = BitConverter.ToInt16(lArray, 0)
										Dim value As Boolean = GetBit(variabili(j).RegisterValue, variabili(j).Bit)
										If forceUpdate OrElse value <> CType(variabili(j).Value, Boolean) Then
											variabili(j).Value = value
											variabili(j).Status = StatoEnum.Connesso
										Else
											variabili(j).SetLastReadTime()
										End If
										
									Case ProtocolDataType.TYPE_INT
										
										Dim value As Int16 = BitConverter.ToInt16(lArray, 0)
										If forceUpdate OrElse value <> CType(variabili(j).Value, Short) Then
											variabili(j).Value = value
											variabili(j).Status = StatoEnum.Connesso
										Else
											variabili(j).SetLastReadTime()
										End If
										
									Case ProtocolDataType.TYPE_UINT
										
										Dim value As UInt16 = BitConverter.ToUInt16(lArray, 0)
										If forceUpdate OrElse value <> CType(variabili(j).Value, UShort) Then
											variabili(j).Value = value
											variabili(j).Status = StatoEnum.Connesso
										Else
											variabili(j).SetLastReadTime()
										End If
										
									Case ProtocolDataType.TYPE_LONG
										
										Dim value As Int32 = BitConverter.ToInt32(lArray, 0)
										If forceUpdate OrElse value <> CType(variabili(j).Value, Integer) Then
											variabili(j).Value = value
											variabili(j).Status = StatoEnum.Connesso
										Else
											variabili(j).SetLastReadTime()
										End If
										
									Case ProtocolDataType.TYPE_ULONG
										
										Dim value As UInt32 = BitConverter.ToUInt32(lArray, 0)
										If forceUpdate OrElse value <> CType(variabili(j).Value, UInteger) Then
											variabili(j).Value = value
											variabili(j).Status = StatoEnum.Connesso
										Else
											variabili(j).SetLastReadTime()
										End If
										
									Case ProtocolDataType.TYPE_ULONG64
										
										Dim value As UInt64 = BitConverter.ToUInt64(lArray, 0)
										If forceUpdate OrElse value <> CType(variabili(j).Value, ULong) Then
											variabili(j).Value = value
											variabili(j).Status = StatoEnum.Connesso
										Else
											variabili(j).SetLastReadTime()
										End If
										
									Case ProtocolDataType.TYPE_LONG64
										
										Dim value As Int64 = BitConverter.ToInt64(lArray, 0)
										If forceUpdate OrElse value <> CType(variabili(j).Value, Long) Then
											variabili(j).Value = value
											variabili(j).Status = StatoEnum.Connesso
										Else
											variabili(j).SetLastReadTime()
										End If
										
									Case ProtocolDataType.TYPE_REAL
										
										Dim value As Single = BitConverter.ToSingle(lArray, 0)
										If forceUpdate OrElse value <> CType(variabili(j).Value, Single) Then
											variabili(j).Value = value
											variabili(j).Status = StatoEnum.Connesso
										Else
											variabili(j).SetLastReadTime()
										End If
										
									Case ProtocolDataType.TYPE_SMESUREMENT
										
										Dim value As Single = Converter.BytesToSignedMesurement(lArray, 0)
										If forceUpdate OrElse value <> CType(variabili(j).Value, Single) Then
											variabili(j).Value = value
											variabili(j).Status = StatoEnum.Connesso
										Else
											variabili(j).SetLastReadTime()
										End If
										
									Case ProtocolDataType.TYPE_UMESUREMENT
										
										Dim value As Single = Converter.BytesToUnsignedMesurement(lArray, 0)
										If forceUpdate OrElse value <> CType(variabili(j).Value, Single) Then
											variabili(j).Value = value
											variabili(j).Status = StatoEnum.Connesso
										Else
											variabili(j).SetLastReadTime()
										End If

									Case ProtocolDataType.TYPE_DOUBLE
										
										Dim value As Double = BitConverter.ToDouble(lArray, 0)
										If forceUpdate OrElse value <> CType(variabili(j).Value, Double) Then
											variabili(j).Value = value
											variabili(j).Status = StatoEnum.Connesso
										Else
											variabili(j).SetLastReadTime()
										End If
										
									Case ProtocolDataType.TYPE_BCD
										
										' BCD uses only the first two bytes of the reordered
										' array.
										Dim value As Integer = DriverCommon.BCD2Integer(lArray(0), lArray(1))
										If forceUpdate OrElse value <> CType(variabili(j).Value, Integer) Then
											variabili(j).Value = value
											variabili(j).Status = StatoEnum.Connesso
										Else
											variabili(j).SetLastReadTime()
										End If
										
								End Select
								
							End If
							
						Next
						
					Catch ex As Exception
						' j still points at the variable being decoded, which is marked Errore;
						' the rest of the batch is not decoded for this reply.
						variabili(j).Status = StatoEnum.Errore
						writeError(variabili(j).Name & ": " & ex.Message)
					End Try
					
				Case ProtocolArea.InputCoil, ProtocolArea.OutputCoil
					
					If variabili(0).IsBeginCommand Then
						lBytesValori.CopyTo(variabili(0).Command.Bytes, 0)
					End If
					
					Try
						For i = 0 To variabili.Count - 1
							If variabili(i).IsActive Then
								
								' 2011-08-23 verificare errore vecchio mnr
								currOffset = (variabili(i).Indirizzo - indirizzoIniziale)
								' Coil values are packed eight per byte, so an offset of 13 from
								' the start reads bit 5 of byte 1.
								jj = currOffset Mod 8
								currOffset = currOffset \ 8
								
								Dim val As Boolean = GetBit(lBytesValori(currOffset), jj)
								' Same update rule as for the register types.
								If Not mParent.Project.OpzioniProgetto.UpdateValueOnlyOnChange OrElse variabili(i).ToUpdate OrElse val <> CType(variabili(i).Value, Boolean) Then
									variabili(i).Value = val
									variabili(i).Status = StatoEnum.Connesso
								Else
									variabili(i).SetLastReadTime()
								End If
								
							End If
						Next
					Catch ex As Exception
						variabili(i).Status = StatoEnum.Errore
						writeError(variabili(i).Name & ": " & ex.Message)
					End Try
			End Select
			
		End Sub
		
		''' <summary>
		''' Builds mCurrentVars and mNumElem for the request about to be sent. A command goes as a
		''' unit; a plain variable is merged with the variables that follow it in the same area, as
		''' long as the span fits the device's MaxByteData.
		''' </summary>
		Private Sub updateVarList(ByVal var As Variabile)
			
			mNumElem = var.NumeroElementi
			mCurrentVars.Clear()
			
			If var.IsCommand Then ' 02/01/2013 aggiunto l null
				
				' A command read, or a block write, carries every command variable and the
				' command's length; a SingleVarWrite command writes only this variable.
				If var.Scrivi Then
					
					If var.Command.SingleVarWrite Then
						mCurrentVars.Add(var)
					Else
						mCurrentVars.AddRange(var.Command.Variabili)
						mNumElem = var.Command.Lunghezza
					End If
					
				Else
					
					mCurrentVars.AddRange(var.Command.Variabili)
					mNumElem = var.Command.Lunghezza
					
				End If
				
			Else
				
				mCurrentVars.Add(var)
				' 2004-06-25 aggiornamento multivariabile
				
				' gestione indirizzamento per impianto di irrigazione
				' per il momento controllo se la variabile e' trigger lunga!!!!
				' in futuro portare il controllo nel progetto
				
				Dim d As Dispositivo = var.Dispositivo
				
				Dim newNumElem As Integer
				Dim i, imax As Integer
				Dim vTemp As Variabile
				
				' Write batches need adjacent addresses: after a variable at 100 with 2 elements,
				' the next must sit at 102. The run stops at the first variable in another area,
				' in Errore, without a pending write, belonging to a command, or one that would
				' exceed the limit.
				If var.Scrivi Then
					
					Dim iCurr As Integer = d.VariabiliOrdinate.IndexOf(var)
					Dim vPreced As Variabile = var
					For i = iCurr + 1 To d.VariabiliOrdinate.Count - 1
						
						vTemp = d.VariabiliOrdinate(i)
						If vTemp.Tipo <> var.Tipo OrElse _
							vTemp.Status = StatoEnum.Errore OrElse _
							Not vTemp.Scrivi OrElse _
							vTemp.Indirizzo <> vPreced.Indirizzo + vPreced.NumeroElementi OrElse _
							vTemp.IsCommand Then
							Exit For
						End If
						
						' MaxByteData becomes an element limit: 240 bytes allow 120 registers, or
						' 1920 elements for coil and input areas.
						newNumElem = numeroElementi(var, vTemp, byteToElementi(var.Tipo, d.MaxByteData))
						If newNumElem = 0 Then Exit For
						If newNumElem > mNumElem Then mNumElem = newNumElem
						mCurrentVars.Add(vTemp)
						vPreced = vTemp
						
					Next
					
				Else
					
					' Read batches allow gaps, as long as the span fits the limit. They stop at
					' another area, Errore, a pending write or a write-only variable, and they
					' skip command members without stopping.
					imax = d.VariabiliOrdinate.Count - 1
					For i = mVariabiliCorrenti(mDispositivoCorrente) + 1 To imax
						
						vTemp = d.VariabiliOrdinate(i)
						If vTemp.Tipo <> var.Tipo OrElse _
							vTemp.Status = StatoEnum.Errore OrElse _
							vTemp.Scrivi OrElse _
							vTemp.SoloInScrittura Then
							Exit For
						End If
						
						If Not vTemp.IsCommand AndAlso _
							Not vTemp.IsBeginCommand Then
							
							newNumElem = numeroElementi(var, vTemp, byteToElementi(var.Tipo, d.MaxByteData))
							If newNumElem = 0 Then Exit For
							If newNumElem > mNumElem Then mNumElem = newNumElem
							mCurrentVars.Add(vTemp)
							
						End If
						
					Next
					
				End If
				
			End If
			
			' This batch size is what variabileSuccessiva later adds to the read position.
			mNumVariabili = mCurrentVars.Count
			
		End Sub
		
		''' <summary>
		''' True when the write must be preceded by a read. That is the case when any bit variable
		''' is in the batch, since it shares a register with other bits, or for a block write of a
		''' command, so that members outside the batch keep their values.
		''' </summary>
		Private Function checkReadModifyWrite(ByVal vars As List(Of Variabile)) As Boolean
			
			' se e' comando allora se contiene una variabile bit allora scrive la read modify
			' sulla singola variabile
			' se non e' comando allora scrive write request
			For Each var As Variabile In vars
				If var.IsBit Then Return True
			Next
			
			If vars(0).IsCommand Then
				If vars(0).Command.SingleVarWrite Then
					Return False
				Else
					Return True
				End If
			Else
				Return False
			End If
			
		End Function
		
		''' <summary>
		''' Round-robin over devices; with 3 devices, index 2 goes to 0.
		''' </summary>
		Private Sub dispositivoSuccessivo()
			mDispositivoCorrente = (mDispositivoCorrente + 1) Mod Dispositivi.Count
		End Sub
		
		''' <summary>
		''' Clears the retry count and steps the read position past the batch just handled, wrapping
		''' around; with 10 variables, position 8 and a batch of 3, (8 + 3) Mod 10 = 1.
		''' </summary>
		Private Sub variabileSuccessiva(ByVal i As Integer)
			' non filtra neanche stato disattivato del dispositivo
			mRetry = 0
			mVariabiliCorrenti(i) = (mVariabiliCorrenti(i) + mNumVariabili) Mod mDispositivi(i).Variabili.Count
		End Sub
		
		#End Region
		
		#Region " Comunicazione "
		
		''' <summary>
		''' Starts a connection. In simulation every device and variable is shown Connesso and no
		''' I/O happens; otherwise the protocol stack is built for the transport type and Connect is
		''' called, with polling beginning in connectedCallback.
		''' </summary>
		Public Sub Connetti(Optional ByVal simulation As Boolean = False)
			
			mIsSimulation = simulation
			
			' The simulation flag is stored before this check, so a later Enabled = True
			' reconnects in the same mode.
			If Not mEnabled Then Exit Sub
			
			If mIsSimulation Then
				
				Status = StatoEnum.Connesso
				For Each d As Dispositivo In Dispositivi
					d.Status = StatoEnum.Connesso
					For Each v As Variabile In d.Variabili
						v.Status = StatoEnum.Connesso
					Next
				Next
				
			Else
				
				' 08/11/2011
				' Spostato qui il reset allarmi e scrittura campi che capita volta che comunichi con simatic NCM
				initTimers()
				
				' Counters are reset and each device's variable order is rebuilt before polling
				' uses VariabiliOrdinate.
				For Each d As Dispositivo In Dispositivi
					d.ResetCounter() ' azzeramento counter
					d.UpdateOrdinamento() ' aggiornato ordinamento
				Next
				
				Select Case mTipoConnessione
					
					' UDP and TCP channels are wrapped by DataLinkTCP; the serial and
					' serial-over-TCP channels are wrapped by DataLinkRTU.
					Case TipiConnessione.ConnUDP
						
						Dim param As New TCPParameters(mHostRemoto, mPortaRemota)
						mChannelPh = New ChannelUDP(param)
						mDataLink = New DataLinkTCP(mChannelPh)
						
					Case TipiConnessione.ConnTCP
						
						Dim param As New TCPParameters(mHostRemoto, mPortaRemota)
						mChannelPh = New ChannelTCP(param)
						' Timeout for the connection phase; once connected, initPolling replaces
						' it with the first device's timeout.
						mChannelPh.SetTimeout(5000)
						mDataLink = New DataLinkTCP(mChannelPh)
						
					Case TipiConnessione.ConnCOM
						
						Dim param As New SerialParameters(mPortaCOM, mBaudRate, mDataBits, mStopBits, mParity)
						mChannelPh = getNewSerialPort(param)
						mDataLink = New DataLinkRTU(getSerialPort)
						
					Case TipiConnessione.ConnComOnTcp
						Dim param = New TCPParameters(mHostRemoto, mPortaRemota)
						mChannelPh = New ChannelSerialOnTcp(param)
						mChannelPh.SetTimeout(5000)
						mDataLink = New DataLinkRTU(mChannelPh)
						
				End Select
				
				mModbusAp = New ModbusAP(mDataLink)
				
				' All three layers report errors to errorCallback, which tells the channel apart
				' from the others by sender.
				With mChannelPh
					.ErrorCallback = AddressOf errorCallback
					.ConnectedCallback = AddressOf connectedCallback
					.TimeoutCallback = AddressOf timeoutCallback
					.LogCallback = AddressOf logCallback
				End With
				
				mDataLink.ErrorCallback = AddressOf errorCallback
				
				mModbusAp.ErrorCallback = AddressOf errorCallback
				mModbusAp.ReadResponseCallback = AddressOf readResponseCallback
				mModbusAp.WriteResponseCallback = AddressOf writeResponseCallback
				
				' File responses are handled only if ReadWriteFile is set at this point.
				If mReadWriteFile Then
					mModbusAp.ReadFileResponseCallback = AddressOf readFileResponseCallback
					mModbusAp.WriteFileResponseCallback = AddressOf writeFileResponseCallback
				End If
				
				' The serial transports get the read interval timeout and use checkIncomingData as
				' their frame check.
				If mTipoConnessione = TipiConnessione.ConnCOM Then
					Dim p As ChannelSerialPortAPI = getSerialPort()
					' 2010-09-27 aggiunto readintervaltimeout
					p.ReadIntervalTimeout = ReadIntervalTimeout
					p.CheckIncomingData = AddressOf checkIncomingData
				ElseIf mTipoConnessione = TipiConnessione.ConnComOnTcp Then
					Dim p As ChannelSerialOnTcp = CType(mChannelPh, ChannelSerialOnTcp)
					p.ReadIntervalTimeout = ReadIntervalTimeout
					p.CheckIncomingData = AddressOf checkIncomingData
				End If
				
				logConnetti()
				mChannelPh.Connect()
				
			End If
			
		End Sub
		
		''' <summary>
		''' Tears down the stack. mStato is set first, under the lock, so callbacks and timer ticks
		''' that check it stop acting; then the timers are stopped and ModbusAP, the data link and
		''' the channel are disposed in that order.
		''' </summary>
		Public Sub Disconnetti()
			
			If Not mIsSimulation Then
				
				SyncLock Me
					
					mStato = StatoEnum.Disconnesso
					
					tmrErrore.Stop()
					tmrUtilizzoRete.Stop()
					tmrPolling.Stop()
					tmrDelay.Stop()
					
					If mModbusAp IsNot Nothing Then
						mModbusAp.Dispose()
						mModbusAp = Nothing
					End If
					
					If mDataLink IsNot Nothing Then
						mDataLink.Dispose()
						mDataLink = Nothing
					End If
					
					If mChannelPh IsNot Nothing Then
						mChannelPh.Disconnect()
						mChannelPh.Dispose()
						mChannelPh = Nothing
					End If
					
				End SyncLock
				
				' Devices are put back Online, so a device taken offline by timeoutCallback is
				' polled again after the next connect.
				For Each d As Dispositivo In mDispositivi
					d.Online = True
				Next
				
			End If
			
			' The Status setter then marks the devices Disconnesso and raises OnStatusChanged; in
			' simulation this is all that happens.
			Status = StatoEnum.Disconnesso
			writeTrace(Risorse.TestiComuni.disconnesso)
			
		End Sub
		
		Public Sub Refresh()
			For Each dispositivo In Me.Dispositivi
				dispositivo.Refresh()
			Next
		End Sub
		
		''' <summary>
		''' Publishes tags through LandadorApplicationOpc with Quality.Good: the Refresh tag always,
		''' the File.* tags only with ReadWriteFile, then each device's tags. RemoveTags undoes
		''' this, devices first.
		''' </summary>
		Friend Sub AddTags()
			
			LandadorApplicationOpc.AddTag(mVariableRefresh, Quality.Good)
			
			If mReadWriteFile Then
				For Each v As VarInternal In mVariabiliInterne
					LandadorApplicationOpc.AddTag(v, Quality.Good)
				Next
			End If
			
			For Each d As Dispositivo In mDispositivi
				d.AddTags()
			Next
			
		End Sub
		
		Friend Sub RemoveTags()
			For Each d As Dispositivo In mDispositivi
				d.RemoveTags()
			Next
			LandadorApplicationOpc.RemoveTag(mVariableRefresh, Quality.Good)
			
			If mReadWriteFile Then
				For Each v As VarInternal In mVariabiliInterne
					LandadorApplicationOpc.RemoveTag(v, Quality.Good)
				Next
			End If
			
		End Sub
		
		''' <summary>
		''' Returns the name itself if it is unused. Otherwise a trailing number is increased while
		''' keeping its width, so Dev07 becomes Dev08 and Dev99 becomes Dev100; a name with no
		''' trailing digits gets _1, _2 and so on appended.
		''' </summary>
		Public Function GetUniqueDispName(name As String) As String
			
			If Not IsPresent(name) Then
				Return name
			End If
			
			Dim rgx As New Text.RegularExpressions.Regex("\d+$")
			Dim m As Text.RegularExpressions.Match = rgx.Match(name)
			
			' A suffix of six or more digits is treated as no suffix, so Dev123456 gives
			' Dev123456_1.
			If m.Success And m.Length < 6 Then
				
				Dim nomeSenzaSuffisso As String = name.Substring(0, name.Length - m.Length)
				Dim valore As Integer = CInt(m.Value) + 1
				Dim formato As String = New String("0"c, m.Length)
				
				While True
					
					If Not IsPresent(nomeSenzaSuffisso & valore.ToString(formato)) Then
						Return nomeSenzaSuffisso & valore.ToString(formato)
					End If
					
					valore += 1
					
				End While
				
			Else
				
				Dim n As Integer = 1
				While True
					
					If Not IsPresent(name & "_" & CStr(n)) Then
						Return name & "_" & CStr(n)
					End If
					
					n += 1
					
				End While
				
			End If
			
			Return Nothing
			
		End Function
		
		''' <summary>
		''' Handles writes to the connection's internal tags. Each value is converted to the tag's
		''' type, stored in the tag and passed back through the ByRef newVal; conversion failures
		''' give 0 or an empty array. It always returns True.
		''' </summary>
		Friend Function WriteVarInternal(var As VarInternal, ByRef newVal As Object) As Boolean
			
			' ON/OFF REFRESH
			If var Is VariableRefresh Then
				Dim ret As Boolean
				Try
					ret = CBool(newVal)
				Catch
					ret = False
				End Try
				If ret Then
					Refresh()
				End If
				var.Value = False
				newVal = False
			End If
			
			' lettura scrittura file
			If mReadWriteFile Then
				
				' slave address
				If var Is mVariableFileSlaveAddress Then
					Dim ret As Byte
					Try
						ret = CByte(newVal)
					Catch
						ret = 0
					End Try
					var.Value = ret
					newVal = ret
				End If
				
				' file number
				If var Is mVariableFileFileNumber Then
					Dim ret As UShort
					Try
						ret = CUShort(newVal)
					Catch
						ret = 0
					End Try
					var.Value = ret
					newVal = ret
				End If
				
				' records number
				If var Is mVariableFileRecordsNumber Then
					Dim ret As UShort() = TryCast(newVal, UShort())
					If ret Is Nothing Then ret = New UShort() {}
					var.Value = ret
					newVal = ret
				End If
				
				' records length
				If var Is mVariableFileRecordsLength Then
					Dim ret As UShort() = TryCast(newVal, UShort())
					If ret Is Nothing Then ret = New UShort() {}
					var.Value = ret
					newVal = ret
				End If
				
				' bytes
				If var Is mVariableFileBytes Then
					Dim ret As Byte() = TryCast(newVal, Byte())
					If ret Is Nothing Then ret = New Byte() {}
					var.Value = ret
					newVal = ret
				End If
				
				' file command
				If var Is mVariableFileCommand Then
					Dim ret As Integer
					Try
						ret = CInt(newVal)
					Catch
						ret = 0
					End Try
					' Out-of-range commands such as 5 or -1 become None; a value of 1 or 2 makes
					' the next polling step start a download or an upload.
					If ret < FileCommand.None OrElse ret > FileCommand.Upload Then ret = FileCommand.None
					var.Value = ret
					newVal = ret
				End If
				
			End If
			
			Return True
			
		End Function
		
		''' <summary>
		''' Interface entry for internal tag writes, delegating to WriteVarInternal.
		''' </summary>
		Private Function IParentObject_WriteVarInternal(var As VarInternal, ByRef newVal As Object ) As Boolean Implements IParentObject.WriteVarInternal
			Return WriteVarInternal(var, newVal)
		End Function
		
		#End Region
		
		#Region " Data Log "
		
		''' <summary>
		''' Formats a frame for the data log; BitConverter.ToString gives hyphen-separated hex, so
		''' the bytes 1 and 3 give 01-03.
		''' </summary>
		Private Sub dataLog( _
				ByVal bytes As Byte(), _
				ByVal send As Boolean, _
				ByVal isASCII As Boolean _
				)
			Dim s As String
			If isASCII Then
				s = System.Text.Encoding.ASCII.GetString(bytes)
			Else
				s = BitConverter.ToString(bytes)
			End If
			dataLog(s, send)
		End Sub
		
		''' <summary>
		''' Sent frames are prefixed =&gt;, received frames &lt;=, and both go to the current
		''' device's log when there is one.
		''' </summary>
		Private Sub dataLog(ByVal str As String, ByVal send As Boolean)
			Dim prefix As String
			If send Then
				prefix = "=> "
			Else
				prefix = "<= "
			End If
			If dispositivoCorrente Is Nothing Then
				writeDati(prefix & str)
			Else
				dispositivoCorrente.writeDati(prefix & str)
			End If
		End Sub
		
		''' <summary>
		''' Frame check used by the serial channels. It returns -3 for frames shorter than 5 bytes,
		''' frames that fail the CRC, or read-register replies of the wrong length; it returns -2
		''' for frames over 255 bytes and for CRC-valid frames that pass the length test.
		''' </summary>
		Private Function checkIncomingData(ByVal bytes As Byte()) As Integer

			If bytes.Length < 5 Then
				Return -3
			ElseIf bytes.Length > 255 Then
				Return -2

			ElseIf DataLinkRTU.IsCrcOK(bytes) Then

				' 11/06/2008 completamento controllo funzioni
				If bytes(1) = FunctionCode.ReadHoldingRegisters OrElse bytes(1) = FunctionCode.ReadInputRegisters Then
					' A read-register reply holds the address, function, byte count, data and two
					' CRC bytes, so a byte count of 4 needs 9 bytes in all.
					If bytes.Length = bytes(2) + 5 Then ' pacchetto valido
						Return -2
					Else
						Return -3
					End If
				Else
					Return -2
				End If

			Else

				Return -3

			End If

		End Function

		''' <summary>
		''' Appends each record's bytes. After the last record, the whole file goes to File.Bytes
		''' with state NoError and polling resumes; otherwise the next record is requested. Replies
		''' that arrive while not connected are ignored.
		''' </summary>
		Private Sub readFileResponseCallback(ByVal sender As Object, ByVal e As Landador.DriverIO.DataEventArgs)
			If mStato = StatoEnum.Connesso Then
				mFileBytes.AddRange(e.Bytes)
				mCurrentCommandIndex += 1
				If mCurrentCommandIndex = mRecordsNumber.Count Then
					' giunti alla fine
					mVariableFileBytes.Value = mFileBytes.ToArray
					mVariableFileCommand.Value = FileCommand.None
					mVariableFileState.Value = FileState.NoError
					polling()
				Else
					nextFileRequest()
				End If
			End If
		End Sub
		
		''' <summary>
		''' Upload counterpart: counts acknowledged records and, after the last one, clears the
		''' command with NoError and resumes polling.
		''' </summary>
		Private Sub writeFileResponseCallback(ByVal sender As Object, ByVal e As EventArgs)
			If mStato = StatoEnum.Connesso Then
				mCurrentCommandIndex += 1
				If mCurrentCommandIndex = mRecordsNumber.Count Then
					' giunti alla fine
					mVariableFileCommand.Value = FileCommand.None
					mVariableFileState.Value = FileState.NoError
					polling()
				Else
					nextFileRequest()
				End If
			End If
		End Sub
		
		
		Private Function isFileCommand() As Boolean
			
			Return CType(mVariableFileCommand.Value, FileCommand) <> FileCommand.None
			
		End Function
		
		''' <summary>
		''' Prepares a transfer in either direction from the File.* tags and sends the first
		''' request. It returns False, with File.State set to ErrorConfig and the command cleared,
		''' when RecordsNumber and RecordsLength differ in count or an upload's byte count does not
		''' match.
		''' </summary>
		Private Function initDownload() As Boolean
			
			mRecordsNumber.Clear()
			mRecordsLength.Clear()
			mCurrentCommandIndex = 0
			
			mSlaveAddress = CByte(mVariableFileSlaveAddress.Value)
			mFileNumber = CUShort(mVariableFileFileNumber.Value)
			mRecordsNumber.AddRange(CType(mVariableFileRecordsNumber.Value, UShort()))
			mRecordsLength.AddRange(CType(mVariableFileRecordsLength.Value, UShort()))
			
			If mRecordsLength.Count <> mRecordsNumber.Count Then
				
				' elementi non congruenti
				mVariableFileState.Value = CInt(FileState.ErrorConfig)
				mVariableFileCommand.Value = CInt(FileCommand.None)
				Return False
				
			End If
			
			Select Case CType(mVariableFileCommand.Value, FileCommand)
				
				Case FileCommand.Download
					' scaricamento file
					' inizializzazione array file
					mFileBytes.Clear()
					writeTrace("Start Download File n. " & mFileNumber)
					
				Case FileCommand.Upload
					' invio file
					' inizializzazione bytes nei sotto array
					mFileBytesArray.Clear()
					Dim fileBytes As Byte() = CType(mVariableFileBytes.Value, Byte())
					Dim offset As Integer = 0
					Dim subArray As Byte()
					Dim lenAr As Integer = 0
					For i As Integer = 0 To mRecordsLength.Count - 1
						lenAr += mRecordsLength(i)
					Next
					' Record lengths are in registers of two bytes each, so lengths 10 and 6 need
					' 32 bytes, split into records of 20 and 12.
					If lenAr * 2 <> fileBytes.Length Then
						mVariableFileState.Value = CInt(FileState.ErrorConfig)
						mVariableFileCommand.Value = CInt(FileCommand.None)
						Return False
					End If
					For i As Integer = 0 To mRecordsNumber.Count - 1
						subArray = New Byte(mRecordsLength(i) * 2 - 1) {}
						Array.Copy(fileBytes, offset, subArray, 0, subArray.Length)
						mFileBytesArray.Add(subArray)
						offset += subArray.Length
					Next
					writeTrace("Start Upload File n. " & mFileNumber)
					
			End Select
			
			nextFileRequest()
			
			Return True
			
		End Function
		
		''' <summary>
		''' Sends the request for record mCurrentCommandIndex and publishes that record's 1-based
		''' number as File.State.
		''' </summary>
		Private Sub nextFileRequest()
			
			mVariableFileState.Value = mCurrentCommandIndex + 1
			
			Select Case CType(mVariableFileCommand.Value, FileCommand)
				
				Case FileCommand.Download
					' scaricamento file
					mModbusAp.ReadFileRequest(mSlaveAddress, mFileNumber, mRecordsNumber(mCurrentCommandIndex), mRecordsLength(mCurrentCommandIndex))
					
				Case FileCommand.Upload
					' invio file
					mModbusAp.WriteFileRequest(mSlaveAddress, mFileNumber, mRecordsNumber(mCurrentCommandIndex), mRecordsLength(mCurrentCommandIndex), mFileBytesArray(mCurrentCommandIndex))
					
			End Select
			
		End Sub
		
		#End Region
		
		#Region " Testi Trace "
		
		''' <summary>
		''' Every log line from this connection is formatted through the ConnessioneLog resource,
		''' with the connection name and the message.
		''' </summary>
		Private Function testoLog(ByVal msg As String) As String
			Return Risorse.TestiCommon.ConnessioneLog.FormatWith(mName, msg)
		End Function
		
		''' <summary>
		''' Logs the target as COM1 - 9600 for a serial port, or as Server:502 for network
		''' transports, serial over TCP included.
		''' </summary>
		Private Sub logConnetti()
			Dim msg As String
			If isSerialPort() Then
				msg = "COM" & mPortaCOM & " - " & mBaudRate
			Else
				msg = mHostRemoto & ":" & mPortaRemota
			End If
			If dispositivoCorrente Is Nothing Then
				writeInfo(Risorse.TestiCommon.Connetti.FormatWith(msg))
			Else
				dispositivoCorrente.writeInfo(Risorse.TestiCommon.Connetti.FormatWith(msg))
			End If
		End Sub
		
		#End Region
		
		#Region " Utility "
		
		''' <summary>
		''' Returns Nothing when the index lies beyond the device list, for example with no devices;
		''' dataLog and logConnetti check for that.
		''' </summary>
		Private ReadOnly Property dispositivoCorrente() As Dispositivo
			Get
				If mDispositivoCorrente < mDispositivi.Count Then
					Return mDispositivi(mDispositivoCorrente)
				Else
					Return Nothing
				End If
			End Get
		End Property
		
		''' <summary>
		''' Converts a byte limit to elements: eight coils or inputs per byte, or two bytes per
		''' register.
		''' </summary>
		Private Function byteToElementi(ByVal tipo As Integer, ByVal numBytes As Integer) As Integer
			
			' 13/09/2012
			' funzione creata per evitare che venga passato un numero >32767 alla property 
			' NumeroElementi del dispositivo in quanto esse generava un overflow che non veniva 
			' gestito in error handle e che quindi faceva interrompere il funzionamento della 
			' comunicazione e dello scambio dati!!!
			
			If tipo = DriverCommon.coil OrElse tipo = DriverCommon.input Then
				Return numBytes * 8
			Else
				Return numBytes \ 2
			End If
			
		End Function
		
		''' <summary>
		''' Returns the span in elements from the start of varInizio to the end of varFine, or 0
		''' when it exceeds maxElements, which ends the caller's batch; for example, start 100 and
		''' end 130 with 2 elements gives 32.
		''' </summary>
		Private Function numeroElementi(ByVal varInizio As Variabile, ByVal varFine As Variabile , ByVal maxElements As Integer) As Integer
			Try
				Dim n As Integer = varFine.Indirizzo - varInizio.Indirizzo + varFine.NumeroElementi
				If n <= maxElements Then
					Return n
				Else
					Return 0
				End If
			Catch ex As Exception
				Logger.WriteException(ex.ToString, True)
				Return 0
			End Try
		End Function
		
		#End Region
		
	End Class
	
End Namespace
