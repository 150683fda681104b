' Adapter that hands the database module a view of the LandadorApplication given at construction.
Imports Landador.Database

''' <summary>
''' Passes LandadorApplication state to the database module. Every member reads the live value from
''' the application, and nothing is cached.
''' </summary>
Friend Class DatabaseApplication
  Implements IDatabaseApplication
  Private ReadOnly mLandadorApplication As LandadorApplication
  Public Sub New(ByVal landadorApplication As LandadorApplication)
    MyBase.New
    mLandadorApplication = landadorApplication
  End Sub

  Public ReadOnly Property DriverAvviato As Boolean Implements IDatabaseApplication.DriverAvviato
    Get
      Return mLandadorApplication.DriverAvviato
    End Get
  End Property

  Public ReadOnly Property HTMLHelp As Configurazione.HTMLHelp Implements IDatabaseApplication.HTMLHelp
    Get
      Return mLandadorApplication.HTMLHelp
    End Get
  End Property

  Public ReadOnly Property Logger As McLog.Log Implements IDatabaseApplication.Logger
    Get
      Return mLandadorApplication.Logger
    End Get
  End Property

  Public Property Modificato As Boolean Implements IDatabaseApplication.Modificato
    Get
      Return mLandadorApplication.Modificato
    End Get
    Set(ByVal value As Boolean)
      ' Writes through to the application, so the database module can mark the whole project
      ' modified.
      mLandadorApplication.Modificato = value
    End Set
  End Property

  Public ReadOnly Property Project As Database.Driver.DatabaseProject Implements IDatabaseApplication.Project
    Get
      ' Goes through Progetto, so it needs the application's project to be loaded.
      Return mLandadorApplication.Progetto.DatabaseProject
    End Get
  End Property

  Public ReadOnly Property Icon As Drawing.Icon Implements IDatabaseApplication.Icon
    Get
      ' Comes from the assembly, not the application instance.
      Return AssemblyVersion.Icon
    End Get
  End Property

  Public Function LicenzaDatabaseOK() As Boolean Implements IDatabaseApplication.LicenzaDatabaseOK
    ' Database licensing is tied to the Option3 licence check.
    Return mLandadorApplication.License.Option3LicenseIsOK
  End Function

End Class
