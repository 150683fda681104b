' Keeps one shared Configuration for the database code and reloads it whenever the host
' application is assigned or the UI language changes.
Imports System.Threading
Namespace Database
Public Module modMain
    Private mLandadorApplication As IDatabaseApplication
    Private ReadOnly mConfig As New Risorse.Configuration

    Public Property LandadorApplication() As IDatabaseApplication
        Get
            Return mLandadorApplication
        End Get
        Set(value As IDatabaseApplication)
            mLandadorApplication = value
            mConfig.Load()
            ' Runs right after Load, which clears and refills the table, so each reload drops only
            ' the fresh first connection-type row and never a second one.
            mConfig.ConstantsLoc.TipoConnessione.Rows.RemoveAt(0)
        End Set
    End Property

    Public ReadOnly Property Config() As Risorse.Configuration
        Get
            Return mConfig
        End Get
    End Property

    Public Sub UpdateLanguage()
        Global.Landador.Risorse.TestiDatabase.Culture = Thread.CurrentThread.CurrentUICulture
        mConfig.Load()
        mConfig.ConstantsLoc.TipoConnessione.Rows.RemoveAt(0)
    End Sub
End Module
End Namespace
