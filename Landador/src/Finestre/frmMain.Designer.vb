Namespace Finestre
Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla mediante l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.pnlSX = New System.Windows.Forms.Panel
        Me.TV = New Landador.Controlli.TreeViewEx
        Me.cmsTV = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.cmTaglia = New System.Windows.Forms.ToolStripMenuItem
        Me.cmCopia = New System.Windows.Forms.ToolStripMenuItem
        Me.cmIncolla = New System.Windows.Forms.ToolStripMenuItem
        Me.cmElimina = New System.Windows.Forms.ToolStripMenuItem
        Me.cmSep1 = New System.Windows.Forms.ToolStripSeparator
        Me.cmProprietà = New System.Windows.Forms.ToolStripMenuItem
        Me.cmSep2 = New System.Windows.Forms.ToolStripSeparator
        Me.cmConnessione = New System.Windows.Forms.ToolStripMenuItem
        Me.cmDispositivo = New System.Windows.Forms.ToolStripMenuItem
        Me.cmVariabile = New System.Windows.Forms.ToolStripMenuItem
        Me.cmCommand = New System.Windows.Forms.ToolStripMenuItem
        Me.cmSep3 = New System.Windows.Forms.ToolStripSeparator
        Me.cmLogSingolo = New System.Windows.Forms.ToolStripMenuItem
        Me.cmLogAll = New System.Windows.Forms.ToolStripMenuItem
        Me.pnlInfo = New System.Windows.Forms.Panel
        Me.pnlInfoDevice = New System.Windows.Forms.Panel
        Me.lblReadRequests = New System.Windows.Forms.Label
        Me.lblWriteErrors = New System.Windows.Forms.Label
        Me.lblReadRequestsLbl = New System.Windows.Forms.Label
        Me.lblWriteErrorsLbl = New System.Windows.Forms.Label
        Me.lblReadErrors = New System.Windows.Forms.Label
        Me.lblWriteRequests = New System.Windows.Forms.Label
        Me.lblReadErrorsLbl = New System.Windows.Forms.Label
        Me.lblWriteRequestsLbl = New System.Windows.Forms.Label
        Me.pnlInfoServer = New System.Windows.Forms.Panel
        Me.lblOpcClient = New System.Windows.Forms.Label
        Me.lblOpcClientLbl = New System.Windows.Forms.Label
        Me.lblLicensePoint = New System.Windows.Forms.Label
        Me.lblUsedPoint = New System.Windows.Forms.Label
        Me.lblLicensePointLbl = New System.Windows.Forms.Label
        Me.lblUsedPointLbl = New System.Windows.Forms.Label
        Me.Splitter = New System.Windows.Forms.Splitter
        Me.Timer1Secondo = New System.Windows.Forms.Timer(Me.components)
        Me.NI = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.cmNI = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.cmNiVisualizza = New System.Windows.Forms.ToolStripMenuItem
        Me.cmNiNascondi = New System.Windows.Forms.ToolStripMenuItem
        Me.cmNiSep = New System.Windows.Forms.ToolStripSeparator
        Me.cmNiEsci = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuStrip = New System.Windows.Forms.MenuStrip
        Me.msFile = New System.Windows.Forms.ToolStripMenuItem
        Me.msFileNuovo = New System.Windows.Forms.ToolStripMenuItem
        Me.msFileApri = New System.Windows.Forms.ToolStripMenuItem
        Me.msFileSalva = New System.Windows.Forms.ToolStripMenuItem
        Me.msFileSalvaConNome = New System.Windows.Forms.ToolStripMenuItem
        Me.msFileSep1 = New System.Windows.Forms.ToolStripSeparator
        Me.msFileProgettiRecenti = New System.Windows.Forms.ToolStripMenuItem
        Me.msFileSep2 = New System.Windows.Forms.ToolStripSeparator
        Me.msFileImporta = New System.Windows.Forms.ToolStripMenuItem
        Me.msFileEsporta = New System.Windows.Forms.ToolStripMenuItem
        Me.msFileGeneraDBF = New System.Windows.Forms.ToolStripMenuItem
        Me.msFileSep3 = New System.Windows.Forms.ToolStripSeparator
        Me.msFileEsci = New System.Windows.Forms.ToolStripMenuItem
        Me.msEdit = New System.Windows.Forms.ToolStripMenuItem
        Me.msEditTaglia = New System.Windows.Forms.ToolStripMenuItem
        Me.msEditCopia = New System.Windows.Forms.ToolStripMenuItem
        Me.msEditIncolla = New System.Windows.Forms.ToolStripMenuItem
        Me.msEditElimina = New System.Windows.Forms.ToolStripMenuItem
        Me.msEditSep1 = New System.Windows.Forms.ToolStripSeparator
        Me.msEditProprietà = New System.Windows.Forms.ToolStripMenuItem
        Me.msAdd = New System.Windows.Forms.ToolStripMenuItem
        Me.msAddConnessione = New System.Windows.Forms.ToolStripMenuItem
        Me.msAddDispositivo = New System.Windows.Forms.ToolStripMenuItem
        Me.msAddVariabile = New System.Windows.Forms.ToolStripMenuItem
        Me.msAddCommand = New System.Windows.Forms.ToolStripMenuItem
        Me.msAddSep1 = New System.Windows.Forms.ToolStripSeparator
        Me.msAddModbusSlave = New System.Windows.Forms.ToolStripMenuItem
        Me.msAddMapping = New System.Windows.Forms.ToolStripMenuItem
        Me.msAddSep2 = New System.Windows.Forms.ToolStripSeparator
        Me.msAddDatabase = New System.Windows.Forms.ToolStripMenuItem
        Me.msAddMappingDatabase = New System.Windows.Forms.ToolStripMenuItem
        Me.msStrumenti = New System.Windows.Forms.ToolStripMenuItem
        Me.msStrumentiOpzioni = New System.Windows.Forms.ToolStripMenuItem
        Me.msStrumentiOpzioniOPC = New System.Windows.Forms.ToolStripMenuItem
        Me.msStrumentiConfigServer = New System.Windows.Forms.ToolStripMenuItem
        Me.msStrumentiOpzioniDebug = New System.Windows.Forms.ToolStripMenuItem
        Me.msStrumentiSep1 = New System.Windows.Forms.ToolStripSeparator
        Me.msStrumentiAvvio = New System.Windows.Forms.ToolStripMenuItem
        Me.msStrumentiUltimoProgetto = New System.Windows.Forms.ToolStripMenuItem
        Me.msStrumentiExitWithNoClient = New System.Windows.Forms.ToolStripMenuItem
        Me.msStrumentiRidotto = New System.Windows.Forms.ToolStripMenuItem
        Me.msStrumentiTopMost = New System.Windows.Forms.ToolStripMenuItem
        Me.msStrumentiSep2 = New System.Windows.Forms.ToolStripSeparator
        Me.msStrumentiItaliano = New System.Windows.Forms.ToolStripMenuItem
        Me.msStrumentiInglese = New System.Windows.Forms.ToolStripMenuItem
        Me.msStrumentiSep3 = New System.Windows.Forms.ToolStripSeparator
        Me.msStrumentiSimulation = New System.Windows.Forms.ToolStripMenuItem
        Me.msStart = New System.Windows.Forms.ToolStripMenuItem
        Me.msAiuto = New System.Windows.Forms.ToolStripMenuItem
        Me.msAiutoGuida = New System.Windows.Forms.ToolStripMenuItem
        Me.msAiutoSep1 = New System.Windows.Forms.ToolStripSeparator
        Me.msAiutoUpdate = New System.Windows.Forms.ToolStripMenuItem
        Me.msAiutoRegistrazione = New System.Windows.Forms.ToolStripMenuItem
        Me.msAiutoAbout = New System.Windows.Forms.ToolStripMenuItem
        Me.msStop = New System.Windows.Forms.ToolStripMenuItem
        Me.ts = New System.Windows.Forms.ToolStrip
        Me.tsNuovo = New System.Windows.Forms.ToolStripButton
        Me.tsApri = New System.Windows.Forms.ToolStripButton
        Me.tsSalva = New System.Windows.Forms.ToolStripButton
        Me.tsSep1 = New System.Windows.Forms.ToolStripSeparator
        Me.tsConnessione = New System.Windows.Forms.ToolStripButton
        Me.tsDispositivo = New System.Windows.Forms.ToolStripButton
        Me.tsVariabile = New System.Windows.Forms.ToolStripButton
        Me.tsCommand = New System.Windows.Forms.ToolStripButton
        Me.tsSep2 = New System.Windows.Forms.ToolStripSeparator
        Me.tsModbusSlave = New System.Windows.Forms.ToolStripButton
        Me.tsMapping = New System.Windows.Forms.ToolStripButton
        Me.tsSep3 = New System.Windows.Forms.ToolStripSeparator
        Me.tsDatabase = New System.Windows.Forms.ToolStripButton
        Me.tsMappingDatabase = New System.Windows.Forms.ToolStripButton
        Me.tsSep4 = New System.Windows.Forms.ToolStripSeparator
        Me.tsTaglia = New System.Windows.Forms.ToolStripButton
        Me.tsCopia = New System.Windows.Forms.ToolStripButton
        Me.tsIncolla = New System.Windows.Forms.ToolStripButton
        Me.tsElimina = New System.Windows.Forms.ToolStripButton
        Me.tsProperty = New System.Windows.Forms.ToolStripButton
        Me.tsSep5 = New System.Windows.Forms.ToolStripSeparator
        Me.tsStart = New System.Windows.Forms.ToolStripButton
        Me.tsStop = New System.Windows.Forms.ToolStripButton
        Me.tsSep6 = New System.Windows.Forms.ToolStripSeparator
        Me.tsEsci = New System.Windows.Forms.ToolStripButton
        Me.tsHelp = New System.Windows.Forms.ToolStripButton
        Me.ss = New System.Windows.Forms.StatusStrip
        Me.slVer = New System.Windows.Forms.ToolStripStatusLabel
        Me.slSimulation = New System.Windows.Forms.ToolStripStatusLabel
        Me.slData = New System.Windows.Forms.ToolStripStatusLabel
        Me.slOra = New System.Windows.Forms.ToolStripStatusLabel
        Me.bsConnessione = New System.Windows.Forms.BindingSource(Me.components)
        Me.bsDispositivo = New System.Windows.Forms.BindingSource(Me.components)
        Me.bsVariabile = New System.Windows.Forms.BindingSource(Me.components)
        Me.bsCommand = New System.Windows.Forms.BindingSource(Me.components)
        Me.TabControl = New Landador.Controlli.TabControlEx
        Me.tpConnessioni = New System.Windows.Forms.TabPage
        Me.grdConnessioni = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.tpDispositivi = New System.Windows.Forms.TabPage
        Me.grdDisp = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.tpVariabili = New System.Windows.Forms.TabPage
        Me.grdVariabili = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.tpComandi = New System.Windows.Forms.TabPage
        Me.grdCommand = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.tpStato = New System.Windows.Forms.TabPage
        Me.tpLog = New System.Windows.Forms.TabPage
        Me.ctlLogger = New Landador.McLog.LoggerControl
        Me.CultureManager1 = New Landador.Utils.CultureManager(Me.components)
        Me.MyImageList1 = New Landador.Controlli.IconImageList
        Me.pnlSX.SuspendLayout()
        Me.cmsTV.SuspendLayout()
        Me.pnlInfo.SuspendLayout()
        Me.pnlInfoDevice.SuspendLayout()
        Me.pnlInfoServer.SuspendLayout()
        Me.cmNI.SuspendLayout()
        Me.mnuStrip.SuspendLayout()
        Me.ts.SuspendLayout()
        Me.ss.SuspendLayout()
        CType(Me.bsConnessione, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.bsDispositivo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.bsVariabile, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.bsCommand, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControl.SuspendLayout()
        Me.tpConnessioni.SuspendLayout()
        CType(Me.grdConnessioni, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpDispositivi.SuspendLayout()
        CType(Me.grdDisp, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpVariabili.SuspendLayout()
        CType(Me.grdVariabili, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpComandi.SuspendLayout()
        CType(Me.grdCommand, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpLog.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlSX
        '
        Me.pnlSX.Controls.Add(Me.TV)
        Me.pnlSX.Controls.Add(Me.pnlInfo)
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
        MyImageList1.SetImageList(Me.TV, CType(resources.GetObject("TV.ImageList"), Boolean))
        Me.TV.ItemHeight = 16
        Me.TV.Name = "TV"
        Me.TV.ShowNodeToolTips = True
        '
        'cmsTV
        '
        Me.cmsTV.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmTaglia, Me.cmCopia, Me.cmIncolla, Me.cmElimina, Me.cmSep1, Me.cmProprietà, Me.cmSep2, Me.cmConnessione, Me.cmDispositivo, Me.cmVariabile, Me.cmCommand, Me.cmSep3, Me.cmLogSingolo, Me.cmLogAll})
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
        'cmCommand
        '
        Me.cmCommand.Name = "cmCommand"
        resources.ApplyResources(Me.cmCommand, "cmCommand")
        '
        'cmSep3
        '
        Me.cmSep3.Name = "cmSep3"
        resources.ApplyResources(Me.cmSep3, "cmSep3")
        '
        'cmLogSingolo
        '
        Me.cmLogSingolo.Name = "cmLogSingolo"
        resources.ApplyResources(Me.cmLogSingolo, "cmLogSingolo")
        '
        'cmLogAll
        '
        Me.cmLogAll.Name = "cmLogAll"
        resources.ApplyResources(Me.cmLogAll, "cmLogAll")
        '
        'pnlInfo
        '
        resources.ApplyResources(Me.pnlInfo, "pnlInfo")
        Me.pnlInfo.Controls.Add(Me.pnlInfoDevice)
        Me.pnlInfo.Controls.Add(Me.pnlInfoServer)
        Me.pnlInfo.Name = "pnlInfo"
        '
        'pnlInfoDevice
        '
        Me.pnlInfoDevice.Controls.Add(Me.lblReadRequests)
        Me.pnlInfoDevice.Controls.Add(Me.lblWriteErrors)
        Me.pnlInfoDevice.Controls.Add(Me.lblReadRequestsLbl)
        Me.pnlInfoDevice.Controls.Add(Me.lblWriteErrorsLbl)
        Me.pnlInfoDevice.Controls.Add(Me.lblReadErrors)
        Me.pnlInfoDevice.Controls.Add(Me.lblWriteRequests)
        Me.pnlInfoDevice.Controls.Add(Me.lblReadErrorsLbl)
        Me.pnlInfoDevice.Controls.Add(Me.lblWriteRequestsLbl)
        resources.ApplyResources(Me.pnlInfoDevice, "pnlInfoDevice")
        Me.pnlInfoDevice.Name = "pnlInfoDevice"
        '
        'lblReadRequests
        '
        resources.ApplyResources(Me.lblReadRequests, "lblReadRequests")
        Me.lblReadRequests.BackColor = System.Drawing.SystemColors.Window
        Me.lblReadRequests.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblReadRequests.Name = "lblReadRequests"
        '
        'lblWriteErrors
        '
        resources.ApplyResources(Me.lblWriteErrors, "lblWriteErrors")
        Me.lblWriteErrors.BackColor = System.Drawing.SystemColors.Window
        Me.lblWriteErrors.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblWriteErrors.Name = "lblWriteErrors"
        '
        'lblReadRequestsLbl
        '
        resources.ApplyResources(Me.lblReadRequestsLbl, "lblReadRequestsLbl")
        Me.lblReadRequestsLbl.Name = "lblReadRequestsLbl"
        '
        'lblWriteErrorsLbl
        '
        resources.ApplyResources(Me.lblWriteErrorsLbl, "lblWriteErrorsLbl")
        Me.lblWriteErrorsLbl.Name = "lblWriteErrorsLbl"
        '
        'lblReadErrors
        '
        resources.ApplyResources(Me.lblReadErrors, "lblReadErrors")
        Me.lblReadErrors.BackColor = System.Drawing.SystemColors.Window
        Me.lblReadErrors.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblReadErrors.Name = "lblReadErrors"
        '
        'lblWriteRequests
        '
        resources.ApplyResources(Me.lblWriteRequests, "lblWriteRequests")
        Me.lblWriteRequests.BackColor = System.Drawing.SystemColors.Window
        Me.lblWriteRequests.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblWriteRequests.Name = "lblWriteRequests"
        '
        'lblReadErrorsLbl
        '
        resources.ApplyResources(Me.lblReadErrorsLbl, "lblReadErrorsLbl")
        Me.lblReadErrorsLbl.Name = "lblReadErrorsLbl"
        '
        'lblWriteRequestsLbl
        '
        resources.ApplyResources(Me.lblWriteRequestsLbl, "lblWriteRequestsLbl")
        Me.lblWriteRequestsLbl.Name = "lblWriteRequestsLbl"
        '
        'pnlInfoServer
        '
        Me.pnlInfoServer.Controls.Add(Me.lblOpcClient)
        Me.pnlInfoServer.Controls.Add(Me.lblOpcClientLbl)
        Me.pnlInfoServer.Controls.Add(Me.lblLicensePoint)
        Me.pnlInfoServer.Controls.Add(Me.lblUsedPoint)
        Me.pnlInfoServer.Controls.Add(Me.lblLicensePointLbl)
        Me.pnlInfoServer.Controls.Add(Me.lblUsedPointLbl)
        resources.ApplyResources(Me.pnlInfoServer, "pnlInfoServer")
        Me.pnlInfoServer.Name = "pnlInfoServer"
        '
        'lblOpcClient
        '
        resources.ApplyResources(Me.lblOpcClient, "lblOpcClient")
        Me.lblOpcClient.BackColor = System.Drawing.SystemColors.Window
        Me.lblOpcClient.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblOpcClient.Name = "lblOpcClient"
        '
        'lblOpcClientLbl
        '
        resources.ApplyResources(Me.lblOpcClientLbl, "lblOpcClientLbl")
        Me.lblOpcClientLbl.Name = "lblOpcClientLbl"
        '
        'lblLicensePoint
        '
        resources.ApplyResources(Me.lblLicensePoint, "lblLicensePoint")
        Me.lblLicensePoint.BackColor = System.Drawing.SystemColors.Window
        Me.lblLicensePoint.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblLicensePoint.Name = "lblLicensePoint"
        '
        'lblUsedPoint
        '
        resources.ApplyResources(Me.lblUsedPoint, "lblUsedPoint")
        Me.lblUsedPoint.BackColor = System.Drawing.SystemColors.Window
        Me.lblUsedPoint.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblUsedPoint.Name = "lblUsedPoint"
        '
        'lblLicensePointLbl
        '
        resources.ApplyResources(Me.lblLicensePointLbl, "lblLicensePointLbl")
        Me.lblLicensePointLbl.Name = "lblLicensePointLbl"
        '
        'lblUsedPointLbl
        '
        resources.ApplyResources(Me.lblUsedPointLbl, "lblUsedPointLbl")
        Me.lblUsedPointLbl.Name = "lblUsedPointLbl"
        '
        'Splitter
        '
        resources.ApplyResources(Me.Splitter, "Splitter")
        Me.Splitter.Name = "Splitter"
        Me.Splitter.TabStop = False
        '
        'Timer1Secondo
        '
        Me.Timer1Secondo.Enabled = True
        Me.Timer1Secondo.Interval = 500
        '
        'NI
        '
        Me.NI.ContextMenuStrip = Me.cmNI
        resources.ApplyResources(Me.NI, "NI")
        '
        'cmNI
        '
        MyImageList1.SetImageList(Me.cmNI, CType(resources.GetObject("cmNI.ImageList"), Boolean))
        Me.cmNI.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmNiVisualizza, Me.cmNiNascondi, Me.cmNiSep, Me.cmNiEsci})
        Me.cmNI.Name = "cmNI"
        resources.ApplyResources(Me.cmNI, "cmNI")
        '
        'cmNiVisualizza
        '
        Me.cmNiVisualizza.Name = "cmNiVisualizza"
        resources.ApplyResources(Me.cmNiVisualizza, "cmNiVisualizza")
        '
        'cmNiNascondi
        '
        Me.cmNiNascondi.Name = "cmNiNascondi"
        resources.ApplyResources(Me.cmNiNascondi, "cmNiNascondi")
        '
        'cmNiSep
        '
        Me.cmNiSep.Name = "cmNiSep"
        resources.ApplyResources(Me.cmNiSep, "cmNiSep")
        '
        'cmNiEsci
        '
        resources.ApplyResources(Me.cmNiEsci, "cmNiEsci")
        MyImageList1.SetImageKeyTSI(Me.cmNiEsci, resources.GetString("cmNiEsci.ImageKeyTSI"))
        Me.cmNiEsci.Name = "cmNiEsci"
        '
        'mnuStrip
        '
        MyImageList1.SetImageList(Me.mnuStrip, CType(resources.GetObject("mnuStrip.ImageList"), Boolean))
        Me.mnuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.msFile, Me.msEdit, Me.msAdd, Me.msStrumenti, Me.msStart, Me.msStop, Me.msAiuto})
        resources.ApplyResources(Me.mnuStrip, "mnuStrip")
        Me.mnuStrip.Name = "mnuStrip"
        '
        'msFile
        '
        Me.msFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.msFileNuovo, Me.msFileApri, Me.msFileSalva, Me.msFileSalvaConNome, Me.msFileSep1, Me.msFileProgettiRecenti, Me.msFileSep2, Me.msFileImporta, Me.msFileEsporta, Me.msFileGeneraDBF, Me.msFileSep3, Me.msFileEsci})
        Me.msFile.Name = "msFile"
        resources.ApplyResources(Me.msFile, "msFile")
        '
        'msFileNuovo
        '
        resources.ApplyResources(Me.msFileNuovo, "msFileNuovo")
        MyImageList1.SetImageKeyTSI(Me.msFileNuovo, resources.GetString("msFileNuovo.ImageKeyTSI"))
        Me.msFileNuovo.Name = "msFileNuovo"
        '
        'msFileApri
        '
        resources.ApplyResources(Me.msFileApri, "msFileApri")
        MyImageList1.SetImageKeyTSI(Me.msFileApri, resources.GetString("msFileApri.ImageKeyTSI"))
        Me.msFileApri.Name = "msFileApri"
        '
        'msFileSalva
        '
        resources.ApplyResources(Me.msFileSalva, "msFileSalva")
        MyImageList1.SetImageKeyTSI(Me.msFileSalva, resources.GetString("msFileSalva.ImageKeyTSI"))
        Me.msFileSalva.Name = "msFileSalva"
        '
        'msFileSalvaConNome
        '
        resources.ApplyResources(Me.msFileSalvaConNome, "msFileSalvaConNome")
        MyImageList1.SetImageKeyTSI(Me.msFileSalvaConNome, resources.GetString("msFileSalvaConNome.ImageKeyTSI"))
        Me.msFileSalvaConNome.Name = "msFileSalvaConNome"
        '
        'msFileSep1
        '
        Me.msFileSep1.Name = "msFileSep1"
        resources.ApplyResources(Me.msFileSep1, "msFileSep1")
        '
        'msFileProgettiRecenti
        '
        Me.msFileProgettiRecenti.Name = "msFileProgettiRecenti"
        resources.ApplyResources(Me.msFileProgettiRecenti, "msFileProgettiRecenti")
        '
        'msFileSep2
        '
        Me.msFileSep2.Name = "msFileSep2"
        resources.ApplyResources(Me.msFileSep2, "msFileSep2")
        '
        'msFileImporta
        '
        resources.ApplyResources(Me.msFileImporta, "msFileImporta")
        MyImageList1.SetImageKeyTSI(Me.msFileImporta, resources.GetString("msFileImporta.ImageKeyTSI"))
        Me.msFileImporta.Name = "msFileImporta"
        '
        'msFileEsporta
        '
        resources.ApplyResources(Me.msFileEsporta, "msFileEsporta")
        MyImageList1.SetImageKeyTSI(Me.msFileEsporta, resources.GetString("msFileEsporta.ImageKeyTSI"))
        Me.msFileEsporta.Name = "msFileEsporta"
        '
        'msFileGeneraDBF
        '
        Me.msFileGeneraDBF.Name = "msFileGeneraDBF"
        resources.ApplyResources(Me.msFileGeneraDBF, "msFileGeneraDBF")
        '
        'msFileSep3
        '
        Me.msFileSep3.Name = "msFileSep3"
        resources.ApplyResources(Me.msFileSep3, "msFileSep3")
        '
        'msFileEsci
        '
        resources.ApplyResources(Me.msFileEsci, "msFileEsci")
        MyImageList1.SetImageKeyTSI(Me.msFileEsci, resources.GetString("msFileEsci.ImageKeyTSI"))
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
        MyImageList1.SetImageKeyTSI(Me.msEditTaglia, resources.GetString("msEditTaglia.ImageKeyTSI"))
        Me.msEditTaglia.Name = "msEditTaglia"
        '
        'msEditCopia
        '
        resources.ApplyResources(Me.msEditCopia, "msEditCopia")
        MyImageList1.SetImageKeyTSI(Me.msEditCopia, resources.GetString("msEditCopia.ImageKeyTSI"))
        Me.msEditCopia.Name = "msEditCopia"
        '
        'msEditIncolla
        '
        resources.ApplyResources(Me.msEditIncolla, "msEditIncolla")
        MyImageList1.SetImageKeyTSI(Me.msEditIncolla, resources.GetString("msEditIncolla.ImageKeyTSI"))
        Me.msEditIncolla.Name = "msEditIncolla"
        '
        'msEditElimina
        '
        resources.ApplyResources(Me.msEditElimina, "msEditElimina")
        MyImageList1.SetImageKeyTSI(Me.msEditElimina, resources.GetString("msEditElimina.ImageKeyTSI"))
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
        MyImageList1.SetImageKeyTSI(Me.msEditProprietà, resources.GetString("msEditProprietà.ImageKeyTSI"))
        Me.msEditProprietà.Name = "msEditProprietà"
        '
        'msAdd
        '
        Me.msAdd.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.msAddConnessione, Me.msAddDispositivo, Me.msAddVariabile, Me.msAddCommand, Me.msAddSep1, Me.msAddModbusSlave, Me.msAddMapping, Me.msAddSep2, Me.msAddDatabase, Me.msAddMappingDatabase})
        Me.msAdd.Name = "msAdd"
        resources.ApplyResources(Me.msAdd, "msAdd")
        '
        'msAddConnessione
        '
        resources.ApplyResources(Me.msAddConnessione, "msAddConnessione")
        MyImageList1.SetImageKeyTSI(Me.msAddConnessione, resources.GetString("msAddConnessione.ImageKeyTSI"))
        Me.msAddConnessione.Name = "msAddConnessione"
        '
        'msAddDispositivo
        '
        resources.ApplyResources(Me.msAddDispositivo, "msAddDispositivo")
        MyImageList1.SetImageKeyTSI(Me.msAddDispositivo, resources.GetString("msAddDispositivo.ImageKeyTSI"))
        Me.msAddDispositivo.Name = "msAddDispositivo"
        '
        'msAddVariabile
        '
        resources.ApplyResources(Me.msAddVariabile, "msAddVariabile")
        MyImageList1.SetImageKeyTSI(Me.msAddVariabile, resources.GetString("msAddVariabile.ImageKeyTSI"))
        Me.msAddVariabile.Name = "msAddVariabile"
        '
        'msAddCommand
        '
        resources.ApplyResources(Me.msAddCommand, "msAddCommand")
        MyImageList1.SetImageKeyTSI(Me.msAddCommand, resources.GetString("msAddCommand.ImageKeyTSI"))
        Me.msAddCommand.Name = "msAddCommand"
        '
        'msAddSep1
        '
        Me.msAddSep1.Name = "msAddSep1"
        resources.ApplyResources(Me.msAddSep1, "msAddSep1")
        '
        'msAddModbusSlave
        '
        resources.ApplyResources(Me.msAddModbusSlave, "msAddModbusSlave")
        MyImageList1.SetImageKeyTSI(Me.msAddModbusSlave, resources.GetString("msAddModbusSlave.ImageKeyTSI"))
        Me.msAddModbusSlave.Name = "msAddModbusSlave"
        '
        'msAddMapping
        '
        resources.ApplyResources(Me.msAddMapping, "msAddMapping")
        MyImageList1.SetImageKeyTSI(Me.msAddMapping, resources.GetString("msAddMapping.ImageKeyTSI"))
        Me.msAddMapping.Name = "msAddMapping"
        '
        'msAddSep2
        '
        Me.msAddSep2.Name = "msAddSep2"
        resources.ApplyResources(Me.msAddSep2, "msAddSep2")
        '
        'msAddDatabase
        '
        resources.ApplyResources(Me.msAddDatabase, "msAddDatabase")
        MyImageList1.SetImageKeyTSI(Me.msAddDatabase, resources.GetString("msAddDatabase.ImageKeyTSI"))
        Me.msAddDatabase.Name = "msAddDatabase"
        '
        'msAddMappingDatabase
        '
        resources.ApplyResources(Me.msAddMappingDatabase, "msAddMappingDatabase")
        MyImageList1.SetImageKeyTSI(Me.msAddMappingDatabase, resources.GetString("msAddMappingDatabase.ImageKeyTSI"))
        Me.msAddMappingDatabase.Name = "msAddMappingDatabase"
        '
        'msStrumenti
        '
        Me.msStrumenti.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.msStrumentiOpzioni, Me.msStrumentiOpzioniOPC, Me.msStrumentiConfigServer, Me.msStrumentiOpzioniDebug, Me.msStrumentiSep1, Me.msStrumentiAvvio, Me.msStrumentiUltimoProgetto, Me.msStrumentiExitWithNoClient, Me.msStrumentiRidotto, Me.msStrumentiTopMost, Me.msStrumentiSep2, Me.msStrumentiItaliano, Me.msStrumentiInglese, Me.msStrumentiSep3, Me.msStrumentiSimulation})
        Me.msStrumenti.Name = "msStrumenti"
        resources.ApplyResources(Me.msStrumenti, "msStrumenti")
        '
        'msStrumentiOpzioni
        '
        resources.ApplyResources(Me.msStrumentiOpzioni, "msStrumentiOpzioni")
        MyImageList1.SetImageKeyTSI(Me.msStrumentiOpzioni, resources.GetString("msStrumentiOpzioni.ImageKeyTSI"))
        Me.msStrumentiOpzioni.Name = "msStrumentiOpzioni"
        '
        'msStrumentiOpzioniOPC
        '
        resources.ApplyResources(Me.msStrumentiOpzioniOPC, "msStrumentiOpzioniOPC")
        MyImageList1.SetImageKeyTSI(Me.msStrumentiOpzioniOPC, resources.GetString("msStrumentiOpzioniOPC.ImageKeyTSI"))
        Me.msStrumentiOpzioniOPC.Name = "msStrumentiOpzioniOPC"
        '
        'msStrumentiConfigServer
        '
        resources.ApplyResources(Me.msStrumentiConfigServer, "msStrumentiConfigServer")
        MyImageList1.SetImageKeyTSI(Me.msStrumentiConfigServer, resources.GetString("msStrumentiConfigServer.ImageKeyTSI"))
        Me.msStrumentiConfigServer.Name = "msStrumentiConfigServer"
        '
        'msStrumentiOpzioniDebug
        '
        Me.msStrumentiOpzioniDebug.Name = "msStrumentiOpzioniDebug"
        resources.ApplyResources(Me.msStrumentiOpzioniDebug, "msStrumentiOpzioniDebug")
        '
        'msStrumentiSep1
        '
        Me.msStrumentiSep1.Name = "msStrumentiSep1"
        resources.ApplyResources(Me.msStrumentiSep1, "msStrumentiSep1")
        '
        'msStrumentiAvvio
        '
        Me.msStrumentiAvvio.Name = "msStrumentiAvvio"
        resources.ApplyResources(Me.msStrumentiAvvio, "msStrumentiAvvio")
        '
        'msStrumentiUltimoProgetto
        '
        Me.msStrumentiUltimoProgetto.Name = "msStrumentiUltimoProgetto"
        resources.ApplyResources(Me.msStrumentiUltimoProgetto, "msStrumentiUltimoProgetto")
        '
        'msStrumentiExitWithNoClient
        '
        Me.msStrumentiExitWithNoClient.Name = "msStrumentiExitWithNoClient"
        resources.ApplyResources(Me.msStrumentiExitWithNoClient, "msStrumentiExitWithNoClient")
        '
        'msStrumentiRidotto
        '
        Me.msStrumentiRidotto.Name = "msStrumentiRidotto"
        resources.ApplyResources(Me.msStrumentiRidotto, "msStrumentiRidotto")
        '
        'msStrumentiTopMost
        '
        resources.ApplyResources(Me.msStrumentiTopMost, "msStrumentiTopMost")
        MyImageList1.SetImageKeyTSI(Me.msStrumentiTopMost, resources.GetString("msStrumentiTopMost.ImageKeyTSI"))
        Me.msStrumentiTopMost.Name = "msStrumentiTopMost"
        '
        'msStrumentiSep2
        '
        Me.msStrumentiSep2.Name = "msStrumentiSep2"
        resources.ApplyResources(Me.msStrumentiSep2, "msStrumentiSep2")
        '
        'msStrumentiItaliano
        '
        resources.ApplyResources(Me.msStrumentiItaliano, "msStrumentiItaliano")
        MyImageList1.SetImageKeyTSI(Me.msStrumentiItaliano, resources.GetString("msStrumentiItaliano.ImageKeyTSI"))
        Me.msStrumentiItaliano.Name = "msStrumentiItaliano"
        '
        'msStrumentiInglese
        '
        resources.ApplyResources(Me.msStrumentiInglese, "msStrumentiInglese")
        MyImageList1.SetImageKeyTSI(Me.msStrumentiInglese, resources.GetString("msStrumentiInglese.ImageKeyTSI"))
        Me.msStrumentiInglese.Name = "msStrumentiInglese"
        '
        'msStrumentiSep3
        '
        Me.msStrumentiSep3.Name = "msStrumentiSep3"
        resources.ApplyResources(Me.msStrumentiSep3, "msStrumentiSep3")
        '
        'msStrumentiSimulation
        '
        Me.msStrumentiSimulation.Name = "msStrumentiSimulation"
        resources.ApplyResources(Me.msStrumentiSimulation, "msStrumentiSimulation")
        '
        'msStart
        '
        Me.msStart.Name = "msStart"
        resources.ApplyResources(Me.msStart, "msStart")
        '
        'msAiuto
        '
        Me.msAiuto.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.msAiutoGuida, Me.msAiutoSep1, Me.msAiutoUpdate, Me.msAiutoRegistrazione, Me.msAiutoAbout})
        Me.msAiuto.Name = "msAiuto"
        resources.ApplyResources(Me.msAiuto, "msAiuto")
        '
        'msAiutoGuida
        '
        resources.ApplyResources(Me.msAiutoGuida, "msAiutoGuida")
        MyImageList1.SetImageKeyTSI(Me.msAiutoGuida, resources.GetString("msAiutoGuida.ImageKeyTSI"))
        Me.msAiutoGuida.Name = "msAiutoGuida"
        '
        'msAiutoSep1
        '
        Me.msAiutoSep1.Name = "msAiutoSep1"
        resources.ApplyResources(Me.msAiutoSep1, "msAiutoSep1")
        '
        'msAiutoUpdate
        '
        resources.ApplyResources(Me.msAiutoUpdate, "msAiutoUpdate")
        MyImageList1.SetImageKeyTSI(Me.msAiutoUpdate, resources.GetString("msAiutoUpdate.ImageKeyTSI"))
        Me.msAiutoUpdate.Name = "msAiutoUpdate"
        '
        'msAiutoRegistrazione
        '
        Me.msAiutoRegistrazione.Name = "msAiutoRegistrazione"
        resources.ApplyResources(Me.msAiutoRegistrazione, "msAiutoRegistrazione")
        '
        'msAiutoAbout
        '
        Me.msAiutoAbout.Name = "msAiutoAbout"
        resources.ApplyResources(Me.msAiutoAbout, "msAiutoAbout")
        '
        'msStop
        '
        Me.msStop.Name = "msStop"
        resources.ApplyResources(Me.msStop, "msStop")
        '
        'ts
        '
        Me.ts.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        MyImageList1.SetImageList(Me.ts, CType(resources.GetObject("ts.ImageList"), Boolean))
        Me.ts.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsNuovo, Me.tsApri, Me.tsSalva, Me.tsSep1, Me.tsConnessione, Me.tsDispositivo, Me.tsVariabile, Me.tsCommand, Me.tsSep2, Me.tsModbusSlave, Me.tsMapping, Me.tsSep3, Me.tsDatabase, Me.tsMappingDatabase, Me.tsSep4, Me.tsTaglia, Me.tsCopia, Me.tsIncolla, Me.tsElimina, Me.tsProperty, Me.tsSep5, Me.tsStart, Me.tsStop, Me.tsSep6, Me.tsEsci, Me.tsHelp})
        resources.ApplyResources(Me.ts, "ts")
        Me.ts.Name = "ts"
        '
        'tsNuovo
        '
        Me.tsNuovo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.tsNuovo, "tsNuovo")
        MyImageList1.SetImageKeyTSI(Me.tsNuovo, resources.GetString("tsNuovo.ImageKeyTSI"))
        Me.tsNuovo.Name = "tsNuovo"
        '
        'tsApri
        '
        Me.tsApri.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.tsApri, "tsApri")
        MyImageList1.SetImageKeyTSI(Me.tsApri, resources.GetString("tsApri.ImageKeyTSI"))
        Me.tsApri.Name = "tsApri"
        '
        'tsSalva
        '
        Me.tsSalva.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.tsSalva, "tsSalva")
        MyImageList1.SetImageKeyTSI(Me.tsSalva, resources.GetString("tsSalva.ImageKeyTSI"))
        Me.tsSalva.Name = "tsSalva"
        '
        'tsSep1
        '
        Me.tsSep1.Name = "tsSep1"
        resources.ApplyResources(Me.tsSep1, "tsSep1")
        '
        'tsConnessione
        '
        Me.tsConnessione.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.tsConnessione, "tsConnessione")
        MyImageList1.SetImageKeyTSI(Me.tsConnessione, resources.GetString("tsConnessione.ImageKeyTSI"))
        Me.tsConnessione.Name = "tsConnessione"
        '
        'tsDispositivo
        '
        Me.tsDispositivo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.tsDispositivo, "tsDispositivo")
        MyImageList1.SetImageKeyTSI(Me.tsDispositivo, resources.GetString("tsDispositivo.ImageKeyTSI"))
        Me.tsDispositivo.Name = "tsDispositivo"
        '
        'tsVariabile
        '
        Me.tsVariabile.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.tsVariabile, "tsVariabile")
        MyImageList1.SetImageKeyTSI(Me.tsVariabile, resources.GetString("tsVariabile.ImageKeyTSI"))
        Me.tsVariabile.Name = "tsVariabile"
        '
        'tsCommand
        '
        Me.tsCommand.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.tsCommand, "tsCommand")
        MyImageList1.SetImageKeyTSI(Me.tsCommand, resources.GetString("tsCommand.ImageKeyTSI"))
        Me.tsCommand.Name = "tsCommand"
        '
        'tsSep2
        '
        Me.tsSep2.Name = "tsSep2"
        resources.ApplyResources(Me.tsSep2, "tsSep2")
        '
        'tsModbusSlave
        '
        Me.tsModbusSlave.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.tsModbusSlave, "tsModbusSlave")
        MyImageList1.SetImageKeyTSI(Me.tsModbusSlave, resources.GetString("tsModbusSlave.ImageKeyTSI"))
        Me.tsModbusSlave.Name = "tsModbusSlave"
        '
        'tsMapping
        '
        Me.tsMapping.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.tsMapping, "tsMapping")
        MyImageList1.SetImageKeyTSI(Me.tsMapping, resources.GetString("tsMapping.ImageKeyTSI"))
        Me.tsMapping.Name = "tsMapping"
        '
        'tsSep3
        '
        Me.tsSep3.Name = "tsSep3"
        resources.ApplyResources(Me.tsSep3, "tsSep3")
        '
        'tsDatabase
        '
        Me.tsDatabase.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.tsDatabase, "tsDatabase")
        MyImageList1.SetImageKeyTSI(Me.tsDatabase, resources.GetString("tsDatabase.ImageKeyTSI"))
        Me.tsDatabase.Name = "tsDatabase"
        '
        'tsMappingDatabase
        '
        Me.tsMappingDatabase.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.tsMappingDatabase, "tsMappingDatabase")
        MyImageList1.SetImageKeyTSI(Me.tsMappingDatabase, resources.GetString("tsMappingDatabase.ImageKeyTSI"))
        Me.tsMappingDatabase.Name = "tsMappingDatabase"
        '
        'tsSep4
        '
        Me.tsSep4.Name = "tsSep4"
        resources.ApplyResources(Me.tsSep4, "tsSep4")
        '
        'tsTaglia
        '
        Me.tsTaglia.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.tsTaglia, "tsTaglia")
        MyImageList1.SetImageKeyTSI(Me.tsTaglia, resources.GetString("tsTaglia.ImageKeyTSI"))
        Me.tsTaglia.Name = "tsTaglia"
        '
        'tsCopia
        '
        Me.tsCopia.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.tsCopia, "tsCopia")
        MyImageList1.SetImageKeyTSI(Me.tsCopia, resources.GetString("tsCopia.ImageKeyTSI"))
        Me.tsCopia.Name = "tsCopia"
        '
        'tsIncolla
        '
        Me.tsIncolla.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.tsIncolla, "tsIncolla")
        MyImageList1.SetImageKeyTSI(Me.tsIncolla, resources.GetString("tsIncolla.ImageKeyTSI"))
        Me.tsIncolla.Name = "tsIncolla"
        '
        'tsElimina
        '
        Me.tsElimina.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.tsElimina, "tsElimina")
        MyImageList1.SetImageKeyTSI(Me.tsElimina, resources.GetString("tsElimina.ImageKeyTSI"))
        Me.tsElimina.Name = "tsElimina"
        '
        'tsProperty
        '
        Me.tsProperty.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.tsProperty, "tsProperty")
        MyImageList1.SetImageKeyTSI(Me.tsProperty, resources.GetString("tsProperty.ImageKeyTSI"))
        Me.tsProperty.Name = "tsProperty"
        '
        'tsSep5
        '
        Me.tsSep5.Name = "tsSep5"
        resources.ApplyResources(Me.tsSep5, "tsSep5")
        '
        'tsStart
        '
        Me.tsStart.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.tsStart, "tsStart")
        MyImageList1.SetImageKeyTSI(Me.tsStart, resources.GetString("tsStart.ImageKeyTSI"))
        Me.tsStart.Name = "tsStart"
        '
        'tsStop
        '
        Me.tsStop.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.tsStop, "tsStop")
        MyImageList1.SetImageKeyTSI(Me.tsStop, resources.GetString("tsStop.ImageKeyTSI"))
        Me.tsStop.Name = "tsStop"
        '
        'tsSep6
        '
        Me.tsSep6.Name = "tsSep6"
        resources.ApplyResources(Me.tsSep6, "tsSep6")
        '
        'tsEsci
        '
        Me.tsEsci.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.tsEsci, "tsEsci")
        MyImageList1.SetImageKeyTSI(Me.tsEsci, resources.GetString("tsEsci.ImageKeyTSI"))
        Me.tsEsci.Name = "tsEsci"
        '
        'tsHelp
        '
        Me.tsHelp.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.tsHelp, "tsHelp")
        MyImageList1.SetImageKeyTSI(Me.tsHelp, resources.GetString("tsHelp.ImageKeyTSI"))
        Me.tsHelp.Name = "tsHelp"
        '
        'ss
        '
        MyImageList1.SetImageList(Me.ss, CType(resources.GetObject("ss.ImageList"), Boolean))
        Me.ss.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.slVer, Me.slSimulation, Me.slData, Me.slOra})
        resources.ApplyResources(Me.ss, "ss")
        Me.ss.Name = "ss"
        Me.ss.RenderMode = System.Windows.Forms.ToolStripRenderMode.ManagerRenderMode
        '
        'slVer
        '
        resources.ApplyResources(Me.slVer, "slVer")
        Me.slVer.Margin = New System.Windows.Forms.Padding(0, 1, 0, 2)
        Me.slVer.Name = "slVer"
        '
        'slSimulation
        '
        resources.ApplyResources(Me.slSimulation, "slSimulation")
        Me.slSimulation.ForeColor = System.Drawing.Color.Red
        Me.slSimulation.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.slSimulation.Margin = New System.Windows.Forms.Padding(0, 1, 0, 2)
        Me.slSimulation.Name = "slSimulation"
        Me.slSimulation.Spring = True
        '
        'slData
        '
        resources.ApplyResources(Me.slData, "slData")
        Me.slData.BackColor = System.Drawing.SystemColors.Window
        Me.slData.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
                        Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
                        Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.slData.BorderStyle = System.Windows.Forms.Border3DStyle.Bump
        Me.slData.Margin = New System.Windows.Forms.Padding(0, 1, -2, 2)
        Me.slData.Name = "slData"
        '
        'slOra
        '
        resources.ApplyResources(Me.slOra, "slOra")
        Me.slOra.BackColor = System.Drawing.SystemColors.Window
        Me.slOra.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
                        Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
                        Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.slOra.BorderStyle = System.Windows.Forms.Border3DStyle.Bump
        Me.slOra.Margin = New System.Windows.Forms.Padding(0, 1, 10, 2)
        Me.slOra.Name = "slOra"
        '
        'bsConnessione
        '
        Me.bsConnessione.DataSource = GetType(Landador.Driver.Connessione)
        '
        'bsDispositivo
        '
        Me.bsDispositivo.DataSource = GetType(Landador.Driver.Dispositivo)
        '
        'bsVariabile
        '
        Me.bsVariabile.DataSource = GetType(Landador.Driver.Variabile)
        '
        'bsCommand
        '
        Me.bsCommand.DataSource = GetType(Landador.Driver.Command)
        '
        'TabControl
        '
        Me.TabControl.Bevel = True
        Me.TabControl.Controls.Add(Me.tpConnessioni)
        Me.TabControl.Controls.Add(Me.tpDispositivi)
        Me.TabControl.Controls.Add(Me.tpVariabili)
        Me.TabControl.Controls.Add(Me.tpComandi)
        Me.TabControl.Controls.Add(Me.tpStato)
        Me.TabControl.Controls.Add(Me.tpLog)
        resources.ApplyResources(Me.TabControl, "TabControl")
        MyImageList1.SetImageList(Me.TabControl, CType(resources.GetObject("TabControl.ImageList"), Boolean))
        Me.TabControl.Name = "TabControl"
        Me.TabControl.SelectedIndex = 0
        Me.TabControl.SizeMode = System.Windows.Forms.TabSizeMode.Fixed
        Me.TabControl.TabColorDarker = True
        Me.TabControl.UseBackColorBehindTabs = True
        '
        'tpConnessioni
        '
        Me.tpConnessioni.Controls.Add(Me.grdConnessioni)
        resources.ApplyResources(Me.tpConnessioni, "tpConnessioni")
        Me.tpConnessioni.Name = "tpConnessioni"
        '
        'grdConnessioni
        '
        Me.grdConnessioni.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.grdConnessioni.AllowEditing = False
        Me.grdConnessioni.AutoGenerateColumns = False
        Me.grdConnessioni.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.Light3D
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
        Me.tpDispositivi.Controls.Add(Me.grdDisp)
        resources.ApplyResources(Me.tpDispositivi, "tpDispositivi")
        Me.tpDispositivi.Name = "tpDispositivi"
        '
        'grdDisp
        '
        Me.grdDisp.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.grdDisp.AutoGenerateColumns = False
        Me.grdDisp.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.Light3D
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
        Me.tpVariabili.Controls.Add(Me.grdVariabili)
        resources.ApplyResources(Me.tpVariabili, "tpVariabili")
        Me.tpVariabili.Name = "tpVariabili"
        '
        'grdVariabili
        '
        Me.grdVariabili.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.grdVariabili.AutoGenerateColumns = False
        Me.grdVariabili.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.Light3D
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
        'tpComandi
        '
        Me.tpComandi.Controls.Add(Me.grdCommand)
        resources.ApplyResources(Me.tpComandi, "tpComandi")
        Me.tpComandi.Name = "tpComandi"
        '
        'grdCommand
        '
        Me.grdCommand.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.grdCommand.AllowEditing = False
        Me.grdCommand.AutoGenerateColumns = False
        Me.grdCommand.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.Light3D
        resources.ApplyResources(Me.grdCommand, "grdCommand")
        Me.grdCommand.ContextMenuStrip = Me.cmsTV
        Me.grdCommand.DataSource = Me.bsCommand
        Me.grdCommand.DrawMode = C1.Win.C1FlexGrid.DrawModeEnum.OwnerDraw
        Me.grdCommand.FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.Solid
        Me.grdCommand.Name = "grdCommand"
        Me.grdCommand.Rows.Count = 1
        Me.grdCommand.Rows.DefaultSize = 18
        Me.grdCommand.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.RowRange
        Me.grdCommand.StyleInfo = resources.GetString("grdCommand.StyleInfo")
        Me.grdCommand.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2010Blue
        '
        'tpStato
        '
        resources.ApplyResources(Me.tpStato, "tpStato")
        Me.tpStato.Name = "tpStato"
        '
        'tpLog
        '
        Me.tpLog.Controls.Add(Me.ctlLogger)
        resources.ApplyResources(Me.tpLog, "tpLog")
        Me.tpLog.Name = "tpLog"
        '
        'ctlLogger
        '
        resources.ApplyResources(Me.ctlLogger, "ctlLogger")
        Me.ctlLogger.Name = "ctlLogger"
        '
        'CultureManager1
        '
        Me.CultureManager1.ExcludeProperties.Add("ColumnInfo")
        Me.CultureManager1.ManagedControl = Me
        '
        'frmMain
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.TabControl)
        Me.Controls.Add(Me.Splitter)
        Me.Controls.Add(Me.pnlSX)
        Me.Controls.Add(Me.ts)
        Me.Controls.Add(Me.mnuStrip)
        Me.Controls.Add(Me.ss)
        Me.KeyPreview = True
        Me.MainMenuStrip = Me.mnuStrip
        Me.Name = "frmMain"
        Me.pnlSX.ResumeLayout(False)
        Me.cmsTV.ResumeLayout(False)
        Me.pnlInfo.ResumeLayout(False)
        Me.pnlInfoDevice.ResumeLayout(False)
        Me.pnlInfoServer.ResumeLayout(False)
        Me.cmNI.ResumeLayout(False)
        Me.mnuStrip.ResumeLayout(False)
        Me.mnuStrip.PerformLayout()
        Me.ts.ResumeLayout(False)
        Me.ts.PerformLayout()
        Me.ss.ResumeLayout(False)
        Me.ss.PerformLayout()
        CType(Me.bsConnessione, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.bsDispositivo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.bsVariabile, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.bsCommand, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControl.ResumeLayout(False)
        Me.tpConnessioni.ResumeLayout(False)
        CType(Me.grdConnessioni, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpDispositivi.ResumeLayout(False)
        CType(Me.grdDisp, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpVariabili.ResumeLayout(False)
        CType(Me.grdVariabili, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpComandi.ResumeLayout(False)
        CType(Me.grdCommand, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpLog.ResumeLayout(False)
        Me.tpLog.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
End Namespace
