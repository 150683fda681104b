Namespace Finestre
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCommands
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCommands))
        Me.lblIndirizzoIniziale = New System.Windows.Forms.Label()
        Me.OleDbCommand1 = New System.Data.OleDb.OleDbCommand()
        Me.OleDbCommand2 = New System.Data.OleDb.OleDbCommand()
        Me.TT = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmbTipo = New Landador.Controlli.ComboBoxEx2()
        Me.chkSingleVarWrite = New System.Windows.Forms.CheckBox()
        Me.chkWriteOnFirstVar = New System.Windows.Forms.CheckBox()
        Me.lblLunghezza = New System.Windows.Forms.Label()
        Me.lblIndirizzoFinale = New System.Windows.Forms.Label()
        Me.txtIndirizzoIniziale = New Landador.Controlli.NumericUpDownEx()
        Me.txtLunghezza = New Landador.Controlli.NumericUpDownEx()
        Me.lstVariabili = New C1.Win.C1List.C1List()
        Me.VariableBS = New System.Windows.Forms.BindingSource(Me.components)
        Me.lblTrattino = New System.Windows.Forms.Label()
        Me.lblTipo = New System.Windows.Forms.Label()
        Me.gb = New Landador.Controlli.GroupBoxEx()
        Me.NavigationBar = New Landador.Controlli.NavigationBar()
        CType(Me.txtIndirizzoIniziale, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtLunghezza, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lstVariabili, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.VariableBS, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gb.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblIndirizzoIniziale
        '
        resources.ApplyResources(Me.lblIndirizzoIniziale, "lblIndirizzoIniziale")
        Me.lblIndirizzoIniziale.Name = "lblIndirizzoIniziale"
        '
        'OleDbCommand1
        '
        Me.OleDbCommand1.CommandText = "SELECT ID_TipoDati, TipoDati FROM TipoDati"
        '
        'OleDbCommand2
        '
        Me.OleDbCommand2.CommandText = "SELECT ID_TipoDati, TipoDati FROM TipoDati"
        '
        'cmbTipo
        '
        Me.cmbTipo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cmbTipo, "cmbTipo")
        Me.cmbTipo.Name = "cmbTipo"
        Me.TT.SetToolTip(Me.cmbTipo, resources.GetString("cmbTipo.ToolTip"))
        '
        'chkSingleVarWrite
        '
        resources.ApplyResources(Me.chkSingleVarWrite, "chkSingleVarWrite")
        Me.chkSingleVarWrite.Name = "chkSingleVarWrite"
        '
        'chkWriteOnFirstVar
        '
        resources.ApplyResources(Me.chkWriteOnFirstVar, "chkWriteOnFirstVar")
        Me.chkWriteOnFirstVar.Name = "chkWriteOnFirstVar"
        '
        'lblLunghezza
        '
        resources.ApplyResources(Me.lblLunghezza, "lblLunghezza")
        Me.lblLunghezza.Name = "lblLunghezza"
        '
        'lblIndirizzoFinale
        '
        Me.lblIndirizzoFinale.BackColor = System.Drawing.SystemColors.Window
        Me.lblIndirizzoFinale.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.lblIndirizzoFinale, "lblIndirizzoFinale")
        Me.lblIndirizzoFinale.Name = "lblIndirizzoFinale"
        '
        'txtIndirizzoIniziale
        '
        resources.ApplyResources(Me.txtIndirizzoIniziale, "txtIndirizzoIniziale")
        Me.txtIndirizzoIniziale.Maximum = New Decimal(New Integer() {65536, 0, 0, 0})
        Me.txtIndirizzoIniziale.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.txtIndirizzoIniziale.Name = "txtIndirizzoIniziale"
        Me.txtIndirizzoIniziale.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'txtLunghezza
        '
        resources.ApplyResources(Me.txtLunghezza, "txtLunghezza")
        Me.txtLunghezza.Maximum = New Decimal(New Integer() {127, 0, 0, 0})
        Me.txtLunghezza.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.txtLunghezza.Name = "txtLunghezza"
        Me.txtLunghezza.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'lstVariabili
        '
        Me.lstVariabili.AddItemSeparator = Global.Microsoft.VisualBasic.ChrW(59)
        Me.lstVariabili.AllowColMove = False
        Me.lstVariabili.AllowColSelect = False
        Me.lstVariabili.AllowSort = False
        resources.ApplyResources(Me.lstVariabili, "lstVariabili")
        Me.lstVariabili.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lstVariabili.CaptionHeight = 22
        Me.lstVariabili.ColumnCaptionHeight = 17
        Me.lstVariabili.ColumnFooterHeight = 17
        Me.lstVariabili.DataSource = Me.VariableBS
        Me.lstVariabili.DeadAreaBackColor = System.Drawing.Color.Empty
        Me.lstVariabili.ExtendRightColumn = True
        Me.lstVariabili.Images.Add(CType(resources.GetObject("lstVariabili.Images"), System.Drawing.Image))
        Me.lstVariabili.ItemHeight = 15
        Me.lstVariabili.MatchEntryTimeout = CType(2000, Long)
        Me.lstVariabili.Name = "lstVariabili"
        '
        '
        '
        Me.lstVariabili.PreviewInfo.Location = New System.Drawing.Point(0, 0)
        Me.lstVariabili.PreviewInfo.Size = New System.Drawing.Size(0, 0)
        Me.lstVariabili.PreviewInfo.ZoomFactor = 75
        Me.lstVariabili.PrintInfo.PageSettings = CType(resources.GetObject("lstVariabili.PrintInfo.PageSettings"), System.Drawing.Printing.PageSettings)
        Me.lstVariabili.RowSubDividerColor = System.Drawing.Color.DarkGray
        Me.lstVariabili.SelectionMode = CType(4, C1.Win.C1List.SelectionModeEnum)
        Me.lstVariabili.ShowHeaderCheckBox = False
        Me.lstVariabili.VisualStyle = CType(5, C1.Win.C1List.VisualStyle)
        Me.lstVariabili.PropBag = resources.GetString("lstVariabili.PropBag")
        '
        'VariableBS
        '
        Me.VariableBS.AllowNew = True
        Me.VariableBS.DataSource = GetType(Landador.Driver.Variabile)
        '
        'lblTrattino
        '
        resources.ApplyResources(Me.lblTrattino, "lblTrattino")
        Me.lblTrattino.Name = "lblTrattino"
        '
        'lblTipo
        '
        resources.ApplyResources(Me.lblTipo, "lblTipo")
        Me.lblTipo.Name = "lblTipo"
        '
        'gb
        '
        resources.ApplyResources(Me.gb, "gb")
        Me.gb.Controls.Add(Me.chkWriteOnFirstVar)
        Me.gb.Controls.Add(Me.chkSingleVarWrite)
        Me.gb.Name = "gb"
        Me.gb.TabStop = False
        '
        'NavigationBar
        '
        resources.ApplyResources(Me.NavigationBar, "NavigationBar")
        Me.NavigationBar.Name = "NavigationBar"
        '
        'frmCommands
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.NavigationBar)
        Me.Controls.Add(Me.gb)
        Me.Controls.Add(Me.lblTipo)
        Me.Controls.Add(Me.lblTrattino)
        Me.Controls.Add(Me.lstVariabili)
        Me.Controls.Add(Me.txtLunghezza)
        Me.Controls.Add(Me.cmbTipo)
        Me.Controls.Add(Me.txtIndirizzoIniziale)
        Me.Controls.Add(Me.lblIndirizzoFinale)
        Me.Controls.Add(Me.lblLunghezza)
        Me.Controls.Add(Me.lblIndirizzoIniziale)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmCommands"
        Me.ShowInTaskbar = False
        Me.Tag = "Comandi.htm"
        CType(Me.txtIndirizzoIniziale, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtLunghezza, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lstVariabili, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.VariableBS, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gb.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents NavigationBar As Landador.Controlli.NavigationBar
    Friend WithEvents lblIndirizzoIniziale As System.Windows.Forms.Label
    Friend WithEvents OleDbCommand1 As System.Data.OleDb.OleDbCommand
    Friend WithEvents OleDbCommand2 As System.Data.OleDb.OleDbCommand
    Friend WithEvents TT As System.Windows.Forms.ToolTip
    Friend WithEvents lblLunghezza As System.Windows.Forms.Label
    Friend WithEvents lblIndirizzoFinale As System.Windows.Forms.Label
    Friend WithEvents chkSingleVarWrite As System.Windows.Forms.CheckBox
    Friend WithEvents txtIndirizzoIniziale As Landador.Controlli.NumericUpDownEx
    Friend WithEvents cmbTipo As Landador.Controlli.ComboBoxEx2
    Friend WithEvents txtLunghezza As Landador.Controlli.NumericUpDownEx
    Friend WithEvents lstVariabili As C1.Win.C1List.C1List
    Friend WithEvents VariableBS As System.Windows.Forms.BindingSource
    Friend WithEvents lblTrattino As System.Windows.Forms.Label
    Friend WithEvents lblTipo As System.Windows.Forms.Label
    Friend WithEvents gb As Landador.Controlli.GroupBoxEx
    Friend WithEvents chkWriteOnFirstVar As System.Windows.Forms.CheckBox
End Class
End Namespace
