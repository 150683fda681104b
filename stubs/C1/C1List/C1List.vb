' Stand-in for the ComponentOne WinForms list (C1.Win.C1List.C1List), a commercial library that can't be
' had here: a multi-column, multi-select list of a bound list, written from Landador's calls
' (frmCommands), drawn by the grid stand-in it hosts. PropBag holds its columns in the grid's ColumnInfo
' format ("Name,Caption,Width[,Flags[,Format[,DataField]]]" split by ";"); Name is the column's key for
' Columns(name) and its DataField unless a sixth field names another.

Imports System.Drawing.Printing
Imports Griglia = C1.Win.C1FlexGrid

Namespace C1.Win.C1List

    ''' <summary>How clicks select: 4 (CheckBox) toggles each clicked row.</summary>
    Public Enum SelectionModeEnum
        None = 0
        One = 1
        MultiSimple = 2
        MultiExtended = 3
        CheckBox = 4
    End Enum

    Public Enum VisualStyle
        Classic = 0
        Office2010Blue = 5
    End Enum

    Public Class C1List
        Inherits Control
        Implements ISupportInitialize

        Private ReadOnly mGrid As New Griglia.C1FlexGrid With {
            .Dock = DockStyle.Fill, .AllowEditing = False, .AllowSorting = Griglia.AllowSortingEnum.None,
            .SelectionMode = Griglia.SelectionModeEnum.ListBox, .ScrollBars = ScrollBars.Vertical}
        Private ReadOnly mColonne As New List(Of ListColumn)
        Private mPropBag As String
        Private mSelectionMode As SelectionModeEnum = SelectionModeEnum.MultiExtended
        Private mVisualStyle As VisualStyle

        Public Sub New()
            Controls.Add(mGrid)
            AddHandler mGrid.SelChange, Sub() RaiseEvent SelectionChanged(Me, EventArgs.Empty)
        End Sub

        Public Event SelectionChanged As EventHandler
        ''' <summary>Cancellable; the rows have a fixed height, so the list never raises it.</summary>
        Public Event RowResize As CancelEventHandler

#Region "Proprietà tenute"
        ''' <summary>
        ''' These are only stored: none of them reaches the hosted grid, so, unlike the real list,
        ''' setting AllowColMove lets no column be dragged and CaptionHeight or ColumnFooterHeight
        ''' shows no caption or footer.
        ''' </summary>
        Public Property AddItemSeparator As Char
        Public Property AllowColMove As Boolean
        Public Property AllowColSelect As Boolean
        Public Property ShowHeaderCheckBox As Boolean
        Public Property CaptionHeight As Integer
        Public Property ColumnFooterHeight As Integer
        Public Property MatchEntryTimeout As Long
        Public ReadOnly Property Images As New List(Of Image)
        Public ReadOnly Property PreviewInfo As New ListPreviewInfo
        Public ReadOnly Property PrintInfo As New ListPrintInfo
#End Region

#Region "Proprietà della griglia"
        Public Property DataSource As Object
            Get
                Return mGrid.DataSource
            End Get
            Set(value As Object)
                mGrid.DataSource = value
            End Set
        End Property

        Public Property PropBag As String
            Get
                Return mPropBag
            End Get
            Set(value As String)
                mPropBag = value
                mGrid.ColumnInfo = value
                mColonne.Clear()
                Dim voci() As String = If(value, String.Empty).Split(";"c).Where(Function(v) v.Trim.Length > 0).ToArray()
                For i As Integer = 0 To mGrid.Cols.Count - 1
                    mColonne.Add(New ListColumn(mGrid.Cols(i).Name, mGrid.Cols(i)))
                    ' A sixth field is the column's DataField when it differs from its name.
                    Dim p() As String = voci(i).Split(","c)
                    If p.Length > 5 AndAlso p(5).Trim.Length > 0 Then mColonne(i).DataField = p(5).Trim
                Next
            End Set
        End Property

        Public Property SelectionMode As SelectionModeEnum
            Get
                Return mSelectionMode
            End Get
            Set(value As SelectionModeEnum)
                mSelectionMode = value
                ' None and One leave the grid in the same ListBox selection as MultiExtended,
                ' because only CheckBox and MultiSimple change anything here; the real list allows
                ' no selection with None and a single item with One.
                mGrid.ClickAlterna = (value = SelectionModeEnum.CheckBox OrElse value = SelectionModeEnum.MultiSimple)
            End Set
        End Property

        Public Property VisualStyle As VisualStyle
            Get
                Return mVisualStyle
            End Get
            Set(value As VisualStyle)
                mVisualStyle = value
                mGrid.VisualStyle = If(value = VisualStyle.Office2010Blue, Griglia.VisualStyle.Office2010Blue, Griglia.VisualStyle.Classic)
            End Set
        End Property

        Public Property AllowSort As Boolean
            Get
                Return mGrid.AllowSorting <> Griglia.AllowSortingEnum.None
            End Get
            Set(value As Boolean)
                mGrid.AllowSorting = If(value, Griglia.AllowSortingEnum.SingleColumn, Griglia.AllowSortingEnum.None)
            End Set
        End Property

        Public Property ExtendRightColumn As Boolean
            Get
                Return mGrid.ExtendLastCol
            End Get
            Set(value As Boolean)
                mGrid.ExtendLastCol = value
            End Set
        End Property

        ''' <summary>
        ''' Fixed3D (and any other value but None) is drawn as FixedSingle and read back as
        ''' FixedSingle, whereas the real list gives back the value that was set.
        ''' </summary>
        Public Property BorderStyle As BorderStyle
            Get
                Return If(mGrid.BorderStyle = Griglia.Util.BaseControls.BorderStyleEnum.None, BorderStyle.None, BorderStyle.FixedSingle)
            End Get
            Set(value As BorderStyle)
                mGrid.BorderStyle = If(value = BorderStyle.None, Griglia.Util.BaseControls.BorderStyleEnum.None, Griglia.Util.BaseControls.BorderStyleEnum.FixedSingle)
            End Set
        End Property

        Public Property ColumnCaptionHeight As Integer
            Get
                Return mGrid.Rows(0).HeightDisplay
            End Get
            Set(value As Integer)
                mGrid.Rows(0).HeightDisplay = value
            End Set
        End Property

        Public Property ItemHeight As Integer
            Get
                Return mGrid.Rows.DefaultSize
            End Get
            Set(value As Integer)
                mGrid.Rows.DefaultSize = value
            End Set
        End Property

        ''' <summary>The colour below the rows (Empty: the window colour).</summary>
        Public Property DeadAreaBackColor As Color
            Get
                Return mGrid.Styles.EmptyArea.BackColor
            End Get
            Set(value As Color)
                mGrid.Styles.EmptyArea.BackColor = If(value.IsEmpty, SystemColors.Window, value)
            End Set
        End Property

        Public Property RowSubDividerColor As Color
            Get
                Return mGrid.Styles.Normal.Border.Color
            End Get
            Set(value As Color)
                mGrid.Styles.Normal.Border.Color = value
            End Set
        End Property
#End Region

#Region "Righe, colonne, selezione"
        Public ReadOnly Property Columns(index As Integer) As ListColumn
            Get
                Return mColonne(index)
            End Get
        End Property

        ''' <summary>By the column's PropBag name, whatever its DataField is now.</summary>
        Public ReadOnly Property Columns(name As String) As ListColumn
            Get
                Dim c As ListColumn = mColonne.FirstOrDefault(Function(x) String.Equals(x.Chiave, name, StringComparison.OrdinalIgnoreCase))
                If c Is Nothing Then Throw New ArgumentException("No list column is named '" & name & "' (see PropBag).", NameOf(name))
                Return c
            End Get
        End Property

        ''' <summary>The indexes (0-based) of the selected items, in list order.</summary>
        Public ReadOnly Property SelectedIndices As List(Of Integer)
            Get
                Return mGrid.Rows.Selected.Select(Function(r) r.Index - mGrid.Rows.Fixed).ToList()
            End Get
        End Property

        Public Sub SetSelected(index As Integer, value As Boolean)
            mGrid.Rows(index + mGrid.Rows.Fixed).Selected = value
        End Sub

        Public ReadOnly Property ListCount As Integer
            Get
                Return mGrid.Rows.Count - mGrid.Rows.Fixed
            End Get
        End Property
#End Region

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            mGrid.BeginInit()
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            mGrid.EndInit()
        End Sub

    End Class

    ''' <summary>A list column: its header, the item property it shows and the number format.</summary>
    Public Class ListColumn
        Private ReadOnly mColonna As Griglia.Column

        Friend Sub New(chiave As String, colonna As Griglia.Column)
            Me.Chiave = chiave
            mColonna = colonna
        End Sub

        Friend ReadOnly Property Chiave As String

        Public Property Caption As String
            Get
                Return mColonna.Caption
            End Get
            Set(value As String)
                mColonna.Caption = value
            End Set
        End Property

        Public Property DataField As String
            Get
                Return mColonna.Name
            End Get
            Set(value As String)
                mColonna.Name = value
            End Set
        End Property

        Public Property NumberFormat As String
            Get
                Return mColonna.Format
            End Get
            Set(value As String)
                mColonna.Format = value
            End Set
        End Property
    End Class

    Public Class ListPreviewInfo
        Public Property Location As Point
        Public Property Size As Size
        Public Property ZoomFactor As Double
    End Class

    Public Class ListPrintInfo
        Public Property PageSettings As PageSettings
    End Class

End Namespace
