' Keeps a project's connections as a list and wires each one to it. Add and Insert set the
' connection's Parent to this list and then call its AddTags. Remove tears a connection down in a
' fixed order: first its devices, then its own tags, and only after that its Parent link.
Namespace Driver

    Public Class Connessioni
        Inherits List(Of Connessione)

        Private ReadOnly mProject As Project
        Public Sub New(project As Project)
            mProject = project
        End Sub

        Public Overloads Sub Add(item As Connessione)
            MyBase.Add(item)
            item.Parent = Me
            item.AddTags()
        End Sub

        Public Overloads Sub Insert(index As Integer, item As Connessione)
            MyBase.Insert(index, item)
            item.Parent = Me
            item.AddTags()
        End Sub

        Public Overloads Sub Remove(item As Connessione)
            ' A connection that is not in the list is ignored, so removing it twice does nothing.
            If Me.Contains(item) Then
                'per ogni dispositivo vado a rimuovere tutte le variabili in modo da
                'rimuovere i tag relativi alle variabili
                For c As Integer = item.Dispositivi.Count - 1 To 0 Step -1
                    ' The loop walks backwards because each removal shrinks the device list, and
                    ' so the index c always stays valid.
                    item.Dispositivi.Remove(item.Dispositivi(c))
                Next

                item.RemoveTags()

                MyBase.Remove(item)
                ' Parent is cleared only after RemoveTags and the base removal, so both of them
                ' still run while the connection is linked to this list.
                item.Parent = Nothing
            End If
        End Sub

        Public Overloads Sub RemoveAll()
            ' The loop goes from the end because each Remove shortens the list; a forward index
            ' would skip every second connection.
            For c As Integer = Me.Count - 1 To 0 Step -1
                Me.Remove(Me(c))
            Next
        End Sub

#Region "Proprieta"

        Public ReadOnly Property Project() As Project
            Get
                Return mProject
            End Get
        End Property

#End Region

    End Class

End Namespace
