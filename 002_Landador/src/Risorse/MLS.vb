''' <summary>
''' Testi della licenza, della registrazione, della finestra Informazioni e del controllo degli
''' aggiornamenti (MLS.resx, inglese in MLS.en.resx).
''' </summary>
Friend Class MLS

    Private Shared resourceMan As Global.System.Resources.ResourceManager
    Private Shared resourceCulture As Global.System.Globalization.CultureInfo

    Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
        Get
            If resourceMan Is Nothing Then
                resourceMan = New Global.System.Resources.ResourceManager("Landador.MLS", GetType(MLS).Assembly)
            End If
            Return resourceMan
        End Get
    End Property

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

    Friend Shared ReadOnly Property Versione() As String
        Get
            Return ResourceManager.GetString("Versione", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property VerificaAggiornamenti() As String
        Get
            Return ResourceManager.GetString("VerificaAggiornamenti", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property AggiornamentoDisponibile() As String
        Get
            Return ResourceManager.GetString("AggiornamentoDisponibile", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property UltimaVersione() As String
        Get
            Return ResourceManager.GetString("UltimaVersione", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property AggiornamentoNonRaggiungibile() As String
        Get
            Return ResourceManager.GetString("AggiornamentoNonRaggiungibile", resourceCulture)
        End Get
    End Property

End Class
