' Main editing window of the database driver's project: a tree of connections with their devices
' sits beside three grids for connections, devices and variables, each bound through a binding
' source to the project's lists. Selecting a tree node runs AggiornaGrids, which rebinds the
' device and variable sources, and clicks in the device and connection grids write back to the
' tree selection so the two stay in step. Toolbar buttons, context-menu items and main-menu items
' all lead to the same menu handlers. Those handlers change the model (Project.Connessioni, each
' connection's Dispositivi, each device's Variabili), mirror the change in the tree, reset the
' bindings and set Modificato. A private clipboard of deep clones backs copy, cut and paste, and
' while DriverAvviato is true the add, in-grid editing, clipboard and delete commands are turned
' off.
Imports Landador.Database.Driver
Imports Landador.Database.Risorse
Imports Landador.Configurazione
Imports Landador.Utility
Namespace Database.Finestre
Partial Public Class frmDatabaseMain
    Inherits Form
    Implements IDatabaseMainForm

    ''' <summary>
    ''' Kind of control and selection that the clipboard commands act on, as worked out by
    ''' getSelectedControl: the TV_ members split the tree by node type, while DeviceVar and
    ''' ConnDevice stand for the variable grid and the device grid.
    ''' </summary>
    Private Enum SelectedControl
        None
        TV_Connection
        TV_Device
        DeviceVar
        ConnDevice
    End Enum

    ''' <summary>
    ''' Column positions of the connection grid. The members are cast to indices for Cols(...), so
    ''' their order must match the grid's column layout.
    ''' </summary>
    Private Enum grdConnessioniCols
        Status
        Name
        TipoConnessione
        StringaConnessione
        Attivo
        Description
    End Enum

    ''' <summary>
    ''' Column positions of the device grid, used as indices for Cols(...) and so tied to the grid's
    ''' column order.
    ''' </summary>
    Private Enum grdDispositiviCols
        Status
        Name
        Attivo
        Bidirectional
        SamplingTime
        VarTrigger
        FallingEdge
        OnChange
        Description
    End Enum

    ''' <summary>
    ''' Column positions of the variable grid, used as indices for Cols(...) and in the BeforeSort
    ''' and GetUnboundValue handlers to tell which column is involved.
    ''' </summary>
    Private Enum grdVariabiliCols
        Dispositivo
        Name
        TipoDati
        Lunghezza
        Description
    End Enum

    ''' <summary>
    ''' Application object cached at construction from modMain. It supplies the project, the
    ''' DriverAvviato flag, the logger, the help viewer and the Modificato flag that is set after
    ''' each change.
    ''' </summary>
    Private mLandadorApplication As IDatabaseApplication
    ''' <summary>
    ''' Private clipboard of deep clones taken by Copy. A single copy fills it with only one kind of
    ''' object (one connection, one device, or the selected variables or devices of a grid), so
    ''' Paste and aggiornaMenuEdit can decide what to do from the type of item 0.
    ''' </summary>
    Private mAppunti As New ArrayList
    ''' <summary>
    ''' Click count of the last tree MouseDown. A value of 2 makes the next BeforeExpand or
    ''' BeforeCollapse cancel itself once and reset this to 0, so a double click opens the
    ''' properties dialog without also toggling the node.
    ''' </summary>
    Private mClicks As Integer                                          'invalida i click del mouse
    ''' <summary>
    ''' True between BeforeResizeColumn and AfterResizeColumn of the variable grid. While it is set,
    ''' VariablesUpdate and the timer skip rebinding, so the grid is not rebuilt in the middle of a
    ''' column drag.
    ''' </summary>
    Private mIsColumnResizing As Boolean = False
    ''' <summary>
    ''' Raised by VariablesUpdate and consumed by the tmrUpdateVar tick, so any number of variable
    ''' updates between two ticks cost only one rebind.
    ''' </summary>
    Private mUpdateVar As Boolean = False

    ''' <summary>
    ''' Maps each StatoEnum value to its image. init assigns this map as the ImageMap of the Status
    ''' columns in the connection grid and the device grid.
    ''' </summary>
    Private mImgVariableMap As New Hashtable
    Private mColoreModifica As Color = Color.FromArgb(255, 255, 192)
    Private mColoreReadonly As Color = SystemColors.Window
    ''' <summary>
    ''' init creates a style named Modify from the Normal style with the edit colour above, and
    ''' keeps the Normal style itself as the read-only style.
    ''' </summary>
    Private mStileModifica As C1.Win.C1FlexGrid.CellStyle
    Private mStileReadonly As C1.Win.C1FlexGrid.CellStyle

    ''' <summary>
    ''' Last bounds seen while the window state was Normal. dimensioni_Resize keeps them up to date
    ''' so that Impostazioni saves the restored bounds even when the window is maximized or
    ''' minimized.
    ''' </summary>
    Private mLeft As Integer
    Private mTop As Integer
    Private mWidth As Integer
    Private mHeight As Integer

    Private mSettingsReaded As Boolean = False
    Private mStatoFinestra As FormWindowState = FormWindowState.Normal

    ''' <summary>
    ''' The application reference is taken from modMain only after the designer has built the
    ''' controls.
    ''' </summary>
    Public Sub New()

        'Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()

        'Aggiunge le istruzioni di inizializzazione dopo la chiamata a InitializeComponent()
        mLandadorApplication = modMain.LandadorApplication

    End Sub
    ''' <summary>
    ''' Reads modMain on every access, unlike mLandadorApplication, which is captured once in the
    ''' constructor.
    ''' </summary>
    Private ReadOnly Property LandadorApplication() As IDatabaseApplication
        Get
            Return modMain.LandadorApplication
        End Get
    End Property

    ''' <summary>
    ''' Snapshot of the window layout for saving and restoring. The getter builds a new settings
    ''' object from the tracked Normal-state bounds, the splitter position and the width of every
    ''' column of the three grids, stored in column order.
    ''' </summary>
    Public Property Impostazioni() As ImpostazioniFinestraDatabase
        Get
            Dim impostazioniFinestra As New ImpostazioniFinestraDatabase

            With impostazioniFinestra
                .WindowState = Me.WindowState
                .Left = mLeft
                .Top = mTop
                .Width = mWidth
                .Height = mHeight
                .PosSplitter = Me.Splitter.SplitPosition

                Dim i As Integer
                .ConnColumnsWidths.Clear()
                For i = 0 To grdConnessioni.Cols.Count - 1
                    .ConnColumnsWidths.Add(grdConnessioni.Cols(i).Width)
                Next

                .DispColumnsWidths.Clear()
                For i = 0 To grdDisp.Cols.Count - 1
                    .DispColumnsWidths.Add(grdDisp.Cols(i).Width)
                Next

                .VarColumnsWidths.Clear()
                For i = 0 To grdVariabili.Cols.Count - 1
                    .VarColumnsWidths.Add(grdVariabili.Cols(i).Width)
                Next
            End With

            Return impostazioniFinestra
        End Get
        Set(ByVal value As ImpostazioniFinestraDatabase)
            ' The setter applies the window state first, then the bounds. Width lists are applied
            ' by position, only up to the shorter of the list and the grid's column count: a saved
            ' list of 7 widths on a 9-column device grid sets columns 0 to 6 and leaves columns 7
            ' and 8 unchanged.
            With value
                Me.WindowState = .WindowState
                Me.SetBounds(.Left, .Top, .Width, .Height)
                Me.Splitter.SplitPosition = .PosSplitter

                Dim i As Integer
                For i = 0 To Math.Min(grdConnessioni.Cols.Count, .ConnColumnsWidths.Count) - 1
                    grdConnessioni.Cols(i).Width = .ConnColumnsWidths(i)
                Next

                For i = 0 To Math.Min(grdDisp.Cols.Count, .DispColumnsWidths.Count) - 1
                    grdDisp.Cols(i).Width = .DispColumnsWidths(i)
                Next

                For i = 0 To Math.Min(grdVariabili.Cols.Count, .VarColumnsWidths.Count) - 1
                    grdVariabili.Cols(i).Width = .VarColumnsWidths(i)
                Next
            End With
        End Set
    End Property


    ''' <summary>
    ''' Handles both Resize and Move. Bounds are recorded only in Normal state, and a Left or Top of
    ''' -32000 is not stored, so the saved position keeps its last ordinary value; the current
    ''' window state is recorded in every case.
    ''' </summary>
    Private Sub dimensioni_Resize(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles MyBase.Resize, MyBase.Move
        If WindowState = FormWindowState.Normal Then
            If Left <> -32000 Then
                mLeft = Left
            End If
            If Top <> -32000 Then
                mTop = Top
            End If
            mWidth = Width
            mHeight = Height
        End If

        mStatoFinestra = WindowState
    End Sub

    ''' <summary>
    ''' Variables bound to the rows of the variable grid's selection, top to bottom. With no valid
    ''' selection the empty array from Dim v(-1) is returned. Otherwise ReDim to BottomRow - TopRow
    ''' gives one slot per row: rows 2 to 4 give indices 0 to 2, filled from rows 2, 3 and 4.
    ''' </summary>
    Public ReadOnly Property SelectedVars() As Variabile()
        Get
            Dim v(-1) As Variabile
            If grdVariabili.Selection.IsValid Then
                ReDim v(grdVariabili.Selection.BottomRow - grdVariabili.Selection.TopRow)
                For i As Integer = 0 To v.Length - 1
                    v(i) = CType(grdVariabili.Rows(grdVariabili.Selection.TopRow + i).DataSource, Variabile)
                Next
            End If
            Return v
        End Get
    End Property

    ''' <summary>
    ''' Same approach as SelectedVars, applied to the device grid; each slot receives the
    ''' Dispositivo bound to one selected row.
    ''' </summary>
    Public ReadOnly Property SelectedDisp() As Dispositivo()
        Get
            Dim r As C1.Win.C1FlexGrid.CellRange = grdDisp.Selection
            Dim d(-1) As Dispositivo
            If r.IsValid Then
                ReDim d(r.BottomRow - r.TopRow)
                Dim i As Integer
                For i = 0 To d.Length - 1
                    d(i) = CType(grdDisp.Rows(r.TopRow + i).DataSource, Dispositivo)
                Next
            End If
            Return d
        End Get
    End Property

    ''' <summary>
    ''' Exact type test, so a node of a class derived from NodoConnessione would not match. Nothing
    ''' gives False, which lets callers pass TV.SelectedNode straight in.
    ''' </summary>
    Public Function IsNodoConnessione(ByVal n As TreeNode) As Boolean
        If n Is Nothing Then
            Return False
        End If
        Return (n.GetType Is GetType(NodoConnessione))
    End Function

    Public Function IsNodoDispositivo(ByVal n As TreeNode) As Boolean
        If n Is Nothing Then
            Return False
        End If
        Return (n.GetType Is GetType(NodoDispositivo))
    End Function

    'click sui bottoni della toolstrip
    Private Sub ts_ItemClicked(ByVal sender As Object, _
                               ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) _
                               Handles ts.ItemClicked
        ' Each toolbar button forwards to its menu item through PerformClick, so every command is
        ' carried out in one place, the menu item's Click handler.
        If e.ClickedItem Is tsConnessione Then
            msAddConnessione.PerformClick()
        End If
        If e.ClickedItem Is tsDispositivo Then
            msAddDispositivo.PerformClick()
        End If
        If e.ClickedItem Is tsVariabile Then
            msAddVariabile.PerformClick()
        End If
        If e.ClickedItem Is tsTaglia Then
            msEditTaglia.PerformClick()
        End If
        If e.ClickedItem Is tsCopia Then
            msEditCopia.PerformClick()
        End If
        If e.ClickedItem Is tsIncolla Then
            msEditIncolla.PerformClick()
        End If
        If e.ClickedItem Is tsElimina Then
            msEditElimina.PerformClick()
        End If
        If e.ClickedItem Is tsProperty Then
            msEditProprietà.PerformClick()
        End If
        If e.ClickedItem Is tsEsci Then
            msFileEsci.PerformClick()
        End If
        If e.ClickedItem Is tsHelp Then
            msAiutoGuida.PerformClick()
        End If
    End Sub

    'click su oggetti sulla menu Add
    Private Sub msAddConnessione_Click(ByVal sender As System.Object, _
                                       ByVal e As System.EventArgs) _
                                       Handles msAddConnessione.Click
        'prepara ed apre la finestra new connessione
        Dim fc As New frmConnessioni
        ' The dialog is disposed explicitly, because a form shown with ShowDialog is hidden rather
        ' than disposed when it closes.
        fc.ShowDialog(Me)
        fc.Dispose()
    End Sub

    Private Sub msAddDispositivo_Click(ByVal sender As System.Object, _
                                       ByVal e As System.EventArgs) _
                                       Handles msAddDispositivo.Click

        Dim fd As frmDispositivi

        ' The new device goes under the selected connection, or under the parent connection of the
        ' selected device. With no node selected, a message is shown and nothing is created.
        If IsNodoConnessione(TV.SelectedNode) Then
            'il nodoo selezionato è una connessione
            fd = New frmDispositivi(CType(TV.SelectedNode, NodoConnessione))

        ElseIf IsNodoDispositivo(TV.SelectedNode) Then
            'il nodo selezionato è un dispositivo, risale al suo paretne
            fd = New frmDispositivi(CType(TV.SelectedNode.Parent, NodoConnessione))

        Else
            MsgBox(Landador.Risorse.TestiCommon.mnuAddDispositivo_Click, MsgBoxStyle.Critical)
            Return
        End If

        fd.ShowDialog(Me)
        bsDispositivo.ResetBindings(False)

        ' The device list is rebound first. If the dialog produced a node, selecting it fires
        ' AfterSelect, which rebuilds the grids for that device.
        If fd.NodoDispositivo IsNot Nothing Then
            TV.SelectedNode = fd.NodoDispositivo   'causa l'aggiornamento dei grids con nuovo device (lento)
        End If
        fd.Dispose()
    End Sub

    Private Sub msAddVariabile_Click(ByVal sender As System.Object, _
                                     ByVal e As System.EventArgs) _
                                     Handles msAddVariabile.Click

        Dim fv As frmVariabili

        If TV.SelectedNode Is Nothing Then
            MessageBox.Show(Landador.Risorse.TestiCommon.mnuAddDispositivo_Click, App.Descrizione, _
                            MessageBoxButtons.OK, MessageBoxIcon.Stop)
            Exit Sub
        End If

        ' A new variable needs a target device: the selected device, or the only device of the
        ' selected connection. A connection with no devices, or with more than one, shows a
        ' message and stops rather than picking a device.
        If IsNodoConnessione(TV.SelectedNode) Then
            If TV.SelectedNode.Nodes.Count = 0 Then
                'non è presente alcun device
                MessageBox.Show(Landador.Risorse.TestiCommon.mnuAddVariabile_Click, App.Descrizione, _
                        MessageBoxButtons.OK, MessageBoxIcon.Stop)
                Exit Sub
            Else
                If TV.SelectedNode.Nodes.Count = 1 Then
                    'un solo dispositivo
                    fv = New frmVariabili(CType(TV.SelectedNode.Nodes(0), NodoDispositivo))
                Else
                    MessageBox.Show(Landador.Risorse.TestiCommon.mnuAddVariabile_Click2, App.Descrizione, _
                        MessageBoxButtons.OK, MessageBoxIcon.Stop)
                    Exit Sub
                End If

            End If
        Else
            fv = New frmVariabili(CType(TV.SelectedNode, NodoDispositivo))
        End If

        ' After the modal dialog the variable grid is rebound, so a new variable appears and the
        ' first-row style is put back.
        fv.ShowDialog(Me)
        resetBindingsVariabili()
        fv.Dispose()

    End Sub

    'apre la guida in linea
    Private Sub msAiutoGuida_Click(ByVal sender As System.Object, _
                                  ByVal e As System.EventArgs) _
                                  Handles msAiutoGuida.Click, btnHelp.Click

        'apre sul topic giusto
        mLandadorApplication.HTMLHelp.VisualizzaTopic(Me.Tag.ToString, Nothing)

    End Sub

    'esce dalla applicazione
    Private Sub msFileEsci_Click(ByVal sender As Object, _
                                 ByVal e As System.EventArgs) _
                                 Handles msFileEsci.Click

        Me.Close()

    End Sub

    Private Sub msEditProprietà_Click(ByVal sender As System.Object, _
                                  ByVal e As System.EventArgs) _
                                 Handles msEditProprietà.Click

        ' The connection and device grids reuse the tree's properties, relying on MouseDown having
        ' synced the tree selection. The variable grid needs a selected row (it is empty while a
        ' connection is selected).
        If Me.ActiveControl Is TV Then
            TV_Proprietà()
            Exit Sub
        End If
        If Me.ActiveControl Is grdVariabili Then
            ' With several rows selected, the dialog opens only for the top row.
            If grdVariabili.Selection.IsValid Then varPropertyFromRow(grdVariabili.Selection.TopRow)
            Exit Sub
        End If
        If Me.ActiveControl Is grdConnessioni Then
            TV_Proprietà()   'il nodo selezionato è una connessione
            Exit Sub
        End If
        If Me.ActiveControl Is grdDisp Then
            TV_Proprietà()
            Exit Sub
        End If

    End Sub

    Private Sub msEditElimina_Click(ByVal sender As Object, _
                                   ByVal e As System.EventArgs) _
                                    Handles msEditElimina.Click

        ' Delete acts on whichever control is active, and each handled branch ends by setting
        ' Modificato. With no relevant control active it returns without touching Modificato, and
        ' any exception is logged instead of leaving the click handler.
        Try
            If Me.ActiveControl Is TV Then
                Dim n As TreeNode = TV.SelectedNode                              'elimina solo se la TV ha il focus (dovrebbe avere enabled=false)

                If n Is Nothing Then
                    Exit Sub
                Else
                    ' Any node that is not a connection node is handled as a device node; updateTV
                    ' and the Add methods build the tree from only these two node types.
                    If IsNodoConnessione(n) Then
                        eliminaConnessione(CType(n, NodoConnessione))
                    Else
                        eliminaDispositivo(CType(n, NodoDispositivo))
                    End If
                End If
            ElseIf Me.ActiveControl Is grdVariabili Then
                Dim r As C1.Win.C1FlexGrid.CellRange = grdVariabili.Selection
                If r.IsValid Then
                    Dim i As Integer
                    ' Rows are visited from the bottom of the selection upward, and rows 0
                    ' (header) and 1 (the key variable) are never removed, so a selection of rows
                    ' 1 to 3 deletes only rows 3 and 2. Each variable is removed from its own
                    ' device's list, and the grid shows the change only after
                    ' resetBindingsVariabili.
                    For i = r.BottomRow To r.TopRow Step -1
                        If i > 1 Then
                            Dim v As Variabile = CType(grdVariabili.Rows(i).DataSource, Variabile)
                            v.Dispositivo.Variabili.Remove(v)
                        End If
                    Next
                End If
                r = Nothing
                resetBindingsVariabili()
            ElseIf Me.ActiveControl Is grdConnessioni Then
                Dim r As C1.Win.C1FlexGrid.CellRange = grdConnessioni.Selection
                If r.IsValid Then
                    Dim i As Integer
                    ' Each selected connection row is mapped back to its tree node by name, and
                    ' eliminaConnessione then removes that node together with all its devices.
                    For i = r.BottomRow To r.TopRow Step -1
                        eliminaConnessione(GetNodoConnessione(CType(grdConnessioni.Rows(i).DataSource, Connessione)))
                    Next
                End If
                r = Nothing
                'ripristina il databinding

                bsConnessione.ResetBindings(False)
            ElseIf Me.ActiveControl Is grdDisp Then
                Dim r As C1.Win.C1FlexGrid.CellRange = grdDisp.Selection
                If r.IsValid Then
                    Dim conn As Connessione = CType(grdDisp.Rows(r.TopRow).DataSource, Dispositivo).Connessione
                    Dim i As Integer
                    For i = r.BottomRow To r.TopRow Step -1
                        ' Each selected device row is resolved to its tree node through its
                        ' connection's name and its own name, then removed from both the model and
                        ' the tree.
                        eliminaDispositivo(GetNodoDispositivo(CType(grdDisp.Rows(i).DataSource, Dispositivo)))
                    Next
                End If
                r = Nothing
                bsDispositivo.ResetBindings(False)
            Else
                Exit Sub
            End If
            mLandadorApplication.Modificato = True
        Catch ex As System.Exception
            mLandadorApplication.Logger.WriteException(ex.ToString, True)
        End Try

    End Sub

    ''' <summary>
    ''' Removes the device from its owning connection's list, found through the device's back
    ''' reference, and removes its node from the tree, then rebinds the device grid. The node must
    ''' still be in the tree, because its Parent is used.
    ''' </summary>
    Private Sub eliminaDispositivo(ByVal nodoDisp As NodoDispositivo)
        Dim d As Dispositivo = nodoDisp.Dispositivo
        d.Connessione.Dispositivi.Remove(d)
        nodoDisp.Parent.Nodes.Remove(nodoDisp)
        bsDispositivo.ResetBindings(False) 'aggiorna grids
    End Sub

    ''' <summary>
    ''' Removes every device first, then removes the connection from the project and its node from
    ''' the tree.
    ''' </summary>
    Private Sub eliminaConnessione(ByVal nodoConn As NodoConnessione)
        'cancella tutti i dispositivi della connessione
        For i As Integer = 0 To nodoConn.Nodes.Count - 1
            eliminaDispositivo(CType(nodoConn.Nodes(0), NodoDispositivo))
        Next

        mLandadorApplication.Project.Connessioni.Remove(nodoConn.Connessione)
        TV.Nodes.Remove(nodoConn)

        ' Once the tree is empty, the grids are refreshed here so that AggiornaGrids takes its
        ' no-selection branch and unbinds both the device and the variable sources.
        If TV.Nodes.Count = 0 Then
            AggiornaGrids()
        End If
    End Sub


    Private Sub msEditCopia_Click(ByVal sender As Object, _
                                 ByVal e As System.EventArgs) _
                                 Handles msEditCopia.Click

        'inserisce gli oggetto selezionati in appunti
        mAppunti.Clear()
        ' The clipboard is cleared first, so a copy with nothing usable selected leaves it empty.
        ' Each object is deep-cloned at copy time, so later edits to the originals do not change
        ' what gets pasted.
        Select Case getSelectedControl()

            Case SelectedControl.TV_Connection
                Dim n As NodoConnessione = CType(TV.SelectedNode, NodoConnessione)
                mAppunti.Add(n.Connessione.DeepClone())

            Case SelectedControl.TV_Device
                Dim n As NodoDispositivo = CType(TV.SelectedNode, NodoDispositivo)
                mAppunti.Add(n.Dispositivo.DeepClone())

            Case SelectedControl.DeviceVar
                For Each v As Variabile In Me.SelectedVars
                    mAppunti.Add(v.DeepClone())
                Next

            Case SelectedControl.ConnDevice
                For Each d As Dispositivo In Me.SelectedDisp
                    mAppunti.Add(d.DeepClone())
                Next

        End Select

        ' The menus are recomputed because whether Paste is enabled depends on what the clipboard
        ' now holds.
        aggiornaMenuEdit()
    End Sub

    Private Sub msEditTaglia_Click(ByVal sender As System.Object, _
                         ByVal e As System.EventArgs) _
                            Handles msEditTaglia.Click

        ' Cut is Copy followed by Delete, run only when the variable grid has a valid selection.
        ' Both steps go through PerformClick, so each acts on whichever control is active at that
        ' moment.
        If grdVariabili.Selection.IsValid Then
            msEditCopia.PerformClick()
            msEditElimina.PerformClick()
        End If

    End Sub

    ''' <summary>
    ''' Paste needs at least one clipboard item and a selected tree node; the case is then chosen by
    ''' the type name of the first item.
    ''' </summary>
    Private Sub msEditIncolla_Click(ByVal sender As System.Object, _
             ByVal e As System.EventArgs) _
            Handles msEditIncolla.Click
        'inserisce gli oggetti da appunti


        If mAppunti.Count = 0 OrElse TV.SelectedNode Is Nothing Then
            Exit Sub
        End If

        'in base al tipo di appunto
        Select Case mAppunti.Item(0).GetType.Name

            Case "Connessione"
                ' The stored clone is cloned again, so the clipboard can be pasted any number of
                ' times and each paste gets an independent object. The name is made unique in the
                ' project before the connection and its device nodes are added.
                Dim conn As Connessione = TryCast(mAppunti.Item(0), Connessione).DeepClone
                conn.Name = mLandadorApplication.Project.GetUniqueConnName(conn.Name)
                AddConnessione(conn)

            Case "Dispositivo"
                'impossibile incollare se selezionato il root
                Dim dispo As Dispositivo = TryCast(mAppunti.Item(0), Dispositivo).DeepClone
                Dim conn As Connessione

                ' A device is pasted under the selected connection or, when a device is selected,
                ' under that device's parent connection. Its name is made unique within the target
                ' connection.
                If IsNodoConnessione(TV.SelectedNode) Then
                    conn = CType(TV.SelectedNode, NodoConnessione).Connessione
                Else
                    'sicuramente è un dispositivo
                    conn = CType(TV.SelectedNode.Parent, NodoConnessione).Connessione
                End If
                dispo.Name = conn.GetUniqueDispName(dispo.Name) 'cambia il nome
                AddDispositivo(conn, dispo)

            Case "Variabile"
                'è comunque una copia profonda dell'oggetto
                'impossibile incollare se selezionato il root
                Dim v As Variabile = Nothing
                Dim d As Dispositivo
                Dim appunto As Object
                ' Variables can only be pasted into a selected device. With a connection selected,
                ' the paste stops here without changing anything or setting Modificato.
                If IsNodoConnessione(TV.SelectedNode) Then Return
                d = CType(TV.SelectedNode, NodoDispositivo).Dispositivo

                ' Every clipboard variable is cloned, renamed to be unique within the target
                ' device and appended to its list; at the end v holds the last one added.
                For Each appunto In mAppunti
                    v = CType(appunto, Variabile).DeepClone  'clona le variabili (ha senso?!)
                    v.Name = d.GetUniqueVarName(v.Name)
                    d.Variabili.Add(v)
                Next

                resetBindingsVariabili()
                ' The last pasted variable's row is selected. List index n maps to grid row n + 1
                ' because of the header row, so index 5 selects row 6.
                If v IsNot Nothing AndAlso v.Index <> -1 Then
                    GridSelection(v.Index + 1)
                End If

            Case Else
                Exit Sub

        End Select
        ' Every case that pastes something ends here: the grids are synced with the tree and the
        ' project is marked as modified.
        AggiornaGrids()
        mLandadorApplication.Modificato = True

    End Sub

    ''' <summary>
    ''' Opens the variable dialog for the variable bound to the given row, passing the tree node of
    ''' its device looked up by name. Afterwards the grid is rebound and the dialog's variable is
    ''' reselected at row Index + 1, so the selection follows the variable even if its position
    ''' changed.
    ''' </summary>
    Private Sub varPropertyFromRow(ByVal row As Integer)
        Dim v As Variabile = CType(grdVariabili.Rows(row).DataSource, Variabile)
        Dim dlg As New frmVariabili(GetNodoDispositivo(v.Dispositivo), v)
        dlg.ShowDialog(Me)
        resetBindingsVariabili()
        'seleziona la variabile nella griglia
        If dlg.Variabile.Index <> -1 Then
            GridSelection(dlg.Variabile.Index + 1)
        End If
        dlg.Dispose()
    End Sub

    ''' <summary>
    ''' Returns the variable bound to a data row, or Nothing for row 0 (the header) and for any row
    ''' outside the grid.
    ''' </summary>
    Private Function getVarFromRow(ByVal row As Integer) As Variabile
        If row > 0 AndAlso row < grdVariabili.Rows.Count Then
            Return CType(grdVariabili.Rows(row).DataSource, Variabile)
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Adds the connection to the project and builds its tree node with one child per device,
    ''' setting each device's Connessione back reference to this connection along the way. The node
    ''' is then expanded and the connection grid rebound.
    ''' </summary>
    Public Sub AddConnessione(ByVal conn As Connessione)
        'inserisce una connessione dato un oggetto
        mLandadorApplication.Project.Connessioni.Add(conn)

        Dim n As New NodoConnessione(Me, conn)
        TV.Nodes.Add(n)
        For Each disp As Dispositivo In conn.Dispositivi
            disp.Connessione = conn
            Dim nDisp As New NodoDispositivo(Me, disp)
            n.Nodes.Add(nDisp)
        Next
        n.Expand()
        bsConnessione.ResetBindings(False)
    End Sub

    ''' <summary>
    ''' disp.Connessione is assigned before the parent node is looked up through it, so the
    ''' assignment has to stay ahead of the GetNodoConnessione calls.
    ''' </summary>
    Public Sub AddDispositivo(ByVal conn As Connessione, ByVal disp As Dispositivo)
        'inserisce un dispositivo dato l'oggetto e la connessione padre (che non deve essere letto da disp)
        conn.Dispositivi.Add(disp)
        disp.Connessione = conn
        Dim n As New NodoDispositivo(Me, disp)
        Me.GetNodoConnessione(disp.Connessione).Nodes.Add(n)
        n.Expand()
        Me.GetNodoConnessione(disp.Connessione).Expand()
        bsDispositivo.ResetBindings(False)

    End Sub

    ''' <summary>
    ''' Finds a top-level node by key: the string indexer of TreeNodeCollection matches node names,
    ''' so the node is returned only when its Name equals the connection's name, and Nothing
    ''' otherwise.
    ''' </summary>
    Friend Function GetNodoConnessione(ByVal conn As Connessione) As NodoConnessione
        Dim n As TreeNode
        n = TV.Nodes.Item(conn.Name)
        If n Is Nothing Then
            Return Nothing
        Else
            Return CType(n, NodoConnessione)
        End If
    End Function

    ''' <summary>
    ''' Two-level lookup by key: first the connection node by the device's connection name, then the
    ''' device node under it by the device's name. Returns Nothing if the device has no connection
    ''' or if either name is not found.
    ''' </summary>
    Friend Function GetNodoDispositivo(ByVal disp As Dispositivo) As NodoDispositivo
        Dim n As TreeNode

        If disp.Connessione Is Nothing Then Return Nothing

        n = TV.Nodes.Item(disp.Connessione.Name)
        If n IsNot Nothing Then
            n = n.Nodes.Item(disp.Name)
            If n IsNot Nothing Then
                Return CType(n, NodoDispositivo)
            End If
        End If
        Return Nothing
    End Function

    'calcola quale oggetto è selezionato: TreeView, grdvariabile ecc...
    Private Function getSelectedControl() As SelectedControl
        ' The tree is checked first, with ContainsFocus, so a focused tree with no selected node
        ' gives None even if a grid was active earlier. Only the variable grid and the device grid
        ' map to a grid kind; the connection grid gives None, and Copy then does nothing there.
        If TV.ContainsFocus Then
            If TV.SelectedNode Is Nothing Then
                Return SelectedControl.None
            Else
                'informazione relativa alla selezione
                If IsNodoConnessione(TV.SelectedNode) Then
                    Return SelectedControl.TV_Connection
                Else
                    Return SelectedControl.TV_Device
                End If
            End If
        End If
        If Me.ActiveControl Is grdVariabili Then
            Return SelectedControl.DeviceVar
        End If
        If Me.ActiveControl Is grdDisp Then
            Return SelectedControl.ConnDevice
        End If
        Return SelectedControl.None
    End Function


    'aggiorna il control tree view
    Private Sub updateTV()
        ' Rebuilds the whole tree from the project: one node per connection and one child per
        ' device, with each device's back reference reset to its connection. Node building is
        ' batched between BeginUpdate and EndUpdate.
        Dim n As TreeNode              'nodo da aggiungere al TV
        Dim nc As NodoConnessione      'nodo connessione 
        Dim dc As Connessione          'connessione sulla quale iterare
        Dim dd As Dispositivo          'dispositivo sul quale iterare

        With TV
            .BeginUpdate()
            .Nodes.Clear()      'elimina tutto!!!

            For Each dc In mLandadorApplication.Project.Connessioni
                nc = New NodoConnessione(Me, dc)
                .Nodes.Add(nc)

                For Each dd In dc.Dispositivi
                    n = New NodoDispositivo(Me, dd)
                    dd.Connessione = dc
                    nc.Nodes.Add(n)
                Next
            Next

            .EndUpdate()
            .ExpandAll()
            ' Selecting the first node fires AfterSelect, which fills the device and variable
            ' grids.
            If .Nodes.Count > 0 Then
                .SelectedNode = .Nodes.Item(0)
            End If
        End With

        ' Clearing the data source first forces a fresh bind even when the same list is assigned
        ' again.
        bsConnessione.DataSource = Nothing
        bsConnessione.DataSource = mLandadorApplication.Project.Connessioni

    End Sub

    ''' <summary>
    ''' Opens the dialog that matches the selected node: the connection dialog with its node, or the
    ''' device dialog with the parent connection node and the device node. Afterwards the node
    ''' returned by the dialog is selected, which fires AfterSelect and refreshes the grids.
    ''' </summary>
    Private Sub TV_Proprietà()
        Dim n As TreeNode = TV.SelectedNode
        If n Is Nothing Then
            Exit Sub
        End If

        If IsNodoConnessione(n) Then
            Dim df As New frmConnessioni(CType(n, NodoConnessione))
            df.ShowDialog(Me)
            If df.NodoConnessione IsNot Nothing Then
                TV.SelectedNode = df.NodoConnessione
            End If
            df.Dispose()
        Else
            Dim df As New frmDispositivi(CType(n.Parent, NodoConnessione), CType(n, NodoDispositivo))

            df.ShowDialog(Me)
            bsDispositivo.ResetBindings(False)
            If df.NodoDispositivo IsNot Nothing Then
                TV.SelectedNode = df.NodoDispositivo
            End If
            df.Dispose()
        End If


    End Sub


    ''' <summary>
    ''' Every change of tree selection refreshes the grids and recomputes the Edit commands.
    ''' </summary>
    Private Sub TV_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) _
    Handles TV.AfterSelect

        'seleziona oggeto nella treeview
        AggiornaGrids()
        aggiornaMenuEdit()
    End Sub

    Private Sub TV_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles TV.DoubleClick

        TV_Proprietà()
    End Sub

    ''' <summary>
    ''' Any mouse press makes the tree the active control and records the click count. A right click
    ''' also selects the node under the pointer, so the context menu and the Edit commands act on
    ''' that node.
    ''' </summary>
    Private Sub tv_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) _
    Handles TV.MouseDown

        mClicks = e.Clicks
        Me.ActiveControl = TV
        If TV.Nodes.Count = 0 Then Exit Sub

        If e.Button = Windows.Forms.MouseButtons.Right Then
            Dim p As Point
            Dim n As TreeNode
            p.X = e.X
            p.Y = e.Y
            n = TV.GetNodeAt(p)
            If n IsNot Nothing Then
                TV.SelectedNode = n
            End If

        End If
    End Sub

    Private Sub tv_BeforeCollapse(ByVal sender As Object, _
    ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) _
    Handles TV.BeforeCollapse
        ' The BeforeExpand or BeforeCollapse raised by a double click is cancelled once and the
        ' counter is reset, so later single clicks on the expand sign still work.
        If mClicks = 2 Then
            mClicks = 0
            e.Cancel = True
        End If
    End Sub

    Private Sub tv_BeforeExpand(ByVal sender As Object, _
        ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) _
        Handles TV.BeforeExpand
        If mClicks = 2 Then
            mClicks = 0
            e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' Row 1 gets the style back only when the grid has rows beyond the fixed ones, so an empty
    ''' variable list leaves the grid's row styles as they are.
    ''' </summary>
    Private Sub resetBindingsVariabili()
        bsVariabile.ResetBindings(False)

        'since every table change over ResetBindings reset the own style to the managed cell grid 
        'I have to rearm the styles of the otherwise my style for first row will be resetted by ResetBindings
        Dim s As C1.Win.C1FlexGrid.CellStyle = grdVariabili.Styles("PrimaRiga")
        With grdVariabili
            If .Rows.Count > .Rows.Fixed Then
                .Rows(1).Style = s
            End If
        End With

    End Sub

    'sincronizza la selezione del tree view con gli eventuali grid presenti
    Public Sub AggiornaGrids(Optional ByVal forceUpdate As Boolean = False) Implements IDatabaseMainForm.AggiornaGrids
        ' Central refresh after a selection or data change. It locks or unlocks editing and
        ' colours the editable columns according to DriverAvviato, rebinds the device and variable
        ' sources for the selected node, then restores the variable row that was current before.
        ' Exceptions are logged, not thrown.
        Dim disp As Dispositivo
        Dim conn As Connessione = Nothing
        Dim rVar As Integer
        Dim cModificabile As Color = Color.LemonChiffon
        Dim cOrig As Color
        Dim s As C1.Win.C1FlexGrid.CellStyle

        ' The current variable row is saved before rebinding, because a new data source moves the
        ' cursor. GridSelection restores it at the end, clamped to the new row count.
        rVar = grdVariabili.Row     'per restore selezione varibile

        ' The Name column's back colour is the neutral colour restored while the driver runs.
        cOrig = grdVariabili.Cols(grdVariabiliCols.Name).Style.BackColor
        s = grdVariabili.Styles("PrimaRiga")

        Try
            ' All three grids follow the driver state, and the Description column of the variable
            ' grid has its own AllowEditing set to the same value.
            grdConnessioni.AllowEditing = Not mLandadorApplication.DriverAvviato
            grdDisp.AllowEditing = Not mLandadorApplication.DriverAvviato
            grdVariabili.AllowEditing = Not mLandadorApplication.DriverAvviato
            grdVariabili.Cols(grdVariabiliCols.Description).AllowEditing = Not mLandadorApplication.DriverAvviato

            ' The editable columns: Attivo/Description in the connection and device grids,
            ' Description in the variable grid.
            If mLandadorApplication.DriverAvviato Then
                grdConnessioni.Cols(grdConnessioniCols.Attivo).Style.BackColor = cOrig
                grdConnessioni.Cols(grdConnessioniCols.Description).Style.BackColor = cOrig

                grdDisp.Cols(grdDispositiviCols.Attivo).Style.BackColor = cOrig
                grdDisp.Cols(grdDispositiviCols.Description).Style.BackColor = cOrig

                grdVariabili.Cols(grdVariabiliCols.Description).Style.BackColor = cOrig
            Else
                grdConnessioni.Cols(grdConnessioniCols.Attivo).Style.BackColor = cModificabile
                grdConnessioni.Cols(grdConnessioniCols.Description).Style.BackColor = cModificabile

                grdDisp.Cols(grdDispositiviCols.Attivo).Style.BackColor = cModificabile
                grdDisp.Cols(grdDispositiviCols.Description).Style.BackColor = cModificabile

                grdVariabili.Cols(grdVariabiliCols.Description).Style.BackColor = cModificabile
            End If


            ' With a device selected, the device grid lists all devices of its connection and the
            ' variable grid lists this device's variables; the Dispositivo column is hidden
            ' because every row belongs to the same device.
            If IsNodoDispositivo(TV.SelectedNode) Then
                'il nodo selezionato è un dispositivo, risale al suo paretne

                conn = CType(TV.SelectedNode.Parent, NodoConnessione).Connessione
                disp = CType(TV.SelectedNode, NodoDispositivo).Dispositivo
                'aggiorna visibilità colonna Dispositivo
                grdVariabili.Cols(grdVariabiliCols.Dispositivo).Visible = False

                ' The device source is reassigned only when it points to a different list, so
                ' moving between devices of the same connection does not rebind the device grid.
                If bsDispositivo.DataSource IsNot conn.Dispositivi Then
                    bsDispositivo.DataSource = conn.Dispositivi
                End If

                'Impostazione nuova datasource causa settaggio della cellstyle di riga 0
                'rispristina la cellstyle di riga 0
                With grdVariabili
                    ' Assigning the same list again would not rebind, so the source is cleared
                    ' first; afterwards the first-row style is put back, because rebinding
                    ' replaced it.
                    If bsVariabile.DataSource Is disp.Variabili Then
                        bsVariabile.DataSource = Nothing  'forzatura nuovo databind
                    End If
                    bsVariabile.DataSource = disp.Variabili
                    If .Rows.Count > .Rows.Fixed Then
                        .Rows(1).Style = s
                    End If
                End With

            ElseIf IsNodoConnessione(TV.SelectedNode) Then

                ' With a connection selected, the variable grid is emptied and the device grid
                ' shows that connection's devices.
                bsConnessione.ResetBindings(False)
                bsVariabile.DataSource = Nothing
                conn = CType(TV.SelectedNode, NodoConnessione).Connessione
                If bsDispositivo.DataSource IsNot conn.Dispositivi Then
                    bsDispositivo.DataSource = conn.Dispositivi
                End If

            Else
                ' With no node selected, both the device source and the variable source are
                ' cleared.
                bsVariabile.DataSource = Nothing
                bsDispositivo.DataSource = Nothing
            End If

            ' The saved row is restored only while the variable grid is visible, and GridSelection
            ' then picks that grid.
            If grdVariabili.Visible Then
                GridSelection(rVar) 'Ripristina la selezione della variabile
            End If
        Catch ex As System.Exception
            mLandadorApplication.Logger.WriteException(ex.ToString, True)
        End Try

    End Sub


    ''' <summary>
    ''' Single-row form: selects only topRow.
    ''' </summary>
    Public Sub GridSelection(ByVal topRow As Integer)
        GridSelection(topRow, topRow)
    End Sub


    ''' <summary>
    ''' Selects rows in the first visible grid, checked in the order variables, devices,
    ''' connections. Nothing happens for a topRow of 0 or less, for topRow above bottomRow, or for a
    ''' grid that has only fixed rows. Rows past the end are clamped, so with 4 data rows (Count 5)
    ''' a request for rows 7 to 9 selects row 4.
    ''' </summary>
    Private Sub GridSelection(ByVal topRow As Integer, ByVal bottomRow As Integer)
        'seleziona la variabile
        Dim g As C1.Win.C1FlexGrid.C1FlexGrid
        If grdVariabili.Visible Then
            g = grdVariabili
        ElseIf grdDisp.Visible Then
            g = grdDisp
        ElseIf grdConnessioni.Visible Then
            g = grdConnessioni
        Else : Return
        End If

        With g.Rows

            If topRow <= bottomRow AndAlso topRow > 0 AndAlso .Count <> .Fixed Then
                If topRow > .Count - 1 Then topRow = .Count - 1
                If bottomRow > .Count - 1 Then bottomRow = .Count - 1
                ' Row sets the cursor row, and RowSel sets the other end of the selected range.
                g.Row = topRow     'variabile selezionata
                g.RowSel = bottomRow 'anchor
            End If

        End With

    End Sub

#Region "Eventi grids"

    'cambia i dati in connessioni
    Private Sub grd_AfterEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) _
        Handles grdConnessioni.AfterEdit, grdVariabili.AfterEdit, grdDisp.AfterEdit
        ' Any in-cell edit in any of the three grids marks the project as modified.
        mLandadorApplication.Modificato = True
    End Sub

    'selezione su right mouse button
    Private Sub grd_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) _
        Handles grdConnessioni.MouseDown, grdVariabili.MouseDown, grdDisp.MouseDown

        Dim g As C1.Win.C1FlexGrid.C1FlexGrid
        Dim ht As C1.Win.C1FlexGrid.HitTestInfo

        g = CType(sender, C1.Win.C1FlexGrid.C1FlexGrid)

        ' A right click focuses the grid and moves the cursor to the clicked data row, unless that
        ' row is already part of the selection; a right click inside a multi-row selection
        ' therefore keeps the whole selection for the context menu.
        If (e.Button = Windows.Forms.MouseButtons.Right) Then
            With g
                .Focus()        'anche il mouse set the focus, focus set appliction main menù
                'verifica se il mouse punta su un elemento, in caso lo seleziona
                ht = .HitTest(e.X, e.Y)
                If ht.Row >= .Rows.Fixed AndAlso Not .Selection.ContainsRow(ht.Row) Then
                    .Col = ht.Column
                    .Row = ht.Row
                End If
            End With
        End If

        'seleziona l'oggetto corrsipondente
        If g IsNot Nothing AndAlso g.Row > -1 Then
            ' For the device and connection grids, the object bound to the cursor row is selected
            ' in the tree, so the tree selection matches the grid row.
            If g Is grdDisp Then
                TV.SelectedNode = GetNodoDispositivo(CType(grdDisp.Rows(grdDisp.Row).DataSource, Dispositivo))
            End If
            If g Is grdConnessioni Then
                TV.SelectedNode = GetNodoConnessione(CType(grdConnessioni.Rows(grdConnessioni.Row).DataSource, Connessione))
            End If
        End If

    End Sub

    'doppio click su colonna in proprietà
    Private Sub grd_BeforeDoubleClick(ByVal sender As Object, _
                                      ByVal e As C1.Win.C1FlexGrid.BeforeMouseDownEventArgs) _
                                     Handles grdConnessioni.BeforeDoubleClick, grdVariabili.BeforeDoubleClick, grdDisp.BeforeDoubleClick
        Dim g As C1.Win.C1FlexGrid.C1FlexGrid = CType(sender, C1.Win.C1FlexGrid.C1FlexGrid)
        Dim ht As C1.Win.C1FlexGrid.HitTestInfo = g.HitTest(e.X, e.Y)

        ' Only double clicks on a cell are handled. The grid's own in-cell editing is cancelled
        ' and the properties dialog opens instead, for the clicked row's variable or, in the other
        ' two grids, for the tree's selected node.
        If ht.Type = C1.Win.C1FlexGrid.HitTestTypeEnum.Cell Then
            'blocca la modifica della cella
            e.Cancel = True
            If g Is grdVariabili Then
                varPropertyFromRow(ht.Row)
            Else
                TV_Proprietà()
            End If
        End If
    End Sub

    Private Sub grdVariabili_AfterSort(ByVal sender As Object, _
                                       ByVal e As C1.Win.C1FlexGrid.SortColEventArgs) _
                                        Handles grdVariabili.AfterSort
        ' Draws the sort indicator on the sorted column, since the sorting itself is done on the
        ' list in BeforeSort.
        grdVariabili.ShowSortAt(e.Order, e.Col)
    End Sub

    'ordine delle variabili richiesto cambiato
    Private Sub grdVariabili_BeforeSort(ByVal sender As Object, _
                                        ByVal e As C1.Win.C1FlexGrid.SortColEventArgs) _
                                         Handles grdVariabili.BeforeSort
        ' The shared ComparaVariabile.Default instance is set to the clicked column's key and then
        ' used to sort the bound variable list itself, so the device's stored variable order
        ' changes, not only the view. Columns without a key cancel the sort.
        Dim comparer As ComparaVariabile = ComparaVariabile.Default

        'ordina la variabile
        Select Case CType(e.Col, grdVariabiliCols)
            Case grdVariabiliCols.Name
                comparer.OrdinaPer(ComparaVariabile.TipoComparazione.Name)
            Case grdVariabiliCols.TipoDati
                comparer.OrdinaPer(ComparaVariabile.TipoComparazione.TipoDati)
            Case grdVariabiliCols.Lunghezza
                comparer.OrdinaPer(ComparaVariabile.TipoComparazione.Lunghezza)
            Case grdVariabiliCols.Description
                comparer.OrdinaPer(ComparaVariabile.TipoComparazione.Description)
            Case grdVariabiliCols.Dispositivo
                comparer.OrdinaPer(ComparaVariabile.TipoComparazione.DeviceName)
            Case Else
                e.Cancel = True
                Exit Sub
        End Select
        comparer = Nothing
        ' Expects the variable source to be a List(Of Variabile); the grid is refreshed afterwards
        ' to show the new order.
        CType(bsVariabile.DataSource, List(Of Variabile)).Sort(ComparaVariabile.Default)
        grdVariabili.Refresh()

    End Sub

    'inserisce datamap per le colonne
    Private Sub grdVariabili_GetUnboundValue(ByVal sender As Object, _
                                        ByVal e As C1.Win.C1FlexGrid.UnboundValueEventArgs) _
                                        Handles grdVariabili.GetUnboundValue
        ' Fills unbound cells, skipping the header rows. The Dispositivo column gets the owning
        ' device's name, or a fixed placeholder when there is none, and for STRING variables the
        ' Lunghezza column shows LengthToString.
        If e.Row < grdVariabili.Rows.Fixed Then Exit Sub
        Dim v As Variabile = CType(grdVariabili.Rows(e.Row).DataSource, Variabile)
        If e.Col = grdVariabiliCols.Dispositivo Then
            If v.Dispositivo Is Nothing Then
                e.Value = "??????"
            Else
                e.Value = v.Dispositivo.Name
            End If
        End If

        If e.Col = grdVariabiliCols.Lunghezza Then
            If v.TipoDati = Data.DatabaseDataType.STRING Then
                'In BitMask il valore di default 
                e.Value = v.LengthToString
            End If
        End If

    End Sub

    'permette l'editing della maschera
    Private Sub grdVariabili_SetupEditor(ByVal sender As Object, _
                                        ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) _
                                        Handles grdVariabili.SetupEditor
        ' Dropdown editors show up to 20 items before they start scrolling.
        If TypeOf grdVariabili.Editor Is ComboBox Then
            CType(grdVariabili.Editor, ComboBox).MaxDropDownItems = 20
        End If
    End Sub


#End Region


#Region "Metodi per tmrUpdateVar"
    Private Sub grdVariabili_AfterResizeColumn(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) _
    Handles grdVariabili.AfterResizeColumn
        'disabilita impostazione taimer
        mIsColumnResizing = False
    End Sub

    Private Sub grdVariabili_BeforeResizeColumn(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) _
    Handles grdVariabili.BeforeResizeColumn
        'abilita variazione valore tramite timer
        mIsColumnResizing = True
    End Sub


    ''' <summary>
    ''' Called when a device's variables change. It only raises mUpdateVar, and only when that
    ''' device or its parent connection is the selected node, leaving the rebind to the timer;
    ''' during a column resize it does nothing.
    ''' </summary>
    Friend Sub VariablesUpdate(ByVal nodoDispositivo As NodoDispositivo) Implements IDatabaseMainForm.VariablesUpdate
        'quando le variabili del dispositivo passato  vengono aggiornate, viene lanciato l'evento
        'Eseguire il controllo sul dispositivo 
        If mIsColumnResizing Then Exit Sub
        Dim tn As TreeNode = TV.SelectedNode
        If tn Is nodoDispositivo OrElse tn Is nodoDispositivo.Parent Then
            mUpdateVar = True
        End If
    End Sub

    Private Sub tmrUpdateVar_Tick(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles tmrUpdateVar.Tick
        'disabilitare massarrivo evento
        If mIsColumnResizing Then Exit Sub
        ' At most one rebind per tick, and the flag is cleared only after the rebind.
        If mUpdateVar Then
            resetBindingsVariabili()
            mUpdateVar = False
        End If
    End Sub

#End Region

    ''' <summary>
    ''' While the driver is stopped, the drag effect is chosen for the node under the pointer: Copy
    ''' when bit 8 of KeyState (the Ctrl key) is set, Move otherwise, and None when there is no node
    ''' or the node fails the type test. e.X and e.Y are screen coordinates, hence PointToClient.
    ''' </summary>
    Private Sub TV_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) _
    Handles TV.DragOver
        ' Controllo sul drag del mouse
        If Not mLandadorApplication.DriverAvviato Then
            Dim t As TreeNode
            Dim p As Point
            p.X = e.X
            p.Y = e.Y
            t = TV.GetNodeAt(TV.PointToClient(p).X, TV.PointToClient(p).Y)
            If Not t Is Nothing AndAlso t.GetType Is GetType(Dispositivo) Then
                If (e.KeyState And 8) = 8 Then
                    e.Effect = DragDropEffects.Copy
                Else
                    e.Effect = DragDropEffects.Move
                End If
            Else
                e.Effect = DragDropEffects.None
            End If
        End If
    End Sub

    ''' <summary>
    ''' A drop replays the clipboard commands: Copy (or Cut for a move) on the current selection,
    ''' then the target node is selected and Paste runs on it.
    ''' </summary>
    Private Sub TV_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) _
    Handles TV.DragDrop
        'gestisce il dragdrop
        If Not mLandadorApplication.DriverAvviato Then
            Dim t As TreeNode
            Dim p As Point
            p.X = e.X
            p.Y = e.Y
            t = TV.GetNodeAt(TV.PointToClient(p).X, TV.PointToClient(p).Y)
            If Not t Is Nothing AndAlso t.GetType Is GetType(Dispositivo) Then
                If e.Effect = DragDropEffects.Copy Then
                    msEditCopia.PerformClick()
                    TV.SelectedNode = t
                    msEditIncolla.PerformClick()
                Else
                    msEditTaglia.PerformClick()
                    TV.SelectedNode = t
                    msEditIncolla.PerformClick()
                End If
            End If
        End If
    End Sub


    ''' <summary>
    ''' Keeps both panes usable. If the tab control is narrower than MinExtra, the splitter is moved
    ''' to leave it that width; then, if the tree is narrower than MinSize, the splitter is set to
    ''' MinSize. The second check runs last, so the tree's minimum wins when both limits cannot
    ''' hold.
    ''' </summary>
    Private Sub frm_Resize(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles MyBase.Resize


        If TabControl.Width < Splitter.MinExtra Then
            Splitter.SplitPosition = Me.Width - Splitter.MinExtra
        End If

        If TV.Width < Splitter.MinSize Then
            Splitter.SplitPosition = Splitter.MinSize
        End If
    End Sub


    ''' <summary>
    ''' With update False, it copies text and image from each menu item to its context-menu twin and
    ''' attaches the same Click handler, so it must run only once or the handlers would fire twice.
    ''' With update True, only the texts of five items are refreshed.
    ''' </summary>
    Private Sub loadMenuIcons(Optional ByVal update As Boolean = False)
        TV.ImageKey = "Disconnesso"


        'assegna testo ed icone nel menu contestuale
        If update Then
            'aggiorna solo testo
            cmElimina.Text = msEditElimina.Text
            cmProprietà.Text = msEditProprietà.Text
            cmConnessione.Text = msAddConnessione.Text
            cmDispositivo.Text = msAddDispositivo.Text
            cmVariabile.Text = msAddVariabile.Text
        Else
            'carica icone ed aggiunge eventi sul cmContest, testo non aggiorato
            TV.ImageList = MyImageList1.ImageList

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

        End If

    End Sub

    ''' <summary>
    ''' Applies the owner's back colour to the form, menu and tabs and a darker shade of it to the
    ''' splitter, but only when the owner's colour is not SystemColors.Control; the grids' empty
    ''' areas and borders get system colours. It reads Owner, so the form needs an owner by the time
    ''' it loads.
    ''' </summary>
    Private Sub rendering()
        If Not Owner.BackColor = SystemColors.Control Then
            Dim coloreOwner As Color = Owner.BackColor
            Dim coloreScuro As Color = Landador.Controlli.Drawing.Colors.DarkColor(coloreOwner, 30)

            'colore di conpleteamento dei .btn
            Splitter.BackColor = coloreScuro
            Me.BackColor = coloreOwner
            mnuStrip.BackColor = coloreOwner
            TabControl.BackColor = coloreOwner
            Dim s As C1.Win.C1FlexGrid.CellStyleCollection

            s = grdConnessioni.Styles
            s.EmptyArea.BackColor = SystemColors.Window
            s.Normal.Border.Color = SystemColors.ControlDark

            s = grdDisp.Styles
            s.EmptyArea.BackColor = SystemColors.Window
            s.Normal.Border.Color = SystemColors.ControlDark

            s = grdVariabili.Styles
            s.EmptyArea.BackColor = SystemColors.Window
            s.Normal.Border.Color = SystemColors.ControlDark

        End If

    End Sub

    ''' <summary>
    ''' One-time layout and data-map setup, run at load after loadMenuIcons.
    ''' </summary>
    Private Sub init()

        Icon = mLandadorApplication.Icon

        Me.mnuStrip.Visible = False

        Me.TabControl.Dock = DockStyle.Fill

        Me.grdVariabili.Dock = DockStyle.Fill
        Me.grdDisp.Dock = DockStyle.Fill
        Me.grdConnessioni.Dock = DockStyle.Fill

        'modifica altezza prima riga
        Dim headerHeight As Integer = grdVariabili.Rows(0).HeightDisplay * 2
        ' The header rows of all three grids are set to twice the variable grid's original header
        ' height.
        grdVariabili.Rows(0).HeightDisplay = headerHeight
        grdConnessioni.Rows(0).HeightDisplay = headerHeight
        grdDisp.Rows(0).HeightDisplay = headerHeight

        'Impostazione Mappa tra StatoDevice e ImageList Index
        mImgVariableMap.Add(StatoEnum.Disconnesso, MyImageList1.ImageList.Images(StatoEnum.Disconnesso.ToString))
        ' Each image is fetched using the enum member's name as the image key.
        mImgVariableMap.Add(StatoEnum.Connesso, MyImageList1.ImageList.Images(StatoEnum.Connesso.ToString))
        mImgVariableMap.Add(StatoEnum.Errore, MyImageList1.ImageList.Images(StatoEnum.Errore.ToString))
        mImgVariableMap.Add(StatoEnum.Indefinito, MyImageList1.ImageList.Images(StatoEnum.Indefinito.ToString))
        mImgVariableMap.Add(StatoEnum.LastKnowValue, MyImageList1.ImageList.Images(StatoEnum.LastKnowValue.ToString))

        'forza il renfer delle immagini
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

        'CONFIGURAZIONE Tipi supportati
        Dim data As New Hashtable               'im memory staic data
        Dim configDatabase As Risorse.Configuration = modMain.Config
        Dim i As Integer

        ' DataMaps translate stored IDs into display names: connection types are keyed by their ID
        ' cast to DatabaseTypes, and data types by their raw ID. A duplicate ID in the
        ' configuration would make Hashtable.Add throw.
        For i = 0 To configDatabase.TipoConnessione.Count - 1
            data.Add(CType(configDatabase.TipoConnessione.Item(i).ID, DatabaseTypes), configDatabase.TipoConnessione.Item(i).Nome)
        Next

        With grdConnessioni
            .Cols("TipoConnessione").DataMap = data
        End With


        'TIPI DI DATI DELLE VARIABILI
        data = New Hashtable               'im memory staic data
        Dim def As DefinitionDS = modMain.Config.Definition

        For i = 0 To def.ElencoTipoDati.Count - 1
            data.Add(def.ElencoTipoDati.Item(i).ID, def.ElencoTipoDati.Item(i).Nome)
        Next

        grdVariabili.Cols(grdVariabiliCols.TipoDati).DataMap = data

        ' The read-only style is the grid's Normal style itself, while Modify is a copy of it with
        ' the edit colour.
        mStileReadonly = grdVariabili.Styles.Normal
        mStileModifica = grdVariabili.Styles.Add("Modify", grdVariabili.Styles.Normal)
        mStileModifica.BackColor = mColoreModifica

        grdVariabili.Cols(grdVariabiliCols.Dispositivo).Visible = False
    End Sub

    ''' <summary>
    ''' Order matters here: icons and the image list first, then grid setup and colours, then the
    ''' tree (whose first-node selection fills the grids through AfterSelect), and finally the menu
    ''' enable states.
    ''' </summary>
    Private Sub frm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles MyBase.Load

        loadMenuIcons()
        init()
        rendering()

        'Configura il tree view ed il resto dell'applicazione
        updateTV()
        aggiornaMenu()

    End Sub


    ''' <summary>
    ''' Every device node is disposed before its connection node, and the tree is cleared only after
    ''' all nodes are disposed.
    ''' </summary>
    Private Sub frm_Closing(ByVal sender As System.Object, _
                            ByVal e As System.ComponentModel.CancelEventArgs) _
                            Handles MyBase.Closing

        'Removes all nodes and node handlers
        Dim n As TreeNode               'nodo connessione
        Dim nD As TreeNode              'nodo dispositivo

        'disposes nodes
        For Each n In TV.Nodes
            For Each nD In n.Nodes
                CType(nD, NodoDispositivo).Dispose()
            Next
            CType(n, NodoConnessione).Dispose()
        Next

        TV.Nodes.Clear()

    End Sub

    ''' <summary>
    ''' The add commands and the mapping buttons, in toolbar, context menu and main menu alike, are
    ''' enabled only while the driver is stopped; the Edit commands are recomputed afterwards.
    ''' </summary>
    Private Sub aggiornaMenu()
        'aggiorna il menu secondo lo stato e selezione corrente

        With mLandadorApplication
            tsConnessione.Enabled = Not .DriverAvviato
            tsDispositivo.Enabled = Not .DriverAvviato
            tsVariabile.Enabled = Not .DriverAvviato

            cmConnessione.Enabled = Not .DriverAvviato
            cmDispositivo.Enabled = Not .DriverAvviato
            cmVariabile.Enabled = Not .DriverAvviato

            msAddConnessione.Enabled = Not .DriverAvviato
            msAddDispositivo.Enabled = Not .DriverAvviato
            msAddVariabile.Enabled = Not .DriverAvviato

            tsMapping.Enabled = Not .DriverAvviato
            btnMapping.Enabled = Not .DriverAvviato
        End With

        aggiornaMenuEdit()
    End Sub


    ''' <summary>
    ''' Recomputes Cut, Copy, Paste, Delete and Properties in the menu, toolbar and context menu. A
    ''' selection counts only when the tree or one of the three grids is active and the tree has a
    ''' selected node. While the driver runs, the clipboard and delete commands are disabled, but
    ''' Properties still follows the selection. Exceptions are swallowed.
    ''' </summary>
    Private Sub aggiornaMenuEdit()
        Dim selezionato As Boolean
        Dim paste As Boolean

        Try


            If Me.ActiveControl Is TV OrElse _
                    Me.ActiveControl Is grdConnessioni OrElse _
                    Me.ActiveControl Is grdDisp OrElse _
                    Me.ActiveControl Is grdVariabili Then
                selezionato = (TV.SelectedNode IsNot Nothing)
            Else
                selezionato = False
            End If

            cmSep3.Visible = False
            cmSu.Visible = False
            cmGiu.Visible = False

            If mLandadorApplication.DriverAvviato Then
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
            Else
                'Aggiorna i menù
                msEditTaglia.Enabled = selezionato
                tsTaglia.Enabled = selezionato
                cmTaglia.Enabled = selezionato

                msEditCopia.Enabled = selezionato
                tsCopia.Enabled = selezionato
                cmCopia.Enabled = selezionato

                'GESTIONE "INCOLLA"
                paste = False

                ' Variables can be pasted only onto a selected device, and only while the tree or
                ' the variable grid is active; a clipboard holding devices or a connection is
                ' always pasteable.
                If mAppunti.Count > 0 Then
                    If mAppunti(0).GetType Is GetType(Variabile) Then
                        'lo scopo è gestire in shortcut da tastiera
                        If Me.ActiveControl Is TV OrElse Me.ActiveControl Is grdVariabili Then
                            paste = IsNodoDispositivo(TV.SelectedNode)
                        End If
                    ElseIf mAppunti(0).GetType Is GetType(Dispositivo) OrElse _
                           mAppunti(0).GetType Is GetType(Connessione) Then
                        'può sempre ricevere una connessione o dispositivo
                        paste = True
                    End If
                End If

                msEditIncolla.Enabled = paste
                tsIncolla.Enabled = paste
                cmIncolla.Enabled = paste

                'abilitato solo se una variabile selezionata e spostamento consentito
                Dim abilItem As Boolean = True
                ' Delete starts as allowed and is narrowed only in the variable grid, where the
                ' selection must lie below the key row. Up needs TopRow of 3 or more, so row 2
                ' never swaps with the key row.
                If selezionato AndAlso Me.ActiveControl Is grdVariabili Then
                    'seleziona l'offset
                    Dim r As C1.Win.C1FlexGrid.CellRange = grdVariabili.Selection
                    ' nRigheChiave is 1 for every device: the first variable row (row 1) holds the
                    ' table's key, Timestamp or, when the device is bidirectional, ID, and stays
                    ' fixed. It can't be deleted, and no row may move up into it.
                    Dim nRigheChiave As Integer = 1

                    'stabilisce se si può eseguire lo shift
                    abilItem = (r.IsValid AndAlso r.TopRow > nRigheChiave)
                    ' Moving up needs a row above the selection that may itself move, so the top row
                    ' must be 3 or more.
                    Dim muoviSu As Boolean = (r.IsValid AndAlso r.TopRow > (1 + nRigheChiave))
                    ' Down needs the selection below the key row and at least one row after it:
                    ' with 6 rows (5 variables), a selection of rows 3 to 4 can move down, but
                    ' rows 3 to 5 cannot.
                    Dim muoviGiu As Boolean = (r.IsValid AndAlso r.TopRow > nRigheChiave AndAlso r.BottomRow < grdVariabili.Rows.Count - 1)

                    'abilita o meno shift della riga verso l'alto o verso il basso
                    cmSu.Visible = muoviSu
                    cmGiu.Visible = muoviGiu

                    cmSep3.Visible = (muoviSu OrElse muoviGiu)
                    r = Nothing
                End If

                ' Delete follows abilItem only when something is selected, so a variable selection
                ' that starts at row 1 disables it everywhere.
                msEditElimina.Enabled = If(Not selezionato, False, abilItem)
                tsElimina.Enabled = If(Not selezionato, False, abilItem)
                cmElimina.Enabled = If(Not selezionato, False, abilItem)

            End If

            msEditProprietà.Enabled = selezionato
            tsProperty.Enabled = selezionato
            cmProprietà.Enabled = selezionato

        Catch ex As System.Exception

        End Try
    End Sub

    ''' <summary>
    ''' The Edit commands are recomputed when focus moves between the tree, tab pages and grids,
    ''' when the Edit menu or the tree's context menu opens, and when the variable selection
    ''' changes.
    ''' </summary>
    Private Sub eventiRicalcolaMenuEdit(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles TV.Enter, TV.Leave, TV.Enter, TV.Leave, msEdit.DropDownOpening, cmsTV.Opening, _
        tpConnessioni.Enter, grdConnessioni.Enter, tpDispositivi.Enter, grdDisp.Enter, _
        tpVariabili.Enter, grdVariabili.Enter, grdVariabili.AfterSelChange

        aggiornaMenuEdit()

    End Sub

    ''' <summary>
    ''' Captions are set once, on the first paint of the connection grid; the static flag stops
    ''' later paints from redoing it.
    ''' </summary>
    Private Sub grdConnessioni_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles grdConnessioni.Paint
        Static setGridCaptions As Boolean = True
        If setGridCaptions Then
            setGridCaptionName()
            setGridCaptions = False
        End If
    End Sub

    ''' <summary>
    ''' Connection and device columns are addressed by column name and variable columns by enum
    ''' index, so the names used here must match the grids' column names.
    ''' </summary>
    Private Sub setGridCaptionName()
        With grdConnessioni
            .Cols("Status").Caption = Landador.Risorse.TestiCommon.Status
            .Cols("Name").Caption = Landador.Risorse.TestiComuni.Nome
            .Cols("TipoConnessione").Caption = Landador.Risorse.TestiCommon.TipoConnessione
            .Cols("StringaConnessione").Caption = Landador.Risorse.TestiDatabase.StringaConnessione
            .Cols("Enabled").Caption = Landador.Risorse.TestiComuni.Active
            .Cols("Description").Caption = Landador.Risorse.TestiComuni.Descrizione
        End With

        With grdVariabili
            .Cols(grdVariabiliCols.Dispositivo).Caption = Landador.Risorse.TestiComuni.Tabella
            .Cols(grdVariabiliCols.Name).Caption = Landador.Risorse.TestiComuni.Nome
            .Cols(grdVariabiliCols.TipoDati).Caption = Landador.Risorse.TestiComuni.TipoDato
            .Cols(grdVariabiliCols.Lunghezza).Caption = Landador.Risorse.TestiCommon.Lunghezza
            .Cols(grdVariabiliCols.Description).Caption = Landador.Risorse.TestiComuni.Descrizione
        End With

        With grdDisp
            .Cols("Status").Caption = Landador.Risorse.TestiCommon.Status
            .Cols("Name").Caption = Landador.Risorse.TestiComuni.Nome
            .Cols("Attivo").Caption = Landador.Risorse.TestiComuni.Active
            .Cols("BidirectionalUpdate").Caption = Landador.Risorse.TestiDatabase.BidirectionalUpdate
            .Cols("SamplingUpdateTimeToString").Caption = Landador.Risorse.TestiDatabase.SamplingTime
            .Cols("OnChange").Caption = Landador.Risorse.TestiDatabase.OnChange
            .Cols("FallingEdge").Caption = Landador.Risorse.TestiDatabase.FallingEdge
            .Cols("Description").Caption = Landador.Risorse.TestiComuni.Descrizione
        End With

    End Sub
#Region "Implementazione IDatabaseMainForm"
    ''' <summary>
    ''' Closing through this button or File &gt; Exit leaves DialogResult set to Cancel for a caller
    ''' that reads it.
    ''' </summary>
    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClose.Click, msFileEsci.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' The mapping buttons close the form with DialogResult OK, which tells a mapping request apart
    ''' from a plain close.
    ''' </summary>
    Private Sub msAddMapping_Click(ByVal sender As System.Object, _
                                   ByVal e As System.EventArgs) Handles tsMapping.Click, btnMapping.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' Gives callers that use IDatabaseMainForm access to the tree.
    ''' </summary>
    Public Function GetTreeView() As System.Windows.Forms.TreeView Implements IDatabaseMainForm.GetTreeView
        Return TV
    End Function

#End Region

    ''' <summary>
    ''' Moves the selected block up by taking the variable just above it and reinserting it just
    ''' below the block; row r holds list index r - 1. For rows 3 to 4 (i = 3, l = 2), v is row 2
    ''' (index 1); after the removal the block sits at indices 1 to 2, inserting at i + l - 2 = 3
    ''' puts v after it, and rows 2 to 3 are reselected.
    ''' </summary>
    Private Sub cmSu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmSu.Click
        With grdVariabili
            Dim r As C1.Win.C1FlexGrid.CellRange = .Selection
            Dim i As Integer = r.TopRow
            Dim l As Integer = r.BottomRow - i + 1
            ' cmSu is visible only when TopRow is 3 or more, so row i - 1 always holds a variable
            ' and is never the key row.
            Dim v As Variabile = getVarFromRow(i - 1) 'variabile da muovere in basso
            Dim d As Dispositivo = v.Dispositivo
            d.Variabili.Remove(v)
            d.Variabili.Insert(i + l - 2, v)


            r = Nothing
            resetBindingsVariabili()
            .Select(.GetCellRange(i - 1, 1, i - 2 + l, 1))
        End With
        mLandadorApplication.Modificato = True
    End Sub

    ''' <summary>
    ''' Mirror of cmSu_Click: the variable just below the block is moved above it. For rows 3 to 4
    ''' (i = 3, l = 2), v is row 5 (index 4) and is inserted at i - 1 = 2; the block shifts to
    ''' indices 3 to 4, and rows 4 to 5 are selected.
    ''' </summary>
    Private Sub cmGiu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmGiu.Click
        With grdVariabili
            Dim r As C1.Win.C1FlexGrid.CellRange = .Selection
            Dim i As Integer = r.TopRow
            Dim l As Integer = r.BottomRow - i + 1
            Dim v As Variabile = getVarFromRow(r.BottomRow + 1)
            Dim d As Dispositivo = v.Dispositivo
            d.Variabili.Remove(v)
            d.Variabili.Insert(i - 1, v)


            r = Nothing
            resetBindingsVariabili()
            .Select(.GetCellRange(i + 1, 1, i + l, 1))
        End With
        mLandadorApplication.Modificato = True
    End Sub

End Class

End Namespace
