Namespace Finestre
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmConnessioni
    Inherits System.Windows.Forms.Form

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmConnessioni))
        Me.lblNome = New System.Windows.Forms.Label()
        Me.txtNome = New Landador.Controlli.RegExTextBox2()
        Me.txtDescrizione = New System.Windows.Forms.TextBox()
        Me.lblDescrizione = New System.Windows.Forms.Label()
        Me.lblTipoConnessione = New System.Windows.Forms.Label()
        Me.cmbTipoConnessione = New Landador.Controlli.ComboBoxEx2()
        Me.cmbParità = New Landador.Controlli.ComboBoxEx2()
        Me.cmbStopBits = New Landador.Controlli.ComboBoxEx2()
        Me.cmbDataBits = New Landador.Controlli.ComboBoxEx2()
        Me.cmbBaudrate = New Landador.Controlli.ComboBoxEx2()
        Me.cmbPortaCOM = New Landador.Controlli.ComboBoxEx2()
        Me.lblWatchTime = New System.Windows.Forms.Label()
        Me.pnlCOM = New System.Windows.Forms.Panel()
        Me.lblParità = New System.Windows.Forms.Label()
        Me.lblDataBits = New System.Windows.Forms.Label()
        Me.lblBaudrate = New System.Windows.Forms.Label()
        Me.lblStopBits = New System.Windows.Forms.Label()
        Me.pnlEthernet = New System.Windows.Forms.Panel()
        Me.txtRemotePort = New Landador.Controlli.NumericUpDownEx()
        Me.lblRemotePort = New System.Windows.Forms.Label()
        Me.txtRemoteHost = New Landador.Controlli.RegExTextBox2()
        Me.lblRemoteHost = New System.Windows.Forms.Label()
        Me.lblPortaCOM = New System.Windows.Forms.Label()
        Me.lblDelay = New System.Windows.Forms.Label()
        Me.TT = New System.Windows.Forms.ToolTip(Me.components)
        Me.txtWatchTime = New Landador.Controlli.NumericUpDownEx()
        Me.txtDelay = New Landador.Controlli.NumericUpDownEx()
        Me.txtReadIntervalTimeout = New Landador.Controlli.NumericUpDownEx()
        Me.chkActive = New System.Windows.Forms.CheckBox()
        Me.lblReadIntervalTimeout = New System.Windows.Forms.Label()
        Me.chkReadWriteFile = New System.Windows.Forms.CheckBox()
        Me.lblReadWriteFile = New System.Windows.Forms.Label()
        Me.lblActive = New System.Windows.Forms.Label()
        Me.NavigationBar = New Landador.Controlli.NavigationBar()
        Me.pnlCOM.SuspendLayout()
        Me.pnlEthernet.SuspendLayout()
        CType(Me.txtRemotePort, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtWatchTime, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtDelay, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtReadIntervalTimeout, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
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
        Me.txtNome.RegExMsgType = Landador.RegularExpressions.RegExp.Patterns.Identifier
        Me.txtNome.RegExType = Landador.RegularExpressions.RegExp.Patterns.Identifier
        Me.TT.SetToolTip(Me.txtNome, resources.GetString("txtNome.ToolTip"))
        '
        'txtDescrizione
        '
        Me.txtDescrizione.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.txtDescrizione, "txtDescrizione")
        Me.txtDescrizione.Name = "txtDescrizione"
        Me.TT.SetToolTip(Me.txtDescrizione, resources.GetString("txtDescrizione.ToolTip"))
        '
        'lblDescrizione
        '
        resources.ApplyResources(Me.lblDescrizione, "lblDescrizione")
        Me.lblDescrizione.Name = "lblDescrizione"
        '
        'lblTipoConnessione
        '
        resources.ApplyResources(Me.lblTipoConnessione, "lblTipoConnessione")
        Me.lblTipoConnessione.Name = "lblTipoConnessione"
        '
        'cmbTipoConnessione
        '
        Me.cmbTipoConnessione.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cmbTipoConnessione, "cmbTipoConnessione")
        Me.cmbTipoConnessione.Name = "cmbTipoConnessione"
        Me.TT.SetToolTip(Me.cmbTipoConnessione, resources.GetString("cmbTipoConnessione.ToolTip"))
        '
        'cmbParità
        '
        Me.cmbParità.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cmbParità, "cmbParità")
        Me.cmbParità.Name = "cmbParità"
        '
        'cmbStopBits
        '
        Me.cmbStopBits.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cmbStopBits, "cmbStopBits")
        Me.cmbStopBits.Name = "cmbStopBits"
        '
        'cmbDataBits
        '
        Me.cmbDataBits.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cmbDataBits, "cmbDataBits")
        Me.cmbDataBits.Name = "cmbDataBits"
        '
        'cmbBaudrate
        '
        Me.cmbBaudrate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cmbBaudrate, "cmbBaudrate")
        Me.cmbBaudrate.Name = "cmbBaudrate"
        '
        'cmbPortaCOM
        '
        resources.ApplyResources(Me.cmbPortaCOM, "cmbPortaCOM")
        Me.cmbPortaCOM.Name = "cmbPortaCOM"
        Me.TT.SetToolTip(Me.cmbPortaCOM, resources.GetString("cmbPortaCOM.ToolTip"))
        '
        'lblWatchTime
        '
        resources.ApplyResources(Me.lblWatchTime, "lblWatchTime")
        Me.lblWatchTime.Name = "lblWatchTime"
        '
        'pnlCOM
        '
        Me.pnlCOM.Controls.Add(Me.cmbParità)
        Me.pnlCOM.Controls.Add(Me.lblParità)
        Me.pnlCOM.Controls.Add(Me.cmbStopBits)
        Me.pnlCOM.Controls.Add(Me.cmbDataBits)
        Me.pnlCOM.Controls.Add(Me.lblDataBits)
        Me.pnlCOM.Controls.Add(Me.cmbBaudrate)
        Me.pnlCOM.Controls.Add(Me.lblBaudrate)
        Me.pnlCOM.Controls.Add(Me.lblStopBits)
        resources.ApplyResources(Me.pnlCOM, "pnlCOM")
        Me.pnlCOM.Name = "pnlCOM"
        '
        'lblParità
        '
        resources.ApplyResources(Me.lblParità, "lblParità")
        Me.lblParità.Name = "lblParità"
        '
        'lblDataBits
        '
        resources.ApplyResources(Me.lblDataBits, "lblDataBits")
        Me.lblDataBits.Name = "lblDataBits"
        '
        'lblBaudrate
        '
        resources.ApplyResources(Me.lblBaudrate, "lblBaudrate")
        Me.lblBaudrate.Name = "lblBaudrate"
        '
        'lblStopBits
        '
        resources.ApplyResources(Me.lblStopBits, "lblStopBits")
        Me.lblStopBits.Name = "lblStopBits"
        '
        'pnlEthernet
        '
        Me.pnlEthernet.Controls.Add(Me.txtRemotePort)
        Me.pnlEthernet.Controls.Add(Me.lblRemotePort)
        Me.pnlEthernet.Controls.Add(Me.txtRemoteHost)
        Me.pnlEthernet.Controls.Add(Me.lblRemoteHost)
        resources.ApplyResources(Me.pnlEthernet, "pnlEthernet")
        Me.pnlEthernet.Name = "pnlEthernet"
        '
        'txtRemotePort
        '
        resources.ApplyResources(Me.txtRemotePort, "txtRemotePort")
        Me.txtRemotePort.Maximum = New Decimal(New Integer() {65535, 0, 0, 0})
        Me.txtRemotePort.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.txtRemotePort.Name = "txtRemotePort"
        Me.TT.SetToolTip(Me.txtRemotePort, resources.GetString("txtRemotePort.ToolTip"))
        Me.txtRemotePort.Value = New Decimal(New Integer() {502, 0, 0, 0})
        '
        'lblRemotePort
        '
        resources.ApplyResources(Me.lblRemotePort, "lblRemotePort")
        Me.lblRemotePort.Name = "lblRemotePort"
        '
        'txtRemoteHost
        '
        Me.txtRemoteHost.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.txtRemoteHost, "txtRemoteHost")
        Me.txtRemoteHost.Name = "txtRemoteHost"
        Me.txtRemoteHost.Pattern = "^((\\\\[a-zA-Z]\w*\\[a-zA-Z]\w*|[a-zA-Z]\w*))$"
        Me.txtRemoteHost.RegExMsgType = Landador.RegularExpressions.RegExp.Patterns.HostName
        Me.txtRemoteHost.RegExType = Landador.RegularExpressions.RegExp.Patterns.HostName
        Me.TT.SetToolTip(Me.txtRemoteHost, resources.GetString("txtRemoteHost.ToolTip"))
        '
        'lblRemoteHost
        '
        resources.ApplyResources(Me.lblRemoteHost, "lblRemoteHost")
        Me.lblRemoteHost.Name = "lblRemoteHost"
        '
        'lblPortaCOM
        '
        resources.ApplyResources(Me.lblPortaCOM, "lblPortaCOM")
        Me.lblPortaCOM.Name = "lblPortaCOM"
        '
        'lblDelay
        '
        resources.ApplyResources(Me.lblDelay, "lblDelay")
        Me.lblDelay.Name = "lblDelay"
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
        'txtDelay
        '
        resources.ApplyResources(Me.txtDelay, "txtDelay")
        Me.txtDelay.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.txtDelay.Name = "txtDelay"
        Me.TT.SetToolTip(Me.txtDelay, resources.GetString("txtDelay.ToolTip"))
        '
        'txtReadIntervalTimeout
        '
        resources.ApplyResources(Me.txtReadIntervalTimeout, "txtReadIntervalTimeout")
        Me.txtReadIntervalTimeout.Maximum = New Decimal(New Integer() {600, 0, 0, 0})
        Me.txtReadIntervalTimeout.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.txtReadIntervalTimeout.Name = "txtReadIntervalTimeout"
        Me.TT.SetToolTip(Me.txtReadIntervalTimeout, resources.GetString("txtReadIntervalTimeout.ToolTip"))
        Me.txtReadIntervalTimeout.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'chkActive
        '
        resources.ApplyResources(Me.chkActive, "chkActive")
        Me.chkActive.Name = "chkActive"
        Me.TT.SetToolTip(Me.chkActive, resources.GetString("chkActive.ToolTip"))
        '
        'lblReadIntervalTimeout
        '
        resources.ApplyResources(Me.lblReadIntervalTimeout, "lblReadIntervalTimeout")
        Me.lblReadIntervalTimeout.Name = "lblReadIntervalTimeout"
        '
        'chkReadWriteFile
        '
        resources.ApplyResources(Me.chkReadWriteFile, "chkReadWriteFile")
        Me.chkReadWriteFile.Name = "chkReadWriteFile"
        Me.chkReadWriteFile.UseVisualStyleBackColor = True
        '
        'lblReadWriteFile
        '
        resources.ApplyResources(Me.lblReadWriteFile, "lblReadWriteFile")
        Me.lblReadWriteFile.Name = "lblReadWriteFile"
        '
        'lblActive
        '
        resources.ApplyResources(Me.lblActive, "lblActive")
        Me.lblActive.Name = "lblActive"
        '
        'NavigationBar
        '
        resources.ApplyResources(Me.NavigationBar, "NavigationBar")
        Me.NavigationBar.Name = "NavigationBar"
        '
        'frmConnessioni
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.NavigationBar)
        Me.Controls.Add(Me.lblActive)
        Me.Controls.Add(Me.chkActive)
        Me.Controls.Add(Me.lblReadWriteFile)
        Me.Controls.Add(Me.chkReadWriteFile)
        Me.Controls.Add(Me.txtReadIntervalTimeout)
        Me.Controls.Add(Me.lblReadIntervalTimeout)
        Me.Controls.Add(Me.txtDelay)
        Me.Controls.Add(Me.txtWatchTime)
        Me.Controls.Add(Me.txtDescrizione)
        Me.Controls.Add(Me.txtNome)
        Me.Controls.Add(Me.lblDelay)
        Me.Controls.Add(Me.cmbPortaCOM)
        Me.Controls.Add(Me.lblPortaCOM)
        Me.Controls.Add(Me.lblWatchTime)
        Me.Controls.Add(Me.cmbTipoConnessione)
        Me.Controls.Add(Me.lblTipoConnessione)
        Me.Controls.Add(Me.lblDescrizione)
        Me.Controls.Add(Me.lblNome)
        Me.Controls.Add(Me.pnlEthernet)
        Me.Controls.Add(Me.pnlCOM)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmConnessioni"
        Me.ShowInTaskbar = False
        Me.pnlCOM.ResumeLayout(False)
        Me.pnlEthernet.ResumeLayout(False)
        Me.pnlEthernet.PerformLayout()
        CType(Me.txtRemotePort, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtWatchTime, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtDelay, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtReadIntervalTimeout, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents lblNome As System.Windows.Forms.Label
    Friend WithEvents txtNome As Landador.Controlli.RegExTextBox2
    Friend WithEvents txtDescrizione As System.Windows.Forms.TextBox
    Friend WithEvents lblDescrizione As System.Windows.Forms.Label
    Friend WithEvents lblTipoConnessione As System.Windows.Forms.Label
    Friend WithEvents TT As System.Windows.Forms.ToolTip
    Friend WithEvents lblWatchTime As System.Windows.Forms.Label
    Friend WithEvents cmbTipoConnessione As Landador.Controlli.ComboBoxEx2
    Friend WithEvents pnlCOM As System.Windows.Forms.Panel
    Friend WithEvents cmbParità As Landador.Controlli.ComboBoxEx2
    Friend WithEvents lblParità As System.Windows.Forms.Label
    Friend WithEvents cmbStopBits As Landador.Controlli.ComboBoxEx2
    Friend WithEvents lblStopBits As System.Windows.Forms.Label
    Friend WithEvents cmbDataBits As Landador.Controlli.ComboBoxEx2
    Friend WithEvents lblDataBits As System.Windows.Forms.Label
    Friend WithEvents cmbBaudrate As Landador.Controlli.ComboBoxEx2
    Friend WithEvents lblBaudrate As System.Windows.Forms.Label
    Friend WithEvents cmbPortaCOM As Landador.Controlli.ComboBoxEx2
    Friend WithEvents lblPortaCOM As System.Windows.Forms.Label
    Friend WithEvents lblRemotePort As System.Windows.Forms.Label
    Friend WithEvents txtRemoteHost As Landador.Controlli.RegExTextBox2
    Friend WithEvents lblRemoteHost As System.Windows.Forms.Label
    Friend WithEvents pnlEthernet As System.Windows.Forms.Panel
    Friend WithEvents lblDelay As System.Windows.Forms.Label
    Friend WithEvents txtRemotePort As Landador.Controlli.NumericUpDownEx
    Friend WithEvents txtWatchTime As Landador.Controlli.NumericUpDownEx
    Friend WithEvents txtDelay As Landador.Controlli.NumericUpDownEx
    Friend WithEvents txtReadIntervalTimeout As Landador.Controlli.NumericUpDownEx
    Friend WithEvents lblReadIntervalTimeout As System.Windows.Forms.Label
    Friend WithEvents chkReadWriteFile As System.Windows.Forms.CheckBox
    Friend WithEvents lblReadWriteFile As System.Windows.Forms.Label
    Friend WithEvents lblActive As System.Windows.Forms.Label
    Friend WithEvents chkActive As System.Windows.Forms.CheckBox
    Friend WithEvents NavigationBar As Landador.Controlli.NavigationBar
End Class
End Namespace
