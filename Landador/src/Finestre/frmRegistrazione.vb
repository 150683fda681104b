Namespace Finestre
    ''' <summary>
    ''' Finestra di registrazione: mostra il codice di installazione e riceve il codice di
    ''' registrazione.
    ''' </summary>
    Friend Class frmRegistrazione
        Inherits Form

        ''' <summary>
        ''' Read-only, so the user can select and copy the installation code set through
        ''' CodiceInstallazione but cannot change it.
        ''' </summary>
        Private ReadOnly txtInstallazione As New TextBox With {.ReadOnly = True, .Dock = DockStyle.Fill}
        Private ReadOnly txtRegistrazione As New TextBox With {.Dock = DockStyle.Fill}

        Public Sub New()
            Text = MLS.Registrazione
            Icon = AssemblyVersion.Icon
            FormBorderStyle = FormBorderStyle.FixedDialog
            MaximizeBox = False : MinimizeBox = False
            StartPosition = FormStartPosition.CenterParent
            ClientSize = New Size(460, 130)
            Dim tl As New TableLayoutPanel With {.Dock = DockStyle.Fill, .ColumnCount = 2, .RowCount = 3, .Padding = New Padding(8)}
            tl.ColumnStyles.Add(New ColumnStyle(SizeType.AutoSize))
            tl.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 100))
            tl.Controls.Add(New Label With {.Text = MLS.CodiceInstallazione, .AutoSize = True, .Anchor = AnchorStyles.Left}, 0, 0)
            tl.Controls.Add(txtInstallazione, 1, 0)
            tl.Controls.Add(New Label With {.Text = MLS.CodiceRegistrazione, .AutoSize = True, .Anchor = AnchorStyles.Left}, 0, 1)
            tl.Controls.Add(txtRegistrazione, 1, 1)
            ' Both buttons set DialogResult, so when the form is shown with ShowDialog a click
            ' closes it and returns OK or Cancel without any click handler.
            Dim btnOK As New Button With {.Text = "OK", .DialogResult = DialogResult.OK, .Anchor = AnchorStyles.Right}
            Dim btnAnnulla As New Button With {.Text = MLS.Annulla, .DialogResult = DialogResult.Cancel}
            Dim pulsanti As New FlowLayoutPanel With {.FlowDirection = FlowDirection.RightToLeft, .Dock = DockStyle.Fill}
            ' With right-to-left flow the first control added sits at the far right, so Annulla
            ' appears to the right of OK.
            pulsanti.Controls.AddRange({btnAnnulla, btnOK})
            tl.Controls.Add(pulsanti, 0, 2)
            ' The button row starts in the first cell of the third row and spans both columns
            ' under the fields.
            tl.SetColumnSpan(pulsanti, 2)
            Controls.Add(tl)
            ' Enter presses OK and Escape presses Annulla.
            AcceptButton = btnOK
            CancelButton = btnAnnulla
        End Sub

        Public Property CodiceInstallazione As String
            Get
                Return txtInstallazione.Text
            End Get
            Set(value As String)
                txtInstallazione.Text = value
            End Set
        End Property

        Public Property CodiceRegistrazione As String
            Get
                ' The code is returned without leading or trailing spaces, so " ABC " gives "ABC".
                ' The setter stores the value as given.
                Return txtRegistrazione.Text.Trim()
            End Get
            Set(value As String)
                txtRegistrazione.Text = value
            End Set
        End Property
    End Class
End Namespace
