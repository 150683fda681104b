' Shows a tree of connections and their devices beside a grid of the selected device's variables.
' UpdateTV rebuilds the tree and selects a node. AfterSelect then stores the connection and device
' and binds bsVariabile to the device's Variabili. The click count recorded in MouseDown stops
' double-clicks from expanding or collapsing nodes. In the grid, a left press on a row that is
' already selected is held back: moving more than 5 pixels drags the selected variables, and
' releasing without moving applies the skipped selection.
Imports Landador.Driver

Public Class ModnetControl
    Inherits System.Windows.Forms.UserControl

    Private mConnessione As Driver.Connessione = Nothing
    Private mDispositivo As Driver.Dispositivo = Nothing
    ''' <summary>
    ''' Holds the click count of the last mouse press in the tree, which the expand and collapse
    ''' handlers read.
    ''' </summary>
    Private mClicks As Integer
    ''' <summary>
    ''' Set by a left press on an already selected grid row, and cleared when a drag starts or the
    ''' mouse is released.
    ''' </summary>
    Private mCheckingDrag As Boolean = False
    ''' <summary>
    ''' Stores the press position used for the drag distance threshold.
    ''' </summary>
    Private mPtDown As Point = Point.Empty



    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' The menu is attached to the tree, so it opens only when the user right-clicks there.
    ''' </summary>
    Public Overrides Property ContextMenuStrip As ContextMenuStrip
        Get
            Return Me.TV.ContextMenuStrip
        End Get
        Set(ByVal value As ContextMenuStrip)
            Me.TV.ContextMenuStrip = value
        End Set
    End Property

    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    <System.ComponentModel.Browsable(False)> _
    Public ReadOnly Property Connessione() As Driver.Connessione
        Get
            Return mConnessione
        End Get
    End Property
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    <System.ComponentModel.Browsable(False)> _
    Public ReadOnly Property Dispositivo() As Driver.Dispositivo
        Get
            Return mDispositivo
        End Get
    End Property
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    <System.ComponentModel.Browsable(False)> _
    Public Property SplitPosizion() As Integer
        Get
            Return Me.VSplitter.SplitPosition
        End Get
        Set(ByVal value As Integer)
            Me.VSplitter.SplitPosition = value
        End Set
    End Property
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    <System.ComponentModel.Browsable(False)> _
    Public Property GrdColumnsWidth() As List(Of Integer)
        Get
            ' Returns one width for each grid column, in column index order.
            Dim ris As New List(Of Integer)
            For i As Integer = 0 To Me.grd.Cols.Count - 1
                ris.Add(Me.grd.Cols(i).Width)
            Next
            Return ris
        End Get
        Set(ByVal value As List(Of Integer))
            ' Applies only as many widths as both counts allow. For example, a 5-item list on a
            ' 7-column grid sets columns 0 to 4 and leaves columns 5 and 6 as they are.
            Dim lMax As Integer = Math.Min(Me.grd.Cols.Count, value.Count) - 1
            For i As Integer = 0 To lMax
                Me.grd.Cols(i).Width = value(i)
            Next
        End Set
    End Property
    ''' <summary>
    ''' Takes captions from resources. The Bit column gets no caption here.
    ''' </summary>
    Private Sub setGridCaptionName()
        With Me.grd
            .Cols(grdCols.Name).Caption = Landador.Risorse.TestiComuni.Nome
            .Cols(grdCols.Tipo).Caption = Landador.Risorse.TestiComuni.Tipo
            .Cols(grdCols.Indirizzo).Caption = Landador.Risorse.TestiComuni.Indirizzo
            .Cols(grdCols.TipoDati).Caption = Landador.Risorse.TestiComuni.TipoDato
            .Cols(grdCols.Scaling).Caption = Landador.Risorse.TestiCommon.Scaled
            .Cols(grdCols.Description).Caption = Landador.Risorse.TestiComuni.Descrizione
        End With
    End Sub
    ''' <summary>
    ''' Clears the tree and rebuilds it from the given connections. The selection set at the end
    ''' raises AfterSelect, which rebinds the grid.
    ''' </summary>
    Public Sub UpdateTV(ByVal connessioni As Driver.Connessioni)
        setGridCaptionName()
        Me.TV.BeginUpdate()
        Me.TV.Nodes.Clear()
        For Each conn As Driver.Connessione In connessioni
            Dim nodeConn As New Landador.Finestre.NodoConnessione(conn)
            Me.TV.Nodes.Add(nodeConn)
            For Each disp As Driver.Dispositivo In conn.Dispositivi
                nodeConn.Nodes.Add(New Landador.Finestre.NodoDispositivo(disp))
            Next
        Next
        Me.TV.EndUpdate()
        Me.TV.ExpandAll()
        ' Selects the first device of the first connection, or that connection itself when it has
        ' no devices.
        If Me.TV.Nodes.Count > 0 Then
            If Me.TV.Nodes(0).Nodes.Count = 0 Then
                Me.TV.SelectedNode = Me.TV.Nodes(0)
            Else
                Me.TV.SelectedNode = Me.TV.Nodes(0).Nodes(0)
            End If
        End If
    End Sub


    ''' <summary>
    ''' Column indices into grd, used by setGridCaptionName.
    ''' </summary>
    Private Enum grdCols
        Name = 0
        Tipo = 1
        Indirizzo = 2
        TipoDati = 3
        Bit = 4
        Scaling = 5
        Description = 6
    End Enum

    ''' <summary>
    ''' Both fields are reset first, so selecting a connection node leaves no device and the grid is
    ''' unbound.
    ''' </summary>
    Private Sub TV_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TV.AfterSelect
        Dim n As TreeNode = Me.TV.SelectedNode
        mConnessione = Nothing
        mDispositivo = Nothing
        If n IsNot Nothing Then
            If TypeOf (n) Is Landador.Finestre.NodoConnessione Then
                mConnessione = DirectCast(n, Landador.Finestre.NodoConnessione).Connessione
            Else  'disp
                ' For a device node, the connection is taken from the device itself.
                mDispositivo = DirectCast(n, Landador.Finestre.NodoDispositivo).Dispositivo
                mConnessione = mDispositivo.Connessione
            End If
        End If
        toFrm()
    End Sub
    ''' <summary>
    ''' Binds the grid to the selected device's variables, or unbinds it when no device is selected.
    ''' </summary>
    Private Sub toFrm()
        If mDispositivo Is Nothing Then
            Me.bsVariabile.DataSource = Nothing
            Exit Sub
        End If
        Me.bsVariabile.DataSource = mDispositivo.Variabili
    End Sub

    Private Sub TV_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TV.DoubleClick
    End Sub

    ''' <summary>
    ''' Right-click selects the node under the cursor, so the context menu acts on that node.
    ''' </summary>
    Private Sub tv_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles TV.MouseDown
        mClicks = e.Clicks
        Me.ActiveControl = Me.TV
        If Me.TV.Nodes.Count = 0 Then Exit Sub
        If e.Button = System.Windows.Forms.MouseButtons.Right Then
            Dim p As New System.Drawing.Point
            p.X = e.X
            p.Y = e.Y
            Dim n As TreeNode = Me.TV.GetNodeAt(p)
            If n IsNot Nothing Then
                Me.TV.SelectedNode = n
            End If
        End If

    End Sub

    Private Sub tv_BeforeCollapse(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles TV.BeforeCollapse
        ' On a double-click, e.Clicks is 2. This cancels the toggle that the double-click would
        ' cause and resets the counter.
        If mClicks = 2 Then
            mClicks = 0
            e.Cancel = True
        End If
    End Sub

    Private Sub tv_BeforeExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles TV.BeforeExpand
        If mClicks = 2 Then
            mClicks = 0
            e.Cancel = True
        End If
    End Sub


    ''' <summary>
    ''' Canceling the press stops the grid from collapsing a multi-selection to one row, so the rows
    ''' stay selected for a drag. Any other press leaves Cancel False and so disarms the drag check.
    ''' </summary>
    Private Sub grd_BeforeMouseDown(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.BeforeMouseDownEventArgs) Handles grd.BeforeMouseDown
        If e.Button = MouseButtons.Left Then
            Dim r As Integer = Me.grd.MouseRow
            If r > -1 AndAlso Me.grd.Rows(r).Selected Then
                mPtDown = New Point(e.X, e.Y)
                e.Cancel = True
            End If
        End If
        mCheckingDrag = e.Cancel
    End Sub

    Private Sub grd_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles grd.MouseMove
        If Not mCheckingDrag Then Return
        ' Uses Manhattan distance. For a press at (10,10), a move to (13,12) gives 3+2=5 and no
        ' drag starts, while (13,13) gives 6 and starts the drag.
        If (Math.Abs(mPtDown.X - e.X) + Math.Abs(mPtDown.Y - e.Y)) <= 5 Then
            Return
        End If
        Dim selectedVar As New List(Of Driver.Variabile)
        ' The drag payload is the List of Variabile objects bound to every selected row, offered
        ' with the Move effect.
        For Each r As C1.Win.C1FlexGrid.Row In Me.grd.Rows.Selected
            selectedVar.Add(DirectCast(r.DataSource, Driver.Variabile))
        Next
        ' Cleared before the drag: under Mono the drag loop still delivers MouseMove and MouseUp
        ' to the grid, which would start a second drag or reset the selection.
        mCheckingDrag = False
        Me.DoDragDrop(selectedVar, DragDropEffects.Move)

    End Sub
    ''' <summary>
    ''' This is a release without a drag, so it applies the selection that the canceled press
    ''' skipped. Shift or Ctrl toggles the row under the mouse; otherwise that row becomes the
    ''' current row.
    ''' </summary>
    Private Sub grd_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles grd.MouseUp
        If Not mCheckingDrag Then Return

        Dim n As Integer = Me.grd.MouseRow
        If (Control.ModifierKeys And (Keys.Shift Or Keys.Control)) <> 0 Then
            Me.grd.Rows(n).Selected = Not Me.grd.Rows(n).Selected
        Else
            Me.grd.Row = n
        End If
        mCheckingDrag = False

    End Sub
    Private Sub ctl_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Me.DesignMode Then Return
        ' Makes the header row 20% taller at run time only, for example from 20 to 24 pixels.
        Me.grd.Rows(0).HeightDisplay = CInt(Me.grd.Rows(0).HeightDisplay * 1.2)
        rendering()
    End Sub
    Private Sub rendering()
        ' The splitter color comes from the toolbar renderer's top background, darkened by
        ' DarkColor with 30. This expects the active renderer to be an Office2007Renderer.
        Dim backC As Color = CType(ToolStripManager.Renderer, Landador.Controlli.Renderer.Office2007Renderer).Toolstrip.BackgroundTop
        VSplitter.BackColor = Landador.Controlli.Drawing.Colors.DarkColor(backC, 30)
        'c1 grid background
        Me.grd.Styles.EmptyArea.BackColor = SystemColors.Window
    End Sub


End Class
