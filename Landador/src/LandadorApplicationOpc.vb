Imports Landador.Driver

''' <summary>
''' Tabella dei tag pubblicati (il posto del server OPC): AddTag assegna l'Handle (> 0) che
''' Variabile e VarInternal controllano prima di UpdateTag; Count sono i punti usati.
''' </summary>
Friend Module LandadorApplicationOpc

    ''' <summary>
    ''' One published entry: the variable plus the quality and time set by its last AddTag or
    ''' UpdateTag.
    ''' </summary>
    Private Class Tag
        Public Item As IVariable
        Public Quality As Quality
        Public Timestamp As Date
    End Class

    ''' <summary>
    ''' Keyed by handle; every access takes a lock on this dictionary, so tags can be added,
    ''' updated, removed and counted from different threads.
    ''' </summary>
    Private ReadOnly mTags As New Dictionary(Of Integer, Tag)
    ''' <summary>
    ''' Last handle given out; handles start at 1 and only grow, so 0 can mean not published and a
    ''' removed handle is not handed out again.
    ''' </summary>
    Private mLastHandle As Integer

    Friend ReadOnly Property Count As Integer
        Get
            SyncLock mTags
                Return mTags.Count
            End SyncLock
        End Get
    End Property

    Friend Sub AddTag(ByVal item As IVariable, ByVal quality As Quality)
        SyncLock mTags
            ' An item that already has a positive handle keeps it, so adding it again replaces its
            ' entry instead of adding a second one; the first two new items get 1 and 2.
            Dim h As Integer = handle(item)
            If h <= 0 Then
                mLastHandle += 1
                h = mLastHandle
                setHandle(item, h)
            End If
            mTags(h) = New Tag With {.Item = item, .Quality = quality, .Timestamp = Date.Now}
        End SyncLock
    End Sub

    Friend Sub RemoveTag(ByVal item As IVariable, ByVal quality As Quality)
        SyncLock mTags
            ' The handle goes back to 0 only if an entry was actually removed.
            If mTags.Remove(handle(item)) Then setHandle(item, 0)
        End SyncLock
    End Sub

    Friend Sub UpdateTag(ByVal item As IVariable, ByVal quality As Quality)
        SyncLock mTags
            Dim t As Tag = Nothing
            ' Items without an entry (handle 0 or already removed) are ignored.
            If mTags.TryGetValue(handle(item), t) Then
                t.Quality = quality
                t.Timestamp = Date.Now
            End If
        End SyncLock
    End Sub

    Private Function handle(ByVal item As IVariable) As Integer
        ' Only Variabile and VarInternal are accepted; any other IVariable fails the DirectCast.
        If TypeOf item Is Variabile Then Return DirectCast(item, Variabile).Handle
        Return DirectCast(item, VarInternal).Handle
    End Function

    Private Sub setHandle(ByVal item As IVariable, ByVal value As Integer)
        If TypeOf item Is Variabile Then
            DirectCast(item, Variabile).Handle = value
        Else
            DirectCast(item, VarInternal).Handle = value
        End If
    End Sub

End Module
