Imports System.IO

Namespace Configurazione

    ''' <summary>
    ''' Nome, descrizione e versione dell'applicazione (la versione è quella di
    ''' <see cref="AssemblyVersion.Version"/>).
    ''' </summary>
    Public NotInheritable Class App

        ''' <summary>
        ''' The private constructor stops instances being made, so the class is used only through
        ''' its shared members.
        ''' </summary>
        Private Sub New()
        End Sub

        Public Shared ReadOnly Property Nome As String
            Get
                Return "Modnet2Modbus"
            End Get
        End Property

        Public Shared ReadOnly Property Descrizione As String
            Get
                Return "Modnet to Modbus"
            End Get
        End Property

        ''' <summary>
        ''' Major.Minor.Build, senza revisione.
        ''' </summary>
        Public Shared ReadOnly Property Versione As String
            Get
                Return String.Join(".", AssemblyVersion.Version.Split("."c).Take(3))
            End Get
        End Property

        Public Shared ReadOnly Property VersioneConRevisione As String
            Get
                Return AssemblyVersion.Version
            End Get
        End Property

        Public Shared ReadOnly Property VersioneFormattata As String
            Get
                ' Short form for display. "2.1.5" becomes "Ver. 2.1.5"; FullVersionFormatted below
                ' keeps the revision.
                Return "Ver. " & Versione
            End Get
        End Property

        Public Shared ReadOnly Property FullVersionFormatted As String
            Get
                Return "Ver. " & VersioneConRevisione
            End Get
        End Property

        ''' <summary>
        ''' Cartella dei file dell'utente (impostazioni, log) nei dati applicazione.
        ''' </summary>
        Friend Shared ReadOnly Property CartellaDati As String
            Get
                ' The path is ApplicationData, then Company, then Nome. UserSettingsBase puts its
                ' default XML files here, so changing Nome or Company moves where settings are
                ' looked for and saved.
                Return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), AssemblyVersion.Company, Nome)
            End Get
        End Property

    End Class

End Namespace
