Namespace McLog

    ''' <summary>
    ''' Tipo di messaggio del log: uno per ciascun metodo Write* di <see cref="Log"/>.
    ''' </summary>
    Public Enum TipoLog
        Info = 0
        [Error] = 1
        Exception = 2
        Trace = 3
        Dati = 4
    End Enum

End Namespace
