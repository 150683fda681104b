' Tree node that shows one Connessione: its Text and Name come from the connection's name, and its
' icon keys come from the connection's Status and are refreshed each time the connection raises
' StatusChanged. The constructor gives the owning control to the connection as its Target, and
' Dispose clears that Target and releases the reference.
Imports Landador.Utils
Imports Landador.Database.Driver
Namespace Database.Finestre
Public Class NodoConnessione : Inherits TreeNode
    Implements IDisposable

    Private WithEvents mConn As Connessione
#Region " Constructor "
    Public Sub New(ByVal control As Control, ByVal conn As Connessione)
        MyBase.New()
        mConn = conn
        Text = conn.Name
        Name = conn.Name
        mConn.Target = control
        updateIcons()
    End Sub
#End Region

#Region " Properties "
    Public ReadOnly Property Connessione() As Connessione
        Get
            Return mConn
        End Get
    End Property
    ''' <summary>
    ''' The node reacts only to StatusChanged, so call this after the connection is renamed to keep
    ''' Text and Name in step.
    ''' </summary>
    Public Sub UpdateName()
        Text = mConn.Name
        Name = mConn.Name
    End Sub
#End Region

    Private Sub mConn_StatusChanged(ByVal sender As Object, ByVal e As EventArgs) Handles mConn.StatusChanged
        updateIcons()
    End Sub
    Private Sub updateIcons()
        ' The key is the enum member name of Status, so each status shows an icon only if the
        ' tree's ImageList holds an image under that name.
        Dim iconName As String = mConn.Status.ToString
        ImageKey = iconName
        SelectedImageKey = iconName
    End Sub

#Region " IDisposable Support "
    Private disposedValue As Boolean
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                mConn.Target = Nothing
                mConn = Nothing
            End If
        End If
        Me.disposedValue = True
    End Sub
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
End Namespace
