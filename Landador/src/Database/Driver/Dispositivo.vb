' Links a set of database variables to their parent connection, either writing samples or reading
' values back. StartSyncTimer picks one mode. In bidirectional mode, a Timers.Timer periodically
' reads the connection's first row and copies each column into the variable at the same index.
' Otherwise, if a trigger variable resolves, its VarChanged handler inserts samples. If none
' resolves, a SyncTimer inserts them at the sampling interval. PropertyChanged and VarChanged are
' raised directly, or queued onto Target through BeginInvoke when Target is set.
Imports System.Timers
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports System.IO
Imports System.Text.RegularExpressions
Imports Landador.Extensions
Imports Landador.Risorse
Namespace Database.Driver
	<XmlType("DatabaseDispositivo")>
	Public Class Dispositivo
		Implements INotifyPropertyChanged

		Public Const PROP As String = "Property"
		Private mName As String
		Private mAttivo As Boolean = True
		Private mDescription As String = String.Empty
		''' <summary>
		''' Passed unchanged as the SyncTimer interval when sampling by time without a trigger.
		''' </summary>
		Private mSamplingTime As Controlli.SyncTimer.Intervals = Controlli.SyncTimer.Intervals.MILLI_5
		Private mTriggerVar As String = String.Empty
		''' <summary>
		''' WithEvents, so assigning a variable here in StartSyncTimer attaches
		''' mTriggerVariable_VarChanged, and setting it to Nothing in StopSyncTimer detaches it.
		''' </summary>
		Private WithEvents mTriggerVariable As Variabile
		''' <summary>
		''' Both last-trigger fields are the previous trigger reading, compared with the next one to
		''' detect edges or changes.
		''' </summary>
		Private mLastTriggerValue As Boolean
		Private mLastTriggerStringValue As String
		''' <summary>
		''' Variable order matters: the update timer matches variable i with table column i.
		''' </summary>
		Private ReadOnly mVariabili As New Variabili(Me)
		Private mStato As StatoEnum
		Private mParent As Connessione
		Private mTarget As ISynchronizeInvoke

		''' <summary>
		''' Drives bidirectional reads; its millisecond interval is the BidirectionalUpdateInterval
		''' enum value times 1000.
		''' </summary>
		Private WithEvents mUpdateTimer As New System.Timers.Timer
		Private WithEvents mSyncTimer As New Controlli.SyncTimer
		Private mBidirectionalUpdate As Boolean
		Private mBidirectionalUpdateInterval As Controlli.SyncTimer.Intervals = Controlli.SyncTimer.Intervals.i1sec
		Private mFallingEdge As Boolean
		Private mOnChange As Boolean


		Private ReadOnly Property LandadorApplication As IDatabaseApplication
			Get
				Return modMain.LandadorApplication
			End Get
		End Property
		Public ReadOnly Property Logger As McLog.Log
			Get
				Return LandadorApplication.Logger
			End Get
		End Property
		#Region "PropertyChanged"
		Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
		''' <summary>
		''' With a Target and at least one handler, the event is queued on Target's thread and
		''' handlers run later. Otherwise it is raised synchronously on the caller's thread, which
		''' can be a timer thread.
		''' </summary>
		Private Sub OnNotifyPropertyChanged(ByVal info As String)
			Dim args As New PropertyChangedEventArgs(info)
			If Target Is Nothing OrElse PropertyChangedEvent Is Nothing Then
				RaiseEvent PropertyChanged(Me, args)
			Else
				Target.BeginInvoke(PropertyChangedEvent, New Object() {Me, args})
			End If
		End Sub
		#End Region
		#Region "VarChanged"
		Public Event VarChanged(ByVal sender As Object, ByVal e As EventArgs)
		''' <summary>
		''' Same dispatch rule as OnNotifyPropertyChanged, for VarChanged.
		''' </summary>
		Friend Sub OnVarChanged()
			Dim args As New EventArgs
			If Target Is Nothing OrElse VarChangedEvent Is Nothing Then
				RaiseEvent VarChanged(Me, args)
			Else
				Target.BeginInvoke(VarChangedEvent, New Object() {Me, args})
			End If
		End Sub
		#End Region

		

		#Region "Metodi"
		''' <summary>
		''' Linear scan comparing each variable's Name with the given name; cost grows with the
		''' variable count.
		''' </summary>
		Public Function IsPresent(ByVal name As String) As Boolean
			For Each v As Variabile In Variabili
				If v.Name = name Then
					Return True
				End If
			Next
			Return False
		End Function
		''' <summary>
		''' Returns the first variable with a matching name, or Nothing when none matches.
		''' </summary>
		Public Function GetVariabile(ByVal name As String) As Variabile
			For Each v As Variabile In Variabili
				If v.Name = name Then
					Return v
				End If
			Next
			Return Nothing
		End Function


		#End Region
		#Region "Properties"
		Public Property Name As String
			Get
				Return mName
			End Get
			Set(ByVal value As String)
				mName = value
				OnNotifyPropertyChanged("Name")
			End Set
		End Property
		Public Property Attivo As Boolean
			Get
				Return mAttivo
			End Get
			Set(ByVal value As Boolean)
				mAttivo = value
			End Set
		End Property
		Public Property TriggerVar As String
			Get
				Return mTriggerVar
			End Get
			Set(ByVal value As String)
				mTriggerVar = value
			End Set
		End Property
		Public Property Description As String
			Get
				Return mDescription
			End Get
			Set(ByVal value As String)
				mDescription = value
			End Set
		End Property
		<XmlIgnore()>
		Public Property Target As ISynchronizeInvoke
			Get
				Return mTarget
			End Get
			Set(ByVal value As ISynchronizeInvoke)
				mTarget = value
			End Set
		End Property
		<XmlIgnore()>
		Public Property Connessione As Connessione
			Get
				Return mParent
			End Get
			Set(ByVal value As Connessione)
				mParent = value
			End Set
		End Property
		''' <summary>
		''' Only an actual change notifies. Any state other than Connesso is pushed to every
		''' variable; becoming Connesso leaves each variable's own status untouched.
		''' </summary>
		<XmlIgnore()>
		Public Property Status As StatoEnum
			Get
				Return mStato
			End Get
			Set(ByVal value As StatoEnum)
				If value <> mStato Then
					mStato = value
					OnNotifyPropertyChanged("Status")
					If mStato <> StatoEnum.Connesso Then
						For Each v As Variabile In mVariabili
							v.Status = mStato
						Next
					End If
				End If
			End Set
		End Property
		Public Property BidirectionalUpdate As Boolean
			Get
				Return mBidirectionalUpdate
			End Get
			Set(ByVal value As Boolean)
				mBidirectionalUpdate = value
			End Set
		End Property
		Public Property BidirectionalUpdateInterval As Controlli.SyncTimer.Intervals
			Get
				Return mBidirectionalUpdateInterval
			End Get
			Set(ByVal value As Controlli.SyncTimer.Intervals)
				mBidirectionalUpdateInterval = value
			End Set
		End Property
		Public ReadOnly Property BidirectionalUpdateIntervalToString As String
			Get
				Return Controlli.SyncTimer.IntervalsToString(mBidirectionalUpdateInterval)
			End Get
		End Property
		Public Property FallingEdge As Boolean
			Get
				Return mFallingEdge
			End Get
			Set(ByVal value As Boolean)
				mFallingEdge = value
			End Set
		End Property
		Public Property OnChange As Boolean
			Get
				Return mOnChange
			End Get
			Set(ByVal value As Boolean)
				mOnChange = value
			End Set
		End Property
		Public ReadOnly Property Variabili As Variabili
			Get
				Return mVariabili
			End Get
		End Property
		''' <summary>
		''' -1 when the device has no connection, otherwise its position in the connection's device
		''' list (IndexOf gives -1 if absent).
		''' </summary>
		Public ReadOnly Property Index As Integer
			Get
				If mParent Is Nothing Then
					Return -1
				Else
					Return mParent.Dispositivi.IndexOf(Me)
				End If
			End Get
		End Property
		Public Property SamplingTime As Controlli.SyncTimer.Intervals
			Get
				Return mSamplingTime
			End Get
			Set(ByVal value As Controlli.SyncTimer.Intervals)
				mSamplingTime = value
			End Set
		End Property
		''' <summary>
		''' Reports the interval of whichever timer StartSyncTimer would use: the update interval
		''' when bidirectional, else the sampling time.
		''' </summary>
		Public ReadOnly Property SamplingUpdateTimeToString As String
			Get
				If mBidirectionalUpdate = True Then
					Return Controlli.SyncTimer.IntervalsToString(mBidirectionalUpdateInterval)
				Else
					Return Controlli.SyncTimer.IntervalsToString(mSamplingTime)
				End If
			End Get
		End Property
		#End Region
		#Region "costruttore"
		Public Sub New()
			MyBase.New
			' Goes through the setter, which acts only if Disconnesso differs from mStato's
			' default value.
			Status = StatoEnum.Disconnesso
		End Sub
		#End Region
		#Region "Override"
		Public Overrides Function ToString() As String
			Return mName
		End Function
		#End Region


		Friend Function testoLog(ByVal msg As String) As String
			' Needs mParent set; formatting is delegated to the connection, which receives this
			' device.
			Return Me.mParent.testoLog(Me, msg)
		End Function


		''' <summary>
		''' If the name is taken and ends in fewer than six digits, the number is incremented with
		''' the same zero padding. For example, "Temp07" gives "Temp08", and "Temp99" gives
		''' "Temp100". Otherwise "_1", "_2"… are appended, so "Pump" gives "Pump_1" and "A123456"
		''' gives "A123456_1". The loops end at the first name IsPresent rejects.
		''' </summary>
		Public Function GetUniqueVarName(name As String) As String
			If Me.IsPresent(name) = False Then Return name
			Dim expr As Regex = New Regex("\d+$")
			Dim match As Match = expr.Match(name)
			If match.Success And match.Length < 6 Then
				'il blocco finisce con un numero
				Dim base As String = name.Substring(0, name.Length - match.Length)
				Dim index As Integer = CInt(match.Value) + 1
				Dim format As String = New String("0"c, match.Length)
				Dim candidate As String
				While True
					candidate = base + index.ToString(format)
					If Me.IsPresent(candidate) = False Then
						Return candidate
					End If
					index += 1
				End While
			Else
			'il blocco non finisce con un numero
				Dim index As Integer = 1
				While True
					Dim candidate As String = name + "_" + CStr(index)
					If Me.IsPresent(candidate) = False Then
						Return candidate
					End If
					index += 1
				End While
			End If
		End Function

		Public Function DeepClone() As Dispositivo
			' Round trip through XmlSerializer, so only serialized members are copied. Target,
			' Connessione and Status are XmlIgnore, and the clone gets the constructor's status
			' and no parent.
			Dim stream As New MemoryStream
			Dim xs As New XmlSerializer(Me.GetType)
			xs.Serialize(stream, Me)
			stream.Position = 0
			Return DirectCast(xs.Deserialize(stream), Dispositivo)
		End Function

		#Region "Timer"
		Public Sub StartSyncTimer()
			' An inactive device never starts either timer.
			If mAttivo = False Then Exit Sub
			If mTarget IsNot Nothing Then
				' The synchronizing object is set only the first time a Target exists, so a later
				' change of Target does not reach the timers.
				If mSyncTimer.SynchronizingObject Is Nothing Then
					mSyncTimer.SynchronizingObject = mTarget
					mUpdateTimer.SynchronizingObject = mTarget
					mUpdateTimer.AutoReset = True
				End If
			End If
			' Bidirectional mode excludes sampling: after starting the update timer it returns
			' before any trigger or sampling setup.
			If mBidirectionalUpdate = True Then
				With mUpdateTimer
					' Checking Enabled makes repeated calls leave a running timer and its interval
					' alone.
					If .Enabled = False Then
						.Interval = CInt(mBidirectionalUpdateInterval) * 1000
						.Start()
					End If
				End With
				Return
			End If

			If mTriggerVar.IsEmptyOrWhiteSpace() Then
				mTriggerVariable = Nothing
			Else
				' Resolving the trigger goes through Connessione.Parent.Project, so the device
				' must already belong to a connection.
				mTriggerVariable = Connessione.Parent.Project.GetTriggerVariable(mTriggerVar)
			End If

			' A trigger name that resolves to nothing is cleared, so the device falls back to time
			' sampling and keeps the empty name afterwards. When a trigger is found, no timer
			' starts and sampling comes only from its VarChanged events.
			If mTriggerVariable Is Nothing Then
				mTriggerVar = String.Empty
				With mSyncTimer
					If .Enabled = False Then
						.Interval = mSamplingTime
						.Start()
					End If
				End With
			End If

		End Sub
		Public Sub StopSyncTimer()
			' Stops both timers and drops the trigger subscription; the synchronizing objects stay
			' assigned.
			mSyncTimer.Stop()
			mUpdateTimer.Stop()
			mTriggerVariable = Nothing
		End Sub
		Private Sub mSyncTimer_Elapsed(ByVal sender As System.Object, ByVal e As Controlli.ElapsedEventArgs) Handles mSyncTimer.Elapsed
			' Samples are inserted only when the device has more than one variable.
			If mVariabili.Count > 1 Then
				insertSample(e.SignalTime)
			End If
		End Sub
		Private Sub insertSample(ByVal timestamp As DateTime)
			' Static local shared by every call on this instance, from the timer or the trigger
			' handler. A call arriving while an insert is still running is dropped, not queued.
			Static semaforo As Boolean
			If semaforo = False Then
				semaforo = True
				Connessione.InsertSample(Me, timestamp)
				semaforo = False
			End If
		End Sub
		Private Sub mUpdateTimer_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles mUpdateTimer.Elapsed
			If mVariabili.Count = 0 Then Exit Sub

			' A separate flag from insertSample's, so a read in progress causes overlapping ticks
			' to be skipped.
			Static semaforo As Boolean

			If semaforo = False Then
				semaforo = True
				Dim dt As DataTable = mParent.GetFirstRow(Me)
				' A missing table skips this tick and releases the flag so the next tick can try
				' again.
				If dt Is Nothing Then
					semaforo = False
					Return
				End If
				' An empty table gets a first row inserted and is read again. If it is still
				' empty, the Rows(0) access below throws and the outer Catch logs it.
				If dt.Rows.Count = 0 Then
					mParent.InsertRow0(Me)
					dt = mParent.GetFirstRow(Me)
				End If
				Try
					For ColumnNumber As Integer = 0 To Me.mVariabili.Count - 1
						Dim var As Variabile = mVariabili(ColumnNumber)
						'Controllo del nome della variabile
						If var.Name <> dt.Columns(ColumnNumber).ColumnName Then
							Logger.WriteError(testoLog(TestiDatabase.ErroreNomeColonna.FormatWith(dt.Columns(ColumnNumber).ColumnName, var.Name)), True)
							Continue For
						End If
						'Controllo del dato nella cella è nulla
						If dt.Rows(0).IsNull(ColumnNumber) Then
							Continue For
						End If
						Dim msg As String = String.Empty
						' Every type branch follows one pattern. A column already of the target
						' type is cast directly; otherwise VB conversion is tried. If conversion
						' fails, UpdateDatabase is called on the variable, an error is logged, and
						' the column is skipped. A value is assigned only when the variable is
						' NonConnesso or the value differs, and only then is msg filled for
						' logging.
						Select Case var.TipoDati
							Case Data.DatabaseDataType.BOOLEAN
								Dim value As Boolean
								If dt.Columns(ColumnNumber).DataType Is GetType(Boolean) Then
									value = DirectCast(dt.Rows(0)(ColumnNumber), Boolean)
								Else
									Try
										value = CBool(dt.Rows(0)(ColumnNumber))
									Catch ex As Exception
										var.UpdateDatabase()
										Logger.WriteError(testoLog(TestiDatabase.ErroreTipoIncompatibile.FormatWith(var.Name)), True)
										Continue For
									End Try
								End If
								If var.NonConnesso OrElse Not Landador.Driver.DriverCommon.Equals(value, var.Value) Then
									var.Value = value
									msg = value.ToString()
								End If
							Case Data.DatabaseDataType.BYTE
								Dim value As Byte
								If dt.Columns(ColumnNumber).DataType Is GetType(Byte) Then
									value = DirectCast(dt.Rows(0)(ColumnNumber), Byte)
								Else
									Try
										value = CByte(dt.Rows(0)(ColumnNumber))
									Catch ex As Exception
										var.UpdateDatabase()
										Logger.WriteError(testoLog(TestiDatabase.ErroreTipoIncompatibile.FormatWith(var.Name)), True)
										Continue For
									End Try
								End If
								If var.NonConnesso OrElse Not Landador.Driver.DriverCommon.Equals(value, var.Value) Then
									var.Value = value
									msg = value.ToString()
								End If
							Case Data.DatabaseDataType.db_datetime
								Dim value As Date
								If dt.Columns(ColumnNumber).DataType Is GetType(Date) Then
									value = DirectCast(dt.Rows(0)(ColumnNumber), Date)
								Else
									Try
										value = CDate(dt.Rows(0)(ColumnNumber))
									Catch ex As Exception
										var.UpdateDatabase()
										Logger.WriteError(testoLog(TestiDatabase.ErroreTipoIncompatibile.FormatWith(var.Name)), True)
										Continue For
									End Try
								End If
								If var.NonConnesso OrElse Not Landador.Driver.DriverCommon.Equals(value, var.Value) Then
									var.Value = value
									msg = value.ToString()
								End If
							Case Data.DatabaseDataType.INT16
								Dim value As Int16
								If dt.Columns(ColumnNumber).DataType Is GetType(Int16) Then
									value = DirectCast(dt.Rows(0)(ColumnNumber), Int16)
								Else
									Try
										value = CShort(dt.Rows(0)(ColumnNumber))
									Catch ex As Exception
										var.UpdateDatabase()
										Logger.WriteError(testoLog(TestiDatabase.ErroreTipoIncompatibile.FormatWith(var.Name)), True)
										Continue For
									End Try
								End If
								If var.NonConnesso OrElse Not Landador.Driver.DriverCommon.Equals(value, var.Value) Then
									var.Value = value
									msg = value.ToString()
								End If
							Case Data.DatabaseDataType.INT32
								Dim value As Int32
								If dt.Columns(ColumnNumber).DataType Is GetType(Int32) Then
									value = DirectCast(dt.Rows(0)(ColumnNumber), Int32)
								Else
									Try
										value = CInt(dt.Rows(0)(ColumnNumber))
									Catch ex As Exception
										var.UpdateDatabase()
										Logger.WriteError(testoLog(TestiDatabase.ErroreTipoIncompatibile.FormatWith(var.Name)), True)
										Continue For
									End Try
								End If
								If var.NonConnesso OrElse Not Landador.Driver.DriverCommon.Equals(value, var.Value) Then
									var.Value = value
									msg = value.ToString()
								End If
							Case Data.DatabaseDataType.INT64
								Dim value As Int64
								If dt.Columns(ColumnNumber).DataType Is GetType(Int64) Then
									value = DirectCast(dt.Rows(0)(ColumnNumber), Int64)
								Else
									Try
										value = CLng(dt.Rows(0)(ColumnNumber))
									Catch ex As Exception
										var.UpdateDatabase()
										Logger.WriteError(testoLog(TestiDatabase.ErroreTipoIncompatibile.FormatWith(var.Name)), True)
										Continue For
									End Try
								End If
								If var.NonConnesso OrElse Not Landador.Driver.DriverCommon.Equals(value, var.Value) Then
									var.Value = value
									msg = value.ToString()
								End If
							Case Data.DatabaseDataType.SINGLE
								Dim value As Single
								If dt.Columns(ColumnNumber).DataType Is GetType(Single) Then
									value = DirectCast(dt.Rows(0)(ColumnNumber), Single)
								Else
									Try
										value = CSng(dt.Rows(0)(ColumnNumber))
									Catch ex As Exception
										var.UpdateDatabase()
										Logger.WriteError(testoLog(TestiDatabase.ErroreTipoIncompatibile.FormatWith(var.Name)), True)
										Continue For
									End Try
								End If
								If var.NonConnesso OrElse Not Landador.Driver.DriverCommon.Equals(value, var.Value) Then
									var.Value = value
									msg = value.ToString()
								End If
							Case Data.DatabaseDataType.DOUBLE
								Dim value As Double
								If dt.Columns(ColumnNumber).DataType Is GetType(Double) Then
									value = DirectCast(dt.Rows(0)(ColumnNumber), Double)
								Else
									Try
										value = CDbl(dt.Rows(0)(ColumnNumber))
									Catch ex As Exception
										var.UpdateDatabase()
										Logger.WriteError(testoLog(TestiDatabase.ErroreTipoIncompatibile.FormatWith(var.Name)), True)
										Continue For
									End Try
								End If
								If var.NonConnesso OrElse Not Landador.Driver.DriverCommon.Equals(value, var.Value) Then
									var.Value = value
									msg = value.ToString()
								End If
							Case Data.DatabaseDataType.STRING
								Dim value As String
								If dt.Columns(ColumnNumber).DataType Is GetType(String) Then
									' Surrounding double quotes are trimmed from string cells
									' before comparing, so "\"abc\"" is read as abc.
									value = DirectCast(dt.Rows(0)(ColumnNumber), String).Trim(""""c)
									' Logs the variable's value before any update below, not the
									' value just read.
									Landador.Utils.Debug.Write("Var: {0} - Valore: {1}".FormatWith(var.Name, var.Value.ToString()))
								Else
									Try
										value = CStr(dt.Rows(0)(ColumnNumber))
									Catch ex As Exception
										var.UpdateDatabase()
										Logger.WriteError(testoLog(TestiDatabase.ErroreTipoIncompatibile.FormatWith(var.Name)), True)
										Continue For
									End Try
								End If
								If var.NonConnesso OrElse Not Landador.Driver.DriverCommon.Equals(value, var.Value) Then
									var.Value = value
									msg = value
								End If
						End Select
						' Only assigned values are logged; a value whose text is empty or blank is
						' assigned but not logged.
						If msg.IsNotEmptyOrWhiteSpace() Then
							Logger.WriteInfo(testoLog(TestiDatabase.LetturaCampo.FormatWith(var.Name, msg)), True)
						End If
					Next
					Logger.WriteTrace(testoLog(TestiDatabase.LetturaDaDatabase), True)
				Catch ex As Exception
					Logger.WriteException(testoLog(ex.ToString()), True)
				End Try
				' Released after the Try, which catches exceptions from the column loop.
				semaforo = False
			End If
		End Sub

		#End Region

		Public Function getVariabiliMappabili() As List(Of Variabile)
			Dim list As New List(Of Variabile)
			' Copies every variable and then drops the one at index 0. With no variables, RemoveAt
			' throws ArgumentOutOfRangeException.
			list.AddRange(Me.Variabili)
			list.RemoveAt(0)
			Return list
		End Function

		Private Sub mTriggerVariable_VarChanged(ByVal sender As Object, ByVal e As EventArgs) Handles mTriggerVariable.VarChanged
			' Static per instance and never reset, so only the very first trigger event of this
			' device takes this branch, even across stop and restart.
			Static isFirstTime As Boolean = True
			Dim nowState As Boolean
			Dim nowStateString As String
			Try
				' Trigger values that cannot convert to Boolean count as False for edge detection.
				nowState = CBool(mTriggerVariable.Value)
			Catch ex As Exception
				nowState = False
			End Try
			nowStateString = CStr(mTriggerVariable.Value)
			If isFirstTime Then
				isFirstTime = False
				' The first event has no previous value to compare, so only OnChange mode samples
				' on it.
				If mOnChange = True Then
					insertSample(Now())
				End If
			Else
				' OnChange takes priority over FallingEdge; with neither set, a rising edge
				' samples. For example, with FallingEdge, True then False inserts one sample, and
				' False then True inserts none.
				If mOnChange = True Then
					If mLastTriggerStringValue <> nowStateString Then
						insertSample(Now())
					End If
				ElseIf mFallingEdge = True Then
					If mLastTriggerValue = True AndAlso nowState = False Then
						insertSample(Now())
					End If
				Else
					If mLastTriggerValue = False AndAlso nowState = True Then
						insertSample(Now())
					End If
				End If
			End If
			' The baseline is updated on every event, including the first and any that inserted
			' nothing.
			mLastTriggerValue = nowState
			mLastTriggerStringValue = nowStateString
		End Sub

	End Class
End Namespace
