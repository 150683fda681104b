' Tree node for one Dispositivo, expected as a child of a NodoConnessione, which supplies the
' owning connection. Its text follows the device name, and its icon key follows the device Status
' and is refreshed on each PropertyChanged. When the device raises VarChanged, the node passes
' itself to the owning control's VariablesUpdate, but only if that control implements
' IDatabaseMainForm. The constructor sets the device's Target to the control, and Dispose clears
' it again.
Imports Landador.Database.Driver
Namespace Database.Finestre
Public Class NodoDispositivo : Inherits TreeNode
    Implements IDisposable

    Private WithEvents mDisp As Dispositivo
    Private mForm As IDatabaseMainForm = Nothing

    Public Sub New(ByVal ctl As Windows.Forms.Control, ByVal disp As Dispositivo)
        MyBase.New()
        mDisp = disp
        Text = disp.Name
        Name = disp.Name
        mDisp.Target = ctl
        If TypeOf (ctl) Is IDatabaseMainForm Then mForm = DirectCast(ctl, IDatabaseMainForm)
        updateIcons()
    End Sub

    Public ReadOnly Property Dispositivo() As Dispositivo
        Get
            Return mDisp
        End Get
    End Property
    Public ReadOnly Property Connessione() As Connessione
        Get
            Return NodoConnessione.Connessione
        End Get
    End Property
    ''' <summary>
    ''' DirectCast throws if the parent is any other node type; a node with no parent yields
    ''' Nothing, so Connessione would then fail.
    ''' </summary>
    Public ReadOnly Property NodoConnessione() As NodoConnessione
        Get
            Return DirectCast(Parent, NodoConnessione)
        End Get
    End Property
    Public Sub UpdateName()
        Text = mDisp.Name
        Name = mDisp.Name
    End Sub

    Private Sub mDisp_PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Handles mDisp.PropertyChanged
        updateIcons()
    End Sub
    Private Sub updateIcons()
        Dim iconName As String = mDisp.Status.ToString
        ImageKey = iconName
        SelectedImageKey = iconName
    End Sub
    Private Sub mDisp_VarChanged(ByVal sender As Object, ByVal e As EventArgs) Handles mDisp.VarChanged
        If (mForm IsNot Nothing) Then mForm.VariablesUpdate(Me)
    End Sub

#Region " IDisposable Support "
    Private disposedValue As Boolean
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                mDisp.Target = Nothing
                mDisp = Nothing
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
