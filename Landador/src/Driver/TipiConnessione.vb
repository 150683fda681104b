Namespace Driver
    ''' <summary>
    ''' Rappresenta il possibile tipo di connessione gestita dal driver.
    ''' Per le porte COM è previsto RS422, RS232 e RS485 (Trasparente).
    ''' Vi è la possibilità inoltre di effettuare la gestione dei comandi ModBus incapsulati in pacchetto TCP su porte fisiche porte COM
    ''' </summary>
    Public Enum TipiConnessione

        ''' <summary>
        ''' Rappresenta una connessione via TCP/IP
        ''' </summary>
        ConnTCP = 0

        ''' <summary>
        ''' Rapprensta una connessione via UDP
        ''' </summary>
        ConnUDP = 1

        ''' <summary>
        ''' Rapprensta una conesssione seriale su porta COM fisica
        ''' </summary>
        ConnCOM = 2

        ''' <summary>
        ''' Rapprensta una conesssione seriale su porta COM fisica in cui i messaggi ModBus sono incapsulati all'interno di pacchetti TCP
        ''' </summary>
        ConnComOnTcp = 3

    End Enum

End Namespace
