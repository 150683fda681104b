' Manages one configured database connection: its provider type and connection string, a retry
' interval, and the devices whose variables are written to one table per device. The DataLayer is
' built on first use, and the StateChange events of its DbConnection are turned into StatoEnum
' values that are copied down to every device. When the driver is running, failures restart a
' retry timer. Connetti opens the database, creates missing tables and starts the device sync
' timers, after which devices write rows through InsertSample, InsertRow0 and UpdateFirstRow.
' Every use of the shared DataLayer command happens under mSyncLock, and status changes are raised
' through StatusChanged, marshalled onto Target when one is set.
Imports Landador.Data.Layer
Imports System.ComponentModel
Imports Landador.Utility.Service
Imports System.IO
Imports System.Xml.Serialization
Imports System.Data.Common
Imports Landador.McLog
Imports System.Timers
Imports Landador.Mapping
Imports Landador.Extensions

Namespace Database.Driver

  ''' <summary>
  ''' XmlSerializer uses this type name, both when the configuration is saved and in DeepClone.
  ''' </summary>
  <XmlType("DatabaseConnessione")> _
  Public Class Connessione

    ''' <summary>
    ''' A new instance starts Disconnesso. The Status setter runs here too, but the device
    ''' collection is still empty and nothing has subscribed yet.
    ''' </summary>
    Public Sub New()
      Status = StatoEnum.Disconnesso
    End Sub

#Region "Properties"
    Private ReadOnly Property LandadorApplication() As IDatabaseApplication
      Get
        Return modMain.LandadorApplication
      End Get
    End Property

    Public ReadOnly Property Logger() As Log
      Get
        Return LandadorApplication.Logger
      End Get
    End Property

    Public Event StatusChanged As EventHandler
    ''' <summary>
    ''' StatusChangedEvent is the hidden delegate field VB generates for the event. When both a
    ''' Target and at least one handler exist, the handlers are queued asynchronously on the
    ''' Target's thread. Otherwise they run synchronously on the thread that changed Status.
    ''' </summary>
    Protected Sub OnStatusChanged()
      Dim oArgs As EventArgs = EventArgs.Empty

      If mTarget Is Nothing OrElse StatusChangedEvent Is Nothing Then
        RaiseEvent StatusChanged(Me, oArgs)
        Return
      End If

      mTarget.BeginInvoke(StatusChangedEvent, New Object() {Me, oArgs})
    End Sub

    Private mName As String
    Public Property Name As String
      Get
        Return mName
      End Get
      Set(ByVal value As String)
        If mParent IsNot Nothing Then
          'ha un parent quindi bisogna controllare cmq che sia univoco...lo fa set name
          mName = value
          Return
        End If

        mName = value
      End Set
    End Property

    Private mEnabled As Boolean = True
    Public Property Enabled As Boolean
      Get
        Return mEnabled
      End Get
      Set(ByVal value As Boolean)
        mEnabled = value
      End Set
    End Property

    ''' <summary>
    ''' Number of seconds to wait before a reconnection attempt. It is multiplied by 1000 for the
    ''' timer interval, so 30 gives 30000 ms. System.Timers.Timer rejects an interval of zero or
    ''' less, so the value must be positive.
    ''' </summary>
    Private mWatchTime As Integer = 30
    Public Property WatchTime As Integer
      Get
        Return mWatchTime
      End Get
      Set(ByVal value As Integer)
        mWatchTime = value
      End Set
    End Property

    Private mDescription As String
    Public Property Description As String
      Get
        Return mDescription
      End Get
      Set(ByVal value As String)
        mDescription = value
      End Set
    End Property

#Region "Stato"
    Private mTarget As ISynchronizeInvoke
    <XmlIgnore()> _
    Public Property Target() As ISynchronizeInvoke
      Get
        Return mTarget
      End Get
      Set(ByVal value As ISynchronizeInvoke)
        mTarget = value
      End Set
    End Property


    Protected mStato As StatoEnum
    <XmlIgnore()> _
    Public Property Status() As StatoEnum
      Get
        Return mStato
      End Get
      Friend Set(ByVal value As StatoEnum)
        ' The connection state is copied down to every device: Disconnesso and Connesso pass
        ' through unchanged, Errore becomes Indefinito, and any other value leaves the devices as
        ' they are. The event is raised on every assignment, even when the value has not changed.
        Select Case value
          Case StatoEnum.Disconnesso
            For Each disp In Dispositivi
              disp.Status = StatoEnum.Disconnesso
            Next
          Case StatoEnum.Errore
            For Each disp In Dispositivi
              disp.Status = StatoEnum.Indefinito
            Next
          Case StatoEnum.Connesso
            For Each disp In Dispositivi
              disp.Status = StatoEnum.Connesso
            Next
        End Select
        mStato = value
        OnStatusChanged()
      End Set
    End Property
#End Region

#End Region

#Region "Gestione dispositivi"

    Private mParent As Connessioni = Nothing
    <XmlIgnore()> _
    Public Property Parent() As Connessioni
      Get
        Return mParent
      End Get
      Set(ByVal value As Connessioni)
        mParent = value
      End Set
    End Property

    ''' <summary>
    ''' The collection is given this instance as its owner.
    ''' </summary>
    Private ReadOnly mDispositivi As New Dispositivi(Me)
    Public ReadOnly Property Dispositivi() As Dispositivi
      Get
        Return mDispositivi
      End Get
    End Property

    <XmlIgnore()> _
    Public ReadOnly Property Variabili As List(Of Variabile)
      Get
        ' A new flat list is built on every call, with variables in device order and then in each
        ' device's own order. Adding to it does not change any device.
        Dim oVars As New List(Of Variabile)
        For Each disp As Dispositivo In mDispositivi
          oVars.AddRange(disp.Variabili)
        Next
        Return oVars
      End Get
    End Property

    ''' <summary>
    ''' Compares names with the VB = operator and stops at the first match.
    ''' </summary>
    Public Function IsPresent(ByVal name As String) As Boolean
      For Each disp As Dispositivo In Me.Dispositivi
        If disp.Name = name Then Return True
      Next
      Return False
    End Function

    ''' <summary>
    ''' Returns the first device with this name, or Nothing when there is none.
    ''' </summary>
    Public Function GetDispositivo(ByVal name As String) As Dispositivo
      For Each disp As Dispositivo In mDispositivi
        If disp.Name = name Then Return disp
      Next
      Return Nothing
    End Function

    ''' <summary>
    ''' Deep clona usando la serializzazione
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function DeepClone() As Connessione
      ' Only members that XmlSerializer can round-trip are copied. Target, Status, Parent and
      ' Variabili carry XmlIgnore, so the clone has no parent or target and starts Disconnesso
      ' from its constructor.
      Dim oStream As New MemoryStream
      Dim ser As New XmlSerializer(Me.GetType)
      ser.Serialize(oStream, Me)
      ' The stream must be rewound to the start, otherwise Deserialize would read from the end of
      ' the written data.
      oStream.Position = 0
      Return CType(ser.Deserialize(oStream), Connessione)
    End Function

#End Region

#Region "DAtabase e connessione"

    Private mTipoConnessione As DatabaseTypes
    Public Property TipoConnessione() As DatabaseTypes
      Get
        Return mTipoConnessione
      End Get
      Set(ByVal value As DatabaseTypes)
        mTipoConnessione = value
      End Set
    End Property

    Private mStringaConnessione As String
    Public Property StringaConnessione() As String
      Get
        Return mStringaConnessione
      End Get
      Set(ByVal value As String)
        mStringaConnessione = value
      End Set
    End Property

    ''' <summary>
    ''' The DataLayer is declared WithEvents so that its DatabaseError event is handled by
    ''' mDataLayer_DatabaseError.
    ''' </summary>
    Dim WithEvents mDataLayer As DataLayer

    Private WithEvents mConn As DbConnection

    ''' <summary>
    ''' One-shot reconnection timer. Its Elapsed handler stops it first, then reconnects.
    ''' </summary>
    Private WithEvents tmrErrore As New System.Timers.Timer

    ''' <summary>
    ''' Guards every use of the shared DataLayer. A command is prepared by setting Sql and
    ''' CommandType and then executed, so two threads working at the same time could mix their
    ''' statements.
    ''' </summary>
    Private ReadOnly mSyncLock As New Object

#Region " IDisposable Support "
    Private Sub disposeDataLayer()
      ' The Static flag blocks re-entry while Close and Dispose run, since closing can raise
      ' StateChange. It is cleared at the end so that a DataLayer created later can be disposed as
      ' well.
      Static mDisposed As Boolean 'to detect redundant calls

      If mDataLayer Is Nothing OrElse mDisposed Then Return

      mDisposed = True

      If mDataLayer.Connected Then mDataLayer.Close()

      mDataLayer.Dispose()
      mDataLayer = Nothing
      mDisposed = False
    End Sub
#End Region

    Public ReadOnly Property DataLayer As DataLayer
      Get
        ' The DataLayer is created lazily from the current TipoConnessione and StringaConnessione.
        ' Changing those properties has no effect until disposeDataLayer, called through
        ' Disconnetti, clears the instance.
        If mDataLayer Is Nothing Then
          Select Case mTipoConnessione
            Case DatabaseTypes.Access
              mDataLayer = DataLayerFactory.GetInstance(Landador.Data.Layer.DatabaseTypes.Access, mStringaConnessione, False)
            Case DatabaseTypes.MsSql
              mDataLayer = DataLayerFactory.GetInstance(Landador.Data.Layer.DatabaseTypes.MsSql, mStringaConnessione, False)
            Case DatabaseTypes.MySql
              mDataLayer = DataLayerFactory.GetInstance(Landador.Data.Layer.DatabaseTypes.MySql, mStringaConnessione, False)
            Case DatabaseTypes.SQLite
              mDataLayer = DataLayerFactory.GetInstance(Landador.Data.Layer.DatabaseTypes.SQLite, mStringaConnessione, False)
            Case DatabaseTypes.TextFile
              mDataLayer = DataLayerFactory.GetInstance(Landador.Data.Layer.DatabaseTypes.TextFile, mStringaConnessione, False)
            Case DatabaseTypes.PostgreSQL
              mDataLayer = DataLayerFactory.GetInstance(Landador.Data.Layer.DatabaseTypes.PostgreSQL, mStringaConnessione, False)
          End Select
          ' mConn is declared WithEvents, so this assignment hooks StateChange to mConn_StateChange.
          mConn = mDataLayer.Connection
          mDataLayer.ReRaiseException = True
        End If
        Return mDataLayer
      End Get
    End Property

    Private Sub tmrErroreElapsed(ByVal source As System.Object, ByVal e As System.Timers.ElapsedEventArgs) Handles tmrErrore.Elapsed
      ' Timers.Timer repeats by default, so it is stopped first. This keeps a slow reconnection
      ' from overlapping the next tick.
      tmrErrore.Stop()
      Status = StatoEnum.Connesso 'pensa a disconnetti a rilanciare qui un evento di connesso e quindi triggrare a verde
      Connetti()
    End Sub

    Private Sub mConn_StateChange(ByVal sender As Object, ByVal e As System.Data.StateChangeEventArgs) Handles mConn.StateChange
      ' Every transition is traced before it is mapped to a status.
      Logger.WriteTrace(testoLog(Global.Landador.Risorse.TestiDatabase.StatoConnessione.FormatWith(e.CurrentState)), True)

      Select Case e.CurrentState
        Case ConnectionState.Closed
          ' A Closed state while the driver is running counts as an unexpected drop: the status
          ' becomes Errore and a reconnection is scheduled after WatchTime. When the driver is not
          ' running, it counts as a normal disconnection.
          If LandadorApplication.DriverAvviato Then
            Status = StatoEnum.Errore
            'tenta connessione fra x secondi
            tmrErrore.Interval = WatchTime * 1000
            tmrErrore.Start()
          Else
            Status = StatoEnum.Disconnesso
          End If
        Case ConnectionState.Open
          Status = StatoEnum.Connesso
        Case ConnectionState.Broken
          ' Disconnetti stops the device timers and disposes the DataLayer, so the retry through
          ' Connetti builds a new one. Status is set to Errore after Disconnetti, which overrides
          ' the Disconnesso it leaves behind.
          Disconnetti()
          Logger.WriteError(testoLog("Connection broken"), True)
          Status = StatoEnum.Errore
          If LandadorApplication.DriverAvviato Then
            'tenta connessione fra x secondi
            tmrErrore.Interval = WatchTime * 1000
            tmrErrore.Start()
          End If
      End Select
    End Sub

    Private Sub initTimers()
      ' Once set, the SynchronizingObject makes Elapsed run on the Target's thread; with no
      ' Target, Elapsed runs on a thread-pool thread. It is set only while still unassigned, so a
      ' Target changed later is not applied to the timer.
      If tmrErrore.SynchronizingObject Is Nothing Then tmrErrore.SynchronizingObject = mTarget
    End Sub

    ''' <summary>
    ''' Does nothing when the connection is disabled. Otherwise it opens the database, then creates
    ''' the table and starts the sync timer for each active device.
    ''' </summary>
    Public Sub Connetti()
      If Not mEnabled Then Return
      Logger.WriteInfo(testoLog(Global.Landador.Risorse.TestiCommon.Connetti.FormatWith(mName)), True)
      initTimers()

      'Sub for opening the Data Base when the project is started
      If Not DataLayer.Connected Then
        Try
          DataLayer.Open()
        Catch ex As Exception
          Status = StatoEnum.Errore
          ' It returns without creating tables or starting device timers; while the driver runs
          ' the attempt is repeated after WatchTime (not every provider reports a Closed state).
          If LandadorApplication.DriverAvviato Then
            tmrErrore.Interval = WatchTime * 1000
            tmrErrore.Start()
          End If
          Exit Sub
        End Try
      Else
        ' The connection is already open, so no real StateChange will occur. A synthetic Open
        ' transition is fed to the handler to set the status to Connesso.
        mConn_StateChange(Nothing, New StateChangeEventArgs(ConnectionState.Open, ConnectionState.Open))
      End If
      Try
        'Parte il Sincronizzatore delle variabili
        For Each disp As Dispositivo In mDispositivi
          If disp.Attivo Then
            CreateTable(disp)
            disp.StartSyncTimer()
          End If
        Next

      Catch ex As Exception
        Logger.WriteException(testoLog(ex.ToString), True)
        Status = StatoEnum.Errore
      End Try
    End Sub

    Public Sub Disconnetti()
      ' A disabled connection holds no open resources, so only its status is reset.
      If Not mEnabled Then
        Status = StatoEnum.Disconnesso
        Return
      End If

      SyncLock mSyncLock
        For Each disp In mDispositivi
          disp.StopSyncTimer()
        Next
        ' mStato is written directly so that no event is raised while the lock is held. The event
        ' and the update of the devices happen once, through Status, after the lock is released.
        mStato = StatoEnum.Disconnesso
        tmrErrore.Stop()
        disposeDataLayer()
      End SyncLock
      Status = StatoEnum.Disconnesso
      Logger.WriteInfo(testoLog(Global.Landador.Risorse.TestiComuni.disconnesso), True)
    End Sub

    ''' <summary>
    ''' Returns the name unchanged if it is free. Otherwise it increments a trailing number of at
    ''' most five digits, keeping its zero padding, or it appends _1, _2 and so on. For example,
    ''' Pump07 is tried as Pump08, Pump09 and so on, and Pump becomes Pump_1. The five-digit limit
    ''' keeps CInt within Integer range.
    ''' </summary>
    Public Function GetUniqueDispName(ByVal name As String) As String
      If Me.IsPresent(name) = False Then Return name
      Dim Rx As New Text.RegularExpressions.Regex("\d+$")
      Dim oMatch As Text.RegularExpressions.Match = Rx.Match(name)
      If oMatch.Success And oMatch.Length < 6 Then
        Dim base As String = name.Substring(0, name.Length - oMatch.Length)
        Dim number As Integer = CInt(oMatch.Value) + 1
        ' A mask of as many zeros as the matched digits keeps the width. With 007, the result is
        ' 008, not 8.
        Dim mask As New String("0"c, oMatch.Length)
        While True
          If IsPresent(base & number.ToString(mask)) = False Then
            Return base & number.ToString(mask)
          End If
          number += 1
        End While
      Else
        Dim counter As Integer = 1
        While True
          If IsPresent(name & "_" & counter) = False Then
            Return name & "_" & counter
          End If
          counter += 1
        End While
      End If

    End Function
#End Region

    ''' <summary>
    ''' Bytes are logged either as ASCII text or as dash-separated hex. For example, bytes 41 and 42
    ''' give AB or 41-42.
    ''' </summary>
    Private Sub dataLog(ByVal bytes() As Byte, ByVal send As Boolean, isASCII As Boolean)
      Dim str As String
      If isASCII Then
        str = System.Text.Encoding.ASCII.GetString(bytes)
      Else
        str = BitConverter.ToString(bytes)
      End If
      dataLog(str, send)
    End Sub

    Private Sub dataLog(ByVal str As String, ByVal send As Boolean)
      Dim testo As String
      ' The prefix shows the direction: => for sent data and <= for received data.
      If send Then
        testo = "=> "
      Else
        testo = "<= "
      End If
      Logger.WriteDati(testoLog(testo & str), True)
    End Sub


    ''' <summary>
    ''' The message is prefixed with the connection name, plus the device name when a device is
    ''' given.
    ''' </summary>
    Friend Function testoLog(ByVal disp As Dispositivo, ByVal msg As String) As String
      If disp Is Nothing Then Return Global.Landador.Risorse.TestiDatabase.ConnessioneLog.FormatWith(mName, msg)
      Return Global.Landador.Risorse.TestiDatabase.ConnessioneDispositivo.FormatWith(mName, disp.Name, msg)
    End Function

    Private Function testoLog(ByVal msg As String) As String
      Return testoLog(Nothing, msg)
    End Function

#Region " Scritture database"


    Private Sub mDataLayer_DatabaseError(sender As Object, e As DatabaseErrorEventArgs) Handles mDataLayer.DatabaseError
      Logger.WriteError(testoLog(e.ErrorText), True)
    End Sub

    ''' <summary>
    ''' Writes one timestamped row for a device. It only runs while the driver is running, the
    ''' connection and the device are enabled, and the project's database licence check passes.
    ''' </summary>
    Public Sub InsertSample(ByVal dispositivo As Dispositivo, ByVal timestamp As DateTime)

      If Not LandadorApplication.DriverAvviato OrElse Not Enabled OrElse Not dispositivo.Attivo _
         OrElse Not mParent.Project.IsLicenzaDatabaseOK Then Return

      'metodo valido solo se driver avviato
      If DataLayer.DatabaseType = Landador.Data.Layer.DatabaseTypes.TextFile Then CreateTable(dispositivo)

      ' A text-file database gets its table checked on every sample; CreateTable returns at once
      ' if the table exists.
      Dim sqlInsert As String = "INSERT INTO [{0}] VALUES ({1})"
      Dim valuesList As String = String.Empty

      'inserisci timestamp
      valuesList &= DataLayer.DateTimeMsToString(timestamp) & DataLayer.FieldsSeparator

      Try
        ' Index 0 is skipped because the first column already holds the timestamp. With separator
        ' S, a device whose variables 1 and 2 hold 5 and a non-Good value gives T S 5 S NULL.
        For i As Integer = 1 To dispositivo.Variabili.Count - 1
          Dim var As Variabile = dispositivo.Variabili.Item(i)
          Dim proj As DatabaseProject = Parent.Project 'ottimizzo oggetti  mParent.Project è un (mc as Project)

          If proj.DictionaryVars.ContainsKey(var) Then
            Dim sqlValue As String = "NULL"
            ' Only a Good mapping writes the value; any other quality stores NULL.
            If proj.DictionaryVars.Item(var).Map1.GetQuality() = Quality.Good Then sqlValue = getSqlStringValue(var, var.Value)
            valuesList &= sqlValue
          Else
            valuesList &= "NULL"
          End If
          proj = Nothing
          valuesList &= DataLayer.FieldsSeparator
        Next
        ' Every value is followed by a separator, so the trailing one is removed here.
        valuesList = valuesList.RemoveRight(DataLayer.FieldsSeparator.Length)
      Catch ex As Exception
        Status = StatoEnum.Errore
        Logger.WriteException(testoLog(dispositivo, ex.ToString), True)
        Exit Sub
      End Try

      Dim DL As DataLayer
      ' Opening and executing take the lock separately. Between them, another thread may use the
      ' DataLayer, so the command is set and executed inside a single lock.
      SyncLock mSyncLock
        DL = DataLayer
        If Not DL.Connected Then DL.Open()
      End SyncLock

      Dim sql As String = sqlInsert.FormatWith(dispositivo.Name, valuesList)
      Try
        Dim err As Boolean
        SyncLock mSyncLock
          DL.Sql = DL.ReplaceDelimiters(sql)
          DL.CommandType = CommandType.Text
          DL.ExecuteNonQuery()
          err = DL.IsError
        End SyncLock

        If err Then
          Status = StatoEnum.Errore
          Logger.WriteError(testoLog(dispositivo, DL.LastError), True)
        Else
          'Updata il timestamp del dispositivo
          dispositivo.Variabili.GetFromName(Variabile.TimestampName).Value = timestamp
          ' The G format has no milliseconds, so fff is appended after a dot.
          Logger.WriteTrace(testoLog(dispositivo, Global.Landador.Risorse.TestiDatabase.InseritoCampione.FormatWith(timestamp.ToString("G") & "." & timestamp.ToString("fff"))), True)
        End If
      Catch ex As Exception
        Status = StatoEnum.Errore
        Logger.WriteException(testoLog(dispositivo, ex.ToString), True)
      End Try
      DL = Nothing

    End Sub

    Private Function getSqlStringValue(ByVal var As Variabile, ByVal value As Object) As String
      Return getSqlStringValue(value, var.Length)
    End Function

    ''' <summary>
    ''' Turns a value into an SQL literal. Booleans become 1 or 0. Floating-point numbers use the
    ''' invariant culture, so the decimal separator is always a dot. Strings are cut to length, any
    ''' delimiter inside them is doubled, and the result is wrapped in the delimiter. With a
    ''' single-quote delimiter, O'Neil becomes 'O''Neil'.
    ''' </summary>
    Public Function getSqlStringValue(ByVal value As Object, ByVal length As Integer) As String
      Dim obType As Type = value.GetType

      Dim strval As String
      Select Case obType
        Case GetType(Boolean)
          strval = If(DirectCast(value, Boolean), "1", "0")
        Case GetType(Byte)
          strval = DirectCast(value, Byte).ToString
        Case GetType(Short)
          strval = DirectCast(value, Short).ToString
        Case GetType(Integer)
          strval = DirectCast(value, Integer).ToString
        Case GetType(Long)
          strval = DirectCast(value, Long).ToString
        Case GetType(Single)
          strval = DirectCast(value, Single).ToString(System.Globalization.CultureInfo.InvariantCulture)
        Case GetType(Double)
          strval = DirectCast(value, Double).ToString(System.Globalization.CultureInfo.InvariantCulture)
        Case GetType(Date)
          strval = DataLayer.DateTimeToString(DirectCast(value, Date))
        Case GetType(String)
          strval = value.ToString
          If strval.Length > length Then strval = strval.Substring(0, length)
          If Not String.IsNullOrEmpty(mDataLayer.StringDelimiter) Then
            strval = strval.Replace(mDataLayer.StringDelimiter, mDataLayer.StringDelimiter & mDataLayer.StringDelimiter)
          End If
          strval = mDataLayer.StringDelimiter & strval & mDataLayer.StringDelimiter
        Case Else
          strval = value.ToString
      End Select
      Return strval
    End Function

    ''' <summary>
    ''' Writes the first row of a device table from the current variable values. There is no check
    ''' that the driver is running. With BidirectionalUpdate, the first column is the ID column and
    ''' gets 1, which is the row that UpdateFirstRow updates.
    ''' </summary>
    Public Sub InsertRow0(ByVal dispositivo As Dispositivo)
      If Not mParent.Project.IsLicenzaDatabaseOK Then Return

      Dim sqlInsert As String = "INSERT INTO [{0}] VALUES ({1})"
      Dim valuesList As String = String.Empty

      Try
        For i As Integer = 0 To dispositivo.Variabili.Count - 1
          Dim var As Variabile = dispositivo.Variabili.Item(i)

          If dispositivo.BidirectionalUpdate AndAlso i = 0 Then
            valuesList &= "1"
          Else
            Dim proj As DatabaseProject = Parent.Project 'ottimizzo oggetti  mParent.Project è un (mc as Project)
            If proj.DictionaryVars.ContainsKey(var) Then
              Dim sqlValue As String = "NULL"
              If proj.DictionaryVars.Item(var).Map1.GetQuality() = Quality.Good Then sqlValue = getSqlStringValue(var, var.Value)
              valuesList &= sqlValue
            Else
              valuesList &= "NULL"
            End If
            proj = Nothing
          End If
          valuesList &= DataLayer.FieldsSeparator
        Next
        valuesList = valuesList.RemoveRight(DataLayer.FieldsSeparator.Length)
      Catch ex As Exception
        Status = StatoEnum.Errore
        Logger.WriteException(testoLog(dispositivo, ex.ToString), True)
        Exit Sub
      End Try

      Dim sql As String = sqlInsert.FormatWith(dispositivo.Name, valuesList)

      ' Here the open, the command setup and the execute all run under one lock.
      SyncLock mSyncLock
        Dim DL As DataLayer = DataLayer
        If Not DL.Connected Then DL.Open()
        DL.Sql = DL.ReplaceDelimiters(sql)
        DL.CommandType = CommandType.Text
        Try
          DL.ExecuteNonQuery()
          If DL.IsError Then
            Status = StatoEnum.Errore
            Logger.WriteError(testoLog(dispositivo, DL.LastError), True)
          Else
            Logger.WriteTrace(testoLog(dispositivo, Global.Landador.Risorse.TestiDatabase.AggiuntaRiga), True)
          End If
        Catch ex As Exception
          Status = StatoEnum.Errore
          Logger.WriteException(testoLog(dispositivo, ex.ToString), True)
        End Try
        DL = Nothing
      End SyncLock

    End Sub

    Public Function GetFirstRow(ByVal dispositivo As Dispositivo) As DataTable
      ' Reading the DataLayer property here creates the instance if needed, so mDataLayer below is
      ' already assigned. On failure, the method logs the error and returns Nothing.
      Dim sql As String = DataLayer.GetFirstRow().FormatWith(dispositivo.Name)
      Dim table As DataTable = Nothing

      SyncLock mSyncLock
        Dim DL As DataLayer = mDataLayer
        If Not DL.Connected Then DL.Open()
        DL.Sql = DL.ReplaceDelimiters(sql)
        DL.CommandType = CommandType.Text
        Try
          table = DL.ExecuteDataTable()
        Catch ex As Exception
          Logger.WriteException(testoLog(dispositivo, ex.Message), True)
        End Try
        DL = Nothing
      End SyncLock
      Return table
    End Function

    Public Sub UpdateFirstRow(ByVal dispositivo As Dispositivo, ByVal [var] As Variabile)
      'metodo valido solo se driver avviato
      If Not LandadorApplication.DriverAvviato OrElse Not Enabled OrElse Not dispositivo.Attivo Then Return

      Dim listval As String
      Dim datatable As DataTable
      'controlla che esista almeno un record
      SyncLock mSyncLock
        datatable = GetFirstRow(dispositivo)
        If datatable Is Nothing Then Exit Sub
        If datatable.Rows.Count = 0 Then
          'se non esiste alcun record inserici timestamp e id 
          InsertRow0(dispositivo)
          Exit Sub
        End If
      End SyncLock


      'prepara le stringhe da inserire
      listval = getSqlStringValue([var], [var].Value)


      Dim sqlUpdate As String
      ' The statement syntax depends on the provider. For example, with SQLite, a variable Speed
      ' equal to 12 on device Line1 gives UPDATE [Line1] SET [Speed] = 12 WHERE [ID]=1;;
      Select Case mTipoConnessione
        Case DatabaseTypes.TextFile
          sqlUpdate = "UPDATE {1} SET {0} = {2}"
        Case DatabaseTypes.SQLite
          sqlUpdate = "UPDATE [{1}] SET [{0}] = {2} WHERE [ID]=1;;"
        Case DatabaseTypes.MySql
          sqlUpdate = "UPDATE `{1}` SET `{0}` = {2} WHERE [ID]=1;"
        Case DatabaseTypes.Access
          sqlUpdate = "UPDATE [{1}] SET [{0}] = {2} WHERE [ID]=1;"
        Case DatabaseTypes.PostgreSQL
          sqlUpdate = "UPDATE [{1}] SET [{0}] = {2} WHERE [ID]=1;"
        Case Else
          sqlUpdate = "UPDATE [{1}] SET [{0}] = {2} WHERE [ID]=1;"
      End Select

      Dim sql As String = sqlUpdate.FormatWith([var].Name, dispositivo.Name, listval)

      SyncLock mSyncLock
        Dim DL As DataLayer = DataLayer
        If Not DL.Connected Then DL.Open()
        DL.Sql = DL.ReplaceDelimiters(sql)
        DL.CommandType = CommandType.Text
        Try
          DL.ExecuteNonQuery()
          Logger.WriteInfo(testoLog(dispositivo, Global.Landador.Risorse.TestiDatabase.ScritturaCampo.FormatWith([var].Name, listval)), True)
        Catch ex As Exception
          Logger.WriteException(testoLog(dispositivo, ex.Message), True)
        End Try
        DL = Nothing
      End SyncLock

    End Sub
#End Region

#Region " Creazione e verifica tabelle "
    ''' <summary>
    ''' Existing table names are compared in upper case. mDataLayer is used directly, so the
    ''' DataLayer must already have been created, as Connetti and InsertSample do first.
    ''' </summary>
    Public Sub CreateTable(ByVal dispositivo As Dispositivo)
      If TableExist(dispositivo.Name.ToUpper) Then Return

      Dim sqlCreate As String

      Dim skipVar As Integer = 1

      Dim datatype As String
      ' In bidirectional mode, the first column is an integer ID, with a primary key except on
      ' text files. Otherwise it is a datetime Timestamp. Variable 0 stands for that column, which
      ' is why the variable columns start at skipVar.
      If dispositivo.BidirectionalUpdate Then
        datatype = mDataLayer.GetSqlDatatype(Landador.Data.DatabaseDataType.INT32, 0)
        If mTipoConnessione = DatabaseTypes.TextFile Then
          sqlCreate = "CREATE TABLE [{0}] ([ID] <TIPO> NOT NULL{1})"
        Else
          ' Other databases also get a primary key constraint on ID.
          sqlCreate = "CREATE TABLE [{0}] ([ID] <TIPO> NOT NULL{1}, CONSTRAINT [{0}_ID_KEY] PRIMARY KEY ([ID]))"
        End If
      Else
        datatype = mDataLayer.GetSqlDatatype(Landador.Data.DatabaseDataType.db_datetime, 0)
        sqlCreate = "CREATE TABLE [{0}] ([Timestamp] <TIPO> NOT NULL{1})"
      End If
      sqlCreate = sqlCreate.Replace("<TIPO>", datatype)

      ' A device with no variables beyond the first gets no table.
      If dispositivo.Variabili.Count <= skipVar Then Return


      Dim values As String = String.Empty
      ' Each remaining variable becomes a nullable column of the provider type matching its
      ' TipoDati and Length. For example, device Tank with a variable Level gives CREATE TABLE
      ' [Tank] ([Timestamp] type NOT NULL, [Level] type NULL).
      For i As Integer = skipVar To dispositivo.Variabili.Count - 1
        Dim var As Variabile = dispositivo.Variabili(i)
        datatype = mDataLayer.GetSqlDatatype(CType(var.TipoDati, Landador.Data.DatabaseDataType), var.Length)
        If i = 0 Then
          values &= ", [{0}] {1} NULL".FormatWith(var.Name, datatype)
        Else
          values &= ", [{0}] {1} NULL".FormatWith(var.Name, datatype)
        End If
      Next
      Dim sql As String = sqlCreate.FormatWith(dispositivo.Name, values)

      SyncLock mSyncLock
        Dim dl As DataLayer = mDataLayer
        If Not dl.Connected Then dl.Open()
        dl.Sql = dl.ReplaceDelimiters(sql)
        dl.CommandType = CommandType.Text
        Try
          dl.ExecuteNonQuery()
          If dl.IsError Then
            Status = StatoEnum.Errore
            Logger.WriteError(testoLog(dispositivo, dl.LastError), True)
          Else
            Logger.WriteTrace(testoLog(dispositivo, Global.Landador.Risorse.TestiDatabase.CreataTabella.FormatWith(dispositivo.Name)), True)
          End If
        Catch ex As Exception
          Status = StatoEnum.Errore
          Logger.WriteError(testoLog(dispositivo, ex.Message), True)
        End Try
        dl = Nothing
      End SyncLock
    End Sub

    ''' <summary>
    ''' The name must be passed in upper case, because the table list it is compared with is
    ''' upper-cased.
    ''' </summary>
    Public Function TableExist(ByVal name As String) As Boolean
      For Each table As String In getTablesUpper()
        If table = name Then Return True
      Next
      Return False
    End Function

    Private Function getTablesUpper() As List(Of String)
      ' The list from GetTables is upper-cased in place and then returned.
      Dim Tables As List(Of String) = mDataLayer.GetTables(False)
      For i As Integer = 0 To Tables.Count - 1
        Tables(i) = Tables(i).ToUpper
      Next
      Return Tables
    End Function
#End Region

  End Class
End Namespace
