Imports System.Collections.Concurrent
Imports System.Net
Imports System.Net.Sockets
Imports System.ServiceModel
Imports Landador.Communication
Imports IServiceChannel = Landador.Communication.IServiceChannel
Imports Landador.McLog

''' <summary>Il canale del servizio ospitato nel processo di prova, su una porta libera di localhost.</summary>
Public Class CanaleFixture
    Implements IDisposable

    ''' <summary>
    ''' The address is built once per fixture and is shared through IClassFixture by every test in
    ''' ServiceTests.
    ''' </summary>
    Public ReadOnly Indirizzo As String
    ''' <summary>
    ''' This is captured as the object is built, before the constructor overwrites it, so that
    ''' Dispose can put it back.
    ''' </summary>
    Private ReadOnly mIndirizzoPrecedente As String = Applicazione.Pronta().ServiceSetting.ChannelAddress

    Public Sub New()
        ' Port 0 lets the OS pick a free port; the listener stops at once so the service can bind
        ' that port, though another process could take it in between.
        Dim l As New TcpListener(IPAddress.Loopback, 0)
        l.Start()
        Indirizzo = $"net.tcp://127.0.0.1:{CType(l.LocalEndpoint, IPEndPoint).Port}/Landador/ServiceChannel"
        l.Stop()
        ' The address must be set before StartServiceChannel so that the host listens on the
        ' chosen port.
        With Applicazione.Pronta()
            .ServiceSetting.ChannelAddress = Indirizzo
            .StartServiceChannel()
        End With
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        With Applicazione.Pronta()
            ' The channel stops before the address is restored and saved, so the persisted setting
            ' is the previous address, not the test port.
            .StopServiceChannel()
            .ServiceSetting.ChannelAddress = mIndirizzoPrecedente
            .SaveServiceSetting()
        End With
    End Sub
End Class

Public Class ServiceTests
    Implements IClassFixture(Of CanaleFixture), IDisposable

    ''' <summary>Il client: ogni callback va in coda come nome e argomenti.</summary>
    <CallbackBehavior(UseSynchronizationContext:=False)>
    Private Class Client
        Implements IServiceChannelCallback
        ''' <summary>
        ''' Each entry holds the callback name first and, for some callbacks, one argument second;
        ''' ApplicationStatusChange keeps only isStarted and SendLog only the text.
        ''' </summary>
        Public ReadOnly Callback As New BlockingCollection(Of Object())

        Public Sub ShutdownRequest() Implements IServiceChannelCallback.ShutdownRequest
            Callback.Add({"ShutdownRequest"})
        End Sub
        Public Sub ApplicationStatusChange(isStarted As Boolean, impLog As ImpostazioniLog) Implements IServiceChannelCallback.ApplicationStatusChange
            Callback.Add({"ApplicationStatusChange", isStarted})
        End Sub
        Public Sub SendSettings(serviceSetting As ServiceSettings) Implements IServiceChannelCallback.SendSettings
            Callback.Add({"SendSettings", serviceSetting})
        End Sub
        Public Sub SendLog(str As String, tipo As TipoLog) Implements IServiceChannelCallback.SendLog
            Callback.Add({"SendLog", str})
        End Sub

        ''' <summary>Il primo argomento del prossimo callback di quel nome.</summary>
        Public Function Attendi(nome As String) As Object
            Dim c As Object() = Nothing
            ' Each TryTake waits up to 10 seconds; entries with other names are discarded, and the
            ' first queued entry with the wanted name is returned, even if it was queued earlier.
            While Callback.TryTake(c, 10000)
                If CStr(c(0)) = nome Then Return If(c.Length > 1, c(1), Nothing)
            End While
            ' This is reached when 10 seconds pass without any callback arriving.
            Throw New TimeoutException(nome)
        End Function
    End Class

    ''' <summary>
    ''' xUnit builds a new ServiceTests for each test, so each test gets its own client and an empty
    ''' queue.
    ''' </summary>
    Private ReadOnly mClient As New Client()
    Private ReadOnly mCanale As IServiceChannel

    Public Sub New(fixture As CanaleFixture)
        ' The InstanceContext routes server callbacks to mClient's queue; the binding uses no
        ' transport security.
        mCanale = New DuplexChannelFactory(Of IServiceChannel)(New InstanceContext(mClient), New NetTcpBinding(SecurityMode.None), fixture.Indirizzo).CreateChannel()
        mCanale.Connect()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        mCanale.Disconnect()
        ' This polls every 20 ms for up to 5 seconds until the service has dropped the connection
        ' from ServiceChannels, so the next test starts with none.
        Dim limite = Now.AddSeconds(5)
        While ServiceChannel.ServiceChannels.Count > 0 AndAlso Now < limite
            Threading.Thread.Sleep(20)
        End While
        ' Sotto Mono Close non finisce: il canale del client si chiude con Abort.
        CType(mCanale, ICommunicationObject).Abort()
    End Sub

    <Fact>
    Public Sub GetSettings_RitornaConSendSettings()
        ' The settings come back through the SendSettings callback, not as a return value.
        mCanale.GetSettings()
        Dim s = CType(mClient.Attendi("SendSettings"), ServiceSettings)
        Assert.Equal(Applicazione.Pronta().ServiceSetting.ChannelAddress, s.ChannelAddress)
    End Sub

    <Fact>
    Public Sub SetSettingsDaFermo_CaricaIlProgetto_StartApplicationComunica()
        Dim ma = Applicazione.Pronta()
        Dim l As New TcpListener(IPAddress.Loopback, 0)
        l.Start()
        Dim porta = CType(l.LocalEndpoint, IPEndPoint).Port
        l.Stop()
        ' An in-process Modbus device starts as unit 1 on a second free port, and its holding
        ' register 100 holds 4321 for the driver to read.
        ModbusDevice.ModbusDevice.Start({"unit=1", $"tcp={porta}"})
        ModbusDevice.ModbusDevice.HoldingRegisters(100) = 4321
        Dim file = IO.Path.Combine(IO.Path.GetTempPath(), $"servizio-{porta}.mosX")
        Dim p As New Driver.Project()
        Dim c As New Driver.Connessione With {.Name = "Campo", .HostRemoto = "127.0.0.1", .PortaRemota = porta}
        p.Connessioni.Add(c)
        Dim d As New Driver.Dispositivo With {.Name = "Unita1", .Indirizzo = 1, .Attivo = True}
        c.Dispositivi.Add(d)
        ' The variable's address 101 is expected to read the value stored at index 100, as the
        ' assertion on 4321 below shows.
        d.Variabili.Add(New Driver.Variabile With {.Name = "HR101", .Tipo = 4, .Indirizzo = 101, .TipoDati = 2, .RefreshTime = 100, .Attivo = True})
        p.Save(file)
        Try
            ' Setting a project file while the application is stopped loads the project, which the
            ' Progetto check below confirms.
            mCanale.SetSettings(New ServiceSettings With {.ProjectFile = file, .ChannelAddress = ma.ServiceSetting.ChannelAddress})
            Assert.Equal(file, CType(mClient.Attendi("SendSettings"), ServiceSettings).ProjectFile)
            Assert.Equal("Campo", ma.Progetto.Connessioni(0).Name)

            mCanale.StartApplication()
            Assert.True(CBool(mClient.Attendi("ApplicationStatusChange")))
            Dim v = ma.Progetto.Connessioni(0).Dispositivi(0).Variabili(0)
            Dim limite = Now.AddSeconds(10)
            ' The driver reads in the background on its 100 ms refresh, so this polls every 50 ms
            ' for up to 10 seconds.
            While Not Equals(v.Value, CUShort(4321)) AndAlso Now < limite
                Threading.Thread.Sleep(50)
            End While
            Assert.Equal(CUShort(4321), v.Value)
            Assert.True(ma.DriverAvviato)

            mCanale.StopApplication()
            Assert.False(CBool(mClient.Attendi("ApplicationStatusChange")))
        Finally
            ' Clearing the started flag and the project file, then rereading the configuration,
            ' leaves later tests with no project loaded.
            ma.ApplicationIsStarted = False
            ma.ServiceSetting.ProjectFile = String.Empty
            ma.LeggiFileConfigurazione()
        End Try
    End Sub

    <Fact>
    Public Sub SetSettings_LaLinguaValeSuOgniThread()
        Dim indirizzo = Applicazione.Pronta().ServiceSetting.ChannelAddress
        For Each l In {(Languages.ITALIAN, "Comunicazione arrestata"), (Languages.ENGLISH, "Communication stopped")}
            ' The current address is passed back unchanged so that only the language differs
            ' between iterations.
            mCanale.SetSettings(New ServiceSettings With {.Language = l.Item1, .ChannelAddress = indirizzo})
            ' Waiting for SendSettings ensures the language is applied before this thread, not the
            ' service's, reads the shared text.
            mClient.Attendi("SendSettings")
            Assert.Equal(l.Item2, Risorse.TestiCommon.StopComunicazione)
        Next
    End Sub

    <Fact>
    Public Sub StopServiceChannel_ConClientCollegato_ShutdownRequestEFalse()
        ' With a client still connected, StopServiceChannel returns False and sends the client a
        ' ShutdownRequest.
        Assert.False(Applicazione.Pronta().StopServiceChannel())
        mClient.Attendi("ShutdownRequest")
    End Sub
End Class
