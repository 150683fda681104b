Namespace Finestre
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmVariabili
    Inherits System.Windows.Forms.Form

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmVariabili))
        Me.lblNome = New System.Windows.Forms.Label()
        Me.txtNome = New Landador.Controlli.RegExTextBox2()
        Me.txtDescrizione = New System.Windows.Forms.TextBox()
        Me.lblDescrizione = New System.Windows.Forms.Label()
        Me.lblIndirizzo = New System.Windows.Forms.Label()
        Me.lblRefreshTime = New System.Windows.Forms.Label()
        Me.lblType = New System.Windows.Forms.Label()
        Me.cmbTipo = New Landador.Controlli.ComboBoxEx2()
        Me.chkAttivo = New System.Windows.Forms.CheckBox()
        Me.cmbTipoDati = New Landador.Controlli.ComboBoxEx2()
        Me.lblDatatypeLbl = New System.Windows.Forms.Label()
        Me.lblAttivo = New System.Windows.Forms.Label()
        Me.TT = New System.Windows.Forms.ToolTip(Me.components)
        Me.txtRefreshTime = New Landador.Controlli.NumericUpDownEx()
        Me.txtLength = New Landador.Controlli.NumericUpDownEx()
        Me.chkByteOffset = New System.Windows.Forms.CheckBox()
        Me.txtRowHigh = New Landador.Controlli.RegExTextBox2()
        Me.txtRowLow = New Landador.Controlli.RegExTextBox2()
        Me.txtScaledHigh = New Landador.Controlli.RegExTextBox2()
        Me.txtScaledLow = New Landador.Controlli.RegExTextBox2()
        Me.txtIndirizzo = New Landador.Controlli.NumericUpDownEx()
        Me.lblBit = New System.Windows.Forms.Label()
        Me.cmbBit = New Landador.Controlli.ComboBoxEx2()
        Me.btnDuplica = New Landador.Controlli.ButtonEx2()
        Me.tc = New Landador.Controlli.TabControlEx()
        Me.tpProperty = New System.Windows.Forms.TabPage()
        Me.lblSoloInScrittura = New System.Windows.Forms.Label()
        Me.chkSoloInScrittura = New System.Windows.Forms.CheckBox()
        Me.lblByteOffset = New System.Windows.Forms.Label()
        Me.tpScaling = New System.Windows.Forms.TabPage()
        Me.lblValoriScalati = New System.Windows.Forms.Label()
        Me.lblLow = New System.Windows.Forms.Label()
        Me.lblValoriRow = New System.Windows.Forms.Label()
        Me.lblDataType = New System.Windows.Forms.Label()
        Me.lblTipoDato = New System.Windows.Forms.Label()
        Me.lblHigh = New System.Windows.Forms.Label()
        Me.chkScalingEnabled = New System.Windows.Forms.CheckBox()
        Me.NavigationBar = New Landador.Controlli.NavigationBar()
        Me.MyImageList1 = New Landador.Controlli.IconImageList()
        CType(Me.txtRefreshTime, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtLength, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtIndirizzo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tc.SuspendLayout()
        Me.tpProperty.SuspendLayout()
        Me.tpScaling.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblNome
        '
        resources.ApplyResources(Me.lblNome, "lblNome")
        Me.lblNome.Name = "lblNome"
        '
        'txtNome
        '
        resources.ApplyResources(Me.txtNome, "txtNome")
        Me.txtNome.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtNome.Name = "txtNome"
        Me.txtNome.Pattern = "^((\w{1,32}))$"
        Me.txtNome.RegExMsgType = Landador.RegularExpressions.RegExp.Patterns.Identifier
        Me.txtNome.RegExType = Landador.RegularExpressions.RegExp.Patterns.Identifier
        Me.TT.SetToolTip(Me.txtNome, resources.GetString("txtNome.ToolTip"))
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
        'lblIndirizzo
        '
        resources.ApplyResources(Me.lblIndirizzo, "lblIndirizzo")
        Me.lblIndirizzo.Name = "lblIndirizzo"
        '
        'lblRefreshTime
        '
        resources.ApplyResources(Me.lblRefreshTime, "lblRefreshTime")
        Me.lblRefreshTime.Name = "lblRefreshTime"
        '
        'lblType
        '
        resources.ApplyResources(Me.lblType, "lblType")
        Me.lblType.Name = "lblType"
        '
        'cmbTipo
        '
        resources.ApplyResources(Me.cmbTipo, "cmbTipo")
        Me.cmbTipo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbTipo.Name = "cmbTipo"
        Me.TT.SetToolTip(Me.cmbTipo, resources.GetString("cmbTipo.ToolTip"))
        '
        'chkAttivo
        '
        resources.ApplyResources(Me.chkAttivo, "chkAttivo")
        Me.chkAttivo.Name = "chkAttivo"
        Me.TT.SetToolTip(Me.chkAttivo, resources.GetString("chkAttivo.ToolTip"))
        '
        'cmbTipoDati
        '
        resources.ApplyResources(Me.cmbTipoDati, "cmbTipoDati")
        Me.cmbTipoDati.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbTipoDati.Name = "cmbTipoDati"
        Me.TT.SetToolTip(Me.cmbTipoDati, resources.GetString("cmbTipoDati.ToolTip"))
        '
        'lblDatatypeLbl
        '
        resources.ApplyResources(Me.lblDatatypeLbl, "lblDatatypeLbl")
        Me.lblDatatypeLbl.Name = "lblDatatypeLbl"
        '
        'lblAttivo
        '
        resources.ApplyResources(Me.lblAttivo, "lblAttivo")
        Me.lblAttivo.Name = "lblAttivo"
        '
        'txtRefreshTime
        '
        Me.txtRefreshTime.Increment = New Decimal(New Integer() {100, 0, 0, 0})
        resources.ApplyResources(Me.txtRefreshTime, "txtRefreshTime")
        Me.txtRefreshTime.Name = "txtRefreshTime"
        Me.TT.SetToolTip(Me.txtRefreshTime, resources.GetString("txtRefreshTime.ToolTip"))
        '
        'txtLength
        '
        resources.ApplyResources(Me.txtLength, "txtLength")
        Me.txtLength.Maximum = New Decimal(New Integer() {120, 0, 0, 0})
        Me.txtLength.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.txtLength.Name = "txtLength"
        Me.TT.SetToolTip(Me.txtLength, resources.GetString("txtLength.ToolTip"))
        Me.txtLength.Value = New Decimal(New Integer() {120, 0, 0, 0})
        '
        'chkByteOffset
        '
        resources.ApplyResources(Me.chkByteOffset, "chkByteOffset")
        Me.chkByteOffset.Name = "chkByteOffset"
        '
        'txtRowHigh
        '
        Me.txtRowHigh.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.txtRowHigh, "txtRowHigh")
        Me.txtRowHigh.MaxValue = "1000"
        Me.txtRowHigh.MinValue = "0"
        Me.txtRowHigh.Name = "txtRowHigh"
        Me.txtRowHigh.Pattern = "^(([-+]?[0-9]+[,]?[0-9]*([eE][-+]?[0-9]+)?))$"
        Me.txtRowHigh.RegExMsgType = Landador.RegularExpressions.RegExp.Patterns.RealNumber
        Me.txtRowHigh.RegExType = Landador.RegularExpressions.RegExp.Patterns.RealNumber
        '
        'txtRowLow
        '
        Me.txtRowLow.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.txtRowLow, "txtRowLow")
        Me.txtRowLow.MaxValue = "1000"
        Me.txtRowLow.MinValue = "0"
        Me.txtRowLow.Name = "txtRowLow"
        Me.txtRowLow.Pattern = "^(([-+]?[0-9]+[,]?[0-9]*([eE][-+]?[0-9]+)?))$"
        Me.txtRowLow.RegExMsgType = Landador.RegularExpressions.RegExp.Patterns.RealNumber
        Me.txtRowLow.RegExType = Landador.RegularExpressions.RegExp.Patterns.RealNumber
        '
        'txtScaledHigh
        '
        Me.txtScaledHigh.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.txtScaledHigh, "txtScaledHigh")
        Me.txtScaledHigh.MaxValue = "1000"
        Me.txtScaledHigh.MinValue = "0"
        Me.txtScaledHigh.Name = "txtScaledHigh"
        Me.txtScaledHigh.Pattern = "^(([-+]?[0-9]+[,]?[0-9]*([eE][-+]?[0-9]+)?))$"
        Me.txtScaledHigh.RegExMsgType = Landador.RegularExpressions.RegExp.Patterns.RealNumber
        Me.txtScaledHigh.RegExType = Landador.RegularExpressions.RegExp.Patterns.RealNumber
        '
        'txtScaledLow
        '
        Me.txtScaledLow.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.txtScaledLow, "txtScaledLow")
        Me.txtScaledLow.MaxValue = "1000"
        Me.txtScaledLow.MinValue = "0"
        Me.txtScaledLow.Name = "txtScaledLow"
        Me.txtScaledLow.Pattern = "^(([-+]?[0-9]+[,]?[0-9]*([eE][-+]?[0-9]+)?))$"
        Me.txtScaledLow.RegExMsgType = Landador.RegularExpressions.RegExp.Patterns.RealNumber
        Me.txtScaledLow.RegExType = Landador.RegularExpressions.RegExp.Patterns.RealNumber
        '
        'txtIndirizzo
        '
        resources.ApplyResources(Me.txtIndirizzo, "txtIndirizzo")
        Me.txtIndirizzo.Name = "txtIndirizzo"
        '
        'lblBit
        '
        resources.ApplyResources(Me.lblBit, "lblBit")
        Me.lblBit.Name = "lblBit"
        '
        'cmbBit
        '
        Me.cmbBit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cmbBit, "cmbBit")
        Me.cmbBit.Items.AddRange(New Object() {resources.GetString("cmbBit.Items"), resources.GetString("cmbBit.Items1"), resources.GetString("cmbBit.Items2"), resources.GetString("cmbBit.Items3"), resources.GetString("cmbBit.Items4"), resources.GetString("cmbBit.Items5"), resources.GetString("cmbBit.Items6"), resources.GetString("cmbBit.Items7"), resources.GetString("cmbBit.Items8"), resources.GetString("cmbBit.Items9"), resources.GetString("cmbBit.Items10"), resources.GetString("cmbBit.Items11"), resources.GetString("cmbBit.Items12"), resources.GetString("cmbBit.Items13"), resources.GetString("cmbBit.Items14"), resources.GetString("cmbBit.Items15")})
        Me.cmbBit.Name = "cmbBit"
        '
        'btnDuplica
        '
        resources.ApplyResources(Me.btnDuplica, "btnDuplica")
        Me.btnDuplica.Name = "btnDuplica"
        '
        'tc
        '
        resources.ApplyResources(Me.tc, "tc")
        Me.tc.Bevel = True
        Me.tc.Controls.Add(Me.tpProperty)
        Me.tc.Controls.Add(Me.tpScaling)
        Me.MyImageList1.SetImageList(Me.tc, CType(resources.GetObject("tc.ImageList"), Boolean))
        Me.tc.Name = "tc"
        Me.tc.SelectedIndex = 0
        Me.tc.SizeMode = System.Windows.Forms.TabSizeMode.Fixed
        Me.tc.TabColorDarker = True
        Me.tc.UseBackColorBehindTabs = True
        '
        'tpProperty
        '
        Me.tpProperty.Controls.Add(Me.txtLength)
        Me.tpProperty.Controls.Add(Me.lblSoloInScrittura)
        Me.tpProperty.Controls.Add(Me.chkSoloInScrittura)
        Me.tpProperty.Controls.Add(Me.lblByteOffset)
        Me.tpProperty.Controls.Add(Me.chkByteOffset)
        Me.tpProperty.Controls.Add(Me.txtNome)
        Me.tpProperty.Controls.Add(Me.lblNome)
        Me.tpProperty.Controls.Add(Me.txtRefreshTime)
        Me.tpProperty.Controls.Add(Me.lblDescrizione)
        Me.tpProperty.Controls.Add(Me.txtIndirizzo)
        Me.tpProperty.Controls.Add(Me.lblIndirizzo)
        Me.tpProperty.Controls.Add(Me.lblBit)
        Me.tpProperty.Controls.Add(Me.lblRefreshTime)
        Me.tpProperty.Controls.Add(Me.cmbBit)
        Me.tpProperty.Controls.Add(Me.txtDescrizione)
        Me.tpProperty.Controls.Add(Me.lblType)
        Me.tpProperty.Controls.Add(Me.cmbTipo)
        Me.tpProperty.Controls.Add(Me.lblAttivo)
        Me.tpProperty.Controls.Add(Me.chkAttivo)
        Me.tpProperty.Controls.Add(Me.lblDatatypeLbl)
        Me.tpProperty.Controls.Add(Me.cmbTipoDati)
        resources.ApplyResources(Me.tpProperty, "tpProperty")
        Me.tpProperty.Name = "tpProperty"
        '
        'lblSoloInScrittura
        '
        resources.ApplyResources(Me.lblSoloInScrittura, "lblSoloInScrittura")
        Me.lblSoloInScrittura.Name = "lblSoloInScrittura"
        '
        'chkSoloInScrittura
        '
        resources.ApplyResources(Me.chkSoloInScrittura, "chkSoloInScrittura")
        Me.chkSoloInScrittura.Name = "chkSoloInScrittura"
        '
        'lblByteOffset
        '
        resources.ApplyResources(Me.lblByteOffset, "lblByteOffset")
        Me.lblByteOffset.Name = "lblByteOffset"
        '
        'tpScaling
        '
        Me.tpScaling.Controls.Add(Me.txtScaledLow)
        Me.tpScaling.Controls.Add(Me.lblValoriScalati)
        Me.tpScaling.Controls.Add(Me.txtScaledHigh)
        Me.tpScaling.Controls.Add(Me.txtRowLow)
        Me.tpScaling.Controls.Add(Me.lblLow)
        Me.tpScaling.Controls.Add(Me.lblValoriRow)
        Me.tpScaling.Controls.Add(Me.lblDataType)
        Me.tpScaling.Controls.Add(Me.lblTipoDato)
        Me.tpScaling.Controls.Add(Me.txtRowHigh)
        Me.tpScaling.Controls.Add(Me.lblHigh)
        Me.tpScaling.Controls.Add(Me.chkScalingEnabled)
        resources.ApplyResources(Me.tpScaling, "tpScaling")
        Me.tpScaling.Name = "tpScaling"
        '
        'lblValoriScalati
        '
        resources.ApplyResources(Me.lblValoriScalati, "lblValoriScalati")
        Me.lblValoriScalati.Name = "lblValoriScalati"
        '
        'lblLow
        '
        resources.ApplyResources(Me.lblLow, "lblLow")
        Me.lblLow.Name = "lblLow"
        '
        'lblValoriRow
        '
        resources.ApplyResources(Me.lblValoriRow, "lblValoriRow")
        Me.lblValoriRow.Name = "lblValoriRow"
        '
        'lblDataType
        '
        Me.lblDataType.BackColor = System.Drawing.SystemColors.ControlLight
        Me.lblDataType.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.lblDataType, "lblDataType")
        Me.lblDataType.Name = "lblDataType"
        '
        'lblTipoDato
        '
        resources.ApplyResources(Me.lblTipoDato, "lblTipoDato")
        Me.lblTipoDato.Name = "lblTipoDato"
        '
        'lblHigh
        '
        resources.ApplyResources(Me.lblHigh, "lblHigh")
        Me.lblHigh.Name = "lblHigh"
        '
        'chkScalingEnabled
        '
        resources.ApplyResources(Me.chkScalingEnabled, "chkScalingEnabled")
        Me.chkScalingEnabled.Name = "chkScalingEnabled"
        Me.chkScalingEnabled.UseVisualStyleBackColor = True
        '
        'NavigationBar
        '
        resources.ApplyResources(Me.NavigationBar, "NavigationBar")
        Me.NavigationBar.Name = "NavigationBar"
        '
        'frmVariabili
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.btnDuplica)
        Me.Controls.Add(Me.NavigationBar)
        Me.Controls.Add(Me.tc)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmVariabili"
        Me.ShowInTaskbar = False
        Me.Tag = "Variabili.htm"
        CType(Me.txtRefreshTime, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtLength, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtIndirizzo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tc.ResumeLayout(False)
        Me.tpProperty.ResumeLayout(False)
        Me.tpProperty.PerformLayout()
        Me.tpScaling.ResumeLayout(False)
        Me.tpScaling.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents NavigationBar As Landador.Controlli.NavigationBar
    Friend WithEvents lblNome As System.Windows.Forms.Label
    Friend WithEvents txtNome As Landador.Controlli.RegExTextBox2
    Friend WithEvents txtDescrizione As System.Windows.Forms.TextBox
    Friend WithEvents lblDescrizione As System.Windows.Forms.Label
    Friend WithEvents lblIndirizzo As System.Windows.Forms.Label
    Friend WithEvents lblRefreshTime As System.Windows.Forms.Label
    Friend WithEvents lblType As System.Windows.Forms.Label
    Friend WithEvents cmbTipo As Landador.Controlli.ComboBoxEx2
    Friend WithEvents chkAttivo As System.Windows.Forms.CheckBox
    Friend WithEvents cmbTipoDati As Landador.Controlli.ComboBoxEx2
    Friend WithEvents lblDatatypeLbl As System.Windows.Forms.Label
    Friend WithEvents TT As System.Windows.Forms.ToolTip
    Friend WithEvents lblAttivo As System.Windows.Forms.Label
    Friend WithEvents lblBit As System.Windows.Forms.Label
    Friend WithEvents cmbBit As Landador.Controlli.ComboBoxEx2
    Friend WithEvents txtIndirizzo As Landador.Controlli.NumericUpDownEx
    Friend WithEvents txtRefreshTime As Landador.Controlli.NumericUpDownEx
    Friend WithEvents btnDuplica As Landador.Controlli.ButtonEx2
    Friend WithEvents tc As Landador.Controlli.TabControlEx
    Friend WithEvents tpProperty As System.Windows.Forms.TabPage
    Friend WithEvents tpScaling As System.Windows.Forms.TabPage
    Friend WithEvents txtScaledLow As Landador.Controlli.RegExTextBox2
    Friend WithEvents lblValoriScalati As System.Windows.Forms.Label
    Friend WithEvents txtScaledHigh As Landador.Controlli.RegExTextBox2
    Friend WithEvents txtRowLow As Landador.Controlli.RegExTextBox2
    Friend WithEvents lblLow As System.Windows.Forms.Label
    Friend WithEvents lblValoriRow As System.Windows.Forms.Label
    Friend WithEvents lblDataType As System.Windows.Forms.Label
    Friend WithEvents lblTipoDato As System.Windows.Forms.Label
    Friend WithEvents txtRowHigh As Landador.Controlli.RegExTextBox2
    Friend WithEvents lblHigh As System.Windows.Forms.Label
    Friend WithEvents chkScalingEnabled As System.Windows.Forms.CheckBox
    Friend WithEvents MyImageList1 As Landador.Controlli.IconImageList
    Friend WithEvents lblByteOffset As System.Windows.Forms.Label
    Friend WithEvents chkByteOffset As System.Windows.Forms.CheckBox
    Friend WithEvents lblSoloInScrittura As System.Windows.Forms.Label
    Friend WithEvents chkSoloInScrittura As System.Windows.Forms.CheckBox
    Friend WithEvents txtLength As Landador.Controlli.NumericUpDownEx

End Class
End Namespace
