' Keeps a list of Variabile whose membership drives each item's Parent and OPC tag: adding or
' inserting sets the parent and registers the tag as NotConnected, while removing unregisters it
' and clears the parent.
Imports System.Xml.Serialization
Namespace Driver
Public Class Variabili
    Inherits List(Of Variabile)

    Private mParent As Object

    Public Sub New(parent As Object)
        mParent = parent
    End Sub

    ''' <summary>
    ''' These Overloads methods hide List's own, so calls made through a List(Of Variabile)
    ''' reference skip the parent and tag steps.
    ''' </summary>
    Public Overloads Sub Add(item As Variabile)
        MyBase.Add(item)
        item.Parent = mParent
        Landador.LandadorApplicationOpc.AddTag(item, Quality.NotConnected)
    End Sub

    Public Overloads Sub Insert(index As Integer, item As Variabile)
        MyBase.Insert(index, item)
        item.Parent = mParent
        Landador.LandadorApplicationOpc.AddTag(item, Quality.NotConnected)
    End Sub

    Public Overloads Sub Remove(item As Variabile)
        If Contains(item) Then
            Landador.LandadorApplicationOpc.RemoveTag(item, Quality.Good)
            item.Parent = Nothing
            MyBase.Remove(item)
        End If
    End Sub

    Public Overloads Sub RemoveAt(i As Integer)
        If (i >= 0) AndAlso i < Count Then
            Remove(Me(i))
        End If
    End Sub

    Public Overloads Sub Clear()
        ' Makes Count+1 passes; the last one finds the list empty, and RemoveAt ignores it.
        For i As Integer = 0 To Count
            RemoveAt(0)
        Next
    End Sub

End Class
End Namespace
