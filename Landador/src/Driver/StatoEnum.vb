Namespace Driver

    ''' <summary>
    ''' Enumerazion dello stato
    ''' </summary>
    Public Enum StatoEnum As UInt16

        ''' <summary>
        ''' Disconesso
        ''' </summary>
        Disconnesso = 0

        ''' <summary>
        ''' Connceso
        ''' </summary>
        Connesso = 1

        ''' <summary>
        ''' Errore
        ''' </summary>
        Errore = 2

        ''' <summary>
        ''' Indeterminato
        ''' </summary>
        Indefinito = 3

        ''' <summary>
        ''' Last Known Value
        ''' </summary>
        LastKnowValue = 4

    End Enum

End Namespace
