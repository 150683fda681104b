' Stand-in for the ComponentOne WinForms grid (C1.Win.C1FlexGrid.C1FlexGrid), a commercial library that
' can't be had here: a plain self-painted grid written from Landador's calls, with only the members the
' program uses. Row 0 is the fixed header; bound through DataSource (a BindingSource or any list), a
' column shows the item property named like the column, other columns ask GetUnboundValue.

Namespace C1.Win.C1FlexGrid

    Public Class C1FlexGrid
        Inherits Control
        Implements ISupportInitialize

#Region "Campi"
        Private ReadOnly mRows As RowCollection
        Private ReadOnly mCols As New ColumnCollection
        Private ReadOnly mStyles As CellStyleCollection
        Private ReadOnly mVScroll As New VScrollBar With {.TabStop = False, .Visible = False}
        Private ReadOnly mHScroll As New HScrollBar With {.TabStop = False, .Visible = False}

        Private mDataSource As Object
        Private mLista As IList
        Private mListaEventi As IBindingList
        Private mProps As PropertyDescriptorCollection

        Private mRow As Integer = -1
        Private mElementoCorrente As Object
        Private mCol As Integer = -1
        Private mRowSel As Integer = -1
        Private mColSel As Integer = -1
        Private mMouseRow As Integer = -1

        Private mArea As Rectangle
        Private mScrollX As Integer
        Private mScrollY As Integer

        Private mColOrdinata As Integer = -1
        Private mOrdine As SortFlags
        Private mColFreccia As Integer = -1
        Private mOrdineFreccia As SortFlags

        Private mEditor As Control
        Private mEditRow As Integer
        Private mEditCol As Integer
        Private mEditElemento As Object

        Private mColRidim As Integer = -1
        Private mXRidim As Integer
        Private mLarghezzaRidim As Integer
        Private mTrascina As Boolean

        Private mInit As Boolean
        Private mInLayout As Boolean
        Private mColumnInfo As String
        Private mStyleInfo As String
        Private mBorderStyle As Util.BaseControls.BorderStyleEnum = Util.BaseControls.BorderStyleEnum.FixedSingle
        Private mScrollBars As ScrollBars = ScrollBars.Both
        Private mDropMode As DropModeEnum
        Private mExtendLastCol As Boolean
        Private mAllowEditing As Boolean = True
#End Region

        Public Sub New()
            mRows = New RowCollection(Me)
            mStyles = New CellStyleCollection(Me)
            SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or
                     ControlStyles.ResizeRedraw Or ControlStyles.Selectable Or ControlStyles.StandardDoubleClick, True)
            AddHandler mVScroll.ValueChanged, Sub()
                                                  If mInLayout Then Return
                                                  FineModifica(True)
                                                  mScrollY = mVScroll.Value
                                                  Invalidate()
                                              End Sub
            AddHandler mHScroll.ValueChanged, Sub()
                                                  If mInLayout Then Return
                                                  FineModifica(True)
                                                  mScrollX = mHScroll.Value
                                                  Invalidate()
                                              End Sub
            Controls.Add(mVScroll)
            Controls.Add(mHScroll)
        End Sub

#Region "Eventi"
        Public Event SelChange As EventHandler
        Public Event AfterSelChange As EventHandler
        Public Event BeforeMouseDown As EventHandler(Of BeforeMouseDownEventArgs)
        Public Event BeforeDoubleClick As EventHandler(Of BeforeMouseDownEventArgs)
        Public Event AfterEdit As EventHandler(Of RowColEventArgs)
        Public Event SetupEditor As EventHandler(Of RowColEventArgs)
        Public Event BeforeResizeColumn As EventHandler(Of RowColEventArgs)
        Public Event AfterResizeColumn As EventHandler(Of RowColEventArgs)
        Public Event BeforeSort As EventHandler(Of SortColEventArgs)
        Public Event AfterSort As EventHandler(Of SortColEventArgs)
        Public Event GetUnboundValue As EventHandler(Of UnboundValueEventArgs)
        Public Event SetUnboundValue As EventHandler(Of UnboundValueEventArgs)
#End Region

#Region "Proprietà"
        ''' <summary>
        ''' AllowDragging is stored but never read, so no column or row can be moved with the mouse
        ''' here. In the library, AllowDragging lets the user drag columns or rows to a new place.
        ''' </summary>
        Public Property AllowDragging As AllowDraggingEnum
        Public Property AllowSorting As AllowSortingEnum = AllowSortingEnum.SingleColumn
        ''' <summary>
        ''' AutoGenerateColumns is stored but never read, so binding adds no columns and they come
        ''' only from ColumnInfo or Cols. The library, with this set, creates a column for each
        ''' property of the bound items.
        ''' </summary>
        Public Property AutoGenerateColumns As Boolean = True
        ''' <summary>
        ''' DrawMode is stored but never read, and this class has no OwnerDrawCell event. The
        ''' library raises OwnerDrawCell for each cell when DrawMode is OwnerDraw.
        ''' </summary>
        Public Property DrawMode As DrawModeEnum
        ''' <summary>
        ''' Here every value but None draws the same thin rectangle around the current cell, while
        ''' the library draws the other FocusRectEnum values in different ways.
        ''' </summary>
        Public Property FocusRect As FocusRectEnum = FocusRectEnum.Solid
        ''' <summary>
        ''' OnKeyDown acts on Enter only for MoveDown; any other value, such as MoveAcross, leaves
        ''' the cursor where it is. In the library, MoveAcross moves to the next column.
        ''' </summary>
        Public Property KeyActionEnter As KeyActionEnum = KeyActionEnum.MoveDown
        ''' <summary>
        ''' Here any value but None makes Tab step to the next visible column, whatever the value,
        ''' while the library carries out the chosen action.
        ''' </summary>
        Public Property KeyActionTab As KeyActionEnum = KeyActionEnum.None
        ''' <summary>
        ''' Only ListBox gets its own handling in this stub. Every other mode highlights whole rows
        ''' from Row to RowSel (see IsRowSelected), while the library in Cell or CellRange mode
        ''' highlights only the selected cells.
        ''' </summary>
        Public Property SelectionMode As SelectionModeEnum
        Public Property VisualStyle As VisualStyle
        ''' <summary>In ListBox mode a plain click toggles the row, as Ctrl+click does (the C1List's check list).</summary>
        Friend Property ClickAlterna As Boolean

        Public ReadOnly Property Rows As RowCollection
            Get
                Return mRows
            End Get
        End Property

        Public ReadOnly Property Cols As ColumnCollection
            Get
                Return mCols
            End Get
        End Property

        Public ReadOnly Property Styles As CellStyleCollection
            Get
                Return mStyles
            End Get
        End Property

        ''' <summary>
        ''' The grid creates Tree but never reads it, so no outline nodes or tree lines are drawn,
        ''' unlike the library's outline tree.
        ''' </summary>
        Public ReadOnly Property Tree As New GridTree

        ''' <summary>The in-place editor while a cell is edited, else Nothing.</summary>
        Public ReadOnly Property Editor As Control
            Get
                Return mEditor
            End Get
        End Property

        Public Property AllowEditing As Boolean
            Get
                Return mAllowEditing
            End Get
            Set(value As Boolean)
                If Not value Then FineModifica(False)
                mAllowEditing = value
            End Set
        End Property

        Public Property BorderStyle As Util.BaseControls.BorderStyleEnum
            Get
                Return mBorderStyle
            End Get
            Set(value As Util.BaseControls.BorderStyleEnum)
                mBorderStyle = value
                LayoutChanged()
            End Set
        End Property

        Public Property ScrollBars As ScrollBars
            Get
                Return mScrollBars
            End Get
            Set(value As ScrollBars)
                mScrollBars = value
                LayoutChanged()
            End Set
        End Property

        ''' <summary>Manual lets DragOver and DragDrop reach the handlers.</summary>
        Public Property DropMode As DropModeEnum
            Get
                Return mDropMode
            End Get
            Set(value As DropModeEnum)
                mDropMode = value
                ' Here Automatic, like None, leaves AllowDrop off, so nothing can be dropped. The
                ' library's Automatic mode takes dropped data on its own.
                AllowDrop = (value = DropModeEnum.Manual)
            End Set
        End Property

        ''' <summary>The last visible column fills the width left over.</summary>
        Public Property ExtendLastCol As Boolean
            Get
                Return mExtendLastCol
            End Get
            Set(value As Boolean)
                mExtendLastCol = value
                Invalidate()
            End Set
        End Property

        ' ColumnInfo: one entry a column, split by ";", as "Name,Caption,Width[,Flags[,Format]]" (Flags: R read-only, H hidden; Width 0 = 80).
        Public Property ColumnInfo As String
            Get
                Return mColumnInfo
            End Get
            Set(value As String)
                ' This Name,Caption,Width list is this stub's own format. The library's ColumnInfo
                ' holds its own serialized column layout, so a string written for one is not read
                ' the same way by the other.
                mColumnInfo = value
                mCols.Clear()
                For Each voce As String In If(value, String.Empty).Split(";"c)
                    If voce.Trim.Length = 0 Then Continue For
                    Dim p() As String = voce.Split(","c)
                    Dim larghezza As Integer = 0
                    If p.Length > 2 Then Integer.TryParse(p(2).Trim, larghezza)
                    Dim col As New Column(Me, p(0).Trim, If(p.Length > 1, p(1).Trim, p(0).Trim), larghezza)
                    Dim flags As String = If(p.Length > 3, p(3).ToUpperInvariant, String.Empty)
                    col.AllowEditing = Not flags.Contains("R")
                    If flags.Contains("H") Then col.Visible = False
                    If p.Length > 4 Then col.Format = p(4).Trim
                    mCols.Add(col)
                Next
                If mCol >= mCols.Count OrElse mCol < 0 Then mCol = If(mCols.Count > 0, 0, -1)
                mColSel = mCol
                LayoutChanged()
            End Set
        End Property

        ''' <summary>Named styles, as CellStyleCollection.Parse reads them.</summary>
        Public Property StyleInfo As String
            Get
                Return mStyleInfo
            End Get
            Set(value As String)
                mStyleInfo = value
                mStyles.Parse(value)
            End Set
        End Property

        ''' <summary>A BindingSource, IListSource or IList; one data row an item.</summary>
        Public Property DataSource As Object
            Get
                Return mDataSource
            End Get
            Set(value As Object)
                FineModifica(False)
                mDataSource = value
                Rilega()
            End Set
        End Property

        Public Property Row As Integer
            Get
                Return mRow
            End Get
            Set(value As Integer)
                FineModifica(True)
                value = Math.Max(-1, Math.Min(value, mRows.Count - 1))
                If SelectionMode = SelectionModeEnum.ListBox Then MarcaRighe(value, value)
                Seleziona(value, mCol, value, mCol, SelectionMode = SelectionModeEnum.ListBox)
            End Set
        End Property

        ''' <summary>The other end of the selected rows (the current Row is the anchor).</summary>
        Public Property RowSel As Integer
            Get
                Return mRowSel
            End Get
            Set(value As Integer)
                FineModifica(True)
                value = Math.Max(-1, Math.Min(value, mRows.Count - 1))
                If SelectionMode = SelectionModeEnum.ListBox Then MarcaRighe(mRow, value)
                Seleziona(mRow, mCol, value, mColSel, SelectionMode = SelectionModeEnum.ListBox)
            End Set
        End Property

        Public Property Col As Integer
            Get
                Return mCol
            End Get
            Set(value As Integer)
                FineModifica(True)
                value = Math.Max(-1, Math.Min(value, mCols.Count - 1))
                Seleziona(mRow, value, mRowSel, value, False)
            End Set
        End Property

        Public ReadOnly Property Selection As CellRange
            Get
                Return New CellRange(Me, mRow, mCol, mRowSel, mColSel)
            End Get
        End Property

        ''' <summary>The row under the mouse at its last move, press or drag (0 the header, -1 none).</summary>
        Public ReadOnly Property MouseRow As Integer
            Get
                Return mMouseRow
            End Get
        End Property

        ''' <summary>Scrolled pixels, as negative offsets.</summary>
        Public Property ScrollPosition As Point
            Get
                Return New Point(-mScrollX, -mScrollY)
            End Get
            Set(value As Point)
                mScrollX = -value.X
                mScrollY = -value.Y
                LayoutChanged()
            End Set
        End Property
#End Region

#Region "Metodi"
        Public Function GetData(row As Integer, col As Integer) As Object
            Return GetCellValue(row, col)
        End Function

        ''' <summary>
        ''' SetData returns nothing here, while the library's SetData returns a Boolean that tells
        ''' whether the value was stored.
        ''' </summary>
        Public Sub SetData(row As Integer, col As Integer, value As Object)
            ImpostaValore(row, col, value)
            Invalidate()
        End Sub

        Public Function GetCellRange(row As Integer, col As Integer) As CellRange
            Return New CellRange(Me, row, col, row, col)
        End Function

        Public Function GetCellRange(row1 As Integer, col1 As Integer, row2 As Integer, col2 As Integer) As CellRange
            Return New CellRange(Me, row1, col1, row2, col2)
        End Function

        Public Overloads Sub [Select](range As CellRange)
            FineModifica(True)
            If SelectionMode = SelectionModeEnum.ListBox Then MarcaRighe(range.Row1, range.Row2)
            Seleziona(range.Row1, range.Col1, range.Row2, range.Col2, SelectionMode = SelectionModeEnum.ListBox)
        End Sub

        Public Function HitTest(x As Integer, y As Integer) As HitTestInfo
            If Not mArea.Contains(x, y) Then Return New HitTestInfo(-1, -1, HitTestTypeEnum.None)
            Dim c As Integer = ColonnaA(x)
            ' A point on a header column's edge still gives ColumnHeader here, while the library
            ' reports ColumnResize there. RowHeader is never returned, because no fixed column
            ' exists in this stub.
            If y < mArea.Top + mRows(0).HeightDisplay Then
                Return New HitTestInfo(0, c, If(c >= 0, HitTestTypeEnum.ColumnHeader, HitTestTypeEnum.None))
            End If
            Dim r As Integer = RigaA(y)
            Return New HitTestInfo(r, c, If(r >= 0 AndAlso c >= 0, HitTestTypeEnum.Cell, HitTestTypeEnum.None))
        End Function

        ''' <summary>Draws the sort arrow in the header of col (until the data is reset).</summary>
        Public Sub ShowSortAt(order As SortFlags, col As Integer)
            mColFreccia = col
            mOrdineFreccia = order
            Invalidate()
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            mInit = True
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            mInit = False
            Rilega()
        End Sub
#End Region

#Region "Dati"
        Friend Function GetItem(row As Integer) As Object
            Dim i As Integer = row - mRows.Fixed
            If mLista Is Nothing OrElse i < 0 OrElse i >= mLista.Count Then Return Nothing
            Return mLista(i)
        End Function

        Private Function Proprieta(col As Integer) As PropertyDescriptor
            If mProps Is Nothing OrElse String.IsNullOrEmpty(mCols(col).Name) Then Return Nothing
            Return mProps.Find(mCols(col).Name, True)
        End Function

        Private Function GetCellValue(row As Integer, col As Integer) As Object
            If row < mRows.Fixed Then Return mCols(col).Caption
            If mDataSource IsNot Nothing Then
                Dim item As Object = GetItem(row)
                If item Is Nothing Then Return Nothing
                Dim p As PropertyDescriptor = Proprieta(col)
                If p IsNot Nothing Then Return p.GetValue(item)
                Dim a As New UnboundValueEventArgs(row, col, Nothing)
                RaiseEvent GetUnboundValue(Me, a)
                Return a.Value
            End If
            Dim v As Object = Nothing
            mRows(row).Valori.TryGetValue(col, v)
            Return v
        End Function

        Private Sub ImpostaValore(row As Integer, col As Integer, value As Object)
            If row < mRows.Fixed Then
                mCols(col).Caption = Convert.ToString(value)
            ElseIf mDataSource IsNot Nothing Then
                Dim item As Object = GetItem(row)
                If item Is Nothing Then Return
                Dim p As PropertyDescriptor = Proprieta(col)
                If p IsNot Nothing Then
                    p.SetValue(item, Converti(value, p.PropertyType, mCols(col).Format))
                    TryCast(item, IEditableObject)?.EndEdit()
                Else
                    RaiseEvent SetUnboundValue(Me, New UnboundValueEventArgs(row, col, value))
                End If
            Else
                mRows(row).Valori(col) = value
            End If
        End Sub

        Private Shared Function Converti(value As Object, tipo As Type, formato As String) As Object
            tipo = If(Nullable.GetUnderlyingType(tipo), tipo)
            If value Is Nothing OrElse tipo.IsInstanceOfType(value) Then Return value
            Dim s As String = TryCast(value, String)
            If s Is Nothing Then
                If tipo.IsEnum Then Return [Enum].ToObject(tipo, value)
                Return Convert.ChangeType(value, tipo)
            End If
            If Not String.IsNullOrEmpty(formato) AndAlso Char.ToUpperInvariant(formato(0)) = "X"c AndAlso
                Not tipo.IsEnum AndAlso Type.GetTypeCode(tipo) >= TypeCode.SByte AndAlso Type.GetTypeCode(tipo) <= TypeCode.UInt64 Then
                Return Convert.ChangeType(Convert.ToInt64(s.Trim, 16), tipo)
            End If
            Return TypeDescriptor.GetConverter(tipo).ConvertFromString(Nothing, Globalization.CultureInfo.CurrentCulture, s)
        End Function

        Private Sub Rilega()
            If mInit Then Return
            If mListaEventi IsNot Nothing Then RemoveHandler mListaEventi.ListChanged, AddressOf Lista_ListChanged
            mLista = Nothing
            mListaEventi = Nothing
            If mDataSource IsNot Nothing Then
                mLista = TryCast(ListBindingHelper.GetList(mDataSource), IList)
                mListaEventi = TryCast(mLista, IBindingList)
                If mListaEventi IsNot Nothing Then AddHandler mListaEventi.ListChanged, AddressOf Lista_ListChanged
            End If
            AllineaRighe()
        End Sub

        Private Sub Lista_ListChanged(sender As Object, e As ListChangedEventArgs)
            If e.ListChangedType = ListChangedType.ItemChanged Then
                Invalidate()
            Else
                ' A reset that leaves the edited row on the same item (a periodic refresh) keeps the edit going.
                If e.ListChangedType <> ListChangedType.Reset OrElse GetItem(mEditRow) IsNot mEditElemento Then FineModifica(False)
                AllineaRighe()
                ' A reset, also through an empty list (a BindingSource rebound to the same list),
                ' keeps the current item selected.
                Dim i As Integer = If(mLista Is Nothing OrElse mElementoCorrente Is Nothing, -1, mLista.IndexOf(mElementoCorrente))
                If e.ListChangedType = ListChangedType.Reset AndAlso i >= 0 AndAlso GetItem(mRow) IsNot mElementoCorrente Then
                    Seleziona(i + mRows.Fixed, mCol, i + mRows.Fixed, mColSel, False)
                End If
            End If
        End Sub

        ''' <summary>Fits the rows to the bound list; the selection is kept where the rows still exist.</summary>
        Private Sub AllineaRighe()
            mProps = If(mDataSource Is Nothing, Nothing, ListBindingHelper.GetListItemProperties(mDataSource))
            mColFreccia = -1
            If mDataSource IsNot Nothing Then mRows.ImpostaNumero(If(mLista Is Nothing, 0, mLista.Count) + mRows.Fixed)
            Invalidate()
        End Sub

        ''' <summary>Called when the row count changes.</summary>
        Friend Sub RowsChanged()
            Dim ultima As Integer = mRows.Count - 1
            Dim r As Integer = Math.Min(mRow, ultima), rs As Integer = Math.Min(mRowSel, ultima)
            If r < mRows.Fixed Then r = If(ultima >= mRows.Fixed, mRows.Fixed, -1)
            If rs < mRows.Fixed Then rs = r
            Dim cambiata As Boolean = (r <> mRow OrElse rs <> mRowSel)
            mRow = r
            mRowSel = rs
            LayoutChanged()
            If cambiata Then SelezioneCambiata()
        End Sub
#End Region

#Region "Selezione"
        Friend Function IsRowSelected(row As Integer) As Boolean
            If row < mRows.Fixed OrElse row >= mRows.Count Then Return False
            If SelectionMode = SelectionModeEnum.ListBox Then Return mRows(row).Marcata
            ' Outside ListBox mode, whole rows count as selected whatever the columns are, so the
            ' column part of the selection never limits the highlight. The library highlights only
            ' the selected cells.
            Return mRow >= 0 AndAlso row >= Math.Min(mRow, mRowSel) AndAlso row <= Math.Max(mRow, mRowSel)
        End Function

        Friend Sub SetRowSelected(row As Integer, value As Boolean)
            If SelectionMode = SelectionModeEnum.ListBox Then
                If mRows(row).Marcata = value Then Return
                mRows(row).Marcata = value
                Invalidate()
                SelezioneCambiata()
            ElseIf value Then
                Seleziona(row, mCol, row, mCol, False)
            End If
        End Sub

        ''' <summary>In ListBox mode: marks the rows from r1 to r2 and no other.</summary>
        Private Sub MarcaRighe(r1 As Integer, r2 As Integer)
            For Each r As Row In mRows
                r.Marcata = r.Index >= mRows.Fixed AndAlso r1 >= 0 AndAlso r.Index >= Math.Min(r1, r2) AndAlso r.Index <= Math.Max(r1, r2)
            Next
        End Sub

        Private Sub Seleziona(row As Integer, col As Integer, rowSel As Integer, colSel As Integer, forza As Boolean)
            Dim cambiata As Boolean = forza OrElse row <> mRow OrElse col <> mCol OrElse rowSel <> mRowSel OrElse colSel <> mColSel
            mRow = row
            mCol = col
            mRowSel = rowSel
            mColSel = colSel
            mElementoCorrente = GetItem(row)
            MostraCella(rowSel, colSel)
            Invalidate()
            If cambiata Then SelezioneCambiata()
        End Sub

        Private Sub SelezioneCambiata()
            RaiseEvent SelChange(Me, EventArgs.Empty)
            RaiseEvent AfterSelChange(Me, EventArgs.Empty)
        End Sub

        ''' <summary>A click (or key move) on a data cell; estendi = Shift, alterna = Ctrl.</summary>
        Private Sub VaiA(row As Integer, col As Integer, estendi As Boolean, alterna As Boolean)
            If SelectionMode = SelectionModeEnum.ListBox Then
                If alterna OrElse ClickAlterna Then
                    mRows(row).Marcata = Not mRows(row).Marcata
                    Seleziona(row, col, row, col, True)
                ElseIf estendi AndAlso mRow >= mRows.Fixed Then
                    MarcaRighe(mRow, row)
                    Seleziona(mRow, col, row, col, True)
                Else
                    MarcaRighe(row, row)
                    Seleziona(row, col, row, col, True)
                End If
            ElseIf estendi AndAlso mRow >= mRows.Fixed Then
                Seleziona(mRow, mCol, row, col, False)
            Else
                Seleziona(row, col, row, col, False)
            End If
        End Sub
#End Region

#Region "Geometria"
        Private Function Bordo() As Integer
            Return If(mBorderStyle = Util.BaseControls.BorderStyleEnum.None, 0, 1)
        End Function

        Private Function AltezzaDati() As Integer
            Dim h As Integer = 0
            For r As Integer = mRows.Fixed To mRows.Count - 1
                h += mRows(r).HeightDisplay
            Next
            Return h
        End Function

        Private Function LarghezzaColonne() As Integer
            Dim w As Integer = 0
            For c As Integer = 0 To mCols.Count - 1
                If mCols(c).Visible Then w += mCols(c).Width
            Next
            Return w
        End Function

        ''' <summary>Sets the scroll bars for the size and the content, then repaints.</summary>
        Friend Sub LayoutChanged()
            If mInit Then Return
            Dim b As Integer = Bordo()
            Dim w As Integer = ClientSize.Width - 2 * b, h As Integer = ClientSize.Height - 2 * b
            Dim h0 As Integer = mRows(0).HeightDisplay
            Dim dati As Integer = AltezzaDati(), larghezza As Integer = LarghezzaColonne()
            Dim vVis As Boolean = False, hVis As Boolean = False
            For passo As Integer = 1 To 2
                hVis = (mScrollBars And ScrollBars.Horizontal) <> 0 AndAlso larghezza > w - If(vVis, mVScroll.Width, 0)
                vVis = (mScrollBars And ScrollBars.Vertical) <> 0 AndAlso h0 + dati > h - If(hVis, mHScroll.Height, 0)
            Next
            mArea = New Rectangle(b, b, Math.Max(0, w - If(vVis, mVScroll.Width, 0)), Math.Max(0, h - If(hVis, mHScroll.Height, 0)))
            Dim vista As Integer = Math.Max(1, mArea.Height - h0)
            mScrollY = If(vVis, Math.Max(0, Math.Min(mScrollY, dati - vista)), 0)
            mScrollX = If(hVis, Math.Max(0, Math.Min(mScrollX, larghezza - mArea.Width)), 0)
            mInLayout = True
            mVScroll.Bounds = New Rectangle(mArea.Right, b, mVScroll.Width, mArea.Height)
            mHScroll.Bounds = New Rectangle(b, mArea.Bottom, mArea.Width, mHScroll.Height)
            If vVis Then
                mVScroll.Maximum = Math.Max(0, dati - 1)
                mVScroll.LargeChange = vista
                mVScroll.SmallChange = mRows.DefaultSize
                mVScroll.Value = mScrollY
            End If
            If hVis Then
                mHScroll.Maximum = Math.Max(0, larghezza - 1)
                mHScroll.LargeChange = Math.Max(1, mArea.Width)
                mHScroll.SmallChange = 20
                mHScroll.Value = mScrollX
            End If
            mVScroll.Visible = vVis
            mHScroll.Visible = hVis
            mInLayout = False
            Invalidate()
        End Sub

        ''' <summary>The visible columns as (index, left, width) on screen.</summary>
        Private Function Colonne() As List(Of (Col As Integer, X As Integer, W As Integer))
            Dim ris As New List(Of (Col As Integer, X As Integer, W As Integer))
            ' No column stays fixed at the left: every visible column scrolls with mScrollX. The
            ' library keeps its Cols.Fixed columns (one by default) in place as a row header.
            Dim x As Integer = mArea.Left - mScrollX
            For c As Integer = 0 To mCols.Count - 1
                If Not mCols(c).Visible Then Continue For
                ris.Add((c, x, mCols(c).Width))
                x += mCols(c).Width
            Next
            If mExtendLastCol AndAlso ris.Count > 0 Then
                Dim u = ris(ris.Count - 1)
                ris(ris.Count - 1) = (u.Col, u.X, Math.Max(u.W, mArea.Right - u.X))
            End If
            Return ris
        End Function

        Private Function ColonnaA(x As Integer) As Integer
            For Each c In Colonne()
                If x >= c.X AndAlso x < c.X + c.W Then Return c.Col
            Next
            Return -1
        End Function

        ''' <summary>The column whose right edge is within 3 pixels of x (to resize it).</summary>
        Private Function BordoColonnaA(x As Integer) As Integer
            For Each c In Colonne()
                If Math.Abs(x - (c.X + c.W)) <= 3 Then Return c.Col
            Next
            Return -1
        End Function

        Private Function TopRiga(row As Integer) As Integer
            Dim y As Integer = mArea.Top + mRows(0).HeightDisplay - mScrollY
            For r As Integer = mRows.Fixed To row - 1
                y += mRows(r).HeightDisplay
            Next
            Return y
        End Function

        Private Function RigaA(y As Integer) As Integer
            Dim yy As Integer = mArea.Top + mRows(0).HeightDisplay - mScrollY
            For r As Integer = mRows.Fixed To mRows.Count - 1
                yy += mRows(r).HeightDisplay
                If y < yy Then Return r
            Next
            Return -1
        End Function

        Private Function RettangoloCella(row As Integer, col As Integer) As Rectangle
            For Each c In Colonne()
                If c.Col = col Then
                    If row < mRows.Fixed Then Return New Rectangle(c.X, mArea.Top, c.W, mRows(0).HeightDisplay)
                    Return New Rectangle(c.X, TopRiga(row), c.W, mRows(row).HeightDisplay)
                End If
            Next
            Return Rectangle.Empty
        End Function

        ''' <summary>Scrolls so that the cell is in view.</summary>
        Private Sub MostraCella(row As Integer, col As Integer)
            If mInit OrElse row < mRows.Fixed OrElse row >= mRows.Count Then Return
            Dim vista As Integer = mArea.Height - mRows(0).HeightDisplay
            Dim top As Integer = TopRiga(row) - (mArea.Top + mRows(0).HeightDisplay) + mScrollY
            Dim y As Integer = mScrollY
            If top < y Then y = top
            If top + mRows(row).HeightDisplay > y + vista Then y = top + mRows(row).HeightDisplay - vista
            Dim x As Integer = mScrollX
            Dim rc As Rectangle = RettangoloCella(row, col)
            If Not rc.IsEmpty Then
                Dim sinistra As Integer = rc.Left - mArea.Left + mScrollX, larg As Integer = Math.Min(rc.Width, mCols(col).Width)
                If sinistra < x Then x = sinistra
                If sinistra + larg > x + mArea.Width Then x = Math.Min(sinistra, sinistra + larg - mArea.Width)
            End If
            If x <> mScrollX OrElse y <> mScrollY Then
                mScrollX = x
                mScrollY = y
                LayoutChanged()
            End If
        End Sub

        Private Function RettangoloCheck(cella As Rectangle) As Rectangle
            Return New Rectangle(cella.Left + (cella.Width - 13) \ 2, cella.Top + (cella.Height - 13) \ 2, 13, 13)
        End Function
#End Region

#Region "Disegno"
        Private Function ColoreTestata() As Color
            ' The header colour depends only on VisualStyle, and Styles.Fixed is not used. The
            ' library paints fixed cells with that style.
            Return If(VisualStyle = VisualStyle.Office2010Blue, Color.FromArgb(223, 233, 245), SystemColors.Control)
        End Function

        Private Function TestoCella(col As Column, v As Object) As String
            If v Is Nothing OrElse v Is DBNull.Value Then Return String.Empty
            If col.DataMap IsNot Nothing AndAlso col.DataMap.Contains(v) Then Return Convert.ToString(col.DataMap(v))
            If Not String.IsNullOrEmpty(col.Format) AndAlso TypeOf v Is IFormattable Then
                Try
                    Return DirectCast(v, IFormattable).ToString(col.Format, Globalization.CultureInfo.CurrentCulture)
                Catch ex As FormatException
                End Try
            End If
            Return v.ToString()
        End Function

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            If mInit Then Return
            If mLista IsNot Nothing AndAlso mLista.Count <> mRows.Count - mRows.Fixed Then AllineaRighe()
            Dim g As Graphics = e.Graphics
            Using b As New SolidBrush(mStyles.EmptyArea.BackColor)
                g.FillRectangle(b, ClientRectangle)
            End Using
            Dim vis = Colonne()
            Dim h0 As Integer = mRows(0).HeightDisplay
            Dim dati As Rectangle = Rectangle.FromLTRB(mArea.Left, mArea.Top + h0, mArea.Right, mArea.Bottom)
            g.SetClip(dati)
            Dim y As Integer = dati.Top - mScrollY
            For r As Integer = mRows.Fixed To mRows.Count - 1
                Dim h As Integer = mRows(r).HeightDisplay
                If y >= dati.Bottom Then Exit For
                If y + h > dati.Top Then
                    For Each c In vis
                        DisegnaCella(g, r, c.Col, New Rectangle(c.X, y, c.W, h))
                    Next
                End If
                y += h
            Next
            ' Only row 0 is painted as the header, at row 0's height. Any further fixed row is
            ' neither painted nor given room, while the library paints every fixed row.
            g.SetClip(Rectangle.FromLTRB(mArea.Left, mArea.Top, mArea.Right, mArea.Top + h0))
            For Each c In vis
                DisegnaTestata(g, c.Col, New Rectangle(c.X, mArea.Top, c.W, h0))
            Next
            g.ResetClip()
            If mBorderStyle <> Util.BaseControls.BorderStyleEnum.None Then
                Dim colore As Color = If(mBorderStyle = Util.BaseControls.BorderStyleEnum.FixedSingle, SystemColors.ControlDarkDark, SystemColors.ControlDark)
                ControlPaint.DrawBorder(g, ClientRectangle, colore, ButtonBorderStyle.Solid)
            End If
            MyBase.OnPaint(e)
        End Sub

        Private Sub DisegnaTestata(g As Graphics, col As Integer, rc As Rectangle)
            Using b As New SolidBrush(ColoreTestata())
                g.FillRectangle(b, rc)
            End Using
            g.DrawLine(SystemPens.ControlDark, rc.Right - 1, rc.Top, rc.Right - 1, rc.Bottom - 1)
            g.DrawLine(SystemPens.ControlDark, rc.Left, rc.Bottom - 1, rc.Right - 1, rc.Bottom - 1)
            Dim testoRc As Rectangle = Rectangle.FromLTRB(rc.Left + 3, rc.Top, rc.Right - If(col = mColFreccia, 14, 3), rc.Bottom)
            TextRenderer.DrawText(g, mCols(col).Caption, Font, testoRc, SystemColors.ControlText,
                                  TextFormatFlags.VerticalCenter Or TextFormatFlags.SingleLine Or TextFormatFlags.EndEllipsis Or TextFormatFlags.NoPrefix)
            If col = mColFreccia Then
                Dim cx As Integer = rc.Right - 9, cy As Integer = rc.Top + rc.Height \ 2
                Dim punte() As Point = If(mOrdineFreccia = SortFlags.Descending,
                    {New Point(cx - 4, cy - 2), New Point(cx + 4, cy - 2), New Point(cx, cy + 3)},
                    {New Point(cx - 4, cy + 2), New Point(cx + 4, cy + 2), New Point(cx, cy - 3)})
                g.FillPolygon(SystemBrushes.ControlDarkDark, punte)
            End If
        End Sub

        Private Sub DisegnaCella(g As Graphics, row As Integer, col As Integer, rc As Rectangle)
            Dim colonna As Column = mCols(col)
            Dim riga As Row = mRows(row)
            Dim stile As CellStyle = If(riga.GetCellStyle(col), If(riga.Style, If(colonna.StileProprio, mStyles.Normal)))
            Dim selezionata As Boolean = IsRowSelected(row)
            Dim fondo As Color = stile.BackColor, inchiostro As Color = SystemColors.WindowText
            If selezionata Then
                ' Selected cells take fixed colours chosen by VisualStyle rather than
                ' Styles.Highlight, which is what the library paints them with.
                fondo = If(VisualStyle = VisualStyle.Office2010Blue, Color.FromArgb(196, 221, 252), SystemColors.Highlight)
                inchiostro = If(VisualStyle = VisualStyle.Office2010Blue, SystemColors.ControlText, SystemColors.HighlightText)
            End If
            Using b As New SolidBrush(fondo)
                g.FillRectangle(b, rc)
            End Using
            Dim v As Object = GetCellValue(row, col)
            Dim immagine As Image = Nothing
            If colonna.ImageMap IsNot Nothing AndAlso v IsNot Nothing AndAlso colonna.ImageMap.Contains(v) Then immagine = TryCast(colonna.ImageMap(v), Image)
            Dim interno As Rectangle = Rectangle.Inflate(rc, -2, 0)
            If immagine IsNot Nothing Then
                Dim lato As Integer = Math.Min(immagine.Height, rc.Height - 2)
                Dim larg As Integer = If(immagine.Height = 0, 0, immagine.Width * lato \ immagine.Height)
                Dim x As Integer = If(colonna.ImageAlign = ImageAlignEnum.CenterCenter AndAlso Not colonna.ImageAndText, rc.Left + (rc.Width - larg) \ 2, interno.Left)
                g.DrawImage(immagine, New Rectangle(x, rc.Top + (rc.Height - lato) \ 2, larg, lato))
                interno = Rectangle.FromLTRB(x + larg + 2, interno.Top, interno.Right, interno.Bottom)
            End If
            If TypeOf v Is Boolean AndAlso colonna.DataMap Is Nothing Then
                ControlPaint.DrawCheckBox(g, RettangoloCheck(rc), If(CBool(v), ButtonState.Checked, ButtonState.Normal) Or ButtonState.Flat)
            ElseIf immagine Is Nothing OrElse colonna.ImageAndText Then
                Dim allinea As TextFormatFlags = TextFormatFlags.Left
                If v IsNot Nothing AndAlso Not TypeOf v Is [Enum] AndAlso Type.GetTypeCode(v.GetType) >= TypeCode.SByte AndAlso Type.GetTypeCode(v.GetType) <= TypeCode.Decimal AndAlso
                    (colonna.DataMap Is Nothing OrElse Not colonna.DataMap.Contains(v)) Then allinea = TextFormatFlags.Right
                TextRenderer.DrawText(g, TestoCella(colonna, v), Font, interno, inchiostro,
                                      allinea Or TextFormatFlags.VerticalCenter Or TextFormatFlags.SingleLine Or TextFormatFlags.EndEllipsis Or TextFormatFlags.NoPrefix)
            End If
            Using p As New Pen(mStyles.Normal.Border.Color)
                g.DrawLine(p, rc.Right - 1, rc.Top, rc.Right - 1, rc.Bottom - 1)
                g.DrawLine(p, rc.Left, rc.Bottom - 1, rc.Right - 1, rc.Bottom - 1)
            End Using
            If Focused AndAlso FocusRect <> FocusRectEnum.None AndAlso row = mRow AndAlso col = mCol Then
                g.DrawRectangle(SystemPens.WindowFrame, rc.Left, rc.Top, rc.Width - 2, rc.Height - 2)
            End If
        End Sub
#End Region

#Region "Modifica"
        Private Function PuoModificare(row As Integer, col As Integer) As Boolean
            If row < mRows.Fixed OrElse row >= mRows.Count OrElse col < 0 OrElse col >= mCols.Count Then Return False
            If Not mAllowEditing OrElse Not mCols(col).AllowEditing OrElse Not mCols(col).Visible Then Return False
            Dim p As PropertyDescriptor = Proprieta(col)
            Return mDataSource Is Nothing OrElse p Is Nothing OrElse Not p.IsReadOnly
        End Function

        ''' <summary>Opens the editor on the cell (a Boolean cell is toggled at once); testo is a typed first character.</summary>
        Private Sub IniziaModifica(row As Integer, col As Integer, Optional testo As String = Nothing)
            If mEditor IsNot Nothing OrElse Not PuoModificare(row, col) Then Return
            Dim colonna As Column = mCols(col)
            Dim v As Object = GetCellValue(row, col)
            If TypeOf v Is Boolean AndAlso colonna.DataMap Is Nothing Then
                ScriviCella(row, col, Not CBool(v))
                Return
            End If
            MostraCella(row, col)
            Dim rc As Rectangle = RettangoloCella(row, col)
            If rc.IsEmpty Then Return
            Dim ed As Control
            If colonna.DataMap IsNot Nothing Then
                Dim cb As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Font = Font}
                For Each chiave As Object In colonna.DataMap.Keys.Cast(Of Object).OrderBy(Function(k) k)
                    cb.Items.Add(New VoceMappa With {.Chiave = chiave, .Testo = Convert.ToString(colonna.DataMap(chiave))})
                    If chiave.Equals(v) Then cb.SelectedIndex = cb.Items.Count - 1
                Next
                ed = cb
            Else
                Dim tb As New TextBox With {.BorderStyle = System.Windows.Forms.BorderStyle.None, .Font = Font}
                tb.Text = If(testo, TestoCella(colonna, v))
                ed = tb
            End If
            mEditor = ed
            mEditRow = row
            mEditCol = col
            mEditElemento = GetItem(row)
            RaiseEvent SetupEditor(Me, New RowColEventArgs(row, col))
            If TypeOf ed Is TextBox Then
                ed.Bounds = New Rectangle(rc.Left + 2, rc.Top + Math.Max(0, (rc.Height - ed.Height) \ 2), rc.Width - 4, ed.Height)
            Else
                ed.Bounds = rc
            End If
            AddHandler ed.KeyDown, AddressOf Editor_KeyDown
            AddHandler ed.Leave, AddressOf Editor_Leave
            Controls.Add(ed)
            ed.Focus()
            Dim t As TextBox = TryCast(ed, TextBox)
            If t IsNot Nothing Then
                If testo Is Nothing Then t.SelectAll() Else t.SelectionStart = t.TextLength
            End If
        End Sub

        Private Sub Editor_KeyDown(sender As Object, e As KeyEventArgs)
            If e.KeyCode = Keys.Enter OrElse e.KeyCode = Keys.Escape Then
                e.SuppressKeyPress = True
                FineModifica(e.KeyCode = Keys.Enter)
            End If
        End Sub

        Private Sub Editor_Leave(sender As Object, e As EventArgs)
            FineModifica(True)
        End Sub

        ''' <summary>Closes the editor; salva writes its value back and raises AfterEdit.</summary>
        Private Sub FineModifica(salva As Boolean)
            Dim ed As Control = mEditor
            If ed Is Nothing Then Return
            mEditor = Nothing
            Dim valore As Object = ed.Text
            If TypeOf ed Is ComboBox Then
                Dim voce As VoceMappa = TryCast(DirectCast(ed, ComboBox).SelectedItem, VoceMappa)
                If voce Is Nothing Then salva = False Else valore = voce.Chiave
            End If
            RemoveHandler ed.KeyDown, AddressOf Editor_KeyDown
            RemoveHandler ed.Leave, AddressOf Editor_Leave
            Dim aveva As Boolean = ed.ContainsFocus
            Controls.Remove(ed)
            If IsHandleCreated Then BeginInvoke(New MethodInvoker(AddressOf ed.Dispose)) Else ed.Dispose()
            If aveva Then Focus()
            If salva Then ScriviCella(mEditRow, mEditCol, valore)
            Invalidate()
        End Sub

        Private Sub ScriviCella(row As Integer, col As Integer, valore As Object)
            Try
                ImpostaValore(row, col, valore)
            Catch ex As Exception
                MessageBox.Show(Me, If(ex.InnerException, ex).Message, Name, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return
            End Try
            Invalidate()
            RaiseEvent AfterEdit(Me, New RowColEventArgs(row, col))
        End Sub

        Private Class VoceMappa
            Public Chiave As Object
            Public Testo As String

            Public Overrides Function ToString() As String
                Return Testo
            End Function
        End Class
#End Region

#Region "Ordinamento"
        ''' <summary>A header click: BeforeSort (the handler may sort the list itself or cancel), the grid's
        ''' own sort where the bound list sorts (IBindingList.SupportsSorting), then AfterSort.</summary>
        Private Sub Ordina(col As Integer)
            Dim ordine As SortFlags = If(col = mColOrdinata AndAlso mOrdine = SortFlags.Ascending, SortFlags.Descending, SortFlags.Ascending)
            Dim a As New SortColEventArgs(col, ordine)
            RaiseEvent BeforeSort(Me, a)
            If a.Cancel Then Return
            mColOrdinata = col
            mOrdine = ordine
            Dim p As PropertyDescriptor = Proprieta(col)
            ' With no DataSource, or a list that cannot sort, the rows keep their order here and
            ' only BeforeSort and AfterSort fire. The library sorts unbound rows itself.
            If mListaEventi IsNot Nothing AndAlso mListaEventi.SupportsSorting AndAlso p IsNot Nothing Then
                mListaEventi.ApplySort(p, If(ordine = SortFlags.Descending, ListSortDirection.Descending, ListSortDirection.Ascending))
            End If
            Invalidate()
            RaiseEvent AfterSort(Me, New SortColEventArgs(col, ordine))
        End Sub
#End Region

#Region "Mouse e tastiera"
        Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
            FineModifica(True)
            If Not Focused Then Focus()
            Dim ht As HitTestInfo = HitTest(e.X, e.Y)
            mMouseRow = ht.Row
            Dim a As New BeforeMouseDownEventArgs(e.Button, e.X, e.Y)
            RaiseEvent BeforeMouseDown(Me, a)
            If Not a.Cancel AndAlso e.Button = MouseButtons.Left Then
                Dim bordoCol As Integer = If(ht.Row = 0, BordoColonnaA(e.X), -1)
                If bordoCol >= 0 Then
                    mColRidim = bordoCol
                    mXRidim = e.X
                    mLarghezzaRidim = mCols(bordoCol).Width
                    Capture = True
                    RaiseEvent BeforeResizeColumn(Me, New RowColEventArgs(-1, bordoCol))
                ElseIf ht.Type = HitTestTypeEnum.ColumnHeader AndAlso e.Clicks = 1 AndAlso AllowSorting <> AllowSortingEnum.None Then
                    Ordina(ht.Column)
                ElseIf ht.Type = HitTestTypeEnum.Cell Then
                    VaiA(ht.Row, ht.Column, (ModifierKeys And Keys.Shift) <> 0, (ModifierKeys And Keys.Control) <> 0)
                    mTrascina = True
                    If TypeOf GetCellValue(ht.Row, ht.Column) Is Boolean AndAlso RettangoloCheck(RettangoloCella(ht.Row, ht.Column)).Contains(e.Location) Then
                        IniziaModifica(ht.Row, ht.Column)
                    End If
                End If
            End If
            If e.Clicks = 2 Then
                Dim d As New BeforeMouseDownEventArgs(e.Button, e.X, e.Y)
                RaiseEvent BeforeDoubleClick(Me, d)
                ht = HitTest(e.X, e.Y)
                If Not d.Cancel AndAlso e.Button = MouseButtons.Left AndAlso ht.Type = HitTestTypeEnum.Cell AndAlso
                    Not TypeOf GetCellValue(ht.Row, ht.Column) Is Boolean Then
                    IniziaModifica(ht.Row, ht.Column)
                End If
            End If
            MyBase.OnMouseDown(e)
        End Sub

        Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
            Dim ht As HitTestInfo = HitTest(e.X, e.Y)
            mMouseRow = ht.Row
            If mColRidim >= 0 Then
                mCols(mColRidim).Width = Math.Max(4, mLarghezzaRidim + e.X - mXRidim)
            ElseIf mTrascina AndAlso e.Button = MouseButtons.Left AndAlso SelectionMode <> SelectionModeEnum.ListBox Then
                Dim r As Integer = RigaA(Math.Max(e.Y, mArea.Top + mRows(0).HeightDisplay))
                If r < 0 Then r = mRows.Count - 1
                If r >= mRows.Fixed AndAlso r <> mRowSel Then Seleziona(mRow, mCol, r, mColSel, False)
            Else
                Cursor = If(ht.Row = 0 AndAlso BordoColonnaA(e.X) >= 0, Cursors.VSplit, Cursors.Default)
            End If
            MyBase.OnMouseMove(e)
        End Sub

        Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
            mTrascina = False
            If mColRidim >= 0 Then
                Dim c As Integer = mColRidim
                mColRidim = -1
                Capture = False
                RaiseEvent AfterResizeColumn(Me, New RowColEventArgs(-1, c))
            End If
            MyBase.OnMouseUp(e)
        End Sub

        Protected Overrides Sub OnMouseWheel(e As MouseEventArgs)
            FineModifica(True)
            mScrollY -= Math.Sign(e.Delta) * 3 * mRows.DefaultSize
            LayoutChanged()
            MyBase.OnMouseWheel(e)
        End Sub

        Protected Overrides Sub OnDragOver(e As DragEventArgs)
            mMouseRow = HitTest(PointToClient(New Point(e.X, e.Y)).X, PointToClient(New Point(e.X, e.Y)).Y).Row
            MyBase.OnDragOver(e)
        End Sub

        Protected Overrides Sub OnDragDrop(e As DragEventArgs)
            mMouseRow = HitTest(PointToClient(New Point(e.X, e.Y)).X, PointToClient(New Point(e.X, e.Y)).Y).Row
            MyBase.OnDragDrop(e)
        End Sub

        Protected Overrides Function IsInputKey(keyData As Keys) As Boolean
            Select Case keyData And Keys.KeyCode
                Case Keys.Up, Keys.Down, Keys.Left, Keys.Right, Keys.PageUp, Keys.PageDown, Keys.Home, Keys.End, Keys.Enter, Keys.F2
                    Return True
                Case Keys.Tab
                    Return KeyActionTab <> KeyActionEnum.None AndAlso (keyData And (Keys.Control Or Keys.Alt)) = 0
            End Select
            Return MyBase.IsInputKey(keyData)
        End Function

        ''' <summary>Character keys go to the cell (OnKeyPress), not to the form's mnemonics; Alt+key still does.</summary>
        Protected Overrides Function IsInputChar(charCode As Char) As Boolean
            Return (Not Char.IsControl(charCode) AndAlso (ModifierKeys And Keys.Alt) = 0) OrElse MyBase.IsInputChar(charCode)
        End Function

        Private Function ColonnaVicina(col As Integer, passo As Integer) As Integer
            Dim c As Integer = col + passo
            While c >= 0 AndAlso c < mCols.Count
                If mCols(c).Visible Then Return c
                c += passo
            End While
            Return -1
        End Function

        Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
            MyBase.OnKeyDown(e)
            If e.Handled OrElse mRows.Count = mRows.Fixed Then Return
            Dim da As Integer = If(e.Shift, mRowSel, mRow)
            Dim pagina As Integer = Math.Max(1, (mArea.Height - mRows(0).HeightDisplay) \ Math.Max(1, mRows.DefaultSize) - 1)
            Dim r As Integer = -1, c As Integer = mCol
            Select Case e.KeyCode
                Case Keys.Up : r = da - 1
                Case Keys.Down : r = da + 1
                Case Keys.PageUp : r = da - pagina
                Case Keys.PageDown : r = da + pagina
                Case Keys.Home : r = mRows.Fixed
                Case Keys.End : r = mRows.Count - 1
                Case Keys.Left, Keys.Right
                    c = ColonnaVicina(mCol, If(e.KeyCode = Keys.Left, -1, 1))
                    If c >= 0 Then Col = c
                Case Keys.Tab
                    c = ColonnaVicina(mCol, If(e.Shift, -1, 1))
                    If c >= 0 Then
                        Col = c
                    ElseIf Parent IsNot Nothing Then
                        Parent.SelectNextControl(Me, Not e.Shift, True, True, True)
                    End If
                Case Keys.F2 : IniziaModifica(mRow, mCol)
                Case Keys.Enter
                    If KeyActionEnter = KeyActionEnum.MoveDown Then r = mRow + 1
                Case Else
                    Return
            End Select
            If r >= 0 Then VaiA(Math.Max(mRows.Fixed, Math.Min(r, mRows.Count - 1)), Math.Max(0, mCol), e.Shift, False)
            e.Handled = True
        End Sub

        Protected Overrides Sub OnKeyPress(e As KeyPressEventArgs)
            MyBase.OnKeyPress(e)
            If Not e.Handled AndAlso Not Char.IsControl(e.KeyChar) Then
                IniziaModifica(mRow, mCol, e.KeyChar.ToString)
                e.Handled = True
            End If
        End Sub
#End Region

        Protected Overrides Sub OnSizeChanged(e As EventArgs)
            MyBase.OnSizeChanged(e)
            LayoutChanged()
        End Sub

        Protected Overrides Sub OnGotFocus(e As EventArgs)
            MyBase.OnGotFocus(e)
            Invalidate()
        End Sub

        Protected Overrides Sub OnLostFocus(e As EventArgs)
            MyBase.OnLostFocus(e)
            Invalidate()
        End Sub

    End Class

End Namespace
