' Windows service host for the application. OnStart hands the startup to a new thread so the
' Service Control Manager gets control back at once. OnStop stops the application, disposes the
' project and shuts the client channel. It retries while client sessions remain, then saves the
' service settings and disposes the service logger.
Imports System.ServiceProcess
Imports Landador.Extensions
Imports Landador.Risorse

Friend Class LandadorService
  Inherits ServiceBase

  Private ReadOnly mLandadorApplication As LandadorApplication

  Protected Overrides Sub OnStart(ByVal args As String())
    ' Add code here to start your service. This method should set things
    ' in motion so your service can do its work.
    Dim t As New Threading.Thread(AddressOf OnBackgroundStart)
    ' OnStart returns without waiting for startup to finish.
    t.Start(Nothing)
  End Sub
  'Do it async
  Protected Async Sub OnBackgroundStart(ByVal state As Object)
    Await Me.startService
  End Sub

  Protected Overrides Sub OnStop()
    mLandadorApplication.ApplicationIsStarted = False
    With (mLandadorApplication)
      .Progetto.Dispose
      ' If the first stop fails, the loop waits 50 ms and then runs up to 20 rounds of 120 ms,
      ' about 2.4 s in all. It retries only once ServiceChannel.ServiceChannels is empty and gives
      ' up silently after the last round.
      If Not .StopServiceChannel() Then
        System.Threading.Thread.Sleep(50)
        For i = 1 To 20
          If Landador.Communication.ServiceChannel.ServiceChannels.Count = 0 Then
            If .StopServiceChannel() Then
              Exit For
            End If
          End If
          .ServiceLogger.WriteInfo(TestiCommon.WaitingAppClosed2.FormatWith(i), True)
          Threading.Thread.Sleep(120)
        Next
      End If
      ' Runs whether or not the channel was stopped.
      .SaveServiceSetting()
      If .ServiceLogger IsNot Nothing Then
        With .ServiceLogger
          .WriteInfo(TestiCommon.ServiceStopped.FormatWith(Me.ServiceName), True)
          .Flush()
          .Dispose()
        End With
      End If
    End With
  End Sub
  Protected Overrides Sub OnContinue()
    MyBase.OnContinue()
  End Sub

  ''' <summary>
  ''' Called at system shutdown because CanShutdown is set in the constructor.
  ''' </summary>
  Protected Overrides Sub OnShutdown()
    MyBase.OnShutdown()
    With mLandadorApplication.ServiceLogger
      .WriteInfo(TestiCommon.ServiceStopped2.FormatWith(Me.ServiceName), True)
      .Dispose()
    End With
  End Sub
  Public Sub New(ByVal landadorApplication As LandadorApplication)
    Me.AutoLog = False
    Me.CanShutdown = True
    ' Must match the ServiceName given in ProjectInstaller, or the installed service will not map
    ' to this class.
    Me.ServiceName = "Modnet2ModbusService"
    mLandadorApplication = landadorApplication
  End Sub

  <System.Diagnostics.DebuggerNonUserCode()>
  Protected Overrides Sub Dispose(ByVal disposing As Boolean)
    Try
    Finally
      MyBase.Dispose(disposing)
    End Try
  End Sub

  Private Async Function startService() As Task
    mLandadorApplication.ServiceLogger.WriteInfo(TestiCommon.ServiceStarted.FormatWith(Me.ServiceName), True)
    With mLandadorApplication
      ' Each step is gated by its stored setting; with StartChannelOnStart False no client channel
      ' is opened here.
      If .ServiceSetting.StartChannelOnStart Then
        .StartServiceChannel()
      End If
      If .ServiceSetting.StartAppOnStart Then
        .ApplicationIsStarted = True
      End If
    End With
  End Function
End Class
