' Saves and restores the main window's layout, exposes the rows selected in the variable and
' device grids, and routes toolbar and "add" menu commands. The Impostazioni property reads the
' window state, stored bounds, splitter position and the column widths of the log and three grids
' into a new ImpostazioniFinestra, and writes them back. Toolbar clicks are forwarded to the
' matching menu items, so each command has a single handler. The add handlers find the target
' connection or device from the tree's selected node, open a modal dialog, then refresh the
' related binding source.
Option Explicit On
Option Infer Off
Option Strict On

Imports System.Threading
Imports System.IO
Imports System.ComponentModel
Imports System.Security.Permissions
Imports System.Xml.Serialization
Imports System.Runtime.Serialization.Formatters.Binary

Imports Landador.Driver
Imports Landador.Extensions
Imports Landador.Interfacce
Imports Landador.Finestre.Controlli

Namespace Finestre
Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form
    Implements ILandadorFormMain

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' Its rows are bound to Variabile objects: SelectedVars reads them back through each row's
    ''' DataSource, and Impostazioni saves and restores its column widths.
    ''' </summary>
    Private WithEvents grdVariabili As C1.Win.C1FlexGrid.C1FlexGrid

#End Region

    Private WithEvents mTimerChiusura As System.Windows.Forms.Timer

#Region " Proprieta' "

    Public Overloads Property Impostazioni() As ImpostazioniFinestra
        Get
            ' Each read builds a new object, so changing the returned settings has no effect on
            ' the form until they are assigned back through the setter.
            Dim ris As New ImpostazioniFinestra
            With ris
                .WindowState = Me.WindowState
                ' The position and size come from the stored mLeft/mTop/mWidth/mHeight fields,
                ' not from the form's current bounds.
                .Left = mLeft
                .Top = mTop
                .Width = mWidth
                .Height = mHeight
                .PosSplitter = Me.Splitter.SplitPosition

                ' Each list is cleared before filling so that it holds only the current widths,
                ' with index n matching column n of its grid.
                .LogColumnsWidths.Clear()
                .LogColumnsWidths.AddRange(mLandadorApplication.Logger.LogControl.ColumnsWidth)

                .VarColumnsWidths.Clear()
                For n As Integer = 0 To Me.grdVariabili.Cols.Count - 1
                    .VarColumnsWidths.Add(Me.grdVariabili.Cols(n).Width)
                Next

                .DeviceColumnsWidths.Clear()
                For n As Integer = 0 To Me.grdDisp.Cols.Count - 1
                    .DeviceColumnsWidths.Add(Me.grdDisp.Cols(n).Width)
                Next
                .ConnColumnsWidths.Clear()
                For n As Integer = 0 To Me.grdConnessioni.Cols.Count - 1
                    .ConnColumnsWidths.Add(Me.grdConnessioni.Cols(n).Width)
                Next
            End With

            Return ris
        End Get
        Set(ByVal Value As ImpostazioniFinestra)
            ' Applies a saved snapshot; the same ImpostazioniFinestra layout produced by the
            ' getter can be passed straight back here.
            With Value
                Me.WindowState = .WindowState
                Me.SetBounds(.Left, .Top, .Width, .Height)
                Me.Splitter.SplitPosition = .PosSplitter

                ' The log widths are handed over as one list, with no count check, unlike the
                ' three grids below.
                mLandadorApplication.Logger.LogControl.ColumnsWidth = .LogColumnsWidths

                ' Only indexes present in both the grid and the saved list are applied. With 5
                ' columns and 3 saved widths, n runs 0 to 2 and columns 3 and 4 keep their widths.
                ' With 7 saved widths, the extra 2 are ignored. An empty list gives 0 - 1 = -1 and
                ' the loop does not run.
                For n As Integer = 0 To Math.Min(Me.grdVariabili.Cols.Count, .VarColumnsWidths.Count) - 1
                    Me.grdVariabili.Cols(n).Width = .VarColumnsWidths(n)
                Next

                For n As Integer = 0 To Math.Min(Me.grdDisp.Cols.Count, .DeviceColumnsWidths.Count) - 1
                    Me.grdDisp.Cols(n).Width = .DeviceColumnsWidths(n)
                Next

                For n As Integer = 0 To Math.Min(Me.grdConnessioni.Cols.Count, .ConnColumnsWidths.Count) - 1
                    Me.grdConnessioni.Cols(n).Width = .ConnColumnsWidths(n)
                Next
            End With
        End Set
    End Property

    ''' <summary>
    ''' Returns the bound Variabile of every row from the selection's top row to its bottom row, or
    ''' an empty array when the selection is not valid.
    ''' </summary>
    Public ReadOnly Property SelectedVars() As Landador.Driver.Variabile()
        Get
            Dim ris As Landador.Driver.Variabile() = New Landador.Driver.Variabile() {}

            If Me.grdVariabili.Selection.IsValid Then
                ' A ReDim upper bound is inclusive: TopRow 3 and BottomRow 5 give ReDim ris(2), a
                ' length of 3, filled from rows 3, 4 and 5.
                ReDim ris(Me.grdVariabili.Selection.BottomRow - Me.grdVariabili.Selection.TopRow)

                For n As Integer = 0 To ris.Length - 1
                    ' CType raises InvalidCastException if a row's DataSource is some other type;
                    ' a row with no DataSource yields Nothing in the array.
                    ris(n) = CType(Me.grdVariabili.Rows(Me.grdVariabili.Selection.TopRow + n).DataSource, Landador.Driver.Variabile)
                Next
            End If

            Return ris
        End Get
    End Property

    ''' <summary>
    ''' Works the same way as SelectedVars, but returns the Dispositivo objects bound to the
    ''' selected rows of grdDisp.
    ''' </summary>
    Public ReadOnly Property SelectedDisp() As Landador.Driver.Dispositivo()
        Get
            With Me.grdDisp.Selection
                Dim ris As Landador.Driver.Dispositivo() = New Landador.Driver.Dispositivo() {}

                If .IsValid Then
                    ReDim ris(.BottomRow - .TopRow)

                    For nr As Integer = 0 To ris.Length - 1
                        ris(nr) = CType(Me.grdDisp.Rows(.TopRow + nr).DataSource, Landador.Driver.Dispositivo)
                    Next
                End If

                Return ris
            End With
        End Get
    End Property

#End Region

#Region " Metodi "

    ''' <summary>
    ''' Compares the exact runtime type, so an instance of a class derived from NodoConnessione
    ''' returns False, which TypeOf would not. Nothing returns False.
    ''' </summary>
    Public Function IsNodoConnessione(ByVal n As TreeNode) As Boolean
        Return Not n Is Nothing AndAlso n.GetType Is GetType(NodoConnessione)
    End Function

    Public Function IsNodoDispositivo(ByVal n As TreeNode) As Boolean
        Return Not n Is Nothing AndAlso n.GetType Is GetType(NodoDispositivo)
    End Function

#End Region

#Region " Eventi "

    Private Sub msAiutoAbout_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles msAiutoAbout.Click
        Me.ShowAbout(0)
    End Sub

    ''' <summary>
    ''' ClickedItem is a single item, so at most one of these branches runs; a click on an item not
    ''' listed here does nothing.
    ''' </summary>
    Private Sub ts_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ts.ItemClicked
        If e.ClickedItem Is Me.tsNuovo Then
            Me.msFileNuovo.PerformClick()
        End If

        If e.ClickedItem Is Me.tsApri Then
            Me.msFileApri.PerformClick()
        End If

        If e.ClickedItem Is Me.tsSalva Then
            Me.msFileSalva.PerformClick()
        End If

        If e.ClickedItem Is Me.tsConnessione Then
            Me.msAddConnessione.PerformClick()
        End If

        If e.ClickedItem Is Me.tsDispositivo Then
            Me.msAddDispositivo.PerformClick()
        End If

        If e.ClickedItem Is Me.tsVariabile Then
            Me.msAddVariabile.PerformClick()
        End If

        If e.ClickedItem Is Me.tsCommand Then
            Me.msAddCommand.PerformClick()
        End If

        If e.ClickedItem Is Me.tsTaglia Then
            Me.msEditTaglia.PerformClick()
        End If

        If e.ClickedItem Is Me.tsCopia Then
            Me.msEditCopia.PerformClick()
        End If

        If e.ClickedItem Is Me.tsIncolla Then
            Me.msEditIncolla.PerformClick()
        End If

        If e.ClickedItem Is Me.tsElimina Then
            Me.msEditElimina.PerformClick()
        End If

        If e.ClickedItem Is Me.tsProperty Then
            Me.msEditProprietà.PerformClick()
        End If

        If e.ClickedItem Is Me.tsStart Then
            Me.msStart.PerformClick()
        End If

        If e.ClickedItem Is Me.tsStop Then
            Me.msStop.PerformClick()
        End If

        If e.ClickedItem Is Me.tsEsci Then
            Me.msFileEsci.PerformClick()
        End If

        If e.ClickedItem Is Me.tsHelp Then
            Me.msAiutoGuida.PerformClick()
        End If
    End Sub

    Private Sub msAddConnessione_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles msAddConnessione.Click
        With New Finestre.frmConnessioni(mLandadorApplication)
            .ShowDialog(Me)
        End With
    End Sub

    ''' <summary>
    ''' The target connection is either the selected connection node or the parent of a selected
    ''' device node; any other selection, or no selection, shows an error and stops.
    ''' </summary>
    Private Sub msAddDispositivo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles msAddDispositivo.Click
        Dim nodoConn As NodoConnessione

        If IsNodoConnessione(Me.TV.SelectedNode) Then
            nodoConn = DirectCast(Me.TV.SelectedNode, NodoConnessione)
        ElseIf IsNodoDispositivo(Me.TV.SelectedNode) Then
            ' DirectCast raises InvalidCastException if a device node's parent is not a
            ' NodoConnessione.
            nodoConn = DirectCast(Me.TV.SelectedNode.Parent, NodoConnessione)
        Else
            MessageBox.Show(Landador.Risorse.TestiCommon.mnuAddDispositivo_Click, "Modnet to Modbus", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        ' A device node with no parent leaves nodoConn as Nothing, and in that case no dialog
        ' opens.
        If Not nodoConn Is Nothing Then
            With New Finestre.frmDispositivi(mLandadorApplication, nodoConn)
                .ShowDialog(Me)
            End With
        End If
    End Sub

    ''' <summary>
    ''' The target device is either the selected device node or the only child of a selected
    ''' connection. A connection with no children, or with more than one, is rejected with a
    ''' different message for each case, because there is no device or the choice is ambiguous.
    ''' </summary>
    Private Sub msAddVariabile_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles msAddVariabile.Click
        If Me.TV.SelectedNode Is Nothing Then
            MessageBox.Show(Landador.Risorse.TestiCommon.mnuAddDispositivo_Click, Configurazione.App.Descrizione, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        Dim f As Finestre.frmVariabili

        If IsNodoConnessione(Me.TV.SelectedNode) Then
            If Me.TV.SelectedNode.Nodes.Count = 0 Then
                MessageBox.Show(Landador.Risorse.TestiCommon.mnuAddVariabile_Click, Configurazione.App.Descrizione, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            ElseIf Me.TV.SelectedNode.Nodes.Count = 1 Then
                f = New Finestre.frmVariabili(mLandadorApplication, DirectCast(Me.TV.SelectedNode.Nodes(0), NodoDispositivo))
            Else
                MessageBox.Show(Landador.Risorse.TestiCommon.mnuAddVariabile_Click2, Configurazione.App.Descrizione, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If
        Else
            ' Any node that is not a connection is treated as a device; DirectCast raises
            ' InvalidCastException if it is some other node type.
            f = New Finestre.frmVariabili(mLandadorApplication, DirectCast(Me.TV.SelectedNode, NodoDispositivo))
        End If

        f.ShowDialog(Me)
        f.Dispose()
        ' ResetBindings(False) makes the bound controls re-read the list items without reloading
        ' its metadata, so variables added in the dialog show up.
        Me.bsVariabile.ResetBindings(False)
    End Sub

    ''' <summary>
    ''' Resolves the target device with the same rules as msAddVariabile_Click, then opens the
    ''' commands dialog and refreshes bsCommand.
    ''' </summary>
    Private Sub msAddCommand_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles msAddCommand.Click
        If Me.TV.SelectedNode Is Nothing Then
            MsgBox(Landador.Risorse.TestiCommon.mnuAddDispositivo_Click, MsgBoxStyle.Critical)
            Exit Sub
        End If

        Dim f As Finestre.frmCommands

        If IsNodoConnessione(Me.TV.SelectedNode) Then
            If Me.TV.SelectedNode.Nodes.Count = 0 Then
                MessageBox.Show(Landador.Risorse.TestiCommon.mnuAddVariabile_Click, "Modnet to Modbus", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            ElseIf Me.TV.SelectedNode.Nodes.Count = 1 Then
                f = New Finestre.frmCommands(mLandadorApplication, DirectCast(Me.TV.SelectedNode.Nodes(0), NodoDispositivo))
            Else
                MessageBox.Show(Landador.Risorse.TestiCommon.mnuAddVariabile_Click2, "Modnet to Modbus", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If

        Else
            f = New Finestre.frmCommands(mLandadorApplication, DirectCast(Me.TV.SelectedNode, NodoDispositivo))
        End If

        f.ShowDialog(Me)
        Me.bsCommand.ResetBindings(False)
    End Sub

    ''' <summary>
    ''' Builds one "description|pattern" pair for each extension in the semicolon-separated list and
    ''' joins the pairs with "|". For ".mosX" it gives "File mosX (*.mosX)|*.mosX"; Substring(1)
    ''' drops the leading dot from the description.
    ''' </summary>
    Private Function getExtensionFilter() As String
        Dim ext() As String = ".mosX".Split(";"c)
        Dim filter As String = String.Empty

        For n As Integer = 0 To ext.Length - 1
            filter &= "File " & ext(n).Substring(1) & " (*" & ext(n) & ")|" & _
                    "*" & ext(n) & "|"
        Next
        ' Removes the trailing "|" left by the last pair. Split always returns at least one
        ' element, so the string is never empty here.
        filter = filter.Substring(0, filter.Length - 1)

        Return filter
    End Function

    Private Sub msFileApri_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles msFileApri.Click
        With New OpenFileDialog
            .Filter = getExtensionFilter()
            .Multiselect = False
            .FilterIndex = 2
            .RestoreDirectory = True
            ' When a file name is already stored, the dialog opens in that file's folder;
            ' RestoreDirectory puts the process's current directory back after the dialog closes.
            If mNomeFile.IsNotEmptyOrWhiteSpace() Then
                .InitialDirectory = Path.GetDirectoryName(mNomeFile)
            End If
            If .ShowDialog = Windows.Forms.DialogResult.OK Then
                ' Only a confirmed choice is loaded; the chosen path is passed to fileApri.
                fileApri(.FileName)
            End If
            .Dispose()
        End With
    End Sub

#End Region

End Class
End Namespace
