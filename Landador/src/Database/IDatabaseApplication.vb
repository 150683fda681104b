' Declares what the hosting application exposes to database code: the current project, a modified
' flag, driver state, help, logging, an icon and a licence check.
Namespace Database

    Public Interface IDatabaseApplication

        ReadOnly Property Project() As Driver.DatabaseProject
        Property Modificato() As Boolean
        ReadOnly Property DriverAvviato() As Boolean

        ReadOnly Property HTMLHelp() As Configurazione.HTMLHelp
        ReadOnly Property Logger() As McLog.Log
        ReadOnly Property Icon() As System.Drawing.Icon

        Function LicenzaDatabaseOK() As Boolean

    End Interface

End Namespace
