' Tree nodes that mirror driver connections and their devices in the main form's tree view. Each
' node keeps its driver object in a WithEvents field, so that object's events update the node: the
' status name becomes the node's image key, and connection nodes also refresh a network-usage
' tooltip. A device node finds its connection by casting its tree parent, so it must be added
' under a NodoConnessione. Disposing a node clears the field, which also detaches its event
' handlers.
Imports Landador.Risorse
Imports Landador.Extensions

Namespace Finestre

    Friend Class NodoConnessione
        Inherits TreeNode
        Implements IDisposable

        Public Sub New(conn As Driver.Connessione)
            mConn = conn
            ' Text and Name both take the connection name. Name is the key used for keyed lookups
            ' in the tree's node collections, so UpdateName must be called after a rename to keep
            ' both in step.
            MyBase.Text = conn.Name
            MyBase.Name = conn.Name
            ' Set in the constructor, so every connection shown in the tree gets the main form as
            ' its Target.
            mConn.Target = LandadorApplication.FormMain
        End Sub

        Private WithEvents mConn As Driver.Connessione
        Public ReadOnly Property Connessione As Driver.Connessione
            Get
                Return mConn
            End Get
        End Property

        Public Sub UpdateName()
            Me.Text = mConn.Name
            Me.Name = mConn.Name
        End Sub

        Private Sub mConn_StatusChanged(sender As Object, e As EventArgs) Handles mConn.StatusChanged
            Try
                Dim statusString = mConn.Status.ToString
                ' The enum value's name is used as the image key, so the tree view's ImageList
                ' needs one image keyed by each status name.
                Me.ImageKey = statusString
                Me.SelectedImageKey = statusString

                aggiornaTooltip()

            Catch ex As Exception
                ' Failures are logged here instead of being thrown back into the connection that
                ' raised StatusChanged.
                LandadorApplication.Logger.WriteException(ex.ToString, True)
            End Try
        End Sub

        Private Sub mConn_UtilizzoReteChanged(sender As Object, e As EventArgs) Handles mConn.UtilizzoReteChanged
            aggiornaTooltip()
        End Sub

        Private Sub aggiornaTooltip()
            ' Usage is shown only while connected and with a positive command time. For example,
            ' Connesso with TempoPerComando 40 formats UtilizzoRete and 40 into
            ' TestiCommon.UtilizzoRete. Any other state clears the tooltip.
            If mConn.Status = Driver.StatoEnum.Connesso AndAlso mConn.TempoPerComando > 0 Then
                Me.ToolTipText = TestiCommon.UtilizzoRete.FormatWith(mConn.UtilizzoRete, mConn.TempoPerComando)
            Else
                Me.ToolTipText = String.Empty
            End If
        End Sub

#Region "IDisposable Support"
        Private disposedValue As Boolean ' Per rilevare chiamate ridondanti

        Protected Overridable Sub Dispose(disposing As Boolean)
            If Not Me.disposedValue Then
                If disposing Then
                    ' Setting a WithEvents field to Nothing unhooks its Handles methods, so a
                    ' disposed node stops reacting to the connection's events.
                    mConn = Nothing
                End If

            End If
            ' The flag is set even when disposing is False, so any later call does nothing.
            Me.disposedValue = True
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Me.Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region

    End Class

    Friend Class NodoDispositivo
        Inherits TreeNode
        Implements IDisposable

        Public Sub New(disp As Driver.Dispositivo)
            mDisp = disp
            MyBase.Text = disp.Name
            MyBase.Name = disp.Name
            mDisp.Target = LandadorApplication.FormMain
        End Sub

        Private WithEvents mDisp As Driver.Dispositivo
        Public ReadOnly Property Dispositivo As Driver.Dispositivo
            Get
                Return mDisp
            End Get
        End Property

        Public ReadOnly Property Connessione As Driver.Connessione
            Get
                Return Me.NodoConnessione.Connessione
            End Get
        End Property
        Public ReadOnly Property NodoConnessione As NodoConnessione
            Get
                ' Throws InvalidCastException if the parent is not a NodoConnessione. With no
                ' parent it returns Nothing, and Connessione then fails on it.
                Return CType(Parent, NodoConnessione)
            End Get
        End Property

        Public Sub UpdateName()
            Me.Text = mDisp.Name
            Me.Name = mDisp.Name
        End Sub

        Private Sub mDisp_StatusChanged(sender As Object, e As EventArgs) Handles mDisp.StatusChanged
            ' Uses the same image-key scheme as the connection node but has no Try/Catch, so an
            ' exception here propagates to the device that raised the event.
            Dim statusString = mDisp.Status.ToString
            Me.ImageKey = statusString
            Me.SelectedImageKey = statusString
        End Sub

        Private Sub mDisp_VarChanged(sender As Object, e As EventArgs) Handles mDisp.VarChanged
            ' Passes the node itself to the main form on every VarChanged event.
            LandadorApplication.FormMain.VariablesUpdate(Me)
        End Sub

#Region "IDisposable Support"
        Private disposedValue As Boolean ' Per rilevare chiamate ridondanti

        Protected Overridable Sub Dispose(disposing As Boolean)
            If Not Me.disposedValue Then
                If disposing Then
                    ' Unhooks StatusChanged and VarChanged from the device.
                    mDisp = Nothing
                End If
            End If
            Me.disposedValue = True
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Me.Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region

    End Class

End Namespace
