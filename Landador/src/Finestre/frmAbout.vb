Namespace Finestre
    ''' <summary>
    ''' Finestra Informazioni: logo, nome, versione, società, copyright, sito, e-mail e condizioni
    ''' di licenza.
    ''' </summary>
    Friend Class frmAbout
        Inherits Form

        ''' <summary>
        ''' The controls are built here and laid out in the constructor; the public properties reach
        ''' them only when ShowAbout copies them in.
        ''' </summary>
        Private ReadOnly picLogo As New PictureBox With {.Dock = DockStyle.Left, .Width = 110, .SizeMode = PictureBoxSizeMode.CenterImage}
        Private ReadOnly lblTesti As New Label With {.Dock = DockStyle.Top, .Height = 80, .Padding = New Padding(6)}
        Private ReadOnly lnkWeb As New LinkLabel With {.Dock = DockStyle.Top}
        Private ReadOnly lnkEmail As New LinkLabel With {.Dock = DockStyle.Top}
        Private ReadOnly txtLicenza As New TextBox With {.Dock = DockStyle.Fill, .Multiline = True, .ReadOnly = True, .ScrollBars = ScrollBars.Vertical}

        Public Sub New()
            Text = MLS.Informazioni
            Icon = AssemblyVersion.Icon
            FormBorderStyle = FormBorderStyle.FixedDialog
            MaximizeBox = False : MinimizeBox = False
            StartPosition = FormStartPosition.CenterParent
            ClientSize = New Size(480, 320)
            Dim btnOK As New Button With {.Text = "OK", .DialogResult = DialogResult.OK, .Dock = DockStyle.Bottom}
            Dim destra As New Panel With {.Dock = DockStyle.Fill}
            ' Docking follows reverse collection order, so lblTesti docks at the top first, then
            ' lnkWeb, then lnkEmail, and txtLicenza, added first, fills what is left.
            destra.Controls.AddRange({txtLicenza, lnkEmail, lnkWeb, lblTesti})
            ' Same rule: btnOK takes the bottom, picLogo the left, and the panel fills the rest.
            Controls.AddRange({destra, picLogo, btnOK})
            AcceptButton = btnOK
            ActiveControl = btnOK
            ' The lambdas read Web and Email at click time, so values set after construction are
            ' used.
            AddHandler lnkWeb.LinkClicked, Sub() apri(Web)
            AddHandler lnkEmail.LinkClicked, Sub() apri("mailto:" & Email)
        End Sub

        Public Property LogoImage As Image
        Public Property Web As String
        Public Property Email As String
        Public Property ApplicationName As String
        Public Property Version As String
        Public Property Company As String
        Public Property Copyright As String
        ''' <summary>
        ''' Con True la società è presentata come autrice ("by").
        ''' </summary>
        Public Property ByLandador As Boolean
        ''' <summary>
        ''' File con le condizioni di licenza; se manca il riquadro resta vuoto.
        ''' </summary>
        Public Property FileInfo As String

        Public Sub ShowAbout(ByVal owner As IWin32Window)
            picLogo.Image = LogoImage
            ' For example, with ByLandador True the third line reads "by " followed by Company;
            ' with False it is Company alone.
            lblTesti.Text = String.Join(Environment.NewLine, {ApplicationName, Version,
                                        If(ByLandador, "by ", String.Empty) & Company, Copyright})
            lnkWeb.Text = Web
            lnkEmail.Text = Email
            If Not String.IsNullOrEmpty(FileInfo) AndAlso IO.File.Exists(FileInfo) Then
                txtLicenza.Text = IO.File.ReadAllText(FileInfo)
            End If
            ' Modal: returns when OK, whose DialogResult closes the form, or the window is closed.
            ShowDialog(owner)
        End Sub

        Private Sub apri(ByVal indirizzo As String)
            Try
                If Environment.OSVersion.Platform = PlatformID.Unix Then
                    ' The address is wrapped in quotes so xdg-open gets it as one argument even
                    ' with spaces.
                    Process.Start("xdg-open", """" & indirizzo & """")
                Else
                    Process.Start(indirizzo)
                End If
            Catch ex As Exception
                ' Any launch failure is shown as a warning with ApplicationName as caption instead
                ' of leaving the link handler.
                MessageBox.Show(Me, ex.Message, ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try
        End Sub
    End Class
End Namespace
