Namespace McLog

    Public Class Log

#Region "LogEventArgs"
        ''' <summary>
        ''' Messaggio di log sollevato da un componente (es. gli slave Modbus) e scritto dal Log.
        ''' </summary>
        Public Class LogEventArgs
            Inherits EventArgs

            Public ReadOnly Property Message As String
            Public ReadOnly Property Type As TipoLog

            Public Sub New(message As String, type As TipoLog)
                Me.Message = message
                Me.Type = type
            End Sub
        End Class
#End Region

    End Class

End Namespace
