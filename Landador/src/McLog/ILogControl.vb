Namespace McLog

    ''' <summary>
    ''' Controllo a video che mostra le righe scritte dal <see cref="Log"/>.
    ''' </summary>
    Public Interface ILogControl
        Property ColumnsWidth As List(Of Integer)
        WriteOnly Property HeaderBackColor As Color
        Sub AddLine(dataOra As DateTime, tipo As TipoLog, messaggio As String)
    End Interface

End Namespace
