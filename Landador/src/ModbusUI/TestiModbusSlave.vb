Namespace ModbusUI

    ''' <summary>
    ''' Testi delle finestre degli slave Modbus (TestiModbusSlave.resx, inglese in
    ''' TestiModbusSlave.en.resx), nella lingua dell'interfaccia.
    ''' </summary>
    Friend Class TestiModbusSlave

        Private Shared resourceMan As Global.System.Resources.ResourceManager

        Private Shared Function testo(nome As String) As String
            If resourceMan Is Nothing Then
                resourceMan = New Global.System.Resources.ResourceManager("Landador.ModbusUI.TestiModbusSlave", GetType(TestiModbusSlave).Assembly)
            End If
            Return resourceMan.GetString(nome)
        End Function

        ''' <summary>
        ''' Il nome di un tipo di area.
        ''' </summary>
        Friend Shared Function TipoArea(tipo As Modbus.MemoryAreaType) As String
            Return testo("Area" & tipo.ToString())
        End Function

        ''' <summary>
        ''' Slave Modbus
        ''' </summary>
        Friend Shared ReadOnly Property Titolo As String
            Get
                Return testo("Titolo")
            End Get
        End Property

        ''' <summary>
        ''' Nuovo slave
        ''' </summary>
        Friend Shared ReadOnly Property NuovoSlave As String
            Get
                Return testo("NuovoSlave")
            End Get
        End Property

        ''' <summary>
        ''' Nuova area
        ''' </summary>
        Friend Shared ReadOnly Property NuovaArea As String
            Get
                Return testo("NuovaArea")
            End Get
        End Property

        ''' <summary>
        ''' Elimina
        ''' </summary>
        Friend Shared ReadOnly Property Elimina As String
            Get
                Return testo("Elimina")
            End Get
        End Property

        ''' <summary>
        ''' Applica
        ''' </summary>
        Friend Shared ReadOnly Property Applica As String
            Get
                Return testo("Applica")
            End Get
        End Property

        ''' <summary>
        ''' Mappatura...
        ''' </summary>
        Friend Shared ReadOnly Property Mappatura As String
            Get
                Return testo("Mappatura")
            End Get
        End Property

        ''' <summary>
        ''' Chiudi
        ''' </summary>
        Friend Shared ReadOnly Property Chiudi As String
            Get
                Return testo("Chiudi")
            End Get
        End Property

        ''' <summary>
        ''' Aiuto
        ''' </summary>
        Friend Shared ReadOnly Property Aiuto As String
            Get
                Return testo("Aiuto")
            End Get
        End Property

        ''' <summary>
        ''' Slave
        ''' </summary>
        Friend Shared ReadOnly Property Slave As String
            Get
                Return testo("Slave")
            End Get
        End Property

        ''' <summary>
        ''' Area di memoria
        ''' </summary>
        Friend Shared ReadOnly Property Area As String
            Get
                Return testo("Area")
            End Get
        End Property

        ''' <summary>
        ''' Nome
        ''' </summary>
        Friend Shared ReadOnly Property Nome As String
            Get
                Return testo("Nome")
            End Get
        End Property

        ''' <summary>
        ''' Porta TCP
        ''' </summary>
        Friend Shared ReadOnly Property Porta As String
            Get
                Return testo("Porta")
            End Get
        End Property

        ''' <summary>
        ''' Tipo
        ''' </summary>
        Friend Shared ReadOnly Property Tipo As String
            Get
                Return testo("Tipo")
            End Get
        End Property

        ''' <summary>
        ''' Indirizzo iniziale
        ''' </summary>
        Friend Shared ReadOnly Property IndirizzoIniziale As String
            Get
                Return testo("IndirizzoIniziale")
            End Get
        End Property

        ''' <summary>
        ''' Dimensione
        ''' </summary>
        Friend Shared ReadOnly Property Dimensione As String
            Get
                Return testo("Dimensione")
            End Get
        End Property

        ''' <summary>
        ''' Indirizzo
        ''' </summary>
        Friend Shared ReadOnly Property Indirizzo As String
            Get
                Return testo("Indirizzo")
            End Get
        End Property

        ''' <summary>
        ''' Bit
        ''' </summary>
        Friend Shared ReadOnly Property Bit As String
            Get
                Return testo("Bit")
            End Get
        End Property

        ''' <summary>
        ''' Tipo dato
        ''' </summary>
        Friend Shared ReadOnly Property TipoDato As String
            Get
                Return testo("TipoDato")
            End Get
        End Property

        ''' <summary>
        ''' Variabile
        ''' </summary>
        Friend Shared ReadOnly Property Variabile As String
            Get
                Return testo("Variabile")
            End Get
        End Property

        ''' <summary>
        ''' Il nome non può essere vuoto.
        ''' </summary>
        Friend Shared ReadOnly Property NomeVuoto As String
            Get
                Return testo("NomeVuoto")
            End Get
        End Property

        ''' <summary>
        ''' Il nome "{0}" è già usato.
        ''' </summary>
        Friend Shared ReadOnly Property NomeUsato As String
            Get
                Return testo("NomeUsato")
            End Get
        End Property

        ''' <summary>
        ''' La porta {0} è già usata dallo slave "{1}".
        ''' </summary>
        Friend Shared ReadOnly Property PortaUsata As String
            Get
                Return testo("PortaUsata")
            End Get
        End Property

        ''' <summary>
        ''' L'area deve stare tra gli indirizzi 1 e 65535.
        ''' </summary>
        Friend Shared ReadOnly Property AreaFuoriLimiti As String
            Get
                Return testo("AreaFuoriLimiti")
            End Get
        End Property

        ''' <summary>
        ''' L'area si sovrappone all'area "{0}" dello stesso tipo.
        ''' </summary>
        Friend Shared ReadOnly Property AreaSovrapposta As String
            Get
                Return testo("AreaSovrapposta")
            End Get
        End Property

        ''' <summary>
        ''' Eliminare "{0}" e le sue mappature?
        ''' </summary>
        Friend Shared ReadOnly Property ConfermaElimina As String
            Get
                Return testo("ConfermaElimina")
            End Get
        End Property

        ''' <summary>
        ''' Fermare la comunicazione per modificare gli slave.
        ''' </summary>
        Friend Shared ReadOnly Property ComunicazioneAvviata As String
            Get
                Return testo("ComunicazioneAvviata")
            End Get
        End Property

        ''' <summary>
        ''' {0}: in ascolto sulla porta {1}
        ''' </summary>
        Friend Shared ReadOnly Property InAscolto As String
            Get
                Return testo("InAscolto")
            End Get
        End Property

        ''' <summary>
        ''' {0}: fermato
        ''' </summary>
        Friend Shared ReadOnly Property Fermato As String
            Get
                Return testo("Fermato")
            End Get
        End Property

        ''' <summary>
        ''' {0}: client {1} connesso
        ''' </summary>
        Friend Shared ReadOnly Property ClientConnesso As String
            Get
                Return testo("ClientConnesso")
            End Get
        End Property

        ''' <summary>
        ''' {0}: client {1} disconnesso
        ''' </summary>
        Friend Shared ReadOnly Property ClientDisconnesso As String
            Get
                Return testo("ClientDisconnesso")
            End Get
        End Property

        ''' <summary>
        ''' {0}: avvio sulla porta {1} fallito: {2}
        ''' </summary>
        Friend Shared ReadOnly Property AvvioFallito As String
            Get
                Return testo("AvvioFallito")
            End Get
        End Property

    End Class

End Namespace
