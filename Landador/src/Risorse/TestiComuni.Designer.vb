Namespace Risorse
    
    '''<summary>
    '''  Classe di risorse fortemente tipizzata per la ricerca di stringhe localizzate e così via.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "17.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()>  _
    Friend Class TestiComuni
        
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
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("Landador.TestiComuni", GetType(TestiComuni).Assembly)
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
        '''  Cerca una stringa localizzata simile a Attivo.
        '''</summary>
        Friend Shared ReadOnly Property Active() As String
            Get
                Return ResourceManager.GetString("Active", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a connesso.
        '''</summary>
        Friend Shared ReadOnly Property connesso() As String
            Get
                Return ResourceManager.GetString("connesso", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Descrizione.
        '''</summary>
        Friend Shared ReadOnly Property Descrizione() As String
            Get
                Return ResourceManager.GetString("Descrizione", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a disconnesso.
        '''</summary>
        Friend Shared ReadOnly Property disconnesso() As String
            Get
                Return ResourceManager.GetString("disconnesso", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Indirizzo.
        '''</summary>
        Friend Shared ReadOnly Property Indirizzo() As String
            Get
                Return ResourceManager.GetString("Indirizzo", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Nome.
        '''</summary>
        Friend Shared ReadOnly Property Nome() As String
            Get
                Return ResourceManager.GetString("Nome", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Tabella.
        '''</summary>
        Friend Shared ReadOnly Property Tabella() As String
            Get
                Return ResourceManager.GetString("Tabella", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Tipo.
        '''</summary>
        Friend Shared ReadOnly Property Tipo() As String
            Get
                Return ResourceManager.GetString("Tipo", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Tipo dato.
        '''</summary>
        Friend Shared ReadOnly Property TipoDato() As String
            Get
                Return ResourceManager.GetString("TipoDato", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Valore.
        '''</summary>
        Friend Shared ReadOnly Property Valore() As String
            Get
                Return ResourceManager.GetString("Valore", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca una stringa localizzata simile a Variabile.
        '''</summary>
        Friend Shared ReadOnly Property Variabile() As String
            Get
                Return ResourceManager.GetString("Variabile", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
