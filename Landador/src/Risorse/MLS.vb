''' <summary>
''' Testi della licenza, della registrazione, della finestra Informazioni, delle opzioni di debug
''' e del controllo degli aggiornamenti (MLS.resx, inglese in MLS.en.resx).
''' </summary>
Friend Class MLS

    ''' <summary>
    ''' Cached ResourceManager, built on the first read of ResourceManager and then shared by every
    ''' string property below.
    ''' </summary>
    Private Shared resourceMan As Global.System.Resources.ResourceManager
    ''' <summary>
    ''' Culture passed to every GetString call; while it is Nothing, the ResourceManager uses the
    ''' calling thread's CurrentUICulture, so the texts follow the interface language.
    ''' </summary>
    Private Shared resourceCulture As Global.System.Globalization.CultureInfo

    Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
        Get
            ' Built once on first use; every later call returns the same instance.
            If resourceMan Is Nothing Then
                ' The base name must match the embedded resource of MLS.resx; from there a culture
                ' such as en-US falls back through en to the neutral Italian texts.
                resourceMan = New Global.System.Resources.ResourceManager("Landador.MLS", GetType(MLS).Assembly)
            End If
            Return resourceMan
        End Get
    End Property

    ''' <summary>
    ''' Setting a culture forces it for every lookup in this class; setting it back to Nothing makes
    ''' lookups follow the thread's UI culture again.
    ''' </summary>
    Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
        Get
            Return resourceCulture
        End Get
        Set(value As Global.System.Globalization.CultureInfo)
            resourceCulture = value
        End Set
    End Property

    Friend Shared ReadOnly Property Copyright() As String
        Get
            ' A key found in neither the specific nor the neutral resources makes GetString return
            ' Nothing rather than throw, so callers get Nothing for a missing text.
            Return ResourceManager.GetString("Copyright", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property Registrazione() As String
        Get
            Return ResourceManager.GetString("Registrazione", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property CodiceInstallazione() As String
        Get
            Return ResourceManager.GetString("CodiceInstallazione", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property CodiceRegistrazione() As String
        Get
            Return ResourceManager.GetString("CodiceRegistrazione", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property Annulla() As String
        Get
            Return ResourceManager.GetString("Annulla", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property RegistrazioneRifiutata() As String
        Get
            Return ResourceManager.GetString("RegistrazioneRifiutata", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property RegistrazioneAccettata() As String
        Get
            Return ResourceManager.GetString("RegistrazioneAccettata", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property LicenzaAvvio() As String
        Get
            Return ResourceManager.GetString("LicenzaAvvio", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property LicenzaArresto() As String
        Get
            Return ResourceManager.GetString("LicenzaArresto", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property Informazioni() As String
        Get
            Return ResourceManager.GetString("Informazioni", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property VerificaAggiornamenti() As String
        Get
            ' Caption shared by all three messages that CheckUpdate.ShowUpdateForm can show.
            Return ResourceManager.GetString("VerificaAggiornamenti", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property AggiornamentoDisponibile() As String
        Get
            ' Used as a format string through FormatWith with two arguments: the latest published
            ' version first, then the installed version.
            Return ResourceManager.GetString("AggiornamentoDisponibile", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property UltimaVersione() As String
        Get
            ' Formatted with only the installed version.
            Return ResourceManager.GetString("UltimaVersione", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property AggiornamentoNonRaggiungibile() As String
        Get
            ' Formatted with the address that was tried, so the user can see which one failed.
            Return ResourceManager.GetString("AggiornamentoNonRaggiungibile", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property OpzioniDebug() As String
        Get
            ' OpzioniDebug and the Log keys below follow the same pattern; renaming a key here
            ' means renaming it in every resx, otherwise the property returns Nothing.
            Return ResourceManager.GetString("OpzioniDebug", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property LogInfo() As String
        Get
            Return ResourceManager.GetString("LogInfo", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property LogErrori() As String
        Get
            Return ResourceManager.GetString("LogErrori", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property LogEccezioni() As String
        Get
            Return ResourceManager.GetString("LogEccezioni", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property LogTrace() As String
        Get
            Return ResourceManager.GetString("LogTrace", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property LogDati() As String
        Get
            Return ResourceManager.GetString("LogDati", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property LogSuFile() As String
        Get
            Return ResourceManager.GetString("LogSuFile", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property LogCartella() As String
        Get
            Return ResourceManager.GetString("LogCartella", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property Guida() As String
        Get
            Return ResourceManager.GetString("Guida", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property DataOra() As String
        Get
            Return ResourceManager.GetString("DataOra", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property Messaggio() As String
        Get
            Return ResourceManager.GetString("Messaggio", resourceCulture)
        End Get
    End Property

End Class
