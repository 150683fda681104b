Imports System.ServiceProcess
Imports System.Configuration.Install

Module modMain
    Friend Test As Boolean

    Private ReadOnly mLandadorApplication As LandadorApplication = New LandadorApplication()
    Public ReadOnly Property LandadorApplication As LandadorApplication
        Get
            Return mLandadorApplication
        End Get
    End Property

    'returns True if must run as Scheduler, False if run as commandLine or GUI
    Private Function isProcessCommandLine() As Boolean
        Return False
    End Function

    <STAThread()> _
    Public Sub Main()
        ' Without an interactive session the process runs as the service and never starts the GUI.
        ' Mono always reports no interactive session: there only mono-service means a service.
        If Not Environment.UserInteractive AndAlso (Type.GetType("Mono.Runtime") Is Nothing OrElse Environment.GetCommandLineArgs()(0).EndsWith("mono-service.exe")) Then
            mLandadorApplication.InitService(True, True)
            Exit Sub
        End If
        ' This always returns False, so the GUI path is always taken.
        If isProcessCommandLine() Then
            Exit Sub
        End If

        ' run UserInterface Application
        Try
            Application.SetCompatibleTextRenderingDefault(False)
            Dim app As New My.MyApp()
            app.Run(System.Environment.GetCommandLineArgs())
        Catch ex As Exception
            ' Logger may still be Nothing here; logging is then skipped but the message box is
            ' still shown.
            LandadorApplication.Logger?.WriteException(ex.ToString(), True)
            System.Windows.Forms.MessageBox.Show(
                    ex.ToString(), "Modnet to Modbus",
                    System.Windows.Forms.MessageBoxButtons.OK,
                    System.Windows.Forms.MessageBoxIcon.Error)

        End Try

    End Sub

End Module
