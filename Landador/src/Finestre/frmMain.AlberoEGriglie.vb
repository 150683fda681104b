' Runs the main window's tree of connections and devices and the grids for connections, devices,
' variables and commands, and starts and stops communication. Selecting a tree node calls
' AggiornaGrids, which binds bsDispositivo, bsVariabile and bsCommand to the selected item's
' collections. It also turns editing and column colours on or off depending on whether the driver
' is running. Clicks in the device and connection grids push their selection back into the tree,
' and double-clicks open modal property dialogs and then reset the matching binding. Variable
' sorting goes through the shared Driver.ComparaVariabile.Default comparer, whose column is kept
' in mSortingCol so that VariablesUpdate can redraw the sort glyph after its throttled refreshes.
Imports Landador.Risorse

Namespace Finestre
    Partial Class frmMain
        Inherits System.Windows.Forms.Form
        Implements ILandadorFormMain

#Region "Variabili private e globali"


        ''' <summary>
        ''' Identifies which control an edit or context command should act on, as worked out by
        ''' getSelectedControl.
        ''' </summary>
        Private Enum SelectedControl
            TV_Connection
            TV_Device
            DeviceVar
            ConnDevice
            None
        End Enum

        ''' <summary>
        ''' Tree focus wins over ActiveControl. With the tree focused, a missing selection gives
        ''' None, a connection node gives TV_Connection and any other node counts as a device.
        ''' Outside the tree, only grdVariabili and grdDisp are recognised, so grdConnessioni and
        ''' grdCommand give None.
        ''' </summary>
        Private Function getSelectedControl() As SelectedControl
            If TV.ContainsFocus() Then
                If TV.SelectedNode Is Nothing Then
                    Return SelectedControl.None
                Else
                    If IsNodoConnessione(TV.SelectedNode) Then
                        Return SelectedControl.TV_Connection
                    Else
                        Return SelectedControl.TV_Device
                    End If
                End If
            Else
                If Me.ActiveControl Is grdVariabili Then
                    Return SelectedControl.DeviceVar
                ElseIf Me.ActiveControl Is grdDisp Then
                    Return SelectedControl.ConnDevice
                Else
                    Return SelectedControl.None
                End If
            End If
        End Function


#End Region

        Private Sub msStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles msStart.Click
            Cursor.Current = Cursors.WaitCursor

            ' Logs the start and calls LicenseControl(True) before connecting. Stop calls
            ' LicenseControl(False) in the mirror step.
            With mLandadorApplication
                .Logger.WriteInfo(TestiCommon.strOPCServer2 & Configurazione.App.VersioneConRevisione, True)


                .License.LicenseControl(True)
                Try
                    ' The running flag is raised before ConnectAll and lowered again in the Catch,
                    ' so a failed connect leaves the application marked as stopped. aggiornaMenu
                    ' and AggiornaGrids run only when ConnectAll returns normally.
                    .DriverAvviato = True
                    ' The Simulation menu check state is passed through, and the same flag later
                    ' lets the new-value column write to non-writable variables.
                    .Progetto.ConnectAll(msStrumentiSimulation.Checked)
                    aggiornaMenu()
                    AggiornaGrids()
                Catch ex As Exception
                    .DriverAvviato = False
                    MessageBox.Show(ex.Message, "Modnet to Modbus", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try

            End With
            Cursor.Current = Cursors.Default
        End Sub

        ''' <summary>
        ''' Menu stop and the external ILandadorFormMain entry share one sequence.
        ''' </summary>
        Private Sub msStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles msStop.Click
            StopRunning()
        End Sub

        ''' <summary>
        ''' This is public through ILandadorFormMain so the stop sequence can also be started from
        ''' outside the form.
        ''' </summary>
        Public Sub StopRunning() Implements ILandadorFormMain.StopRunning

            mLandadorApplication.Logger.WriteInfo(TestiCommon.StopComunicazione, True)
            Cursor.Current = Cursors.WaitCursor
            With mLandadorApplication
                ' Order matters: the flag is cleared and the project disconnected before the
                ' refresh calls, so AggiornaGrids sees DriverAvviato False. It then makes the
                ' grids editable again and hides the new-value column.
                .License.LicenseControl(False)
                .DriverAvviato = False
                .Progetto.DisconnectAll()
                .Logger.WriteInfo(TestiCommon.strOPCServer4, True)
                aggiornaMenu()
                AggiornaGrids()

            End With

            Cursor.Current = Cursors.Default
        End Sub

#Region "TV"
        ''' <summary>
        ''' Rebuilds the whole tree from Progetto.Connessioni, with one NodoConnessione per
        ''' connection and one child NodoDispositivo per device. BeginUpdate and EndUpdate keep the
        ''' control from repainting once per added node.
        ''' </summary>
        Private Sub updateTV()
            TV.BeginUpdate()
            TV.Nodes.Clear()
            Dim nodoConn As TreeNode, nodoDisp As TreeNode
            For Each objConnessione As Driver.Connessione In mLandadorApplication.Progetto.Connessioni
                nodoConn = New NodoConnessione(objConnessione)
                TV.Nodes.Add(nodoConn)
                For Each d As Driver.Dispositivo In objConnessione.Dispositivi
                    nodoDisp = New NodoDispositivo(d)
                    ' Sets each device's back-reference to its connection. dispPropertyFromRow
                    ' later relies on o.Connessione to find the parent tree node.
                    d.Connessione = objConnessione
                    nodoConn.Nodes.Add(nodoDisp)
                Next

            Next
            TV.EndUpdate()
            TV.ExpandAll()

            ' Selecting the first node raises AfterSelect, which fills the grids for it. An empty
            ' project leaves no selection.
            If TV.Nodes.Count > 0 Then TV.SelectedNode = TV.Nodes(0)

            ' Clearing the source first forces the binding source to rebind even when Connessioni
            ' is the same list object as before.
            bsConnessione.DataSource = Nothing
            bsConnessione.DataSource = mLandadorApplication.Progetto.Connessioni
        End Sub

        ''' <summary>
        ''' Opens the modal property dialog for the selected tree node and does nothing without a
        ''' selection. A non-connection node is assumed to be a device whose Parent is its
        ''' connection node.
        ''' </summary>
        Private Sub TV_Proprietà()
            Dim n As TreeNode = TV.SelectedNode
            If n Is Nothing Then Return
            If IsNodoConnessione(n) Then
                Dim f As New frmConnessioni(mLandadorApplication, CType(n, NodoConnessione))
                f.ShowDialog(Me)
            Else
                Dim f As New frmDispositivi(mLandadorApplication, CType(n.Parent, NodoConnessione), CType(n, NodoDispositivo))
                f.ShowDialog(Me)
            End If
        End Sub

        ''' <summary>
        ''' Keeps the grids and the Edit menu in step with whichever node is now selected.
        ''' </summary>
        Private Sub TV_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TV.AfterSelect
            AggiornaGrids()
            aggiornaMenuEdit()
        End Sub

        Private Sub TV_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TV.DoubleClick
            TV_Proprietà()
        End Sub


        ''' <summary>
        ''' Stores the click count for the BeforeExpand and BeforeCollapse handlers and makes the
        ''' tree the active control, so getSelectedControl treats it as the target. A right click
        ''' also selects the node under the pointer, so the context menu acts on that node rather
        ''' than on the previous selection.
        ''' </summary>
        Private Sub tv_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TV.MouseDown
            mClicks = e.Clicks
            Me.ActiveControl = TV
            If (TV.Nodes.Count = 0) OrElse (e.Button <> Windows.Forms.MouseButtons.Right) Then Return
            Dim p As New Drawing.Point
            p.X = e.X
            p.Y = e.Y
            Dim n As TreeNode = TV.GetNodeAt(p)
            If n Is Nothing = False Then TV.SelectedNode = n
        End Sub


        ''' <summary>
        ''' A double-click opens the properties dialog, and this cancels the expand or collapse the
        ''' double-click would also cause. mClicks is reset to 0, so only the first toggle after
        ''' that double-click is cancelled.
        ''' </summary>
        Private Sub tv_BeforeCollapse(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles TV.BeforeCollapse
            If mClicks = 2 Then mClicks = 0 : e.Cancel = True
        End Sub

        ''' <summary>
        ''' Same rule as tv_BeforeCollapse, for expansion.
        ''' </summary>
        Private Sub tv_BeforeExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles TV.BeforeExpand
            If mClicks = 2 Then mClicks = 0 : e.Cancel = True
        End Sub

#End Region

#Region "GridCommon"

        ''' <summary>
        ''' Central refresh, called after start, stop, tree selection and other changes. The current
        ''' variable row is saved first and restored at the end through GridSelection.
        ''' </summary>
        Public Sub AggiornaGrids()

            Dim lRow As Integer = grdVariabili.Row
            Dim dRun As Boolean = mLandadorApplication.DriverAvviato
            Dim disp As Driver.Dispositivo, conn As Driver.Connessione
            Try

                bsConnessione.ResetBindings(False)
                ' While the driver runs, connection and device grids are read-only, and the
                ' editable variable columns are locked too.
                grdConnessioni.AllowEditing = Not dRun
                grdDisp.AllowEditing = Not dRun

                With grdVariabili
                    .Cols(grdVariabiliCols.Attivo).AllowEditing = Not dRun
                    .Cols(grdVariabiliCols.Description).AllowEditing = Not dRun
                    ' The new-value column is shown only while running. Edits to it do not mark the
                    ' project modified (see grd_AfterEdit).
                    .Cols(grdVariabiliCols.NuovoValore).Visible = dRun
                    .Cols(grdVariabiliCols.NuovoValore).Style.BackColor = mColoreColonneModificabili
                End With

                ' Editable columns get mColoreColonneModificabili only when editing is allowed.
                ' While running, they fall back to mColoreStandard so they no longer look
                ' editable.
                If dRun Then
                    grdConnessioni.Cols(grdConnessioniCols.Attivo).Style.BackColor = mColoreStandard
                    grdConnessioni.Cols(grdConnessioniCols.Description).Style.BackColor = mColoreStandard
                    grdDisp.Cols(grdDispositiviCols.Attivo).Style.BackColor = mColoreStandard
                    grdDisp.Cols(grdDispositiviCols.AbilitaRefreshTime).Style.BackColor = mColoreStandard
                    grdDisp.Cols(grdDispositiviCols.Description).Style.BackColor = mColoreStandard
                    grdVariabili.Cols(grdVariabiliCols.Attivo).Style.BackColor = mColoreStandard
                    grdVariabili.Cols(grdVariabiliCols.Description).Style.BackColor = mColoreStandard
                Else
                    grdConnessioni.Cols(grdConnessioniCols.Attivo).Style.BackColor = mColoreColonneModificabili
                    grdConnessioni.Cols(grdConnessioniCols.Description).Style.BackColor = mColoreColonneModificabili
                    grdDisp.Cols(grdDispositiviCols.Attivo).Style.BackColor = mColoreColonneModificabili
                    grdDisp.Cols(grdDispositiviCols.AbilitaRefreshTime).Style.BackColor = mColoreColonneModificabili
                    grdDisp.Cols(grdDispositiviCols.Description).Style.BackColor = mColoreColonneModificabili
                    grdVariabili.Cols(grdVariabiliCols.Attivo).Style.BackColor = mColoreColonneModificabili
                    grdVariabili.Cols(grdVariabiliCols.Description).Style.BackColor = mColoreColonneModificabili

                End If

                With mLandadorApplication.Progetto.OpzioniProgetto

                    ' The X4 format shows addresses as four-digit uppercase hex, for example 255
                    ' as 00FF. An empty format shows plain decimal. grdCommand column 3 is kept in
                    ' step with the variables' address column.
                    If .AddressHexFormat Then
                        grdVariabili.Cols(grdVariabiliCols.Indirizzo).Format = "X4"
                        grdCommand.Cols(3).Format = "X4"

                    Else
                        grdVariabili.Cols(grdVariabiliCols.Indirizzo).Format = String.Empty
                        grdCommand.Cols(3).Format = String.Empty

                    End If

                    ' Only the column Name switches between "IndirizzoBase0" and "Indirizzo". For
                    ' a bound C1FlexGrid, that name selects the data field the column shows, so
                    ' the two choices map to two different properties of the bound items.
                    If .AddressStartFromZero Then
                        grdVariabili.Cols(grdVariabiliCols.Indirizzo).Name = "IndirizzoBase0"
                        grdCommand.Cols(3).Name = "IndirizzoBase0"

                    Else
                        grdVariabili.Cols(grdVariabiliCols.Indirizzo).Name = "Indirizzo"
                        grdCommand.Cols(3).Name = "Indirizzo"

                    End If
                End With

                ' Device selected: the grids show that device's variables and commands, and the
                ' device grid lists its connection's devices. The Dispositivo column is hidden
                ' because every row belongs to the same device.
                If IsNodoDispositivo(TV.SelectedNode) Then
                    conn = CType(TV.SelectedNode.Parent, NodoConnessione).Connessione
                    disp = CType(TV.SelectedNode, NodoDispositivo).Dispositivo
                    grdVariabili.Cols(grdVariabiliCols.Dispositivo).Visible = False

                    ' Setting the source to Nothing when it is already this list forces a rebind,
                    ' so the grid picks up added or removed items. The same pattern is used for
                    ' variables and commands below.
                    If bsDispositivo.DataSource Is conn.Dispositivi Then bsDispositivo.DataSource = Nothing
                    bsDispositivo.DataSource = conn.Dispositivi

                    With grdVariabili
                        If bsVariabile.DataSource Is disp.Variabili Then bsVariabile.DataSource = Nothing
                        bsVariabile.DataSource = disp.Variabili
                    End With

                    If bsCommand.DataSource Is disp.Commands Then bsCommand.DataSource = Nothing
                    bsCommand.DataSource = disp.Commands

                ElseIf IsNodoConnessione(TV.SelectedNode) Then
                    grdVariabili.Cols(grdVariabiliCols.Dispositivo).Visible = True
                    bsCommand.DataSource = Nothing
                    bsVariabile.DataSource = Nothing

                    conn = CType(TV.SelectedNode, NodoConnessione).Connessione
                    If bsDispositivo.DataSource Is conn.Dispositivi Then bsDispositivo.DataSource = Nothing
                    bsDispositivo.DataSource = conn.Dispositivi

                    mVariabili.Clear()
                    For Each disp In conn.Dispositivi
                        mVariabili.AddRange(disp.Variabili)
                    Next
                    bsVariabile.DataSource = mVariabili

                Else
                    bsVariabile.DataSource = Nothing
                    bsDispositivo.DataSource = Nothing
                    bsCommand.DataSource = Nothing
                End If

                ' Restores the saved row, clamped by GridSelection to the new row count.
                If grdVariabili.Visible Then GridSelection(lRow)

            Catch ex As Exception
                ' Errors are logged, not rethrown, so a failure can leave the grids partly
                ' refreshed.
                mLandadorApplication.Logger.WriteException(ex.ToString, True)
            End Try


        End Sub

        ''' <summary>
        ''' Selects a single row. It is used after dialogs and refreshes to bring back the user's
        ''' position.
        ''' </summary>
        Public Sub GridSelection(ByVal topRow As Integer)
            GridSelection(topRow, topRow)
        End Sub

        ''' <summary>
        ''' Acts on grdVariabili if it is visible, otherwise on grdDisp, otherwise does nothing.
        ''' Reversed ranges, a topRow of 0 or less, and grids that have only fixed rows are ignored.
        ''' Rows past the end are clamped: with 6 rows, one of them fixed, a request for row 9
        ''' selects row 5.
        ''' </summary>
        Private Sub GridSelection(ByVal topRow As Integer, ByVal bottomRow As Integer)
            Dim g As C1.Win.C1FlexGrid.C1FlexGrid
            If grdVariabili.Visible Then
                g = grdVariabili

            ElseIf grdDisp.Visible Then
                g = grdDisp

            Else
                Exit Sub
            End If

            With g.Rows
                If topRow > bottomRow OrElse _
                    topRow <= 0 OrElse _
                    .Count = .Fixed Then Exit Sub
                If topRow > .Count - 1 Then topRow = .Count - 1
                If bottomRow > .Count - 1 Then bottomRow = .Count - 1
            End With


            g.Row = topRow
            g.RowSel = bottomRow
        End Sub

        ''' <summary>
        ''' Any edit in the connection or device grid marks the project modified, and SetText then
        ''' shows a trailing asterisk in the title.
        ''' </summary>
        Private Sub grd_AfterEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles grdVariabili.AfterEdit, grdConnessioni.AfterEdit, grdDisp.AfterEdit
            If CType(sender, C1.Win.C1FlexGrid.C1FlexGrid) Is grdVariabili Then
                ' New-value column edits are treated as live writes (see SetUnboundValue), so they
                ' do not flag the project as changed.
                If e.Col <> grdVariabiliCols.NuovoValore Then mLandadorApplication.Modificato = True
            Else
                mLandadorApplication.Modificato = True
            End If

        End Sub

        ''' <summary>
        ''' A right click focuses the grid and moves the current cell to the clicked data row,
        ''' unless that row is already in the selection. This keeps a multi-row selection intact for
        ''' the context menu.
        ''' </summary>
        Private Sub grd_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles grdVariabili.MouseDown, grdDisp.MouseDown, grdCommand.MouseDown, grdConnessioni.MouseDown

            Dim g As C1.Win.C1FlexGrid.C1FlexGrid = CType(sender, C1.Win.C1FlexGrid.C1FlexGrid)
            If e.Button = Windows.Forms.MouseButtons.Right Then
                With g
                    .Focus()
                    Dim h As C1.Win.C1FlexGrid.HitTestInfo = .HitTest(e.X, e.Y)
                    If h.Row >= .Rows.Fixed Then
                        If .Selection.ContainsRow(h.Row) = False Then
                            .Col = h.Column
                            .Row = h.Row
                        End If
                    End If
                End With
            End If

            ' For every button, clicking a device or connection row selects the matching tree
            ' node. That raises AfterSelect and rebuilds the grids for it.
            If g Is Nothing = False Then
                If g.Row > -1 Then
                    If g Is grdDisp Then TV.SelectedNode = GetNodoDispositivo(CType(grdDisp.Rows(grdDisp.Row).DataSource, Driver.Dispositivo))
                    If g Is grdConnessioni Then TV.SelectedNode = GetNodoConnessione(CType(grdConnessioni.Rows(grdConnessioni.Row).DataSource, Driver.Connessione))
                End If
            End If
        End Sub

        ''' <summary>
        ''' Only double-clicks on a cell count. Cancelling stops the grid's own double-click
        ''' handling, so the properties dialog opens instead.
        ''' </summary>
        Private Sub grd_BeforeDoubleClick(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.BeforeMouseDownEventArgs) Handles grdDisp.BeforeDoubleClick, grdVariabili.BeforeDoubleClick, grdConnessioni.BeforeDoubleClick, grdCommand.BeforeDoubleClick

            Dim g As C1.Win.C1FlexGrid.C1FlexGrid = CType(sender, C1.Win.C1FlexGrid.C1FlexGrid), p As C1.Win.C1FlexGrid.HitTestInfo
            p = g.HitTest(e.X, e.Y)

            If p.Type <> C1.Win.C1FlexGrid.HitTestTypeEnum.Cell Then Return
            e.Cancel = True

            If g Is grdVariabili Then
                varPropertyFromRow(p.Row)
            ElseIf g Is grdConnessioni Then
                ' Connections reuse the tree dialog, because grd_MouseDown has already selected
                ' the clicked connection's node in the tree.
                TV_Proprietà()
            ElseIf g Is grdCommand Then
                commandPropertyFromRow(p.Row)
            Else
                dispPropertyFromRow(p.Row)
            End If

        End Sub


        Private Sub grdVariabili_AfterSort(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.SortColEventArgs) Handles grdVariabili.AfterSort
            grdVariabili.ShowSortAt(e.Order, e.Col)
        End Sub

        ''' <summary>
        ''' Maps the clicked column to a criterion on the shared Default comparer and sorts the
        ''' bound variable list in place. Columns without a mapping cancel the sort.
        ''' </summary>
        Private Sub grdVariabili_BeforeSort(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.SortColEventArgs) Handles grdVariabili.BeforeSort

            ' Stored so that gridShowSort can redraw the glyph on this column after later data
            ' refreshes.
            mSortingCol = e.Col

            With Driver.ComparaVariabile.Default

                Select Case CType(e.Col, grdVariabiliCols)
                    Case grdVariabiliCols.Name
                        .OrdinaPer(Driver.ComparaVariabile.TipoComparazione.Name)

                    Case grdVariabiliCols.Tipo
                        .OrdinaPer(Driver.ComparaVariabile.TipoComparazione.Tipo)

                    Case grdVariabiliCols.Indirizzo
                        .OrdinaPer(Driver.ComparaVariabile.TipoComparazione.Indirizzo)

                    Case grdVariabiliCols.TipoDati
                        .OrdinaPer(Driver.ComparaVariabile.TipoComparazione.TipoDati)

                    Case grdVariabiliCols.Attivo
                        .OrdinaPer(Driver.ComparaVariabile.TipoComparazione.Attiva)

                    Case grdVariabiliCols.Sottoscritta
                        .OrdinaPer(Driver.ComparaVariabile.TipoComparazione.Sottoscritta)

                    Case grdVariabiliCols.Description
                        .OrdinaPer(Driver.ComparaVariabile.TipoComparazione.Description)

                    Case grdVariabiliCols.CurrentRefreshTime
                        .OrdinaPer(Driver.ComparaVariabile.TipoComparazione.CurrentRefreshTime)

                    Case grdVariabiliCols.Bit
                        .OrdinaPer(Driver.ComparaVariabile.TipoComparazione.Bit)

                    Case grdVariabiliCols.Status
                        .OrdinaPer(Driver.ComparaVariabile.TipoComparazione.Status)

                    Case grdVariabiliCols.LastReadTime
                        .OrdinaPer(Driver.ComparaVariabile.TipoComparazione.LastReadTime)

                    Case grdVariabiliCols.Dispositivo
                        .OrdinaPer(Driver.ComparaVariabile.TipoComparazione.DeviceName)

                    Case Else
                        e.Cancel = True
                        Return
                End Select

            End With

            ' Sorts whichever list is bound: a device's Variabili or the merged mVariabili for a
            ' connection.
            CType(bsVariabile.DataSource, List(Of Driver.Variabile)).Sort(Driver.ComparaVariabile.Default)

            grdVariabili.Refresh()

        End Sub

        ''' <summary>
        ''' Redraws the sort glyph from the comparer's current direction after a refresh. It does
        ''' nothing until a column has been sorted.
        ''' </summary>
        Private Sub gridShowSort()
            If mSortingCol <= 0 Then Return

            If Driver.ComparaVariabile.Default.IsAscending Then
                grdVariabili.ShowSortAt(C1.Win.C1FlexGrid.SortFlags.Ascending, mSortingCol)

            Else
                grdVariabili.ShowSortAt(C1.Win.C1FlexGrid.SortFlags.Descending, mSortingCol)

            End If

        End Sub

        ''' <summary>
        ''' Values typed into the unbound new-value column go straight to the variable through
        ''' WriteValue. This happens only while the driver runs, and only for writable variables
        ''' unless Simulation is checked. Otherwise the value is dropped.
        ''' </summary>
        Private Sub grdVariabili_SetUnboundValue(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.UnboundValueEventArgs) Handles grdVariabili.SetUnboundValue
            If mLandadorApplication.DriverAvviato Then
                With CType(grdVariabili.Rows(e.Row).DataSource, Driver.Variabile)
                    If .IsWritable OrElse _
                        msStrumentiSimulation.Checked Then .WriteValue(e.Value)
                End With
            End If
        End Sub


        ''' <summary>
        ''' Fills the Dispositivo column only while it is visible, that is when a connection is
        ''' selected. A variable with no device shows a placeholder instead of the device name.
        ''' </summary>
        Private Sub grdVariabili_GetUnboundValue(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.UnboundValueEventArgs) Handles grdVariabili.GetUnboundValue
            If grdVariabili.Cols(grdVariabiliCols.Dispositivo).Visible Then
                If e.Col = grdVariabiliCols.Dispositivo Then
                    With CType(grdVariabili.Rows(e.Row).DataSource, Driver.Variabile)
                        If .Dispositivo Is Nothing Then
                            e.Value = "??????"
                        Else
                            e.Value = .Dispositivo.Name
                        End If
                    End With
                End If
            End If
        End Sub

        ''' <summary>
        ''' Together with the BeforeResizeColumn handler, marks a column drag in progress so that
        ''' VariablesUpdate skips refreshes during it.
        ''' </summary>
        Private Sub grdVariabili_AfterResizeColumn(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles grdVariabili.AfterResizeColumn
            mIsColumnResizing = False
        End Sub

        Private Sub grdVariabili_BeforeResizeColumn(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles grdVariabili.BeforeResizeColumn
            mIsColumnResizing = True
        End Sub

        ''' <summary>
        ''' Time of the last refresh that VariablesUpdate accepted. Only that method reads and
        ''' writes it.
        ''' </summary>
        Dim mUltimoAggiornamento As Date
        ''' <summary>
        ''' Called with the device node whose variables changed. It refreshes the variable grid only
        ''' when that device, or its parent connection, is selected, because only then are its
        ''' variables on screen.
        ''' </summary>
        Public Sub VariablesUpdate(ByVal nodoDispositivo As NodoDispositivo)
            If mIsColumnResizing Then Return
            Dim s As TreeNode = TV.SelectedNode
            If s Is nodoDispositivo OrElse s Is nodoDispositivo.Parent Then
                Dim t As Date = Now
                ' Refreshes closer together than 400 ms are dropped, not queued. For example, calls
                ' at 0, 250 and 500 ms refresh at 0 and 500 only. On the first call
                ' mUltimoAggiornamento is Date.MinValue, so that call always passes.
                If (t - mUltimoAggiornamento).TotalMilliseconds <= 400 Then Return
                bsVariabile.ResetBindings(False)
                gridShowSort()
                mUltimoAggiornamento = t
            End If
        End Sub


#End Region


        ''' <summary>
        ''' Opens the command dialog for the given grid row and then resets the command binding to
        ''' show any edits.
        ''' </summary>
        Private Sub commandPropertyFromRow(ByVal row As Integer)
            Dim o As Driver.Command = CType(grdCommand.Rows(row).DataSource, Driver.Command)
            Dim d As New frmCommands(mLandadorApplication, GetNodoDispositivo(o.Dispositivo), o)
            d.ShowDialog(Me)
            bsCommand.ResetBindings(False)
        End Sub

        Private Sub grdCommand_AfterSort(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.SortColEventArgs) Handles grdCommand.AfterSort
            grdCommand.ShowSortAt(e.Order, e.Col)
        End Sub

        Private Sub varPropertyFromRow(ByVal row As Integer)
            Dim o As Driver.Variabile = CType(grdVariabili.Rows(row).DataSource, Driver.Variabile)
            Dim d As New frmVariabili(mLandadorApplication, GetNodoDispositivo(o.Dispositivo), o)
            d.ShowDialog(Me)
            bsVariabile.ResetBindings(False)
            ' Reselects the edited variable. Its Index is moved down by one to skip the header
            ' row, so Index 4 selects grid row 5. An Index of -1 leaves the selection alone.
            If d.Variabile.Index <> -1 Then GridSelection(d.Variabile.Index + 1)
        End Sub

        ''' <summary>
        ''' Finds the tree nodes through the device's Connessione back-reference, which updateTV
        ''' sets, and opens the device dialog for them.
        ''' </summary>
        Private Sub dispPropertyFromRow(ByVal row As Integer)
            Dim o As Driver.Dispositivo = CType(grdDisp.Rows(row).DataSource, Driver.Dispositivo)
            Dim d As New frmDispositivi(mLandadorApplication, GetNodoConnessione(o.Connessione), GetNodoDispositivo(o))
            d.ShowDialog(Me)
            bsDispositivo.ResetBindings(False)
        End Sub

        ''' <summary>
        ''' Same steps as commandPropertyFromRow: it opens the command dialog for a row and rebinds
        ''' the commands.
        ''' </summary>
        Private Sub cmdPropertyFromRow(ByVal row As Integer)
            Dim o As Driver.Command = CType(grdCommand.Rows(row).DataSource, Driver.Command)
            Dim d As New frmCommands(mLandadorApplication, GetNodoDispositivo(o.Dispositivo), o)
            d.ShowDialog(Me)
            bsCommand.ResetBindings(False)
        End Sub


        ''' <summary>
        ''' Builds the title as a leading space, the application description, mForCitect, " - " and
        ''' the file name or the untitled text. An asterisk is added when the project is modified,
        ''' for example " App - plant.prj*".
        ''' </summary>
        Public Sub SetText() Implements ILandadorFormMain.SetText
            Dim s As String
            If mNomeFile = NO_NAME Then
                s = TestiCommon.SenzaNome
            Else
                s = mNomeFile
            End If
            Me.Text = " " & Configurazione.App.Descrizione & mForCitect & " - " & s

            If mLandadorApplication.Modificato Then Me.Text = Me.Text & "*"

        End Sub

        ''' <summary>
        ''' Shows the optional toolbar and menu entries and sets the tree images. With update False,
        ''' it copies text and images from the main menu items to the context menu items and
        ''' attaches their click handlers. With update True it only refreshes the texts. Each False
        ''' call adds the handlers again, so False should run only once, or each click would fire
        ''' twice.
        ''' </summary>
        Private Sub loadMenuIcons(Optional ByVal update As Boolean = False)

            tsSep2.Visible = True
            tsModbusSlave.Visible = True
            tsMapping.Visible = True
            msAddSep1.Visible = True
            msAddModbusSlave.Visible = True
            msAddMapping.Visible = True

            tsSep3.Visible = True
            tsDatabase.Visible = True
            tsMappingDatabase.Visible = True
            msAddSep2.Visible = True
            msAddDatabase.Visible = True
            msAddMappingDatabase.Visible = True

            ' Default image for tree nodes that do not set their own image key.
            TV.ImageKey = "Disconnesso"
            TV.ImageList = MyImageList1.ImageList
            If update Then
                cmElimina.Text = msEditElimina.Text
                cmProprietà.Text = msEditProprietà.Text
                cmConnessione.Text = msAddConnessione.Text
                cmDispositivo.Text = msAddDispositivo.Text
                cmVariabile.Text = msAddVariabile.Text
                cmCommand.Text = msAddCommand.Text
                cmTaglia.Text = msEditTaglia.Text
                cmCopia.Text = msEditCopia.Text
                cmIncolla.Text = msEditIncolla.Text
            Else
                With cmTaglia
                    .Text = msEditTaglia.Text
                    .Image = msEditTaglia.Image
                    AddHandler .Click, AddressOf msEditTaglia_Click
                End With
                With cmCopia
                    .Text = msEditCopia.Text
                    .Image = msEditCopia.Image
                    AddHandler .Click, AddressOf msEditCopia_Click
                End With
                With cmIncolla
                    .Text = msEditIncolla.Text
                    .Image = msEditIncolla.Image
                    AddHandler .Click, AddressOf msEditIncolla_Click
                End With
                With cmElimina
                    .Text = msEditElimina.Text
                    .Image = msEditElimina.Image
                    AddHandler .Click, AddressOf msEditElimina_Click
                End With
                With cmProprietà
                    .Text = msEditProprietà.Text
                    .Image = msEditProprietà.Image
                    AddHandler .Click, AddressOf msEditProprietà_Click
                End With
                With cmConnessione
                    .Text = msAddConnessione.Text
                    .Image = msAddConnessione.Image
                    AddHandler .Click, AddressOf msAddConnessione_Click
                End With
                With cmDispositivo
                    .Text = msAddDispositivo.Text
                    .Image = msAddDispositivo.Image
                    AddHandler .Click, AddressOf msAddDispositivo_Click
                End With
                With cmVariabile
                    .Text = msAddVariabile.Text
                    .Image = msAddVariabile.Image
                    AddHandler .Click, AddressOf msAddVariabile_Click
                End With
                With cmCommand
                    .Text = msAddCommand.Text
                    .Image = msAddCommand.Image
                    AddHandler .Click, AddressOf msAddCommand_Click
                End With

            End If


        End Sub
    End Class
End Namespace
