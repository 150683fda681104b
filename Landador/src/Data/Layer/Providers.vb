Imports System.Data.Common
Imports System.Globalization

Namespace Data.Layer

  ''' <summary>MySQL e MariaDB (MySqlConnector).</summary>
  Public Class MySqlDataLayer
    Inherits DataLayer

    ''' <summary>
    ''' AutoEnlist off: after WCF calls under Mono an enlisting connection was seen running inside an
    ''' XA transaction, where CREATE TABLE is refused (the same for PostgreSQL and SQLite below: their
    ''' rows stayed in a transaction no other connection saw).
    ''' </summary>
    Public Sub New(ByVal connectionString As String)
      ' The builder parses the caller's string and re-serializes it with AutoEnlist forced to
      ' False, overriding any value the caller gave. A malformed string throws here, before Open.
      MyBase.New(DatabaseTypes.MySql, New MySqlConnector.MySqlConnectionStringBuilder(connectionString) With {.AutoEnlist = False}.ConnectionString,
                 New MySqlConnector.MySqlConnection())
    End Sub

    Protected Overrides ReadOnly Property IdentifierDelimiters As String
      Get
        ' Both characters are backticks, so [Nome] becomes `Nome`.
        Return "``"
      End Get
    End Property

    Protected Overrides ReadOnly Property BackslashEscapes As Boolean
      Get
        ' MySQL treats \ as an escape in string literals by default, so ReplaceDelimiters doubles
        ' it.
        Return True
      End Get
    End Property

    Protected Overrides ReadOnly Property currentSchemaSql As String
      Get
        ' DATABASE() returns the current database, which MySQL exposes as table_schema in
        ' information_schema.
        Return "DATABASE()"
      End Get
    End Property

    Public Overrides Function GetSqlDatatype(ByVal type As DatabaseDataType, ByVal length As Integer) As String
      Select Case type
        Case DatabaseDataType.BOOLEAN : Return "TINYINT(1)"
        Case DatabaseDataType.BYTE : Return "TINYINT UNSIGNED"
        Case DatabaseDataType.INT16 : Return "SMALLINT"
        Case DatabaseDataType.INT32 : Return "INT"
        Case DatabaseDataType.INT64 : Return "BIGINT"
        Case DatabaseDataType.SINGLE : Return "FLOAT"
        Case DatabaseDataType.DOUBLE : Return "DOUBLE"
        ' Precision 3 keeps the milliseconds written by DateTimeMsToString's .fff format. A plain
        ' DATETIME would drop them.
        Case DatabaseDataType.db_datetime : Return "DATETIME(3)"
        ' A length of 0 or less gives VARCHAR(1), and 50 gives VARCHAR(50).
        Case Else : Return "VARCHAR(" & Math.Max(length, 1) & ")"
      End Select
    End Function
  End Class

  ''' <summary>PostgreSQL (Npgsql). I booleani sono scritti 1/0, quindi le colonne sono SMALLINT.</summary>
  Public Class PostgreSqlDataLayer
    Inherits DataLayer

    Public Sub New(ByVal connectionString As String)
      ' Same approach as MySQL, but this builder's key is Enlist. Whatever the caller set is
      ' overridden.
      MyBase.New(DatabaseTypes.PostgreSQL, New Npgsql.NpgsqlConnectionStringBuilder(connectionString) With {.Enlist = False}.ConnectionString,
                 New Npgsql.NpgsqlConnection())
    End Sub

    Protected Overrides ReadOnly Property IdentifierDelimiters As String
      Get
        ' This is the VB literal for two double-quote characters. [Nome] becomes "Nome", and the
        ' quotes also make PostgreSQL keep the name's case.
        Return """"""
      End Get
    End Property

    Public Overrides Function GetSqlDatatype(ByVal type As DatabaseDataType, ByVal length As Integer) As String
      Select Case type
        ' PostgreSQL has no one-byte integer, so BYTE values 0 to 255 also go into SMALLINT.
        Case DatabaseDataType.BOOLEAN, DatabaseDataType.BYTE, DatabaseDataType.INT16 : Return "SMALLINT"
        Case DatabaseDataType.INT32 : Return "INTEGER"
        Case DatabaseDataType.INT64 : Return "BIGINT"
        Case DatabaseDataType.SINGLE : Return "REAL"
        Case DatabaseDataType.DOUBLE : Return "DOUBLE PRECISION"
        ' Without a time zone, and with precision 3 to keep milliseconds.
        Case DatabaseDataType.db_datetime : Return "TIMESTAMP(3)"
        Case Else : Return "VARCHAR(" & Math.Max(length, 1) & ")"
      End Select
    End Function
  End Class

  ''' <summary>SQLite (Mono.Data.Sqlite sulla libsqlite3 del sistema).</summary>
  Public Class SQLiteDataLayer
    Inherits DataLayer

    Public Sub New(ByVal connectionString As String)
      ' Re-serialized with Enlist forced to False, as for the other two builders above.
      MyBase.New(DatabaseTypes.SQLite, New Mono.Data.Sqlite.SqliteConnectionStringBuilder(connectionString) With {.Enlist = False}.ConnectionString,
                 New Mono.Data.Sqlite.SqliteConnection())
    End Sub

    Protected Overrides Function tablesSql(ByVal includeViews As Boolean) As String
      ' In LIKE, "_" is a wildcard. ESCAPE '\' makes \_ a literal underscore, so internal tables
      ' such as sqlite_sequence are hidden while a user table named sqlitedati is still listed.
      Return "SELECT name FROM sqlite_master WHERE type IN ('table'" & If(includeViews, ", 'view')", ")") &
             " AND name NOT LIKE 'sqlite\_%' ESCAPE '\'"
    End Function

    ''' <summary>
    ''' SQLite stores these type names as written and assigns an affinity from them. BOOLEAN and
    ''' DATETIME get NUMERIC affinity.
    ''' </summary>
    Public Overrides Function GetSqlDatatype(ByVal type As DatabaseDataType, ByVal length As Integer) As String
      Select Case type
        Case DatabaseDataType.BOOLEAN : Return "BOOLEAN"
        Case DatabaseDataType.BYTE : Return "TINYINT"
        Case DatabaseDataType.INT16 : Return "SMALLINT"
        Case DatabaseDataType.INT32 : Return "INT"
        Case DatabaseDataType.INT64 : Return "BIGINT"
        Case DatabaseDataType.SINGLE : Return "REAL"
        Case DatabaseDataType.DOUBLE : Return "DOUBLE"
        Case DatabaseDataType.db_datetime : Return "DATETIME"
        Case Else : Return "VARCHAR(" & Math.Max(length, 1) & ")"
      End Select
    End Function
  End Class

  ''' <summary>SQL Server (System.Data.SqlClient).</summary>
  Public Class MsSqlDataLayer
    Inherits DataLayer

    Public Sub New(ByVal connectionString As String)
      ' The connection string is used unchanged, with no enlistment override.
      MyBase.New(DatabaseTypes.MsSql, connectionString, New Global.System.Data.SqlClient.SqlConnection())
    End Sub

    ' Con la T il formato ISO 8601 non dipende da SET LANGUAGE / DATEFORMAT.
    Protected Overrides ReadOnly Property DateTimeFormat As String
      Get
        Return "yyyy-MM-dd'T'HH:mm:ss"
      End Get
    End Property

    Protected Overrides ReadOnly Property DateTimeMsFormat As String
      Get
        Return "yyyy-MM-dd'T'HH:mm:ss.fff"
      End Get
    End Property

    Protected Overrides ReadOnly Property currentSchemaSql As String
      Get
        ' Without arguments, SCHEMA_NAME() returns the caller's default schema, such as dbo.
        Return "SCHEMA_NAME()"
      End Get
    End Property

    Public Overrides Function GetFirstRow() As String
      ' SQL Server has no LIMIT, so TOP 1 is used instead.
      Return "SELECT TOP 1 * FROM [{0}]"
    End Function

    Public Overrides Function GetSqlDatatype(ByVal type As DatabaseDataType, ByVal length As Integer) As String
      Select Case type
        Case DatabaseDataType.BOOLEAN : Return "BIT"
        Case DatabaseDataType.BYTE : Return "TINYINT"
        Case DatabaseDataType.INT16 : Return "SMALLINT"
        Case DatabaseDataType.INT32 : Return "INT"
        Case DatabaseDataType.INT64 : Return "BIGINT"
        Case DatabaseDataType.SINGLE : Return "REAL"
        Case DatabaseDataType.DOUBLE : Return "FLOAT"
        ' SQL Server DATETIME rounds milliseconds to steps of .000, .003 or .007 seconds.
        Case DatabaseDataType.db_datetime : Return "DATETIME"
        ' A length of 0 or less gives NVARCHAR(1).
        Case Else : Return "NVARCHAR(" & Math.Max(length, 1) & ")"
      End Select
    End Function
  End Class

  ''' <summary>
  ''' Access (System.Data.OleDb, provider Jet/ACE: solo Windows). Sotto Mono OleDbConnection lancia
  ''' NotImplementedException da Open, Dispose e dal finalizzatore, che chiuderebbe il processo:
  ''' la connessione non è finalizzata né chiusa e Open segnala l'errore con DatabaseError.
  ''' </summary>
  Public Class AccessDataLayer
    Inherits DataLayer

    ''' <summary>
    ''' Evaluated once per process. The Mono.Runtime type exists only under Mono.
    ''' </summary>
    Private Shared ReadOnly onMono As Boolean = Type.GetType("Mono.Runtime") IsNot Nothing

    Public Sub New(ByVal connectionString As String)
      MyBase.New(DatabaseTypes.Access, connectionString, New Global.System.Data.OleDb.OleDbConnection())
      If onMono Then GC.SuppressFinalize(Connection)
    End Sub

    Public Overrides Function DateTimeToString(ByVal d As Date) As String
      ' Access date literals are delimited by # rather than StringDelimiter.
      Return "#" & d.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture) & "#"
    End Function

    ' I letterali data di Access non hanno i millisecondi.
    Public Overrides Function DateTimeMsToString(ByVal d As Date) As String
      Return DateTimeToString(d)
    End Function

    Public Overrides Function GetFirstRow() As String
      Return "SELECT TOP 1 * FROM [{0}]"
    End Function

    Public Overrides Function GetTables(ByVal includeViews As Boolean) As List(Of String)
      Dim tables As New List(Of String)
      Try
        ' GetSchema needs an open connection. Rows whose TABLE_TYPE is neither "TABLE" nor, when
        ' requested, "VIEW" are skipped, including system tables.
        For Each row As DataRow In Connection.GetSchema("Tables").Rows
          Dim tipo As String = CStr(row("TABLE_TYPE"))
          If tipo = "TABLE" OrElse (includeViews AndAlso tipo = "VIEW") Then tables.Add(CStr(row("TABLE_NAME")))
        Next
      Catch ex As Exception
        onError(ex)
        If ReRaiseException Then Throw
      End Try
      Return tables
    End Function

    Public Overrides Function GetSqlDatatype(ByVal type As DatabaseDataType, ByVal length As Integer) As String
      Select Case type
        Case DatabaseDataType.BOOLEAN : Return "BIT"
        Case DatabaseDataType.BYTE : Return "BYTE"
        Case DatabaseDataType.INT16 : Return "SMALLINT"
        Case DatabaseDataType.INT32 : Return "INTEGER"
        ' Int64 values reach 9,223,372,036,854,775,807, which is 19 digits, so DECIMAL(19,0) holds
        ' the whole range.
        Case DatabaseDataType.INT64 : Return "DECIMAL(19,0)"
        Case DatabaseDataType.SINGLE : Return "REAL"
        Case DatabaseDataType.DOUBLE : Return "FLOAT"
        Case DatabaseDataType.db_datetime : Return "DATETIME"
        ' Access TEXT columns hold at most 255 characters. A length of 256 gives MEMO, and 0 gives
        ' TEXT(1).
        Case Else : Return If(length > 255, "MEMO", "TEXT(" & Math.Max(length, 1) & ")")
      End Select
    End Function

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
      ' Under Mono the connection is never disposed, matching its suppressed finalizer. Elsewhere
      ' the base class disposes it.
      If Not onMono Then MyBase.Dispose(disposing)
    End Sub
  End Class

End Namespace
