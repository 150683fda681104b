Imports System.IO
Imports System.Security.Cryptography
Imports System.Text
Imports Landador.Extensions
Imports Landador.Utils

Namespace Reg
    ''' <summary>
    ''' Licenza dell'applicazione: legge il record di registrazione (ApplicationInfo) e calcola il
    ''' codice di installazione di questa macchina. Il programma non contiene alcun modo di
    ''' verificare un codice di registrazione, per cui ogni registrazione è rifiutata e nessuna
    ''' opzione (tra cui l'opzione 3, il Database) risulta licenziata.
    ''' </summary>
    Friend Class License

        Private ReadOnly mLandadorApplication As LandadorApplication
        Private mInfo As ApplicationInfo
        Private mValida As Boolean

        Public Sub New(ByVal ma As LandadorApplication)
            mLandadorApplication = ma
            mInfo = leggiRecord()
        End Sub

#Region "Proprietà"
        ''' <summary>
        ''' File del record di registrazione.
        ''' </summary>
        Public Shared ReadOnly Property FileRegistrazione As String
            Get
                Return Path.Combine(LandadorApplication.CartellaDati, "Registrazione.xml")
            End Get
        End Property

        Public ReadOnly Property Info As ApplicationInfo
            Get
                Return mInfo
            End Get
        End Property

        ''' <summary>
        ''' Opzione 3 della licenza: il modulo Database.
        ''' </summary>
        Public ReadOnly Property Option3LicenseIsOK As Boolean
            Get
                Return mValida
            End Get
        End Property

        ''' <summary>
        ''' Codice di installazione di questa macchina: 8 caratteri dell'applicazione, 8
        ''' dell'hardware, piattaforma e versione maggiore, versione minore; in Base32 con
        ''' separatori.
        ''' </summary>
        Public Shared ReadOnly Property CodiceInstallazione As String
            Get
                Dim versione() As String = AssemblyVersion.Version.Split("."c)
                Dim b As New List(Of Byte)(Base32.StringToBytes(AssemblyVersion.GUID.Substring(0, 8) & hardwareID()))
                b.Add(CByte((CInt(piattaforma()) << 4) Or (CInt(versione(0)) And 15)))
                b.Add(CByte(CInt(versione(1)) And 255))
                Return Base32.InserisciSeparatore(Base32.BytesToBase32(b.ToArray()))
            End Get
        End Property
#End Region

#Region "Controlli"
        ''' <summary>
        ''' Chiamato all'avvio (True) e all'arresto (False) della comunicazione: senza licenza
        ''' valida lo annota nel log.
        ''' </summary>
        Public Sub LicenseControl(ByVal avvio As Boolean)
            If mValida Then Exit Sub
            mLandadorApplication.Logger?.WriteInfo(If(avvio, MLS.LicenzaAvvio, MLS.LicenzaArresto), True)
        End Sub

        ''' <summary>
        ''' Rilegge il record memorizzato e lo controlla di nuovo.
        ''' </summary>
        Public Async Function CheckIfLicenseIsValid() As Task
            mInfo = Await Task.Run(Function() leggiRecord())
            mValida = codiceValido(mInfo)
        End Function

        ''' <summary>
        ''' Mostra il codice di installazione e chiede un codice di registrazione; il codice viene
        ''' memorizzato nel record e il risultato della verifica mostrato.
        ''' </summary>
        Public Sub ShowLicenceForm(ByVal owner As IWin32Window)
            Using frm As New Finestre.frmRegistrazione()
                frm.CodiceInstallazione = CodiceInstallazione
                frm.CodiceRegistrazione = mInfo.RegistrationCode
                If frm.ShowDialog(owner) <> DialogResult.OK Then Exit Sub
                Registra(frm.CodiceRegistrazione)
            End Using
            MessageBox.Show(owner, If(mValida, MLS.RegistrazioneAccettata, MLS.RegistrazioneRifiutata), MLS.Registrazione,
                            MessageBoxButtons.OK, If(mValida, MessageBoxIcon.Information, MessageBoxIcon.Warning))
        End Sub

        ''' <summary>
        ''' Memorizza un codice di registrazione nel record e lo verifica.
        ''' </summary>
        Friend Sub Registra(ByVal codice As String)
            mInfo = New ApplicationInfo(AssemblyVersion.GUID, CodiceInstallazione, codice, Environment.MachineName)
            mInfo.Save(FileRegistrazione)
            mValida = codiceValido(mInfo)
        End Sub
#End Region

#Region "Privati"
        Private Shared Function leggiRecord() As ApplicationInfo
            If File.Exists(FileRegistrazione) Then
                Try
                    Return ApplicationInfo.Restore(FileRegistrazione)
                Catch ex As Exception
                End Try
            End If
            Return New ApplicationInfo()
        End Function

        ''' <summary>
        ''' Non esiste qui alcun algoritmo per verificare un codice di registrazione: nessun codice
        ''' è accettato.
        ''' </summary>
        Private Shared Function codiceValido(ByVal info As ApplicationInfo) As Boolean
            Return False
        End Function

        ''' <summary>
        ''' 8 cifre esadecimali ricavate dall'identità della macchina.
        ''' </summary>
        Private Shared Function hardwareID() As String
            Dim id As String = Environment.MachineName
            If File.Exists("/etc/machine-id") Then id &= File.ReadAllText("/etc/machine-id").Trim()
            Using sha As SHA1 = SHA1.Create()
                Dim h() As Byte = sha.ComputeHash(Encoding.UTF8.GetBytes(id))
                Return BitConverter.ToString(h, 0, 4).Replace("-", String.Empty)
            End Using
        End Function

        Private Shared Function piattaforma() As HardwareInfo.Platforms
            Return If(Environment.Is64BitOperatingSystem, HardwareInfo.Platforms.X64, HardwareInfo.Platforms.X86)
        End Function
#End Region

    End Class
End Namespace
