' Sets up the main window's grid headers, the log toggles, the Modbus slave and database windows
' with their mapping dialogs, and the startup sequence run when the form loads. The column enums
' give fixed positions that setGridCaptionName uses to put localized captions on the grids. Each
' setup or mapping dialog is loaded with its saved settings, and its settings are stored back once
' it closes; pressing OK opens the paired dialog through PerformClick. frm_Load restores menu
' states and window placement from mLandadorApplication.Setting, then either reopens the last
' project, optionally starting it, or creates a new one.
Imports System.IO
Imports Landador.Win32
Imports Landador.Utility
Imports Landador.Driver
Imports Landador.Risorse
Imports System.ComponentModel
Imports Landador.Utility.Helper
Imports Landador.Database.Logic

Namespace Finestre

    Partial Class frmMain
        Inherits System.Windows.Forms.Form
        Implements ILandadorFormMain

#Region "Impostazione Colonne Grid"

        ''' <summary>
        ''' Values match the grid column indexes. Changing the order here or in the grid means
        ''' updating both.
        ''' </summary>
        Private Enum grdConnessioniCols
            Status = 0
            Name = 1
            TipoConnessione = 2
            HostRemoto = 3
            PortaRemota = 4
            PortaCOM = 5
            Attivo = 6
            Description = 7
        End Enum

        ''' <summary>
        ''' Column positions of grdDisp; a value must match its grid column index, as for the
        ''' connections grid.
        ''' </summary>
        Private Enum grdDispositiviCols
            Status = 0
            Name = 1
            Attivo = 2
            Indirizzo = 3
            Timeout = 4
            RefreshTime = 5
            AbilitaRefreshTime = 6
            Description = 7
        End Enum

        ''' <summary>
        ''' Column positions of grdVariabili; reordering the grid's columns requires renumbering
        ''' these values too.
        ''' </summary>
        Private Enum grdVariabiliCols
            Status = 0
            Dispositivo = 1
            Name = 2
            Valore = 3
            NuovoValore = 4
            CurrentRefreshTime = 5
            LastReadTime = 6
            Tipo = 7
            Indirizzo = 8
            TipoDati = 9
            Bit = 10
            Scaled = 11
            Attivo = 12
            Sottoscritta = 13
            Description = 14
        End Enum
#End Region

        ''' <summary>
        ''' Only the listed columns get a caption, so others keep their existing header. These
        ''' include CurrentRefreshTime and Bit in grdVariabili, and Timeout and RefreshTime in
        ''' grdDisp.
        ''' </summary>
        Private Sub setGridCaptionName()
            With grdConnessioni
                .Cols.Item(grdConnessioniCols.Status).Caption = Risorse.TestiCommon.Status
                .Cols.Item(grdConnessioniCols.Name).Caption = Risorse.TestiComuni.Nome
                .Cols.Item(grdConnessioniCols.TipoConnessione).Caption = Risorse.TestiCommon.TipoConnessione
                .Cols.Item(grdConnessioniCols.HostRemoto).Caption = Risorse.TestiCommon.HostRemoto
                .Cols.Item(grdConnessioniCols.PortaRemota).Caption = Risorse.TestiCommon.PortaRemota
                .Cols.Item(grdConnessioniCols.PortaCOM).Caption = Risorse.TestiCommon.PortaCOM
                .Cols.Item(grdConnessioniCols.Attivo).Caption = Risorse.TestiComuni.Active
                .Cols.Item(grdConnessioniCols.Description).Caption = Risorse.TestiComuni.Descrizione
            End With

            With grdCommand
                ' grdCommand is addressed by column name, except column 3 which is addressed by
                ' index. Renaming a column breaks its lookup, and moving column 3 puts the
                ' start-address caption on the wrong column.
                .Cols("Name").Caption = Risorse.TestiCommon.PrimaVariabile
                .Cols(3).Caption = Risorse.TestiCommon.IndirizzoIniziale
                .Cols("Lunghezza").Caption = Risorse.TestiCommon.Lunghezza
                .Cols("TipoToString").Caption = Risorse.TestiComuni.Tipo
                .Cols("WriteOnFirstVar").Caption = Risorse.TestiCommon.WriteOnFirstVar
                .Cols("SingleVarWrite").Caption = Risorse.TestiCommon.SingleVarWrite
            End With

            With grdVariabili
                .Cols.Item(grdVariabiliCols.Status).Caption = Risorse.TestiCommon.Status
                .Cols.Item(grdVariabiliCols.Dispositivo).Caption = Risorse.TestiCommon.Dispositivo
                .Cols.Item(grdVariabiliCols.Name).Caption = Risorse.TestiComuni.Nome
                .Cols.Item(grdVariabiliCols.Valore).Caption = Risorse.TestiComuni.Valore
                .Cols.Item(grdVariabiliCols.NuovoValore).Caption = Risorse.TestiCommon.NuovoValore
                .Cols.Item(grdVariabiliCols.LastReadTime).Caption = Risorse.TestiCommon.LastReadTime
                .Cols.Item(grdVariabiliCols.Tipo).Caption = Risorse.TestiComuni.Tipo
                .Cols.Item(grdVariabiliCols.Indirizzo).Caption = Risorse.TestiComuni.Indirizzo
                .Cols.Item(grdVariabiliCols.TipoDati).Caption = Risorse.TestiComuni.TipoDato
                .Cols.Item(grdVariabiliCols.Scaled).Caption = Risorse.TestiCommon.Scaled
                .Cols.Item(grdVariabiliCols.Attivo).Caption = Risorse.TestiComuni.Active
                .Cols.Item(grdVariabiliCols.Sottoscritta).Caption = Risorse.TestiCommon.Sottoscritto
                .Cols.Item(grdVariabiliCols.Description).Caption = Risorse.TestiComuni.Descrizione
            End With
            With grdDisp
                .Cols.Item(grdDispositiviCols.Status).Caption = Risorse.TestiCommon.Status
                .Cols.Item(grdDispositiviCols.Name).Caption = Risorse.TestiComuni.Nome
                .Cols.Item(grdDispositiviCols.Attivo).Caption = Risorse.TestiComuni.Active
                .Cols.Item(grdDispositiviCols.Indirizzo).Caption = Risorse.TestiComuni.Indirizzo
                .Cols.Item(grdDispositiviCols.AbilitaRefreshTime).Caption = Risorse.TestiCommon.EnableRefreshTime
                .Cols.Item(grdDispositiviCols.Description).Caption = Risorse.TestiComuni.Descrizione
            End With

        End Sub

#Region "Tasti di Abilitazione Log"

        ''' <summary>
        ''' The Static counter survives between calls and is never cleared by other keys, so the
        ''' three Ctrl+T presses need not be consecutive. Presses 1 and 2 only count; press 3 resets
        ''' the counter to 0, flips modMain.Test and writes the new value to the trace log.
        ''' </summary>
        Private Sub LogOutput_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
            Static Contatore As Integer = 0
            If e.Control AndAlso e.KeyCode = Keys.T Then
                Contatore += 1
                If Contatore >= 3 Then
                    Contatore = 0
                    modMain.Test = Not modMain.Test
                    mLandadorApplication.Logger.WriteTrace("Test: " & modMain.Test.ToString, True)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Flips LogEnabled on the object behind the selected tree node. Nothing happens when no
        ''' node is selected.
        ''' </summary>
        Private Sub cmLogSingolo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmLogSingolo.Click
            Dim oNode As TreeNode
            oNode = TV.SelectedNode
            If oNode IsNot Nothing Then
                If IsNodoConnessione(oNode) Then
                    With DirectCast(oNode, NodoConnessione).Connessione
                        .LogEnabled = Not .LogEnabled
                    End With
                Else
                    With DirectCast(oNode, NodoDispositivo).Dispositivo
                        .LogEnabled = Not .LogEnabled
                    End With
                End If
            End If

        End Sub

        Private Sub cmLogAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmLogAll.Click
            mLandadorApplication.SetLogAll()
        End Sub
#End Region

#Region "Utility"

        ''' <summary>
        ''' Shared by the menu item and the toolbar button. Saved window settings are applied only
        ''' when present, so the first use keeps the form's defaults.
        ''' </summary>
        Private Sub msAddModbusSlave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles msAddModbusSlave.Click, tsModbusSlave.Click
            Dim frmAgg As New ModbusUI.frmMBSlave(New ModbusSlaveApplication(mLandadorApplication))

            If mLandadorApplication.Setting.SettingsFinestraMBSlave IsNot Nothing Then
                frmAgg.Impostazioni = mLandadorApplication.Setting.SettingsFinestraMBSlave
            End If

            ' The OK result is read before the form is disposed. The settings are stored back
            ' whatever the result, so changes made before Cancel are kept too.
            Dim DoMapping As Boolean = (frmAgg.ShowDialog(Me) = Windows.Forms.DialogResult.OK)
            mLandadorApplication.Setting.SettingsFinestraMBSlave = frmAgg.Impostazioni
            frmAgg.Dispose()

            ' Rechecks the project's mappings after the slave window closes, because the window
            ' may have changed data the mappings refer to.
            mLandadorApplication.Progetto.CheckMappings()

            If DoMapping Then
                ' OK in the slave window opens the mapping dialog.
                msAddMapping.PerformClick()
            End If

        End Sub

        ''' <summary>
        ''' OK in the mapping dialog opens the slave window again, so the two handlers keep
        ''' alternating for as long as the user confirms with OK.
        ''' </summary>
        Private Sub msAddMapping_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles msAddMapping.Click, tsMapping.Click
            With mLandadorApplication
                Dim SettingDialog As New frmModbusMapping(mLandadorApplication)

                If .Setting.MBSlaveMappingSetting IsNot Nothing Then
                    SettingDialog.Setting = .Setting.MBSlaveMappingSetting
                End If
                Dim DoModbusSlave As DialogResult = SettingDialog.ShowDialog(Me)
                .Setting.MBSlaveMappingSetting = SettingDialog.Setting
                SettingDialog.Dispose()
                ' The dialog is disposed before PerformClick, so the next dialog opens with this
                ' one already released.
                If DoModbusSlave = Windows.Forms.DialogResult.OK Then msAddModbusSlave.PerformClick()
            End With
        End Sub

        ''' <summary>
        ''' Follows the same pattern as the Modbus slave window: load saved settings, show modally,
        ''' store settings, dispose, then recheck mappings.
        ''' </summary>
        Private Sub msAddDatabase_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles msAddDatabase.Click, tsDatabase.Click
            Dim frmAgg As New Landador.Database.Finestre.frmDatabaseMain
            If mLandadorApplication.Setting.SettingsFinestraDatabase IsNot Nothing Then
                frmAgg.Impostazioni = mLandadorApplication.Setting.SettingsFinestraDatabase
            End If

            Dim DoMapping As Boolean = (frmAgg.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK)
            mLandadorApplication.Setting.SettingsFinestraDatabase = frmAgg.Impostazioni
            frmAgg.Dispose()

            mLandadorApplication.Progetto.CheckMappings()

            ' OK in the database window opens the database mapping dialog.
            If DoMapping Then
                msAddMappingDatabase.PerformClick()
            End If

        End Sub

        ''' <summary>
        ''' OK here opens the database window again through msAddDatabase.
        ''' </summary>
        Private Sub msAddMappingDatabase_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles msAddMappingDatabase.Click, tsMappingDatabase.Click
            With mLandadorApplication
                Dim SettingDialog As New frmDatabaseMapping(mLandadorApplication)

                If .Setting.DatabaseMappingSetting IsNot Nothing Then
                    SettingDialog.Setting = .Setting.DatabaseMappingSetting
                End If
                Dim DoDatabaseData As DialogResult = SettingDialog.ShowDialog(Me)
                .Setting.DatabaseMappingSetting = SettingDialog.Setting
                SettingDialog.Dispose()
                If DoDatabaseData = Windows.Forms.DialogResult.OK Then msAddDatabase.PerformClick()
            End With
        End Sub

#End Region

        ''' <summary>
        ''' Runs the license check each time the Help menu opens. The awaited result is not used
        ''' here.
        ''' </summary>
        Private Async Sub msAiuto_DropDownOpened(sender As Object, e As EventArgs) Handles msAiuto.DropDownOpened
            Await mLandadorApplication.License.CheckIfLicenseIsValid()
        End Sub

        ''' <summary>
        ''' The menu icons, init and rendering run first, so later steps can read menu items and
        ''' Setting.
        ''' </summary>
        Private Async Sub frm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
            loadMenuIcons(False)
            init()
            rendering()

            ' The DBF generation item is always hidden. The import and export items and their
            ' separator are shown only when AssemblyVersion.ImportEnabled is true.
            msFileGeneraDBF.Visible = False
            msFileSep2.Visible = AssemblyVersion.ImportEnabled
            msFileImporta.Visible = AssemblyVersion.ImportEnabled
            msFileEsporta.Visible = AssemblyVersion.ImportEnabled

            With mLandadorApplication.Setting
                FileRecenti = .FileRecenti
                msStrumentiAvvio.Checked = .Avviato
                msStrumentiExitWithNoClient.Checked = False
                ' When reloading the last project is enabled but the recent list is empty or its
                ' first file no longer exists, both CaricaUltimaConf and AvviaRidotto are switched
                ' off. A missing file therefore also cancels the reduced start.
                If .CaricaUltimaConf Then
                    If .FileRecenti.Count > 0 AndAlso File.Exists(.FileRecenti(0).ToString) Then
                        ' The first entry of FileRecenti is treated as the last project opened.
                        mNomeFile = .FileRecenti(0).ToString
                    Else
                        .CaricaUltimaConf = False
                        .AvviaRidotto = False
                    End If
                End If
                msStrumentiUltimoProgetto.Checked = .CaricaUltimaConf
                msStrumentiRidotto.Checked = .AvviaRidotto
                msStrumentiSimulation.Checked = .Simulation
                msStrumentiTopMost.Checked = .TopMost
                TopMost = .TopMost
            End With

            With mLandadorApplication
                .InitTags()
                ' A reduced start moves the window to -32000,-32000, off the visible screen, with
                ' a Normal state. Saved placement is not applied and mSettingsReaded is not set in
                ' this branch.
                If .Setting.AvviaRidotto Then
                    Left = -32000
                    Top = -32000
                    WindowState = FormWindowState.Normal
                Else
                    mSettingsReaded = True
                    ' Any exception while applying the saved placement is ignored, so loading
                    ' continues to the project step.
                    Try
                        If .Setting.SettingsFinestra IsNot Nothing Then
                            StartPosition = FormStartPosition.Manual
                            Impostazioni = .Setting.SettingsFinestra
                        Else
                            ' With no saved placement, Windows chooses the position.
                            StartPosition = FormStartPosition.WindowsDefaultLocation
                            WindowState = FormWindowState.Normal
                        End If
                    Catch ex As Exception
                    End Try
                End If
            End With

            ' mNomeFile is opened only if it still exists. msStart is clicked afterwards only when
            ' starting automatically is also checked; otherwise a new empty project is created.
            If msStrumentiUltimoProgetto.Checked AndAlso File.Exists(mNomeFile) Then
                fileApri(mNomeFile)
                If msStrumentiAvvio.Checked AndAlso msStrumentiUltimoProgetto.Checked Then
                    msStart.PerformClick()
                End If
            Else
                fileNuovo()
            End If
        End Sub

    End Class

End Namespace
