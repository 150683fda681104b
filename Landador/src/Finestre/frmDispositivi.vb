' Edits one device of a connection: it either creates a new device or changes an existing one, and
' lets the user step through the connection's devices in place. On load the controls are filled
' from the device by toFrm or with defaults by cancella. Every edit goes through modifica, which
' marks the form dirty, checks that the name is valid and unique in the connection, and refreshes
' the navigation buttons. applica writes the controls back to the device and the tree, and
' doScroll applies any pending changes before loading another device. The window position is kept
' in shared fields, so the next instance opens where the last one closed.
Imports Landador.Controlli
Imports Landador.Driver
Imports Landador.Extensions
Imports System.ComponentModel

Namespace Finestre
Friend Class frmDispositivi

    ''' <summary>
    ''' Shared by all instances. When both this and mTop are -1, no position has been saved yet and
    ''' the designer's start position is used.
    ''' </summary>
    Private Shared mLeft As Integer = -1
    Private Shared mTop As Integer = -1

    Private mLandadorApplication As LandadorApplication
    Private mDispositivo As Landador.Driver.Dispositivo
    Private mConnessione As Landador.Driver.Connessione
    Private mNodoDispositivo As NodoDispositivo
    Private mNodoConnessione As NodoConnessione
    ''' <summary>
    ''' mNuova is True until the first applica creates the device. mModificato flags unsaved edits.
    ''' mIsOK holds the last validation result from modifica.
    ''' </summary>
    Private mNuova, mModificato, mIsOK As Boolean
    Private mEP As ErrorProvider = New ErrorProvider

    Public Sub New(ByVal ma As Landador.LandadorApplication, ByVal conn As NodoConnessione, ByVal disp As NodoDispositivo)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        mLandadorApplication = ma
        mNodoConnessione = conn
        ' conn must not be Nothing, since its Connessione is read at once.
        mConnessione = mNodoConnessione.Connessione
        mNodoDispositivo = disp
        If disp IsNot Nothing Then mDispositivo = mNodoDispositivo.Dispositivo
        ' A Nothing disp puts the form in create mode. mDispositivo then stays Nothing until
        ' getNewDisp builds the device.
        mNuova = disp Is Nothing
        posizionaFinestra()
    End Sub

    Public Sub New(ByVal ma As Landador.LandadorApplication, ByVal conn As NodoConnessione)
        Me.New(ma, conn, Nothing)
    End Sub

    Private Sub posizionaFinestra()
        ' The manual position is used only after frm_Closing has stored one.
        If Not (mLeft = -1 And mTop = -1) Then
            StartPosition = FormStartPosition.Manual
            Left = mLeft
            Top = mTop
        End If
    End Sub

    Private Sub NavigationBar_ButtonHelpClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles NavigationBar.ButtonHelpClick
        mLandadorApplication.HTMLHelp.VisualizzaTopic(Me.Tag.ToString, Nothing)
    End Sub

    Private Sub NavigationBar_ButtonOkClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles NavigationBar.ButtonOkClick
        ' OK saves only when there are edits and the name passed validation. Otherwise it just
        ' closes.
        If mModificato AndAlso mIsOK Then applica()
        Me.Close()
    End Sub

    Private Sub NavigationBar_ButtonApplyClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles NavigationBar.ButtonApplyClick
        applica()
    End Sub

    Private Sub applica()
        ' While the driver runs, only the fields in applicaDriverAvviato are written. The name and
        ' address are not written, and their controls are disabled in form_Load.
        If mLandadorApplication.DriverAvviato Then
            applicaDriverAvviato()
        Else
            If mNuova Then
                ' The device is added to both the connection's list and the tree. elementIndex and
                ' the tree-based scrolling rely on the two staying in the same order.
                mDispositivo = getNewDisp()
                mConnessione.Dispositivi.Add(mDispositivo)
                mNodoDispositivo = New NodoDispositivo(mDispositivo)
                mNodoConnessione.Nodes.Add(mNodoDispositivo)
                mNodoDispositivo.TreeView.SelectedNode = mNodoDispositivo
                ' Clearing the flag makes later applies update this same device instead of adding
                ' another.
                mNuova = False
            Else
                mDispositivo.Name = txtNome.Text
                mDispositivo.Indirizzo = txtIndirizzo.Value
                applicaDriverAvviato()
            End If
        End If
        ' Runs after the device is updated, so the name is compared with the saved name and no
        ' longer counts as a clash with itself.
        modifica(False)
        mLandadorApplication.Modificato = True
        ' Refreshes the tree label after a possible rename.
        mNodoDispositivo.UpdateName()
    End Sub

    Private Sub init()
        Me.AcceptButton = NavigationBar.btnOK
        Me.CancelButton = NavigationBar.btnCancel
        txtIndirizzo.AddMinMaxToToolTip(TT, Driver.Dispositivo.IndirizzoMin, Driver.Dispositivo.IndirizzoMax)
        txtTimeout.AddMinMaxToToolTip(TT, Driver.Dispositivo.TimeoutMin, Driver.Dispositivo.TimeoutMax)
        txtWatchTime.AddMinMaxToToolTip(TT, Driver.Dispositivo.WatchTimeMin, Driver.Dispositivo.WatchTimeMax)
        txtMaxByteData.AddMinMaxToToolTip(TT, Driver.Dispositivo.MaxByteDataMin, Driver.Dispositivo.MaxByteDataMax)
        txtRefreshTime.AddMinMaxToToolTip(TT, Driver.Variabile.RefreshTimeMin, Driver.Variabile.RefreshTimeMax)
        ' Retry choices are the strings "0" to "8". Values are matched and parsed as text by
        ' cancella, toFrm and applica.
        For i As Integer = 0 To 8
            cmbMaxRetries.Items.Add(i.ToString)
        Next
        ' The navigation bar calls back into performScroll for First, Next, Previous and Last.
        NavigationBar.PerformScroll = AddressOf performScroll
    End Sub

    Private Sub rendering()
        ' Reads Owner, so the form must be shown with an owner. A non-default owner colour is
        ' copied to this form.
        If Not (Owner.BackColor = SystemColors.Control) Then Me.BackColor = Owner.BackColor
    End Sub

    Private Sub form_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Icon = AssemblyVersion.Icon
        init()
        rendering()
        If mNuova Then
            cancella()
        Else
            toFrm()
        End If
        txtNome.Select()
        ' Identity and byte-order controls are locked while the driver runs. The disabled swap
        ' checkboxes keep their loaded values, so applicaDriverAvviato writes them back unchanged.
        If mLandadorApplication.DriverAvviato Then
            txtNome.Enabled = False
            txtIndirizzo.Enabled = False
            chkSwapByte.Enabled = False
            chkSwapDword.Enabled = False
            chkSwapWord.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Only txtNome is wired here. It shows or clears the error icon from the control's own check,
    ''' then marks the form dirty.
    ''' </summary>
    Private Sub eventiValidating(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtNome.TextChanged
        Dim toCheck As RegExTextBox2 = CType(sender, RegExTextBox2)
        If toCheck.IsValid = True Then
            Me.mEP.SetError(toCheck, String.Empty)
        Else
            mEP.SetError(toCheck, toCheck.GetErrorMessage)
        End If
        modifica(True)
    End Sub

    Private Sub textbox_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDescrizione.Enter
        selectText(sender)
    End Sub

    Private Sub frm_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Saved into the shared fields so the next instance opens at the same place.
        mLeft = Left
        mTop = Top
    End Sub

    Private Sub cancella()
        txtNome.Text = String.Empty
        txtDescrizione.Text = String.Empty
        ' SetValue, because Mono's NumericUpDown does not read a Text set in code back into Value.
        txtIndirizzo.SetValue(0)
        ' A string, because the items were added as strings in init.
        cmbMaxRetries.SelectedItem = "3"
        txtTimeout.SetValue(1000)
        txtWatchTime.SetValue(30)
        txtMaxByteData.SetValue(32)
        chkAttivo.Checked = True
        chkEnableRefreshTime.Checked = False
        txtRefreshTime.SetValue(1000)
        chkUseFC05WriteCoil.Checked = False
        chkUseFC06WriteRegister.Checked = False
    End Sub

    Private Sub applicaDriverAvviato()
        With mDispositivo
            ' Parses the selected text back to a number. SelectedItem must not be Nothing here.
            .Retries = Integer.Parse(cmbMaxRetries.SelectedItem.ToString)
            .Timeout = txtTimeout.Value
            .WatchTime = txtWatchTime.Value
            ' Rounds down to an even count: 33 becomes 16*2 = 32, and 31 becomes 30. The rounded
            ' value goes back to the control, which raises ValueChanged. The modifica(False) in
            ' applica then clears the dirty flag again.
            txtMaxByteData.Value = (CInt(txtMaxByteData.Value) \ 2) * 2
            .MaxByteData = txtMaxByteData.Value
            .Description = txtDescrizione.Text
            .Attivo = chkAttivo.Checked
            .SwapByte = chkSwapByte.Checked
            .SwapWord = chkSwapWord.Checked
            .SwapDword = chkSwapDword.Checked
            .EnableRefreshTime = chkEnableRefreshTime.Checked
            .RefreshTime = txtRefreshTime.Value
            .UseFC05WriteCoil = chkUseFC05WriteCoil.Checked
            .UseFC06WriteRegister = chkUseFC06WriteRegister.Checked
        End With
    End Sub

    ''' <summary>
    ''' Builds a device from every control, including the name and address, which
    ''' applicaDriverAvviato leaves out.
    ''' </summary>
    Private Function getNewDisp() As Landador.Driver.Dispositivo
        getNewDisp = New Landador.Driver.Dispositivo
        With getNewDisp
            .Name = txtNome.Text
            .Indirizzo = txtIndirizzo.Value
            .Retries = Integer.Parse(cmbMaxRetries.SelectedItem.ToString)
            .Timeout = txtTimeout.Value
            .WatchTime = txtWatchTime.Value
            txtMaxByteData.Value = (CInt(txtMaxByteData.Value) \ 2) * 2
            .MaxByteData = txtMaxByteData.Value
            .Attivo = chkAttivo.Checked
            .Description = txtDescrizione.Text
            .SwapByte = chkSwapByte.Checked
            .SwapWord = chkSwapWord.Checked
            .SwapDword = chkSwapDword.Checked
            .EnableRefreshTime = chkEnableRefreshTime.Checked
            .RefreshTime = txtRefreshTime.Value
            .UseFC05WriteCoil = chkUseFC05WriteCoil.Checked
            .UseFC06WriteRegister = chkUseFC06WriteRegister.Checked
        End With
    End Function

    ''' <summary>
    ''' Setting the controls fires their change handlers, which call modifica(True). The call below
    ''' then resets the form to unmodified.
    ''' </summary>
    Private Sub toFrm()
        With mDispositivo
            txtNome.Text = .Name
            txtDescrizione.Text = .Description
            txtIndirizzo.SetValue(.Indirizzo)
            cmbMaxRetries.SelectedItem = .Retries.ToString
            txtTimeout.SetValue(.Timeout)
            txtWatchTime.SetValue(.WatchTime)
            txtMaxByteData.SetValue(.MaxByteData)
            chkAttivo.Checked = .Attivo
            chkEnableRefreshTime.Checked = .EnableRefreshTime
            txtRefreshTime.SetValue(.RefreshTime)
            chkSwapByte.Checked = .SwapByte
            chkSwapWord.Checked = .SwapWord
            chkSwapDword.Checked = .SwapDword
            chkUseFC05WriteCoil.Checked = .UseFC05WriteCoil
            chkUseFC06WriteRegister.Checked = .UseFC06WriteRegister
        End With
        Me.modifica(False)
        ' Highlights the text of whichever control has focus, if it is a plain or RegExTextBox2
        ' box.
        selectText(Me.ActiveControl)
    End Sub

    ''' <summary>
    ''' Any edit to these controls marks the form dirty and re-runs validation.
    ''' </summary>
    Private Sub controlChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
        txtIndirizzo.ValueChanged, txtTimeout.ValueChanged, txtMaxByteData.ValueChanged, _
        txtWatchTime.ValueChanged, chkAttivo.CheckedChanged, _
        cmbMaxRetries.SelectedIndexChanged, txtDescrizione.TextChanged, chkSwapByte.CheckedChanged, _
        chkSwapWord.CheckedChanged, chkSwapDword.CheckedChanged, chkEnableRefreshTime.CheckedChanged, _
        txtRefreshTime.ValueChanged, chkUseFC05WriteCoil.CheckedChanged, chkUseFC06WriteRegister.CheckedChanged
        modifica(True)
    End Sub

    Private Sub modifica(ByVal modificato As Boolean)
        mModificato = modificato
        ' The name must pass its own pattern check. Uniqueness is checked only for a new device or
        ' when the name differs from the stored one, so a device never clashes with its own name.
        Dim ok As Boolean = txtNome.IsValid
        If mNuova Then
            ok = ok AndAlso Not mConnessione.IsPresent(txtNome.Text)
        ElseIf txtNome.Text <> mDispositivo.Name Then
            ok = ok AndAlso Not mConnessione.IsPresent(txtNome.Text)
        End If
        mIsOK = ok
        ' For a device not yet created, elementIndex is -1 because it is not in Dispositivi.
        NavigationBar.UpdateNavButtons(elementIndex, elementsCount, ok, modificato)
    End Sub

    Private Sub selectText(ByVal c As Object)
        If c Is Nothing Then Exit Sub
        ' Compares exact types, so other TextBox subclasses are not selected.
        If c.GetType Is GetType(TextBox) OrElse c.GetType Is GetType(RegExTextBox2) Then
            CType(c, TextBox).SelectAll()
        End If
    End Sub

    Public ReadOnly Property Dispositivo() As Dispositivo
        Get
            Return mDispositivo
        End Get
    End Property

    Private ReadOnly Property elementsCount() As Integer
        Get
            Return mConnessione.Dispositivi.Count
        End Get
    End Property

    Private ReadOnly Property elementIndex() As Integer
        Get
            ' -1 while the device is new or not in the list.
            Return mConnessione.Dispositivi.IndexOf(mDispositivo)
        End Get
    End Property

    Private Sub frm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' Page Up and Page Down move between devices only while the name is valid, and stop at the
        ' first and last device.
        If mIsOK Then
            If e.KeyCode = Windows.Forms.Keys.PageDown Then
                Dim currentIndex As Integer = elementIndex
                If currentIndex < elementsCount - 1 Then
                    doScroll(currentIndex + 1)
                End If
            ElseIf e.KeyCode = Windows.Forms.Keys.PageUp Then
                Dim currentIndex As Integer = elementIndex
                If currentIndex > 0 Then
                    doScroll(currentIndex - 1)
                End If
            End If
        End If
    End Sub

    Private Sub doScroll(ByVal index As Integer)
        ' Unsaved edits are applied before switching, so they are not lost. The tree node and the
        ' device are both taken at the same index.
        If mModificato Then applica()
        mNodoDispositivo = DirectCast(mNodoConnessione.Nodes(index), NodoDispositivo)
        mDispositivo = mConnessione.Dispositivi(index)
        toFrm()
        txtNome.Select()
    End Sub

    Private Sub performScroll(ByVal type As NavigationBar.PerformScrollType)
        Select Case type
            Case NavigationBar.PerformScrollType.First
                doScroll(0)
            Case NavigationBar.PerformScrollType.Next
                ' The target is relative to the current device: from index 2, Next loads 3 and
                ' Previous loads 1.
                doScroll(elementIndex + 1)
            Case NavigationBar.PerformScrollType.Previous
                doScroll(elementIndex - 1)
            Case NavigationBar.PerformScrollType.Last
                doScroll(elementsCount - 1)
        End Select
    End Sub

End Class
End Namespace
