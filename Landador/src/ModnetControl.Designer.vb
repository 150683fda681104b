<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ModnetControl
    Inherits System.Windows.Forms.UserControl

    'UserControl esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                mConnessione = Nothing
                mDispositivo = Nothing
                Me.bsVariabile.DataSource = Nothing
                For Each n As TreeNode In Me.TV.Nodes
                    For Each vn As TreeNode In n.Nodes
                        DirectCast(vn, Landador.Finestre.NodoDispositivo).Dispose()
                    Next
                    DirectCast(n, Landador.Finestre.NodoConnessione).Dispose()
                Next
                If components IsNot Nothing Then
                    components.Dispose()
                End If
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ModnetControl))
        Me.TV = New Landador.Controlli.TreeViewEx()
        Me.MyImageList1 = New Landador.Controlli.IconImageList()
        Me.VSplitter = New System.Windows.Forms.Splitter()
        Me.grd = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.bsVariabile = New System.Windows.Forms.BindingSource(Me.components)
        Me.pnlSX = New System.Windows.Forms.Panel()
        Me.pnlDX = New System.Windows.Forms.Panel()
        CType(Me.grd, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.bsVariabile, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlSX.SuspendLayout()
        Me.pnlDX.SuspendLayout()
        Me.SuspendLayout()
        '
        'TV
        '
        Me.TV.AllowDrop = True
        Me.TV.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TV.FullRowSelect = True
        Me.TV.ImageKey = "Disconnesso"
        Me.MyImageList1.SetImageList(Me.TV, True)
        Me.TV.Indent = 19
        Me.TV.ItemHeight = 16
        Me.TV.Location = New System.Drawing.Point(0, 0)
        Me.TV.Name = "TV"
        Me.TV.SelectedImageKey = "Disconnesso"
        Me.TV.Size = New System.Drawing.Size(166, 300)
        Me.TV.TabIndex = 2
        '
        'VSplitter
        '
        Me.VSplitter.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.VSplitter.Location = New System.Drawing.Point(170, 0)
        Me.VSplitter.Name = "VSplitter"
        Me.VSplitter.Size = New System.Drawing.Size(5, 300)
        Me.VSplitter.TabIndex = 16
        Me.VSplitter.TabStop = False
        '
        'grd
        '
        Me.grd.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.grd.AllowEditing = False
        Me.grd.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me.grd.AutoGenerateColumns = False
        Me.grd.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.FixedSingle
        Me.grd.ColumnInfo = resources.GetString("grd.ColumnInfo")
        Me.grd.DataSource = Me.bsVariabile
        Me.grd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grd.DropMode = C1.Win.C1FlexGrid.DropModeEnum.Manual
        Me.grd.ExtendLastCol = True
        Me.grd.FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.Solid
        Me.grd.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.grd.Location = New System.Drawing.Point(0, 0)
        Me.grd.Margin = New System.Windows.Forms.Padding(0)
        Me.grd.Name = "grd"
        Me.grd.Rows.Count = 1
        Me.grd.Rows.DefaultSize = 18
        Me.grd.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.ListBox
        Me.grd.Size = New System.Drawing.Size(645, 300)
        Me.grd.StyleInfo = resources.GetString("grd.StyleInfo")
        Me.grd.TabIndex = 17
        Me.grd.Tree.Style = C1.Win.C1FlexGrid.TreeStyleFlags.Lines
        Me.grd.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2010Blue
        '
        'bsVariabile
        '
        Me.bsVariabile.DataSource = GetType(Landador.Driver.Variabile)
        '
        'pnlSX
        '
        Me.pnlSX.Controls.Add(Me.TV)
        Me.pnlSX.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlSX.Location = New System.Drawing.Point(0, 0)
        Me.pnlSX.Name = "pnlSX"
        Me.pnlSX.Size = New System.Drawing.Size(170, 300)
        Me.pnlSX.TabIndex = 18
        '
        'pnlDX
        '
        Me.pnlDX.Controls.Add(Me.grd)
        Me.pnlDX.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlDX.Location = New System.Drawing.Point(175, 0)
        Me.pnlDX.Name = "pnlDX"
        Me.pnlDX.Size = New System.Drawing.Size(645, 300)
        Me.pnlDX.TabIndex = 19
        '
        'ModnetControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.pnlDX)
        Me.Controls.Add(Me.VSplitter)
        Me.Controls.Add(Me.pnlSX)
        Me.Name = "ModnetControl"
        Me.Size = New System.Drawing.Size(820, 300)
        CType(Me.grd, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.bsVariabile, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlSX.ResumeLayout(False)
        Me.pnlDX.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TV As Landador.Controlli.TreeViewEx
    Friend WithEvents MyImageList1 As Landador.Controlli.IconImageList
    Friend WithEvents VSplitter As System.Windows.Forms.Splitter
    Friend WithEvents grd As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents bsVariabile As System.Windows.Forms.BindingSource
    Friend WithEvents pnlSX As System.Windows.Forms.Panel
    Friend WithEvents pnlDX As System.Windows.Forms.Panel

End Class
