Imports System.IO
Imports System.Xml.Serialization

Namespace Configurazione

    ''' <summary>
    ''' Base delle impostazioni salvate in XML: le proprietà pubbliche leggibili e scrivibili
    ''' della classe derivata vanno nel file <see cref="File"/>.
    ''' </summary>
    Public MustInherit Class UserSettingsBase

        Private mFile As String

        ''' <summary>
        ''' Senza file, usa il file predefinito (nome della classe nella cartella dati).
        ''' </summary>
        Protected Sub New()
            Me.New(String.Empty, True)
        End Sub

        Protected Sub New(ByVal file As String)
            Me.New(file, True)
        End Sub

        Protected Sub New(ByVal filePredefinito As Boolean)
            Me.New(String.Empty, filePredefinito)
        End Sub

        ''' <param name="filePredefinito">se il file è vuoto, usa quello predefinito; False lo lascia
        ''' vuoto finché non si salva con un nome (es. i progetti).</param>
        Protected Sub New(ByVal file As String, ByVal filePredefinito As Boolean)
            If String.IsNullOrEmpty(file) AndAlso filePredefinito Then
                file = Path.Combine(App.CartellaDati, Me.GetType().Name & ".xml")
            End If
            mFile = file
        End Sub

        <XmlIgnore>
        Public ReadOnly Property File As String
            Get
                Return mFile
            End Get
        End Property

#Region " Salvataggio "
        Public Sub Save()
            Dim cartella As String = Path.GetDirectoryName(Path.GetFullPath(mFile))
            Directory.CreateDirectory(cartella)
            Dim ser As New XmlSerializer(Me.GetType())
            Using fs As New FileStream(mFile, FileMode.Create, FileAccess.Write)
                ser.Serialize(fs, Me)
            End Using
        End Sub

        Public Sub Save(ByVal file As String)
            mFile = file
            Save()
        End Sub
#End Region

#Region " Ripristino "
        ''' <summary>
        ''' Legge il file; un file mancante o non valido solleva l'eccezione.
        ''' </summary>
        Public Shared Function Restore(Of T As {UserSettingsBase, New})(ByVal file As String) As T
            Dim ser As New XmlSerializer(GetType(T))
            Dim ris As T
            Using fs As New FileStream(file, FileMode.Open, FileAccess.Read)
                ris = CType(ser.Deserialize(fs), T)
            End Using
            ris.mFile = file
            Return ris
        End Function

        Public Shared Function Restore(Of T As {UserSettingsBase, New})() As T
            Return Restore(Of T)(New T().File)
        End Function

        ''' <summary>
        ''' Come Restore, ma un file mancante o illeggibile dà una nuova istanza vuota.
        ''' </summary>
        Public Shared Function RestoreOrEmpty(Of T As {UserSettingsBase, New})(ByVal file As String) As T
            Try
                Return Restore(Of T)(file)
            Catch ex As Exception
                Dim ris As New T()
                ris.mFile = file
                Return ris
            End Try
        End Function
#End Region

    End Class

End Namespace
