Imports System.Data.Common
Imports System.Globalization

Namespace Data.Layer

  ''' <summary>
  ''' Each member corresponds to exactly one concrete DataLayer class that
  ''' DataLayerFactory.GetInstance builds.
  ''' </summary>
  Public Enum DatabaseTypes
    Access
    MsSql
    MySql
    SQLite
    TextFile
    PostgreSQL
  End Enum

  ''' <summary>
  ''' Handlers receive only the exception message. The exception object itself is not passed on.
  ''' </summary>
  Public Class DatabaseErrorEventArgs
    Inherits EventArgs

    Private ReadOnly mErrorText As String

    Public Sub New(ByVal errorText As String)
      mErrorText = errorText
    End Sub

    Public ReadOnly Property ErrorText As String
      Get
        Return mErrorText
      End Get
    End Property
  End Class

  Public NotInheritable Class DataLayerFactory
    ''' <summary>
    ''' The private constructor means the factory is used only through its shared GetInstance.
    ''' </summary>
    Private Sub New()
    End Sub

    ''' <summary>
    ''' Crea il DataLayer del tipo di database; la connessione si apre con Open.
    ''' </summary>
    Public Shared Function GetInstance(ByVal type As DatabaseTypes, ByVal connectionString As String, ByVal reRaiseException As Boolean) As DataLayer
      Dim dl As DataLayer
      Select Case type
        Case DatabaseTypes.Access
          dl = New AccessDataLayer(connectionString)
        Case DatabaseTypes.MsSql
          dl = New MsSqlDataLayer(connectionString)
        Case DatabaseTypes.MySql
          dl = New MySqlDataLayer(connectionString)
        Case DatabaseTypes.SQLite
          dl = New SQLiteDataLayer(connectionString)
        Case DatabaseTypes.TextFile
          dl = New TextFileDataLayer(connectionString)
        Case DatabaseTypes.PostgreSQL
          dl = New PostgreSqlDataLayer(connectionString)
        ' Reached only for a value outside the six named members, for example CType(6,
        ' DatabaseTypes).
        Case Else
          Throw New ArgumentOutOfRangeException("type")
      End Select
      ' This is set after construction. If a provider constructor throws, for example because a
      ' connection-string builder rejects a malformed string, the exception propagates whatever
      ' reRaiseException says.
      dl.ReRaiseException = reRaiseException
      Return dl
    End Function
  End Class

  ''' <summary>
  ''' Una connessione ADO.NET e il suo comando corrente (Sql + CommandType). Un errore imposta
  ''' IsError e LastError, solleva DatabaseError e, con ReRaiseException, rilancia l'eccezione.
  ''' </summary>
  Public MustInherit Class DataLayer
    Implements IDisposable

    ''' <summary>
    ''' Raised synchronously by onError for every caught failure, before the exception is rethrown
    ''' or swallowed.
    ''' </summary>
    Public Event DatabaseError(ByVal sender As Object, ByVal e As DatabaseErrorEventArgs)

    Private ReadOnly mDatabaseType As DatabaseTypes
    Private ReadOnly mConnectionString As String
    ''' <summary>
    ''' The connection is created with no connection string. Open assigns mConnectionString to it
    ''' each time it opens.
    ''' </summary>
    Private ReadOnly mConnection As DbConnection
    ''' <summary>
    ''' mSql and mCommandType together form the current command. createCommand reads both at
    ''' execution time, so they must be set before ExecuteNonQuery or ExecuteDataTable.
    ''' </summary>
    Private mSql As String = String.Empty
    Private mCommandType As CommandType = CommandType.Text
    Private mReRaiseException As Boolean
    ''' <summary>
    ''' Cleared only at the start of ExecuteNonQuery and ExecuteDataTable. Open, Close and GetTables
    ''' set it on failure but never clear it, so an earlier error can still show after a later
    ''' successful Open.
    ''' </summary>
    Private mIsError As Boolean
    Private mLastError As String = String.Empty

    Protected Sub New(ByVal type As DatabaseTypes, ByVal connectionString As String, ByVal connection As DbConnection)
      mDatabaseType = type
      mConnectionString = connectionString
      mConnection = connection
    End Sub

#Region "Properties"
    Public ReadOnly Property DatabaseType As DatabaseTypes
      Get
        Return mDatabaseType
      End Get
    End Property

    Public ReadOnly Property Connection As DbConnection
      Get
        Return mConnection
      End Get
    End Property

    Public ReadOnly Property Connected As Boolean
      Get
        ' A Broken or Connecting state counts as not connected.
        Return mConnection.State = ConnectionState.Open
      End Get
    End Property

    Public Property Sql As String
      Get
        Return mSql
      End Get
      Set(ByVal value As String)
        mSql = value
      End Set
    End Property

    Public Property CommandType As CommandType
      Get
        Return mCommandType
      End Get
      Set(ByVal value As CommandType)
        mCommandType = value
      End Set
    End Property

    Public Property ReRaiseException As Boolean
      Get
        Return mReRaiseException
      End Get
      Set(ByVal value As Boolean)
        mReRaiseException = value
      End Set
    End Property

    Public ReadOnly Property IsError As Boolean
      Get
        Return mIsError
      End Get
    End Property

    Public ReadOnly Property LastError As String
      Get
        Return mLastError
      End Get
    End Property

    ''' <summary>Separatore dei valori di una INSERT.</summary>
    Public Overridable ReadOnly Property FieldsSeparator As String
      Get
        Return ","
      End Get
    End Property

    ''' <summary>Delimitatore dei valori stringa (raddoppiato dentro il valore).</summary>
    Public Overridable ReadOnly Property StringDelimiter As String
      Get
        Return "'"
      End Get
    End Property

    ''' <summary>Delimitatori degli identificatori che sostituiscono [ e ].</summary>
    Protected Overridable ReadOnly Property IdentifierDelimiters As String
      Get
        ' Index 0 replaces "[" and index 1 replaces "]" in ReplaceDelimiters, so overrides must
        ' return exactly two characters. For example, "``" turns [Nome] into `Nome`.
        Return "[]"
      End Get
    End Property

    ''' <summary>True se il database legge \ come carattere di escape nelle stringhe.</summary>
    Protected Overridable ReadOnly Property BackslashEscapes As Boolean
      Get
        ' When True, ReplaceDelimiters doubles every backslash inside string literals so the
        ' database stores it literally.
        Return False
      End Get
    End Property

    Protected Overridable ReadOnly Property DateTimeFormat As String
      Get
        ' Applied with the invariant culture, so the text never depends on the machine's date
        ' separators or calendar.
        Return "yyyy-MM-dd HH:mm:ss"
      End Get
    End Property

    Protected Overridable ReadOnly Property DateTimeMsFormat As String
      Get
        Return "yyyy-MM-dd HH:mm:ss.fff"
      End Get
    End Property
#End Region

#Region "Connessione"
    Public Sub Open()
      Try
        ' Returning early stops a second Open from failing on a connection that is already open.
        If mConnection.State = ConnectionState.Open Then Return
        ' A broken connection has to be closed before it can be opened again.
        If mConnection.State = ConnectionState.Broken Then mConnection.Close()
        ' Assigned on every reopen. ADO.NET connections accept a new ConnectionString only while
        ' closed, and the checks above guarantee that state here.
        mConnection.ConnectionString = mConnectionString
        mConnection.Open()
      Catch ex As Exception
        ' With ReRaiseException False, a failed Open is reported only through IsError, LastError
        ' and the event. Callers should check Connected afterwards.
        onError(ex)
        If mReRaiseException Then Throw
      End Try
    End Sub

    Public Sub Close()
      Try
        mConnection.Close()
      Catch ex As Exception
        onError(ex)
        If mReRaiseException Then Throw
      End Try
    End Sub

    ''' <summary>
    ''' Shared by every operation here and in the derived classes. It records the message and raises
    ''' the event, and each caller then decides whether to rethrow.
    ''' </summary>
    Protected Sub onError(ByVal ex As Exception)
      mIsError = True
      mLastError = ex.Message
      RaiseEvent DatabaseError(Me, New DatabaseErrorEventArgs(ex.Message))
    End Sub
#End Region

#Region "Comandi"
    Public Function ExecuteNonQuery() As Integer
      ' Cleared first so that IsError afterwards reflects only this command.
      mIsError = False
      mLastError = String.Empty
      Try
        Return executeCommand(mSql)
      Catch ex As Exception
        onError(ex)
        If mReRaiseException Then Throw
      End Try
      ' Reached only when the error was swallowed. Providers can also return -1 for statements
      ' that affect no rows, so check IsError to tell the two apart.
      Return -1
    End Function

    Public Function ExecuteDataTable() As DataTable
      mIsError = False
      mLastError = String.Empty
      Try
        Return readTable(mSql)
      Catch ex As Exception
        onError(ex)
        If mReRaiseException Then Throw
      End Try
      ' Nothing means a swallowed error. A successful query with no rows still returns an empty
      ' DataTable.
      Return Nothing
    End Function

    ''' <summary>
    ''' Overridable so that TextFileDataLayer can replace the whole ADO.NET command path with its
    ''' own parser.
    ''' </summary>
    Protected Overridable Function executeCommand(ByVal sql As String) As Integer
      Using cmd As DbCommand = createCommand(sql)
        Return cmd.ExecuteNonQuery()
      End Using
    End Function

    Protected Overridable Function readTable(ByVal sql As String) As DataTable
      ' The reader is declared after the command in the same Using, so it is disposed first and
      ' the command second.
      Using cmd As DbCommand = createCommand(sql), reader As DbDataReader = cmd.ExecuteReader()
        Dim table As New DataTable
        ' Load consumes every row of the result and builds the columns from the reader's schema.
        table.Load(reader)
        Return table
      End Using
    End Function

    ''' <summary>
    ''' No Transaction is assigned, so the command runs outside any DbTransaction.
    ''' </summary>
    Private Function createCommand(ByVal sql As String) As DbCommand
      Dim cmd As DbCommand = mConnection.CreateCommand()
      cmd.CommandText = sql
      cmd.CommandType = mCommandType
      Return cmd
    End Function
#End Region

#Region "Sql del database"
    ''' <summary>
    ''' Sostituisce [nome] con i delimitatori di identificatore del database, senza toccare i
    ''' valori stringa.
    ''' </summary>
    Public Function ReplaceDelimiters(ByVal sql As String) As String
      ' Only the first character of StringDelimiter marks literals. A doubled delimiter inside a
      ' value toggles inString off and on again, so in 'it''s [x]' the brackets stay untouched,
      ' while [x] outside the quotes is replaced.
      Dim delimiter As Char = StringDelimiter(0)
      Dim sb As New Text.StringBuilder(sql.Length)
      Dim inString As Boolean
      For Each c As Char In sql
        If c = delimiter Then
          inString = Not inString
        ElseIf inString Then
          ' This Append plus the common one below writes the backslash twice. For MySQL, 'C:\dir'
          ' becomes 'C:\\dir'.
          If c = "\"c AndAlso BackslashEscapes Then sb.Append(c)
        ElseIf c = "["c Then
          c = IdentifierDelimiters(0)
        ElseIf c = "]"c Then
          c = IdentifierDelimiters(1)
        End If
        sb.Append(c)
      Next
      Return sb.ToString()
    End Function

    Public Overridable Function DateTimeToString(ByVal d As Date) As String
      Return StringDelimiter & d.ToString(DateTimeFormat, CultureInfo.InvariantCulture) & StringDelimiter
    End Function

    Public Overridable Function DateTimeMsToString(ByVal d As Date) As String
      Return StringDelimiter & d.ToString(DateTimeMsFormat, CultureInfo.InvariantCulture) & StringDelimiter
    End Function

    ''' <summary>Select della prima riga, con {0} = tabella.</summary>
    Public Overridable Function GetFirstRow() As String
      ' The [{0}] brackets are the generic form that ReplaceDelimiters converts. LIMIT suits
      ' MySQL, PostgreSQL and SQLite, which keep this version, while the other providers override
      ' it.
      Return "SELECT * FROM [{0}] LIMIT 1"
    End Function

    ''' <summary>
    ''' Across the providers, length is used only in the branch for strings and other unmatched
    ''' types.
    ''' </summary>
    Public MustOverride Function GetSqlDatatype(ByVal type As DatabaseDataType, ByVal length As Integer) As String

    ''' <summary>Tabelle dell'utente (e viste, se richiesto) nel database della connessione.</summary>
    Public Overridable Function GetTables(ByVal includeViews As Boolean) As List(Of String)
      Dim tables As New List(Of String)
      Try
        Using cmd As DbCommand = createCommand(tablesSql(includeViews))
          ' Forced to Text so that a command type set for user commands, such as StoredProcedure,
          ' does not apply to this catalog query.
          cmd.CommandType = CommandType.Text
          Using reader As DbDataReader = cmd.ExecuteReader()
            While reader.Read()
              ' The command runs directly, so the connection must already be open. The name is
              ' read from the first column of each row.
              tables.Add(reader.GetString(0))
            End While
          End Using
        End Using
      Catch ex As Exception
        onError(ex)
        If mReRaiseException Then Throw
      End Try
      ' After a swallowed error, the list holds the names read before the failure, possibly none.
      Return tables
    End Function

    Protected Overridable Function tablesSql(ByVal includeViews As Boolean) As String
      ' For example, includeViews False ends in "table_type IN ('BASE TABLE')" and True ends in
      ' "IN ('BASE TABLE', 'VIEW')". The schema filter comes from currentSchemaSql.
      Return "SELECT table_name FROM information_schema.tables WHERE table_schema = " & currentSchemaSql &
             " AND table_type IN ('BASE TABLE'" & If(includeViews, ", 'VIEW')", ")")
    End Function

    Protected Overridable ReadOnly Property currentSchemaSql As String
      Get
        ' This default suits PostgreSQL, which does not override it.
        Return "current_schema()"
      End Get
    End Property
#End Region

#Region " IDisposable Support "
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
      ' The connection is the only resource owned here. With disposing False it is left alone,
      ' because it may already have been finalized.
      If disposing Then mConnection.Dispose()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
      Dispose(True)
      ' DataLayer has no finalizer, so this call matters only to a derived class that adds one.
      GC.SuppressFinalize(Me)
    End Sub
#End Region

  End Class

End Namespace
