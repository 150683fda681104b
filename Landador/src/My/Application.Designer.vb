Namespace My
    
    Partial Friend Class MyApplication
    End Class

    Friend Class MyApp
        Inherits Global.Microsoft.VisualBasic.ApplicationServices.WindowsFormsApplicationBase
        
        Public Sub New()
            MyBase.New(Global.Microsoft.VisualBasic.ApplicationServices.AuthenticationMode.Windows)
            Me.IsSingleInstance = true
            Me.EnableVisualStyles = true
            Me.SaveMySettingsOnExit = false
            Me.ShutDownStyle = Global.Microsoft.VisualBasic.ApplicationServices.ShutdownMode.AfterMainFormCloses
        End Sub
        
        Protected Overrides Function OnInitialize(ByVal commandLineArgs As System.Collections.ObjectModel.ReadOnlyCollection(Of String)) As Boolean
            Return MyBase.OnInitialize(commandLineArgs)
        End Function
        
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.Landador.modMain.LandadorApplication.FormMain
        End Sub
        
        <Global.System.Diagnostics.DebuggerStepThroughAttribute()>  _
        Protected Overrides Sub OnCreateSplashScreen()
            Me.SplashScreen = Nothing
        End Sub

        Private Sub MyApp_Shutdown(sender As Object, e As System.EventArgs) Handles Me.Shutdown
            Global.Landador.modMain.LandadorApplication.Logger?.Dispose()
        End Sub

        Private Sub MyApp_Startup(sender As Object, e As Global.Microsoft.VisualBasic.ApplicationServices.StartupEventArgs) Handles Me.Startup
            Global.Landador.modMain.LandadorApplication.Init(True, True)
        End Sub

        Private Sub MyApp_UnhandledException(sender As Object, e As Global.Microsoft.VisualBasic.ApplicationServices.UnhandledExceptionEventArgs) Handles Me.UnhandledException
            Global.Landador.modMain.LandadorApplication.Logger?.WriteError(e.Exception.ToString(), True)
            MsgBox(e.Exception.ToString(), MsgBoxStyle.Critical, "Modnet to Modbus")
        End Sub

        Private Sub MyApp_NetworkAvailabilityChanged(sender As Object, e As Global.Microsoft.VisualBasic.Devices.NetworkAvailableEventArgs) Handles Me.NetworkAvailabilityChanged
        End Sub

        Private Sub MyApp_StartupNextInstance(sender As Object, e As Global.Microsoft.VisualBasic.ApplicationServices.StartupNextInstanceEventArgs) Handles Me.StartupNextInstance
        End Sub
    End Class
End Namespace
