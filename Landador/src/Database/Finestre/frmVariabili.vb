' Dialog that creates or edits one Variabile in a device's Variabili list; it is opened with the
' device's tree node and, when editing, the variable, where Nothing means a new one. Every field
' change goes through modifica, which rechecks that the name is valid and unique and updates the
' navigation and duplicate buttons. applica writes the fields back into the list and refreshes the
' grids of the owning frmDatabaseMain. PageUp, PageDown and the navigation bar move between
' variables of the same device and apply pending edits first. The Owner must be a frmDatabaseMain,
' and the window position is kept in shared fields across instances.
Imports Landador.Data
Imports Landador.Controlli
Imports Landador.RegularExpressions
Imports Landador.RegularExpressions.RegExp
Imports Landador.Database.Driver
Imports Landador.Utils.ControlUtils
Imports Landador.Extensions
Imports Landador.McLog

Namespace Database.Finestre
Friend Class frmVariabili : Inherits Form

#Region " Variables "
    Private mDispositivo As Dispositivo
    Private mVariabile As Variabile
    Private mNodoDispositivo As NodoDispositivo
    Private mNuova As Boolean
    Private mModificato As Boolean
    Private mIsOK As Boolean
    Private mEP As New ErrorProvider()

    ''' <summary>
    ''' Shared by all instances; -1 in both means no position has been saved yet, so the designer's
    ''' StartPosition is used.
    ''' </summary>
    Private Shared mLeft As Integer = -1
    Private Shared mTop As Integer = -1
#End Region

#Region " Properties "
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
    Public ReadOnly Property DatabaseForm() As frmDatabaseMain
        Get
            Return DirectCast(Owner, frmDatabaseMain)
        End Get
    End Property
#End Region

#Region " Constructor "
    ''' <summary>
    ''' Passing Nothing as var puts the form in new-variable mode; mNuova stays True until the first
    ''' applica adds the variable to the list.
    ''' </summary>
    Public Sub New(ByVal disp As NodoDispositivo, ByVal var As Landador.Database.Driver.Variabile)
        MyBase.New()
        InitializeComponent()
        mNodoDispositivo = disp
        mDispositivo = mNodoDispositivo.Dispositivo
        mVariabile = var
        mNuova = (var Is Nothing)
        posizionaFinestra()
    End Sub

    Public Sub New(ByVal disp As NodoDispositivo)
        Me.New(disp, Nothing)
    End Sub

#End Region

    Private Sub posizionaFinestra()
        ' The saved position is skipped only when both values are still -1; frm_Closing sets them
        ' together.
        If (Not (mLeft = -1 AndAlso mTop = -1)) Then
            StartPosition = FormStartPosition.Manual
            Left = mLeft
            Top = mTop
        End If
    End Sub



    Private Sub NavigationBar_ButtonOkClick(ByVal sender As Object, ByVal e As EventArgs) Handles NavigationBar.ButtonOkClick
        ' Edits are applied only when something changed and the name passed validation; otherwise
        ' the dialog closes without saving but still returns OK.
        If (mModificato And mIsOK) Then applica()
        DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
    Private Sub NavigationBar_ButtonApplyClick(ByVal sender As Object, ByVal e As EventArgs) Handles NavigationBar.ButtonApplyClick
        applica()
    End Sub
    ''' <summary>
    ''' While the driver is running, only the description of the current variable is written.
    ''' Otherwise a new Variabile is built from the fields: a new one is appended, and an existing
    ''' one is replaced at its own index, so list order and navigation positions stay the same.
    ''' </summary>
    Private Sub applica()
        If LandadorApplication.DriverAvviato Then
            applicaDriverAvviato()
        Else
            Dim newVarDef As Variabile
            newVarDef = getNew()
            If (mNuova) Then
                mVariabile = newVarDef
                mDispositivo.Variabili.Add(mVariabile)
                mNuova = False
            Else
                Dim idx As Integer = mDispositivo.Variabili.IndexOf(mVariabile)
                mDispositivo.Variabili.Remove(mVariabile)
                mVariabile = newVarDef
                mDispositivo.Variabili.Insert(idx, mVariabile)
                mVariabile.Name = txtNome.Text
                applicaDriverAvviato()
            End If
        End If
        modifica(False)
        LandadorApplication.Modificato = True
        DatabaseForm.AggiornaGrids(False)
        DatabaseForm.GridSelection(elementIndex + 1)
    End Sub
    Private Sub init()
        With NavigationBar
            AcceptButton = .btnOK
            CancelButton = .btnCancel
        End With

        txtLunghezza.AddMinMaxToToolTip(TT, Driver.Variabile.LengthMin, Driver.Variabile.LengthMax)

        With modMain.Config
            SetDataSourceCombo(cmbDataType, .Definition.ElencoTipoDati)
        End With

        ' The navigation bar calls back into performScroll for its First, Next, Previous and Last
        ' buttons.
        NavigationBar.PerformScroll = AddressOf performScroll
    End Sub
    Private Sub rendering()
        If (Owner.BackColor <> SystemColors.Control) Then BackColor = Owner.BackColor
    End Sub
    Private Sub form_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Icon = LandadorApplication.Icon
        init()
        rendering()

        ' A new variable starts from defaults (INT32, length 32, empty name and description); an
        ' existing one is loaded from mVariabile.
        If mNuova Then cancella() Else toFrm()

        txtNome.Focus()
        ' While the driver is running, name and data type are locked, because applica then writes
        ' only the description.
        If LandadorApplication.DriverAvviato Then
            txtNome.Enabled = False
            cmbDataType.Enabled = False
        End If
    End Sub


    ''' <summary>
    ''' Shows the regex error next to txtNome; sender must be a RegExTextBox2, or DirectCast throws.
    ''' </summary>
    Private Sub eventiValidating(ByVal sender As Object, ByVal e As EventArgs) Handles txtNome.TextChanged
        Dim ctl As RegExTextBox2 = DirectCast(sender, RegExTextBox2)
        If ctl.IsValid Then mEP.SetError(ctl, String.Empty) Else mEP.SetError(ctl, ctl.GetErrorMessage)
        modifica(True)
    End Sub
    Private Sub NavigationBar_ButtonHelpClick(ByVal sender As Object, ByVal e As EventArgs) Handles NavigationBar.ButtonHelpClick
        LandadorApplication.HTMLHelp.VisualizzaTopic(Me.Tag.ToString, Nothing)
    End Sub

    Private Sub textbox_Enter(ByVal sender As Object, ByVal e As EventArgs)
        DirectCast(sender, TextBox).SelectAll()
    End Sub
    ''' <summary>
    ''' Saving the position here makes the next frmVariabili open where this one was closed.
    ''' </summary>
    Private Sub frm_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        mLeft = Left
        mTop = Top
    End Sub

    Private Sub cancella()
        txtNome.Text = String.Empty
        cmbDataType.SelectedValue = DatabaseDataType.INT32
        txtLunghezza.SetValue(32)
        txtDescrizione.Text = String.Empty
    End Sub
    Private Sub applicaDriverAvviato()
        If mVariabile IsNot Nothing Then mVariabile.Description = txtDescrizione.Text
    End Sub
    Private Function getNew() As Variabile
        ' TipoDati is stored as the integer value of the selected DatabaseDataType.
        Return New Landador.Database.Driver.Variabile With {.Name = txtNome.Text, .TipoDati = DirectCast(cmbDataType.SelectedValue, Integer), .Length = txtLunghezza.IntegerValue, .Description = txtDescrizione.Text}
    End Function
    Private Sub toFrm()
        With mVariabile
            txtNome.Text = .Name
            cmbDataType.SelectedValue = .TipoDati
            txtLunghezza.SetValue(.Length)
            txtDescrizione.Text = .Description
            ' The timestamp variable on a non-bidirectional device, or the ID variable on a
            ' bidirectional one, keeps its name and type fixed.
            If (Not .Dispositivo.BidirectionalUpdate AndAlso .Name = Driver.Variabile.TimestampName) OrElse (.Dispositivo.BidirectionalUpdate AndAlso .Name = Driver.Variabile.IDName) Then
                txtNome.Enabled = False
                cmbDataType.Enabled = False
            End If
        End With

        modifica(False)
        DatabaseForm.GridSelection(elementIndex + 1)
    End Sub
    Private Sub cmbDataType_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbDataType.SelectedIndexChanged
        If cmbDataType.SelectedIndex <> -1 Then
            modifica(True)
            ' Length only matters for String; other types hide the field but keep its value, which
            ' getNew still copies.
            txtLunghezza.Visible = DirectCast(cmbDataType.SelectedValue, DatabaseDataType) = DatabaseDataType.String
            lblLunghezza.Visible = txtLunghezza.Visible
        End If
    End Sub
    Private Sub controlChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtDescrizione.TextChanged, txtNome.TextChanged, txtLunghezza.TextChanged
        modifica(True)
    End Sub

    Private Sub modifica(ByVal modificato As Boolean)
        ' Control events raised before the constructor sets mDispositivo stop here.
        If mDispositivo Is Nothing Then Exit Sub
        mModificato = modificato
        Dim OK As Boolean = txtNome.IsValid
        ' Uniqueness is checked only for a new name or a changed one, so an unchanged name does
        ' not clash with itself. Example: editing "A" and leaving "A" is OK, but typing "B" while
        ' the device already has "B" is not.
        If mNuova Then
            OK = OK AndAlso Not mDispositivo.IsPresent(txtNome.Text)
        ElseIf (mVariabile IsNot Nothing AndAlso (txtNome.Text <> mVariabile.Name)) Then
            OK = OK AndAlso Not mDispositivo.IsPresent(txtNome.Text)
        End If
        mIsOK = OK

        NavigationBar.UpdateNavButtons(elementIndex, elementsCount, OK, modificato)
        ' Duplicating needs a valid variable that is already saved in the list, with no pending
        ' edits, and a stopped driver.
        btnDuplica.Enabled = OK AndAlso Not modificato AndAlso Not modMain.LandadorApplication.DriverAvviato AndAlso Not mNuova
    End Sub

    Public ReadOnly Property Dispositivo() As Dispositivo
        Get
            Return mDispositivo
        End Get
    End Property
    Friend ReadOnly Property NodoDispositivo() As NodoDispositivo
        Get
            Return mNodoDispositivo
        End Get
    End Property
    Public ReadOnly Property Variabile() As Landador.Database.Driver.Variabile
        Get
            Return mVariabile
        End Get
    End Property
    Private ReadOnly Property elementsCount() As Integer
        Get
            Return mDispositivo.Variabili.Count
        End Get
    End Property
    Private ReadOnly Property elementIndex() As Integer
        Get
            ' Returns -1 while a new variable is not yet in the list.
            Return mDispositivo.Variabili.IndexOf(mVariabile)
        End Get
    End Property


    Private Sub frm_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles MyBase.KeyDown
        ' Paging is blocked while the name is invalid, because doScroll may apply the pending
        ' edits.
        If mIsOK Then
            If e.KeyCode = Keys.PageDown Then
                Dim i As Integer = elementIndex
                If (i < elementsCount - 1) Then doScroll(i + 1)
            ElseIf e.KeyCode = Keys.PageUp Then
                Dim i As Integer = elementIndex
                If (i > 0) Then doScroll(i - 1)
            End If
        End If
    End Sub
    Private Sub doScroll(ByVal index As Integer)
        ' Pending edits are applied before the target is loaded, so they are not lost; index must
        ' lie within the list.
        If mModificato Then applica()
        mVariabile = mDispositivo.Variabili.Item(index)
        toFrm()
        txtNome.Select()
    End Sub
    Private Sub performScroll(ByVal type As NavigationBar.PerformScrollType)
        Select Case type
            Case NavigationBar.PerformScrollType.First : doScroll(0)
            Case NavigationBar.PerformScrollType.Next : doScroll(elementIndex + 1)
            Case NavigationBar.PerformScrollType.Previous : doScroll(elementIndex - 1)
            Case NavigationBar.PerformScrollType.Last : doScroll(elementsCount - 1)
        End Select
    End Sub

    Private Sub btnDuplica_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnDuplica.Click
        ' The clone gets a name made unique within the device, is appended and becomes the current
        ' variable. doScroll then loads it, and nothing is pending, because the button is only
        ' enabled when the form is unmodified.
        Dim newVar As Variabile = mVariabile.DeepClone
        newVar.Name = mDispositivo.GetUniqueVarName(newVar.Name)
        mDispositivo.Variabili.Add(newVar)
        mVariabile = newVar
        DatabaseForm.AggiornaGrids(False)
        doScroll(mDispositivo.Variabili.Count - 1)
        txtNome.Focus()
        LandadorApplication.Modificato = True
    End Sub

End Class
End Namespace
