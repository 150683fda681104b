' The main form's partial code sets up its look and grids at startup, keeps menus and the status
' bar in step with the driver state, and handles closing the window. init configures images, data
' maps and hidden items, then ends with setLanguage, which reapplies texts, icons, menus and grids
' and finishes with rendering. A one-second timer refreshes the clock, the simulation label, the
' device counters and the tag totals. aggiornaMenu and aggiornaMenuEdit enable commands from
' mLandadorApplication.DriverAvviato, the focused control and the clipboard list mAppunti.
' frm_Closing saves settings and then either exits or stops the driver, and TimerChiusura_Tick
' carries out a delayed exit.
Imports System.Globalization
Imports System.Threading
Imports Landador.Driver

Namespace Finestre

    Partial Class frmMain
        Inherits System.Windows.Forms.Form
        Implements Landador.ILandadorFormMain

        ''' <summary>
        ''' Installs the Office 2007 renderer globally, gives the status strip its own renderer with
        ''' AlterColor off, and derives the form, menu, status strip and splitter colours from the
        ''' global toolstrip's top background colour.
        ''' </summary>
        Private Sub rendering()
            Controlli.Renderer.Utils.SetManagerRenderer(Controlli.Renderer.Utils.RendererType.Office_2007)
            ' Reads back the renderer installed by the call above; the conversion expects an
            ' Office2007Renderer, so the global renderer must be set first.
            Dim r As Controlli.Renderer.Office2007Renderer = System.Windows.Forms.ToolStripManager.Renderer
            Dim r2 As New Controlli.Renderer.Office2007Renderer
            r2.AlterColor = False
            ss.Renderer = r2
            slOra.ForeColor = r2.OverrideColor
            slData.ForeColor = r2.OverrideColor
            slVer.ForeColor = r2.OverrideColor
            ' c is reused below as the back colour of the form, menu and status strip, and is
            ' darkened by 30 for the splitter.
            Dim c As Color = r.Toolstrip.BackgroundTop
            Splitter.BackColor = Controlli.Drawing.Colors.DarkColor(c, 30)
            With grdConnessioni.Styles
                .EmptyArea.BackColor = SystemColors.Window
                .Normal.Border.Color = SystemColors.ControlDark
            End With
            With grdDisp.Styles
                .EmptyArea.BackColor = SystemColors.Window
                .Normal.Border.Color = SystemColors.ControlDark
            End With
            With grdVariabili.Styles
                .EmptyArea.BackColor = SystemColors.Window
                .Normal.Border.Color = SystemColors.ControlDark
            End With
            With grdCommand.Styles
                .EmptyArea.BackColor = SystemColors.Window
                .Normal.Border.Color = SystemColors.ControlDark
            End With
            Me.BackColor = c
            mnuStrip.BackColor = c
            ss.BackColor = c
            LogControl.HeaderBackColor = Controlli.ListViewEx.DefaultHeaderBackColor
        End Sub

        ''' <summary>
        ''' One-time form setup: icons, header heights, state image maps, the connection-type data
        ''' map and hidden items; setLanguage comes last because it refreshes menus and grids that
        ''' this setup has prepared.
        ''' </summary>
        Private Sub init()
            Icon = Landador.AssemblyVersion.Icon
            NI.Icon = Icon
            MyImageList1.ImageList.Images.Add("AppIcon", Icon)
            SetText()

            ' Back colour for editable columns.
            mColoreColonneModificabili = Color.LemonChiffon
            ' Taken from the Name column before any column is recoloured, so it holds the grid's
            ' default back colour.
            mColoreStandard = grdVariabili.Cols(grdVariabiliCols.Name).Style.BackColor
            Me.TabControl.Dock = DockStyle.Fill
            grdVariabili.Dock = DockStyle.Fill
            grdDisp.Dock = DockStyle.Fill
            grdCommand.Dock = DockStyle.Fill
            grdConnessioni.Dock = DockStyle.Fill
            ' Makes the first row 20% taller in every grid. CInt rounds, so 21 px becomes 25
            ' (25.2), and 20 px becomes 24.
            Dim nH As Integer = CInt(grdVariabili.Rows(0).HeightDisplay * 1.2)
            grdVariabili.Rows(0).HeightDisplay = nH
            grdConnessioni.Rows(0).HeightDisplay = nH
            grdDisp.Rows(0).HeightDisplay = nH
            grdCommand.Rows(0).HeightDisplay = nH

            ' Maps each StatoEnum value to the image whose key is the enum's name, for example
            ' Connesso to the image keyed "Connesso". The status columns below share this map.
            With mImgVariableMap
                .Add(StatoEnum.Disconnesso, MyImageList1.ImageList.Images(StatoEnum.Disconnesso.ToString))
                .Add(StatoEnum.Connesso, MyImageList1.ImageList.Images(StatoEnum.Connesso.ToString))
                .Add(StatoEnum.Errore, MyImageList1.ImageList.Images(StatoEnum.Errore.ToString))
                .Add(StatoEnum.Indefinito, MyImageList1.ImageList.Images(StatoEnum.Indefinito.ToString))
                .Add(StatoEnum.LastKnowValue, MyImageList1.ImageList.Images(StatoEnum.LastKnowValue.ToString))
            End With
            ' The Status column shows only the state icon, centred, with no text.
            With grdVariabili.Cols(grdVariabiliCols.Status)
                .ImageMap = mImgVariableMap
                .ImageAndText = False
                .ImageAlign = C1.Win.C1FlexGrid.ImageAlignEnum.CenterCenter
            End With
            With grdDisp.Cols(grdDispositiviCols.Status)
                .ImageMap = mImgVariableMap
                .ImageAndText = False
                .ImageAlign = C1.Win.C1FlexGrid.ImageAlignEnum.CenterCenter
            End With
            With grdConnessioni.Cols(grdConnessioniCols.Status)
                .ImageMap = mImgVariableMap
                .ImageAndText = False
                .ImageAlign = C1.Win.C1FlexGrid.ImageAlignEnum.CenterCenter
            End With

            ' Maps each configured connection-type ID, cast to TipiConnessione, to its display
            ' name. Hashtable.Add throws ArgumentException if two entries share an ID.
            Dim col As New Hashtable
            With mLandadorApplication.Config
                For i As Integer = 0 To .TipoConnessione.Count - 1
                    col.Add(CType(.TipoConnessione(i).ID, TipiConnessione), .TipoConnessione(i).Nome)
                Next
            End With
            ' With the DataMap set, the TipoConnessione column shows the type's name in place of
            ' its enum value.
            grdConnessioni.Cols("TipoConnessione").DataMap = col
            With grdVariabili
                .Cols(grdVariabiliCols.Dispositivo).Visible = False
                .Cols(grdVariabiliCols.NuovoValore).Visible = False
            End With
            msStrumentiOpzioniOPC.Visible = False
            grdVariabili.Cols(grdVariabiliCols.Sottoscritta).Visible = False
            msStrumentiExitWithNoClient.Visible = False
            Me.TabControl.TabPages.Remove(Me.tpStato)
            ' Runs after all grid setup, because setLanguage calls aggiornaMenu, AggiornaGrids and
            ' rendering.
            setLanguage(mLandadorApplication.Setting.Language)
        End Sub
        ''' <summary>
        ''' Copies the project's date/time format into the logger and into the settings that
        ''' updateDataOra reads on every timer tick.
        ''' </summary>
        Private Sub UpdateDateTimeFormat() Implements ILandadorFormMain.UpdateDateTimeFormat
            With mLandadorApplication
                .Logger.DateTimeFormat = .Progetto.OpzioniProgetto.DateTimeFormat.DateTimeMs
                .Setting.DateTimeFormat.Index = .Progetto.OpzioniProgetto.DateTimeFormat.Index
            End With
        End Sub

        ''' <summary>
        ''' Save-and-exit sequence: the user confirms unsaved changes, settings are written, then
        ''' the form exits, stops the driver, or defers exit to mTimerChiusura.
        ''' </summary>
        Private Sub frm_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
            ' Mono's Application.Exit raises Closing again on this form: once the exit is decided it goes through.
            Static uscitaDecisa As Boolean
            If uscitaDecisa Then Exit Sub
            ' If checkModificato returns False, the close is cancelled before anything is saved.
            If checkModificato() = False Then
                e.Cancel = True
                Exit Sub
            End If
            With mLandadorApplication.Setting
                .SettingsLog = mLandadorApplication.Logger.Impostazioni
                ' Window settings are written back only when mSettingsReaded is set.
                If (mSettingsReaded) Then
                    .SettingsFinestra = Impostazioni
                End If
                .FileRecenti = FileRecenti
                'Salvataggio inpostazioni stato finestra e programma.
                .Avviato = msStrumentiAvvio.Checked
                .CaricaUltimaConf = msStrumentiUltimoProgetto.Checked
                .AvviaRidotto = msStrumentiRidotto.Checked
                .Simulation = msStrumentiSimulation.Checked
                .TopMost = msStrumentiTopMost.Checked
                .Save(mLandadorApplication.FileImpostazioni)
            End With

            With mLandadorApplication
                ' With clientConnessi at 0, a stopped driver leads to an immediate exit. A running
                ' driver is stopped through msStop and the close is not cancelled. The timer path
                ' runs only when clientConnessi is above zero.
                Dim clientConnessi As Integer = 0
                If clientConnessi = 0 AndAlso .DriverAvviato = False Then
                    uscitaDecisa = True
                    Application.Exit()
                Else
                    If .DriverAvviato Then
                        msStop.PerformClick()
                    End If
                    If clientConnessi > 0 Then
                        ' mTimerChiusura is handled with Handles, so assigning the new timer to
                        ' the field wires its Tick to TimerChiusura_Tick. Chiusura set to True
                        ' makes that handler ask for confirmation.
                        Me.mTimerChiusura = New System.Windows.Forms.Timer() With {.Interval = Me.IntervalTimerChiusura}
                        .Chiusura = True
                        e.Cancel = True
                        Me.mTimerChiusura.Start()
                    End If
                End If
            End With
        End Sub

        ''' <summary>
        ''' Keeps both splitter sides at least their minimum width. With a form Width of 800 and a
        ''' MinExtra of 200, a too-narrow tab control moves SplitPosition to 600. The tree check
        ''' runs second, so its MinSize wins when both apply.
        ''' </summary>
        Private Sub frm_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
            If Me.TabControl.Width < Me.Splitter.MinExtra Then
                Me.Splitter.SplitPosition = Me.Width - Me.Splitter.MinExtra
            End If
            If Me.TV.Width < Me.Splitter.MinSize Then
                Me.Splitter.SplitPosition = Me.Splitter.MinSize
            End If
        End Sub

        ''' <summary>
        ''' Falls back to the culture's long time and short date when settings are not yet loaded;
        ''' otherwise it uses the configured Time and Date format strings.
        ''' </summary>
        Private Sub updateDataOra()
            If (mLandadorApplication.Setting Is Nothing) Then
                slOra.Text = Now.ToLongTimeString
                slData.Text = Now.ToShortDateString
            Else
                With mLandadorApplication.Setting.DateTimeFormat
                    slOra.Text = Now.ToString(.Time)
                    slData.Text = Now.ToString(.Date)
                End With
            End If
        End Sub
        ''' <summary>
        ''' Every second this refreshes the clock, the simulation label, the info panels and the
        ''' tag/client counters.
        ''' </summary>
        Private Sub Timer1Secondo_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1Secondo.Tick
            Dim d As Dispositivo
            updateDataOra()
            If msStrumentiSimulation.Checked Then
                ' Toggling between the text and an empty string each tick makes "Simulation Mode"
                ' blink: shown for one second, hidden for the next.
                If String.IsNullOrEmpty(slSimulation.Text) Then
                    slSimulation.Text = "Simulation Mode"
                Else
                    slSimulation.Text = String.Empty
                End If
            Else
                slSimulation.Text = String.Empty
            End If

            ' The device panel, with its read/write counters, appears only while the driver runs
            ' and a device node is selected; in every other case the server panel is shown.
            If mLandadorApplication.DriverAvviato Then
                Dim n As NodoDispositivo = Nothing
                If Me.TV.SelectedNode IsNot Nothing AndAlso Me.IsNodoDispositivo(Me.TV.SelectedNode) Then
                    n = Me.TV.SelectedNode
                End If
                If n Is Nothing Then
                    Me.pnlInfoDevice.Visible = False
                    Me.pnlInfoServer.Visible = True
                Else
                    Me.pnlInfoDevice.Visible = True
                    Me.pnlInfoServer.Visible = False
                    d = n.Dispositivo
                    Me.lblReadRequests.Text = d.CounterReadRequests.ToString()
                    Me.lblReadErrors.Text = d.CounterReadErrors.ToString()
                    Me.lblWriteRequests.Text = d.CounterWriteRequests.ToString()
                    Me.lblWriteErrors.Text = d.CounterWriteErrors.ToString()
                    d = Nothing
                End If
            Else
                Me.pnlInfoDevice.Visible = False
                Me.pnlInfoServer.Visible = True
            End If
            With mLandadorApplication
                .UpdateVariableTags()
                ' Tag totals are refreshed only once UpdateVariableTags has produced
                ' VariableUsedTags. A license value of Integer.MaxValue is shown as the
                ' "unlimited" text.
                If .VariableUsedTags IsNot Nothing Then
                    Me.lblUsedPoint.Text = .VariableUsedTags.Value.ToString()
                    Dim v As Integer = .VariableLicenseTags.Value
                    If v = Integer.MaxValue Then
                        lblLicensePoint.Text = Risorse.TestiCommon.PuntiIllimitati
                    Else
                        lblLicensePoint.Text = v.ToString()
                    End If
                    Dim nclient As Integer = 0
                    ' The client count shown is the sum of ClientNumber over all slaves.
                    For i As Integer = 0 To .Progetto.Slaves.Count - 1
                        nclient += .Progetto.Slaves(i).ClientNumber
                    Next
                    Me.lblOpcClient.Text = nclient.ToString()
                End If
            End With
        End Sub

        Private Sub TimerChiusura_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles mTimerChiusura.Tick
            ' Stopping first makes the handler run once per start.
            Me.mTimerChiusura.Stop()
            With mLandadorApplication
                ' When Chiusura is set and the project forbids closing with clients connected, the
                ' user must answer Yes to exit. On No the form stays open and Chiusura remains
                ' True. In any other case the application exits at once.
                If .Chiusura AndAlso .Progetto.OpzioniProgetto.CloseWithClientConnected = False Then
                    If MessageBox.Show(Me, Risorse.TestiCommon.strOPC1, Risorse.TestiCommon.strOPCServer3, MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = System.Windows.Forms.DialogResult.Yes Then
                        Application.Exit()
                        .Chiusura = False
                    End If
                Else
                    Application.Exit()
                End If
            End With
        End Sub

        ''' <summary>
        ''' Start and Stop swap visibility, and every creation, file-open, language and simulation
        ''' command is enabled only while the driver is stopped; the edit commands are then
        ''' recomputed.
        ''' </summary>
        Private Sub aggiornaMenu()
            With mLandadorApplication
                msStart.Visible = Not .DriverAvviato
                msStop.Visible = .DriverAvviato
                tsStart.Enabled = Not .DriverAvviato
                tsStop.Enabled = .DriverAvviato
                msFileNuovo.Enabled = Not .DriverAvviato
                msFileApri.Enabled = Not .DriverAvviato
                msFileProgettiRecenti.Enabled = Not .DriverAvviato
                tsNuovo.Enabled = Not .DriverAvviato
                tsApri.Enabled = Not .DriverAvviato
                msStrumentiSimulation.Enabled = Not .DriverAvviato
                msStrumentiItaliano.Enabled = Not .DriverAvviato
                msStrumentiInglese.Enabled = Not .DriverAvviato
                tsConnessione.Enabled = Not .DriverAvviato
                tsDispositivo.Enabled = Not .DriverAvviato
                tsVariabile.Enabled = Not .DriverAvviato
                tsCommand.Enabled = Not .DriverAvviato
                cmConnessione.Enabled = Not .DriverAvviato
                cmDispositivo.Enabled = Not .DriverAvviato
                cmVariabile.Enabled = Not .DriverAvviato
                cmCommand.Enabled = Not .DriverAvviato
                msAddConnessione.Enabled = Not .DriverAvviato
                msAddDispositivo.Enabled = Not .DriverAvviato
                msAddVariabile.Enabled = Not .DriverAvviato
                msAddCommand.Enabled = Not .DriverAvviato
            End With
            aggiornaMenuEdit()
        End Sub

        ''' <summary>
        ''' Enables the edit, import/export, mapping, property and log items from the driver state,
        ''' the focused control and mAppunti. Any exception is swallowed, leaving the items set so
        ''' far as they are.
        ''' </summary>
        Private Sub aggiornaMenuEdit()
            Try
                Dim selezioneValida As Boolean
                ' A selection counts only for the focused control: the tree needs a selected node
                ' and each grid needs a valid Selection. Focus anywhere else means no selection.
                If Me.ActiveControl Is Me.TV Then
                    selezioneValida = (Me.TV.SelectedNode IsNot Nothing)
                ElseIf Me.ActiveControl Is Me.grdConnessioni Then
                    selezioneValida = Me.grdConnessioni.Selection.IsValid
                ElseIf Me.ActiveControl Is Me.grdVariabili Then
                    selezioneValida = Me.grdVariabili.Selection.IsValid
                ElseIf Me.ActiveControl Is Me.grdCommand Then
                    selezioneValida = Me.grdCommand.Selection.IsValid
                ElseIf Me.ActiveControl Is Me.grdDisp Then
                    selezioneValida = Me.grdDisp.Selection.IsValid
                Else
                    selezioneValida = False
                End If

                ' While the driver runs, every clipboard, delete, import/export and mapping
                ' command is disabled regardless of selection.
                If mLandadorApplication.DriverAvviato Then
                    msFileImporta.Enabled = False
                    msFileEsporta.Enabled = False
                    msEditTaglia.Enabled = False
                    msEditCopia.Enabled = False
                    msEditIncolla.Enabled = False
                    msEditElimina.Enabled = False
                    tsTaglia.Enabled = False
                    tsCopia.Enabled = False
                    tsIncolla.Enabled = False
                    tsElimina.Enabled = False
                    cmTaglia.Enabled = False
                    cmCopia.Enabled = False
                    cmIncolla.Enabled = False
                    cmElimina.Enabled = False
                    msAddMapping.Enabled = False
                    tsMapping.Enabled = False
                    msAddMappingDatabase.Enabled = False
                    tsMappingDatabase.Enabled = False
                Else
                    ' Import and export follow the tree's selected node, even when a grid has
                    ' focus.
                    msFileImporta.Enabled = Me.IsNodoDispositivo(Me.TV.SelectedNode)
                    msFileEsporta.Enabled = msFileImporta.Enabled
                    msEditTaglia.Enabled = selezioneValida
                    tsTaglia.Enabled = selezioneValida
                    cmTaglia.Enabled = selezioneValida
                    msEditCopia.Enabled = selezioneValida
                    tsCopia.Enabled = selezioneValida
                    cmCopia.Enabled = selezioneValida

                    ' Only the exact type of the first clipboard item is checked. A Variabile can
                    ' be pasted only with focus on the tree or the variable grid and a device node
                    ' selected. A Dispositivo or Connessione can always be pasted. Any other type,
                    ' or an empty list, disables paste.
                    Dim haObjectAppuntiValido As Boolean = False
                    If mAppunti.Count > 0 Then
                        If mAppunti(0).GetType() Is GetType(Variabile) Then
                            If Me.ActiveControl Is Me.TV OrElse Me.ActiveControl Is Me.grdVariabili Then
                                haObjectAppuntiValido = Me.IsNodoDispositivo(Me.TV.SelectedNode)
                            End If
                        ElseIf mAppunti(0).GetType() Is GetType(Dispositivo) OrElse mAppunti(0).GetType() Is GetType(Connessione) Then
                            haObjectAppuntiValido = True
                        End If
                    End If
                    msEditIncolla.Enabled = haObjectAppuntiValido
                    tsIncolla.Enabled = haObjectAppuntiValido
                    cmIncolla.Enabled = haObjectAppuntiValido
                    msEditElimina.Enabled = selezioneValida
                    tsElimina.Enabled = selezioneValida
                    cmElimina.Enabled = selezioneValida

                    msAddMapping.Enabled = True
                    tsMapping.Enabled = True
                    msAddMappingDatabase.Enabled = True
                    tsMappingDatabase.Enabled = True
                End If
                ' Property and log items depend only on the selection, so they stay enabled while
                ' the driver runs.
                msEditProprietà.Enabled = selezioneValida
                tsProperty.Enabled = selezioneValida
                cmProprietà.Enabled = selezioneValida
                cmLogAll.Enabled = selezioneValida
                cmLogSingolo.Enabled = selezioneValida

                ' LogAll overrides the per-item check. Otherwise the single-log check mirrors
                ' LogEnabled of the selected device or connection, and keeps its previous state
                ' for any other node.
                cmLogAll.Checked = mLandadorApplication.Logger.LogAll
                If cmLogAll.Checked Then
                    cmLogSingolo.Checked = False
                Else
                    If Me.IsNodoDispositivo(Me.TV.SelectedNode) Then
                        cmLogSingolo.Checked = DirectCast(TV.SelectedNode, NodoDispositivo).Dispositivo.LogEnabled
                    ElseIf Me.IsNodoConnessione(Me.TV.SelectedNode) Then
                        cmLogSingolo.Checked = DirectCast(TV.SelectedNode, NodoConnessione).Connessione.LogEnabled
                    End If
                End If
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Recomputes the edit items whenever focus moves between the tree, tab pages and grids, or
        ''' a menu containing them opens, so their state matches the control that is then active.
        ''' </summary>
        Private Sub eventiRicalcolaMenuEdit(ByVal sender As Object, ByVal e As System.EventArgs) Handles TV.Leave, TV.Enter, tpVariabili.Enter, msEdit.DropDownOpening, cmsTV.Opening, grdDisp.Enter, grdCommand.Enter, tpComandi.Enter, tpDispositivi.Enter, tpConnessioni.Enter, grdConnessioni.Enter, grdVariabili.Enter
            aggiornaMenuEdit()
        End Sub

        ''' <summary>
        ''' Finds the connection's top-level tree node by its Name key, or Nothing if there is none.
        ''' The node found is returned as a NodoConnessione, so top-level nodes are expected to be
        ''' of that type.
        ''' </summary>
        Public Function GetNodoConnessione(ByVal conn As Connessione) As NodoConnessione
            Dim n As TreeNode = Me.TV.Nodes(conn.Name)
            If n Is Nothing Then
                Return Nothing
            Else
                Return n
            End If
        End Function

        ''' <summary>
        ''' Finds a device node under its connection's node by device Name. Returns Nothing when the
        ''' device has no connection or when either node is missing.
        ''' </summary>
        Public Function GetNodoDispositivo(ByVal disp As Dispositivo) As NodoDispositivo
            If disp.Connessione IsNot Nothing Then
                Dim n As TreeNode = Me.TV.Nodes(disp.Connessione.Name)
                If n IsNot Nothing Then
                    n = n.Nodes(disp.Name)
                    If n IsNot Nothing Then
                        Return n
                    End If
                End If
            End If
            'Se non trovo
            Return Nothing
        End Function

        ''' <summary>
        ''' Culture, help file and menu images are reapplied only when the language actually
        ''' changes; version text, captions, menus, grids and colours are refreshed on every call.
        ''' </summary>
        Private Sub setLanguage(ByVal lang As Languages)
            With mLandadorApplication
                ' Cultures change only when the language differs.
                If .Language <> lang Then
                    .ImpostaCultura(lang)
                    .Language = lang

                    mLandadorApplication.SetHelpFile(.Language)

                    ' Every top-level mnuStrip item must be a ToolStripMenuItem for this cast.
                    ' Each drop-down item's current image key is passed back through
                    ' SetImageKeyTSI.
                    For Each t As ToolStripItem In mnuStrip.Items
                        For Each c As ToolStripItem In DirectCast(t, ToolStripMenuItem).DropDownItems
                            MyImageList1.SetImageKeyTSI(c, MyImageList1.GetImageKeyTSI(c))
                        Next
                    Next
                    For Each t As ToolStripItem In Me.ts.Items
                        MyImageList1.SetImageKeyTSI(t, MyImageList1.GetImageKeyTSI(t))
                    Next
                    For Each t As ToolStripItem In Me.cmNI.Items
                        MyImageList1.SetImageKeyTSI(t, MyImageList1.GetImageKeyTSI(t))
                    Next
                End If
                Me.slVer.Text = Configurazione.App.VersioneFormattata
                ' &= appends the description to whatever text the item already holds instead of
                ' replacing it.
                Me.msAiutoAbout.Text &= Configurazione.App.Descrizione & " ..."
                MyImageList1.SetImageKeyTSI(Me.msAiutoAbout, "AppIcon")
                Me.NI.Text = Configurazione.App.Descrizione & mForCitect

                SetText()

                ' Italian is checked whenever English is not, so exactly one language item is
                ' checked.
                Me.msStrumentiInglese.Checked = .Language = Languages.English
                Me.msStrumentiItaliano.Checked = Not msStrumentiInglese.Checked

                setGridCaptionName()
                loadMenuIcons(True)

                aggiornaMenu()
                AggiornaGrids()
                Me.TV.ExpandAll()
                ' Nascosto chiamata server non serve configurarlo
                Me.msStrumentiConfigServer.Visible = False
                ' Colours are applied last, after texts, icons and menus have been refreshed.
                rendering()
            End With
        End Sub

        Private Sub grdCommand_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles grdCommand.Paint
            ' The Static flag persists across paints, so caption names are set only on this grid's
            ' first paint; each handler has its own flag.
            Static daEseguire As Boolean = True
            If daEseguire Then
                Me.setGridCaptionName()
                daEseguire = False
            End If
        End Sub

        Private Sub grdConnessioni_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles grdConnessioni.Paint
            ' Same first-paint-only caption setup as the command grid, tracked by a separate
            ' Static flag.
            Static daEseguire As Boolean = True
            If daEseguire Then
                Me.setGridCaptionName()
                daEseguire = False
            End If
        End Sub
    End Class

End Namespace
