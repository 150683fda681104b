Imports Landador.Modbus

Namespace ModbusUI

    ''' <summary>
    ''' Editor degli slave Modbus del progetto: gli slave (nome e porta TCP) e le loro aree di
    ''' memoria (nome, tipo, indirizzo iniziale, dimensione). Le modifiche vanno subito nel progetto;
    ''' Mappatura chiude con OK, e chi ha aperto la finestra passa alla mappatura; Chiudi con Cancel.
    ''' </summary>
    Friend Class frmMBSlave
        Inherits Form

        ''' <summary>
        ''' Edits the project's Modbus slaves and their memory areas: a tree on the left lists them,
        ''' and the field groups on the right show whichever node is selected. Every command writes
        ''' straight into mApp.Project, sets mApp.Modificato, and then calls caricaAlbero with the
        ''' object to reselect; caricaAlbero rebuilds the tree and calls mostra to refill the fields
        ''' and enable the buttons. Variables are removed only through
        ''' ModbusSlaveControl.RimuoviVariabile, so each area's variable list, DictionaryVars and
        ''' Mappings change together. While mApp.DriverAvviato is true, mostra disables every
        ''' editing command.
        ''' </summary>
        Private Const INDIRIZZO_MAX As Integer = 65535

        ''' <summary>
        ''' I tipi di area nell'ordine della lista dei tipi.
        ''' </summary>
        Private Shared ReadOnly mTipi As MemoryAreaType() = {MemoryAreaType.Coils, MemoryAreaType.DiscreteInputs, MemoryAreaType.InputRegisters, MemoryAreaType.HoldingRegisters}

        Private ReadOnly mApp As ModbusSlaveApplication
        Private WithEvents TV As New TreeView
        Private ReadOnly grpSlave As New GroupBox
        Private ReadOnly txtSlaveNome As New TextBox
        ''' <summary>
        ''' The NumericUpDown ranges cap ports, start addresses and sizes at 1-65535; setting Value
        ''' outside that range throws, which is why mostra clamps before assigning.
        ''' </summary>
        Private ReadOnly numPorta As New NumericUpDown With {.Minimum = 1, .Maximum = INDIRIZZO_MAX}
        Private ReadOnly grpArea As New GroupBox
        Private ReadOnly txtAreaNome As New TextBox
        ''' <summary>
        ''' DropDownList allows no free text, so the only choices are the entries added from mTipi;
        ''' SelectedIndex i always stands for mTipi(i).
        ''' </summary>
        Private ReadOnly cmbTipo As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList}
        Private ReadOnly numInizio As New NumericUpDown With {.Minimum = 1, .Maximum = INDIRIZZO_MAX}
        Private ReadOnly numDimensione As New NumericUpDown With {.Minimum = 1, .Maximum = INDIRIZZO_MAX}
        Private ReadOnly lblAvviato As New Label With {.Dock = DockStyle.Top, .AutoSize = True, .ForeColor = Color.DarkRed, .Padding = New Padding(3)}
        Private WithEvents btnNuovoSlave As New Button With {.AutoSize = True}
        Private WithEvents btnNuovaArea As New Button With {.AutoSize = True}
        Private WithEvents btnElimina As New Button With {.AutoSize = True}
        Private WithEvents btnApplica As New Button With {.AutoSize = True}
        ''' <summary>
        ''' Neither button has a Click handler: their DialogResult closes a modal dialog with OK or
        ''' Cancel, and the caller decides what follows.
        ''' </summary>
        Private ReadOnly btnMappatura As New Button With {.AutoSize = True, .DialogResult = Windows.Forms.DialogResult.OK}
        Private ReadOnly btnChiudi As New Button With {.AutoSize = True, .DialogResult = Windows.Forms.DialogResult.Cancel}
        Private WithEvents btnAiuto As New Button With {.AutoSize = True}

        Public Sub New(ByVal app As ModbusSlaveApplication)
            mApp = app
            Text = TestiModbusSlave.Titolo
            Tag = "MBS\ModbusSlave.htm"
            Size = New Size(640, 420)
            MinimizeBox = False
            ShowInTaskbar = False
            StartPosition = FormStartPosition.CenterParent

            btnNuovoSlave.Text = TestiModbusSlave.NuovoSlave
            btnNuovaArea.Text = TestiModbusSlave.NuovaArea
            btnElimina.Text = TestiModbusSlave.Elimina
            btnApplica.Text = TestiModbusSlave.Applica
            btnMappatura.Text = TestiModbusSlave.Mappatura
            btnChiudi.Text = TestiModbusSlave.Chiudi
            btnAiuto.Text = TestiModbusSlave.Aiuto
            lblAvviato.Text = TestiModbusSlave.ComunicazioneAvviata
            ' Entries are added in mTipi order, and mostra and applicaArea rely on that order to
            ' convert between SelectedIndex and MemoryAreaType.
            For Each t In mTipi
                cmbTipo.Items.Add(TestiModbusSlave.TipoArea(t))
            Next
            componi(grpSlave, TestiModbusSlave.Slave, {TestiModbusSlave.Nome, TestiModbusSlave.Porta}, {txtSlaveNome, numPorta})
            componi(grpArea, TestiModbusSlave.Area, {TestiModbusSlave.Nome, TestiModbusSlave.Tipo, TestiModbusSlave.IndirizzoIniziale, TestiModbusSlave.Dimensione},
                    {txtAreaNome, cmbTipo, numInizio, numDimensione})

            ' Gli ultimi aggiunti si agganciano per primi.
            Dim pnlApplica As New FlowLayoutPanel With {.Dock = DockStyle.Top, .AutoSize = True}
            pnlApplica.Controls.Add(btnApplica)
            Dim pnlDX As New Panel With {.Dock = DockStyle.Fill, .Padding = New Padding(6, 0, 6, 0)}
            ' Docking runs from the last control added, so lblAvviato sits at the top, then the
            ' slave group, the area group and the Apply panel; only one group is visible at a
            ' time, so Apply ends up directly under it.
            pnlDX.Controls.AddRange({pnlApplica, grpArea, grpSlave, lblAvviato})
            Dim pnlComandi As New FlowLayoutPanel With {.Dock = DockStyle.Top, .AutoSize = True}
            pnlComandi.Controls.AddRange({btnNuovoSlave, btnNuovaArea, btnElimina})
            Dim pnlBasso As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .AutoSize = True, .FlowDirection = FlowDirection.RightToLeft}
            pnlBasso.Controls.AddRange({btnChiudi, btnMappatura, btnAiuto})
            TV.Dock = DockStyle.Left
            TV.Width = 220
            TV.HideSelection = False
            ' pnlDX is Fill and is added first so it docks last and takes the space left after
            ' pnlBasso at the bottom, pnlComandi at the top, the tree on the left and the splitter
            ' beside it.
            Controls.AddRange({pnlDX, New Splitter With {.Dock = DockStyle.Left}, TV, pnlComandi, pnlBasso})
            ' Enter applies the fields instead of closing the form; Esc goes to btnChiudi and
            ' closes with Cancel.
            AcceptButton = btnApplica
            CancelButton = btnChiudi
        End Sub

        ''' <summary>
        ''' Una colonna di etichette e una di campi in un gruppo.
        ''' </summary>
        Private Shared Sub componi(grp As GroupBox, titolo As String, etichette As String(), campi As Control())
            ' Row i pairs etichette(i) with campi(i), so etichette needs at least as many entries
            ' as campi.
            Dim t As New TableLayoutPanel With {.Dock = DockStyle.Top, .AutoSize = True, .ColumnCount = 2}
            For i As Integer = 0 To campi.Length - 1
                t.Controls.Add(New Label With {.Text = etichette(i), .AutoSize = True, .Anchor = AnchorStyles.Left}, 0, i)
                campi(i).Width = 180
                t.Controls.Add(campi(i), 1, i)
            Next
            grp.Text = titolo
            grp.Dock = DockStyle.Top
            ' A fixed height estimate instead of autosizing: 2 fields give 28 + 60 = 88 pixels, 4
            ' fields give 148.
            grp.Height = 28 + campi.Length * 30
            grp.Controls.Add(t)
        End Sub

        ''' <summary>
        ''' Posizione e dimensioni normali della finestra (anche se è ingrandita), stato e divisore.
        ''' </summary>
        Public Property Impostazioni As ImpostazioniFinestraMBSlave
            Get
                ' When the window is maximized or minimized, RestoreBounds gives the normal size
                ' and position, so reopening never starts from the maximized rectangle.
                Dim b = If(WindowState = FormWindowState.Normal, Bounds, RestoreBounds)
                Return New ImpostazioniFinestraMBSlave With {.Left = b.Left, .Top = b.Top, .Width = b.Width, .Height = b.Height,
                                                            .WindowState = WindowState, .PosSplitter = TV.Width}
            End Get
            Set(value As ImpostazioniFinestraMBSlave)
                ' A zero width or height means nothing was saved, so the form keeps CenterParent.
                If value.Width > 0 AndAlso value.Height > 0 Then
                    StartPosition = FormStartPosition.Manual
                    SetBounds(value.Left, value.Top, value.Width, value.Height)
                End If
                ' Una finestra salvata ridotta a icona si riapre normale.
                WindowState = If(value.WindowState = FormWindowState.Minimized, FormWindowState.Normal, value.WindowState)
                ' A zero splitter position keeps the default tree width of 220.
                If value.PosSplitter > 0 Then TV.Width = value.PosSplitter
            End Set
        End Property

        Private Sub frm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
            Icon = mApp.Icon
            ' Nothing as the choice selects the first slave, if there is one.
            caricaAlbero(Nothing)
        End Sub

#Region "Albero e campi"

        ''' <summary>
        ''' Ricostruisce l'albero e sceglie il nodo dello slave o dell'area dati, o il primo.
        ''' </summary>
        Private Sub caricaAlbero(scelto As Object)
            Dim nodoScelto As TreeNode = Nothing
            TV.BeginUpdate()
            TV.Nodes.Clear()
            For Each slave As ModbusSlave In mApp.Project.Slaves
                Dim n As New TreeNode(ModbusSlaveControl.TestoSlave(slave)) With {.Tag = slave}
                TV.Nodes.Add(n)
                ' The match uses Is, so only the same slave or area object is reselected; an
                ' equal-looking copy would not be.
                If slave Is scelto Then nodoScelto = n
                For Each area As MemoryArea In slave.MemoryAreas
                    Dim na As New TreeNode(ModbusSlaveControl.TestoArea(area)) With {.Tag = area}
                    n.Nodes.Add(na)
                    If area Is scelto Then nodoScelto = na
                Next
            Next
            TV.EndUpdate()
            TV.ExpandAll()
            ' When nothing matches, the first slave is chosen; with no slaves the selection
            ' becomes Nothing and both groups hide.
            If nodoScelto Is Nothing AndAlso TV.Nodes.Count > 0 Then nodoScelto = TV.Nodes(0)
            TV.SelectedNode = nodoScelto
            ' This call covers the empty tree, where AfterSelect need not fire. Otherwise mostra
            ' may run twice, and the second run only refills the same fields.
            mostra()
        End Sub

        Private Sub TV_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles TV.AfterSelect
            mostra()
        End Sub

        ''' <summary>
        ''' Mostra i campi del nodo scelto; mentre la comunicazione è avviata non si modifica nulla.
        ''' </summary>
        Private Sub mostra()
            Dim n As TreeNode = TV.SelectedNode
            ' With no node selected, both lookups yield Nothing and both groups hide.
            Dim slave = TryCast(n?.Tag, ModbusSlave)
            Dim area = TryCast(n?.Tag, MemoryArea)
            grpSlave.Visible = slave IsNot Nothing
            grpArea.Visible = area IsNot Nothing
            If slave IsNot Nothing Then
                txtSlaveNome.Text = slave.Name
                ' The clamp is only for display: a stored port of 0 shows as 1 and 70000 as 65535.
                ' Apply then writes the clamped value.
                numPorta.Value = Math.Max(1, Math.Min(INDIRIZZO_MAX, slave.Port))
            ElseIf area IsNot Nothing Then
                txtAreaNome.Text = area.Name
                ' A type missing from mTipi gives -1, which leaves the combo empty.
                cmbTipo.SelectedIndex = Array.IndexOf(mTipi, area.AreaType)
                numInizio.Value = Math.Max(1, Math.Min(INDIRIZZO_MAX, area.StartAddress))
                numDimensione.Value = Math.Max(1, Math.Min(INDIRIZZO_MAX, area.Size))
            End If
            Dim modificabile = Not mApp.DriverAvviato
            lblAvviato.Visible = Not modificabile
            btnNuovoSlave.Enabled = modificabile
            btnNuovaArea.Enabled = modificabile AndAlso n IsNot Nothing
            btnElimina.Enabled = modificabile AndAlso n IsNot Nothing
            btnApplica.Enabled = modificabile
            ' Apply disappears when no node is selected, but only gets disabled while
            ' communication runs.
            btnApplica.Visible = n IsNot Nothing
            btnMappatura.Enabled = modificabile
        End Sub

        Private Function slaveScelto() As ModbusSlave
            Dim n As TreeNode = TV.SelectedNode
            If n Is Nothing Then Return Nothing
            ' An area node resolves to its owning slave, so New Area also works with an area
            ' selected.
            If TypeOf n.Tag Is MemoryArea Then Return DirectCast(n.Tag, MemoryArea).Slave
            Return DirectCast(n.Tag, ModbusSlave)
        End Function

        ''' <summary>
        ''' Returns base followed by the lowest number from 1 not already in use: with Slave1 and
        ''' Slave2 taken it gives Slave3, and with only Slave2 taken it gives Slave1.
        ''' </summary>
        Private Shared Function nomeLibero(base As String, nomi As IEnumerable(Of String)) As String
            Dim i As Integer = 1
            While nomi.Contains(base & i)
                i += 1
            End While
            Return base & i
        End Function

#End Region

#Region "Comandi"

        ''' <summary>
        ''' Un nuovo slave sulla prima porta libera da 502.
        ''' </summary>
        Private Sub btnNuovoSlave_Click(sender As Object, e As EventArgs) Handles btnNuovoSlave.Click
            Dim slaves = mApp.Project.Slaves
            Dim porte = slaves.Select(Function(s) s.Port).ToList()
            ' Starts at 502, the usual Modbus TCP port, and steps past used ports: if 502 and 503
            ' are taken, the new slave gets 504.
            Dim porta As Integer = 502
            While porte.Contains(porta)
                porta += 1
            End While
            Dim slave As New ModbusSlave With {.Name = nomeLibero("Slave", slaves.Select(Function(s) s.Name)), .Port = porta}
            slaves.Add(slave)
            mApp.Modificato = True
            caricaAlbero(slave)
        End Sub

        ''' <summary>
        ''' Una nuova area di 100 holding register (o quanti ne restano) dopo quelle dello slave.
        ''' </summary>
        Private Sub btnNuovaArea_Click(sender As Object, e As EventArgs) Handles btnNuovaArea.Click
            Dim slave = slaveScelto()
            If slave Is Nothing Then Return
            Dim inizio As Integer = 1
            For Each a As MemoryArea In slave.MemoryAreas
                ' Only holding register areas are counted, because the new area is of that type
                ' and areas of different types may share addresses; an area covering 1-100 gives a
                ' start of 101.
                If a.AreaType = MemoryAreaType.HoldingRegisters Then inizio = Math.Max(inizio, a.StartAddress + a.Size)
            Next
            ' If an existing holding area ends at 65535, the start becomes 65536 and nothing is
            ' created.
            If inizio > INDIRIZZO_MAX Then
                MessageBox.Show(Me, TestiModbusSlave.AreaFuoriLimiti, Text, MessageBoxButtons.OK, MessageBoxIcon.Stop)
                Return
            End If
            Dim area As New MemoryArea With {.Name = nomeLibero("Area", slave.MemoryAreas.Select(Function(a) a.Name)),
                                             .AreaType = MemoryAreaType.HoldingRegisters, .StartAddress = inizio,
                                             .Size = Math.Min(100, INDIRIZZO_MAX - inizio + 1)}
            slave.MemoryAreas.Add(area)
            mApp.Modificato = True
            caricaAlbero(area)
        End Sub

        ''' <summary>
        ''' Elimina lo slave o l'area scelti, con le variabili e le loro mappature.
        ''' </summary>
        Private Sub btnElimina_Click(sender As Object, e As EventArgs) Handles btnElimina.Click
            Dim n As TreeNode = TV.SelectedNode
            If n Is Nothing Then Return
            Dim slave = TryCast(n.Tag, ModbusSlave)
            Dim area = TryCast(n.Tag, MemoryArea)
            ' Tree nodes only carry slaves or areas, so when slave is Nothing, area is set.
            Dim nome = If(slave IsNot Nothing, slave.Name, area.Name)
            If MessageBox.Show(Me, String.Format(TestiModbusSlave.ConfermaElimina, nome), Text, MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> Windows.Forms.DialogResult.Yes Then Return
            If slave IsNot Nothing Then
                ' Variables are removed from each area first, because removing only the slave
                ' would leave their entries in DictionaryVars and Mappings.
                For Each a As MemoryArea In slave.MemoryAreas
                    eliminaVariabili(a, Function(v) True)
                Next
                mApp.Project.Slaves.Remove(slave)
            Else
                eliminaVariabili(area, Function(v) True)
                area.Slave.MemoryAreas.Remove(area)
            End If
            mApp.Modificato = True
            caricaAlbero(Nothing)
        End Sub

        Private Sub btnApplica_Click(sender As Object, e As EventArgs) Handles btnApplica.Click
            Dim n As TreeNode = TV.SelectedNode
            If n Is Nothing Then Return
            Dim errore As String
            If TypeOf n.Tag Is ModbusSlave Then
                errore = applicaSlave(DirectCast(n.Tag, ModbusSlave))
            Else
                errore = applicaArea(DirectCast(n.Tag, MemoryArea))
            End If
            If errore IsNot Nothing Then
                MessageBox.Show(Me, errore, Text, MessageBoxButtons.OK, MessageBoxIcon.Stop)
                Return
            End If
            mApp.Modificato = True
            ' Reselecting n.Tag after the rebuild shows the new tree text on the same object. On
            ' error nothing is written and the fields keep what the user typed.
            caricaAlbero(n.Tag)
        End Sub

        ''' <summary>
        ''' Nome e porta dai campi: il nome non vuoto, nome e porta non usati da un altro slave.
        ''' Ritorna il messaggio d'errore, o Nothing se i valori sono applicati.
        ''' </summary>
        Private Function applicaSlave(slave As ModbusSlave) As String
            Dim nome = txtSlaveNome.Text.Trim()
            Dim porta = CInt(numPorta.Value)
            If nome.Length = 0 Then Return TestiModbusSlave.NomeVuoto
            ' Each other slave is checked for its name before its port, and the first conflict
            ' found is the message returned.
            For Each s As ModbusSlave In mApp.Project.Slaves
                If s Is slave Then Continue For
                If s.Name = nome Then Return String.Format(TestiModbusSlave.NomeUsato, nome)
                If s.Port = porta Then Return String.Format(TestiModbusSlave.PortaUsata, porta, s.Name)
            Next
            ' Values are written only after every check passes, so a rejected Apply leaves the
            ' slave as it was.
            slave.Name = nome
            slave.Port = porta
            Return Nothing
        End Function

        ''' <summary>
        ''' Nome, tipo e indirizzi dai campi: l'area sta negli indirizzi 1-65535, il nome non è usato
        ''' da un'altra area dello slave e non si sovrappone a un'area dello stesso tipo. Le
        ''' variabili che restano fuori, o tutte se l'area passa tra bit e registri, sono eliminate
        ''' con le loro mappature.
        ''' </summary>
        Private Function applicaArea(area As MemoryArea) As String
            Dim nome = txtAreaNome.Text.Trim()
            Dim tipo = mTipi(cmbTipo.SelectedIndex)
            Dim inizio = CInt(numInizio.Value)
            ' Inclusive end address: start 100 with size 50 gives 149.
            Dim fine = inizio + CInt(numDimensione.Value) - 1
            If nome.Length = 0 Then Return TestiModbusSlave.NomeVuoto
            ' Start 65500 with size 100 gives an end of 65599, which is rejected.
            If fine > INDIRIZZO_MAX Then Return TestiModbusSlave.AreaFuoriLimiti
            For Each a As MemoryArea In area.Slave.MemoryAreas
                If a Is area Then Continue For
                If a.Name = nome Then Return String.Format(TestiModbusSlave.NomeUsato, nome)
                ' The ranges are inclusive: an existing area 1-100 and a new one 100-149 overlap,
                ' because 100 <= 100 and 1 <= 149.
                If a.AreaType = tipo AndAlso inizio <= a.StartAddress + a.Size - 1 AndAlso a.StartAddress <= fine Then
                    Return String.Format(TestiModbusSlave.AreaSovrapposta, a.Name)
                End If
            Next
            ' True when the area switches between bit types (Coils, DiscreteInputs) and register
            ' types, for example Coils to HoldingRegisters; every variable is then removed.
            Dim cambiaGenere = area.IsRegisterArea <> (tipo = MemoryAreaType.InputRegisters OrElse tipo = MemoryAreaType.HoldingRegisters)
            ' Variables are filtered before the area's fields change, against the new bounds: a
            ' variable at 148 with 4 elements covers 148-151 and goes when the new end is 149.
            eliminaVariabili(area, Function(v) cambiaGenere OrElse v.AddressBase1 < inizio OrElse v.AddressBase1 + v.Elements - 1 > fine)
            area.Name = nome
            area.AreaType = tipo
            area.StartAddress = inizio
            area.Size = fine - inizio + 1
            Return Nothing
        End Function

        Private Sub eliminaVariabili(area As MemoryArea, condizione As Func(Of Variable, Boolean))
            ' ToList takes a copy first, because RimuoviVariabile removes from area.Variables and
            ' the live list cannot change while it is being enumerated.
            For Each v In area.Variables.Where(condizione).ToList()
                ModbusSlaveControl.RimuoviVariabile(v, mApp.Project.DictionaryVars, mApp.Project.Mappings)
            Next
        End Sub

        ''' <summary>
        ''' Opens the help page for this form through the application's help viewer.
        ''' </summary>
        Private Sub btnAiuto_Click(sender As Object, e As EventArgs) Handles btnAiuto.Click
            ' Tag holds the help topic path.
            mApp.HTMLHelp.VisualizzaTopic(Tag.ToString, Nothing)
        End Sub

#End Region

    End Class

End Namespace
