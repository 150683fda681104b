' Abstract link layer over a physical channel. The constructor registers the subclass's
' DataReceived as the channel's data callback, so incoming bytes reach the subclass first.
' Subclasses implement Send for raw bytes, and the string overloads encode to ASCII and delegate
' to it. OnDataReceived and OnError pass results and errors to optional callbacks set by the
' owner.
Imports Landador.DriverIO
Namespace Driver
    Friend MustInherit Class DataLink : Implements IDisposable
        Protected mDataReceivedCallback As DataEventHandler = Nothing ' Chiamata di Receive
        Protected mErrorCallback As MsgEventHandler = Nothing ' chiamata per gestire errori
        Protected mChannelPh As ChannelPh
        ''' <summary>
        ''' Registered with the channel by the constructor, so every data event from the channel
        ''' arrives here before anything reaches DataReceivedCallback.
        ''' </summary>
        Protected MustOverride Sub DataReceived(ByVal sender As Object, ByVal e As Landador.DriverIO.DataEventArgs)

#Region " New e Dispose "
        Public Sub New(ByVal channelPh As ChannelPh)
            ' The channel must not be Nothing, because its callback is set on the next line.
            mChannelPh = channelPh
            mChannelPh.DataReceivedCallback = AddressOf DataReceived
        End Sub
        Public Property DataReceivedCallback() As DataEventHandler
            Get
                Return mDataReceivedCallback
            End Get
            Set(ByVal value As DataEventHandler)
                mDataReceivedCallback = value
            End Set
        End Property
        Public Property ErrorCallback() As MsgEventHandler
            Get
                Return mErrorCallback
            End Get
            Set(ByVal value As MsgEventHandler)
                mErrorCallback = value
            End Set
        End Property
        Public ReadOnly Property ChannelPh() As ChannelPh
            Get
                Return mChannelPh
            End Get
        End Property
        ''' <summary>
        ''' The owner's callback receives this link as sender; when no callback is set, the data is
        ''' dropped without error.
        ''' </summary>
        Protected Sub OnDataReceived(ByVal bytes() As Byte)
            If mDataReceivedCallback IsNot Nothing Then
                mDataReceivedCallback(Me, New DataEventArgs(bytes))
            End If
        End Sub
        ''' <summary>
        ''' Errors go only to ErrorCallback; when it is Nothing the message is discarded.
        ''' </summary>
        Protected Sub OnError(ByVal strError As String)
            If mErrorCallback IsNot Nothing Then
                mErrorCallback(Me, New MsgEventArgs(strError))
            End If
        End Sub
#End Region

        Public MustOverride Function Send(ByVal bytes() As Byte) As Boolean
        Public Function Send(ByVal str As String) As Boolean
            ' Characters outside ASCII are replaced by the encoder's fallback character, a
            ' question mark, before sending.
            Return Send(System.Text.Encoding.ASCII.GetBytes(str))
        End Function
        Public Sub SendAndReceive(ByVal bytes() As Byte)
            ' Receive is requested only when the subclass reports a successful send; a failed send
            ' leaves the channel idle.
            If Send(bytes) Then
                Receive()
            End If
        End Sub
        Public Sub SendAndReceive(ByVal str As String)
            SendAndReceive(System.Text.Encoding.ASCII.GetBytes(str))
        End Sub
        Public Sub Receive()
            mChannelPh.Receive()
        End Sub
#Region "  IDisposable Support "

        Private disposedValue As Boolean ' Per rilevare chiamate ridondanti

        ' IDisposable
        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            ' References are cleared only on an explicit Dispose, and a repeated call does
            ' nothing. Only the channel reference is dropped here; the channel object is left as
            ' it is.
            If Not Me.disposedValue Then
                If disposing Then
                    mDataReceivedCallback = Nothing
                    mErrorCallback = Nothing
                    mChannelPh = Nothing
                End If

            End If
            Me.disposedValue = True
        End Sub


        ' Questo codice è aggiunto da Visual Basic per implementare in modo corretto il modello Disposable.
        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
        End Sub


#End Region

    End Class
End Namespace
