Namespace Database.Finestre
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmConnessioni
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
    Friend WithEvents lblStringa As System.Windows.Forms.Label
    Friend WithEvents TT As System.Windows.Forms.ToolTip
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmConnessioni))
        Me.lblStringa = New System.Windows.Forms.Label()
        Me.TT = New System.Windows.Forms.ToolTip(Me.components)
        Me.txtDescrizione = New System.Windows.Forms.TextBox()
        Me.txtStringaConnessione = New System.Windows.Forms.TextBox()
        Me.chkActive = New System.Windows.Forms.CheckBox()
        Me.txtWatchTime = New Landador.Controlli.NumericUpDownEx()
        Me.lblNome = New System.Windows.Forms.Label()
        Me.txtNome = New Landador.Controlli.RegExTextBox2()
        Me.lblDescrizione = New System.Windows.Forms.Label()
        Me.lblDatabaseType = New System.Windows.Forms.Label()
        Me.cmbDatabaseType = New Landador.Controlli.ComboBoxEx2()
        Me.btnStringaConnessione = New Landador.Controlli.ButtonEx2()
        Me.NavigationBar = New Landador.Controlli.NavigationBar()
        Me.lblActive = New System.Windows.Forms.Label()
        Me.MyImageList1 = New Landador.Controlli.IconImageList()
        Me.lblWatchTime = New System.Windows.Forms.Label()
        CType(Me.txtWatchTime, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblStringa
        '
        resources.ApplyResources(Me.lblStringa, "lblStringa")
        Me.lblStringa.Name = "lblStringa"
        '
        'txtDescrizione
        '
        resources.ApplyResources(Me.txtDescrizione, "txtDescrizione")
        Me.txtDescrizione.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtDescrizione.Name = "txtDescrizione"
        Me.TT.SetToolTip(Me.txtDescrizione, resources.GetString("txtDescrizione.ToolTip"))
        '
        'txtStringaConnessione
        '
        resources.ApplyResources(Me.txtStringaConnessione, "txtStringaConnessione")
        Me.txtStringaConnessione.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtStringaConnessione.Name = "txtStringaConnessione"
        Me.TT.SetToolTip(Me.txtStringaConnessione, resources.GetString("txtStringaConnessione.ToolTip"))
        '
        'chkActive
        '
        resources.ApplyResources(Me.chkActive, "chkActive")
        Me.chkActive.Name = "chkActive"
        Me.TT.SetToolTip(Me.chkActive, resources.GetString("chkActive.ToolTip"))
        '
        'txtWatchTime
        '
        resources.ApplyResources(Me.txtWatchTime, "txtWatchTime")
        Me.txtWatchTime.Maximum = New Decimal(New Integer() {600, 0, 0, 0})
        Me.txtWatchTime.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.txtWatchTime.Name = "txtWatchTime"
        Me.TT.SetToolTip(Me.txtWatchTime, resources.GetString("txtWatchTime.ToolTip"))
        Me.txtWatchTime.Value = New Decimal(New Integer() {30, 0, 0, 0})
        '
        'lblNome
        '
        resources.ApplyResources(Me.lblNome, "lblNome")
        Me.lblNome.Name = "lblNome"
        '
        'txtNome
        '
        Me.txtNome.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.txtNome, "txtNome")
        Me.txtNome.Name = "txtNome"
        Me.txtNome.Pattern = "^((\w{1,32}))$"
        Me.txtNome.RegExMsgType = Landador.RegularExpressions.RegExp.Patterns.Nome
        Me.txtNome.RegExType = Landador.RegularExpressions.RegExp.Patterns.Nome
        '
        'lblDescrizione
        '
        resources.ApplyResources(Me.lblDescrizione, "lblDescrizione")
        Me.lblDescrizione.Name = "lblDescrizione"
        '
        'lblDatabaseType
        '
        resources.ApplyResources(Me.lblDatabaseType, "lblDatabaseType")
        Me.lblDatabaseType.Name = "lblDatabaseType"
        '
        'cmbDatabaseType
        '
        Me.cmbDatabaseType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDatabaseType.FormattingEnabled = True
        resources.ApplyResources(Me.cmbDatabaseType, "cmbDatabaseType")
        Me.cmbDatabaseType.Name = "cmbDatabaseType"
        '
        'btnStringaConnessione
        '
        resources.ApplyResources(Me.btnStringaConnessione, "btnStringaConnessione")
        Me.MyImageList1.SetImageList(Me.btnStringaConnessione, CType(resources.GetObject("btnStringaConnessione.ImageList"), Boolean))
        Me.btnStringaConnessione.Name = "btnStringaConnessione"
        Me.btnStringaConnessione.UseVisualStyleBackColor = True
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
        'MyImageList1
        '
        '
        'lblWatchTime
        '
        resources.ApplyResources(Me.lblWatchTime, "lblWatchTime")
        Me.lblWatchTime.Name = "lblWatchTime"
        '
        'frmConnessioni
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.txtWatchTime)
        Me.Controls.Add(Me.lblWatchTime)
        Me.Controls.Add(Me.lblActive)
        Me.Controls.Add(Me.chkActive)
        Me.Controls.Add(Me.NavigationBar)
        Me.Controls.Add(Me.txtStringaConnessione)
        Me.Controls.Add(Me.btnStringaConnessione)
        Me.Controls.Add(Me.cmbDatabaseType)
        Me.Controls.Add(Me.lblDatabaseType)
        Me.Controls.Add(Me.lblDescrizione)
        Me.Controls.Add(Me.txtDescrizione)
        Me.Controls.Add(Me.txtNome)
        Me.Controls.Add(Me.lblNome)
        Me.Controls.Add(Me.lblStringa)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmConnessioni"
        Me.ShowInTaskbar = False
        Me.Tag = "Database\Database.htm"
        CType(Me.txtWatchTime, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblNome As System.Windows.Forms.Label
    Friend WithEvents txtNome As Landador.Controlli.RegExTextBox2
    Friend WithEvents txtDescrizione As System.Windows.Forms.TextBox
    Friend WithEvents lblDescrizione As System.Windows.Forms.Label
    Friend WithEvents lblDatabaseType As System.Windows.Forms.Label
    Friend WithEvents cmbDatabaseType As Landador.Controlli.ComboBoxEx2
    Friend WithEvents btnStringaConnessione As Landador.Controlli.ButtonEx2
    Friend WithEvents MyImageList1 As Landador.Controlli.IconImageList
    Friend WithEvents txtStringaConnessione As System.Windows.Forms.TextBox
    Friend WithEvents NavigationBar As Landador.Controlli.NavigationBar
    Friend WithEvents lblActive As System.Windows.Forms.Label
    Friend WithEvents chkActive As System.Windows.Forms.CheckBox
    Friend WithEvents txtWatchTime As Landador.Controlli.NumericUpDownEx
    Friend WithEvents lblWatchTime As System.Windows.Forms.Label

End Class
End Namespace
