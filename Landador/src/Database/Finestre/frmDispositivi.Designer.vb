Namespace Database.Finestre
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDispositivi
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents lblNome As System.Windows.Forms.Label
    Friend WithEvents txtNome As Landador.Controlli.RegExTextBox2
    Friend WithEvents TT As System.Windows.Forms.ToolTip
    Friend WithEvents txtDescrizione As System.Windows.Forms.TextBox
    Friend WithEvents lblDescrizione As System.Windows.Forms.Label
    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla mediante l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDispositivi))
        Me.lblNome = New System.Windows.Forms.Label
        Me.TT = New System.Windows.Forms.ToolTip(components)
        Me.txtDescrizione = New System.Windows.Forms.TextBox
        Me.txtNome = New Landador.Controlli.RegExTextBox2
        Me.chkActive = New System.Windows.Forms.CheckBox
        Me.lblDescrizione = New System.Windows.Forms.Label
        Me.NavigationBar = New Landador.Controlli.NavigationBar
        Me.lblActive = New System.Windows.Forms.Label
        Me.cmbSamplingTime = New Landador.Controlli.ComboBoxEx2
        Me.lblSamplingTime = New System.Windows.Forms.Label
        Me.lblBidirectionalUpdate = New System.Windows.Forms.Label
        Me.chkBidirectionalUpdate = New System.Windows.Forms.CheckBox
        Me.lblBidirectionalUpdateComment = New System.Windows.Forms.Label
        Me.cmbBidirectionalUpdate = New Landador.Controlli.ComboBoxEx2
        Me.lblBidirectionalUpdateInterval = New System.Windows.Forms.Label
        Me.cmbCampSuTrigger = New Landador.Controlli.ComboBoxEx2
        Me.lblCampSuTrigger = New System.Windows.Forms.Label
        Me.lblTriggerMode = New System.Windows.Forms.Label
        Me.cmbTriggerMode = New Landador.Controlli.ComboBoxEx2
        Me.SuspendLayout()
        '
        'lblNome
        '
        resources.ApplyResources(Me.lblNome, "lblNome")
        Me.lblNome.Name = "lblNome"
        '
        'TT
        '
        '
        'txtDescrizione
        '
        resources.ApplyResources(Me.txtDescrizione, "txtDescrizione")
        Me.txtDescrizione.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtDescrizione.Name = "txtDescrizione"
        Me.TT.SetToolTip(Me.txtDescrizione, resources.GetString("txtDescrizione.ToolTip"))
        '
        'txtNome
        '
        Me.txtNome.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.txtNome, "txtNome")
        Me.txtNome.Name = "txtNome"
        Me.txtNome.Pattern = "^((\w{1,32}))$"
        Me.txtNome.RegExMsgType = Landador.RegularExpressions.RegExp.Patterns.Tag
        Me.txtNome.RegExType = Landador.RegularExpressions.RegExp.Patterns.Tag
        Me.TT.SetToolTip(Me.txtNome, resources.GetString("txtNome.ToolTip"))
        '
        'chkActive
        '
        resources.ApplyResources(Me.chkActive, "chkActive")
        Me.chkActive.Name = "chkActive"
        '
        'lblDescrizione
        '
        resources.ApplyResources(Me.lblDescrizione, "lblDescrizione")
        Me.lblDescrizione.Name = "lblDescrizione"
        '
        'NavigationBar
        '
        resources.ApplyResources(Me.NavigationBar, "NavigationBar")
        Me.NavigationBar.Name = "NavigationBar"
        '
        'lblActive
        '
        resources.ApplyResources(Me.lblActive, "lblActive")
        Me.lblActive.Name = "lblActive"
        '
        'cmbSamplingTime
        '
        Me.cmbSamplingTime.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSamplingTime.FormattingEnabled = True
        resources.ApplyResources(Me.cmbSamplingTime, "cmbSamplingTime")
        Me.cmbSamplingTime.Name = "cmbSamplingTime"
        '
        'lblSamplingTime
        '
        resources.ApplyResources(Me.lblSamplingTime, "lblSamplingTime")
        Me.lblSamplingTime.Name = "lblSamplingTime"
        '
        'lblBidirectionalUpdate
        '
        resources.ApplyResources(Me.lblBidirectionalUpdate, "lblBidirectionalUpdate")
        Me.lblBidirectionalUpdate.Name = "lblBidirectionalUpdate"
        '
        'chkBidirectionalUpdate
        '
        resources.ApplyResources(Me.chkBidirectionalUpdate, "chkBidirectionalUpdate")
        Me.chkBidirectionalUpdate.Name = "chkBidirectionalUpdate"
        '
        'lblBidirectionalUpdateComment
        '
        resources.ApplyResources(Me.lblBidirectionalUpdateComment, "lblBidirectionalUpdateComment")
        Me.lblBidirectionalUpdateComment.Name = "lblBidirectionalUpdateComment"
        '
        'cmbBidirectionalUpdate
        '
        Me.cmbBidirectionalUpdate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbBidirectionalUpdate.FormattingEnabled = True
        resources.ApplyResources(Me.cmbBidirectionalUpdate, "cmbBidirectionalUpdate")
        Me.cmbBidirectionalUpdate.Name = "cmbBidirectionalUpdate"
        '
        'lblBidirectionalUpdateInterval
        '
        resources.ApplyResources(Me.lblBidirectionalUpdateInterval, "lblBidirectionalUpdateInterval")
        Me.lblBidirectionalUpdateInterval.Name = "lblBidirectionalUpdateInterval"
        '
        'cmbCampSuTrigger
        '
        Me.cmbCampSuTrigger.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbCampSuTrigger.FormattingEnabled = True
        resources.ApplyResources(Me.cmbCampSuTrigger, "cmbCampSuTrigger")
        Me.cmbCampSuTrigger.Name = "cmbCampSuTrigger"
        '
        'lblCampSuTrigger
        '
        resources.ApplyResources(Me.lblCampSuTrigger, "lblCampSuTrigger")
        Me.lblCampSuTrigger.Name = "lblCampSuTrigger"
        '
        'lblTriggerMode
        '
        resources.ApplyResources(Me.lblTriggerMode, "lblTriggerMode")
        Me.lblTriggerMode.Name = "lblTriggerMode"
        '
        'cmbTriggerMode
        '
        Me.cmbTriggerMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbTriggerMode.FormattingEnabled = True
        resources.ApplyResources(Me.cmbTriggerMode, "cmbTriggerMode")
        Me.cmbTriggerMode.Name = "cmbTriggerMode"
        '
        'frmDispositivi
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.cmbTriggerMode)
        Me.Controls.Add(Me.lblTriggerMode)
        Me.Controls.Add(Me.cmbCampSuTrigger)
        Me.Controls.Add(Me.lblCampSuTrigger)
        Me.Controls.Add(Me.lblBidirectionalUpdateInterval)
        Me.Controls.Add(Me.cmbBidirectionalUpdate)
        Me.Controls.Add(Me.lblBidirectionalUpdateComment)
        Me.Controls.Add(Me.chkBidirectionalUpdate)
        Me.Controls.Add(Me.lblBidirectionalUpdate)
        Me.Controls.Add(Me.cmbSamplingTime)
        Me.Controls.Add(Me.lblSamplingTime)
        Me.Controls.Add(Me.lblActive)
        Me.Controls.Add(Me.chkActive)
        Me.Controls.Add(Me.NavigationBar)
        Me.Controls.Add(Me.txtDescrizione)
        Me.Controls.Add(Me.lblDescrizione)
        Me.Controls.Add(Me.txtNome)
        Me.Controls.Add(Me.lblNome)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmDispositivi"
        Me.ShowInTaskbar = False
        Me.Tag = "Database\Database.htm"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents NavigationBar As Landador.Controlli.NavigationBar
    Friend WithEvents lblActive As System.Windows.Forms.Label
    Friend WithEvents chkActive As System.Windows.Forms.CheckBox
    Friend WithEvents cmbSamplingTime As Landador.Controlli.ComboBoxEx2
    Friend WithEvents lblSamplingTime As System.Windows.Forms.Label
    Friend WithEvents lblBidirectionalUpdate As System.Windows.Forms.Label
    Friend WithEvents chkBidirectionalUpdate As System.Windows.Forms.CheckBox
    Friend WithEvents lblBidirectionalUpdateComment As System.Windows.Forms.Label
    Friend WithEvents cmbBidirectionalUpdate As Landador.Controlli.ComboBoxEx2
    Friend WithEvents lblBidirectionalUpdateInterval As System.Windows.Forms.Label
    Friend WithEvents cmbCampSuTrigger As Landador.Controlli.ComboBoxEx2
    Friend WithEvents lblCampSuTrigger As System.Windows.Forms.Label
    Friend WithEvents lblTriggerMode As System.Windows.Forms.Label
    Friend WithEvents cmbTriggerMode As Landador.Controlli.ComboBoxEx2
End Class
End Namespace
