Imports System.Data.Common
Imports System.Globalization
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions

Namespace Data.Layer

  ''' <summary>
  ''' Database di file di testo: la cartella "Data Source" della stringa di connessione, un file
  ''' &lt;tabella&gt;.csv per tabella, separato da ";", con la riga dei nomi dei campi in testa e le
  ''' stringhe tra virgolette. Esegue l'Sql che il driver costruisce: CREATE TABLE, INSERT INTO ...
  ''' VALUES, UPDATE tabella SET campo = valore (su tutte le righe) e SELECT [TOP n] * FROM tabella.
  ''' </summary>
  Public Class TextFileDataLayer
    Inherits DataLayer

    Private Const ESTENSIONE As String = ".csv"
    Private Const SEPARATORE As Char = ";"c
    ''' <summary>
    ''' Matches a bracketed name, which may contain spaces, or a run of non-space characters. It is
    ''' captured as group t.
    ''' </summary>
    Private Const RX_NOME As String = "(?<t>\[[^\]]+\]|\S+)"

    ''' <summary>
    ''' Singleline lets the column list span lines. The closing parenthesis must be the last
    ''' character once trailing semicolons have been trimmed.
    ''' </summary>
    Private Shared ReadOnly rxCreate As New Regex("^CREATE\s+TABLE\s+" & RX_NOME & "\s*\((?<c>.*)\)$", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
    ''' <summary>
    ''' The greedy v group keeps inner parentheses. For example, INSERT INTO [T] VALUES (1;"a")
    ''' gives v = 1;"a".
    ''' </summary>
    Private Shared ReadOnly rxInsert As New Regex("^INSERT\s+INTO\s+" & RX_NOME & "\s+VALUES\s*\((?<v>.*)\)$", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
    ''' <summary>
    ''' Everything after "=" is one value applied to every row. There is no WHERE clause.
    ''' </summary>
    Private Shared ReadOnly rxUpdate As New Regex("^UPDATE\s+" & RX_NOME & "\s+SET\s+(?<c>\[[^\]]+\]|[^\s=]+)\s*=\s*(?<v>.*)$", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
    ''' <summary>
    ''' Only SELECT * with an optional TOP n is recognized. Column lists are not.
    ''' </summary>
    Private Shared ReadOnly rxSelect As New Regex("^SELECT\s+(TOP\s+(?<n>\d+)\s+)?\*\s+FROM\s+" & RX_NOME & "$", RegexOptions.IgnoreCase Or RegexOptions.Singleline)

    Public Sub New(ByVal connectionString As String)
      ' TextFileConnection cannot create commands, so GetTables, executeCommand and readTable are
      ' all overridden and createCommand is never reached.
      MyBase.New(DatabaseTypes.TextFile, connectionString, New TextFileConnection())
    End Sub

    Public Overrides ReadOnly Property FieldsSeparator As String
      Get
        ' INSERT values are therefore separated by ";" like the file fields, and dividi splits
        ' them on that character.
        Return SEPARATORE
      End Get
    End Property

    Public Overrides ReadOnly Property StringDelimiter As String
      Get
        ' ReplaceDelimiters thus treats " as the string delimiter, while [ and ] stay unchanged
        ' through the default IdentifierDelimiters.
        Return """"
      End Get
    End Property

    Public Overrides Function GetFirstRow() As String
      Return "SELECT TOP 1 * FROM [{0}]"
    End Function

    Public Overrides Function GetSqlDatatype(ByVal type As DatabaseDataType, ByVal length As Integer) As String
      ' Column types are not stored. The header keeps only names, and readTable infers each
      ' field's type when it reads it.
      Return "TEXT"
    End Function

    Public Overrides Function GetTables(ByVal includeViews As Boolean) As List(Of String)
      Dim tables As New List(Of String)
      Try
        ' The folder comes from the connection string assigned during Open. Before Open it is
        ' empty and GetFiles throws.
        For Each file As String In Directory.GetFiles(cartella, "*" & ESTENSIONE)
          tables.Add(Path.GetFileNameWithoutExtension(file))
        Next
      Catch ex As Exception
        onError(ex)
        If ReRaiseException Then Throw
      End Try
      Return tables
    End Function

#Region "Esecuzione"
    Protected Overrides Function executeCommand(ByVal sql As String) As Integer
      ' Trimming lets text such as "...);  " match the anchored patterns.
      sql = sql.Trim().TrimEnd(";"c).TrimEnd()
      Dim m As Match = rxCreate.Match(sql)
      If m.Success Then
        Dim percorso As String = fileTabella(m)
        If IO.File.Exists(percorso) Then Throw New InvalidOperationException("Table " & nome(m.Groups("t").Value) & " already exists")
        Dim campi As New List(Of String)
        For Each definizione As String In dividi(m.Groups("c").Value, ","c)
          ' Only the first token of each definition becomes a column. "CREATE TABLE [M] ([Id] INT,
          ' [Nome] VARCHAR(10))" writes the header Id;Nome.
          campi.Add(nome(Regex.Match(definizione.Trim(), "^(\[[^\]]+\]|\S+)").Value))
        Next
        ' Encoding.UTF8 writes a byte-order mark, which the later reads detect and skip.
        IO.File.WriteAllText(percorso, String.Join(SEPARATORE, campi) & Environment.NewLine, Encoding.UTF8)
        Return 0
      End If

      m = rxInsert.Match(sql)
      If m.Success Then
        Dim percorso As String = fileTabellaEsistente(m)
        ' Values are split outside quotes, brackets and parentheses. NULL becomes an empty field,
        ' and everything else is stored verbatim, quotes included.
        Dim valori As List(Of String) = dividi(m.Groups("v").Value, SEPARATORE).Select(AddressOf valore).ToList()
        ' The expected count comes from the header line only.
        Dim campi As Integer = dividi(IO.File.ReadLines(percorso).First(), SEPARATORE).Count
        If valori.Count <> campi Then Throw New InvalidOperationException("Column count doesn't match value count")
        IO.File.AppendAllText(percorso, String.Join(SEPARATORE, valori) & Environment.NewLine, Encoding.UTF8)
        Return 1
      End If

      m = rxUpdate.Match(sql)
      If m.Success Then
        Dim percorso As String = fileTabellaEsistente(m)
        Dim righe As String() = IO.File.ReadAllLines(percorso, Encoding.UTF8)
        ' Header names and the SET column are compared after their brackets are stripped, exactly
        ' and case-sensitively.
        Dim colonna As Integer = dividi(righe(0), SEPARATORE).Select(AddressOf nome).ToList().IndexOf(nome(m.Groups("c").Value))
        If colonna < 0 Then Throw New InvalidOperationException("Unknown column " & nome(m.Groups("c").Value))
        For i As Integer = 1 To righe.Length - 1
          Dim campi As List(Of String) = dividi(righe(i), SEPARATORE)
          campi(colonna) = valore(m.Groups("v").Value)
          righe(i) = String.Join(SEPARATORE, campi)
        Next
        IO.File.WriteAllLines(percorso, righe, Encoding.UTF8)
        ' Counts every line after the header, blank lines included.
        Return righe.Length - 1
      End If

      Throw New NotSupportedException("Text file database: unsupported SQL: " & sql)
    End Function

    Protected Overrides Function readTable(ByVal sql As String) As DataTable
      Dim m As Match = rxSelect.Match(sql.Trim().TrimEnd(";"c).TrimEnd())
      If Not m.Success Then Throw New NotSupportedException("Text file database: unsupported SQL: " & sql)
      Dim righe As String() = IO.File.ReadAllLines(fileTabellaEsistente(m), Encoding.UTF8)
      ' Without TOP every line is read. TOP 0 returns no rows.
      Dim massimo As Integer = If(m.Groups("n").Success, CInt(m.Groups("n").Value), Integer.MaxValue)

      Dim table As New DataTable(nome(m.Groups("t").Value))
      ' Object columns let each row hold a Long, a Double or a String in the same column.
      For Each campo As String In dividi(righe(0), SEPARATORE)
        table.Columns.Add(campo, GetType(Object))
      Next
      For i As Integer = 1 To Math.Min(righe.Length - 1, massimo)
        If righe(i).Length = 0 Then Continue For
        Dim row As DataRow = table.NewRow()
        Dim campi As List(Of String) = dividi(righe(i), SEPARATORE)
        ' Fields beyond the header are ignored, and missing or empty fields stay DBNull.
        For c As Integer = 0 To Math.Min(campi.Count, table.Columns.Count) - 1
          If campi(c).Length > 0 Then row(c) = valoreCampo(campi(c))
        Next
        table.Rows.Add(row)
      Next
      Return table
    End Function
#End Region

#Region "Utilità"
    Private ReadOnly Property cartella As String
      Get
        ' Parsed from the connection string on every access.
        Return DirectCast(Connection, TextFileConnection).DataSource
      End Get
    End Property

    Private Function fileTabella(ByVal m As Match) As String
      ' For example, the table [Misure] maps to "Misure.csv" inside the folder.
      Return Path.Combine(cartella, nome(m.Groups("t").Value) & ESTENSIONE)
    End Function

    Private Function fileTabellaEsistente(ByVal m As Match) As String
      Dim percorso As String = fileTabella(m)
      If Not IO.File.Exists(percorso) Then Throw New InvalidOperationException("Table " & nome(m.Groups("t").Value) & " doesn't exist")
      Return percorso
    End Function

    ''' <summary>Nome senza le parentesi quadre.</summary>
    Private Shared Function nome(ByVal testo As String) As String
      testo = testo.Trim()
      ' Only one pair is stripped: "[[x]]" gives "[x]".
      If testo.StartsWith("[") AndAlso testo.EndsWith("]") Then Return testo.Substring(1, testo.Length - 2)
      Return testo
    End Function

    ''' <summary>Un valore Sql come campo del file: NULL è il campo vuoto, il resto resta com'è.</summary>
    Private Shared Function valore(ByVal testo As String) As String
      testo = testo.Trim()
      ' Only a bare NULL, in any letter case, becomes empty. A quoted "NULL" stays text.
      If String.Equals(testo, "NULL", StringComparison.OrdinalIgnoreCase) Then Return String.Empty
      Return testo
    End Function

    ''' <summary>
    ''' Un campo del file come valore: una stringa tra virgolette come testo (virgolette doppie
    ''' ridotte), un numero (scritto con la cultura invariante) come Long o Double, il resto come testo.
    ''' </summary>
    Private Shared Function valoreCampo(ByVal campo As String) As Object
      ' For example, "O""Brien" in quotes is read back as O"Brien.
      If campo.Length >= 2 AndAlso campo.StartsWith("""") AndAlso campo.EndsWith("""") Then
        Return campo.Substring(1, campo.Length - 2).Replace("""""", """")
      End If
      Dim intero As Long
      ' "42" becomes the Long 42, "3.5" the Double 3.5 and "1e3" the Double 1000. Text such as
      ' "3,5" fails both parses under the invariant culture and stays a string.
      If Long.TryParse(campo, NumberStyles.Integer, CultureInfo.InvariantCulture, intero) Then Return intero
      Dim reale As Double
      If Double.TryParse(campo, NumberStyles.Float, CultureInfo.InvariantCulture, reale) Then Return reale
      Return campo
    End Function

    ''' <summary>Divide al separatore fuori da stringhe, [nomi] e parentesi.</summary>
    Private Shared Function dividi(ByVal testo As String, ByVal separatore As Char) As List(Of String)
      Dim parti As New List(Of String)
      Dim sb As New StringBuilder
      Dim inString, inName As Boolean
      Dim livello As Integer
      For Each c As Char In testo
        ' A quote toggles only outside bracketed names. A doubled "" toggles twice, so an escaped
        ' quote stays inside its string.
        If c = """"c AndAlso Not inName Then
          inString = Not inString
        ElseIf Not inString Then
          Select Case c
            Case "["c : inName = True
            Case "]"c : inName = False
            ' Nesting depth keeps "DECIMAL(19,0)" in one piece when splitting on ",".
            Case "("c : If Not inName Then livello += 1
            Case ")"c : If Not inName Then livello -= 1
            Case separatore
              If Not inName AndAlso livello = 0 Then
                parti.Add(sb.ToString())
                sb.Clear()
                Continue For
              End If
          End Select
        End If
        sb.Append(c)
      Next
      ' The last part is always added. Empty input gives one empty element, and a trailing
      ' separator gives an empty final element.
      parti.Add(sb.ToString())
      Return parti
    End Function
#End Region

  End Class

  ''' <summary>
  ''' La connessione del database di file di testo: apre la cartella "Data Source" della stringa di
  ''' connessione e segnala l'apertura e la chiusura con StateChange. Non ha comandi né transazioni.
  ''' </summary>
  Public Class TextFileConnection
    Inherits DbConnection

    Private mConnectionString As String = String.Empty
    Private mState As ConnectionState = ConnectionState.Closed

    Public Overrides Property ConnectionString As String
      Get
        Return mConnectionString
      End Get
      Set(ByVal value As String)
        ' Nothing is stored as an empty string, so DataSource can always parse it.
        mConnectionString = If(value, String.Empty)
      End Set
    End Property

    Public Overrides ReadOnly Property DataSource As String
      Get
        ' DbConnectionStringBuilder looks up keys case-insensitively. "data source=dati" yields
        ' "dati", and a missing key yields an empty string.
        Dim builder As New DbConnectionStringBuilder With {.ConnectionString = mConnectionString}
        Dim folder As Object = Nothing
        If builder.TryGetValue("Data Source", folder) Then Return CStr(folder)
        Return String.Empty
      End Get
    End Property

    Public Overrides ReadOnly Property Database As String
      Get
        ' The trailing separator is trimmed first, so "dati/" still gives "dati".
        Return Path.GetFileName(DataSource.TrimEnd(Path.DirectorySeparatorChar))
      End Get
    End Property

    Public Overrides ReadOnly Property ServerVersion As String
      Get
        Return "1.0"
      End Get
    End Property

    Public Overrides ReadOnly Property State As ConnectionState
      Get
        Return mState
      End Get
    End Property

    Public Overrides Sub Open()
      If mState = ConnectionState.Open Then Return
      Dim folder As String = DataSource
      ' The folder is checked only here. If it is deleted later, this connection does not notice.
      If folder.Length = 0 OrElse Not Directory.Exists(folder) Then Throw New DirectoryNotFoundException("Text file database: folder not found: " & folder)
      mState = ConnectionState.Open
      ' StateChange is raised only on a real transition, because an already open connection
      ' returned above.
      OnStateChange(New StateChangeEventArgs(ConnectionState.Closed, ConnectionState.Open))
    End Sub

    Public Overrides Sub Close()
      If mState = ConnectionState.Closed Then Return
      mState = ConnectionState.Closed
      OnStateChange(New StateChangeEventArgs(ConnectionState.Open, ConnectionState.Closed))
    End Sub

    Public Overrides Sub ChangeDatabase(ByVal databaseName As String)
      Throw New NotSupportedException()
    End Sub

    Protected Overrides Function BeginDbTransaction(ByVal isolationLevel As IsolationLevel) As DbTransaction
      Throw New NotSupportedException()
    End Function

    ''' <summary>
    ''' Because this throws, Connection.CreateCommand() throws as well, which is why
    ''' TextFileDataLayer never uses createCommand.
    ''' </summary>
    Protected Overrides Function CreateDbCommand() As DbCommand
      Throw New NotSupportedException()
    End Function
  End Class

End Namespace
