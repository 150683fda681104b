' Edits one device of a connection in a dialog. For a new device it builds the device, adds it to
' the connection and the tree, then keeps editing it; for an existing one it loads the device into
' the controls and writes changes back. Every editor change goes through modifica, which records
' the dirty flag, checks that the name is valid and unique in the connection, and tells the
' navigation bar which buttons to enable. While the driver is running, only the active flag and
' the description can be edited and saved. PageUp, PageDown and the navigation bar move between
' sibling devices through doScroll, which saves pending edits before loading the next device.
Imports Landador.Database.Driver
Imports Landador.Extensions
Imports Landador.Utils
Imports Landador.Controlli

Namespace Database.Finestre
''' <summary>
''' Finestra per la gestione dei dispositivi
''' </summary>
Public Class frmDispositivi

    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The device being edited; Nothing for a new device until applica creates it, and replaced by
    ''' doScroll when moving to another device.
    ''' </summary>
    Private mDispositivo As Dispositivo
    Private mConnessione As Connessione
    ''' <summary>
    ''' The tree node paired with mDispositivo; doScroll reads both by the same index, so node order
    ''' under the connection node must match Dispositivi order.
    ''' </summary>
    Private mNodoDispositivo As NodoDispositivo
    Private mNodoConnessione As NodoConnessione
    ''' <summary>
    ''' True while the device does not yet exist; applica clears it after adding the device, so
    ''' later applies edit that same device.
    ''' </summary>
    Private mNuova As Boolean
    ''' <summary>
    ''' Dirty flag set by modifica; OK saves only when this and mIsOK are both true.
    ''' </summary>
    Private mModificato As Boolean
    ''' <summary>
    ''' Result of the last validation in modifica; it also blocks keyboard navigation while the name
    ''' is invalid or duplicate.
    ''' </summary>
    Private mIsOK As Boolean

    Private ReadOnly Property LandadorApplication() As IDatabaseApplication
        Get
            Return modMain.LandadorApplication
        End Get
    End Property

    Public ReadOnly Property Logger() As Landador.McLog.Log
        Get
            Return LandadorApplication.Logger
        End Get
    End Property

    ''' <summary>
    ''' Owner is converted implicitly, so the dialog must be shown with an owner that implements
    ''' IDatabaseMainForm.
    ''' </summary>
    Public ReadOnly Property DatabaseForm() As IDatabaseMainForm
        Get
            Return Me.Owner
        End Get
    End Property

    Private mEP As New System.Windows.Forms.ErrorProvider
    ''' <summary>
    ''' Shared by every instance; -1 means no window has closed yet, so the designer's start
    ''' position is used.
    ''' </summary>
    Private Shared mLeft As Integer = -1
    Private Shared mTop As Integer = -1

    ''' <summary>
    ''' Costruttore invocato per creare una nuova finestra di gestione dispositivi
    ''' </summary>
    ''' <param name="conn">La connessione a cui appartiene il disp. da gestire</param>
    ''' <param name="disp">Il dispositivo corrente</param>
    Public Sub New(ByVal conn As NodoConnessione, ByVal disp As NodoDispositivo)
        MyBase.New()

        InitializeComponent()

        ' conn must not be Nothing, because its Connessione is read at once; a Nothing disp marks
        ' a new device.
        mNodoConnessione = conn
        mConnessione = mNodoConnessione.Connessione
        mNodoDispositivo = disp
        If Not disp Is Nothing Then
            mDispositivo = mNodoDispositivo.Dispositivo
        End If

        mNuova = (disp Is Nothing)

        ' Runs before the form is shown, so a Manual start position takes effect.
        posizionaFinestra()
    End Sub

    Public Sub New(ByVal conn As NodoConnessione)
        Me.New(conn, Nothing)
    End Sub

    Private Sub posizionaFinestra()
        ' frm_Closing saves both coordinates together, so either one differing from -1 means a
        ' previous window closed. For example, closing at (120, 80) makes the next dialog open at
        ' (120, 80).
        If mLeft <> -1 OrElse mTop <> -1 Then
            StartPosition = FormStartPosition.Manual
            Left = mLeft
            Top = mTop
        End If
    End Sub

#Region "Eventi per la navigation bar"
    Private Sub NavigationBar_ButtonOkClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles NavigationBar.ButtonOkClick
        ' When nothing changed or the name failed validation, the dialog still closes with OK but
        ' nothing is saved.
        If mModificato AndAlso mIsOK Then applica()
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub NavigationBar_ButtonApplyClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles NavigationBar.ButtonApplyClick
        ' Apply writes without checking here; modifica's call to UpdateNavButtons decides whether
        ' this button can be pressed.
        applica()
    End Sub
#End Region

    Private Sub applica()
        ' While the driver runs, only Attivo and Description are written, matching the controls
        ' form_Load leaves enabled.
        If LandadorApplication.DriverAvviato Then
            applicaDriverAvviato()
        ElseIf mNuova Then
            mDispositivo = getNewDisp()

            mConnessione.Dispositivi.Add(mDispositivo)

            ' The new node goes under the connection node and is selected, so the tree shows the
            ' created device.
            mNodoDispositivo = New NodoDispositivo(Owner, mDispositivo)
            mNodoConnessione.Nodes.Add(mNodoDispositivo)
            mNodoDispositivo.TreeView.SelectedNode = mNodoDispositivo
            mNuova = False
        Else
            ' The name is written before the mode check, so a rename and a mode switch can be
            ' saved in one apply.
            mDispositivo.Name = txtNome.Text
            applicaDriverAvviato()

            With mDispositivo
                Dim oldBidirectionalUpdate As Boolean = .BidirectionalUpdate

                ' Both intervals are stored in either mode, but only the one shown for the current
                ' mode could be edited.
                .SamplingTime = CType(cmbSamplingTime.SelectedValue, SyncTimer.Intervals)

                .BidirectionalUpdate = chkBidirectionalUpdate.Checked
                .BidirectionalUpdateInterval = CType(cmbBidirectionalUpdate.SelectedValue, SyncTimer.Intervals)

                ' A bidirectional device keeps an "ID" variable of TipoDati INT32, and a sampled one
                ' keeps a "Timestamp" variable of TipoDati db_datetime. Switching mode removes the
                ' other mode's variable and adds the needed one at index 0. If one with the right
                ' name and type already exists, it is kept where it is.
                If .BidirectionalUpdate <> oldBidirectionalUpdate Then
                    Dim v As Driver.Variabile
                    Dim needAdd As Boolean

                    If .BidirectionalUpdate Then
                        v = .Variabili.GetFromName(Driver.Variabile.TimestampName)
                        If Not v Is Nothing Then
                            'Mi libero dalla variabile Timestamp, che diventa ora non valida.
                            .Variabili.Remove(v)
                        End If

                        v = .Variabili.GetFromName(Driver.Variabile.IDName)
                        If v Is Nothing Then
                            needAdd = True
                        ElseIf v.TipoDati <> Data.DatabaseDataType.INT32 Then
                            'Il tipo di dati non è quello necessario per avere un'identificativo numerico autoincrementante.
                            'Modifico il driver perchè sia in grado di gestire questa situazione.
                            .Variabili.Remove(v)
                            needAdd = True
                        End If

                        If needAdd Then
                            v = New Driver.Variabile()
                            v.Name = Driver.Variabile.IDName
                            v.TipoDati = Data.DatabaseDataType.INT32
                            .Variabili.Insert(0, v)
                        End If
                    Else
                        v = .Variabili.GetFromName(Driver.Variabile.IDName)
                        If Not v Is Nothing Then
                            'Mi libero dalla variabile ID, che diventa ora non valida.
                            .Variabili.Remove(v)
                        End If

                        v = .Variabili.GetFromName(Driver.Variabile.TimestampName)
                        If v Is Nothing Then
                            needAdd = True
                        ElseIf v.TipoDati <> Data.DatabaseDataType.db_datetime Then
                            'Il tipo di dati non è quello necessario per avere un timestamp
                            .Variabili.Remove(v)
                            needAdd = True
                        End If

                        If needAdd Then
                            v = New Driver.Variabile()
                            v.Name = Driver.Variabile.TimestampName
                            v.TipoDati = Data.DatabaseDataType.db_datetime
                            .Variabili.Insert(0, v)
                        End If
                    End If
                End If
                ' Entry 0 of the trigger combo is stored as an empty TriggerVar; any other entry
                ' stores its text as the trigger variable name.
                If cmbCampSuTrigger.SelectedIndex = 0 Then
                    .TriggerVar = String.Empty
                Else
                    .TriggerVar = cmbCampSuTrigger.Text
                End If

                ' Indexes follow the order the items are added in form_Load. Index 0 leaves both
                ' flags false, 1 sets FallingEdge, and 2 sets OnChange.
                .FallingEdge = (cmbTriggerMode.SelectedIndex = 1)
                .OnChange = (cmbTriggerMode.SelectedIndex = 2)
            End With

            Me.DatabaseForm.AggiornaGrids(False)
        End If
        ' Clears the dirty flag and validates again. After a new device is added, its name equals
        ' the text box, so no uniqueness check runs.
        modifica(False)
        LandadorApplication.Modificato = True

        ' Refreshes the node label, so a renamed device shows its new name in the tree.
        mNodoDispositivo.UpdateName()
    End Sub

    Private Sub init()
        ' The bidirectional controls are moved onto the sampling controls' position because only
        ' one of the two pairs is visible at a time.
        cmbBidirectionalUpdate.Left = cmbSamplingTime.Left
        lblBidirectionalUpdateInterval.Top = lblSamplingTime.Top

        With NavigationBar
            Me.AcceptButton = .btnOK
            Me.CancelButton = .btnCancel

            ' Navigation bar buttons such as First, Next, Previous and Last call performScroll.
            .PerformScroll = AddressOf performScroll
        End With
    End Sub

    Private Sub rendering()
        ' The window takes the owner's background only when the owner uses a colour other than the
        ' system control colour.
        If Owner.BackColor = SystemColors.Control Then Exit Sub

        Me.BackColor = Owner.BackColor
    End Sub

    Private Sub form_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Icona
        Icon = LandadorApplication.Icon

        init()
        rendering()

        ' Trigger candidates come from the whole project, reached through the connection's parent.
        Dim availableTriggerVariables As List(Of String) = mConnessione.Parent.Project.GetListOfTriggers
        ControlUtils.LoadComboBox(cmbCampSuTrigger, availableTriggerVariables.ToArray) 'Carico le variabili valide su cui montare il trigger

        ' Sampling time uses SyncTimer's own interval table; the bidirectional interval uses the
        ' list built by getIntervalsDataTable.
        ControlUtils.SetDataSourceCombo(cmbSamplingTime, SyncTimer.GetIntervalsDataTable())
        ControlUtils.SetDataSourceCombo(cmbBidirectionalUpdate, getIntervalsDataTable())

        With cmbTriggerMode.Items
            .Add(Global.Landador.Risorse.TestiDatabase.TriggerModeFS)
            .Add(Global.Landador.Risorse.TestiDatabase.TriggerModeFD)
            .Add(Global.Landador.Risorse.TestiDatabase.TriggerModeChange)
        End With

        ' The combos must be filled first so that cancella and toFrm can set their values. Those
        ' settings raise change events that call modifica(True), which toFrm then resets.
        If mNuova Then
            cancella()
        Else
            toFrm()
        End If
        txtNome.Focus()

        ' chkActive and txtDescrizione stay enabled; they are the fields applicaDriverAvviato
        ' saves.
        If LandadorApplication.DriverAvviato Then
            txtNome.Enabled = False
            cmbSamplingTime.Enabled = False
            cmbCampSuTrigger.Enabled = False
            cmbTriggerMode.Enabled = False
            chkBidirectionalUpdate.Enabled = False
            cmbBidirectionalUpdate.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Builds an ID/Name table for combo binding. ID holds the enum's integer value, read back
    ''' through SelectedValue, and Name holds SyncTimer.IntervalsToString's text. Rows follow the
    ''' list order, from i1sec to i30min.
    ''' </summary>
    Private Shared Function getIntervalsDataTable() As DataTable
        Dim dt As New DataTable
        Dim row As DataRow

        dt.Columns.Add("ID", GetType(Integer))
        dt.Columns.Add("Name", GetType(String))

        Dim intervals As New List(Of SyncTimer.Intervals)
        intervals.Add(SyncTimer.Intervals.i1sec)
        intervals.Add(SyncTimer.Intervals.i2sec)
        intervals.Add(SyncTimer.Intervals.i3sec)
        intervals.Add(SyncTimer.Intervals.i4sec)
        intervals.Add(SyncTimer.Intervals.i5sec)
        intervals.Add(SyncTimer.Intervals.i6sec)
        intervals.Add(SyncTimer.Intervals.i10sec)
        intervals.Add(SyncTimer.Intervals.i12sec)
        intervals.Add(SyncTimer.Intervals.i15sec)
        intervals.Add(SyncTimer.Intervals.i20sec)
        intervals.Add(SyncTimer.Intervals.i30sec)
        intervals.Add(SyncTimer.Intervals.i1min)
        intervals.Add(SyncTimer.Intervals.i2min)
        intervals.Add(SyncTimer.Intervals.i3min)
        intervals.Add(SyncTimer.Intervals.i4min)
        intervals.Add(SyncTimer.Intervals.i5min)
        intervals.Add(SyncTimer.Intervals.i6min)
        intervals.Add(SyncTimer.Intervals.i10min)
        intervals.Add(SyncTimer.Intervals.i12min)
        intervals.Add(SyncTimer.Intervals.i15min)
        intervals.Add(SyncTimer.Intervals.i20min)
        intervals.Add(SyncTimer.Intervals.i30min)

        For Each interval As SyncTimer.Intervals In intervals
            row = dt.NewRow
            row(0) = CInt(interval)
            row(1) = SyncTimer.IntervalsToString(interval)
            dt.Rows.Add(row)
        Next
        Return dt
    End Function

#Region "Gestione degli eventi dei textbox"
    ''' <summary>
    ''' Each keystroke updates the error icon beside the name box, then modifica rechecks validity
    ''' and uniqueness.
    ''' </summary>
    Private Sub eventiValidating(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
     txtNome.TextChanged

        Dim t As Landador.Controlli.RegExTextBox2 = CType(sender, Landador.Controlli.RegExTextBox2)
        If (t.IsValid) Then
            Me.mEP.SetError(t, String.Empty)
        Else
            Me.mEP.SetError(t, t.GetErrorMessage)
        End If

        modifica(True)
    End Sub
#End Region

#Region "Eventi per l'help"
    Private Sub NavigationBar_ButtonHelpClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles NavigationBar.ButtonHelpClick
        ' The help topic is the form's Tag as text, so Tag must be set before help is requested.
        LandadorApplication.HTMLHelp.VisualizzaTopic(Me.Tag.ToString, Nothing)
    End Sub
#End Region

    Private Sub textbox_Enter(ByVal sender As Object, ByVal e As System.EventArgs)
        CType(sender, TextBox).SelectAll()
    End Sub

    Private Sub frm_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ' Stored in shared fields so the next dialog opens at this position.
        mLeft = Left
        mTop = Top
    End Sub

    ''' <summary>
    ''' Defaults for a new device: active, sampled mode every i30sec, bidirectional interval i1sec,
    ''' combo entry 0 for the trigger, and trigger mode 0.
    ''' </summary>
    Private Sub cancella()
        txtNome.Text = String.Empty
        chkActive.Checked = True
        chkBidirectionalUpdate.Checked = False
        cmbSamplingTime.SelectedValue = SyncTimer.Intervals.i30sec
        cmbBidirectionalUpdate.SelectedValue = SyncTimer.Intervals.i1sec
        cmbCampSuTrigger.SelectedIndex = 0
        txtDescrizione.Text = String.Empty
        cmbTriggerMode.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Saves the fields that stay editable while the driver runs; the existing-device path in
    ''' applica also uses it.
    ''' </summary>
    Private Sub applicaDriverAvviato()
        With mDispositivo
            .Attivo = chkActive.Checked
            .Description = txtDescrizione.Text
        End With
    End Sub

    ''' <summary>
    ''' Builds the device from the controls and seeds one mode variable: ID as INT32 when
    ''' bidirectional, Timestamp as db_datetime otherwise. applica keeps the same pair in step when
    ''' the mode changes.
    ''' </summary>
    Private Function getNewDisp() As Dispositivo
        Dim disp As New Dispositivo
        Dim var As Driver.Variabile

        With disp
            .Name = txtNome.Text
            .Attivo = chkActive.Checked
            .SamplingTime = CType(cmbSamplingTime.SelectedValue, SyncTimer.Intervals)

            .BidirectionalUpdate = chkBidirectionalUpdate.Checked
            .BidirectionalUpdateInterval = CType(cmbBidirectionalUpdate.SelectedValue, SyncTimer.Intervals)
            .Description = txtDescrizione.Text

            If cmbCampSuTrigger.SelectedIndex = 0 Then
                .TriggerVar = String.Empty
            Else
                .TriggerVar = cmbCampSuTrigger.Text
            End If

            .FallingEdge = (cmbTriggerMode.SelectedIndex = 1)
            .OnChange = (cmbTriggerMode.SelectedIndex = 2)
        End With

        If disp.BidirectionalUpdate Then
            var = New Driver.Variabile()
            var.Name = Driver.Variabile.IDName
            var.TipoDati = Data.DatabaseDataType.INT32
        Else
            var = New Driver.Variabile()
            var.Name = Driver.Variabile.TimestampName
            var.TipoDati = Data.DatabaseDataType.db_datetime
        End If

        disp.Variabili.Add(var)

        Return disp
    End Function

    ''' <summary>
    ''' Loads mDispositivo into the controls; used on load and after each scroll.
    ''' </summary>
    Private Sub toFrm()
        With mDispositivo
            txtNome.Text = .Name
            chkActive.Checked = .Attivo
            txtDescrizione.Text = .Description

            chkBidirectionalUpdate.Checked = .BidirectionalUpdate
            cmbSamplingTime.SelectedValue = .SamplingTime
            cmbBidirectionalUpdate.SelectedValue = .BidirectionalUpdateInterval
            ' A bidirectional device, or one with a blank trigger, shows entry 0, as in
            ' bidirectional mode the trigger controls are disabled.
            If .BidirectionalUpdate OrElse .TriggerVar.IsEmptyOrWhiteSpace Then
                cmbCampSuTrigger.SelectedIndex = 0
            Else
                cmbCampSuTrigger.Text = .TriggerVar
            End If

            ' FallingEdge is checked first, so if both flags are set the combo shows mode 1.
            If .FallingEdge Then
                cmbTriggerMode.SelectedIndex = 1
            ElseIf .OnChange Then
                cmbTriggerMode.SelectedIndex = 2
            Else
                cmbTriggerMode.SelectedIndex = 0
            End If
        End With
        ' Clears the dirty flag raised by the change events of the assignments above.
        modifica(False)
    End Sub

    ''' <summary>
    ''' Any editor change marks the form dirty and validates again.
    ''' </summary>
    Private Sub controlChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
        chkActive.CheckedChanged, _
        cmbSamplingTime.SelectedIndexChanged, txtDescrizione.TextChanged, cmbBidirectionalUpdate.SelectedIndexChanged, _
        cmbCampSuTrigger.SelectedIndexChanged, cmbTriggerMode.SelectedIndexChanged

        modifica(True)
    End Sub

    Private Sub chkBidirectionalUpdate_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkBidirectionalUpdate.CheckedChanged
        ' Shows the bidirectional interval in bidirectional mode and the sampling time otherwise.
        cmbBidirectionalUpdate.Visible = chkBidirectionalUpdate.Checked
        lblBidirectionalUpdateInterval.Visible = chkBidirectionalUpdate.Checked

        cmbSamplingTime.Visible = Not chkBidirectionalUpdate.Checked
        lblSamplingTime.Visible = Not chkBidirectionalUpdate.Checked

        ' Trigger controls are disabled in bidirectional mode or while the driver runs. Disabling
        ' resets the trigger to entry 0, so applica then stores an empty TriggerVar.
        cmbCampSuTrigger.Enabled = Not (chkBidirectionalUpdate.Checked OrElse LandadorApplication.DriverAvviato)
        cmbTriggerMode.Enabled = cmbCampSuTrigger.Enabled

        If Not cmbCampSuTrigger.Enabled Then cmbCampSuTrigger.SelectedIndex = 0

        modifica(True)
    End Sub

    Private Sub modifica(ByVal modificato As Boolean)
        ' InitializeComponent runs before mConnessione is assigned and may raise change events;
        ' this guard skips validation in that window.
        If mConnessione Is Nothing Then Exit Sub

        mModificato = modificato

        Dim ok As Boolean = txtNome.IsValid

        ' Uniqueness is checked only when the name would be new in the connection: always for a
        ' new device, and for an existing one only when the text differs from its stored name. For
        ' example, renaming "A" to "B" while "B" exists makes ok false.
        If mNuova Then
            ok = ok AndAlso Not mConnessione.IsPresent(txtNome.Text)
        ElseIf mDispositivo IsNot Nothing AndAlso txtNome.Text <> mDispositivo.Name Then
            ok = ok AndAlso Not mConnessione.IsPresent(txtNome.Text)
        End If
        mIsOK = ok
        ' The position and count let the navigation bar enable its moves; elementIndex is -1 while
        ' a new device is not yet in the list.
        NavigationBar.UpdateNavButtons(elementIndex, elementsCount, ok, modificato)
    End Sub

    ''' <summary>
    ''' Restituisce il dispositivo a cui si riferisce questa finestra di dialogo.
    ''' </summary>
    Public ReadOnly Property Dispositivo() As Dispositivo
        Get
            Return mDispositivo
        End Get
    End Property

    Public ReadOnly Property NodoConnessione() As NodoConnessione
        Get
            Return mNodoConnessione
        End Get
    End Property

    Public ReadOnly Property NodoDispositivo() As NodoDispositivo
        Get
            Return mNodoDispositivo
        End Get
    End Property

    Private ReadOnly Property elementsCount() As Integer
        Get
            ' Number of devices in the connection, used as the upper bound for navigation.
            Return mConnessione.Dispositivi.Count
        End Get
    End Property

    Private ReadOnly Property elementIndex() As Integer
        Get
            ' -1 when mDispositivo is Nothing or is not in the connection's list.
            Return mConnessione.Dispositivi.IndexOf(mDispositivo)
        End Get
    End Property

    Private Sub frm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Moving would save pending edits through doScroll, so navigation is blocked while
        ' validation fails.
        If Not mIsOK Then Exit Sub

        If e.KeyCode = Keys.PageDown Then
            Dim index As Integer = elementIndex

            ' With 3 devices, PageDown at index 2 does nothing, and PageUp at index 0 does
            ' nothing.
            If index < elementsCount - 1 Then doScroll(index + 1)
        ElseIf e.KeyCode = Keys.PageUp Then
            Dim index As Integer = elementIndex

            If index > 0 Then
                doScroll(index - 1)
            End If
        End If
    End Sub

    Private Sub doScroll(ByVal index As Integer)
        ' Pending edits go to the current device before it is replaced, so moving never drops
        ' changes.
        If mModificato Then
            applica()
        End If

        ' The node and the device are read at the same index; toFrm then loads the device and
        ' clears the dirty flag.
        mNodoDispositivo = CType(mNodoConnessione.Nodes(index), NodoDispositivo)
        mDispositivo = mConnessione.Dispositivi(index)
        toFrm()
        txtNome.Select()
    End Sub

    Private Sub performScroll(ByVal type As NavigationBar.PerformScrollType)
        ' Next and Previous are not bounds-checked here, unlike the PageDown and PageUp keys.
        Select Case type
            Case NavigationBar.PerformScrollType.First
                ' First goes to index 0 and Last to elementsCount - 1; with no devices, Last asks
                ' for index -1.
                doScroll(0)
            Case NavigationBar.PerformScrollType.Next
                doScroll(elementIndex + 1)
            Case NavigationBar.PerformScrollType.Previous
                doScroll(elementIndex - 1)
            Case NavigationBar.PerformScrollType.Last
                doScroll(elementsCount - 1)
        End Select
    End Sub
End Class
End Namespace
