' XML-serializable record of an application identifier, installation code, registration code and
' host name. It builds on UserSettingsBase, so it can be saved and restored as user settings. The
' byte, string and clone conversions all go through XmlSerializer, so only what the serializer
' writes survives them. The parse methods return Nothing instead of throwing when the content
' cannot be deserialized.
Imports System.IO
Imports System.Xml.Serialization

Namespace Reg
	Public Class ApplicationInfo
		Inherits Configurazione.UserSettingsBase

		Private mApplication As String
		Private mInstallationCode As String
		Private mRegistrationCode As String
		Private mHostName As String

		''' <summary>
		''' Stringa identificativa dell'applicazione. Deve essere univoca.
		''' </summary>
		Public Property Application As String
			Get
				Return mApplication
			End Get
			Set(value As String)
				mApplication = value
			End Set
		End Property

		Public Property InstallationCode As String
			Get
				Return mInstallationCode
			End Get
			Set(value As String)
				mInstallationCode = value
			End Set
		End Property

		Public Property RegistrationCode As String
			Get
				Return mRegistrationCode
			End Get
			Set(value As String)
				mRegistrationCode = value
			End Set
		End Property

		Public Property HostName As String
			Get
				Return mHostName
			End Get
			Set(value As String)
				mHostName = value
			End Set
		End Property

		''' <summary>
		''' XmlSerializer needs this parameterless constructor to create instances while
		''' deserializing.
		''' </summary>
		Public Sub New()
		End Sub

		Public Sub New(application As String, installationCode As String, registrationCode As String, hostName As String)
			mApplication = application
			mInstallationCode = installationCode
			mRegistrationCode = registrationCode
			mHostName = hostName
		End Sub

		Public Function GetBytes() As Byte()

			Dim st As New MemoryStream()
			Dim sw As New XmlSerializer(GetType(ApplicationInfo))
			sw.Serialize(st, Me)
			st.Position = 0
			Return st.GetBuffer

		End Function

		Public Shared Function GetFromBytes(bytes() As Byte) As ApplicationInfo

			Dim st As New MemoryStream(bytes)
			Dim df As New XmlSerializer(GetType(ApplicationInfo))
			Try
				st.Position = 0
				' Any deserialization error, including bytes that do not hold ApplicationInfo XML,
				' yields Nothing.
				Return CType(df.Deserialize(st), ApplicationInfo)
			Catch ex As Exception
				Return Nothing
			End Try

		End Function

		Public Shared Function GetFromString(s As String) As ApplicationInfo
			Dim readStr As IO.StringReader = New IO.StringReader(s)
			Dim _Command As ApplicationInfo
			Try
				Dim _Serializer2 As XmlSerializer = New XmlSerializer(GetType(ApplicationInfo))
				' Malformed or foreign XML in s goes to the Catch and returns Nothing; the reader
				' is released in either case.
				_Command = CType(_Serializer2.Deserialize(readStr), ApplicationInfo)
				Return _Command
			Catch ex As Exception
				Return Nothing
			Finally
				readStr.Close()
				readStr.Dispose()
			End Try
		End Function

		Public Function Clone() As ApplicationInfo

			Dim st As New MemoryStream()
			Dim sw As New XmlSerializer(GetType(ApplicationInfo))
			sw.Serialize(st, Me)
			' Makes a deep copy by serializing and then immediately deserializing. Resetting the
			' position lets Deserialize read back what was just written.
			st.Position = 0
			Return CType(sw.Deserialize(st), ApplicationInfo)

		End Function

		Public Overloads Shared Function Restore(file As String) As ApplicationInfo
			' Typed wrapper over the generic base Restore, so callers get an ApplicationInfo
			' without a cast.
			Return Configurazione.UserSettingsBase.Restore(Of ApplicationInfo)(file)
		End Function

		Public Overloads Shared Function Restore() As ApplicationInfo
			Return Configurazione.UserSettingsBase.Restore(Of ApplicationInfo)()
		End Function

	End Class

End Namespace
