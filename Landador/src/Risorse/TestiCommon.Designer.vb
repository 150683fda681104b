Namespace Risorse
    
    '''<summary>
    '''  Classe di risorse fortemente tipizzata per la ricerca di stringhe localizzate e così via.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "17.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()>  _
    Friend Class TestiCommon
        
        Private Shared resourceMan As Global.System.Resources.ResourceManager
        
        Private Shared resourceCulture As Global.System.Globalization.CultureInfo
        
        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")>  _
        Friend Sub New()
            MyBase.New
        End Sub
        
        '''<summary>
        '''  Restituisce l'istanza di ResourceManager nella cache utilizzata da questa classe.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("Landador.TestiCommon", GetType(TestiCommon).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property
        
        '''<summary>
        '''  Esegue l'override della proprietà CurrentUICulture del thread corrente per tutte le
        '''  ricerche di risorse eseguite utilizzando questa classe di risorse fortemente tipizzata.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a base {0}.
        '''</summary>
        Friend Shared ReadOnly Property Base() As String
            Get
                Return ResourceManager.GetString("Base", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Errore CRC nella risposta.
        '''</summary>
        Friend Shared ReadOnly Property ComErrorCRC() As String
            Get
                Return ResourceManager.GetString("ComErrorCRC", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Ricevuti troppo pochi byte.
        '''</summary>
        Friend Shared ReadOnly Property ComErrorPochiByte() As String
            Get
                Return ResourceManager.GetString("ComErrorPochiByte", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Client connesso, sessione {0}.
        '''</summary>
        Friend Shared ReadOnly Property ConnectEnd() As String
            Get
                Return ResourceManager.GetString("ConnectEnd", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Connessione di un client in corso.
        '''</summary>
        Friend Shared ReadOnly Property ConnectInit() As String
            Get
                Return ResourceManager.GetString("ConnectInit", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Connessione {0}, dispositivo {1}: {2}.
        '''</summary>
        Friend Shared ReadOnly Property ConnessioneDispositivo() As String
            Get
                Return ResourceManager.GetString("ConnessioneDispositivo", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Connessione {0}: {1}.
        '''</summary>
        Friend Shared ReadOnly Property ConnessioneLog() As String
            Get
                Return ResourceManager.GetString("ConnessioneLog", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Connessione a {0}.
        '''</summary>
        Friend Shared ReadOnly Property Connetti() As String
            Get
                Return ResourceManager.GetString("Connetti", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Controllo lunghezza della risposta fallito: {0}.
        '''</summary>
        Friend Shared ReadOnly Property ControlloLunghezza() As String
            Get
                Return ResourceManager.GetString("ControlloLunghezza", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Client disconnesso, sessione {0}.
        '''</summary>
        Friend Shared ReadOnly Property Disconnect() As String
            Get
                Return ResourceManager.GetString("Disconnect", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Dispositivo.
        '''</summary>
        Friend Shared ReadOnly Property Dispositivo() As String
            Get
                Return ResourceManager.GetString("Dispositivo", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Abilita tempo di aggiornamento.
        '''</summary>
        Friend Shared ReadOnly Property EnableRefreshTime() As String
            Get
                Return ResourceManager.GetString("EnableRefreshTime", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Errore nella lettura del file di progetto.
        '''</summary>
        Friend Shared ReadOnly Property ErrorReadFile() As String
            Get
                Return ResourceManager.GetString("ErrorReadFile", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Errore nel salvataggio del file di progetto.
        '''</summary>
        Friend Shared ReadOnly Property ErrorWriteFile() As String
            Get
                Return ResourceManager.GetString("ErrorWriteFile", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Inserire un nome host (es. plc oppure plc.esempio.lan), un indirizzo IPv4 (es. 192.168.0.10) oppure \\server\condivisione..
        '''</summary>
        Friend Shared ReadOnly Property ErroreHostName() As String
            Get
                Return ResourceManager.GetString("ErroreHostName", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Host remoto.
        '''</summary>
        Friend Shared ReadOnly Property HostRemoto() As String
            Get
                Return ResourceManager.GetString("HostRemoto", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Riga {0}: aggiunta la variabile {1}.
        '''</summary>
        Friend Shared ReadOnly Property ImportAdd() As String
            Get
                Return ResourceManager.GetString("ImportAdd", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a valore del campo Attivo non valido.
        '''</summary>
        Friend Shared ReadOnly Property ImportErrorActive() As String
            Get
                Return ResourceManager.GetString("ImportErrorActive", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Intestazione del file CSV non valida.
        '''</summary>
        Friend Shared ReadOnly Property ImportErrorCSV() As String
            Get
                Return ResourceManager.GetString("ImportErrorCSV", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a non è un numero intero.
        '''</summary>
        Friend Shared ReadOnly Property ImportErrorIntValue() As String
            Get
                Return ResourceManager.GetString("ImportErrorIntValue", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a non compatibile.
        '''</summary>
        Friend Shared ReadOnly Property ImportErrorNotCompatible() As String
            Get
                Return ResourceManager.GetString("ImportErrorNotCompatible", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a numero di campi errato.
        '''</summary>
        Friend Shared ReadOnly Property ImportErrorNum() As String
            Get
                Return ResourceManager.GetString("ImportErrorNum", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Riga {0}: modificata la variabile {1}.
        '''</summary>
        Friend Shared ReadOnly Property ImportModify() As String
            Get
                Return ResourceManager.GetString("ImportModify", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Riga {0}:.
        '''</summary>
        Friend Shared ReadOnly Property ImportRow() As String
            Get
                Return ResourceManager.GetString("ImportRow", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Importazione variabili terminata:.
        '''</summary>
        Friend Shared ReadOnly Property ImportVarsFine() As String
            Get
                Return ResourceManager.GetString("ImportVarsFine", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Importazione variabili avviata:.
        '''</summary>
        Friend Shared ReadOnly Property ImportVarsInizio() As String
            Get
                Return ResourceManager.GetString("ImportVarsInizio", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Indirizzo iniziale.
        '''</summary>
        Friend Shared ReadOnly Property IndirizzoIniziale() As String
            Get
                Return ResourceManager.GetString("IndirizzoIniziale", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Connessione {0}: nessun dispositivo configurato.
        '''</summary>
        Friend Shared ReadOnly Property InitPolling() As String
            Get
                Return ResourceManager.GetString("InitPolling", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Dispositivo {0}: nessuna variabile configurata.
        '''</summary>
        Friend Shared ReadOnly Property InitPolling2() As String
            Get
                Return ResourceManager.GetString("InitPolling2", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Ultima lettura.
        '''</summary>
        Friend Shared ReadOnly Property LastReadTime() As String
            Get
                Return ResourceManager.GetString("LastReadTime", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Lunghezza.
        '''</summary>
        Friend Shared ReadOnly Property Lunghezza() As String
            Get
                Return ResourceManager.GetString("Lunghezza", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Selezionare prima una connessione.
        '''</summary>
        Friend Shared ReadOnly Property mnuAddDispositivo_Click() As String
            Get
                Return ResourceManager.GetString("mnuAddDispositivo_Click", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a La connessione non ha dispositivi: aggiungere prima un dispositivo.
        '''</summary>
        Friend Shared ReadOnly Property mnuAddVariabile_Click() As String
            Get
                Return ResourceManager.GetString("mnuAddVariabile_Click", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a La connessione ha più dispositivi: selezionarne uno.
        '''</summary>
        Friend Shared ReadOnly Property mnuAddVariabile_Click2() As String
            Get
                Return ResourceManager.GetString("mnuAddVariabile_Click2", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Nuovo valore.
        '''</summary>
        Friend Shared ReadOnly Property NuovoValore() As String
            Get
                Return ResourceManager.GetString("NuovoValore", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Dispositivo offline.
        '''</summary>
        Friend Shared ReadOnly Property Offline() As String
            Get
                Return ResourceManager.GetString("Offline", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Porta COM.
        '''</summary>
        Friend Shared ReadOnly Property PortaCOM() As String
            Get
                Return ResourceManager.GetString("PortaCOM", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Porta remota.
        '''</summary>
        Friend Shared ReadOnly Property PortaRemota() As String
            Get
                Return ResourceManager.GetString("PortaRemota", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Prima variabile.
        '''</summary>
        Friend Shared ReadOnly Property PrimaVariabile() As String
            Get
                Return ResourceManager.GetString("PrimaVariabile", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Progetto caricato: {0}.
        '''</summary>
        Friend Shared ReadOnly Property ProjectLoad() As String
            Get
                Return ResourceManager.GetString("ProjectLoad", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Progetto salvato: {0}.
        '''</summary>
        Friend Shared ReadOnly Property ProjectSaved() As String
            Get
                Return ResourceManager.GetString("ProjectSaved", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Illimitati.
        '''</summary>
        Friend Shared ReadOnly Property PuntiIllimitati() As String
            Get
                Return ResourceManager.GetString("PuntiIllimitati", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Scalata.
        '''</summary>
        Friend Shared ReadOnly Property Scaled() As String
            Get
                Return ResourceManager.GetString("Scaled", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Scrittura comando {0} = {1}.
        '''</summary>
        Friend Shared ReadOnly Property ScritturaComando() As String
            Get
                Return ResourceManager.GetString("ScritturaComando", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Scrittura variabile {0} = {1}.
        '''</summary>
        Friend Shared ReadOnly Property ScritturaVariabile() As String
            Get
                Return ResourceManager.GetString("ScritturaVariabile", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Selezionare un dispositivo.
        '''</summary>
        Friend Shared ReadOnly Property SelezionaDispositivo() As String
            Get
                Return ResourceManager.GetString("SelezionaDispositivo", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Senza nome.
        '''</summary>
        Friend Shared ReadOnly Property SenzaNome() As String
            Get
                Return ResourceManager.GetString("SenzaNome", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Servizio {0} avviato.
        '''</summary>
        Friend Shared ReadOnly Property ServiceStarted() As String
            Get
                Return ResourceManager.GetString("ServiceStarted", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Servizio {0} arrestato.
        '''</summary>
        Friend Shared ReadOnly Property ServiceStopped() As String
            Get
                Return ResourceManager.GetString("ServiceStopped", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Servizio {0} arrestato per lo spegnimento del sistema.
        '''</summary>
        Friend Shared ReadOnly Property ServiceStopped2() As String
            Get
                Return ResourceManager.GetString("ServiceStopped2", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Impostazioni di log modificate, sessione {0}.
        '''</summary>
        Friend Shared ReadOnly Property SetAppSettings() As String
            Get
                Return ResourceManager.GetString("SetAppSettings", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Impostazioni del servizio modificate, sessione {0}.
        '''</summary>
        Friend Shared ReadOnly Property SetSettings() As String
            Get
                Return ResourceManager.GetString("SetSettings", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Scrittura singola variabile.
        '''</summary>
        Friend Shared ReadOnly Property SingleVarWrite() As String
            Get
                Return ResourceManager.GetString("SingleVarWrite", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Sottoscritto.
        '''</summary>
        Friend Shared ReadOnly Property Sottoscritto() As String
            Get
                Return ResourceManager.GetString("Sottoscritto", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Avvio applicazione richiesto, sessione {0}.
        '''</summary>
        Friend Shared ReadOnly Property StartApplication() As String
            Get
                Return ResourceManager.GetString("StartApplication", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Stato.
        '''</summary>
        Friend Shared ReadOnly Property Status() As String
            Get
                Return ResourceManager.GetString("Status", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Arresto applicazione richiesto, sessione {0}.
        '''</summary>
        Friend Shared ReadOnly Property StopApplication() As String
            Get
                Return ResourceManager.GetString("StopApplication", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Comunicazione arrestata.
        '''</summary>
        Friend Shared ReadOnly Property StopComunicazione() As String
            Get
                Return ResourceManager.GetString("StopComunicazione", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Nessuna connessione configurata.
        '''</summary>
        Friend Shared ReadOnly Property strConnessione1() As String
            Get
                Return ResourceManager.GetString("strConnessione1", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Salvare le modifiche?.
        '''</summary>
        Friend Shared ReadOnly Property strModifiche() As String
            Get
                Return ResourceManager.GetString("strModifiche", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Ci sono client connessi. Chiudere comunque?.
        '''</summary>
        Friend Shared ReadOnly Property strOPC1() As String
            Get
                Return ResourceManager.GetString("strOPC1", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Server avviato, versione.
        '''</summary>
        Friend Shared ReadOnly Property strOPCServer2() As String
            Get
                Return ResourceManager.GetString("strOPCServer2", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Client connessi.
        '''</summary>
        Friend Shared ReadOnly Property strOPCServer3() As String
            Get
                Return ResourceManager.GetString("strOPCServer3", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Server arrestato.
        '''</summary>
        Friend Shared ReadOnly Property strOPCServer4() As String
            Get
                Return ResourceManager.GetString("strOPCServer4", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Errore TCP.
        '''</summary>
        Friend Shared ReadOnly Property strTCPerror() As String
            Get
                Return ResourceManager.GetString("strTCPerror", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Tipo connessione.
        '''</summary>
        Friend Shared ReadOnly Property TipoConnessione() As String
            Get
                Return ResourceManager.GetString("TipoConnessione", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Utilizzo rete: {0:P0} - tempo per comando: {1} ms.
        '''</summary>
        Friend Shared ReadOnly Property UtilizzoRete() As String
            Get
                Return ResourceManager.GetString("UtilizzoRete", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Valori ammessi:.
        '''</summary>
        Friend Shared ReadOnly Property ValoriAmmessi() As String
            Get
                Return ResourceManager.GetString("ValoriAmmessi", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a La variabile {0} esiste già.
        '''</summary>
        Friend Shared ReadOnly Property VariabileEsistente() As String
            Get
                Return ResourceManager.GetString("VariabileEsistente", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a La variabile {0} non è compatibile.
        '''</summary>
        Friend Shared ReadOnly Property VariabileNonCompatibile() As String
            Get
                Return ResourceManager.GetString("VariabileNonCompatibile", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Attesa chiusura dei client, tentativo {0}.
        '''</summary>
        Friend Shared ReadOnly Property WaitingAppClosed2() As String
            Get
                Return ResourceManager.GetString("WaitingAppClosed2", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Nuovo tentativo tra {0} secondi.
        '''</summary>
        Friend Shared ReadOnly Property WaitWatchTime() As String
            Get
                Return ResourceManager.GetString("WaitWatchTime", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Scrittura sulla prima variabile.
        '''</summary>
        Friend Shared ReadOnly Property WriteOnFirstVar() As String
            Get
                Return ResourceManager.GetString("WriteOnFirstVar", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
