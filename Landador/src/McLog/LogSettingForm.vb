Namespace McLog

    Partial Public Class Log

        ''' <summary>
        ''' Finestra delle opzioni di debug: i tipi di messaggio tenuti e il file di log. I gruppi
        ''' debug (eccezioni, dati), trace e log (informazioni, errori, file) compaiono se abilitati;
        ''' ImpostazioniLog non ha voci per contatori, report ed e-mail. Con OK le nuove
        ''' impostazioni diventano quelle del log.
        ''' </summary>
        Public Function ShowSettingForm(ByVal owner As IWin32Window, ByVal help As Configurazione.HTMLHelp,
                                        ByVal debug As Boolean, ByVal trace As Boolean, ByVal log As Boolean,
                                        ByVal counter As Boolean, ByVal report As Boolean, ByVal email As Boolean,
                                        ByVal helpPrefix As String) As DialogResult
            ' The current settings are read once here; they fill every check box and the text box,
            ' and the settings object is replaced, not edited, only when the dialog ends with OK.
            Dim imp As ImpostazioniLog = Impostazioni
            Using frm As New Form With {.Text = MLS.OpzioniDebug, .FormBorderStyle = FormBorderStyle.FixedDialog, .MaximizeBox = False,
                                        .MinimizeBox = False, .StartPosition = FormStartPosition.CenterParent, .ClientSize = New Size(380, 250)}
                Dim pnl As New FlowLayoutPanel With {.Dock = DockStyle.Fill, .FlowDirection = FlowDirection.TopDown, .Padding = New Padding(8)}
                ' Each control's Visible follows its group flag: info, errors, file and folder
                ' follow log, exceptions and data follow debug, trace follows trace. A hidden box
                ' still holds the value loaded from the current settings.
                Dim chkInfo As New CheckBox With {.Text = MLS.LogInfo, .Checked = imp.Info, .Visible = log, .AutoSize = True}
                Dim chkErrori As New CheckBox With {.Text = MLS.LogErrori, .Checked = imp.Errori, .Visible = log, .AutoSize = True}
                Dim chkEccezioni As New CheckBox With {.Text = MLS.LogEccezioni, .Checked = imp.Eccezioni, .Visible = debug, .AutoSize = True}
                Dim chkTrace As New CheckBox With {.Text = MLS.LogTrace, .Checked = imp.Trace, .Visible = trace, .AutoSize = True}
                Dim chkDati As New CheckBox With {.Text = MLS.LogDati, .Checked = imp.Dati, .Visible = debug, .AutoSize = True}
                Dim chkFile As New CheckBox With {.Text = MLS.LogSuFile, .Checked = imp.LogSuFile, .Visible = log, .AutoSize = True}
                Dim txtCartella As New TextBox With {.Text = imp.Cartella, .Visible = log, .Width = 340}
                pnl.Controls.AddRange({chkInfo, chkErrori, chkEccezioni, chkTrace, chkDati, chkFile,
                                       New Label With {.Text = MLS.LogCartella, .Visible = log, .AutoSize = True}, txtCartella})
                Dim btnOK As New Button With {.Text = "OK", .DialogResult = DialogResult.OK}
                Dim btnAnnulla As New Button With {.Text = MLS.Annulla, .DialogResult = DialogResult.Cancel}
                Dim btnGuida As New Button With {.Text = MLS.Guida}
                ' With no help object the button is still shown but a click does nothing; the
                ' topic opened is the given prefix followed by "Log.htm".
                AddHandler btnGuida.Click, Sub() help?.VisualizzaTopic(helpPrefix & "Log.htm", frm)
                Dim pulsanti As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .FlowDirection = FlowDirection.RightToLeft, .Height = 34}
                ' With right-to-left flow the first control added sits at the right edge, so the
                ' buttons read OK, Cancel, Help from left to right.
                pulsanti.Controls.AddRange({btnGuida, btnAnnulla, btnOK})
                ' The fill panel is added before the bottom strip, so the strip is docked first
                ' and the check boxes get only the space left above it.
                frm.Controls.AddRange({pnl, pulsanti})
                frm.AcceptButton = btnOK
                frm.CancelButton = btnAnnulla
                ' OK and Cancel close the dialog through their DialogResult, and Enter and Esc act
                ' as those two buttons. Help has no DialogResult, so it leaves the dialog open.
                Dim esito As DialogResult = frm.ShowDialog(owner)
                If esito = DialogResult.OK Then
                    ' Hidden check boxes are copied as well, so a group that was not shown keeps
                    ' its earlier value; with trace False, for example, the Trace setting stays as
                    ' it was. The folder is stored trimmed.
                    Impostazioni = New ImpostazioniLog With {.Info = chkInfo.Checked, .Errori = chkErrori.Checked,
                        .Eccezioni = chkEccezioni.Checked, .Trace = chkTrace.Checked, .Dati = chkDati.Checked,
                        .LogSuFile = chkFile.Checked, .Cartella = txtCartella.Text.Trim()}
                End If
                Return esito
            End Using
        End Function

    End Class

End Namespace
