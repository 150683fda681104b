Imports System.IO
Imports System.ServiceModel
Imports System.ServiceProcess
Imports Landador.Communication
Imports Landador.Extensions

''' <summary>
''' Parte di LandadorApplication usata quando il programma gira come servizio (senza finestra):
''' impostazioni e log del servizio, avvio e arresto dell'applicazione, canale WCF dei client.
''' </summary>
Partial Friend Class LandadorApplication

#Region "Variabili d'istanza del servizio"
    Private mServiceSetting As ServiceSettings
    Private mServiceLogger As McLog.Log
    Private mApplicationIsStarted As Boolean
    Private mServiceHost As ServiceHost
#End Region

    ''' <summary>
    ''' Inizializzazione del servizio, poi resta in ServiceBase.Run fino all'arresto.
    ''' </summary>
    Public Sub InitService(ByVal caricaConfigurazione As Boolean, ByVal avviaServizio As Boolean)
        PreparaServizio()
        ServiceBase.Run(New LandadorService(Me))
    End Sub

    ''' <summary>
    ''' Tutto quello che InitService crea prima di passare il controllo al gestore dei servizi.
    ''' </summary>
    Friend Sub PreparaServizio()
        mServiceSetting = ServiceSettings.RestoreOrEmpty(FileImpostazioniServizio)
        ' La lingua del servizio vale dalla prima riga di log.
        ImpostaCultura(mServiceSetting.Language)
        InitComune()
        mServiceLogger = New McLog.Log("LandadorService")
        If mServiceSetting.SettingsServiceLog IsNot Nothing Then mServiceLogger.Impostazioni = mServiceSetting.SettingsServiceLog
        mSetting = Settings.RestoreOrEmpty(FileImpostazioni)
        msLogger = New McLog.Log("Landador")
        If mSetting.SettingsLog IsNot Nothing Then msLogger.Impostazioni = mSetting.SettingsLog
        Language = mServiceSetting.Language
        SetHelpFile(Language)
        InitTags()
        Database.modMain.LandadorApplication = New DatabaseApplication(Me)
        LeggiFileConfigurazione()
    End Sub

#Region "Proprietà del servizio"
    Public ReadOnly Property ServiceSetting As ServiceSettings
        Get
            Return mServiceSetting
        End Get
    End Property

    Public ReadOnly Property ServiceLogger As McLog.Log
        Get
            Return mServiceLogger
        End Get
    End Property

    Public ReadOnly Property FileImpostazioniServizio As String
        Get
            Return Path.Combine(CartellaDati, "ImpostazioniServizio.xml")
        End Get
    End Property

    ''' <summary>
    ''' Equivale a Start/Stop della finestra: controllo licenza, DriverAvviato, connessione o
    ''' disconnessione del progetto; i client collegati ne sono avvisati.
    ''' </summary>
    Public Property ApplicationIsStarted As Boolean
        Get
            Return mApplicationIsStarted
        End Get
        Set(value As Boolean)
            If value = mApplicationIsStarted Then Exit Property
            If value Then
                msLogger.WriteInfo(Risorse.TestiCommon.strOPCServer2 & Configurazione.App.VersioneConRevisione, True)
                mLicense.LicenseControl(True)
                Try
                    DriverAvviato = True
                    mProgetto.ConnectAll(False)
                    mApplicationIsStarted = True
                Catch ex As Exception
                    DriverAvviato = False
                    msLogger.WriteException(ex.Message, True)
                End Try
            Else
                msLogger.WriteInfo(Risorse.TestiCommon.StopComunicazione, True)
                mLicense.LicenseControl(False)
                DriverAvviato = False
                mProgetto.DisconnectAll()
                mApplicationIsStarted = False
                msLogger.WriteInfo(Risorse.TestiCommon.strOPCServer4, True)
            End If
            For Each client As ServiceChannel In ServiceChannel.ServiceChannels.ToArray()
                Try
                    client.Callback?.ApplicationStatusChange(mApplicationIsStarted, msLogger.Impostazioni)
                Catch ex As Exception
                    mServiceLogger.WriteException(ex.Message, True)
                End Try
            Next
        End Set
    End Property
#End Region

#Region "Impostazioni e progetto"
    Public Sub SaveServiceSetting()
        mServiceSetting.SettingsServiceLog = mServiceLogger.Impostazioni
        mServiceSetting.Save(FileImpostazioniServizio)
    End Sub

    Public Sub SaveApplicationSetting()
        mSetting.SettingsLog = msLogger.Impostazioni
        mSetting.Save(FileImpostazioni)
    End Sub

    ''' <summary>
    ''' Carica il progetto indicato nelle impostazioni del servizio; senza file, o se la lettura
    ''' fallisce, resta un progetto vuoto.
    ''' </summary>
    Public Sub LeggiFileConfigurazione()
        mProgetto?.Dispose()
        mProgetto = New Driver.Project
        Dim file As String = mServiceSetting.ProjectFile
        If String.IsNullOrEmpty(file) Then Exit Sub
        Try
            mProgetto = Driver.Project.Restore(file)
            mProgetto.CheckMappings()
            mVariableProjectName.Value = file
            msLogger.WriteInfo(Risorse.TestiCommon.ProjectLoad.FormatWith(file), True)
        Catch ex As Exception
            msLogger.WriteException(ex.ToString(), True)
        End Try
    End Sub
#End Region

#Region "Canale dei client"
    ''' <summary>
    ''' Apre il canale WCF all'indirizzo delle impostazioni del servizio.
    ''' </summary>
    Public Sub StartServiceChannel()
        If mServiceHost IsNot Nothing Then Exit Sub
        Dim host As New ServiceHost(GetType(ServiceChannel))
        host.AddServiceEndpoint(GetType(Communication.IServiceChannel), New NetTcpBinding(SecurityMode.None), mServiceSetting.ChannelAddress)
        host.Open()
        mServiceHost = host
    End Sub

    ''' <summary>
    ''' Con client ancora collegati chiede loro di chiudere (ShutdownRequest) e ritorna False;
    ''' altrimenti chiude il canale e ritorna True.
    ''' </summary>
    Public Function StopServiceChannel() As Boolean
        If ServiceChannel.ServiceChannels.Count > 0 Then
            For Each client As ServiceChannel In ServiceChannel.ServiceChannels.ToArray()
                Try
                    client.Callback?.ShutdownRequest()
                Catch ex As Exception
                    mServiceLogger.WriteException(ex.Message, True)
                End Try
            Next
            Return False
        End If
        If mServiceHost IsNot Nothing Then
            mServiceHost.Close()
            mServiceHost = Nothing
        End If
        Return True
    End Function
#End Region

End Class
