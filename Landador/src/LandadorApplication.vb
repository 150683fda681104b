Imports System.IO
Imports System.Globalization
Imports System.Threading

''' <summary>
''' Oggetto centrale dell'applicazione: configurazione, impostazioni, log, progetto e finestra
''' principale. Ne esiste una sola istanza (modMain); per questo Config, FormMain e Logger sono
''' Shared e restano raggiungibili anche dal nome del tipo.
''' </summary>
Partial Friend Class LandadorApplication

#Region "Variabili d'istanza"
    Private Shared msConfig As Risorse.Configuration
    Private Shared msFormMain As Finestre.frmMain
    Private Shared msLogger As McLog.Log

    Private mSetting As Settings
    Private mHTMLHelp As Configurazione.HTMLHelp
    Private mLicense As Reg.License
    Private mProgetto As Driver.Project
    Private mModificato As Boolean
    ''' <summary>
    ''' Parte da un valore che nessuna lingua ha, così il primo setLanguage della finestra applica
    ''' sempre la cultura salvata.
    ''' </summary>
    Private mLanguage As Languages = CType(-1, Languages)
    Private mVariableProjectName As Driver.VarInternal
    Private mVariableUsedTags As Driver.VarInternal
    Private mVariableLicenseTags As Driver.VarInternal
#End Region

#Region "Costruttore e inizializzazione"
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Inizializzazione dell'interfaccia grafica: gira nell'evento Startup, prima che venga
    ''' chiesta la finestra principale.
    ''' </summary>
    Public Sub Init(ByVal caricaConfigurazione As Boolean, ByVal creaFinestra As Boolean)
        mSetting = Settings.RestoreOrEmpty(FileImpostazioni)
        ' Tabelle di configurazione e finestra nascono già nella lingua salvata.
        ImpostaCultura(mSetting.Language)
        InitComune()
        msFormMain = New Finestre.frmMain(Me)
        msLogger = New McLog.Log("Landador")
        With msLogger
            .LogControl = msFormMain.LogControl
            If mSetting.SettingsLog IsNot Nothing Then .Impostazioni = mSetting.SettingsLog
            If mSetting.DateTimeFormat IsNot Nothing Then .DateTimeFormat = mSetting.DateTimeFormat.DateTimeMs
        End With
        mProgetto = New Driver.Project
        Database.modMain.LandadorApplication = New DatabaseApplication(Me)
    End Sub

    ''' <summary>
    ''' Parti comuni a finestra e servizio: tabelle di configurazione, guida e licenza.
    ''' </summary>
    Private Sub InitComune()
        msConfig = New Risorse.Configuration()
        msConfig.Load()
        mHTMLHelp = New Configurazione.HTMLHelp(CartellaGuida(Languages.ITALIAN))
        mLicense = New Reg.License(Me)
    End Sub

    ''' <summary>
    ''' Cartella dei dati dell'utente in cui stanno impostazioni e log.
    ''' </summary>
    Friend Shared ReadOnly Property CartellaDati As String
        Get
            Directory.CreateDirectory(Configurazione.App.CartellaDati)
            Return Configurazione.App.CartellaDati
        End Get
    End Property

    ''' <summary>
    ''' Cartella degli argomenti della guida nella lingua indicata (Help\it, Help\en).
    ''' </summary>
    Private Shared Function CartellaGuida(ByVal lang As Languages) As String
        Return Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Help", If(lang = Languages.ENGLISH, "en", "it"))
    End Function
#End Region

#Region "Proprietà"
    Public Shared ReadOnly Property Config As Risorse.Configuration
        Get
            Return msConfig
        End Get
    End Property

    Public Shared ReadOnly Property FormMain As Finestre.frmMain
        Get
            Return msFormMain
        End Get
    End Property

    Public Shared ReadOnly Property Logger As McLog.Log
        Get
            Return msLogger
        End Get
    End Property

    Public ReadOnly Property Setting As Settings
        Get
            Return mSetting
        End Get
    End Property

    Public ReadOnly Property FileImpostazioni As String
        Get
            Return Path.Combine(CartellaDati, "Impostazioni.xml")
        End Get
    End Property

    Public Property Progetto As Driver.Project
        Get
            Return mProgetto
        End Get
        Set(value As Driver.Project)
            mProgetto = value
        End Set
    End Property

    ''' <summary>
    ''' Il titolo della finestra segue il flag (SetText vi aggiunge "*").
    ''' </summary>
    Public Property Modificato As Boolean
        Get
            Return mModificato
        End Get
        Set(value As Boolean)
            mModificato = value
            If msFormMain IsNot Nothing Then msFormMain.SetText()
        End Set
    End Property

    Public Property DriverAvviato As Boolean

    Public Property Chiusura As Boolean

    Public Property Language As Languages
        Get
            Return mLanguage
        End Get
        Set(value As Languages)
            mLanguage = value
            ' La lingua scelta resta fra un avvio e l'altro.
            If mSetting IsNot Nothing Then mSetting.Language = value
        End Set
    End Property

    Public ReadOnly Property HTMLHelp As Configurazione.HTMLHelp
        Get
            Return mHTMLHelp
        End Get
    End Property

    Public ReadOnly Property HelpPrefix As String
        Get
            Return String.Empty
        End Get
    End Property

    Public ReadOnly Property License As Reg.License
        Get
            Return mLicense
        End Get
    End Property
#End Region

#Region "Guida, lingua e licenza"
    Public Sub SetHelpFile(ByVal lang As Languages)
        mHTMLHelp.Cartella = CartellaGuida(lang)
    End Sub

    ''' <summary>
    ''' Cultura della lingua per interfaccia e formati (English formatta con la cultura
    ''' invariante, l'italiano usa it-IT per entrambi) e per le classi di risorse, che valgono
    ''' così su ogni thread.
    ''' </summary>
    Friend Sub ImpostaCultura(ByVal lang As Languages)
        If lang = Languages.English Then
            Utils.CultureManager.ApplicationUICulture = New CultureInfo("en")
            Thread.CurrentThread.CurrentCulture = CultureInfo.InvariantCulture
        Else
            Utils.CultureManager.ApplicationUICulture = New CultureInfo("it-IT")
            Thread.CurrentThread.CurrentCulture = New CultureInfo("it-IT")
        End If
        ' Each resource class keeps its own culture, so all of them must be updated together
        ' to stay in one language.
        Dim c As CultureInfo = Thread.CurrentThread.CurrentUICulture
        ' Aggiorna la cultura di Risorse.TestiCommon.
        Risorse.TestiCommon.Culture = c
        ' Aggiorna la cultura di Risorse.TestiComuni.
        Risorse.TestiComuni.Culture = c
        ' Aggiorna la cultura del componente OPC error
        Risorse.OPCError.Culture = c
        MLS.Culture = c
        ' Aggiorna la cultura del componente Database
        Database.modMain.UpdateLanguage()
    End Sub

    ''' <summary>
    ''' Documento con le condizioni di licenza mostrato nella finestra Informazioni.
    ''' </summary>
    Public Function GetLicenseTermsFile() As String
        Return Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Licenza.txt")
    End Function
#End Region

#Region "Tag interni"
    Public ReadOnly Property VariableProjectName As Driver.VarInternal
        Get
            Return mVariableProjectName
        End Get
    End Property

    Public ReadOnly Property VariableUsedTags As Driver.VarInternal
        Get
            Return mVariableUsedTags
        End Get
    End Property

    Public ReadOnly Property VariableLicenseTags As Driver.VarInternal
        Get
            Return mVariableLicenseTags
        End Get
    End Property

    ''' <summary>
    ''' Crea e registra i tag dell'applicazione: nome del progetto, punti usati e punti licenziati.
    ''' </summary>
    Public Sub InitTags()
        If mVariableProjectName IsNot Nothing Then Exit Sub
        mVariableProjectName = New Driver.VarInternal("ProjectName", "Project name", False, String.Empty, Nothing, True)
        mVariableUsedTags = New Driver.VarInternal("UsedTags", "Used tags", False, 0, Nothing, True)
        mVariableLicenseTags = New Driver.VarInternal("LicenseTags", "License tags", False, If(mLicense.Option3LicenseIsOK, Integer.MaxValue, 0), Nothing, True)
        LandadorApplicationOpc.AddTag(mVariableProjectName, Driver.Quality.Good)
        LandadorApplicationOpc.AddTag(mVariableUsedTags, Driver.Quality.Good)
        LandadorApplicationOpc.AddTag(mVariableLicenseTags, Driver.Quality.Good)
    End Sub

    ''' <summary>
    ''' Aggiorna il conteggio dei punti usati e dei punti licenziati: illimitati (Integer.MaxValue)
    ''' con una licenza valida, nessuno senza.
    ''' </summary>
    Public Sub UpdateVariableTags()
        If mVariableUsedTags Is Nothing Then Exit Sub
        mVariableUsedTags.Value = LandadorApplicationOpc.Count
        mVariableLicenseTags.Value = If(mLicense.Option3LicenseIsOK, Integer.MaxValue, 0)
    End Sub

    ''' <summary>
    ''' Tipo di protocollo corrispondente al tipo .NET del valore (l'inverso di Variabile).
    ''' </summary>
    Public Function GetDataType(ByVal value As Object) As Driver.ProtocolDataType
        Select Case True
            Case TypeOf value Is Boolean : Return Driver.ProtocolDataType.TYPE_BOOLEAN
            Case TypeOf value Is Short : Return Driver.ProtocolDataType.TYPE_INT
            Case TypeOf value Is UShort : Return Driver.ProtocolDataType.TYPE_UINT
            Case TypeOf value Is Integer : Return Driver.ProtocolDataType.TYPE_LONG
            Case TypeOf value Is Single : Return Driver.ProtocolDataType.TYPE_REAL
            Case TypeOf value Is Double : Return Driver.ProtocolDataType.TYPE_DOUBLE
            Case TypeOf value Is UInteger : Return Driver.ProtocolDataType.TYPE_ULONG
            Case TypeOf value Is ULong : Return Driver.ProtocolDataType.TYPE_ULONG64
            Case TypeOf value Is Long : Return Driver.ProtocolDataType.TYPE_LONG64
            Case Else : Return Driver.ProtocolDataType.TYPE_STRING
        End Select
    End Function
#End Region

#Region "Log"
    ''' <summary>
    ''' Inverte il log di tutte le connessioni e di tutti i dispositivi.
    ''' </summary>
    Public Sub SetLogAll()
        Dim tutti As Boolean = Not msLogger.LogAll
        For Each conn As Driver.Connessione In mProgetto.Connessioni
            conn.LogEnabled = tutti
            For Each disp As Driver.Dispositivo In conn.Dispositivi
                disp.LogEnabled = tutti
            Next
        Next
        msLogger.LogAll = tutti
    End Sub

    ''' <summary>
    ''' LogAll vale True solo se il log è attivo su ogni connessione e ogni dispositivo.
    ''' </summary>
    Public Sub CheckLogAll()
        If msLogger Is Nothing OrElse mProgetto Is Nothing Then Exit Sub
        Dim tutti As Boolean = mProgetto.Connessioni.Count > 0
        For Each conn As Driver.Connessione In mProgetto.Connessioni
            If Not conn.LogEnabled Then tutti = False
            For Each disp As Driver.Dispositivo In conn.Dispositivi
                If Not disp.LogEnabled Then tutti = False
            Next
        Next
        msLogger.LogAll = tutti
    End Sub
#End Region

End Class
