' Hosts a user control that maps database variables. A tree lists connections and their devices,
' and a grid lists the mappable variables of the selected device along with the text of any
' mapping attached to each one. UpdateTV must run first: it stores the project's
' variable-to-mapping dictionary and the mapping list that every later edit changes. Deleting, and
' moving mappings by dragging rows inside the grid, edit that dictionary and list together, then
' redraw the grid through toFrm and raise TextChanged. The MapSelected and MapResetSelection
' delegates tell outside code which mappings to highlight.
Imports System.ComponentModel
Imports C1.Win.C1FlexGrid
Imports Landador.Database.Driver
Imports Landador.Extensions
Imports Landador.Mapping
Imports Landador.Risorse

Namespace Database
Public Class DatabaseControl

    ''' <summary>
    ''' Column indexes of grd. Row 0 is the fixed header, so variable number i of the device sits in
    ''' row i + 1.
    ''' </summary>
    Private Enum grdCols
        Nome
        TipoDati
        Variabile
    End Enum

    Private mProject As DatabaseProject = Nothing
    ''' <summary>
    ''' The same dictionary object as the project's DictionaryVars, keyed by the grid-side variable,
    ''' so the edits made here change the project directly.
    ''' </summary>
    Private mDictionaryVars As Dictionary(Of Variabile, Mapping.Mapping)
    Private mMappings As List(Of Mapping.Mapping)

    Private mDispositivoSelezionato As Dispositivo = Nothing
    ''' <summary>
    ''' Click count of the last mouse press on the tree, read by the expand and collapse handlers.
    ''' </summary>
    Private mClicks As Integer
    ''' <summary>
    ''' True only between a press on an already selected row and either the drag start or the mouse
    ''' release.
    ''' </summary>
    Private mCheckingDrag As Boolean = False
    Private mPtDown As Point = Point.Empty
    ''' <summary>
    ''' Row under the pointer at the last drop, -1 until the first drop. GetVar, IsStartingRowOK and
    ''' EliminaVariabili count from this row.
    ''' </summary>
    Private mMouseRow As Integer = -1

    Private mMapSelected As MapSelected
    Private mMapResetSelection As MapResetSelection

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        With grd
            ' Fills the header captions of the three columns from the shared text resources.
            .SetData(0, grdCols.Nome, TestiComuni.Nome)
            .SetData(0, grdCols.TipoDati, TestiComuni.TipoDato)
            .SetData(0, grdCols.Variabile, TestiComuni.Variabile)
        End With

    End Sub

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property MapSelected As MapSelected
        Get
            Return mMapSelected
        End Get
        Set(ByVal value As MapSelected)
            mMapSelected = value
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property MapResetSelection As MapResetSelection
        Get
            Return mMapResetSelection
        End Get
        Set(ByVal value As MapResetSelection)
            mMapResetSelection = value
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property SplitPosition As Integer
        Get
            Return VSplitter.SplitPosition
        End Get
        Set(ByVal value As Integer)
            VSplitter.SplitPosition = value
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property GrdColumnsWidth As List(Of Integer)
        Get
            ' Returns the widths of all columns, including any fixed ones, in column order.
            Dim lst As New List(Of Integer)
            For i As Integer = 0 To grd.Cols.Count - 1
                lst.Add(grd.Cols(i).Width)
            Next
            Return lst
        End Get
        Set(ByVal value As List(Of Integer))
            ' Copies only as many widths as both the grid and the list have; the rest are ignored.
            For i As Integer = 0 To Math.Min(grd.Cols.Count, value.Count) - 1
                grd.Cols(i).Width = value(i)
            Next
        End Set
    End Property

    ''' <summary>
    ''' Tells whether the last drop landed on a data row rather than the header or empty space.
    ''' </summary>
    Public Function IsStartingRowOK() As Boolean
        If mMouseRow < grd.Rows.Fixed Then Return False
        Return True
    End Function

    ''' <summary>
    ''' Returns the variable offset rows below the drop row. For example, a drop row of 3 with
    ''' offset 2 reads row 5. It returns Nothing when the drop was on the header or the target row
    ''' is past the last row.
    ''' </summary>
    Public Function GetVar(ByVal offset As Integer) As Driver.Variabile
        Dim i As Integer = mMouseRow
        If i < grd.Rows.Fixed Then Return Nothing
        i += offset
        If i >= grd.Rows.Count Then Return Nothing

        Return DirectCast(grd.Rows(i).UserData, Driver.Variabile)
    End Function

    Private Function getVarFromRow(row As Integer) As Driver.Variabile
        If row < grd.Rows.Fixed Then Return Nothing
        If row >= grd.Rows.Count Then Return Nothing

        Return DirectCast(grd.Rows(row).UserData, Driver.Variabile)
    End Function

    ''' <summary>
    ''' Clears the mappings of numeroVariabili consecutive rows starting at mMouseRow. Rows without
    ''' a variable, the header and rows past the last one are skipped.
    ''' </summary>
    Public Sub EliminaVariabili(numeroVariabili As Integer)
        Dim i As Integer = mMouseRow
        For y As Integer = 0 To numeroVariabili - 1
            Dim v As Variabile = getVarFromRow(i)
            If v IsNot Nothing Then
                eliminaVariabile(v)
            End If
            i += 1
        Next
    End Sub

    ''' <summary>
    ''' Removes the variable's mapping from both the list and the dictionary, so the two stay in
    ''' step. A variable with no mapping is ignored.
    ''' </summary>
    Private Sub eliminaVariabile(var As Variabile)
        If mDictionaryVars.ContainsKey(var) Then
            Dim mapping = mDictionaryVars(var)
            mMappings.Remove(mapping)
            mDictionaryVars.Remove(var)
            ' Unlinked, or its maps would still pass values on (a removed map wrote its field).
            mapping.Map1.MappedVar = Nothing : mapping.Map2.MappedVar = Nothing
            OnTextChanged(EventArgs.Empty)
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the tree and also sets each device's Connessione back-reference to its parent
    ''' connection.
    ''' </summary>
    Public Sub UpdateTV(project As DatabaseProject, mappings As List(Of Mapping.Mapping))

        mProject = project
        mDictionaryVars = project.DictionaryVars
        mMappings = mappings

        TV.BeginUpdate()
        TV.Nodes.Clear()

        For Each cnx As Connessione In mProject.Connessioni
            Dim ncnx As TreeNode = New Finestre.NodoConnessione(Me, cnx)
            TV.Nodes.Add(ncnx)
            For Each disp As Dispositivo In cnx.Dispositivi
                Dim ndisp As TreeNode = New Finestre.NodoDispositivo(Me, disp)
                disp.Connessione = cnx
                ncnx.Nodes.Add(ndisp)
            Next
        Next

        TV.EndUpdate()
        TV.ExpandAll()

        ' Selects the first device, or the first connection if it has no devices. This fires
        ' TV_AfterSelect, which fills the grid.
        If TV.Nodes.Count > 0 Then
            If TV.Nodes(0).Nodes.Count = 0 Then
                TV.SelectedNode = TV.Nodes(0)
            Else
                TV.SelectedNode = TV.Nodes(0).Nodes(0)
            End If
        End If
    End Sub

    Private Sub TV_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles TV.AfterSelect
        Dim Node As TreeNode = TV.SelectedNode
        Dim disp As Dispositivo = Nothing
        If Node IsNot Nothing Then
            ' A connection node shows its device only when it has exactly one. Otherwise no device
            ' is selected and the grid keeps only its header.
            If TypeOf Node Is Finestre.NodoConnessione Then
                Dim cnx As Connessione = DirectCast(Node, Finestre.NodoConnessione).Connessione
                If cnx.Dispositivi.Count = 1 Then
                    disp = cnx.Dispositivi(0)
                End If
            Else
                disp = DirectCast(Node, Finestre.NodoDispositivo).Dispositivo
            End If
        End If
        mDispositivoSelezionato = disp
        toFrm()
    End Sub

    Public Sub UpdateGrid()
        toFrm()
    End Sub

    ''' <summary>
    ''' Redraws the grid for the selected device. It keeps the scroll position and shrinks the grid
    ''' to the header row before refilling, so no rows from the previous device remain. For example,
    ''' 3 mappable variables give 4 rows.
    ''' </summary>
    Private Sub toFrm()
        Dim pos As Point = grd.ScrollPosition
        grd.Rows.Count = 1
        If mDispositivoSelezionato IsNot Nothing Then
            Dim variabili As List(Of Variabile) = mDispositivoSelezionato.getVariabiliMappabili
            With grd
                .Rows.Count = variabili.Count + 1
                For i As Integer = 0 To variabili.Count - 1
                    Dim v As Variabile = variabili(i)
                    .SetData(i + 1, grdCols.Nome, v.Name)
                    .SetData(i + 1, grdCols.TipoDati, v.TipoDatiToString)
                Next
            End With

            Dim style As CellStyle = grd.Styles("Var")
            Dim map As Mapping.Mapping
            Dim testoMappa As String
            ' Outside code first clears its highlights, then receives Map1 of every mapped
            ' variable with False, so all mappings of this device are marked at once.
            mMapResetSelection?.Invoke()

            For i As Integer = 0 To variabili.Count - 1
                Dim v As Variabile = variabili(i)

                If mDictionaryVars.ContainsKey(v) Then
                    map = mDictionaryVars(v)
                    testoMappa = map.Map1.ParametersToString
                    mMapSelected?.Invoke(map.Map1, False)
                Else
                    testoMappa = String.Empty
                End If

                Dim row As Integer = i + 1
                With grd
                    .SetData(row, grdCols.Variabile, testoMappa)
                    ' The variable is kept on the row, and the lookups by row, drag and delete
                    ' rely on it.
                    .Rows(row).UserData = v
                    ' Only rows with mapping text get the "Var" style.
                    If testoMappa.IsNotEmptyOrWhiteSpace Then
                        Dim rg As CellRange = .GetCellRange(row, grdCols.Variabile)
                        rg.Style = style
                    End If
                End With
            Next
        End If
        grd.ScrollPosition = pos
    End Sub

   
    ''' <summary>
    ''' Reports the mapping of the current row with True, or Nothing with True when that row is
    ''' unmapped.
    ''' </summary>
    Private Sub grd_SelChange(sender As Object, e As EventArgs) Handles grd.SelChange
        If mMapSelected Is Nothing Then Return

        Dim v = getVarFromRow(grd.Row)
        If v IsNot Nothing AndAlso mDictionaryVars.ContainsKey(v) Then
            mMapSelected.Invoke(mDictionaryVars(v).Map1, True)
        Else
            mMapSelected.Invoke(Nothing, True)
        End If
    End Sub

    Private Sub tv_MouseDown(sender As Object, e As MouseEventArgs) Handles TV.MouseDown
        mClicks = e.Clicks


        Me.ActiveControl = TV
        If TV.Nodes.Count = 0 Then Return

        ' A right click selects the node under the pointer first, so the grid shows that node's
        ' device. A click on empty space changes nothing.
        If e.Button = MouseButtons.Right Then
            Dim p As New Point
            p.X = e.X
            p.Y = e.Y

            Dim n As TreeNode = TV.GetNodeAt(p)

            'se ho cliccato una linea vuota, esce
            If (n Is Nothing) Then Return

            TV.SelectedNode = n
        End If
    End Sub

    Private Sub tv_BeforeCollapse(sender As Object, e As System.Windows.Forms.TreeViewCancelEventArgs) Handles TV.BeforeCollapse
        ' A double click would otherwise fold or unfold the node. The count is reset so that the
        ' next toggle is allowed.
        If mClicks = 2 Then
            mClicks = 0
            e.Cancel = True
        End If
    End Sub

    Private Sub tv_BeforeExpand(sender As Object, e As System.Windows.Forms.TreeViewCancelEventArgs) Handles TV.BeforeExpand
        If mClicks = 2 Then
            mClicks = 0
            e.Cancel = True
        End If
    End Sub


    Private Sub grd_BeforeMouseDown(sender As Object, e As C1.Win.C1FlexGrid.BeforeMouseDownEventArgs) Handles grd.BeforeMouseDown
        If e.Button = MouseButtons.Left Then
            'quando premo il mouse, sto per iniziare il drag, quindi cancello l'evento generato da C1flex
            ' e lo gestisco in via privata
            Dim mouseRow As Integer = grd.MouseRow
            ' A left press on an already selected row is taken from the grid, so a multi-row
            ' selection survives and can be dragged.
            If mouseRow > -1 AndAlso grd.Rows(mouseRow).Selected = True Then
                mPtDown = New Point(e.X, e.Y)
                e.Cancel = True
            End If
            ' if the mouse event was canceled, check for dragging
            mCheckingDrag = e.Cancel
        End If

        If e.Button = MouseButtons.Right Then
            With grd
                .Focus()
                Dim ht As HitTestInfo = .HitTest(e.X, e.Y)
                ' A right click on an unselected data row moves the cursor there. On a row already
                ' in the selection, the selection is kept for the context menu.
                If ht.Row >= .Rows.Fixed AndAlso Not .Selection.ContainsRow(ht.Row) Then
                    .Col = ht.Column
                    .Row = ht.Row
                End If
            End With
        End If

    End Sub

    Private Sub grd_MouseMove(sender As Object, e As MouseEventArgs) Handles grd.MouseMove
        ' si sta trascinando una variabile dalla FlexGrid?
        ' è possibile trascinarla solo se la variabile è già mappata
        If mCheckingDrag AndAlso Math.Abs(mPtDown.X - e.X) + Math.Abs(mPtDown.Y - e.Y) > 5 Then
            ' no need to check anymore (cleared first: under Mono the drag loop still sends MouseMove here)
            mCheckingDrag = False
            ' do internal drag
            DoDragDrop("InternalDrop", DragDropEffects.Move)
        End If
    End Sub

    Private Sub grd_MouseUp(sender As Object, e As MouseEventArgs) Handles grd.MouseUp
        ' stop checking drag
        If mCheckingDrag Then
            mCheckingDrag = False
            Dim rowIdx As Integer = grd.MouseRow
            ' if CTRL or SHIFT is down, don't let grid process MouseUp
            ' (which clears it's selection)
            If ((ModifierKeys And (Keys.Control Or Keys.Shift)) <> 0) Then
                grd.Rows(rowIdx).Selected = Not grd.Rows(rowIdx).Selected
            Else
                grd.Row = rowIdx
            End If
        End If
    End Sub

    Private Sub grd_DragOver(sender As Object, e As DragEventArgs) Handles grd.DragOver
        ' Accepts every drag over the grid as a move.
        e.Effect = DragDropEffects.Move
    End Sub

    Private Sub grd_DragDrop(sender As Object, e As DragEventArgs) Handles grd.DragDrop
        Dim dragData As Object = e.Data.GetData(GetType(System.String))
        ' Stored before either branch runs, so the DragDrop handlers of outside code can use
        ' GetVar and IsStartingRowOK.
        mMouseRow = grd.MouseRow

        ' Only this grid's own drag carries a string. Any other data is passed on through the
        ' control's DragDrop event.
        If dragData Is Nothing Then
            OnDragDrop(e)
        Else
            dragDropVar()
        End If
    End Sub

    Private Sub dragDropVar()
        Dim i As Integer = mMouseRow
        ' A drop on the header or below the last row, or one whose rows would run past the last
        ' row, moves nothing: the sources keep their mappings.
        If getVarFromRow(i) Is Nothing OrElse getVarFromRow(i + grd.Rows.Selected.Count - 1) Is Nothing Then Return

        Dim mappatura As Dictionary(Of Variabile, Mapping.Mapping) = New Dictionary(Of Variabile, Mapping.Mapping)
        Dim vars As List(Of Variabile) = New List(Of Variabile)


        ' Takes each selected variable's mapping out of the dictionary and list before anything is
        ' written, so target rows that overlap the source rows cannot collide.
        For Each row As Row In grd.Rows.Selected
            Dim variabile As Variabile = DirectCast(row.UserData, Variabile)
            vars.Add(variabile)
            Dim map As Mapping.Mapping = Nothing
            If mDictionaryVars.TryGetValue(variabile, map) Then mappatura.Add(variabile, map)
            eliminaVariabile(variabile)
        Next

        ' Clears the mappings of the target rows, which start at the drop row and match the
        ' selection in number.
        EliminaVariabili(vars.Count)

        ' The mapping of the y-th selected variable moves to row drop + y, with its Map2 rebuilt
        ' on the target variable. For example, rows 2 and 3 dropped on 5 end up on 5 and 6. An
        ' unmapped source still takes up its offset, so its target row stays empty.
        For y As Integer = 0 To vars.Count - 1
            Dim var As Variabile = vars(y)
            If Not mappatura.ContainsKey(var) Then Continue For
            Dim m As Mapping.Mapping = mappatura(var)
            Dim v As Variabile = DirectCast(grd.Rows(i + y).UserData, Variabile)
            m.Map2 = New DatabaseMap(v)
            mMappings.Add(m)
            mDictionaryVars.Add(v, m)

        Next

        vars.Clear()
        mappatura.Clear()

        toFrm()

        OnTextChanged(EventArgs.Empty)
    End Sub

    Private Sub cmsElimina_Click(sender As System.Object, e As System.EventArgs) Handles cmsElimina.Click

        ' Selected rows without a variable, such as the header, are skipped.
        For Each row As Row In grd.Rows.Selected
            If row.UserData IsNot Nothing Then
                eliminaVariabile(DirectCast(row.UserData, Variabile))
            End If
        Next

        toFrm()
    End Sub

    Private Sub cms_Opening(sender As System.Object, e As System.ComponentModel.CancelEventArgs) Handles cms.Opening

        ' The menu opens only if at least one selected row shows mapping text.
        If grd.Rows.Selected.Count = 0 Then
            e.Cancel = True
            Return
        End If

        Dim abilitato As Boolean
        For Each row As Row In grd.Rows.Selected
            If grd.GetData(row.Index, grdCols.Variabile).ToString.IsNotEmptyOrWhiteSpace Then
                abilitato = True
                Exit For
            End If
        Next
        e.Cancel = abilitato = False
    End Sub

    Private Sub ctl_Load(sender As Object, e As EventArgs) Handles Me.Load
        If DesignMode Then Return

        ' The header row is made 20% taller.
        grd.Rows(0).HeightDisplay = CInt(grd.Rows(0).HeightDisplay * 1.2)

        rendering()
    End Sub

    Private Sub rendering()
        ' The cast needs the toolstrip renderer to be an Office2007Renderer. The splitter color is
        ' derived from that renderer's toolstrip top color with DarkColor and 30.
        Dim backC As Color = CType(ToolStripManager.Renderer, Controlli.Renderer.Office2007Renderer).Toolstrip.BackgroundTop


        Dim splitterC As Color = Controlli.Drawing.Colors.DarkColor(backC, 30)

        VSplitter.BackColor = splitterC
    End Sub
End Class
End Namespace
