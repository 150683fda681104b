Namespace Database.Driver
''' <summary>
''' Devices of one connection, which Add and Insert record in each device's Connessione.
''' </summary>
Public Class Dispositivi
    Inherits List(Of Dispositivo)
    Private mConnessione As Connessione
    Public Sub New(ByVal conn As Connessione)
        mConnessione = conn
    End Sub

    Public Overloads Sub Add(ByVal item As Dispositivo)
        MyBase.Add(item)
        item.Connessione = mConnessione
    End Sub

    Public Overloads Sub Insert(ByVal index As Integer, ByVal item As Dispositivo)
        MyBase.Insert(index, item)
        item.Connessione = mConnessione
    End Sub

    Public Overloads Sub Remove(ByVal item As Dispositivo)
        ' A device not in this list is ignored.
        If Not Me.Contains(item) Then Exit Sub
        'prima occorre rimuovere tutte le variabili del dispositivo
        For n As Integer = item.Variabili.Count - 1 To 0 Step -1
            ' Removing from the last index down keeps the remaining indexes valid while variables
            ' drop out, and each variable goes through its list's own Remove.
            item.Variabili.Remove(item.Variabili(n))
        Next
        MyBase.Remove(item)
    End Sub
End Class
End Namespace
