''' <summary>
''' L'unica LandadorApplication del programma (modMain), preparata come fa il servizio: tabelle di
''' configurazione, log, tag e un progetto vuoto, senza finestra.
''' </summary>
Friend Module Applicazione

    Private ReadOnly mLock As New Object
    Private mPronta As Boolean

    Friend Function Pronta() As Landador.LandadorApplication
        SyncLock mLock
            If Not mPronta Then
                Landador.modMain.LandadorApplication.PreparaServizio()
                mPronta = True
            End If
        End SyncLock
        Return Landador.modMain.LandadorApplication
    End Function

End Module
