' Edits one connection of the project's connection list in a dialog, either creating a new one or
' changing one reached through its tree node. The constructor binds the form to the project's list
' and the node; on Load the combos are filled, the fields get defaults (cancella) or the
' connection's values (toFrm), and editing is restricted while the driver runs. Every control
' change goes through modifica, which recomputes validity and name uniqueness and updates the
' navigation bar. applica writes the fields back through getNewConn, fromFrm or
' applicaDriverAvviato depending on state, and navigation applies pending edits before loading the
' neighbouring connection by index.
Imports Landador.Utils.ControlUtils
Imports System.ComponentModel
Imports Landador.DriverIO
Imports Landador.Risorse
Imports Landador.Driver
Imports Landador.Extensions

Namespace Finestre
Friend Class frmConnessioni
    Inherits System.Windows.Forms.Form

    'Application
    Private mLandadorApplication As Landador.LandadorApplication
    'Connessione gestita
    Private mConnessione As Landador.Driver.Connessione
    ''' <summary>
    ''' Tree node showing mConnessione; Nothing for a new connection until the first applica creates
    ''' it.
    ''' </summary>
    Private mNodoConnessione As NodoConnessione
    'Flag di controllo
    Private mNuova, mModificato, mIsOK, mStartup As Boolean
    'Massima porta nella schermata
    Private Const MAX_PORT_NUM As Integer = 16
    'ErrorProvider per visualizzare gli errori sui campi non validi
    Private mEP As ErrorProvider
    ''' <summary>
    ''' Same list object as Progetto.Connessioni, so a connection added in applica is seen here; its
    ''' indexes drive navigation and are also used as tree node indexes in doScroll.
    ''' </summary>
    Private mConnessioni As List(Of Landador.Driver.Connessione)

    Public Sub New(ByVal ma As LandadorApplication, ByVal conn As NodoConnessione)

        ' While True, modifica returns at once, so change events raised by InitializeComponent do
        ' not mark the form as modified; it is cleared before Load, so the values set there do
        ' reach modifica.
        mStartup = True
        ' Created before InitializeComponent because eventiValidating uses mEP and may run on
        ' TextChanged while the designer code sets initial text.
        mEP = New ErrorProvider

        'Chiamata richiesta da Progettazione Windows Forms
        InitializeComponent()

        mLandadorApplication = ma
        mConnessioni = mLandadorApplication.Progetto.Connessioni
        mNodoConnessione = conn
        ' For a new connection mConnessione stays Nothing until applica builds it with getNewConn.
        If Not conn Is Nothing Then mConnessione = mNodoConnessione.Connessione
        mNuova = conn Is Nothing

        ' Runs after InitializeComponent so a saved position overrides the designer's
        ' StartPosition.
        posizionaFinestra()

        mStartup = False

    End Sub

    Sub New(ByVal ma As LandadorApplication)
        Me.New(ma, Nothing)
    End Sub

#Region " posizioneFinestra "

    ''' <summary>
    ''' -1 means no position saved yet; being Shared, the position saved by one closed dialog is
    ''' reused by the next one opened.
    ''' </summary>
    Private Shared mLeft As Integer = -1
    Private Shared mTop As Integer = -1

    Private Sub posizionaFinestra()
        If mLeft <> -1 OrElse mTop <> -1 Then
            StartPosition = Windows.Forms.FormStartPosition.Manual
            Left = mLeft
            Top = mTop
        End If
    End Sub

#End Region

    Private Sub NavigationBar_ButtonHelpClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles NavigationBar.ButtonHelpClick
        ' The help topic follows the connection type currently selected, not the saved one.
        If cmbTipoConnessione.SelectedIndex = TipiConnessione.ConnCOM Then
            mLandadorApplication.HTMLHelp.VisualizzaTopic("ConnessioniR.htm", Nothing)
        Else
            mLandadorApplication.HTMLHelp.VisualizzaTopic("Connessioni.htm", Nothing)
        End If
    End Sub

    Private Sub NavigationBar_ButtonOkClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles NavigationBar.ButtonOkClick
        ' OK saves only when there are changes and modifica found them valid; otherwise the form
        ' just closes and pending edits are dropped.
        If mModificato AndAlso mIsOK Then
            applica()
        End If
        Close()
    End Sub

    Private Sub NavigationBar_ButtonApplyClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles NavigationBar.ButtonApplyClick
        applica()
    End Sub

    Private Sub applica()

        'Implementato con Driver avviato
        With mLandadorApplication
            ' While the driver runs only the parameters that can change without stopping it are
            ' written; no connection is created.
            If .DriverAvviato Then
                applicaDriverAvviato()
            Else
                ' First apply of a new connection: it is built from the fields, appended to the
                ' project list and the tree, and selected. mNuova is cleared so later applies
                ' update it in place through fromFrm.
                If mNuova Then
                    mConnessione = getNewConn()
                    .Progetto.Connessioni.Add(mConnessione)
                    mNodoConnessione = New NodoConnessione(mConnessione)
                    .FormMain.TV.Nodes.Add(mNodoConnessione)
                    .FormMain.TV.SelectedNode = mNodoConnessione
                    mNuova = False
                Else : fromFrm()
                End If
            End If
        End With
        ' Clears the form's modified flag and re-evaluates the navigation buttons.
        modifica(False)
        ' Marks the whole application as having unsaved changes.
        mLandadorApplication.Modificato = True
        ' Refreshes the node text and the main form's binding source so the new name and values
        ' show outside this dialog.
        mNodoConnessione.UpdateName()
        mLandadorApplication.FormMain.bsConnessione.ResetBindings(False)

    End Sub

    Private Sub cmbTipoConnessione_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbTipoConnessione.SelectedIndexChanged
        ' Only a serial (COM) connection shows the COM panel; every other type shows the Ethernet
        ' panel.
        Dim rs232 As Boolean = cmbTipoConnessione.SelectedIndex = TipiConnessione.ConnCOM
        pnlCOM.Visible = rs232
        lblPortaCOM.Visible = rs232
        cmbPortaCOM.Visible = rs232
        pnlEthernet.Visible = Not rs232
        ' The read interval timeout applies to COM and to COM-over-TCP, so for ConnComOnTcp both
        ' the Ethernet panel and this field are visible.
        lblReadIntervalTimeout.Visible = rs232 OrElse cmbTipoConnessione.SelectedIndex = TipiConnessione.ConnComOnTcp
        txtReadIntervalTimeout.Visible = lblReadIntervalTimeout.Visible
    End Sub

    Private Sub init()
        Icon = AssemblyVersion.Icon
        AcceptButton = NavigationBar.btnOK
        CancelButton = NavigationBar.btnCancel

        ' Each numeric field's tooltip shows the allowed range taken from the limits declared on
        ' Connessione.
        txtRemotePort.AddMinMaxToToolTip(TT, Driver.Connessione.PortaRemotaMin, Driver.Connessione.PortaRemotaMax)
        txtWatchTime.AddMinMaxToToolTip(TT, Driver.Connessione.WatchTimeMin, Driver.Connessione.WatchTimeMax)
        txtDelay.AddMinMaxToToolTip(TT, Driver.Connessione.DelayMin, Driver.Connessione.DelayMax)
        txtReadIntervalTimeout.AddMinMaxToToolTip(TT, Driver.Connessione.ReadIntervalTimeoutMin, Driver.Connessione.ReadIntervalTimeoutMax)

        ' Routes the navigation bar's First/Next/Previous/Last buttons to performScroll.
        NavigationBar.PerformScroll = AddressOf performScroll
    End Sub

    Private Sub rendering()
        ' Takes the owner's background unless it is the default system colour; Owner is read
        ' without a check, so the form is expected to be shown with an owner.
        If Not Owner.BackColor = SystemColors.Control Then BackColor = Owner.BackColor
    End Sub

    Private Sub frm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Inizializzazioni
        init()
        'Rendering
        rendering()
        ' Loop counter for the COM ports probed below.
        Dim c As Integer
        'Caricamento combo con le informazioni da DB
        With modMain.LandadorApplication.Config
            'Tipo connessione
            LoadComboBox(cmbTipoConnessione, .TipoConnessione)
            'Baudrate
            LoadComboBox(cmbBaudrate, .Baudrate)
            'Parity
            LoadComboBox(cmbParità, .Parity)
        End With
        'DataBits
        cmbDataBits.Items.Add("7")
        ' Data bits are offered only as 7 or 8; the selected text is assigned directly to
        ' Connessione.DataBits.
        cmbDataBits.Items.Add("8")
        'StopBits
        cmbStopBits.Items.Add("1")
        ' The stop bits text is translated to StopBitEnum in fromFrm and getNewConn.
        cmbStopBits.Items.Add("2")
        'Se nuova connessione
        If mNuova Then
            ' Both paths set the controls, which raises their change events and so calls modifica;
            ' toFrm resets the flag afterwards.
            cancella()
        Else : toFrm()
        End If
        txtNome.Select()

        'Se driver avviato
        With mLandadorApplication
            ' With the driver running, fields that would need a driver restart are locked; only
            ' active, description, watch time and delay stay editable, matching what
            ' applicaDriverAvviato writes.
            If .DriverAvviato Then
                txtNome.Enabled = False
                txtRemoteHost.Enabled = False
                txtRemotePort.Enabled = False
                cmbTipoConnessione.Enabled = False
                cmbPortaCOM.Enabled = False
                cmbBaudrate.Enabled = False
                cmbDataBits.Enabled = False
                cmbStopBits.Enabled = False
                cmbParità.Enabled = False
                chkReadWriteFile.Enabled = False
                txtReadIntervalTimeout.Enabled = False
            Else
                'Porta COM
                For c = 1 To MAX_PORT_NUM
                    ' Ports 1 to MAX_PORT_NUM are probed and only the available ones are listed;
                    ' the combo text can still hold a port that is not in the list.
                    If RS232.IsPortAvailable(c) Then cmbPortaCOM.Items.Add(c)
                Next c
                'Enabled combo per tipo connessione solo se ci sono almeno 2 tipi di connessione
                cmbTipoConnessione.Enabled = cmbTipoConnessione.Items.Count > 1
            End If
        End With

    End Sub

    Private Sub eventiValidating(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
        txtNome.TextChanged, _
        txtRemoteHost.TextChanged
        ' Only RegExTextBox2 controls get an error icon; an empty message removes the icon once
        ' the text becomes valid.
        Dim ctl As Controlli.RegExTextBox2 = TryCast(sender, Controlli.RegExTextBox2)
        If Not ctl Is Nothing Then
            If ctl.IsValid Then
                mEP.SetError(ctl, String.Empty)
            Else
                mEP.SetError(ctl, ctl.GetErrorMessage)
            End If
        End If

        modifica(True)
    End Sub

    Private Sub textbox_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
        txtNome.Enter, _
        txtDescrizione.Enter, _
        txtRemoteHost.Enter, _
        txtWatchTime.Enter, _
        txtDelay.Enter, _
        txtReadIntervalTimeout.Enter
        ' Selects the whole content on entry so typing replaces it.
        selectText(sender)
    End Sub

    Private Sub frm_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Saves the position for the next instance of the dialog.
        mLeft = Left
        mTop = Top
    End Sub

    ''' <summary>
    ''' Defaults for a new connection: port COM1, host "Server", remote port 502, watch time 30,
    ''' delay 0, first connection type and first parity, 19200 baud, 8 data bits, 1 stop bit.
    ''' </summary>
    Private Sub cancella()
        cmbPortaCOM.Text = "1"
        chkActive.Checked = True
        txtNome.Text = String.Empty
        txtDescrizione.Text = String.Empty
        txtRemoteHost.Text = "Server"
        txtRemotePort.Value = 502
        txtWatchTime.Value = 30
        txtDelay.Value = 0
        cmbTipoConnessione.SelectedIndex = 0
        cmbBaudrate.SelectedItem = "19200"
        cmbDataBits.SelectedItem = "8"
        cmbStopBits.SelectedItem = "1"
        cmbParità.SelectedIndex = 0
    End Sub

    Private Sub applicaDriverAvviato()
        'Gestione minimale per driver avviato. Vengono gestiti solo i parametri che NON disalimentano il driver
        With mConnessione
            'Enabled
            .Enabled = chkActive.Checked
            'WatchTime
            .WatchTime = txtWatchTime.IntegerValue
            'Delay
            .Delay = txtDelay.IntegerValue
            'Description
            .Description = txtDescrizione.Text
        End With
    End Sub

    ''' <summary>
    ''' TipoConnessione and Parity receive combo indexes, so the combo item order must match the
    ''' values those properties expect. Integer.Parse on the port text relies on modifica having
    ''' reset non-numeric text to "1".
    ''' </summary>
    Private Sub fromFrm()
        'Imposta nella connessione corrente i valori settati nelle combo

        'Converto in StopBits
        Dim sb As Landador.DriverIO.StopBitEnum
        ' Any selection other than "1" becomes Two.
        If cmbStopBits.SelectedItem = "1" Then
            sb = Landador.DriverIO.StopBitEnum.One
        Else
            sb = Landador.DriverIO.StopBitEnum.Two
        End If

        With mConnessione
            'Nome
            .Name = txtNome.Text
            'Enabled
            .Enabled = chkActive.Checked
            'Tipo connessione
            .TipoConnessione = cmbTipoConnessione.SelectedIndex
            'Remote Port
            .PortaRemota = txtRemotePort.IntegerValue
            'Host Remoto
            .HostRemoto = txtRemoteHost.Text
            'WatchTime
            .WatchTime = txtWatchTime.IntegerValue
            'Delay
            .Delay = txtDelay.IntegerValue
            'Baudrate
            .BaudRate = cmbBaudrate.SelectedItem
            'DataBits
            .DataBits = cmbDataBits.SelectedItem
            'StopBits
            .StopBits = sb
            'Parity
            .Parity = cmbParità.SelectedIndex
            'Port COM
            .PortaCOM = Integer.Parse(cmbPortaCOM.Text)
            'Description
            .Description = txtDescrizione.Text
            'ReadIntervalTimeout
            .ReadIntervalTimeout = txtReadIntervalTimeout.IntegerValue
            'Lettura e scrittura del database
            .ReadWriteFile = chkReadWriteFile.Checked
        End With

    End Sub

    ''' <summary>
    ''' Setting each control raises its change event and sets mModificato through controlChanged;
    ''' the final modifica(False) clears that, so a freshly loaded connection does not count as
    ''' modified.
    ''' </summary>
    Private Sub toFrm()
        'Visualizza nel frm i valori della connessione corrente
        With mConnessione
            'PortaCOM
            cmbPortaCOM.Text = .PortaCOM.ToString
            'Port name
            txtNome.Text = .Name
            'Enabled
            chkActive.Checked = .Enabled
            'Description
            txtDescrizione.Text = .Description
            'Host Remoto
            txtRemoteHost.Text = .HostRemoto
            'Remote Port
            txtRemotePort.Value = .PortaRemota
            'WatchTime
            txtWatchTime.Value = .WatchTime
            'Delay
            txtDelay.Value = .Delay
            'Tipo connessione
            cmbTipoConnessione.SelectedIndex = .TipoConnessione
            'Baudrate
            cmbBaudrate.SelectedItem = .BaudRate.ToString
            'DataBits
            cmbDataBits.SelectedItem = .DataBits.ToString
            'StopBits
            If .StopBits = DriverIO.StopBitEnum.One Then
                cmbStopBits.SelectedItem = "1"
            Else
                cmbStopBits.SelectedItem = "2"
            End If
            'Parity
            cmbParità.SelectedIndex = .Parity
            'Timeout
            txtReadIntervalTimeout.Value = .ReadIntervalTimeout
            'Lettura e scrittura del database
            chkReadWriteFile.Checked = .ReadWriteFile
        End With
        modifica(False)
        selectText(ActiveControl)
    End Sub

    ''' <summary>
    ''' Same mapping as fromFrm, written into a new Connessione instead of the current one.
    ''' </summary>
    Private Function getNewConn() As Landador.Driver.Connessione
        Dim sb As Landador.DriverIO.StopBitEnum
        Dim c As New Landador.Driver.Connessione
        'Converto in StopBits
        If cmbStopBits.SelectedItem = "1" Then
            sb = Landador.DriverIO.StopBitEnum.One
        Else
            sb = Landador.DriverIO.StopBitEnum.Two
        End If
        With c
            'Nome
            .Name = txtNome.Text
            'Enabled
            .Enabled = chkActive.Checked
            'Tipo connessione
            .TipoConnessione = cmbTipoConnessione.SelectedIndex
            'Remote Port
            .PortaRemota = CInt(txtRemotePort.Text)
            'Host Remoto
            .HostRemoto = txtRemoteHost.Text
            'WatchTime
            .WatchTime = CInt(txtWatchTime.Value)
            'Delay
            .Delay = CInt(txtDelay.Value)
            'Baudrate
            .BaudRate = cmbBaudrate.SelectedItem
            'DataBits
            .DataBits = cmbDataBits.SelectedItem
            'StopBits
            .StopBits = sb
            'Parity
            .Parity = cmbParità.SelectedIndex
            'Port COM
            .PortaCOM = Integer.Parse(cmbPortaCOM.Text)
            'Description
            .Description = txtDescrizione.Text
            'ReadIntervalTimeout
            .ReadIntervalTimeout = CInt(txtReadIntervalTimeout.Value)
            'Lettura e scrittura del database
            .ReadWriteFile = chkReadWriteFile.Checked
        End With
        'Restituisco la connessione
        Return c
    End Function

    ''' <summary>
    ''' Computes mIsOK: both regex textboxes must be valid and the name must not already exist in
    ''' the project. An existing connection that keeps its own name skips the check, since IsPresent
    ''' would otherwise find it; renaming "PLC1" to an existing "PLC2" disables confirmation.
    ''' </summary>
    Private Sub modifica(ByVal modificato As Boolean)
        Dim enabled As Boolean
        Dim port As UInteger

        ' Ignored while the form is being built in the constructor.
        If mStartup Then Exit Sub

        mModificato = modificato
        enabled = txtNome.IsValid AndAlso txtRemoteHost.IsValid
        ' Invalid port text, e.g. "x", is replaced by "1"; that assignment raises TextChanged,
        ' calling modifica again, which then parses "1" and stops.
        If Not UInteger.TryParse(cmbPortaCOM.Text, port) Then
            cmbPortaCOM.Text = "1"
        End If

        If mNuova Then
            enabled = enabled AndAlso Not mLandadorApplication.Progetto.IsPresent(txtNome.Text)
        Else
            If txtNome.Text <> mConnessione.Name Then
                enabled = enabled AndAlso Not mLandadorApplication.Progetto.IsPresent(txtNome.Text)
            End If
        End If

        mIsOK = enabled 'Memorizzo l'OK
        ' The bar gets the current position and total count for its navigation buttons, plus
        ' validity and the modified flag.
        NavigationBar.UpdateNavButtons(elementIndex, elementsCount, enabled, modificato)

    End Sub

    Private Sub controlChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbParità.SelectedIndexChanged, cmbStopBits.SelectedIndexChanged, cmbDataBits.SelectedIndexChanged, _
    cmbBaudrate.SelectedIndexChanged, cmbPortaCOM.SelectedIndexChanged, chkReadWriteFile.CheckedChanged, _
    txtDescrizione.TextChanged, txtDelay.ValueChanged, txtReadIntervalTimeout.ValueChanged, cmbPortaCOM.TextChanged, txtWatchTime.ValueChanged, _
    cmbTipoConnessione.SelectedIndexChanged, txtRemotePort.ValueChanged, chkActive.CheckedChanged
        ' Every edit of a plain field marks the form modified and revalidates.
        modifica(True)
    End Sub

    Private Sub selectText(ByVal c As Object)
        If c Is Nothing Then Exit Sub
        ' Exact type checks: other TextBox subclasses are not selected. The cast to TextBox shows
        ' RegExTextBox2 derives from it.
        If c.GetType Is GetType(TextBox) OrElse c.GetType Is GetType(Controlli.RegExTextBox2) Then
            CType(c, TextBox).SelectAll()
        ElseIf c.GetType Is GetType(NumericUpDown) Then
            With CType(c, NumericUpDown)
                ' NumericUpDown has no SelectAll, so its whole text is selected by range.
                .Select(0, .Text.Length)
            End With
        End If
    End Sub

#Region "Navigazione"

    ''' <summary>
    ''' Pending changes are applied first, then the node and connection at the same index are
    ''' loaded; this relies on the tree's top-level nodes being in the same order as the connection
    ''' list. toFrm clears the modified flag.
    ''' </summary>
    Private Sub doScroll(ByVal index As Integer)
        If mModificato Then applica()
        mNodoConnessione = mNodoConnessione.TreeView.Nodes(index)
        mConnessione = mConnessioni(index)
        toFrm()
        txtNome.Select()
    End Sub

    Private ReadOnly Property elementsCount() As Integer
        Get
            Return mConnessioni.Count
        End Get
    End Property

    Private ReadOnly Property elementIndex() As Integer
        Get
            ' -1 when mConnessione is not in the list, as for a new connection not yet applied.
            Return mConnessioni.IndexOf(mConnessione)
        End Get
    End Property

    Private Sub frm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' Navigation is blocked while the current input is invalid, so an invalid edit is never
        ' applied by scrolling.
        If Not mIsOK Then Exit Sub
        If e.KeyCode = Keys.PageDown Then
            Dim ndx As Integer = elementIndex
            ' With 3 connections and index 2, PageDown does nothing; at index 0 PageUp does
            ' nothing.
            If ndx < (elementsCount - 1) Then
                doScroll(ndx + 1)
            End If
        ElseIf e.KeyCode = Keys.PageUp Then
            Dim ndx As Integer = elementIndex
            If ndx > 0 Then
                doScroll(ndx - 1)
            End If
        End If
    End Sub

    Private Sub performScroll(ByVal type As Landador.Controlli.NavigationBar.PerformScrollType)
        ' First and Last jump to index 0 and count-1; Next and Previous move one step from the
        ' current index.
        Select Case type
            Case Landador.Controlli.NavigationBar.PerformScrollType.First
                doScroll(0)
            Case Landador.Controlli.NavigationBar.PerformScrollType.Next
                doScroll(elementIndex + 1)
            Case Landador.Controlli.NavigationBar.PerformScrollType.Previous
                doScroll(elementIndex - 1)
            Case Landador.Controlli.NavigationBar.PerformScrollType.Last
                doScroll(elementsCount - 1)
        End Select
    End Sub

#End Region

End Class
End Namespace
