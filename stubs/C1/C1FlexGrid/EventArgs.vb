' Stand-in for the event arguments of the ComponentOne WinForms grid (C1.Win.C1FlexGrid), a commercial
' library that can't be had here; written from Landador's handlers.

Namespace C1.Win.C1FlexGrid

    ''' <summary>BeforeMouseDown and BeforeDoubleClick: Cancel skips the grid's own handling of the click.</summary>
    Public Class BeforeMouseDownEventArgs
        Inherits CancelEventArgs

        Public ReadOnly Property Button As MouseButtons
        Public ReadOnly Property X As Integer
        Public ReadOnly Property Y As Integer

        Public Sub New(button As MouseButtons, x As Integer, y As Integer)
            Me.Button = button
            Me.X = x
            Me.Y = y
        End Sub
    End Class

    Public Class RowColEventArgs
        Inherits CancelEventArgs

        Public ReadOnly Property Row As Integer
        Public ReadOnly Property Col As Integer

        Public Sub New(row As Integer, col As Integer)
            Me.Row = row
            Me.Col = col
        End Sub
    End Class

    ''' <summary>BeforeSort (Cancel leaves the rows as they are) and AfterSort.</summary>
    Public Class SortColEventArgs
        Inherits CancelEventArgs

        Public ReadOnly Property Col As Integer
        Public ReadOnly Property Order As SortFlags

        Public Sub New(col As Integer, order As SortFlags)
            Me.Col = col
            Me.Order = order
        End Sub
    End Class

    ''' <summary>The value of a column whose Name is no property of the bound items.</summary>
    Public Class UnboundValueEventArgs
        Inherits EventArgs

        Public ReadOnly Property Row As Integer
        Public ReadOnly Property Col As Integer
        Public Property Value As Object

        Public Sub New(row As Integer, col As Integer, value As Object)
            Me.Row = row
            Me.Col = col
            Me.Value = value
        End Sub
    End Class

End Namespace
