' Window bounds, state, splitter positions and grid column widths of a mapping form, kept as plain
' properties for serialization; the two column-width lists are read-only and are filled in place.
Namespace Mapping
Public Class MappingSetting
  Public Property Left As Integer
  Public Property Top As Integer
  Public Property Width As Integer
  Public Property Height As Integer
  Public Property State As FormWindowState = FormWindowState.Normal
  Public Property SplitPosition As Integer
  Public Property LeftSplitPosition As Integer = -1
  Public Property RightSplitPosition As Integer = -1
  Public ReadOnly Property LeftGrdColumnsWidth As New List(Of Integer)
  Public ReadOnly Property RightGrdColumnsWidth As New List(Of Integer)

End Class
End Namespace
