Namespace Database
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class DatabaseControl
    Inherits System.Windows.Forms.UserControl

    'UserControl esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                For Each nodo As TreeNode In TV.Nodes
                    For Each Dispositivo As Finestre.NodoDispositivo In nodo.Nodes
                        Dispositivo.Dispose()
                    Next
                    CType(nodo, Finestre.NodoConnessione).Dispose()
                Next
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DatabaseControl))
        Me.TV = New Landador.Controlli.TreeViewEx()
        Me.MyImageList1 = New Landador.Controlli.IconImageList()
        Me.cms = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.cmsElimina = New System.Windows.Forms.ToolStripMenuItem()
        Me.VSplitter = New System.Windows.Forms.Splitter()
        Me.grd = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.pnlSX = New System.Windows.Forms.Panel()
        Me.pnlDX = New System.Windows.Forms.Panel()
        Me.cms.SuspendLayout()
        CType(Me.grd, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlSX.SuspendLayout()
        Me.pnlDX.SuspendLayout()
        Me.SuspendLayout()
        '
        'TV
        '
        Me.TV.AllowDrop = True
        resources.ApplyResources(Me.TV, "TV")
        Me.TV.FullRowSelect = True
        Me.MyImageList1.SetImageList(Me.TV, CType(resources.GetObject("TV.ImageList"), Boolean))
        Me.TV.ItemHeight = 16
        Me.TV.Name = "TV"
        '
        'MyImageList1
        '
        '
        'cms
        '
        Me.MyImageList1.SetImageList(Me.cms, CType(resources.GetObject("cms.ImageList"), Boolean))
        Me.cms.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmsElimina})
        Me.cms.Name = "cms"
        resources.ApplyResources(Me.cms, "cms")
        '
        'cmsElimina
        '
        resources.ApplyResources(Me.cmsElimina, "cmsElimina")
        Me.MyImageList1.SetImageKeyTSI(Me.cmsElimina, resources.GetString("cmsElimina.ImageKeyTSI"))
        Me.cmsElimina.Name = "cmsElimina"
        '
        'VSplitter
        '
        resources.ApplyResources(Me.VSplitter, "VSplitter")
        Me.VSplitter.Name = "VSplitter"
        Me.VSplitter.TabStop = False
        '
        'grd
        '
        Me.grd.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.grd.AllowEditing = False
        Me.grd.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        resources.ApplyResources(Me.grd, "grd")
        Me.grd.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.FixedSingle
        Me.grd.ContextMenuStrip = Me.cms
        Me.grd.DropMode = C1.Win.C1FlexGrid.DropModeEnum.Manual
        Me.grd.ExtendLastCol = True
        Me.grd.FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.Solid
        Me.grd.Name = "grd"
        Me.grd.Rows.Count = 2
        Me.grd.Rows.DefaultSize = 18
        Me.grd.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.grd.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.ListBox
        Me.grd.StyleInfo = resources.GetString("grd.StyleInfo")
        Me.grd.Tree.Style = C1.Win.C1FlexGrid.TreeStyleFlags.Lines
        Me.grd.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2010Blue
        '
        'pnlSX
        '
        Me.pnlSX.Controls.Add(Me.TV)
        resources.ApplyResources(Me.pnlSX, "pnlSX")
        Me.pnlSX.Name = "pnlSX"
        '
        'pnlDX
        '
        Me.pnlDX.Controls.Add(Me.grd)
        resources.ApplyResources(Me.pnlDX, "pnlDX")
        Me.pnlDX.Name = "pnlDX"
        '
        'DatabaseControl
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.pnlDX)
        Me.Controls.Add(Me.VSplitter)
        Me.Controls.Add(Me.pnlSX)
        Me.Name = "DatabaseControl"
        Me.cms.ResumeLayout(False)
        CType(Me.grd, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlSX.ResumeLayout(False)
        Me.pnlDX.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TV As Controlli.TreeViewEx
    Friend WithEvents MyImageList1 As Controlli.IconImageList
    Friend WithEvents VSplitter As System.Windows.Forms.Splitter
    Friend WithEvents grd As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents cms As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents cmsElimina As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pnlSX As System.Windows.Forms.Panel
    Friend WithEvents pnlDX As System.Windows.Forms.Panel
End Class
End Namespace
