Namespace Database.Finestre
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmVariabili
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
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
    Friend WithEvents txtNome As Controlli.RegExTextBox2
    Friend WithEvents TT As System.Windows.Forms.ToolTip
    Friend WithEvents txtDescrizione As System.Windows.Forms.TextBox
    Friend WithEvents lblDescrizione As System.Windows.Forms.Label

    Private Sub InitializeComponent()
        Me.components = New ComponentModel.Container()
        Dim resources As ComponentModel.ComponentResourceManager = New ComponentModel.ComponentResourceManager(GetType(frmVariabili))
        Me.lblNome = New Label()
        Me.TT = New ToolTip(Me.components)
        Me.txtDescrizione = New TextBox()
        Me.txtNome = New Controlli.RegExTextBox2()
        Me.txtLunghezza = New Controlli.NumericUpDownEx()
        Me.lblDescrizione = New Label()
        Me.NavigationBar = New Controlli.NavigationBar()
        Me.cmbDataType = New Controlli.ComboBoxEx2()
        Me.lblDataType = New Label()
        Me.lblLunghezza = New Label()
        Me.btnDuplica = New Controlli.ButtonEx2()
        CType(Me.txtLunghezza, ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblNome
        '
        resources.ApplyResources(Me.lblNome, "lblNome")
        Me.lblNome.Name = "lblNome"
        '
        'txtDescrizione
        '
        resources.ApplyResources(Me.txtDescrizione, "txtDescrizione")
        Me.txtDescrizione.BorderStyle = BorderStyle.FixedSingle
        Me.txtDescrizione.Name = "txtDescrizione"
        Me.TT.SetToolTip(Me.txtDescrizione, resources.GetString("txtDescrizione.ToolTip"))
        '
        'txtNome
        '
        Me.txtNome.BorderStyle = BorderStyle.FixedSingle
        resources.ApplyResources(Me.txtNome, "txtNome")
        Me.txtNome.Name = "txtNome"
        Me.txtNome.Pattern = "^((\w{1,32}))$"
        Me.txtNome.RegExMsgType = Landador.RegularExpressions.RegExp.Patterns.VariableName
        Me.txtNome.RegExType = Landador.RegularExpressions.RegExp.Patterns.VariableName
        Me.TT.SetToolTip(Me.txtNome, resources.GetString("txtNome.ToolTip"))
        '
        'txtLunghezza
        '
        resources.ApplyResources(Me.txtLunghezza, "txtLunghezza")
        Me.txtLunghezza.Maximum = New Decimal(New Integer() {512, 0, 0, 0})
        Me.txtLunghezza.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.txtLunghezza.Name = "txtLunghezza"
        Me.txtLunghezza.Value = New Decimal(New Integer() {1, 0, 0, 0})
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
        'cmbDataType
        '
        Me.cmbDataType.DropDownStyle = ComboBoxStyle.DropDownList
        Me.cmbDataType.FormattingEnabled = True
        resources.ApplyResources(Me.cmbDataType, "cmbDataType")
        Me.cmbDataType.Name = "cmbDataType"
        '
        'lblDataType
        '
        resources.ApplyResources(Me.lblDataType, "lblDataType")
        Me.lblDataType.Name = "lblDataType"
        '
        'lblLunghezza
        '
        resources.ApplyResources(Me.lblLunghezza, "lblLunghezza")
        Me.lblLunghezza.Name = "lblLunghezza"
        '
        'btnDuplica
        '
        resources.ApplyResources(Me.btnDuplica, "btnDuplica")
        Me.btnDuplica.Name = "btnDuplica"
        '
        'frmVariabili
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.btnDuplica)
        Me.Controls.Add(Me.txtLunghezza)
        Me.Controls.Add(Me.lblLunghezza)
        Me.Controls.Add(Me.cmbDataType)
        Me.Controls.Add(Me.lblDataType)
        Me.Controls.Add(Me.NavigationBar)
        Me.Controls.Add(Me.txtDescrizione)
        Me.Controls.Add(Me.lblDescrizione)
        Me.Controls.Add(Me.txtNome)
        Me.Controls.Add(Me.lblNome)
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmVariabili"
        Me.ShowInTaskbar = False
        Me.Tag = "Database\Database.htm"
        CType(Me.txtLunghezza, ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents NavigationBar As Controlli.NavigationBar
    Friend WithEvents cmbDataType As Controlli.ComboBoxEx2
    Friend WithEvents lblDataType As Label
    Friend WithEvents txtLunghezza As Controlli.NumericUpDownEx
    Friend WithEvents lblLunghezza As Label
    Friend WithEvents btnDuplica As Controlli.ButtonEx2
End Class
End Namespace
