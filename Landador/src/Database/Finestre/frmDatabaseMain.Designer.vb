Namespace Database.Finestre
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmDatabaseMain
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
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla mediante l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDatabaseMain))
        Me.pnlSX = New System.Windows.Forms.Panel()
        Me.TV = New Landador.Controlli.TreeViewEx()
        Me.cmsTV = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.cmTaglia = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmCopia = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmIncolla = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmElimina = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmSep1 = New System.Windows.Forms.ToolStripSeparator()
        Me.cmProprietà = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmSep2 = New System.Windows.Forms.ToolStripSeparator()
        Me.cmConnessione = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmDispositivo = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmVariabile = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmSep3 = New System.Windows.Forms.ToolStripSeparator()
        Me.cmSu = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmGiu = New System.Windows.Forms.ToolStripMenuItem()
        Me.Splitter = New System.Windows.Forms.Splitter()
        Me.mnuStrip = New System.Windows.Forms.MenuStrip()
        Me.msFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.msFileEsci = New System.Windows.Forms.ToolStripMenuItem()
        Me.msEdit = New System.Windows.Forms.ToolStripMenuItem()
        Me.msEditTaglia = New System.Windows.Forms.ToolStripMenuItem()
        Me.msEditCopia = New System.Windows.Forms.ToolStripMenuItem()
        Me.msEditIncolla = New System.Windows.Forms.ToolStripMenuItem()
        Me.msEditElimina = New System.Windows.Forms.ToolStripMenuItem()
        Me.msEditSep1 = New System.Windows.Forms.ToolStripSeparator()
        Me.msEditProprietà = New System.Windows.Forms.ToolStripMenuItem()
        Me.msAdd = New System.Windows.Forms.ToolStripMenuItem()
        Me.msAddConnessione = New System.Windows.Forms.ToolStripMenuItem()
        Me.msAddDispositivo = New System.Windows.Forms.ToolStripMenuItem()
        Me.msAddVariabile = New System.Windows.Forms.ToolStripMenuItem()
        Me.msAiuto = New System.Windows.Forms.ToolStripMenuItem()
        Me.msAiutoGuida = New System.Windows.Forms.ToolStripMenuItem()
        Me.ts = New System.Windows.Forms.ToolStrip()
        Me.tsConnessione = New System.Windows.Forms.ToolStripButton()
        Me.tsDispositivo = New System.Windows.Forms.ToolStripButton()
        Me.tsVariabile = New System.Windows.Forms.ToolStripButton()
        Me.tsMapping = New System.Windows.Forms.ToolStripButton()
        Me.tsSep2 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsTaglia = New System.Windows.Forms.ToolStripButton()
        Me.tsCopia = New System.Windows.Forms.ToolStripButton()
        Me.tsIncolla = New System.Windows.Forms.ToolStripButton()
        Me.tsElimina = New System.Windows.Forms.ToolStripButton()
        Me.tsProperty = New System.Windows.Forms.ToolStripButton()
        Me.tsSep3 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsEsci = New System.Windows.Forms.ToolStripButton()
        Me.tsHelp = New System.Windows.Forms.ToolStripButton()
        Me.TabControl = New Landador.Controlli.TabControlEx()
        Me.tpConnessioni = New System.Windows.Forms.TabPage()
        Me.grdConnessioni = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.tpDispositivi = New System.Windows.Forms.TabPage()
        Me.grdDisp = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.tpVariabili = New System.Windows.Forms.TabPage()
        Me.grdVariabili = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.CultureManager1 = New Landador.Utils.CultureManager(Me.components)
        Me.tmrUpdateVar = New System.Windows.Forms.Timer(Me.components)
        Me.MyImageList1 = New Landador.Controlli.IconImageList()
        Me.btnMapping = New Landador.Controlli.ButtonEx2()
        Me.btnClose = New Landador.Controlli.ButtonEx2()
        Me.btnHelp = New Landador.Controlli.ButtonEx2()
        Me.pnlDown = New System.Windows.Forms.Panel()
        Me.bsConnessione = New System.Windows.Forms.BindingSource(Me.components)
        Me.bsDispositivo = New System.Windows.Forms.BindingSource(Me.components)
        Me.bsVariabile = New System.Windows.Forms.BindingSource(Me.components)
        Me.pnlSX.SuspendLayout()
        Me.cmsTV.SuspendLayout()
        Me.mnuStrip.SuspendLayout()
        Me.ts.SuspendLayout()
        Me.TabControl.SuspendLayout()
        Me.tpConnessioni.SuspendLayout()
        CType(Me.grdConnessioni, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpDispositivi.SuspendLayout()
        CType(Me.grdDisp, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpVariabili.SuspendLayout()
        CType(Me.grdVariabili, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlDown.SuspendLayout()
        CType(Me.bsConnessione, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.bsDispositivo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.bsVariabile, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlSX
        '
        Me.pnlSX.Controls.Add(Me.TV)
        resources.ApplyResources(Me.pnlSX, "pnlSX")
        Me.pnlSX.Name = "pnlSX"
        '
        'TV
        '
        Me.TV.AllowDrop = True
        resources.ApplyResources(Me.TV, "TV")
        Me.TV.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TV.ContextMenuStrip = Me.cmsTV
        Me.TV.FullRowSelect = True
        Me.MyImageList1.SetImageList(Me.TV, CType(resources.GetObject("TV.ImageList"), Boolean))
        Me.TV.ItemHeight = 16
        Me.TV.Name = "TV"
        '
        'cmsTV
        '
        Me.MyImageList1.SetImageList(Me.cmsTV, CType(resources.GetObject("cmsTV.ImageList"), Boolean))
        Me.cmsTV.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmTaglia, Me.cmCopia, Me.cmIncolla, Me.cmElimina, Me.cmSep1, Me.cmProprietà, Me.cmSep2, Me.cmConnessione, Me.cmDispositivo, Me.cmVariabile, Me.cmSep3, Me.cmSu, Me.cmGiu})
        Me.cmsTV.Name = "cmsTV"
        resources.ApplyResources(Me.cmsTV, "cmsTV")
        '
        'cmTaglia
        '
        Me.cmTaglia.Name = "cmTaglia"
        resources.ApplyResources(Me.cmTaglia, "cmTaglia")
        '
        'cmCopia
        '
        Me.cmCopia.Name = "cmCopia"
        resources.ApplyResources(Me.cmCopia, "cmCopia")
        '
        'cmIncolla
        '
        Me.cmIncolla.Name = "cmIncolla"
        resources.ApplyResources(Me.cmIncolla, "cmIncolla")
        '
        'cmElimina
        '
        Me.cmElimina.Name = "cmElimina"
        resources.ApplyResources(Me.cmElimina, "cmElimina")
        '
        'cmSep1
        '
        Me.cmSep1.Name = "cmSep1"
        resources.ApplyResources(Me.cmSep1, "cmSep1")
        '
        'cmProprietà
        '
        Me.cmProprietà.Name = "cmProprietà"
        resources.ApplyResources(Me.cmProprietà, "cmProprietà")
        '
        'cmSep2
        '
        Me.cmSep2.Name = "cmSep2"
        resources.ApplyResources(Me.cmSep2, "cmSep2")
        '
        'cmConnessione
        '
        Me.cmConnessione.Name = "cmConnessione"
        resources.ApplyResources(Me.cmConnessione, "cmConnessione")
        '
        'cmDispositivo
        '
        Me.cmDispositivo.Name = "cmDispositivo"
        resources.ApplyResources(Me.cmDispositivo, "cmDispositivo")
        '
        'cmVariabile
        '
        Me.cmVariabile.Name = "cmVariabile"
        resources.ApplyResources(Me.cmVariabile, "cmVariabile")
        '
        'cmSep3
        '
        Me.cmSep3.Name = "cmSep3"
        resources.ApplyResources(Me.cmSep3, "cmSep3")
        '
        'cmSu
        '
        resources.ApplyResources(Me.cmSu, "cmSu")
        Me.MyImageList1.SetImageKeyTSI(Me.cmSu, resources.GetString("cmSu.ImageKeyTSI"))
        Me.cmSu.Name = "cmSu"
        '
        'cmGiu
        '
        resources.ApplyResources(Me.cmGiu, "cmGiu")
        Me.MyImageList1.SetImageKeyTSI(Me.cmGiu, resources.GetString("cmGiu.ImageKeyTSI"))
        Me.cmGiu.Name = "cmGiu"
        '
        'Splitter
        '
        resources.ApplyResources(Me.Splitter, "Splitter")
        Me.Splitter.Name = "Splitter"
        Me.Splitter.TabStop = False
        '
        'mnuStrip
        '
        Me.mnuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.msFile, Me.msEdit, Me.msAdd, Me.msAiuto})
        resources.ApplyResources(Me.mnuStrip, "mnuStrip")
        Me.mnuStrip.Name = "mnuStrip"
        '
        'msFile
        '
        Me.msFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.msFileEsci})
        Me.msFile.Name = "msFile"
        resources.ApplyResources(Me.msFile, "msFile")
        '
        'msFileEsci
        '
        resources.ApplyResources(Me.msFileEsci, "msFileEsci")
        Me.MyImageList1.SetImageKeyTSI(Me.msFileEsci, resources.GetString("msFileEsci.ImageKeyTSI"))
        Me.msFileEsci.Name = "msFileEsci"
        '
        'msEdit
        '
        Me.msEdit.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.msEditTaglia, Me.msEditCopia, Me.msEditIncolla, Me.msEditElimina, Me.msEditSep1, Me.msEditProprietà})
        Me.msEdit.Name = "msEdit"
        resources.ApplyResources(Me.msEdit, "msEdit")
        '
        'msEditTaglia
        '
        resources.ApplyResources(Me.msEditTaglia, "msEditTaglia")
        Me.MyImageList1.SetImageKeyTSI(Me.msEditTaglia, resources.GetString("msEditTaglia.ImageKeyTSI"))
        Me.msEditTaglia.Name = "msEditTaglia"
        '
        'msEditCopia
        '
        resources.ApplyResources(Me.msEditCopia, "msEditCopia")
        Me.MyImageList1.SetImageKeyTSI(Me.msEditCopia, resources.GetString("msEditCopia.ImageKeyTSI"))
        Me.msEditCopia.Name = "msEditCopia"
        '
        'msEditIncolla
        '
        resources.ApplyResources(Me.msEditIncolla, "msEditIncolla")
        Me.MyImageList1.SetImageKeyTSI(Me.msEditIncolla, resources.GetString("msEditIncolla.ImageKeyTSI"))
        Me.msEditIncolla.Name = "msEditIncolla"
        '
        'msEditElimina
        '
        resources.ApplyResources(Me.msEditElimina, "msEditElimina")
        Me.MyImageList1.SetImageKeyTSI(Me.msEditElimina, resources.GetString("msEditElimina.ImageKeyTSI"))
        Me.msEditElimina.Name = "msEditElimina"
        '
        'msEditSep1
        '
        Me.msEditSep1.Name = "msEditSep1"
        resources.ApplyResources(Me.msEditSep1, "msEditSep1")
        '
        'msEditProprietà
        '
        resources.ApplyResources(Me.msEditProprietà, "msEditProprietà")
        Me.MyImageList1.SetImageKeyTSI(Me.msEditProprietà, resources.GetString("msEditProprietà.ImageKeyTSI"))
        Me.msEditProprietà.Name = "msEditProprietà"
        '
        'msAdd
        '
        Me.msAdd.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.msAddConnessione, Me.msAddDispositivo, Me.msAddVariabile})
        Me.msAdd.Name = "msAdd"
        resources.ApplyResources(Me.msAdd, "msAdd")
        '
        'msAddConnessione
        '
        resources.ApplyResources(Me.msAddConnessione, "msAddConnessione")
        Me.MyImageList1.SetImageKeyTSI(Me.msAddConnessione, resources.GetString("msAddConnessione.ImageKeyTSI"))
        Me.msAddConnessione.Name = "msAddConnessione"
        '
        'msAddDispositivo
        '
        resources.ApplyResources(Me.msAddDispositivo, "msAddDispositivo")
        Me.MyImageList1.SetImageKeyTSI(Me.msAddDispositivo, resources.GetString("msAddDispositivo.ImageKeyTSI"))
        Me.msAddDispositivo.Name = "msAddDispositivo"
        '
        'msAddVariabile
        '
        resources.ApplyResources(Me.msAddVariabile, "msAddVariabile")
        Me.MyImageList1.SetImageKeyTSI(Me.msAddVariabile, resources.GetString("msAddVariabile.ImageKeyTSI"))
        Me.msAddVariabile.Name = "msAddVariabile"
        '
        'msAiuto
        '
        Me.msAiuto.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.msAiutoGuida})
        Me.msAiuto.Name = "msAiuto"
        resources.ApplyResources(Me.msAiuto, "msAiuto")
        '
        'msAiutoGuida
        '
        resources.ApplyResources(Me.msAiutoGuida, "msAiutoGuida")
        Me.MyImageList1.SetImageKeyTSI(Me.msAiutoGuida, resources.GetString("msAiutoGuida.ImageKeyTSI"))
        Me.msAiutoGuida.Name = "msAiutoGuida"
        '
        'ts
        '
        Me.ts.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.MyImageList1.SetImageList(Me.ts, CType(resources.GetObject("ts.ImageList"), Boolean))
        Me.ts.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsConnessione, Me.tsDispositivo, Me.tsVariabile, Me.tsMapping, Me.tsSep2, Me.tsTaglia, Me.tsCopia, Me.tsIncolla, Me.tsElimina, Me.tsProperty, Me.tsSep3, Me.tsEsci, Me.tsHelp})
        resources.ApplyResources(Me.ts, "ts")
        Me.ts.Name = "ts"
        '
        'tsConnessione
        '
        Me.tsConnessione.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.tsConnessione, "tsConnessione")
        Me.MyImageList1.SetImageKeyTSI(Me.tsConnessione, resources.GetString("tsConnessione.ImageKeyTSI"))
        Me.tsConnessione.Name = "tsConnessione"
        '
        'tsDispositivo
        '
        Me.tsDispositivo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.tsDispositivo, "tsDispositivo")
        Me.MyImageList1.SetImageKeyTSI(Me.tsDispositivo, resources.GetString("tsDispositivo.ImageKeyTSI"))
        Me.tsDispositivo.Name = "tsDispositivo"
        '
        'tsVariabile
        '
        Me.tsVariabile.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.tsVariabile, "tsVariabile")
        Me.MyImageList1.SetImageKeyTSI(Me.tsVariabile, resources.GetString("tsVariabile.ImageKeyTSI"))
        Me.tsVariabile.Name = "tsVariabile"
        '
        'tsMapping
        '
        Me.tsMapping.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.tsMapping, "tsMapping")
        Me.MyImageList1.SetImageKeyTSI(Me.tsMapping, resources.GetString("tsMapping.ImageKeyTSI"))
        Me.tsMapping.Name = "tsMapping"
        '
        'tsSep2
        '
        Me.tsSep2.Name = "tsSep2"
        resources.ApplyResources(Me.tsSep2, "tsSep2")
        '
        'tsTaglia
        '
        Me.tsTaglia.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.tsTaglia, "tsTaglia")
        Me.MyImageList1.SetImageKeyTSI(Me.tsTaglia, resources.GetString("tsTaglia.ImageKeyTSI"))
        Me.tsTaglia.Name = "tsTaglia"
        '
        'tsCopia
        '
        Me.tsCopia.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.tsCopia, "tsCopia")
        Me.MyImageList1.SetImageKeyTSI(Me.tsCopia, resources.GetString("tsCopia.ImageKeyTSI"))
        Me.tsCopia.Name = "tsCopia"
        '
        'tsIncolla
        '
        Me.tsIncolla.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.tsIncolla, "tsIncolla")
        Me.MyImageList1.SetImageKeyTSI(Me.tsIncolla, resources.GetString("tsIncolla.ImageKeyTSI"))
        Me.tsIncolla.Name = "tsIncolla"
        '
        'tsElimina
        '
        Me.tsElimina.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.tsElimina, "tsElimina")
        Me.MyImageList1.SetImageKeyTSI(Me.tsElimina, resources.GetString("tsElimina.ImageKeyTSI"))
        Me.tsElimina.Name = "tsElimina"
        '
        'tsProperty
        '
        Me.tsProperty.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.tsProperty, "tsProperty")
        Me.MyImageList1.SetImageKeyTSI(Me.tsProperty, resources.GetString("tsProperty.ImageKeyTSI"))
        Me.tsProperty.Name = "tsProperty"
        '
        'tsSep3
        '
        Me.tsSep3.Name = "tsSep3"
        resources.ApplyResources(Me.tsSep3, "tsSep3")
        '
        'tsEsci
        '
        Me.tsEsci.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.tsEsci, "tsEsci")
        Me.MyImageList1.SetImageKeyTSI(Me.tsEsci, resources.GetString("tsEsci.ImageKeyTSI"))
        Me.tsEsci.Name = "tsEsci"
        '
        'tsHelp
        '
        Me.tsHelp.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.tsHelp, "tsHelp")
        Me.MyImageList1.SetImageKeyTSI(Me.tsHelp, resources.GetString("tsHelp.ImageKeyTSI"))
        Me.tsHelp.Name = "tsHelp"
        '
        'TabControl
        '
        Me.TabControl.Bevel = True
        Me.TabControl.Controls.Add(Me.tpConnessioni)
        Me.TabControl.Controls.Add(Me.tpDispositivi)
        Me.TabControl.Controls.Add(Me.tpVariabili)
        resources.ApplyResources(Me.TabControl, "TabControl")
        Me.MyImageList1.SetImageList(Me.TabControl, CType(resources.GetObject("TabControl.ImageList"), Boolean))
        Me.TabControl.Name = "TabControl"
        Me.TabControl.SelectedIndex = 0
        Me.TabControl.SizeMode = System.Windows.Forms.TabSizeMode.Fixed
        Me.TabControl.TabColorDarker = True
        Me.TabControl.UseBackColorBehindTabs = True
        '
        'tpConnessioni
        '
        Me.tpConnessioni.BackColor = System.Drawing.SystemColors.Control
        Me.tpConnessioni.Controls.Add(Me.grdConnessioni)
        resources.ApplyResources(Me.tpConnessioni, "tpConnessioni")
        Me.tpConnessioni.Name = "tpConnessioni"
        '
        'grdConnessioni
        '
        Me.grdConnessioni.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.grdConnessioni.AllowEditing = False
        Me.grdConnessioni.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me.grdConnessioni.AutoGenerateColumns = False
        Me.grdConnessioni.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.None
        resources.ApplyResources(Me.grdConnessioni, "grdConnessioni")
        Me.grdConnessioni.ContextMenuStrip = Me.cmsTV
        Me.grdConnessioni.DataSource = Me.bsConnessione
        Me.grdConnessioni.DrawMode = C1.Win.C1FlexGrid.DrawModeEnum.OwnerDraw
        Me.grdConnessioni.ExtendLastCol = True
        Me.grdConnessioni.FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.Solid
        Me.grdConnessioni.Name = "grdConnessioni"
        Me.grdConnessioni.Rows.Count = 1
        Me.grdConnessioni.Rows.DefaultSize = 18
        Me.grdConnessioni.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.RowRange
        Me.grdConnessioni.StyleInfo = resources.GetString("grdConnessioni.StyleInfo")
        Me.grdConnessioni.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2010Blue
        '
        'tpDispositivi
        '
        Me.tpDispositivi.BackColor = System.Drawing.SystemColors.Control
        Me.tpDispositivi.Controls.Add(Me.grdDisp)
        resources.ApplyResources(Me.tpDispositivi, "tpDispositivi")
        Me.tpDispositivi.Name = "tpDispositivi"
        '
        'grdDisp
        '
        Me.grdDisp.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.grdDisp.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.[None]
        Me.grdDisp.AutoGenerateColumns = False
        Me.grdDisp.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.None
        resources.ApplyResources(Me.grdDisp, "grdDisp")
        Me.grdDisp.ContextMenuStrip = Me.cmsTV
        Me.grdDisp.DataSource = Me.bsDispositivo
        Me.grdDisp.DrawMode = C1.Win.C1FlexGrid.DrawModeEnum.OwnerDraw
        Me.grdDisp.ExtendLastCol = True
        Me.grdDisp.FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.Solid
        Me.grdDisp.Name = "grdDisp"
        Me.grdDisp.Rows.Count = 1
        Me.grdDisp.Rows.DefaultSize = 18
        Me.grdDisp.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.RowRange
        Me.grdDisp.StyleInfo = resources.GetString("grdDisp.StyleInfo")
        Me.grdDisp.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2010Blue
        '
        'tpVariabili
        '
        Me.tpVariabili.BackColor = System.Drawing.SystemColors.Control
        Me.tpVariabili.Controls.Add(Me.grdVariabili)
        resources.ApplyResources(Me.tpVariabili, "tpVariabili")
        Me.tpVariabili.Name = "tpVariabili"
        '
        'grdVariabili
        '
        Me.grdVariabili.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.grdVariabili.AllowEditing = False
        Me.grdVariabili.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me.grdVariabili.AutoGenerateColumns = False
        Me.grdVariabili.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.None
        resources.ApplyResources(Me.grdVariabili, "grdVariabili")
        Me.grdVariabili.ContextMenuStrip = Me.cmsTV
        Me.grdVariabili.DataSource = Me.bsVariabile
        Me.grdVariabili.ExtendLastCol = True
        Me.grdVariabili.FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.Solid
        Me.grdVariabili.KeyActionEnter = C1.Win.C1FlexGrid.KeyActionEnum.None
        Me.grdVariabili.KeyActionTab = C1.Win.C1FlexGrid.KeyActionEnum.MoveAcrossOut
        Me.grdVariabili.Name = "grdVariabili"
        Me.grdVariabili.Rows.Count = 1
        Me.grdVariabili.Rows.DefaultSize = 18
        Me.grdVariabili.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.RowRange
        Me.grdVariabili.StyleInfo = resources.GetString("grdVariabili.StyleInfo")
        Me.grdVariabili.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2010Blue
        '
        'CultureManager1
        '
        Me.CultureManager1.ExcludeProperties.Add("ColumnInfo")
        Me.CultureManager1.ManagedControl = Me
        '
        'tmrUpdateVar
        '
        Me.tmrUpdateVar.Enabled = True
        Me.tmrUpdateVar.Interval = 500
        '
        'btnMapping
        '
        resources.ApplyResources(Me.btnMapping, "btnMapping")
        Me.MyImageList1.SetImageList(Me.btnMapping, CType(resources.GetObject("btnMapping.ImageList"), Boolean))
        Me.btnMapping.Name = "btnMapping"
        Me.btnMapping.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        resources.ApplyResources(Me.btnClose, "btnClose")
        Me.MyImageList1.SetImageList(Me.btnClose, CType(resources.GetObject("btnClose.ImageList"), Boolean))
        Me.btnClose.Name = "btnClose"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'btnHelp
        '
        resources.ApplyResources(Me.btnHelp, "btnHelp")
        Me.MyImageList1.SetImageList(Me.btnHelp, CType(resources.GetObject("btnHelp.ImageList"), Boolean))
        Me.btnHelp.Name = "btnHelp"
        '
        'pnlDown
        '
        Me.pnlDown.Controls.Add(Me.btnMapping)
        Me.pnlDown.Controls.Add(Me.btnHelp)
        Me.pnlDown.Controls.Add(Me.btnClose)
        resources.ApplyResources(Me.pnlDown, "pnlDown")
        Me.pnlDown.Name = "pnlDown"
        '
        'bsConnessione
        '
        Me.bsConnessione.DataSource = GetType(Landador.Database.Driver.Connessione)
        '
        'bsDispositivo
        '
        Me.bsDispositivo.DataSource = GetType(Landador.Database.Driver.Dispositivo)
        '
        'bsVariabile
        '
        Me.bsVariabile.DataSource = GetType(Landador.Database.Driver.Variabile)
        '
        'frmDatabaseMain
        '
        Me.AcceptButton = Me.btnClose
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.TabControl)
        Me.Controls.Add(Me.Splitter)
        Me.Controls.Add(Me.pnlSX)
        Me.Controls.Add(Me.pnlDown)
        Me.Controls.Add(Me.ts)
        Me.Controls.Add(Me.mnuStrip)
        Me.KeyPreview = True
        Me.MainMenuStrip = Me.mnuStrip
        Me.MinimizeBox = False
        Me.Name = "frmDatabaseMain"
        Me.ShowInTaskbar = False
        Me.Tag = "Database\Database.htm"
        Me.pnlSX.ResumeLayout(False)
        Me.cmsTV.ResumeLayout(False)
        Me.mnuStrip.ResumeLayout(False)
        Me.mnuStrip.PerformLayout()
        Me.ts.ResumeLayout(False)
        Me.ts.PerformLayout()
        Me.TabControl.ResumeLayout(False)
        Me.tpConnessioni.ResumeLayout(False)
        CType(Me.grdConnessioni, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpDispositivi.ResumeLayout(False)
        CType(Me.grdDisp, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpVariabili.ResumeLayout(False)
        CType(Me.grdVariabili, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlDown.ResumeLayout(False)
        CType(Me.bsConnessione, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.bsDispositivo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.bsVariabile, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents pnlSX As System.Windows.Forms.Panel
    Friend WithEvents TV As Landador.Controlli.TreeViewEx
    Friend WithEvents Splitter As System.Windows.Forms.Splitter
    Friend WithEvents mnuStrip As System.Windows.Forms.MenuStrip
    Friend WithEvents msFile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msFileEsci As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msEdit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msEditTaglia As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msEditCopia As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msEditIncolla As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msEditSep1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents msEditProprietà As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msEditElimina As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msAdd As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msAddConnessione As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msAddDispositivo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msAddVariabile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msAiuto As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msAiutoGuida As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ts As System.Windows.Forms.ToolStrip
    Friend WithEvents tsConnessione As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsDispositivo As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsVariabile As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsSep2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsTaglia As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsCopia As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsIncolla As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsElimina As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsProperty As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsSep3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsEsci As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsHelp As System.Windows.Forms.ToolStripButton
    Friend WithEvents cmsTV As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents cmTaglia As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmCopia As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmIncolla As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmElimina As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmProprietà As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmSep1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents cmSep2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents cmConnessione As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmDispositivo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmVariabile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CultureManager1 As Landador.Utils.CultureManager
    Friend WithEvents tmrUpdateVar As System.Windows.Forms.Timer
    Friend WithEvents TabControl As Landador.Controlli.TabControlEx
    Friend WithEvents tpConnessioni As System.Windows.Forms.TabPage
    Friend WithEvents grdConnessioni As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents tpDispositivi As System.Windows.Forms.TabPage
    Friend WithEvents grdDisp As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents tpVariabili As System.Windows.Forms.TabPage
    Friend WithEvents grdVariabili As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents bsConnessione As System.Windows.Forms.BindingSource
    Friend WithEvents bsDispositivo As System.Windows.Forms.BindingSource
    Friend WithEvents MyImageList1 As Landador.Controlli.IconImageList
    Friend WithEvents bsVariabile As System.Windows.Forms.BindingSource
    Friend WithEvents pnlDown As System.Windows.Forms.Panel
    Friend WithEvents btnMapping As Landador.Controlli.ButtonEx2
    Friend WithEvents btnHelp As Landador.Controlli.ButtonEx2
    Friend WithEvents btnClose As Landador.Controlli.ButtonEx2
    Friend WithEvents tsMapping As System.Windows.Forms.ToolStripButton
    Friend WithEvents cmSep3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents cmSu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmGiu As System.Windows.Forms.ToolStripMenuItem
End Class
End Namespace
