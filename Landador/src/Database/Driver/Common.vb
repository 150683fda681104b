' Defines the connection states and the supported database backend kinds used by the database
' driver code.
Namespace Database.Driver

    Public Enum StatoEnum
        Disconnesso
        Connesso
        Errore
        Indefinito
        LastKnowValue
    End Enum

    Public Enum DatabaseTypes
        Access
        MsSql
        MySql
        SQLite
        TextFile
        PostgreSQL
    End Enum

End Namespace
