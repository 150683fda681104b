Namespace McLog

    ''' <summary>
    ''' Impostazioni del <see cref="Log"/>: quali tipi di messaggio tenere e dove scrivere il file.
    ''' Salvata in XML con le impostazioni e passata sul canale del servizio.
    ''' </summary>
    Public Class ImpostazioniLog

        Public Property Info As Boolean = True
        Public Property Errori As Boolean = True
        Public Property Eccezioni As Boolean = True
        Public Property Trace As Boolean = True
        Public Property Dati As Boolean = True
        ''' <summary>
        ''' Scrive i messaggi anche su file.
        ''' </summary>
        Public Property LogSuFile As Boolean = True
        ''' <summary>
        ''' Cartella dei file di log; vuota = sottocartella Log della cartella dati dell'utente.
        ''' </summary>
        Public Property Cartella As String = String.Empty

        Friend Function Abilitato(ByVal tipo As TipoLog) As Boolean
            Select Case tipo
                Case TipoLog.Info : Return Info
                Case TipoLog.Error : Return Errori
                Case TipoLog.Exception : Return Eccezioni
                Case TipoLog.Trace : Return Trace
                Case Else : Return Dati
            End Select
        End Function

    End Class

End Namespace
