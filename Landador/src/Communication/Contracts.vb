' Defines a duplex WCF contract that requires sessions: the client opens a session with Connect,
' which is two-way and initiating, and then sends one-way commands. Disconnect closes the session.
' The service answers only through IServiceChannelCallback, which carries settings, application
' status, log lines and shutdown requests.
Imports System.ServiceModel
Imports Landador.McLog

Namespace Communication
	<ServiceContract(Namespace:="http://Landador.Communication",
	  SessionMode:=SessionMode.Required, CallbackContract:=GetType(IServiceChannelCallback))>
	Public Interface IServiceChannel
		<OperationContract(IsOneWay:=False, IsInitiating:=True)>
		Sub Connect()
		<OperationContract(IsOneWay:=True, IsTerminating:=True)>
		Sub Disconnect()

		''' <summary>
		''' This call is one-way and cannot open a session, so Connect must come first. Its result
		''' can only come back through the callback, and SendSettings is the callback that carries
		''' ServiceSettings.
		''' </summary>
		<OperationContract(IsOneWay:=True, IsInitiating:=False)>
		Sub GetSettings()
		<OperationContract(IsOneWay:=True, IsTerminating:=False)>
		Sub SetSettings(ByVal serviceSetting As ServiceSettings)

		<OperationContract(IsOneWay:=True, IsTerminating:=False)>
		Sub StartApplication()
		<OperationContract(IsOneWay:=True, IsTerminating:=False)>
		Sub StopApplication()
		<OperationContract(IsOneWay:=True, IsTerminating:=False)>
		Sub RefreshApplication()

		<OperationContract(IsOneWay:=True, IsTerminating:=False)>
		Sub SetAppSettings(ByVal impLog As ImpostazioniLog)
	End Interface

	Public Interface IServiceChannelCallback
		<OperationContract(IsOneWay:=True)>
		Sub ShutdownRequest()
		<OperationContract(IsOneWay:=True)>
		Sub ApplicationStatusChange(ByVal isStarted As Boolean, impLog As ImpostazioniLog)
		<OperationContract(IsOneWay:=True)>
		Sub SendSettings(ByVal serviceSetting As ServiceSettings)
		<OperationContract(IsOneWay:=True)>
		Sub SendLog(ByVal str As String, ByVal tipo As TipoLog)
	End Interface
End Namespace
