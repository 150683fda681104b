' Stand-in for the styles, ranges and hit-test results of the ComponentOne WinForms grid
' (C1.Win.C1FlexGrid), a commercial library that can't be had here; written from Landador's calls.

Namespace C1.Win.C1FlexGrid

    ''' <summary>A cell look. A colour left unset is taken from the style it is based on.</summary>
    Public Class CellStyle
        Private ReadOnly mGrid As Control
        Private ReadOnly mBase As CellStyle
        Private mBackColor As Color

        Friend Sub New(grid As Control, basedOn As CellStyle, backColor As Color)
            mGrid = grid
            mBase = basedOn
            mBackColor = backColor
            Border = New CellBorder(grid)
        End Sub

        Public Property BackColor As Color
            Get
                If mBackColor.IsEmpty AndAlso mBase IsNot Nothing Then Return mBase.BackColor
                Return mBackColor
            End Get
            Set(value As Color)
                mBackColor = value
                mGrid.Invalidate()
            End Set
        End Property

        ''' <summary>The grid lines (of the Normal style).</summary>
        Public ReadOnly Property Border As CellBorder
    End Class

    Public Class CellBorder
        Private ReadOnly mGrid As Control
        Private mColor As Color = SystemColors.ControlLight

        Friend Sub New(grid As Control)
            mGrid = grid
        End Sub

        Public Property Color As Color
            Get
                Return mColor
            End Get
            Set(value As Color)
                mColor = value
                mGrid.Invalidate()
            End Set
        End Property
    End Class

    ''' <summary>Normal, EmptyArea and the named styles of StyleInfo and Add.</summary>
    Public Class CellStyleCollection
        Private ReadOnly mGrid As Control
        Private ReadOnly mStili As New Dictionary(Of String, CellStyle)(StringComparer.OrdinalIgnoreCase)

        Friend Sub New(grid As Control)
            mGrid = grid
            Normal = New CellStyle(grid, Nothing, SystemColors.Window)
            EmptyArea = New CellStyle(grid, Nothing, SystemColors.AppWorkspace)
            mStili.Add("Normal", Normal)
            mStili.Add("EmptyArea", EmptyArea)
        End Sub

        Public ReadOnly Property Normal As CellStyle
        Public ReadOnly Property EmptyArea As CellStyle

        ''' <summary>Nothing for a name no style has.</summary>
        Default Public ReadOnly Property Item(name As String) As CellStyle
            Get
                Dim s As CellStyle = Nothing
                mStili.TryGetValue(name, s)
                Return s
            End Get
        End Property

        Public Function Add(name As String, basedOn As CellStyle) As CellStyle
            Dim s As New CellStyle(mGrid, basedOn, Color.Empty)
            If name IsNot Nothing Then mStili(name) = s
            Return s
        End Function

        ' StyleInfo: "Name:BackColor" pairs split by ";", the colour a name or #RRGGBB (e.g. "Var:PaleGreen;PrimaRiga:#FFFFC0").
        Friend Sub Parse(info As String)
            If String.IsNullOrWhiteSpace(info) Then Return
            For Each voce As String In info.Split(";"c)
                Dim parti() As String = voce.Split(":"c)
                If parti.Length <> 2 OrElse parti(0).Trim.Length = 0 Then Continue For
                Dim s As CellStyle = Item(parti(0).Trim)
                If s Is Nothing Then s = Add(parti(0).Trim, Normal)
                s.BackColor = ColorTranslator.FromHtml(parti(1).Trim)
            Next
        End Sub
    End Class

    ''' <summary>A block of cells from (row1, col1) to (row2, col2), in either order.</summary>
    Public Structure CellRange
        Private ReadOnly mGrid As C1FlexGrid
        Private ReadOnly mRow1, mCol1, mRow2, mCol2 As Integer

        Friend Sub New(grid As C1FlexGrid, row1 As Integer, col1 As Integer, row2 As Integer, col2 As Integer)
            mGrid = grid
            mRow1 = row1
            mCol1 = col1
            mRow2 = row2
            mCol2 = col2
        End Sub

        Public ReadOnly Property TopRow As Integer
            Get
                Return Math.Min(mRow1, mRow2)
            End Get
        End Property

        Public ReadOnly Property BottomRow As Integer
            Get
                Return Math.Max(mRow1, mRow2)
            End Get
        End Property

        Friend ReadOnly Property Row1 As Integer
            Get
                Return mRow1
            End Get
        End Property

        Friend ReadOnly Property Row2 As Integer
            Get
                Return mRow2
            End Get
        End Property

        Friend ReadOnly Property Col1 As Integer
            Get
                Return mCol1
            End Get
        End Property

        Friend ReadOnly Property Col2 As Integer
            Get
                Return mCol2
            End Get
        End Property

        ''' <summary>False for Nothing and for a range that leaves the grid (e.g. no current row).</summary>
        Public ReadOnly Property IsValid As Boolean
            Get
                Return mGrid IsNot Nothing AndAlso Math.Min(mRow1, mRow2) >= 0 AndAlso Math.Min(mCol1, mCol2) >= 0 AndAlso
                    Math.Max(mRow1, mRow2) < mGrid.Rows.Count AndAlso Math.Max(mCol1, mCol2) < mGrid.Cols.Count
            End Get
        End Property

        Public Function ContainsRow(row As Integer) As Boolean
            Return IsValid AndAlso row >= TopRow AndAlso row <= BottomRow
        End Function

        ''' <summary>Gives every cell of the range its own style (Nothing clears it).</summary>
        Public Property Style As CellStyle
            Get
                If Not IsValid Then Return Nothing
                Return mGrid.Rows(TopRow).GetCellStyle(Math.Min(mCol1, mCol2))
            End Get
            Set(value As CellStyle)
                If Not IsValid Then Return
                For r As Integer = TopRow To BottomRow
                    For c As Integer = Math.Min(mCol1, mCol2) To Math.Max(mCol1, mCol2)
                        mGrid.Rows(r).SetCellStyle(c, value)
                    Next
                Next
                mGrid.Invalidate()
            End Set
        End Property
    End Structure

    Public Structure HitTestInfo
        Public ReadOnly Property Row As Integer
        Public ReadOnly Property Column As Integer
        Public ReadOnly Property Type As HitTestTypeEnum

        Friend Sub New(row As Integer, column As Integer, type As HitTestTypeEnum)
            Me.Row = row
            Me.Column = column
            Me.Type = type
        End Sub
    End Structure

    ''' <summary>The outline settings; the program's grids show no outline, so the style is only kept.</summary>
    Public Class GridTree
        Public Property Style As TreeStyleFlags
    End Class

End Namespace
