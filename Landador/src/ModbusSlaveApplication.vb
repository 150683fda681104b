''' <summary>
''' Passes LandadorApplication state to the Modbus slave window. Every member reads the live value
''' from the application, and nothing is cached.
''' </summary>
Friend Class ModbusSlaveApplication
  Private ReadOnly mLandadorApplication As LandadorApplication
  Public Sub New(ByVal landadorApplication As LandadorApplication)
    MyBase.New
    mLandadorApplication = landadorApplication
  End Sub

  ''' <summary>
  ''' The slaves and their mappings; requires Progetto to be set when read.
  ''' </summary>
  Public ReadOnly Property Project As ModbusUI.IModbusSlaveProject
    Get
      Return mLandadorApplication.Progetto
    End Get
  End Property

  Public Property Modificato As Boolean
    Get
      Return mLandadorApplication.Modificato
    End Get
    Set(ByVal value As Boolean)
      mLandadorApplication.Modificato = value
    End Set
  End Property

  Public ReadOnly Property DriverAvviato As Boolean
    Get
      Return mLandadorApplication.DriverAvviato
    End Get
  End Property

  Public ReadOnly Property HTMLHelp As Configurazione.HTMLHelp
    Get
      Return mLandadorApplication.HTMLHelp
    End Get
  End Property

  Public ReadOnly Property Icon As Drawing.Icon
    Get
      Return AssemblyVersion.Icon
    End Get
  End Property

End Class
