' Installer found by installation tools through RunInstaller(True). It registers one automatically
' started Windows service running under LocalSystem.
Imports System.ComponentModel
Imports System.Configuration.Install
Imports System.ServiceProcess

<RunInstaller(True)>
Public Class ProjectInstaller
  Inherits System.Configuration.Install.Installer

  Friend WithEvents LandadorServiceProcessInstaller As System.ServiceProcess.ServiceProcessInstaller
  Friend WithEvents LandadorServiceInstaller As System.ServiceProcess.ServiceInstaller

  Public Sub New()
    MyBase.New()

    Me.LandadorServiceProcessInstaller = New ServiceProcessInstaller()
    Me.LandadorServiceInstaller = New ServiceInstaller()
    With Me.LandadorServiceProcessInstaller
      ' With LocalSystem the username and password are not used, so both are cleared.
      .Account = ServiceAccount.LocalSystem
      .Password = Nothing
      .Username = Nothing
    End With
    With Me.LandadorServiceInstaller
      .Description = "Landador Modnet to Modbus Service"
      ' The display name reuses the description text.
      .DisplayName = .Description
      ' Must equal LandadorService.ServiceName.
      .ServiceName = "Modnet2ModbusService"
      .StartType = ServiceStartMode.Automatic
    End With
    ' Both installers are needed: the process installer sets the account and the service installer
    ' registers the service itself.
    Installers.AddRange({Me.LandadorServiceProcessInstaller, Me.LandadorServiceInstaller})
  End Sub

  <System.Diagnostics.DebuggerNonUserCode()>
  Protected Overrides Sub Dispose(ByVal disposing As Boolean)
    Try
    Finally
      MyBase.Dispose(disposing)
    End Try
  End Sub

End Class
