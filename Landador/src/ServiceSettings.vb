' Service options saved through UserSettingsBase, with defaults that start the channel and the
' application on service start. The typed Restore overloads shadow the base ones so callers get a
' ServiceSettings back.
Imports System.IO

Public Class ServiceSettings
  Inherits Landador.Configurazione.UserSettingsBase

  Public Property StartChannelOnStart As Boolean = True
  Public Property StartAppOnStart As Boolean = True
  Public Property ExitWithNoClient As Boolean = False
  Public Property SettingsServiceLog As Landador.McLog.ImpostazioniLog
  Public Property ProjectFile As String = String.Empty
  Public Property Language As Languages = Languages.English
  ''' <summary>
  ''' Address of the client channel (NetTcpBinding); it points at this machine unless changed.
  ''' </summary>
  Public Property ChannelAddress As String = "net.tcp://127.0.0.1:8523/Landador/ServiceChannel"

  Public Sub New()
    MyBase.New()
  End Sub
  Public Sub New(ByVal file As String)
    MyBase.new(file)
  End Sub

  Public Shared Shadows Function Restore(ByVal file As String) As ServiceSettings
    Return Landador.Configurazione.UserSettingsBase.Restore(Of ServiceSettings)(file)
  End Function

  Public Shared Shadows Function Restore() As ServiceSettings
    Return Landador.Configurazione.UserSettingsBase.Restore(Of ServiceSettings)()
  End Function

  ''' <summary>
  ''' Never passes on an error from Restore. A missing file, or any exception while reading it,
  ''' gives a new instance with default values bound to the same path, so a later save writes there.
  ''' </summary>
  Public Shared Shadows Function RestoreOrEmpty(ByVal file As String) As ServiceSettings
    If IO.File.Exists(file) Then
      Try
        Return Restore(file)
      Catch ex As Exception
        Return New ServiceSettings(file)
      End Try
    Else
      Return New ServiceSettings(file)
    End If
  End Function

End Class
