' Edits one command of a device: its start address, length, area, write flags and which of the
' device's variables it covers. On load, cancella fills defaults for a new command or toFrm copies
' an existing one into the controls. Any change to address, length or area runs updateList, which
' refilters the variable grid, and then modifica, which sets the dirty flag and refreshes the
' navigation bar. applica writes the controls back, creating and appending the command on the
' first save of a new one. The navigation bar and PageUp/PageDown move among the device's
' commands, applying pending edits before each move.
Imports Landador.Driver
Imports Landador.Controlli
Imports Landador.Risorse
Imports Landador.Extensions

Namespace Finestre
Friend Class frmCommands

    ''' <summary>
    ''' Shared by every instance of the form: the position is stored on closing and reused by the
    ''' next instance, so the dialog reopens where it was left; -1 means no instance has been closed
    ''' yet.
    ''' </summary>
    Private Shared mLeft As Integer = -1
    Private Shared mTop As Integer = -1

#Region "Private Variables"

    Private mLandadorApplication As LandadorApplication
    Private mDispositivo As Dispositivo
    Private mComando As Command
    Private mNodoDispositivo As NodoDispositivo
    ''' <summary>
    ''' True while the form edits a command not yet in the device; applica clears it after creating
    ''' and adding the command.
    ''' </summary>
    Private mNuova As Boolean
    Private mModificato As Boolean
    Private mIsOK As Boolean
    Private mEP As New ErrorProvider
    ''' <summary>
    ''' Variables shown in the grid, rebuilt by updateList; grid row indices are indices into this
    ''' list, which applica relies on when reading the selection.
    ''' </summary>
    Private mVariabili As New List(Of Variabile)
    ''' <summary>
    ''' Names of variables already held by other commands of the device; updateList hides them so no
    ''' variable is offered to two commands.
    ''' </summary>
    Private mVariabiliAltriComandi As New List(Of String)
    ''' <summary>
    ''' Mirrors the project option; when true, addresses are entered and shown starting from 0
    ''' instead of 1.
    ''' </summary>
    Private mIsBaseZero As Boolean

    'variabili per la gestione della lista delle variabili
    Private ValAmmessi As String = TestiCommon.ValoriAmmessi
    ''' <summary>
    ''' Backing table for the area combo, filled at load with one row per distinct area.
    ''' </summary>
    Private mTabellaTipi As New TabDS.ID_NomeDataTable


#End Region

#Region "Costruttore"

    ''' <summary>
    ''' The device node must not be Nothing, since its device is read at once; a cmd of Nothing
    ''' opens the form for a new command.
    ''' </summary>
    Public Sub New(ByVal ma As LandadorApplication, ByVal disp As NodoDispositivo, ByVal cmd As Command)
        '
        ' Chiamata richiesta da Progettazione Windows Form.
        '
        MyBase.New()
        InitializeComponent()
        ' The designer's unused OleDb commands: Mono's OleDb throws from their finalizer.
        GC.SuppressFinalize(OleDbCommand1) : GC.SuppressFinalize(OleDbCommand2)

        mLandadorApplication = ma
        mNodoDispositivo = disp
        mDispositivo = mNodoDispositivo.Dispositivo
        mComando = cmd
        mNuova = cmd Is Nothing
        posizionaFinestra()
    End Sub

    Public Sub New(ByVal ma As LandadorApplication, ByVal disp As NodoDispositivo)
        Me.New(ma, disp, Nothing)
    End Sub

    Private Sub posizionaFinestra()
        ' Assegno in ingresso un valore a left e top solo se è stato precedentemente chiuso attivo
        If mLeft <> -1 OrElse mTop <> -1 Then
            Me.StartPosition = FormStartPosition.Manual
            Me.Left = mLeft
            Me.Top = mTop
        End If
    End Sub
#End Region

#Region "Gestione Pulsanti Navigazione"

    Private Sub NavigationBar_ButtonHelpClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles NavigationBar.ButtonHelpClick
        mLandadorApplication.HTMLHelp.VisualizzaTopic(Me.Tag.ToString, Nothing)
    End Sub

    ''' <summary>
    ''' OK applies only when something changed and then closes; Apply always applies, even without
    ''' changes.
    ''' </summary>
    Private Sub NavigationBar_ButtonOkClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles NavigationBar.ButtonOkClick
        If mModificato AndAlso mIsOK Then
            applica()
        End If

        Me.Close()
    End Sub

    Private Sub NavigationBar_ButtonApplyClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles NavigationBar.ButtonApplyClick
        applica()
    End Sub

    ''' <summary>
    ''' While the driver is running the command itself is left untouched, but the form is still
    ''' marked clean and the project marked modified.
    ''' </summary>
    Private Sub applica()
        If Not mLandadorApplication.DriverAvviato Then
            ' On the first apply of a new command it is created and appended once; clearing mNuova
            ' makes later applies edit that same object.
            If mNuova Then
                mComando = New Command
                mDispositivo.Commands.Add(mComando)
                mNuova = False
            End If

            With mComando
                If mIsBaseZero Then
                    .IndirizzoBase0 = Me.txtIndirizzoIniziale.IntegerValue
                Else
                    .Indirizzo = Me.txtIndirizzoIniziale.IntegerValue
                End If

                .Lunghezza = Me.txtLunghezza.IntegerValue
                .Tipo = DirectCast(Me.cmbTipo.SelectedValue, Integer)

                .SingleVarWrite = Me.chkSingleVarWrite.Checked
                .WriteOnFirstVar = Me.chkWriteOnFirstVar.Checked

                ' Names are replaced, not merged. The grid's selected indices are copied and
                ' sorted first, so names are stored in grid order, which follows the device's
                ' variable order.
                .NomeVariabili.Clear()
                Dim c As Integer, indiciSelezionati As New List(Of Integer)
                For c = 0 To lstVariabili.SelectedIndices.Count - 1
                    indiciSelezionati.Add(lstVariabili.SelectedIndices(c))
                Next
                indiciSelezionati.Sort()
                For c = 0 To indiciSelezionati.Count - 1
                    .NomeVariabili.Add(mVariabili(indiciSelezionati(c)).Name)
                Next
            End With
        End If

        ' After saving, the form is clean, the project is flagged modified and the main form's
        ' command binding is refreshed to show the new values.
        modifica(False)
        With mLandadorApplication
            .Modificato = True
            .FormMain.bsCommand.ResetBindings(False)
        End With
    End Sub

    Private Sub setLanguage()
        With Me.lstVariabili
            .Columns("Name").Caption = TestiComuni.Nome
            .Columns("Indirizzo").Caption = TestiComuni.Indirizzo
            .Columns("Tipo").Caption = TestiComuni.Tipo
            .Columns("TipoDatiToString").Caption = TestiComuni.TipoDato
            .Columns("Description").Caption = TestiComuni.Descrizione
        End With
    End Sub

    ''' <summary>
    ''' Reads the project's addressing options: base 1 allows 1 to 65536, base 0 shifts both ends
    ''' down by one to 0 to 65535, shown in the hex tooltip as 0000-FFFF.
    ''' </summary>
    Private Sub init()
        Me.AcceptButton = NavigationBar.btnOK
        Me.CancelButton = NavigationBar.btnCancel

        '--- Inizializzazione Variabili di Classe
        With mLandadorApplication.Progetto.OpzioniProgetto
            mIsBaseZero = .AddressStartFromZero
            ' The navigation bar calls back into performScroll for its first/next/previous/last
            ' buttons.
            NavigationBar.PerformScroll = AddressOf Me.performScroll
            If .AddressHexFormat Then
                Me.txtIndirizzoIniziale.Hexadecimal = True
                Me.lblIndirizzoIniziale.Text &= " (Hex)"
            End If

            Dim RangeMin As Integer = 1
            Dim RangeMax As Integer = 65536
            Dim Range As String = TestiCommon.Base.FormatWith(1)
            If mIsBaseZero Then
                RangeMin -= 1
                RangeMax -= 1
                Range = TestiCommon.Base.FormatWith(0)
                ' The grid's address column switches to the base-0 field so it shows addresses in
                ' the same base as the text box.
                Me.lstVariabili.Columns(0).DataField = "IndirizzoBase0"
            End If

            Me.txtIndirizzoIniziale.Minimum = RangeMin
            Me.txtIndirizzoIniziale.Maximum = RangeMax

            If .AddressHexFormat Then
                TT.SetToolTip(txtIndirizzoIniziale, (ValAmmessi & RangeMin.ToString("X4") & "-" & RangeMax.ToString("X4") & " - " & Range))
            Else
                TT.SetToolTip(txtIndirizzoIniziale, (ValAmmessi & RangeMin & "-" & RangeMax & " - " & Range))
            End If
        End With
    End Sub

    ''' <summary>
    ''' Needs the form to have an Owner; a non-default owner background is copied so the dialog
    ''' matches it.
    ''' </summary>
    Private Sub rendering()
        If Me.Owner.BackColor <> SystemColors.Control Then
            Me.BackColor = Me.Owner.BackColor
            Me.lstVariabili.DeadAreaBackColor = Me.BackColor
        End If
    End Sub

#End Region

#Region "Caricamento"

    Private Sub frm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        '--- Inizializzazione Form
        Me.Icon = Landador.AssemblyVersion.Icon

        ' init must run first so the base and address limits are set before any value is loaded
        ' into the controls.
        init()
        rendering()
        setLanguage()
        If mLandadorApplication.Progetto.OpzioniProgetto.AddressHexFormat Then
            Me.lstVariabili.Columns(0).NumberFormat = "X4"
        Else
            Me.lstVariabili.Columns(0).NumberFormat = String.Empty
        End If
        Utils.ControlUtils.SetDataSourceCombo(Me.cmbTipo, mTabellaTipi)
        ' One combo row per area among the data types of PLC type id 0; FindByID skips an area
        ' already added when several types share it.
        For Each riga As DefinitionDS.TipoDatiRow In modMain.LandadorApplication.Config.TipoDatiFindByIDTipoPLC(0)
            If mTabellaTipi.FindByID(riga.IDArea) Is Nothing Then
                mTabellaTipi.AddID_NomeRow(riga.IDArea, riga.ElencoAreaRow.Nome)
            End If
        Next
        ' Mono leaves the bound combo unselected when rows reach its empty table afterwards.
        Me.cmbTipo.SelectedIndex = 0

        ' With the driver running every editing control is disabled, matching applica, which then
        ' leaves the command unchanged.
        If mLandadorApplication.DriverAvviato Then
            Me.txtIndirizzoIniziale.Enabled = False
            Me.txtLunghezza.Enabled = False
            Me.cmbTipo.Enabled = False
            Me.chkSingleVarWrite.Enabled = False
            Me.chkWriteOnFirstVar.Enabled = False
            Me.lstVariabili.Enabled = False
        End If

        ' Bound before cancella or toFrm, because updateList does not refill the grid until a data
        ' source is set.
        Me.VariableBS.DataSource = mVariabili

        If mNuova Then
            cancella()
            ' This area overrides the index 3 set by cancella.
            cmbTipo.SelectedValue = CInt(ProtocolArea.OutputRegister)
        Else
            toFrm()
        End If
        Me.txtIndirizzoIniziale.Focus()
    End Sub

    Private Sub cancella()
        ' A new command, too, is offered only the variables no other command holds.
        For Each altroComando As Command In mDispositivo.Commands : mVariabiliAltriComandi.AddRange(altroComando.NomeVariabili) : Next
        ' The excluded names are already collected here because every value set below raises
        ' controlChanged and so runs updateList, which needs them; the start defaults to the
        ' lowest address of the base.
        If mIsBaseZero Then
            Me.txtIndirizzoIniziale.Value = 0
        Else
            Me.txtIndirizzoIniziale.Value = 1
        End If

        Me.txtLunghezza.Value = 10
        Me.cmbTipo.SelectedIndex = 3
        Me.chkSingleVarWrite.Checked = False
        Me.chkWriteOnFirstVar.Checked = False
    End Sub

#End Region

#Region "Chiusura"

    Private Sub frm_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        'Cambiando dimensione, la finestra si porta in alto a sinistra
        'quindi ho necessità di salvare i valori di Left e Top per assegnarli alla nuova finestra
        mLeft = Me.Left
        mTop = Me.Top
    End Sub

#End Region

#Region "Gestione Errori"

    ''' <summary>
    ''' Shows or clears the error icon next to the validated text box, then marks the form modified;
    ''' the sender must be a RegExTextBox2.
    ''' </summary>
    Private Sub eventiValidating(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim objC As RegExTextBox2 = sender
        If objC.IsValid Then
            mEP.SetError(objC, String.Empty)
        Else
            mEP.SetError(objC, objC.GetErrorMessage)
        End If
        modifica()
    End Sub

#End Region

#Region "Gestione Caricamento e Scarico Dati"

    Private Sub toFrm()
        With mComando
            mVariabili.Clear()
            mVariabiliAltriComandi.Clear()
            Dim altroComando As Command
            For Each altroComando In mDispositivo.Commands
                ' Compared by reference, so only the command being edited is left out of the
                ' exclusion list.
                If altroComando IsNot mComando Then
                    Dim nomeVar As String
                    For Each nomeVar In altroComando.NomeVariabili
                        mVariabiliAltriComandi.Add(nomeVar)
                    Next
                End If
            Next

            updateList()

            If mIsBaseZero Then
                Me.txtIndirizzoIniziale.Value = .IndirizzoBase0
            Else
                Me.txtIndirizzoIniziale.Value = .Indirizzo
            End If

            ' Each control set raises controlChanged, which refilters and marks the form modified;
            ' the closing modifica(False) marks the freshly loaded form clean again.
            Me.txtLunghezza.Value = .Lunghezza
            Me.cmbTipo.SelectedValue = .Tipo
            Me.chkSingleVarWrite.Checked = .SingleVarWrite
            Me.chkWriteOnFirstVar.Checked = .WriteOnFirstVar
            Dim c As Integer
            ' Selection is applied last, once address, length and area have produced the final
            ' list, selecting exactly the listed variables the command names.
            For c = 0 To mVariabili.Count - 1
                Me.lstVariabili.SetSelected(c, .NomeVariabili.Contains(mVariabili(c).Name))
            Next
        End With
        modifica(False)
    End Sub

    Private Sub updateList()
        ' Does nothing until the application reference is assigned.
        If mLandadorApplication IsNot Nothing Then
            Dim indMin As Integer = Me.txtIndirizzoIniziale.IntegerValue
            Dim numCo As Integer = 65536
            If mIsBaseZero Then numCo -= 1
            ' Once the start is within 127 of the top of the range, the length is capped so the
            ' block cannot pass the last address; lower starts get the full 127 back. With base 1
            ' (numCo 65536) and start 65500, the maximum length becomes 37 and the end is 65536.
            If indMin > numCo - Driver.Command.LunghezzaMax Then
                Me.txtLunghezza.Maximum = numCo - indMin + 1
            Else
                Me.txtLunghezza.Maximum = Driver.Command.LunghezzaMax
            End If
            ' The end address is inclusive: start 100 with length 10 ends at 109.
            Dim indMax As Integer = indMin + Me.txtLunghezza.IntegerValue - 1

            If mLandadorApplication.Progetto.OpzioniProgetto.AddressHexFormat Then
                Me.lblIndirizzoFinale.Text = indMax.ToString("X4")
            Else
                Me.lblIndirizzoFinale.Text = indMax.ToString
            End If

            If mDispositivo IsNot Nothing AndAlso Me.VariableBS.DataSource IsNot Nothing Then
                mVariabili.Clear()
                ' Variable addresses are compared in base 1, so base-0 bounds shift up by one:
                ' start 0 with length 10 shows 0-9 and matches variable addresses 1 to 10.
                If mIsBaseZero Then
                    indMin += 1
                    indMax += 1
                End If
                For Each var As Variabile In mDispositivo.Variabili
                    ' A variable is listed only if all its elements fit in the block, its area
                    ' matches and no other command holds it; with end 109, a variable at 108 with
                    ' 3 elements ends at 110 and is left out.
                    If (var.Indirizzo >= indMin) AndAlso (var.Indirizzo + var.NumeroElementi - 1 <= indMax) AndAlso (var.Tipo = DirectCast(Me.cmbTipo.SelectedValue, Integer)) AndAlso (Not mVariabiliAltriComandi.Contains(var.Name)) Then
                        mVariabili.Add(var)
                    End If
                Next

                ' The selection is kept by row position across the rebind, not by variable;
                ' positions past the new row count are dropped.
                Dim sels As New List(Of Integer)
                For Each idx As Integer In Me.lstVariabili.SelectedIndices
                    sels.Add(idx)
                Next

                Me.VariableBS.ResetBindings(False)

                For Each idx As Integer In sels
                    If idx < lstVariabili.ListCount Then
                        Me.lstVariabili.SetSelected(idx, True)
                    End If
                Next
            End If
        End If
    End Sub

#End Region

#Region "Evento Modifica"

    ''' <summary>
    ''' Any change of start, length or area refilters the grid and marks the form modified.
    ''' </summary>
    Private Sub controlChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtIndirizzoIniziale.ValueChanged, cmbTipo.SelectedIndexChanged, txtLunghezza.ValueChanged
        updateList()
        modifica()
    End Sub

    Private Sub lstVariabili_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstVariabili.SelectionChanged
        modifica()
    End Sub

    ''' <summary>
    ''' The two write options exclude each other: single-variable write unchecks and locks
    ''' write-on-first-variable.
    ''' </summary>
    Private Sub chkSingleVarWrite_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSingleVarWrite.CheckedChanged
        If Me.chkSingleVarWrite.Checked Then
            Me.chkWriteOnFirstVar.Enabled = False
            Me.chkWriteOnFirstVar.Checked = False
        Else
            Me.chkWriteOnFirstVar.Enabled = True
        End If
        modifica()
    End Sub

    Private Sub chkWriteOnFirstVar_CheckedChanged(sender As Object, e As EventArgs) Handles chkWriteOnFirstVar.CheckedChanged
        modifica()
    End Sub

    Private Sub lstVariabili_RowResize(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles lstVariabili.RowResize
        ' Users cannot resize grid rows.
        e.Cancel = True
    End Sub

    Private Sub modifica(Optional ByVal modificato As Boolean = True)
        mModificato = modificato
        ' mIsOK is set to True on every call, so the checks in OK, key navigation and doScroll
        ' pass once this has run.
        mIsOK = True
        ' Navigation buttons are refreshed with the command's position and the command count;
        ' skipped while no device is set.
        If Not mDispositivo Is Nothing Then
            NavigationBar.UpdateNavButtons(Me.elementIndex, Me.elementsCount, mIsOK, modificato)
        End If
    End Sub

#End Region

#Region "Gestione Pulsanti Navigazione"

    ''' <summary>
    ''' The command being edited; Nothing for a new command until its first apply.
    ''' </summary>
    Public ReadOnly Property Comando() As Command
        Get
            Return mComando
        End Get
    End Property

    Private ReadOnly Property elementsCount() As Integer
        Get
            Return mDispositivo.Commands.Count
        End Get
    End Property

    ''' <summary>
    ''' A new command not yet applied is not in the device's list, so this is what IndexOf reports
    ''' for a missing item.
    ''' </summary>
    Private ReadOnly Property elementIndex() As Integer
        Get
            Return mDispositivo.Commands.IndexOf(mComando)
        End Get
    End Property

    ''' <summary>
    ''' PageDown and PageUp move to the next or previous command, stopping at either end.
    ''' </summary>
    Private Sub frm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If mIsOK Then
            If e.KeyCode = Keys.Next Then
                Dim c As Integer = elementIndex
                If c < elementsCount - 1 Then
                    doScroll(c + 1)
                End If
            ElseIf e.KeyCode = Keys.Prior Then
                Dim c As Integer = elementIndex
                If c > 0 Then
                    doScroll(c - 1)
                End If
            End If
        End If
    End Sub

    Private Sub doScroll(ByVal index As Integer)
        If mIsOK Then
            ' Pending edits are applied before mComando is replaced; in the other order the form's
            ' values would be written onto the command being moved to.
            If mModificato Then
                applica()
            End If
            mComando = mDispositivo.Commands(index)
            toFrm()
        End If
    End Sub

    ''' <summary>
    ''' Turns the navigation bar's first/next/previous/last request into a command index and moves
    ''' there through doScroll.
    ''' </summary>
    Private Sub performScroll(ByVal type As NavigationBar.PerformScrollType)
        Select Case type
            Case NavigationBar.PerformScrollType.First
                doScroll(0)
            Case NavigationBar.PerformScrollType.Next
                doScroll(elementIndex + 1)
            Case NavigationBar.PerformScrollType.Previous
                doScroll(elementIndex - 1)
            Case NavigationBar.PerformScrollType.Last
                doScroll(elementsCount - 1)
        End Select
    End Sub

#End Region

End Class
End Namespace
