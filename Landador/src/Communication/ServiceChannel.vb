' Per-session WCF endpoint for clients that control the Windows service: each client session gets
' its own instance. Connect captures the session's callback and context channels and adds the
' instance to a shared list; Disconnect or the channel's Closed event removes it. The settings and
' start/stop calls change the process-wide LandadorApplication and answer through the callback.
' Connect must run first, because the other operations read mContextChannel.SessionId or
' mCallback.
Imports System.ServiceModel
Imports Landador.Extensions
Imports Landador.Risorse

Namespace Communication
<ServiceBehavior(InstanceContextMode:=InstanceContextMode.PerSession)>
Public Class ServiceChannel
  Implements IServiceChannel

  ''' <summary>
  ''' Set in Connect and cleared on disconnect; SetSettings, GetSettings and RefreshApplication send
  ''' through it, so they need a prior Connect on this session.
  ''' </summary>
  Private mCallback As IServiceChannelCallback = Nothing

  ''' <summary>
  ''' Declared WithEvents, so assigning it in Connect attaches the channel-event handlers below, and
  ''' setting it to Nothing detaches them.
  ''' </summary>
  Private WithEvents mContextChannel As IContextChannel
  ''' <summary>
  ''' Shared by all session instances; Add and Remove lock on the list itself.
  ''' LandadorService.OnStop polls its Count to wait for clients to leave.
  ''' </summary>
  Private Shared ReadOnly msServiceChannels As New List(Of ServiceChannel)

#Region "Property"
  Private ReadOnly Property LandadorApplication() As LandadorApplication
    Get
      Return modMain.LandadorApplication
    End Get
  End Property
  Private ReadOnly Property Logger() As Landador.McLog.Log
    Get
      Return modMain.LandadorApplication.Logger
    End Get
  End Property

  Public Shared ReadOnly Property ServiceChannels As List(Of ServiceChannel)
    Get
      Return msServiceChannels
    End Get
  End Property

  Public ReadOnly Property Callback As IServiceChannelCallback
    Get
      Return Me.mCallback
    End Get
  End Property

  Public ReadOnly Property ContextChannel As IContextChannel
    Get
      Return Me.mContextChannel
    End Get
  End Property

#End Region

#Region "Costruttore e distruttore"
  Public Sub New()
  End Sub
#End Region

#Region "Connect, Disconnect e FinishChannel"
  Public Sub Connect() Implements IServiceChannel.Connect
    LandadorApplication.ServiceLogger.WriteInfo(TestiCommon.ConnectInit, True)
    ' The callback channel can only be fetched from OperationContext while an operation is
    ' running, so it is captured here for later calls.
    Me.mCallback = OperationContext.Current.GetCallbackChannel(Of IServiceChannelCallback)
    Me.mContextChannel = OperationContext.Current.Channel
    SyncLock msServiceChannels
      Landador.Communication.ServiceChannel.ServiceChannels.Add(Me)
    End SyncLock
    LandadorApplication.ServiceLogger.WriteInfo(TestiCommon.ConnectEnd.FormatWith(Me.mContextChannel.SessionId), True)
  End Sub

  Public Sub Disconnect() Implements IServiceChannel.Disconnect
    privateDisconnect()
  End Sub

#End Region

#Region "Servizio Set/Get Settings Service"
  Public Sub SetSettings(ByVal serviceSetting As ServiceSettings) Implements IServiceChannel.SetSettings
    ' The SessionId read needs a prior Connect.
    LandadorApplication.ServiceLogger.WriteInfo(TestiCommon.SetSettings.FormatWith(Me.mContextChannel.SessionId), True)
    With serviceSetting
      LandadorApplication.ServiceLogger.Impostazioni = .SettingsServiceLog
      LandadorApplication.ServiceSetting.StartAppOnStart = .StartAppOnStart
      LandadorApplication.ServiceSetting.StartChannelOnStart = .StartChannelOnStart
      LandadorApplication.ServiceSetting.ExitWithNoClient = .ExitWithNoClient
      ' The project file is only replaced while the application is stopped; the configuration is
      ' then reloaded and the variable tags rebuilt from it.
      If Not LandadorApplication.ApplicationIsStarted Then
        LandadorApplication.ServiceSetting.ProjectFile = .ProjectFile
        LandadorApplication.LeggiFileConfigurazione()
        LandadorApplication.UpdateVariableTags()
      End If
      LandadorApplication.ServiceSetting.Language = .Language
      LandadorApplication.ImpostaCultura(.Language)
    End With
    ' Saves first and then echoes the stored settings, so the client sees the values that were
    ' kept, including a ProjectFile left unchanged because the application was running.
    LandadorApplication.SaveServiceSetting()
    Me.mCallback.SendSettings(LandadorApplication.ServiceSetting)
  End Sub

  Public Sub GetSettings() Implements IServiceChannel.GetSettings
    Me.mCallback.SendSettings(LandadorApplication.ServiceSetting)
  End Sub

#End Region

#Region "Servizio Start/Stop Application"
  Public Sub StartApplication() Implements IServiceChannel.StartApplication
    With LandadorApplication
      If Not .ApplicationIsStarted Then
        .ServiceLogger.WriteInfo(TestiCommon.StartApplication.FormatWith(Me.mContextChannel.SessionId), True)
        .ApplicationIsStarted = True
      End If
    End With
  End Sub

  Public Sub StopApplication() Implements IServiceChannel.StopApplication
    With LandadorApplication
      If .ApplicationIsStarted Then
        .ServiceLogger.WriteInfo(TestiCommon.StopApplication.FormatWith(Me.mContextChannel.SessionId), True)
        .ApplicationIsStarted = False
      End If
    End With
  End Sub

  Public Sub RefreshApplication() Implements IServiceChannel.RefreshApplication
    Dim impLog As McLog.ImpostazioniLog = Nothing
    ' With no application logger, the client receives Nothing as the log settings.
    If Logger IsNot Nothing Then
      impLog = Logger.Impostazioni
    End If
    Me.mCallback.ApplicationStatusChange(LandadorApplication.ApplicationIsStarted, impLog)
  End Sub


#End Region

#Region "Servizio Get/Set App Settings"
  Public Sub SetAppSettings(ByVal impLog As Landador.McLog.ImpostazioniLog) Implements IServiceChannel.SetAppSettings
    LandadorApplication.ServiceLogger.WriteInfo(TestiCommon.SetAppSettings.FormatWith(Me.mContextChannel.SessionId), True)
    Logger.Impostazioni = impLog
    LandadorApplication.SaveApplicationSetting()
  End Sub

#End Region

#Region "Evento ContextChannel"
  Private Sub privateDisconnect()
    ' The session id is logged before the field is cleared, because clearing it makes SessionId
    ' unreachable.
    LandadorApplication.ServiceLogger.WriteInfo(TestiCommon.Disconnect.FormatWith(Me.mContextChannel.SessionId), True)
    ' Clearing the WithEvents field detaches the Closed handler. After an explicit Disconnect, a
    ' later channel close therefore does not run this cleanup a second time.
    Me.mContextChannel = Nothing
    SyncLock msServiceChannels
      Landador.Communication.ServiceChannel.ServiceChannels.Remove(Me)
    End SyncLock
    Me.mCallback = Nothing
  End Sub
  ''' <summary>
  ''' Handles sessions that end without calling Disconnect.
  ''' </summary>
  Private Sub mContextChannel_Closed(sender As Object, e As EventArgs) Handles mContextChannel.Closed
    LandadorApplication.ServiceLogger.WriteTrace("Context Channel Closed.", True)
    privateDisconnect()
  End Sub
  Private Sub mContextChannel_Faulted(sender As Object, e As EventArgs) Handles mContextChannel.Faulted
    ' Only logs; removal from the list waits for the Closed event.
    LandadorApplication.ServiceLogger.WriteTrace("Context Channel Faulted.", True)
  End Sub
  Private Sub mContextChannel_Opening(sender As Object, e As EventArgs) Handles mContextChannel.Opening
    LandadorApplication.ServiceLogger.WriteTrace("Context Channel Opening.", True)

  End Sub
  Private Sub mContextChannel_Closing(sender As Object, e As EventArgs) Handles mContextChannel.Closing
    LandadorApplication.ServiceLogger.WriteTrace("Context Channel Closing.", True)
  End Sub
  Private Sub mContextChannel_Opened(sender As Object, e As EventArgs) Handles mContextChannel.Opened
    LandadorApplication.ServiceLogger.WriteTrace("Context Channel Opened.", True)
  End Sub
#End Region


End Class
End Namespace
