' Handles the main window's File and Edit menus. These cover CSV import and export of one device's
' variables, creating, opening and saving the project, and deleting, copying, cutting and pasting
' items in the tree and the grids. On import, doImport checks the header and splits the rows,
' tryGetVarFromRow validates each row into a new variable, and doImport then adds it, overwrites
' the existing one or renames it on a name clash. Project commands share mNomeFile and the
' application's Modificato flag: checkModificato runs before the current project is discarded, and
' a successful save or load clears the flag. Copy fills mAppunti with deep clones, and paste
' clones them again, so pasted objects never share state with their source.
Imports Landador.Controlli
Imports Landador.Extensions
Imports Landador.ModbusSlave.Specifiche
Imports Landador.ModbusSlaveUI
Imports Landador.Utils
Imports Landador.Win32
Imports Driver = Landador.Driver
Imports Resources = Landador.Risorse

Namespace Finestre

    Partial Friend Class frmMain
        Inherits System.Windows.Forms.Form
        Implements ILandadorFormMain

#Region "Menu file -------------------------------------------------------------------------------"

        ''' <summary>
        ''' Importing needs a device node selected in the tree; with any other node, or none, only a
        ''' warning is shown.
        ''' </summary>
        Private Sub msFileImporta_Click(sender As System.Object, e As System.EventArgs) Handles msFileImporta.Click
            If Not IsNodoDispositivo(TV.SelectedNode) Then
                MsgBox(Resources.TestiCommon.SelezionaDispositivo, MsgBoxStyle.Exclamation)

            Else
                If IsNodoDispositivo(TV.SelectedNode) Then
                    Dim dial As New OpenFileDialog
                    dial.Filter = FilterCSV
                    dial.FilterIndex = 1
                    dial.RestoreDirectory = True
                    dial.CheckFileExists = True
                    dial.Multiselect = False

                    If dial.ShowDialog() = DialogResult.OK Then
                        Try
                            ' Switches to the log tab so the per-row messages written during the
                            ' import are visible.
                            TabControl.SelectTab(tpLog)
                            mLandadorApplication.Logger.WriteInfo(Resources.TestiCommon.ImportVarsInizio & dial.FileName, True)

                            ' The whole file is read into one string and parsed in one pass; any
                            ' exception is logged, not shown in a dialog.
                            doImport(CType(TV.SelectedNode, NodoDispositivo).Dispositivo, FileUtils.ReadFromFile(dial.FileName))

                            mLandadorApplication.Logger.WriteInfo(Resources.TestiCommon.ImportVarsFine & dial.FileName, True)

                        Catch ex As Exception
                            mLandadorApplication.Logger.WriteError(ex.Message, True)
                        Finally
                            ' This is in Finally so the variable grid is refreshed even after a
                            ' partial failure, because rows imported before the error stay in the
                            ' device.
                            bsVariabile.ResetBindings(False)
                        End Try
                    End If
                End If
            End If
        End Sub

        ''' <summary>
        ''' Export writes the selected device's variables as CSV; if the selected node is not a
        ''' device, nothing happens.
        ''' </summary>
        Private Sub msFileEsporta_Click(sender As Object, e As EventArgs) Handles msFileEsporta.Click
            If IsNodoDispositivo(TV.SelectedNode) Then
                Dim dial As New SaveFileDialog
                dial.Filter = FilterCSV
                dial.FilterIndex = 1
                dial.RestoreDirectory = True

                If dial.ShowDialog() = DialogResult.OK Then
                    Try
                        FileUtils.WriteToFile(getExportStr(CType(TV.SelectedNode, NodoDispositivo).Dispositivo), dial.FileName, True)
                    Catch ex As Exception
                        mLandadorApplication.Logger.WriteError(ex.Message, True)
                    End Try
                End If
            End If
        End Sub

        ''' <summary>
        ''' Writes the header line, then one line per variable in the column order tryGetVarFromRow
        ''' reads back: name, refresh time, area, address, data type, bit, active, description. The
        ''' two enums are written by name so Enum.Parse can restore them. Attivo becomes "True" or
        ''' "False", which Boolean.TryParse accepts. Bit is written as stored, -1 for variables
        ''' without a bit.
        ''' </summary>
        Private Function getExportStr(disp As Landador.Driver.Dispositivo) As String
            Dim out As String = IMP_EXP_INTESTAZIONE & vbCrLf
            For Each v As Driver.Variabile In disp.Variabili
                out &= v.Name & IMP_EXP_SEP & CStr(v.RefreshTime) & IMP_EXP_SEP & CType(v.Tipo, Driver.ProtocolArea).ToString() & IMP_EXP_SEP &
                       v.Indirizzo & IMP_EXP_SEP & CType(v.TipoDati, Driver.ProtocolDataType).ToString() & IMP_EXP_SEP &
                       v.Bit & IMP_EXP_SEP & v.Attivo & IMP_EXP_SEP & v.Description & vbCrLf
            Next
            ' The text is built by repeated concatenation, one line per variable.
            Return out
        End Function

        Private Sub doImport(disp As Driver.Dispositivo, s As String)
            Dim firstSplitter As String() = {vbCrLf}
            ' Rows are split on CRLF only, and empty lines are dropped so a trailing newline or
            ' blank lines don't become rows. A file with LF-only line endings comes out as a
            ' single row.
            Dim rows As String() = s.Split(firstSplitter, StringSplitOptions.RemoveEmptyEntries)
            ' An empty or header-only file imports nothing and logs no error.
            If rows.Length < 2 Then
                Exit Sub
            End If
            ' The first row must equal the header exactly after trimming; otherwise nothing is
            ' imported.
            If rows(0).Trim() <> IMP_EXP_INTESTAZIONE Then ' Test intestazione
                mLandadorApplication.Logger.WriteError(Resources.TestiCommon.ImportErrorCSV, True)
                Exit Sub
            End If
            Dim secondSplitter As String() = {IMP_EXP_SEP}
            ' The expected column count comes from the header constant itself, so changing the
            ' header also changes the check applied to every row.
            Dim modelSize As Integer = IMP_EXP_INTESTAZIONE.Split(secondSplitter, StringSplitOptions.None).Length
            ' result lives across all rows. It remembers the last copy-dialog choice so that an
            ' 'All' choice answers later clashes without asking again.
            Dim cols As String(), row As Integer, result As frmMsgCopia.FormCopiaReturn = frmMsgCopia.FormCopiaReturn.Cancel, errorStr As String
            For row = 1 To rows.Length - 1
                ' row counts non-empty lines, with the header at 0. The first data row is
                ' therefore reported as row 1 in log messages, even if blank lines came before it
                ' in the file.
                cols = rows(row).Trim.Split(secondSplitter, StringSplitOptions.None)
                ' A row with the wrong column count is logged with its text and skipped, and the
                ' import goes on with the next row.
                If cols.Length <> modelSize Then ' Test lunghezza riga
                    mLandadorApplication.Logger.WriteError(
                        Resources.TestiCommon.ImportRow.FormatWith(row) & Resources.TestiCommon.ImportErrorNum & " - """ & rows(row) & """", True)
                    Continue For
                End If
                errorStr = String.Empty
                Dim var As Driver.Variabile = Nothing
                If tryGetVarFromRow(cols, var, errorStr) Then
                    ' A name clash with an existing variable of the device is resolved through the
                    ' copy dialog or a remembered 'All' choice.
                    If disp.IsPresent(var.Name) Then ' Verifica se aggiungere, sovrascrivere o rinominare
                        ' Mostra form solo se non e' gia stato scelto 'xxx For All'
                        If result = frmMsgCopia.FormCopiaReturn.Cancel OrElse
                            result = frmMsgCopia.FormCopiaReturn.Overwrite OrElse
                            result = frmMsgCopia.FormCopiaReturn.Rename OrElse
                            result = frmMsgCopia.FormCopiaReturn.Tralascia Then
                            ' The dialog is shown for the first clash and after single-row
                            ' choices, but not after OverwriteAll or RenameAll. Example: choosing
                            ' RenameAll on the first clash renames every later clashing row
                            ' silently. Tralascia matches neither branch below, so that row is
                            ' simply not imported.
                            result = frmMsgCopia.ShowFormCopia(var, True, Nothing)
                        End If
                        If result = frmMsgCopia.FormCopiaReturn.Cancel Then
                            ' Cancel stops the import at once; rows already added or overwritten
                            ' stay.
                            Exit Sub
                        End If
                        If result = frmMsgCopia.FormCopiaReturn.Overwrite OrElse result = frmMsgCopia.FormCopiaReturn.OverwriteAll Then ' Overwrite
                            ' Overwriting copies the imported settings onto the existing variable.
                            ' The same instance stays in the device with its name unchanged, so
                            ' commands that list it by name still find it.
                            Dim v As Driver.Variabile = disp.GetVariabile(var.Name)
                            v.RefreshTime = var.RefreshTime
                            v.Tipo = var.Tipo
                            v.Indirizzo = var.Indirizzo
                            v.TipoDati = var.TipoDati
                            v.Bit = var.Bit
                            v.Attivo = var.Attivo
                            v.Description = var.Description
                            mLandadorApplication.Logger.WriteInfo(Resources.TestiCommon.ImportModify.FormatWith(row, var.Name), True)
                        End If
                        If result = frmMsgCopia.FormCopiaReturn.Rename OrElse result = frmMsgCopia.FormCopiaReturn.RenameAll Then
                            ' The variable gets a unique name from the device before it is added,
                            ' so the existing one is left untouched.
                            var.Name = disp.GetUniqueVarName(var.Name)
                            disp.Variabili.Add(var)
                            mLandadorApplication.Logger.WriteInfo(Resources.TestiCommon.ImportAdd.FormatWith(row, var.Name), True)
                        End If
                    Else
                        disp.Variabili.Add(var)
                        mLandadorApplication.Logger.WriteInfo(Resources.TestiCommon.ImportAdd.FormatWith(row, var.Name), True)
                    End If
                Else ' Errore di lettura della riga
                    ' errorStr holds the reason set by tryGetVarFromRow for the first field that
                    ' failed.
                    mLandadorApplication.Logger.WriteError(Resources.TestiCommon.ImportRow.FormatWith(row) & errorStr & " - """ & rows(row) & """", True)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Validates the columns one at a time into a fresh variable. At the first bad field it
        ''' sets errorStr and returns False, and var is left unassigned. It reads cols(0) to
        ''' cols(7), so the caller must pass at least eight columns; doImport only passes rows whose
        ''' column count matches the header.
        ''' </summary>
        Private Function tryGetVarFromRow(cols As String(), ByRef var As Driver.Variabile, ByRef errorStr As String) As Boolean
            Dim out As New Driver.Variabile
            ' Name
            out.Name = cols(0).Trim()
            ' RefreshTime
            Dim refreshTime As Integer
            ' The refresh time must be an integer within RefreshTimeMin and RefreshTimeMax, both
            ' bounds included.
            If Integer.TryParse(cols(1).Trim(), refreshTime) Then
                If refreshTime < Driver.Variabile.RefreshTimeMin Then
                    errorStr = "RefreshTime < " & Driver.Variabile.RefreshTimeMin
                    Return False
                ElseIf refreshTime > Driver.Variabile.RefreshTimeMax Then
                    errorStr = "RefreshTime > " & Driver.Variabile.RefreshTimeMax
                    Return False
                End If
                out.RefreshTime = refreshTime
            Else
                errorStr = "RefreshTime" & Resources.TestiCommon.ImportErrorIntValue
                Return False
            End If
            ' Tipo
            Dim tipoArea As Driver.ProtocolArea
            Try
                ' Enum.Parse matches member names case-sensitively here and also accepts numeric
                ' strings. Any parse failure is reported as an incompatible type.
                tipoArea = CType([Enum].Parse(GetType(Driver.ProtocolArea), cols(2).Trim()), Driver.ProtocolArea)
            Catch ex As Exception ' Tipo non compatibile
                errorStr = Resources.TestiComuni.Tipo & Resources.TestiCommon.ImportErrorNotCompatible
                Return False
            End Try
            out.Tipo = tipoArea
            ' Indirizzo
            Dim indirizzo As Integer
            If Integer.TryParse(cols(3).Trim(), indirizzo) Then
                ' The address is accepted from 1 to 65536 inclusive; for example "0" is rejected
                ' and "65536" is accepted.
                If indirizzo < 1 Then
                    errorStr = Resources.TestiComuni.Indirizzo & " < 1"
                    Return False
                ElseIf indirizzo > 65536 Then
                    errorStr = Resources.TestiComuni.Indirizzo & " > 65536"
                    Return False
                End If
                out.Indirizzo = indirizzo
            Else
                errorStr = Resources.TestiComuni.Indirizzo & Resources.TestiCommon.ImportErrorIntValue
                Return False
            End If
            ' TipoDati
            Dim tipoDati As Driver.ProtocolDataType
            Try
                tipoDati = CType([Enum].Parse(GetType(Driver.ProtocolDataType), cols(4).Trim()), Driver.ProtocolDataType)
                ' Coil areas accept only TYPE_BOOLEAN. The Return inside the Try is not an
                ' exception, so the same message is produced whether the name is unknown or the
                ' type doesn't fit the area.
                If (out.Tipo = Driver.ProtocolArea.InputCoil OrElse out.Tipo = Driver.ProtocolArea.OutputCoil) AndAlso
                    tipoDati <> Driver.ProtocolDataType.TYPE_BOOLEAN Then
                    errorStr = Resources.TestiComuni.TipoDato & Resources.TestiCommon.ImportErrorNotCompatible
                    Return False
                End If
            Catch ex As Exception ' TipoDato non compatibile
                errorStr = Resources.TestiComuni.TipoDato & Resources.TestiCommon.ImportErrorNotCompatible
                Return False
            End Try
            out.TipoDati = tipoDati
            ' Bit
            If (out.Tipo = Driver.ProtocolArea.InputRegister OrElse out.Tipo = Driver.ProtocolArea.OutputRegister) AndAlso
                tipoDati = Driver.ProtocolDataType.TYPE_BOOLEAN Then
                ' The bit column is read only for a boolean in a register area, and must be 0 to
                ' 15, one bit of a 16-bit register.
                Dim bit As Integer
                If Integer.TryParse(cols(5).Trim(), bit) Then
                    If bit < 0 Then
                        errorStr = "Bit < 0"
                        Return False
                    ElseIf bit > 15 Then
                        errorStr = "Bit > 15"
                        Return False
                    End If
                    out.Bit = bit
                Else
                    errorStr = "Bit" & Resources.TestiCommon.ImportErrorIntValue
                    Return False
                End If
            Else
                ' In every other case the bit column is ignored, even if it is not numeric, and -1
                ' is stored to mean no bit.
                out.Bit = -1
            End If
            ' Attivo
            Dim attivo As Boolean
            ' Boolean.TryParse accepts "True" or "False" in any case, with surrounding spaces, but
            ' not "1" or "0".
            If Boolean.TryParse(cols(6).Trim(), attivo) Then
                out.Attivo = attivo
            Else
                errorStr = Resources.TestiCommon.ImportErrorActive
                Return False
            End If
            ' Description
            out.Description = cols(7).Trim

            ' var is assigned only here, after every field has passed.
            var = out
            Return True
        End Function

        ''' <summary>
        ''' Creates a new project only when checkModificato allows it. The old project is disposed,
        ''' the tree and grids are cleared, and then the new project is assigned.
        ''' </summary>
        Private Sub fileNuovo()
            With mLandadorApplication
                ' Verifica modifiche
                If checkModificato() Then
                    ' Disposed prima progetto esistente
                    .Progetto.Dispose()

                    ' Reset
                    mNomeFile = NO_NAME
                    .VariableProjectName.Value = Resources.TestiCommon.SenzaNome
                    TV.Nodes.Clear()
                    AggiornaGrids()

                    ' Nuovo progetto
                    .Progetto = New Driver.Project

                    ' A new project takes its date-time format index from the application
                    ' settings.
                    .Progetto.OpzioniProgetto.DateTimeFormat.Index = .Setting.DateTimeFormat.Index

                    ' Creating the project is not an edit, so the flag is cleared before the tree
                    ' is rebuilt.
                    .Modificato = False

                    ' Aggiorna TreeViev
                    updateTV()
                End If
            End With
        End Sub

        ''' <summary>
        ''' Returns False when the dialog is cancelled or the save fails. When a file is already
        ''' known, the dialog opens in its folder with its name filled in.
        ''' </summary>
        Private Function fileSalvaConNome() As Boolean
            Dim dial As New SaveFileDialog
            dial.Filter = getExtensionFilter()
            ' FilterIndex 2 preselects the second entry of the filter string from
            ' getExtensionFilter.
            dial.FilterIndex = 2
            dial.RestoreDirectory = True

            If mNomeFile <> NO_NAME Then
                dial.InitialDirectory = System.IO.Path.GetDirectoryName(mNomeFile)
                dial.FileName = System.IO.Path.GetFileNameWithoutExtension(mNomeFile)
            End If
            If dial.ShowDialog() = DialogResult.OK Then
                ' mNomeFile takes the new path before saving, so it keeps that path even if the
                ' save then fails.
                mNomeFile = dial.FileName
                Return fileSalva(mNomeFile)
            Else
                dial = Nothing
                Return False
            End If
        End Function

        ''' <summary>
        ''' A project without a file name goes through the Save As dialog; otherwise it is saved to
        ''' its current path.
        ''' </summary>
        Private Function fileSalva() As Boolean
            If mNomeFile = NO_NAME Then
                Return fileSalvaConNome()
            Else
                Return fileSalva(mNomeFile)
            End If
        End Function

        ''' <summary>
        ''' After a successful save, the window title value and the recent-files list are updated
        ''' and the modified flag is cleared. On failure, the full exception is logged, an error box
        ''' is shown and False is returned, and Modificato is left as it was.
        ''' </summary>
        Private Function fileSalva(ByVal file As String) As Boolean
            With mLandadorApplication
                Try
                    .Progetto.Save(file)

                    .VariableProjectName.Value = file
                    .Modificato = False

                    Me.aggiornaFileRecenti(file)

                    .Logger.WriteInfo(Resources.TestiCommon.ProjectSaved.FormatWith(.Progetto.File), True)
                Catch ex As Exception
                    .Logger.WriteException(ex.ToString, True)
                    MessageBox.Show(Resources.TestiCommon.ErrorWriteFile, "Modnet to Modbus", MessageBoxButtons.OK, _
                                    MessageBoxIcon.Error)
                    Return False
                End Try

            End With
            Return True
        End Function

        ''' <summary>
        ''' Returns True when there are no changes, when the user answers No (the changes are
        ''' discarded), or when the user answers Yes and the save succeeds. Returns False on Cancel,
        ''' when the save fails, or when the Save As dialog is cancelled.
        ''' </summary>
        Private Function checkModificato() As Boolean
            If mLandadorApplication.Modificato Then
                Select Case MessageBox.Show(Resources.TestiCommon.strModifiche, Resources.TestiCommon.strModifiche, MessageBoxButtons.YesNoCancel, _
                                            MessageBoxIcon.Information)
                    Case DialogResult.Cancel
                        Return False
                    Case DialogResult.Yes
                        Return fileSalva()
                End Select
            End If
            Return True
        End Function

        Private Sub fileApri(ByVal f As String)
            If checkModificato() Then
                ' The user has already answered, so the flag is cleared to stop fileNuovo's own
                ' checkModificato from asking a second time.
                mLandadorApplication.Modificato = False

                Cursor.Current = Cursors.WaitCursor
                fileNuovo()

                ' If loading fails, a blank project takes its place. The flag is cleared again
                ' first so fileNuovo does not prompt.
                If Not leggiFileConfigurazione(f) Then
                    mLandadorApplication.Modificato = False
                    fileNuovo()
                End If

                ' The tree is rebuilt here because a successful load replaces Progetto without
                ' touching the tree.
                updateTV()
                Cursor.Current = Cursors.Default
            End If
        End Sub

        Private Function leggiFileConfigurazione(ByVal file As String) As Boolean
            With mLandadorApplication
                Try
                    ' Progetto and mNomeFile change only if Restore returns. If it throws, the
                    ' project created by fileNuovo stays.
                    .Progetto = Driver.Project.Restore(file)
                    mNomeFile = file

                    .VariableProjectName.Value = file
                    .Modificato = False
                    Me.aggiornaFileRecenti(file)

                    ' Refreshes the date-time format display from the loaded project's options.
                    updateDateTimeFormat()

                    .Logger.WriteInfo(Resources.TestiCommon.ProjectLoad.FormatWith(file), True)

                    Return True
                Catch ex As Exception
                    .Logger.WriteError(ex.Message, True)
                    MessageBox.Show(Resources.TestiCommon.ErrorReadFile, "Modnet to Modbus", MessageBoxButtons.OK, _
                                    MessageBoxIcon.Error)
                    Return False
                End Try
            End With
        End Function

#End Region

#Region "Menu edit -------------------------------------------------------------------------------"

        ''' <summary>
        ''' Opens the properties of whatever has focus; in the grids, only the top row of the
        ''' selection is used.
        ''' </summary>
        Private Sub msEditProprietà_Click(sender As System.Object, e As System.EventArgs) Handles msEditProprietà.Click
            If Me.ActiveControl Is TV Then
                TV_Proprietà()
            ElseIf Me.ActiveControl Is grdVariabili Then
                varPropertyFromRow(grdVariabili.Selection.TopRow)
            ElseIf Me.ActiveControl Is grdConnessioni Then
                TV_Proprietà()
            ElseIf Me.ActiveControl Is grdDisp Then
                dispPropertyFromRow(grdDisp.Selection.TopRow)
            ElseIf Me.ActiveControl Is grdCommand Then
                cmdPropertyFromRow(grdCommand.Selection.TopRow)
            End If
        End Sub

        ''' <summary>
        ''' Deletes from whichever control has focus, chosen by its Name. Every branch marks the
        ''' project as modified, and CheckMappings runs afterwards even when no branch matched. Any
        ''' exception is only logged.
        ''' </summary>
        Private Sub msEditElimina_Click(sender As Object, e As EventArgs) Handles msEditElimina.Click
            Try
                Select Case Me.ActiveControl.Name
                    Case "TV"

                        Dim n As TreeNode = TV.SelectedNode
                        ' This Return exits the whole Sub, so CheckMappings is skipped when no
                        ' node is selected.
                        If n Is Nothing Then Return

                        ' Any node that is not a connection is treated as a device node.
                        If IsNodoConnessione(n) Then
                            eliminaConnessione(n)
                            ' The grids are refreshed here only once the last connection is gone.
                            If TV.Nodes.Count = 0 Then
                                AggiornaGrids()
                            End If
                        Else
                            eliminaDispositivo(n)
                        End If
                        mLandadorApplication.Modificato = True
                    Case "grdVariabili"
                        Dim sel As C1.Win.C1FlexGrid.CellRange = grdVariabili.Selection
                        If sel.IsValid Then
                            ' Rows are visited from bottom to top, so removing a variable doesn't
                            ' shift the indices of selected rows not yet visited.
                            For row As Integer = sel.BottomRow To sel.TopRow Step -1
                                Dim var As Driver.Variabile = _
                                    CType(grdVariabili.Rows(row).DataSource, Driver.Variabile)
                                Dim disp As Driver.Dispositivo = var.Dispositivo
                                ' The name is removed from every command of the owning device, so
                                ' no command keeps listing a deleted variable.
                                For Each c As Driver.Command In disp.Commands
                                    If c.NomeVariabili.Contains(var.Name) Then
                                        c.NomeVariabili.Remove(var.Name)
                                    End If
                                Next
                                If mVariabili.Contains(var) Then
                                    mVariabili.Remove(var)
                                End If
                                disp.Variabili.Remove(var)
                            Next
                        End If
                        bsVariabile.ResetBindings(False)
                        mLandadorApplication.Modificato = True
                    Case "grdCommand"
                        Dim sel As C1.Win.C1FlexGrid.CellRange = grdCommand.Selection
                        If sel.IsValid Then
                            ' Commands are removed from the device selected in the tree, which
                            ' must be a device node.
                            Dim disp As Driver.Dispositivo = CType(TV.SelectedNode, NodoDispositivo).Dispositivo
                            For row As Integer = sel.BottomRow To sel.TopRow Step -1
                                disp.Commands.Remove(CType(grdCommand.Rows(row).DataSource, Driver.Command))
                            Next
                        End If
                        bsCommand.ResetBindings(False)
                        mLandadorApplication.Modificato = True
                    Case "grdDisp"
                        Dim sel As C1.Win.C1FlexGrid.CellRange = grdDisp.Selection
                        If sel.IsValid Then
                            ' The connection is read from the top selected row.
                            Dim conn As Driver.Connessione = _
                                CType(grdDisp.Rows(sel.TopRow).DataSource, Driver.Dispositivo).Connessione
                            GetNodoConnessione(conn)
                            For row As Integer = sel.BottomRow To sel.TopRow Step -1
                                eliminaDispositivo(GetNodoDispositivo(CType(grdDisp.Rows(row).DataSource, Driver.Dispositivo)))
                            Next
                        End If
                        bsConnessione.ResetBindings(False)
                        mLandadorApplication.Modificato = True
                    Case "grdConnessioni"
                        Dim sel As C1.Win.C1FlexGrid.CellRange = grdConnessioni.Selection
                        If sel.IsValid Then
                            For row As Integer = sel.BottomRow To sel.TopRow Step -1
                                ' Each selected connection is deleted together with its devices
                                ' and its tree node.
                                eliminaConnessione(GetNodoConnessione(CType(grdConnessioni.Rows(row).DataSource, Driver.Connessione)))
                            Next

                        End If
                        bsConnessione.ResetBindings(False)
                        mLandadorApplication.Modificato = True
                End Select
                mLandadorApplication.Progetto.CheckMappings()
            Catch ex As Exception
                mLandadorApplication.Logger.WriteException(ex.ToString, True)
            End Try
        End Sub

        ''' <summary>
        ''' Removes the device from its connection and its node from the parent node, keeping the
        ''' model and the tree in step. The node must have a parent.
        ''' </summary>
        Private Sub eliminaDispositivo(ByVal nodoDisp As NodoDispositivo)
            Dim disp As Landador.Driver.Dispositivo = nodoDisp.Dispositivo
            disp.Connessione.Dispositivi.Remove(disp)
            nodoDisp.Parent.Nodes.Remove(nodoDisp)
        End Sub

        Private Sub eliminaConnessione(ByVal nodoConn As NodoConnessione)
            ' Index 0 is used each time because every call removes that node and the next one
            ' moves up. The count is fixed at the start, so 3 child nodes mean three removals of
            ' Nodes(0).
            For i As Integer = 0 To nodoConn.Nodes.Count - 1
                eliminaDispositivo(nodoConn.Nodes(0))
            Next
            Me.mLandadorApplication.Progetto.Connessioni.Remove(nodoConn.Connessione)
            TV.Nodes.Remove(nodoConn)
        End Sub

        ''' <summary>
        ''' The clipboard is emptied first, so it holds items from a single selection. They are deep
        ''' clones, so later edits to the originals don't change what gets pasted.
        ''' </summary>
        Private Sub msEditCopia_Click(sender As System.Object, e As System.EventArgs) Handles msEditCopia.Click
            mAppunti.Clear()
            Select Case getSelectedControl()
                Case SelectedControl.TV_Connection
                    Dim nodoConn As NodoConnessione = TV.SelectedNode
                    mAppunti.Add(nodoConn.Connessione.DeepClone)

                Case SelectedControl.TV_Device
                    Dim nodoDisp As NodoDispositivo = TV.SelectedNode
                    mAppunti.Add(nodoDisp.Dispositivo.DeepClone)

                Case SelectedControl.DeviceVar
                    Dim vars As Driver.Variabile() = SelectedVars
                    For i As Integer = 0 To vars.Length - 1
                        mAppunti.Add(vars(i).DeepClone())
                    Next

                Case SelectedControl.ConnDevice
                    Dim disps As Driver.Dispositivo() = SelectedDisp
                    For i As Integer = 0 To disps.Length - 1
                        mAppunti.Add(disps(i).DeepClone())
                    Next
            End Select
            aggiornaMenuEdit()
        End Sub

        ''' <summary>
        ''' Cut is Copy followed by Delete. It runs only when the variable grid has a valid
        ''' selection, and Delete then acts on whichever control has focus.
        ''' </summary>
        Private Sub msEditTaglia_Click(sender As System.Object, e As System.EventArgs) Handles msEditTaglia.Click
            If grdVariabili.Selection.IsValid Then
                msEditCopia.PerformClick()
                msEditElimina.PerformClick()
            End If
        End Sub

        ''' <summary>
        ''' The type of the first clipboard item decides what is pasted. For connections and devices
        ''' only that first item is used. Every paste clones again, so the same clipboard can be
        ''' pasted several times.
        ''' </summary>
        Private Sub msEditIncolla_Click(sender As System.Object, e As System.EventArgs) Handles msEditIncolla.Click
            If mAppunti.Count = 0 OrElse TV.SelectedNode Is Nothing Then Exit Sub
            Dim disp As Driver.Dispositivo
            Dim conn As Driver.Connessione
            Dim var As Driver.Variabile = Nothing
            ' The match is on the simple type name.
            Select Case mAppunti(0).GetType.Name
                Case "Connessione"
                    conn = TryCast(mAppunti(0), Driver.Connessione).DeepClone()
                    conn.Name = mLandadorApplication.Progetto.GetUniqueConnName(conn.Name)
                    AddConnessione(conn)
                Case "Dispositivo"
                    disp = TryCast(mAppunti(0), Driver.Dispositivo).DeepClone()
                    ' A device is pasted into the selected connection or, when a device is
                    ' selected, into its parent connection, with a name made unique within that
                    ' connection.
                    If IsNodoConnessione(TV.SelectedNode) Then
                        conn = CType(TV.SelectedNode, NodoConnessione).Connessione
                    Else
                        conn = CType(TV.SelectedNode.Parent, NodoConnessione).Connessione
                    End If
                    disp.Name = conn.GetUniqueDispName(disp.Name)
                    AddDispositivo(conn, disp)
                Case "Variabile"
                    ' Variables can only be pasted into a device node; with a connection selected,
                    ' nothing happens.
                    If IsNodoConnessione(TV.SelectedNode) Then
                        Exit Sub
                    End If
                    disp = CType(TV.SelectedNode, NodoDispositivo).Dispositivo
                    For Each v As Driver.Variabile In mAppunti
                        var = v.DeepClone()
                        var.Name = disp.GetUniqueVarName(var.Name)
                        disp.Variabili.Add(var)
                    Next
                    bsVariabile.ResetBindings(False)
                    ' After rebinding, the last pasted variable is selected in the grid, but only
                    ' if it has a grid index.
                    If var IsNot Nothing AndAlso var.Index <> -1 Then ' Se l'ultima var incollata è stata aggiunta nel grid
                        GridSelection(var.Index + 1)
                    End If
                Case Else
                    Exit Sub
            End Select
            ' Reached only when something was pasted; the early exits above leave the flag
            ' unchanged.
            mLandadorApplication.Modificato = True
        End Sub

        ''' <summary>
        ''' Adds the connection to the project and builds its node with one child node per device.
        ''' Each device's Connessione is pointed back at conn, which a cloned connection's devices
        ''' need.
        ''' </summary>
        Public Sub AddConnessione(ByVal conn As Driver.Connessione)
            mLandadorApplication.Progetto.Connessioni.Add(conn)

            Dim nodoConn As New NodoConnessione(conn)
            TV.Nodes.Add(nodoConn)

            Dim nodoDisp As NodoDispositivo
            For Each disp As Driver.Dispositivo In conn.Dispositivi
                disp.Connessione = conn
                nodoDisp = New NodoDispositivo(disp)
                nodoConn.Nodes.Add(nodoDisp)
            Next
            nodoConn.Expand()
            bsConnessione.ResetBindings(False)
        End Sub

        ''' <summary>
        ''' The back-reference is set before GetNodoConnessione, which finds the parent node through
        ''' disp.Connessione. Both the device node and its connection node are expanded so the new
        ''' device is visible.
        ''' </summary>
        Public Sub AddDispositivo(ByVal conn As Driver.Connessione, ByVal disp As Driver.Dispositivo)
            conn.Dispositivi.Add(disp)
            disp.Connessione = conn

            Dim nodoDisp As New NodoDispositivo(disp)
            Me.GetNodoConnessione(disp.Connessione).Nodes.Add(nodoDisp)

            nodoDisp.Expand()
            GetNodoConnessione(disp.Connessione).Expand()

            bsDispositivo.ResetBindings(False)
        End Sub
#End Region

    End Class

End Namespace
