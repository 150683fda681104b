Namespace Risorse
    
    '''<summary>
    '''  Classe di risorse fortemente tipizzata per la ricerca di stringhe localizzate e così via.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "17.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Public Class TestiDatabase
        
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
        Public Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("Landador.TestiDatabase", GetType(TestiDatabase).Assembly)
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
        Public Shared Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Variable added.
        '''</summary>
        Public Shared ReadOnly Property AggiuntaRiga() As String
            Get
                Return ResourceManager.GetString("AggiuntaRiga", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Bidirectional update.
        '''</summary>
        Public Shared ReadOnly Property BidirectionalUpdate() As String
            Get
                Return ResourceManager.GetString("BidirectionalUpdate", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Device.
        '''</summary>
        Public Shared ReadOnly Property ConnessioneDispositivo() As String
            Get
                Return ResourceManager.GetString("ConnessioneDispositivo", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Log.
        '''</summary>
        Public Shared ReadOnly Property ConnessioneLog() As String
            Get
                Return ResourceManager.GetString("ConnessioneLog", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Table created.
        '''</summary>
        Public Shared ReadOnly Property CreataTabella() As String
            Get
                Return ResourceManager.GetString("CreataTabella", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Write Action: variable not found on device.
        '''</summary>
        Public Shared ReadOnly Property DemoMode1() As String
            Get
                Return ResourceManager.GetString("DemoMode1", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Read Action: variable not found on device.
        '''</summary>
        Public Shared ReadOnly Property DemoMode2() As String
            Get
                Return ResourceManager.GetString("DemoMode2", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Failed to connect to the database.
        '''</summary>
        Public Shared ReadOnly Property ErroreConnessioneDB() As String
            Get
                Return ResourceManager.GetString("ErroreConnessioneDB", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Invalid column name. Only alphabetic characters, numbers, underscore, at
        '''least one letter.
        '''</summary>
        Public Shared ReadOnly Property ErroreNomeColonna() As String
            Get
                Return ResourceManager.GetString("ErroreNomeColonna", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Type incompatible with variable.
        '''</summary>
        Public Shared ReadOnly Property ErroreTipoIncompatibile() As String
            Get
                Return ResourceManager.GetString("ErroreTipoIncompatibile", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Falling Edge.
        '''</summary>
        Public Shared ReadOnly Property FallingEdge() As String
            Get
                Return ResourceManager.GetString("FallingEdge", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Sample inserted.
        '''</summary>
        Public Shared ReadOnly Property InseritoCampione() As String
            Get
                Return ResourceManager.GetString("InseritoCampione", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Field read.
        '''</summary>
        Public Shared ReadOnly Property LetturaCampo() As String
            Get
                Return ResourceManager.GetString("LetturaCampo", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Read action.
        '''</summary>
        Public Shared ReadOnly Property LetturaDaDatabase() As String
            Get
                Return ResourceManager.GetString("LetturaDaDatabase", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a None.
        '''</summary>
        Public Shared ReadOnly Property Nessuno() As String
            Get
                Return ResourceManager.GetString("Nessuno", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a None.
        '''</summary>
        Public Shared ReadOnly Property None() As String
            Get
                Return ResourceManager.GetString("None", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a On change.
        '''</summary>
        Public Shared ReadOnly Property OnChange() As String
            Get
                Return ResourceManager.GetString("OnChange", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Sampling Time.
        '''</summary>
        Public Shared ReadOnly Property SamplingTime() As String
            Get
                Return ResourceManager.GetString("SamplingTime", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Field write.
        '''</summary>
        Public Shared ReadOnly Property ScritturaCampo() As String
            Get
                Return ResourceManager.GetString("ScritturaCampo", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Read-only.
        '''</summary>
        Public Shared ReadOnly Property SolaLettura() As String
            Get
                Return ResourceManager.GetString("SolaLettura", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Connection status.
        '''</summary>
        Public Shared ReadOnly Property StatoConnessione() As String
            Get
                Return ResourceManager.GetString("StatoConnessione", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Connection string.
        '''</summary>
        Public Shared ReadOnly Property StringaConnessione() As String
            Get
                Return ResourceManager.GetString("StringaConnessione", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Change of mode.
        '''</summary>
        Public Shared ReadOnly Property TriggerModeChange() As String
            Get
                Return ResourceManager.GetString("TriggerModeChange", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Falling Edge.
        '''</summary>
        Public Shared ReadOnly Property TriggerModeFD() As String
            Get
                Return ResourceManager.GetString("TriggerModeFD", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Rising Edge.
        '''</summary>
        Public Shared ReadOnly Property TriggerModeFS() As String
            Get
                Return ResourceManager.GetString("TriggerModeFS", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Porta.
        '''</summary>
        Public Shared ReadOnly Property Porta() As String
            Get
                Return ResourceManager.GetString("Porta", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Utente.
        '''</summary>
        Public Shared ReadOnly Property Utente() As String
            Get
                Return ResourceManager.GetString("Utente", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Cartella.
        '''</summary>
        Public Shared ReadOnly Property Cartella() As String
            Get
                Return ResourceManager.GetString("Cartella", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
