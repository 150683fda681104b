Imports System.Data
Imports System.Globalization
Imports System.IO
Imports Landador.Data
Imports Landador.Data.Connection
Imports Landador.Data.Layer

''' <summary>
''' Il DataLayer sui database veri: MariaDB e PostgreSQL locali (.ci/run li avvia, utente e password
''' landador, database landador_test), SQLite e il database di file di testo in una cartella temporanea.
''' </summary>
Public Class DataLayerTests

  Private Const MARIADB As String = "Server=127.0.0.1;Port=3306;Database=landador_test;User ID=landador;Password=landador"
  Private Const POSTGRESQL As String = "Host=127.0.0.1;Port=5432;Database=landador_test;Username=landador;Password=landador"

  ''' <summary>
  ''' The Guid "N" format gives 32 hex digits without dashes, so each call gets a folder of its own.
  ''' These folders are not deleted here.
  ''' </summary>
  Private Shared Function cartellaTemp() As String
    Dim cartella As String = Path.Combine(Path.GetTempPath(), "landador_" & System.Guid.NewGuid().ToString("N"))
    Directory.CreateDirectory(cartella)
    Return cartella
  End Function

  ''' <summary>
  ''' SQLite gets a database file inside a fresh folder. Every other type, meaning TextFile in these
  ''' tests, uses the folder itself as its Data Source.
  ''' </summary>
  Private Shared Function stringa(ByVal tipo As DatabaseTypes) As String
    Select Case tipo
      Case DatabaseTypes.MySql : Return MARIADB
      Case DatabaseTypes.PostgreSQL : Return POSTGRESQL
      Case DatabaseTypes.SQLite : Return "Data Source=" & Path.Combine(cartellaTemp(), "prova.db")
      Case Else : Return "Data Source=" & cartellaTemp()
    End Select
  End Function

  Private Shared Sub esegui(ByVal dl As DataLayer, ByVal sql As String, ParamArray args As Object())
    ' The SQL is written with square brackets for every database and run through
    ' ReplaceDelimiters. Because String.Format runs first, any literal brace in the text would
    ' have to be doubled.
    dl.Sql = dl.ReplaceDelimiters(String.Format(sql, args))
    dl.CommandType = CommandType.Text
    dl.ExecuteNonQuery()
    Assert.False(dl.IsError, dl.LastError & " : " & dl.Sql)
  End Sub

  Private Shared Function primaRiga(ByVal dl As DataLayer, ByVal tabella As String) As DataTable
    ' GetFirstRow returns a format string whose {0} receives the table name.
    dl.Sql = dl.ReplaceDelimiters(String.Format(dl.GetFirstRow(), tabella))
    Dim table As DataTable = dl.ExecuteDataTable()
    Assert.False(dl.IsError, dl.LastError)
    Return table
  End Function

  ' Tabella, riga e lettura con l'Sql che costruisce Database.Driver.Connessione.
  <Theory>
  <InlineData(DatabaseTypes.MySql)>
  <InlineData(DatabaseTypes.PostgreSQL)>
  <InlineData(DatabaseTypes.SQLite)>
  <InlineData(DatabaseTypes.TextFile)>
  Public Sub Campione_ScrittoERiletto(ByVal tipo As DatabaseTypes)
    Using dl As DataLayer = DataLayerFactory.GetInstance(tipo, stringa(tipo), False)
      Dim stati As New List(Of ConnectionState)
      AddHandler dl.Connection.StateChange, Sub(s, e) stati.Add(e.CurrentState)
      dl.Open()
      Assert.True(dl.Connected, dl.LastError)
      Assert.Equal(ConnectionState.Open, stati.Last())

      ' The name contains a space and a random 8-hex suffix. The CREATE only works if the
      ' delimiters are applied, and concurrent runs get different tables.
      Dim tabella As String = "Prova " & System.Guid.NewGuid().ToString("N").Substring(0, 8)
      esegui(dl, "CREATE TABLE [{0}] ([Timestamp] {1} NOT NULL, [Valore] {2} NULL, [Testo] {3} NULL, [Flag] {4} NULL, [Misura] {5} NULL)",
             tabella, dl.GetSqlDatatype(DatabaseDataType.db_datetime, 0), dl.GetSqlDatatype(DatabaseDataType.INT32, 0),
             dl.GetSqlDatatype(DatabaseDataType.STRING, 20), dl.GetSqlDatatype(DatabaseDataType.BOOLEAN, 0),
             dl.GetSqlDatatype(DatabaseDataType.DOUBLE, 0))
      Try
        ' Both sides are upper-cased, so the check holds whatever case GetTables returns the name
        ' in.
        Assert.Contains(tabella.ToUpper(), dl.GetTables(False).Select(Function(t) t.ToUpper()))

        ' The 250 ms are asserted back on read, so DateTimeMsToString must keep milliseconds.
        Dim ts As New Date(2024, 5, 6, 7, 8, 9, 250)
        ' Only StringDelimiter is doubled on insert. The test expects the quotes, backslash and
        ' brackets back unchanged.
        Dim testo As String = "O'Brien ""x"" \ [y]"
        Dim d As String = dl.StringDelimiter
        ' If the delimiter is ', the literal becomes 'O''Brien "x" \ [y]'. The values are joined
        ' with FieldsSeparator, which is ';' for the text file (see the INSERT below).
        Dim valori As String = String.Join(dl.FieldsSeparator, dl.DateTimeMsToString(ts), "42", d & testo.Replace(d, d & d) & d, "1", "NULL")
        esegui(dl, "INSERT INTO [{0}] VALUES ({1})", tabella, valori)

        Dim table As DataTable = primaRiga(dl, tabella)
        Assert.Equal({"Timestamp", "Valore", "Testo", "Flag", "Misura"}, table.Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName))
        Dim row As DataRow = table.Rows(0)
        Assert.Equal(ts, Convert.ToDateTime(row(0), CultureInfo.InvariantCulture))
        Assert.Equal(42, CInt(row(1)))
        Assert.Equal(testo, CStr(row(2)))
        Assert.True(CBool(row(3)))
        Assert.True(row.IsNull(4))
      Finally
        ' Only the MariaDB and PostgreSQL servers are shared, so only their tables are dropped.
        ' SQLite and TextFile tables live in their own temporary folder.
        If tipo <> DatabaseTypes.TextFile AndAlso tipo <> DatabaseTypes.SQLite Then esegui(dl, "DROP TABLE [{0}]", tabella)
      End Try
      dl.Close()
      Assert.Equal(ConnectionState.Closed, stati.Last())
    End Using
  End Sub

  ' Le tabelle a due vie del file di testo: riga 0 e UPDATE senza WHERE di Connessione.UpdateFirstRow.
  <Fact>
  Public Sub FileDiTesto_UpdateRiscriveIlCampo()
    Using dl As DataLayer = DataLayerFactory.GetInstance(DatabaseTypes.TextFile, stringa(DatabaseTypes.TextFile), False)
      dl.Open()
      ' The placeholder {1} is reused, so all three columns get the INT32 type, even Nome, which
      ' is given text.
      esegui(dl, "CREATE TABLE [{0}] ([ID] {1} NOT NULL, [Nome] {1} NULL, [Valore] {1} NULL)", "Dueve", dl.GetSqlDatatype(DatabaseDataType.INT32, 0))
      ' In text-file SQL, values are separated by ';', and a quoted value may itself contain ';'.
      esegui(dl, "INSERT INTO [Dueve] VALUES (1;""a;b"";NULL)")
      ' The table fills {1} and the column {0}. The statement has no WHERE and no brackets, giving
      ' UPDATE Dueve SET Valore = 7.5.
      esegui(dl, "UPDATE {1} SET {0} = {2}", "Valore", "Dueve", "7.5")
      Dim row As DataRow = primaRiga(dl, "Dueve").Rows(0)
      ' Numeri scritti in cultura invariante: la rilettura di Dispositivo li converte con la cultura corrente.
      Dim cultura As CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
      Threading.Thread.CurrentThread.CurrentCulture = New CultureInfo("it-IT")
      Try
        Assert.Equal(1, CInt(row(0)))
        Assert.Equal("a;b", CStr(row(1)))
        Assert.Equal(7.5, CDbl(row(2)))
      Finally
        Threading.Thread.CurrentThread.CurrentCulture = cultura
      End Try
      ' The SQL is set directly rather than through esegui, which would fail the test. Two values
      ' for three columns must leave IsError set.
      dl.Sql = "INSERT INTO [Dueve] VALUES (2;3)"
      dl.ExecuteNonQuery()
      Assert.True(dl.IsError)
    End Using
  End Sub

  ' La finestra della stringa di connessione: chiavi sinonime lette, porta predefinita aggiunta.
  <Theory>
  <InlineData(DataSources.MYSQL, DatabaseTypes.MySql, "Host=127.0.0.1;Initial Catalog=landador_test;Uid=landador;Pwd=landador")>
  <InlineData(DataSources.POSTGRESQL, DatabaseTypes.PostgreSQL, "Server=127.0.0.1;Database=landador_test;User ID=landador;Password=landador")>
  Public Sub StringaConnessione_DallaFinestraApreIlDatabase(ByVal source As DataSources, ByVal tipo As DatabaseTypes, ByVal connessione As String)
    Dim risultato As String
    ' The input uses synonym keys (Host, Initial Catalog, Uid, Pwd) and has no port. The string
    ' read back must still contain Port= and must open the database.
    Using frm As New frmStringaConnessione(source, connessione)
      risultato = frm.StringaConnessione
    End Using
    Assert.Contains("Port=", risultato)
    Using dl As DataLayer = DataLayerFactory.GetInstance(tipo, risultato, False)
      dl.Open()
      Assert.True(dl.Connected, dl.LastError)
    End Using
  End Sub

  <Theory>
  <InlineData(DatabaseTypes.MySql, "Server=127.0.0.1;Port=3306;Database=landador_test;User ID=landador;Password=sbagliata")>
  <InlineData(DatabaseTypes.TextFile, "Data Source=/nessuna/cartella")>
  Public Sub ConnessioneFallita_SollevaDatabaseError(ByVal tipo As DatabaseTypes, ByVal connessione As String)
    Using dl As DataLayer = DataLayerFactory.GetInstance(tipo, connessione, False)
      Dim errore As String = Nothing
      ' The text raised by DatabaseError is captured so it can be compared with LastError.
      AddHandler dl.DatabaseError, Sub(s, e) errore = e.ErrorText
      dl.Open()
      Assert.False(dl.Connected)
      Assert.True(dl.IsError)
      Assert.False(String.IsNullOrEmpty(errore))
      Assert.Equal(errore, dl.LastError)

      ' The same failing Open is repeated, and this time it must throw instead of only recording
      ' the error.
      dl.ReRaiseException = True
      Assert.ThrowsAny(Of Exception)(Sub() dl.Open())
    End Using
  End Sub

End Class
