' Stand-in for the rows and columns of the ComponentOne WinForms grid (C1.Win.C1FlexGrid), a commercial
' library that can't be had here; written from Landador's calls. Row 0 is the fixed header row, so
' the data rows are 1-based; column 0 is the first data column.

Namespace C1.Win.C1FlexGrid

    Public Class RowCol
        Friend ReadOnly mGrid As C1FlexGrid

        Friend Sub New(grid As C1FlexGrid)
            mGrid = grid
        End Sub

        Public Property UserData As Object
    End Class

    Public Class Row
        Inherits RowCol

        Private mAltezza As Integer = -1
        Private mStile As CellStyle
        Private mStiliCelle As Dictionary(Of Integer, CellStyle)
        ''' <summary>The cell values of an unbound grid, by column.</summary>
        Friend ReadOnly Valori As New Dictionary(Of Integer, Object)
        ''' <summary>The row's own mark in ListBox mode.</summary>
        Friend Marcata As Boolean

        Friend Sub New(grid As C1FlexGrid, index As Integer)
            MyBase.New(grid)
            Me.Index = index
        End Sub

        Public ReadOnly Property Index As Integer

        ''' <summary>The bound item shown by the row (Nothing for the header and in an unbound grid).</summary>
        Public ReadOnly Property DataSource As Object
            Get
                Return mGrid.GetItem(Index)
            End Get
        End Property

        Public Property Selected As Boolean
            Get
                Return mGrid.IsRowSelected(Index)
            End Get
            Set(value As Boolean)
                mGrid.SetRowSelected(Index, value)
            End Set
        End Property

        Public Property HeightDisplay As Integer
            Get
                If mAltezza < 0 Then Return mGrid.Rows.DefaultSize
                Return mAltezza
            End Get
            Set(value As Integer)
                mAltezza = value
                mGrid.LayoutChanged()
            End Set
        End Property

        Public Property Style As CellStyle
            Get
                Return mStile
            End Get
            Set(value As CellStyle)
                mStile = value
                mGrid.Invalidate()
            End Set
        End Property

        Friend Function GetCellStyle(col As Integer) As CellStyle
            Dim s As CellStyle = Nothing
            If mStiliCelle IsNot Nothing Then mStiliCelle.TryGetValue(col, s)
            Return s
        End Function

        Friend Sub SetCellStyle(col As Integer, style As CellStyle)
            If mStiliCelle Is Nothing Then mStiliCelle = New Dictionary(Of Integer, CellStyle)
            mStiliCelle(col) = style
        End Sub
    End Class

    Public Class RowCollection
        Implements IEnumerable(Of Row)

        Private ReadOnly mGrid As C1FlexGrid
        Private ReadOnly mRighe As New List(Of Row)
        Private mDefaultSize As Integer = 18

        Friend Sub New(grid As C1FlexGrid)
            mGrid = grid
            mRighe.Add(New Row(grid, 0))
        End Sub

        ''' <summary>The header rows: always 1.</summary>
        Public ReadOnly Property Fixed As Integer
            Get
                Return 1
            End Get
        End Property

        ''' <summary>Header included. A bound grid takes its count from the data and ignores a set.</summary>
        Public Property Count As Integer
            Get
                Return mRighe.Count
            End Get
            Set(value As Integer)
                If mGrid.DataSource Is Nothing Then ImpostaNumero(value)
            End Set
        End Property

        Friend Sub ImpostaNumero(value As Integer)
            value = Math.Max(value, Fixed)
            If value < mRighe.Count Then mRighe.RemoveRange(value, mRighe.Count - value)
            While mRighe.Count < value
                mRighe.Add(New Row(mGrid, mRighe.Count))
            End While
            mGrid.RowsChanged()
        End Sub

        Public Property DefaultSize As Integer
            Get
                Return mDefaultSize
            End Get
            Set(value As Integer)
                mDefaultSize = value
                mGrid.LayoutChanged()
            End Set
        End Property

        Default Public ReadOnly Property Item(index As Integer) As Row
            Get
                Return mRighe(index)
            End Get
        End Property

        ''' <summary>The selected data rows, top to bottom.</summary>
        Public ReadOnly Property Selected As List(Of Row)
            Get
                Return mRighe.Where(Function(r) r.Index >= Fixed AndAlso r.Selected).ToList()
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator(Of Row) Implements IEnumerable(Of Row).GetEnumerator
            Return mRighe.GetEnumerator()
        End Function

        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return mRighe.GetEnumerator()
        End Function
    End Class

    Public Class Column
        Inherits RowCol

        Private mWidth As Integer
        Private mCaption As String
        Private mName As String
        Private mFormat As String
        Private mVisible As Boolean = True
        Private mStyle As CellStyle
        Private mDataMap As IDictionary
        Private mImageMap As IDictionary
        Private mImageAndText As Boolean = True
        Private mImageAlign As ImageAlignEnum

        Friend Sub New(grid As C1FlexGrid, name As String, caption As String, width As Integer)
            MyBase.New(grid)
            mName = name
            mCaption = caption
            mWidth = width
        End Sub

        Public Property Width As Integer
            Get
                If mWidth <= 0 Then Return 80
                Return mWidth
            End Get
            Set(value As Integer)
                mWidth = value
                mGrid.LayoutChanged()
            End Set
        End Property

        ''' <summary>The header text (row 0 of the column).</summary>
        Public Property Caption As String
            Get
                Return mCaption
            End Get
            Set(value As String)
                mCaption = value
                mGrid.Invalidate()
            End Set
        End Property

        ''' <summary>In a bound grid, the property of the items that the column shows.</summary>
        Public Property Name As String
            Get
                Return mName
            End Get
            Set(value As String)
                mName = value
                mGrid.Invalidate()
            End Set
        End Property

        ''' <summary>The format of IFormattable values, e.g. "X4"; editing reads "X" formats as hex.</summary>
        Public Property Format As String
            Get
                Return mFormat
            End Get
            Set(value As String)
                mFormat = value
                mGrid.Invalidate()
            End Set
        End Property

        Public Property Visible As Boolean
            Get
                Return mVisible
            End Get
            Set(value As Boolean)
                mVisible = value
                mGrid.LayoutChanged()
            End Set
        End Property

        Public Property AllowEditing As Boolean = True

        ''' <summary>The column's style, made on first use from the Normal style.</summary>
        Public ReadOnly Property Style As CellStyle
            Get
                If mStyle Is Nothing Then mStyle = mGrid.Styles.Add(Nothing, mGrid.Styles.Normal)
                Return mStyle
            End Get
        End Property

        Friend ReadOnly Property StileProprio As CellStyle
            Get
                Return mStyle
            End Get
        End Property

        ''' <summary>Value to text: a value found as a key shows the entry; editing offers the entries.</summary>
        Public Property DataMap As IDictionary
            Get
                Return mDataMap
            End Get
            Set(value As IDictionary)
                mDataMap = value
                mGrid.Invalidate()
            End Set
        End Property

        ''' <summary>Value to Image shown in the cell.</summary>
        Public Property ImageMap As IDictionary
            Get
                Return mImageMap
            End Get
            Set(value As IDictionary)
                mImageMap = value
                mGrid.Invalidate()
            End Set
        End Property

        ''' <summary>False shows only the image where the value has one.</summary>
        Public Property ImageAndText As Boolean
            Get
                Return mImageAndText
            End Get
            Set(value As Boolean)
                mImageAndText = value
                mGrid.Invalidate()
            End Set
        End Property

        Public Property ImageAlign As ImageAlignEnum
            Get
                Return mImageAlign
            End Get
            Set(value As ImageAlignEnum)
                mImageAlign = value
                mGrid.Invalidate()
            End Set
        End Property
    End Class

    Public Class ColumnCollection
        Private ReadOnly mColonne As New List(Of Column)

        Public ReadOnly Property Count As Integer
            Get
                Return mColonne.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(index As Integer) As Column
            Get
                Return mColonne(index)
            End Get
        End Property

        ''' <summary>The column with that Name (case ignored).</summary>
        Default Public ReadOnly Property Item(name As String) As Column
            Get
                Dim c As Column = mColonne.FirstOrDefault(Function(x) String.Equals(x.Name, name, StringComparison.OrdinalIgnoreCase))
                If c Is Nothing Then Throw New ArgumentException("No grid column is named '" & name & "' (see ColumnInfo).", NameOf(name))
                Return c
            End Get
        End Property

        Friend Sub Clear()
            mColonne.Clear()
        End Sub

        Friend Sub Add(col As Column)
            mColonne.Add(col)
        End Sub
    End Class

End Namespace
