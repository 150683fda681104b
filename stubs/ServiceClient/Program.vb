' Stand-in for the client program that steers the Landador service (not shipped with the
' program): it connects to the service's channel at the address given on its command line, calls
' the operations named there in order and prints every callback it gets.
'
'   mono ServiceClient.exe net.tcp://127.0.0.1:8523/Landador/ServiceChannel Connect GetSettings
'        Language=ITALIAN SetSettings=/path/project.mosX StartApplication RefreshApplication StopApplication
'        SetAppSettings Disconnect
Imports System.ServiceModel
Imports System.Threading
Imports Landador
Imports Landador.Communication
Imports Landador.McLog

Module Program

    Private Class Callback
        Implements IServiceChannelCallback

        Public Settings As ServiceSettings
        Public LogSettings As ImpostazioniLog

        Public Sub ShutdownRequest() Implements IServiceChannelCallback.ShutdownRequest
            Console.WriteLine("callback ShutdownRequest")
        End Sub

        Public Sub ApplicationStatusChange(isStarted As Boolean, impLog As ImpostazioniLog) Implements IServiceChannelCallback.ApplicationStatusChange
            LogSettings = impLog
            Console.WriteLine("callback ApplicationStatusChange isStarted=" & isStarted)
        End Sub

        Public Sub SendSettings(serviceSetting As ServiceSettings) Implements IServiceChannelCallback.SendSettings
            Settings = serviceSetting
            Console.WriteLine("callback SendSettings ProjectFile=" & serviceSetting.ProjectFile &
                              " StartAppOnStart=" & serviceSetting.StartAppOnStart &
                              " StartChannelOnStart=" & serviceSetting.StartChannelOnStart &
                              " Language=" & serviceSetting.Language.ToString())
        End Sub

        Public Sub SendLog(str As String, tipo As TipoLog) Implements IServiceChannelCallback.SendLog
            Console.WriteLine("callback SendLog " & tipo.ToString() & " " & str)
        End Sub
    End Class

    Function Main(args As String()) As Integer
        If args.Length < 2 Then
            Console.WriteLine("usage: ServiceClient <net.tcp address> <operation>[=argument] ...")
            Return 2
        End If
        Dim cb As New Callback()
        Dim factory As New DuplexChannelFactory(Of Communication.IServiceChannel)(New InstanceContext(cb), New NetTcpBinding(SecurityMode.None), args(0))
        Dim channel As Communication.IServiceChannel = factory.CreateChannel()
        For Each op As String In args.Skip(1)
            Dim nome As String = op.Split("="c)(0)
            Dim argomento As String = If(op.Contains("="), op.Substring(op.IndexOf("="c) + 1), String.Empty)
            Console.WriteLine("call " & op)
            Select Case nome
                Case "Connect" : channel.Connect()
                Case "GetSettings" : channel.GetSettings()
                Case "SetSettings"
                    Dim s As ServiceSettings = If(cb.Settings, New ServiceSettings())
                    s.ProjectFile = argomento
                    channel.SetSettings(s)
                Case "Language"
                    If cb.Settings Is Nothing Then cb.Settings = New ServiceSettings()
                    cb.Settings.Language = CType([Enum].Parse(GetType(Languages), argomento, True), Languages)
                Case "StartApplication" : channel.StartApplication()
                Case "StopApplication" : channel.StopApplication()
                Case "RefreshApplication" : channel.RefreshApplication()
                Case "SetAppSettings" : channel.SetAppSettings(If(cb.LogSettings, New ImpostazioniLog()))
                Case "Disconnect" : channel.Disconnect()
                Case Else
                    Console.WriteLine("unknown operation " & nome)
                    Return 2
            End Select
            ' One-way calls answer through callbacks: give them time to arrive.
            Thread.Sleep(1500)
        Next
        CType(channel, ICommunicationObject).Abort()
        Return 0
    End Function

End Module
