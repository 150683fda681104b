Namespace Driver
    ''' <summary>
    ''' Device list of one connection. Its Add, Insert and Remove shadow the List methods, so
    ''' Connessione and tags are set only through a Dispositivi reference.
    ''' </summary>
    Public Class Dispositivi
        Inherits List(Of Dispositivo)
        Private ReadOnly mConnessione As Connessione
        Public Sub New(conn As Connessione)
            mConnessione = conn
        End Sub

        Public Overloads Sub Add(item As Dispositivo)
            MyBase.Add(item)
            item.Connessione = mConnessione
            item.AddTags()
        End Sub

        Public Overloads Sub Insert(index As Integer, item As Dispositivo)
            MyBase.Insert(index, item)
            item.Connessione = mConnessione
            item.AddTags()
        End Sub

        Public Overloads Sub Remove(item As Dispositivo)
            If Me.Contains(item) Then
                'prima rimuovo le variabili legate al dispositivo (mi servibar per 
                ' gestire la rimozione ddei tag in caso di variabilli di tips "RTU" o "MCU")
                For c As Integer = item.Variabili.Count - 1 To 0 Step -1
                    ' Backwards so each removal leaves the indices still to visit valid; variables
                    ' go before the device's own tags.
                    item.Variabili.Remove(item.Variabili(c))
                Next

                item.RemoveTags()
                MyBase.Remove(item)
            End If
        End Sub

    End Class
End Namespace
