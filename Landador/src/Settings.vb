' Holds the application's saved user settings and loads them through the base class's generic
' Restore. Settings carries startup flags, language, log options, date-time format, recent files,
' the update address, and the window and mapping settings for the main, Modbus slave and database
' views. ImpostazioniFinestra holds one window's geometry, state, splitter position and column
' widths. Most properties simply read and write a backing field; AvviaRidotto is the exception,
' because its setter depends on CaricaUltimaConf being set first. RestoreOrEmpty is the forgiving
' entry point: a missing or unreadable file yields a fresh Settings bound to the same path.
Imports System.IO
Imports Landador.Database
Imports Landador.Utility

Public Class Settings
    Inherits Configurazione.UserSettingsBase

    Private mAvviaRidotto As Boolean
    Private mSettingsLog As McLog.ImpostazioniLog
    Private mSettingsFinestra As ImpostazioniFinestra
    ''' <summary>
    ''' Starts as an empty list, so a fresh Settings has no recent files. The setter accepts any
    ''' list, including Nothing, so code reading it after a restore cannot assume it is non-null.
    ''' </summary>
    Private mFileRecenti As List(Of String) = New List(Of String)
    Private mAvviato As Boolean
    Private mSimulation As Boolean
    Private mCaricaUltimaConf As Boolean
    Private mExitWithNoClient As Boolean
    ''' <summary>
    ''' English until a saved language is loaded.
    ''' </summary>
    Private mLanguage As Languages = Languages.ENGLISH
    Private mTopMost As Boolean = False
    Private mSettingsFinestraMBSlave As Landador.ModbusUI.ImpostazioniFinestraMBSlave
    Private mMBSlaveMappingSetting As Landador.Mapping.MappingSetting
    Private mSettingsFinestraDatabase As ImpostazioniFinestraDatabase
    Private mDatabaseMappingSetting As Landador.Mapping.MappingSetting
    ''' <summary>
    ''' Each Settings gets its own DateTimeFormats instance by default, not one shared with other
    ''' instances.
    ''' </summary>
    Private mDateTimeFormat As DateTimeFormats = New Landador.Utility.DateTimeFormats()

    Public Property SettingsLog As Landador.McLog.ImpostazioniLog
        Get
            Return mSettingsLog
        End Get
        Set(value As Landador.McLog.ImpostazioniLog)
            mSettingsLog = value
        End Set
    End Property

    Public Property SettingsFinestra As ImpostazioniFinestra
        Get
            Return mSettingsFinestra
        End Get
        Set(value As ImpostazioniFinestra)
            mSettingsFinestra = value
        End Set
    End Property

    Public Property FileRecenti() As List(Of String)
        Get
            Return mFileRecenti
        End Get
        Set(value As List(Of String))
            mFileRecenti = value
        End Set
    End Property

    Public Property Avviato As Boolean
        Get
            Return mAvviato
        End Get
        Set(value As Boolean)
            mAvviato = value
        End Set
    End Property

    Public Property Simulation As Boolean
        Get
            Return mSimulation
        End Get
        Set(value As Boolean)
            mSimulation = value
        End Set
    End Property

    Public Property CaricaUltimaConf As Boolean
        Get
            Return mCaricaUltimaConf
        End Get
        Set(value As Boolean)
            mCaricaUltimaConf = value
        End Set
    End Property

    Public Property ExitWithNoClient As Boolean
        Get
            Return mExitWithNoClient
        End Get
        Set(value As Boolean)
            mExitWithNoClient = value
        End Set
    End Property

    Public Property AvviaRidotto As Boolean
        Get
            Return mAvviaRidotto
        End Get
        Set(value As Boolean)
            ' Stores True only if CaricaUltimaConf is already True when this runs. For example,
            ' setting AvviaRidotto to True while CaricaUltimaConf is False stores False, and
            ' turning CaricaUltimaConf on afterwards does not bring it back. Whoever fills these
            ' properties must therefore set CaricaUltimaConf first. The getter does not check
            ' again.
            mAvviaRidotto = value AndAlso CaricaUltimaConf
        End Set
    End Property

    Public Property Language As Languages
        Get
            Return mLanguage
        End Get
        Set(value As Languages)
            mLanguage = value
        End Set
    End Property

    Public Property TopMost As Boolean
        Get
            Return mTopMost
        End Get
        Set(value As Boolean)
            mTopMost = value
        End Set
    End Property

    Public Property DateTimeFormat() As DateTimeFormats
        Get
            Return mDateTimeFormat
        End Get
        Set(value As DateTimeFormats)
            mDateTimeFormat = value
        End Set
    End Property

    Public Property SettingsFinestraMBSlave As Landador.ModbusUI.ImpostazioniFinestraMBSlave
        Get
            Return Me.mSettingsFinestraMBSlave
        End Get
        Set(value As Landador.ModbusUI.ImpostazioniFinestraMBSlave)
            Me.mSettingsFinestraMBSlave = value
        End Set
    End Property

    Public Property MBSlaveMappingSetting As Landador.Mapping.MappingSetting
        Get
            Return Me.mMBSlaveMappingSetting
        End Get
        Set(value As Landador.Mapping.MappingSetting)
            Me.mMBSlaveMappingSetting = value
        End Set
    End Property

    Public Property SettingsFinestraDatabase As ImpostazioniFinestraDatabase
        Get
            Return Me.mSettingsFinestraDatabase
        End Get
        Set(value As ImpostazioniFinestraDatabase)
            Me.mSettingsFinestraDatabase = value
        End Set
    End Property

    ''' <summary>
    ''' Where the update check reads the newest version ({0} = product id): a file or an http
    ''' address on this machine unless changed.
    ''' </summary>
    Public Property UpdateAddress As String = "http://localhost:8080/landador/{0}.txt"

    Public Property DatabaseMappingSetting As Landador.Mapping.MappingSetting
        Get
            Return Me.mDatabaseMappingSetting
        End Get
        Set(value As Landador.Mapping.MappingSetting)
            Me.mDatabaseMappingSetting = value
        End Set
    End Property

    ''' <summary>
    ''' Delegates to the base class's generic Restore with the type fixed to Settings, so callers
    ''' get a typed result. Unlike RestoreOrEmpty, this overload catches no exceptions itself.
    ''' </summary>
    Public Shared Overloads Function Restore(ByVal file As String) As Settings
        Return Restore(Of Settings)(file)
    End Function

    ''' <summary>
    ''' Same as above, without a path argument; which file is read is left to the base Restore.
    ''' </summary>
    Public Shared Overloads Function Restore() As Settings
        Return Restore(Of Settings)()
    End Function

    ''' <summary>
    ''' Never returns Nothing. For an existing file, the restored object is returned. For a missing
    ''' file, or one whose restore throws, the result is a new Settings holding only the field
    ''' defaults, built with the same path.
    ''' </summary>
    Public Shared Function RestoreOrEmpty(ByVal file As String) As Settings
        If IO.File.Exists(file) Then
            Try
                Return Restore(Of Settings)(file)
            Catch ex As Exception
                Return New Settings(file)
            End Try
        End If
        Return New Settings(file)
    End Function

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Passes the path to the base constructor; RestoreOrEmpty relies on this to return default
    ''' settings tied to the requested file.
    ''' </summary>
    Public Sub New(ByVal file As String)
        MyBase.New(file)
    End Sub


End Class

''' <summary>
''' Saved state of one window. Settings keeps one instance each for the main window, the Modbus
''' slave window and the database window.
''' </summary>
Public Class ImpostazioniFinestra

    Private mLeft As Integer
    Private mTop As Integer
    Private mWidth As Integer
    Private mHeight As Integer
    ''' <summary>
    ''' WindowState defaults to Normal; the geometry and splitter fields start at 0 until a saved
    ''' value is assigned.
    ''' </summary>
    Private mWindowState As FormWindowState = FormWindowState.Normal
    Private mPosSplitter As Integer
    ''' <summary>
    ''' These four column-width lists are created with the object and cannot be replaced through
    ''' their properties, so callers clear and fill them in place.
    ''' </summary>
    Private ReadOnly mLogColumnsWidths As New List(Of Integer)
    Private ReadOnly mVarColumnsWidths As New List(Of Integer)
    Private ReadOnly mDeviceColumnsWidths As New List(Of Integer)
    Private ReadOnly mConnColumnsWidths As New List(Of Integer)

    Public Property Left As Integer
        Get
            Return mLeft
        End Get
        Set(value As Integer)
            mLeft = value
        End Set
    End Property

    Public Property Top As Integer
        Get
            Return mTop
        End Get
        Set(value As Integer)
            mTop = value
        End Set
    End Property

    Public Property Width As Integer
        Get
            Return mWidth
        End Get
        Set(value As Integer)
            mWidth = value
        End Set
    End Property

    Public Property Height As Integer
        Get
            Return mHeight
        End Get
        Set(value As Integer)
            mHeight = value
        End Set
    End Property

    Public Property WindowState As FormWindowState
        Get
            Return mWindowState
        End Get
        Set(value As FormWindowState)
            mWindowState = value
        End Set
    End Property

    Public Property PosSplitter As Integer
        Get
            Return mPosSplitter
        End Get
        Set(value As Integer)
            mPosSplitter = value
        End Set
    End Property

    Public ReadOnly Property LogColumnsWidths() As List(Of Integer)
        Get
            Return mLogColumnsWidths
        End Get
    End Property

    Public ReadOnly Property VarColumnsWidths() As List(Of Integer)
        Get
            Return mVarColumnsWidths
        End Get
    End Property

    Public ReadOnly Property DeviceColumnsWidths() As List(Of Integer)
        Get
            Return mDeviceColumnsWidths
        End Get
    End Property

    Public ReadOnly Property ConnColumnsWidths() As List(Of Integer)
        Get
            Return mConnColumnsWidths
        End Get
    End Property

End Class
