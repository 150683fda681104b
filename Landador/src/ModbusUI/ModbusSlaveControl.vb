Imports System.ComponentModel
Imports Landador.Modbus

Namespace ModbusUI

    ''' <summary>
    ''' A sinistra gli slave con le loro aree, a destra gli indirizzi dell'area scelta con le
    ''' variabili di campo mappate. Le variabili trascinate sulla griglia passano a chi ospita il
    ''' controllo con DragDrop; TextChanged segnala che le mappature sono cambiate.
    ''' </summary>
    Public Class ModbusSlaveControl
        Inherits UserControl

        Private Enum grdCols
            Indirizzo
            Bit
            TipoDati
            Variabile
        End Enum

        ''' <summary>
        ''' Una riga della griglia: un indirizzo, o uno dei 16 bit di un registro con variabili bit.
        ''' </summary>
        Private Structure Riga
            Public Indirizzo As Integer
            Public Bit As Integer
            Public Variabile As Variable
        End Structure

        Private WithEvents TV As New TreeView
        Private ReadOnly VSplitter As New Splitter
        Private WithEvents grd As New DataGridView
        Private WithEvents cms As New ContextMenuStrip
        Private WithEvents cmsElimina As New ToolStripMenuItem
        Private ReadOnly mRighe As New List(Of Riga)

        Private mDictionaryVars As Dictionary(Of Variable, Mapping.Mapping)
        Private mMappings As List(Of Mapping.Mapping)
        Private mMemoryArea As Modbus.MemoryArea
        Private mRigaDrop As Integer = -1
        Private mBitDrop As Integer
        Private mNumeroDrop As Integer

        Public Sub New()
            TV.Dock = DockStyle.Left
            TV.Width = 194
            TV.HideSelection = False
            VSplitter.Dock = DockStyle.Left
            cms.Items.Add(cmsElimina)
            With grd
                .Dock = DockStyle.Fill
                .VirtualMode = True
                .ReadOnly = True
                .AllowDrop = True
                .AllowUserToAddRows = False
                .AllowUserToDeleteRows = False
                .AllowUserToResizeRows = False
                .RowHeadersVisible = False
                .SelectionMode = DataGridViewSelectionMode.FullRowSelect
                .ContextMenuStrip = cms
                .ColumnCount = 4
                .Columns(grdCols.Indirizzo).HeaderText = TestiModbusSlave.Indirizzo
                .Columns(grdCols.Bit).HeaderText = TestiModbusSlave.Bit
                .Columns(grdCols.Bit).Width = 40
                .Columns(grdCols.TipoDati).HeaderText = TestiModbusSlave.TipoDato
                .Columns(grdCols.Variabile).HeaderText = TestiModbusSlave.Variabile
                .Columns(grdCols.Variabile).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
                ' Le righe seguono gli indirizzi: una griglia virtuale non si ordina.
                For Each c As DataGridViewColumn In .Columns
                    c.SortMode = DataGridViewColumnSortMode.NotSortable
                Next
            End With
            cmsElimina.Text = TestiModbusSlave.Elimina
            ' L'ultimo aggiunto si aggancia per primo: albero a sinistra, divisore, griglia nel resto.
            Controls.Add(grd)
            Controls.Add(VSplitter)
            Controls.Add(TV)
        End Sub

#Region "Proprieta"

        <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
        Public Property SplitPosizion As Integer
            Get
                Return TV.Width
            End Get
            Set(value As Integer)
                TV.Width = value
            End Set
        End Property

        ''' <summary>
        ''' L'area mostrata nella griglia, o Nothing.
        ''' </summary>
        <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
        Public ReadOnly Property MemoryArea As Modbus.MemoryArea
            Get
                Return mMemoryArea
            End Get
        End Property

#End Region

#Region "Albero"

        ''' <summary>
        ''' Ricostruisce l'albero e sceglie la prima area; lista e dizionario sono quelli del
        ''' progetto e vengono modificati sul posto.
        ''' </summary>
        Public Sub UpdateTV(slaves As ModbusSlaves, dictionaryVars As Dictionary(Of Variable, Mapping.Mapping), mappings As List(Of Mapping.Mapping))
            mDictionaryVars = dictionaryVars
            mMappings = mappings
            TV.BeginUpdate()
            TV.Nodes.Clear()
            For Each slave As ModbusSlave In slaves
                Dim nodoSlave As New TreeNode(TestoSlave(slave)) With {.Tag = slave}
                TV.Nodes.Add(nodoSlave)
                For Each area As Modbus.MemoryArea In slave.MemoryAreas
                    nodoSlave.Nodes.Add(New TreeNode(TestoArea(area)) With {.Tag = area})
                Next
            Next
            TV.EndUpdate()
            TV.ExpandAll()
            If TV.Nodes.Count = 0 Then
                mMemoryArea = Nothing
                UpdateGrid()
            ElseIf TV.Nodes(0).Nodes.Count = 0 Then
                TV.SelectedNode = TV.Nodes(0)
            Else
                TV.SelectedNode = TV.Nodes(0).Nodes(0)
            End If
        End Sub

        ''' <summary>
        ''' Nome e porta di uno slave, come appare negli alberi.
        ''' </summary>
        Friend Shared Function TestoSlave(slave As ModbusSlave) As String
            Return String.Format("{0} ({1})", slave.Name, slave.Port)
        End Function

        ''' <summary>
        ''' Nome, tipo e indirizzi di un'area, come appare negli alberi.
        ''' </summary>
        Friend Shared Function TestoArea(area As Modbus.MemoryArea) As String
            Return String.Format("{0} ({1} {2}-{3})", area.Name, TestiModbusSlave.TipoArea(area.AreaType), area.StartAddress, area.StartAddress + area.Size - 1)
        End Function

        Private Sub TV_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles TV.AfterSelect
            ' Uno slave con una sola area mostra quella.
            Dim area As Modbus.MemoryArea = Nothing
            Dim n As TreeNode = TV.SelectedNode
            If n IsNot Nothing Then
                If TypeOf n.Tag Is Modbus.MemoryArea Then
                    area = DirectCast(n.Tag, Modbus.MemoryArea)
                ElseIf DirectCast(n.Tag, ModbusSlave).MemoryAreas.Count = 1 Then
                    area = DirectCast(n.Tag, ModbusSlave).MemoryAreas(0)
                End If
            End If
            mMemoryArea = area
            UpdateGrid()
        End Sub

#End Region

#Region "Griglia"

        ''' <summary>
        ''' Una riga per indirizzo dell'area; un registro con variabili bit ha una riga per bit.
        ''' </summary>
        Public Sub UpdateGrid()
            mRighe.Clear()
            Dim area = mMemoryArea
            If area IsNot Nothing Then
                Dim perIndirizzo(area.Size - 1) As Variable
                Dim perBit(area.Size - 1)() As Variable
                For Each v As Variable In area.Variables
                    Dim offset = v.AddressBase1 - area.StartAddress
                    If area.IsRegisterArea AndAlso v.Bit >= 0 Then
                        If offset < 0 OrElse offset >= area.Size OrElse v.Bit > 15 Then Continue For
                        If perBit(offset) Is Nothing Then perBit(offset) = New Variable(15) {}
                        perBit(offset)(v.Bit) = v
                    Else
                        For i As Integer = Math.Max(0, offset) To Math.Min(area.Size, offset + v.Elements) - 1
                            perIndirizzo(i) = v
                        Next
                    End If
                Next
                For i As Integer = 0 To area.Size - 1
                    If perBit(i) Is Nothing Then
                        mRighe.Add(New Riga With {.Indirizzo = area.StartAddress + i, .Bit = -1, .Variabile = perIndirizzo(i)})
                    Else
                        For b As Integer = 0 To 15
                            mRighe.Add(New Riga With {.Indirizzo = area.StartAddress + i, .Bit = b, .Variabile = If(perBit(i)(b), perIndirizzo(i))})
                        Next
                    End If
                Next
            End If
            ' La griglia torna dove era, così un aggiornamento non la riporta in cima.
            Dim primaRiga = grd.FirstDisplayedScrollingRowIndex
            grd.RowCount = 0
            grd.RowCount = mRighe.Count
            If primaRiga > 0 AndAlso primaRiga < mRighe.Count Then grd.FirstDisplayedScrollingRowIndex = primaRiga
            grd.Invalidate()
        End Sub

        Private Sub grd_CellValueNeeded(sender As Object, e As DataGridViewCellValueEventArgs) Handles grd.CellValueNeeded
            If e.RowIndex >= mRighe.Count Then Return
            Dim r = mRighe(e.RowIndex)
            Select Case CType(e.ColumnIndex, grdCols)
                Case grdCols.Indirizzo
                    e.Value = r.Indirizzo
                Case grdCols.Bit
                    If r.Bit >= 0 Then e.Value = r.Bit
                Case grdCols.TipoDati
                    If r.Variabile IsNot Nothing Then e.Value = r.Variabile.DataType.ToString().Replace("TYPE_", "")
                Case grdCols.Variabile
                    If r.Variabile IsNot Nothing AndAlso mDictionaryVars.ContainsKey(r.Variabile) Then
                        e.Value = mDictionaryVars(r.Variabile).Map1.ParametersToString
                    End If
            End Select
        End Sub

        Private Sub grd_CellMouseDown(sender As Object, e As DataGridViewCellMouseEventArgs) Handles grd.CellMouseDown
            ' Il tasto destro sceglie la riga sotto il mouse, se non è già selezionata.
            If e.Button = MouseButtons.Right AndAlso e.RowIndex >= 0 AndAlso Not grd.Rows(e.RowIndex).Selected Then
                grd.CurrentCell = grd(0, e.RowIndex)
            End If
        End Sub

        Private Sub cms_Opening(sender As Object, e As CancelEventArgs) Handles cms.Opening
            e.Cancel = variabiliSelezionate().Count = 0
        End Sub

        Private Sub cmsElimina_Click(sender As Object, e As EventArgs) Handles cmsElimina.Click
            For Each v In variabiliSelezionate()
                eliminaVariabile(v)
            Next
            UpdateGrid()
        End Sub

        Private Function variabiliSelezionate() As List(Of Variable)
            Dim l As New List(Of Variable)
            For Each r As DataGridViewRow In grd.SelectedRows
                Dim v = mRighe(r.Index).Variabile
                If v IsNot Nothing AndAlso Not l.Contains(v) Then l.Add(v)
            Next
            Return l
        End Function

#End Region

#Region "Trascinamento"

        Private Sub grd_DragOver(sender As Object, e As DragEventArgs) Handles grd.DragOver
            e.Effect = If(mMemoryArea Is Nothing, DragDropEffects.None, DragDropEffects.Move)
        End Sub

        ''' <summary>
        ''' Segna la riga del rilascio e quanti elementi arrivano, poi passa il rilascio a chi
        ''' ospita il controllo.
        ''' </summary>
        Private Sub grd_DragDrop(sender As Object, e As DragEventArgs) Handles grd.DragDrop
            Dim p = grd.PointToClient(New Point(e.X, e.Y))
            mRigaDrop = grd.HitTest(p.X, p.Y).RowIndex
            If mRigaDrop >= 0 Then grd.CurrentCell = grd(0, mRigaDrop)
            Dim formati = e.Data.GetFormats()
            Dim dati = If(formati.Length = 0, Nothing, TryCast(e.Data.GetData(formati(0)), ICollection))
            mNumeroDrop = If(dati Is Nothing, 0, dati.Count)
            OnDragDrop(e)
        End Sub

        ''' <summary>
        ''' Indirizzo e bit della riga del rilascio; False se il rilascio non era su una riga.
        ''' </summary>
        Public Function GetStartingRow(ByRef startIndex As UShort, ByRef startBitIndex As Integer) As Boolean
            If mMemoryArea Is Nothing OrElse mRigaDrop < 0 OrElse mRigaDrop >= mRighe.Count Then Return False
            startIndex = CUShort(mRighe(mRigaDrop).Indirizzo)
            mBitDrop = Math.Max(0, mRighe(mRigaDrop).Bit)
            startBitIndex = mBitDrop
            Return True
        End Function

        ''' <summary>
        ''' Elimina, con le loro mappature, le variabili dell'area che occupano il posto delle nuove:
        ''' count registri (o coil) da startIndex, o, se in un'area di registri arrivano solo
        ''' booleani (areaFilled), tanti bit quanti ne sono arrivati dal bit della riga del rilascio.
        ''' </summary>
        Public Sub EliminaVariabili(areaFilled As Boolean, startIndex As UShort, count As Integer)
            Dim area = mMemoryArea
            If area Is Nothing Then Return
            ' Posizioni in bit: indirizzo * 16 + bit.
            Dim primo, ultimo As Integer
            If area.IsRegisterArea AndAlso areaFilled Then
                primo = startIndex * 16 + mBitDrop
                ultimo = primo + mNumeroDrop - 1
            Else
                primo = startIndex * 16
                ultimo = (startIndex + count) * 16 - 1
            End If
            Dim daEliminare As New List(Of Variable)
            For Each v As Variable In area.Variables
                Dim inizio = v.AddressBase1 * 16 + If(v.Bit >= 0 AndAlso area.IsRegisterArea, v.Bit, 0)
                Dim fine = If(v.Bit >= 0 AndAlso area.IsRegisterArea, inizio, (v.AddressBase1 + v.Elements) * 16 - 1)
                If inizio <= ultimo AndAlso fine >= primo Then daEliminare.Add(v)
            Next
            For Each v In daEliminare
                eliminaVariabile(v)
            Next
        End Sub

        Private Sub eliminaVariabile(v As Variable)
            RimuoviVariabile(v, mDictionaryVars, mMappings)
            OnTextChanged(EventArgs.Empty)
        End Sub

        ''' <summary>
        ''' Toglie la variabile dalla sua area e la sua mappatura da lista e dizionario.
        ''' </summary>
        Friend Shared Sub RimuoviVariabile(v As Variable, dictionaryVars As Dictionary(Of Variable, Mapping.Mapping), mappings As List(Of Mapping.Mapping))
            v.MemoryArea.Variables.Remove(v)
            If dictionaryVars.ContainsKey(v) Then
                mappings.Remove(dictionaryVars(v))
                dictionaryVars.Remove(v)
            End If
        End Sub

#End Region

    End Class

End Namespace
