Namespace Risorse
    
    '''<summary>
    '''  Classe di risorse fortemente tipizzata: i dati delle tabelle di configurazione del driver Modbus.
    '''  Ogni stringa e' l'XML di un DataSet, letto con ReadXml.
    '''</summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Friend Class Res
        
        Private Shared resourceMan As Global.System.Resources.ResourceManager
        
        Private Shared resourceCulture As Global.System.Globalization.CultureInfo
        
        '''<summary>
        '''  Restituisce l'istanza di ResourceManager nella cache utilizzata da questa classe.
        '''</summary>
        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("Landador.Risorse.Res", GetType(Res).Assembly)
                End If
                Return resourceMan
            End Get
        End Property
        
        '''<summary>
        '''  Esegue l'override della proprietà CurrentUICulture del thread corrente per tutte le
        '''  ricerche di risorse eseguite utilizzando questa classe di risorse fortemente tipizzata.
        '''</summary>
        Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property
        
        '''<summary>
        '''  Cerca l'XML delle costanti (ConstDS).
        '''</summary>
        Friend Shared ReadOnly Property Constant() As String
            Get
                Return ResourceManager.GetString("Constant", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca l'XML delle costanti localizzate (ConstLocDS), che dipende dalla lingua.
        '''</summary>
        Friend Shared ReadOnly Property ConstantLoc() As String
            Get
                Return ResourceManager.GetString("ConstantLoc", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Cerca l'XML delle definizioni (DefinitionDS).
        '''</summary>
        Friend Shared ReadOnly Property Definition() As String
            Get
                Return ResourceManager.GetString("Definition", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
