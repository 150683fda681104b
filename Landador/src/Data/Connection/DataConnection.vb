Imports System.Data.Common
Imports System.IO
Imports System.Windows.Forms

Namespace Data.Connection

  ''' <summary>
  ''' In frmStringaConnessione, MSACCESS, SQLITE and TEXTFILE fall into the file or folder branch.
  ''' The others get server fields.
  ''' </summary>
  Public Enum DataSources
    MSACCESS
    MSSQL
    MYSQL
    SQLITE
    TEXTFILE
    POSTGRESQL
  End Enum

  Public NotInheritable Class DataConnection
    Private Sub New()
    End Sub

    ''' <summary>
    ''' Mostra la finestra che costruisce o modifica la stringa di connessione del tipo di database;
    ''' con OK la stringa torna in connectionString.
    ''' </summary>
    Public Shared Sub ConfigureConnectionString(ByVal source As DataSources, ByRef connectionString As String)
      ' connectionString is written only on OK, so Cancel or closing the window leaves the
      ' caller's string untouched.
      Using frm As New frmStringaConnessione(source, connectionString)
        ' Centrata sulla finestra che la chiede, l'ultima aperta.
        If frm.ShowDialog(Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(f) f.Visible)) = DialogResult.OK Then connectionString = frm.StringaConnessione
      End Using
    End Sub
  End Class

  ''' <summary>
  ''' Server, porta, database, utente e password per MySQL, PostgreSQL e SQL Server; il file per
  ''' SQLite e Access; la cartella per il file di testo. Le altre chiavi della stringa restano.
  ''' </summary>
  Friend Class frmStringaConnessione
    Inherits Form

    Private ReadOnly mSource As DataSources
    ''' <summary>
    ''' Parses the starting string. valore reads the form's fields from it, and StringaConnessione
    ''' copies its remaining keys back.
    ''' </summary>
    Private ReadOnly mBuilder As New DbConnectionStringBuilder
    ''' <summary>
    ''' All six text boxes are always created, but riga adds to the form only those needed for the
    ''' current source.
    ''' </summary>
    Private ReadOnly txtServer, txtPorta, txtDatabase, txtUtente, txtPassword, txtPercorso As New TextBox
    ''' <summary>
    ''' Column 0 holds the labels, column 1 the text boxes, and column 2 the browse button.
    ''' </summary>
    Private ReadOnly tlp As New TableLayoutPanel With {.Dock = DockStyle.Fill, .ColumnCount = 3, .AutoSize = True, .Padding = New Padding(8)}

    ''' <summary>
    ''' Key aliases are tried in order, and the first one present wins. "Data Source" counts as a
    ''' server for the server sources and as a path for the file sources.
    ''' </summary>
    Private Shared ReadOnly chiaviServer As String() = {"Server", "Host", "Data Source"}
    Private Shared ReadOnly chiaviPorta As String() = {"Port"}
    Private Shared ReadOnly chiaviDatabase As String() = {"Database", "Initial Catalog"}
    Private Shared ReadOnly chiaviUtente As String() = {"User ID", "Username", "User", "Uid"}
    Private Shared ReadOnly chiaviPassword As String() = {"Password", "Pwd"}
    Private Shared ReadOnly chiaviPercorso As String() = {"Data Source"}

    Public Sub New(ByVal source As DataSources, ByVal connectionString As String)
      mSource = source
      Try
        ' A malformed string makes the builder throw ArgumentException. The builder is then
        ' cleared, so the form opens with its defaults.
        mBuilder.ConnectionString = connectionString
      Catch ex As ArgumentException
        mBuilder.Clear()
      End Try

      Text = Risorse.TestiDatabase.StringaConnessione & " - " & source.ToString()
      FormBorderStyle = FormBorderStyle.FixedDialog
      MaximizeBox = False
      MinimizeBox = False
      StartPosition = FormStartPosition.CenterParent
      AutoSize = True
      AutoSizeMode = AutoSizeMode.GrowAndShrink
      txtPassword.UseSystemPasswordChar = True

      Select Case source
        Case DataSources.MYSQL, DataSources.POSTGRESQL, DataSources.MSSQL
          Dim server As String = valore(chiaviServer)
          Dim porta As String = valore(chiaviPorta)
          ' SQL Server keeps the port inside the server value after a comma. For example,
          ' "srv,1433" splits into server "srv" and port "1433".
          If source = DataSources.MSSQL AndAlso server.Contains(",") Then
            porta = server.Substring(server.IndexOf(","c) + 1).Trim()
            server = server.Substring(0, server.IndexOf(","c)).Trim()
          End If
          ' Default ports apply only when no port was found: 3306 for MYSQL and 5432 for
          ' POSTGRESQL. MSSQL stays empty.
          If porta.Length = 0 Then porta = If(source = DataSources.MYSQL, "3306", If(source = DataSources.POSTGRESQL, "5432", ""))
          riga("Server", txtServer, If(server.Length = 0, "localhost", server))
          riga(Risorse.TestiDatabase.Porta, txtPorta, porta)
          riga("Database", txtDatabase, valore(chiaviDatabase))
          riga(Risorse.TestiDatabase.Utente, txtUtente, valore(chiaviUtente))
          riga("Password", txtPassword, valore(chiaviPassword))
        Case Else
          ' TEXTFILE asks for a folder; the other file sources ask for a file.
          riga(If(source = DataSources.TEXTFILE, Risorse.TestiDatabase.Cartella, "File"), txtPercorso, valore(chiaviPercorso))
          Dim btnSfoglia As New Button With {.Text = "...", .Width = 30}
          AddHandler btnSfoglia.Click, AddressOf sfoglia
          ' riga has already incremented RowCount, so RowCount - 1 puts the browse button on the
          ' row just added.
          tlp.Controls.Add(btnSfoglia, 2, tlp.RowCount - 1)
      End Select

      Dim btnOK As New Button With {.Text = "OK", .DialogResult = DialogResult.OK}
      Dim btnAnnulla As New Button With {.Text = MLS.Annulla, .DialogResult = DialogResult.Cancel}
      Dim pulsanti As New FlowLayoutPanel With {.FlowDirection = FlowDirection.RightToLeft, .AutoSize = True, .Dock = DockStyle.Fill}
      pulsanti.Controls.AddRange({btnAnnulla, btnOK})
      ' The OK/Cancel row goes below the last field row and spans all three columns.
      tlp.Controls.Add(pulsanti, 0, tlp.RowCount)
      tlp.SetColumnSpan(pulsanti, 3)
      AcceptButton = btnOK
      CancelButton = btnAnnulla
      Controls.Add(tlp)
    End Sub

    Private Sub riga(ByVal etichetta As String, ByVal txt As TextBox, ByVal testo As String)
      txt.Text = testo
      txt.Width = 260
      tlp.Controls.Add(New Label With {.Text = etichetta, .AutoSize = True, .Anchor = AnchorStyles.Left}, 0, tlp.RowCount)
      tlp.Controls.Add(txt, 1, tlp.RowCount)
      ' The counter is incremented after adding the controls, so the next call to riga starts a
      ' new row.
      tlp.RowCount += 1
    End Sub

    Private Function valore(ByVal chiavi As String()) As String
      Dim o As Object = Nothing
      For Each chiave As String In chiavi
        ' Returns the first alias found. An empty result means none of the aliases is in the
        ' string.
        If mBuilder.TryGetValue(chiave, o) Then Return CStr(o)
      Next
      Return String.Empty
    End Function

    Private Sub sfoglia(ByVal sender As Object, ByVal e As EventArgs)
      If mSource = DataSources.TEXTFILE Then
        Using dlg As New FolderBrowserDialog With {.SelectedPath = txtPercorso.Text}
          If dlg.ShowDialog(Me) = DialogResult.OK Then txtPercorso.Text = dlg.SelectedPath
        End Using
      Else
        Dim filtro As String = If(mSource = DataSources.SQLITE, "SQLite (*.db;*.db3;*.sqlite)|*.db;*.db3;*.sqlite", "Access (*.mdb;*.accdb)|*.mdb;*.accdb")
        ' OverwritePrompt is False so an existing database file can be picked without a warning.
        ' The filter adds a second, all-files entry.
        Using dlg As New SaveFileDialog With {.Filter = filtro & "|*.*|*.*", .OverwritePrompt = False, .FileName = txtPercorso.Text}
          If dlg.ShowDialog(Me) = DialogResult.OK Then txtPercorso.Text = dlg.FileName
        End Using
      End If
    End Sub

    ''' <summary>I valori della finestra, poi le altre chiavi della stringa di partenza.</summary>
    Friend ReadOnly Property StringaConnessione As String
      Get
        Dim chiavi As New List(Of KeyValuePair(Of String, String))
        Dim aggiungi = Sub(chiave As String, testo As String) chiavi.Add(New KeyValuePair(Of String, String)(chiave, testo))
        Select Case mSource
          Case DataSources.MYSQL, DataSources.POSTGRESQL
            ' MySQL is written with "Server" and "User ID"; PostgreSQL with "Host" and "Username".
            aggiungi(If(mSource = DataSources.MYSQL, "Server", "Host"), txtServer.Text.Trim())
            aggiungi("Port", txtPorta.Text.Trim())
            aggiungi("Database", txtDatabase.Text.Trim())
            aggiungi(If(mSource = DataSources.MYSQL, "User ID", "Username"), txtUtente.Text.Trim())
            ' The password is taken as typed; every other field is trimmed.
            aggiungi("Password", txtPassword.Text)
          Case DataSources.MSSQL
            ' The port is joined back with a comma. For example, server "srv" and port "1433"
            ' become "srv,1433". An empty port leaves the server alone.
            aggiungi("Data Source", txtServer.Text.Trim() & If(txtPorta.Text.Trim().Length > 0, "," & txtPorta.Text.Trim(), ""))
            aggiungi("Initial Catalog", txtDatabase.Text.Trim())
            ' With no user name, Integrated Security=SSPI replaces the user ID and password pair.
            If txtUtente.Text.Trim().Length = 0 Then
              aggiungi("Integrated Security", "SSPI")
            Else
              aggiungi("User ID", txtUtente.Text.Trim())
              aggiungi("Password", txtPassword.Text)
            End If
          Case DataSources.MSACCESS
            ' Only the ".mdb" extension selects the Jet provider; any other extension, including
            ' an empty one, selects ACE.
            aggiungi("Provider", If(Path.GetExtension(txtPercorso.Text).ToLowerInvariant() = ".mdb", "Microsoft.Jet.OLEDB.4.0", "Microsoft.ACE.OLEDB.12.0"))
            aggiungi("Data Source", txtPercorso.Text.Trim())
          Case Else
            aggiungi("Data Source", txtPercorso.Text.Trim())
        End Select

        ' Holds every alias the form handles, plus Provider and Integrated Security, compared
        ' without regard to case. Old values of these keys are never copied, so they cannot
        ' duplicate the new ones. Keys such as timeouts are kept.
        Dim sostituite As New HashSet(Of String)(chiaviServer.Concat(chiaviPorta).Concat(chiaviDatabase).Concat(chiaviUtente).Concat(chiaviPassword), StringComparer.OrdinalIgnoreCase) From {"Provider", "Integrated Security"}
        For Each chiave As String In mBuilder.Keys
          If Not sostituite.Contains(chiave) Then aggiungi(chiave, CStr(mBuilder(chiave)))
        Next

        Dim sb As New Text.StringBuilder
        For Each kv In chiavi
          ' Empty values are left out, so clearing a field removes its key. AppendKeyValuePair
          ' quotes values as needed.
          If kv.Value.Length > 0 Then DbConnectionStringBuilder.AppendKeyValuePair(sb, kv.Key, kv.Value)
        Next
        Return sb.ToString()
      End Get
    End Property

  End Class

End Namespace
