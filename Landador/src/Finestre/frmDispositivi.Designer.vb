Namespace Finestre
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDispositivi
    Inherits System.Windows.Forms.Form

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
	'Può essere modificata in Progettazione Windows Form.  
	'Non modificarla mediante l'editor del codice.
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDispositivi))
        Me.lblNome = New System.Windows.Forms.Label
        Me.txtDescrizione = New System.Windows.Forms.TextBox
        Me.lblDescrizione = New System.Windows.Forms.Label
        Me.txtIndirizzo = New Landador.Controlli.NumericUpDownEx
        Me.txtTimeout = New Landador.Controlli.NumericUpDownEx
        Me.txtMaxByteData = New System.Windows.Forms.NumericUpDown
        Me.txtWatchTime = New Landador.Controlli.NumericUpDownEx
        Me.lblIndirizzo = New System.Windows.Forms.Label
        Me.lblTimeout = New System.Windows.Forms.Label
        Me.lblMaxByteData = New System.Windows.Forms.Label
        Me.lblRetries = New System.Windows.Forms.Label
        Me.lblWatchTime = New System.Windows.Forms.Label
        Me.txtNome = New Landador.Controlli.RegExTextBox2
        Me.chkAttivo = New System.Windows.Forms.CheckBox
        Me.chkSwapByte = New System.Windows.Forms.CheckBox
        Me.chkSwapWord = New System.Windows.Forms.CheckBox
        Me.chkSwapDword = New System.Windows.Forms.CheckBox
        Me.lblActive = New System.Windows.Forms.Label
        Me.gbSwap = New Landador.Controlli.GroupBoxEx
        Me.TT = New System.Windows.Forms.ToolTip(Me.components)
        Me.txtRefreshTime = New Landador.Controlli.NumericUpDownEx
        Me.chkEnableRefreshTime = New System.Windows.Forms.CheckBox
        Me.cmbMaxRetries = New Landador.Controlli.ComboBoxEx2
        Me.lblRefreshTime = New System.Windows.Forms.Label
        Me.chkUseFC05WriteCoil = New System.Windows.Forms.CheckBox
        Me.chkUseFC06WriteRegister = New System.Windows.Forms.CheckBox
        Me.NavigationBar = New Landador.Controlli.NavigationBar
        CType(Me.txtIndirizzo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtTimeout, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtMaxByteData, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtWatchTime, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbSwap.SuspendLayout()
        CType(Me.txtRefreshTime, System.ComponentModel.ISupportInitialize).BeginInit()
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
        Me.txtDescrizione.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtDescrizione.Name = "txtDescrizione"
        Me.TT.SetToolTip(Me.txtDescrizione, resources.GetString("txtDescrizione.ToolTip"))
        '
        'lblDescrizione
        '
        resources.ApplyResources(Me.lblDescrizione, "lblDescrizione")
        Me.lblDescrizione.Name = "lblDescrizione"
        '
        'txtIndirizzo
        '
        resources.ApplyResources(Me.txtIndirizzo, "txtIndirizzo")
        Me.txtIndirizzo.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
        Me.txtIndirizzo.Name = "txtIndirizzo"
        Me.TT.SetToolTip(Me.txtIndirizzo, resources.GetString("txtIndirizzo.ToolTip"))
        '
        'txtTimeout
        '
        resources.ApplyResources(Me.txtTimeout, "txtTimeout")
        Me.txtTimeout.Name = "txtTimeout"
        Me.TT.SetToolTip(Me.txtTimeout, resources.GetString("txtTimeout.ToolTip"))
        '
        'txtMaxByteData
        '
        resources.ApplyResources(Me.txtMaxByteData, "txtMaxByteData")
        Me.txtMaxByteData.Name = "txtMaxByteData"
        Me.TT.SetToolTip(Me.txtMaxByteData, resources.GetString("txtMaxByteData.ToolTip"))
        '
        'txtWatchTime
        '
        resources.ApplyResources(Me.txtWatchTime, "txtWatchTime")
        Me.txtWatchTime.Name = "txtWatchTime"
        Me.TT.SetToolTip(Me.txtWatchTime, resources.GetString("txtWatchTime.ToolTip"))
        '
        'lblIndirizzo
        '
        resources.ApplyResources(Me.lblIndirizzo, "lblIndirizzo")
        Me.lblIndirizzo.Name = "lblIndirizzo"
        '
        'lblTimeout
        '
        resources.ApplyResources(Me.lblTimeout, "lblTimeout")
        Me.lblTimeout.Name = "lblTimeout"
        '
        'lblMaxByteData
        '
        resources.ApplyResources(Me.lblMaxByteData, "lblMaxByteData")
        Me.lblMaxByteData.Name = "lblMaxByteData"
        '
        'lblRetries
        '
        resources.ApplyResources(Me.lblRetries, "lblRetries")
        Me.lblRetries.Name = "lblRetries"
        '
        'lblWatchTime
        '
        resources.ApplyResources(Me.lblWatchTime, "lblWatchTime")
        Me.lblWatchTime.Name = "lblWatchTime"
        '
        'txtNome
        '
        resources.ApplyResources(Me.txtNome, "txtNome")
        Me.txtNome.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtNome.Name = "txtNome"
        Me.txtNome.Pattern = "^((\w{1,32}))$"
        Me.txtNome.RegExMsgType = Landador.RegularExpressions.RegExp.Patterns.DriverName
        Me.txtNome.RegExType = Landador.RegularExpressions.RegExp.Patterns.DriverName
        Me.TT.SetToolTip(Me.txtNome, resources.GetString("txtNome.ToolTip"))
        '
        'chkAttivo
        '
        resources.ApplyResources(Me.chkAttivo, "chkAttivo")
        Me.chkAttivo.Name = "chkAttivo"
        Me.TT.SetToolTip(Me.chkAttivo, resources.GetString("chkAttivo.ToolTip"))
        '
        'chkSwapByte
        '
        resources.ApplyResources(Me.chkSwapByte, "chkSwapByte")
        Me.chkSwapByte.Name = "chkSwapByte"
        '
        'chkSwapWord
        '
        resources.ApplyResources(Me.chkSwapWord, "chkSwapWord")
        Me.chkSwapWord.Name = "chkSwapWord"
        '
        'chkSwapDword
        '
        resources.ApplyResources(Me.chkSwapDword, "chkSwapDword")
        Me.chkSwapDword.Name = "chkSwapDword"
        '
        'lblActive
        '
        resources.ApplyResources(Me.lblActive, "lblActive")
        Me.lblActive.Name = "lblActive"
        '
        'gbSwap
        '
        Me.gbSwap.Controls.Add(Me.chkSwapDword)
        Me.gbSwap.Controls.Add(Me.chkSwapWord)
        Me.gbSwap.Controls.Add(Me.chkSwapByte)
        resources.ApplyResources(Me.gbSwap, "gbSwap")
        Me.gbSwap.Name = "gbSwap"
        Me.gbSwap.TabStop = False
        Me.TT.SetToolTip(Me.gbSwap, resources.GetString("gbSwap.ToolTip"))
        '
        'txtRefreshTime
        '
        resources.ApplyResources(Me.txtRefreshTime, "txtRefreshTime")
        Me.txtRefreshTime.Name = "txtRefreshTime"
        Me.TT.SetToolTip(Me.txtRefreshTime, resources.GetString("txtRefreshTime.ToolTip"))
        '
        'chkEnableRefreshTime
        '
        resources.ApplyResources(Me.chkEnableRefreshTime, "chkEnableRefreshTime")
        Me.chkEnableRefreshTime.Name = "chkEnableRefreshTime"
        Me.TT.SetToolTip(Me.chkEnableRefreshTime, resources.GetString("chkEnableRefreshTime.ToolTip"))
        '
        'cmbMaxRetries
        '
        resources.ApplyResources(Me.cmbMaxRetries, "cmbMaxRetries")
        Me.cmbMaxRetries.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbMaxRetries.Name = "cmbMaxRetries"
        Me.TT.SetToolTip(Me.cmbMaxRetries, resources.GetString("cmbMaxRetries.ToolTip"))
        '
        'lblRefreshTime
        '
        resources.ApplyResources(Me.lblRefreshTime, "lblRefreshTime")
        Me.lblRefreshTime.Name = "lblRefreshTime"
        '
        'chkUseFC05WriteCoil
        '
        resources.ApplyResources(Me.chkUseFC05WriteCoil, "chkUseFC05WriteCoil")
        Me.chkUseFC05WriteCoil.Name = "chkUseFC05WriteCoil"
        '
        'chkUseFC06WriteRegister
        '
        resources.ApplyResources(Me.chkUseFC06WriteRegister, "chkUseFC06WriteRegister")
        Me.chkUseFC06WriteRegister.Name = "chkUseFC06WriteRegister"
        '
        'NavigationBar
        '
        resources.ApplyResources(Me.NavigationBar, "NavigationBar")
        Me.NavigationBar.Name = "NavigationBar"
        '
        'frmDispositivi
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.NavigationBar)
        Me.Controls.Add(Me.chkUseFC06WriteRegister)
        Me.Controls.Add(Me.chkUseFC05WriteCoil)
        Me.Controls.Add(Me.cmbMaxRetries)
        Me.Controls.Add(Me.chkEnableRefreshTime)
        Me.Controls.Add(Me.txtRefreshTime)
        Me.Controls.Add(Me.lblRefreshTime)
        Me.Controls.Add(Me.gbSwap)
        Me.Controls.Add(Me.lblActive)
        Me.Controls.Add(Me.chkAttivo)
        Me.Controls.Add(Me.txtNome)
        Me.Controls.Add(Me.txtWatchTime)
        Me.Controls.Add(Me.txtMaxByteData)
        Me.Controls.Add(Me.txtTimeout)
        Me.Controls.Add(Me.txtIndirizzo)
        Me.Controls.Add(Me.txtDescrizione)
        Me.Controls.Add(Me.lblWatchTime)
        Me.Controls.Add(Me.lblRetries)
        Me.Controls.Add(Me.lblMaxByteData)
        Me.Controls.Add(Me.lblTimeout)
        Me.Controls.Add(Me.lblIndirizzo)
        Me.Controls.Add(Me.lblDescrizione)
        Me.Controls.Add(Me.lblNome)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmDispositivi"
        Me.ShowInTaskbar = False
        Me.Tag = "Dispositivi.htm"
        CType(Me.txtIndirizzo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtTimeout, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtMaxByteData, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtWatchTime, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbSwap.ResumeLayout(False)
        CType(Me.txtRefreshTime, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents NavigationBar As Landador.Controlli.NavigationBar
    Friend WithEvents lblNome As System.Windows.Forms.Label
    Friend WithEvents txtDescrizione As System.Windows.Forms.TextBox
    Friend WithEvents lblDescrizione As System.Windows.Forms.Label
    Friend WithEvents lblIndirizzo As System.Windows.Forms.Label
    Friend WithEvents lblTimeout As System.Windows.Forms.Label
    Friend WithEvents lblMaxByteData As System.Windows.Forms.Label
    Friend WithEvents lblRetries As System.Windows.Forms.Label
    Friend WithEvents lblWatchTime As System.Windows.Forms.Label
    Friend WithEvents txtIndirizzo As Landador.Controlli.NumericUpDownEx
    Friend WithEvents txtTimeout As Landador.Controlli.NumericUpDownEx
    Friend WithEvents txtMaxByteData As System.Windows.Forms.NumericUpDown
    Friend WithEvents txtWatchTime As Landador.Controlli.NumericUpDownEx
    Friend WithEvents txtNome As Landador.Controlli.RegExTextBox2
    Friend WithEvents chkAttivo As System.Windows.Forms.CheckBox
    Friend WithEvents TT As System.Windows.Forms.ToolTip
    Friend WithEvents lblActive As System.Windows.Forms.Label
    Friend WithEvents gbSwap As Landador.Controlli.GroupBoxEx
    Friend WithEvents chkSwapByte As System.Windows.Forms.CheckBox
    Friend WithEvents chkSwapWord As System.Windows.Forms.CheckBox
    Friend WithEvents chkSwapDword As System.Windows.Forms.CheckBox
    Friend WithEvents txtRefreshTime As Landador.Controlli.NumericUpDownEx
    Friend WithEvents chkEnableRefreshTime As System.Windows.Forms.CheckBox
    Friend WithEvents lblRefreshTime As System.Windows.Forms.Label
    Friend WithEvents cmbMaxRetries As Landador.Controlli.ComboBoxEx2
    Friend WithEvents chkUseFC05WriteCoil As System.Windows.Forms.CheckBox
    Friend WithEvents chkUseFC06WriteRegister As System.Windows.Forms.CheckBox
End Class
End Namespace
