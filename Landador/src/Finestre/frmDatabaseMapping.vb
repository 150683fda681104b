' Links variables dropped onto a database control to database variables and records each pair in
' the project. The constructor takes the project from the application object, and loading fills
' the database control and the right-hand connections control from that project. A drop of a
' variable list builds Mapping objects, stores each in the project's mapping list and dictionary,
' refreshes the grid and marks the application as modified. The Setting property captures and
' restores window bounds, splitter positions and grid column widths.
Imports Landador.Mapping

Namespace Finestre
Friend Class frmDatabaseMapping
    Private mInitOK As Boolean
    Private mProject As Driver.Project
    Private mLandadorApplication As LandadorApplication
    Private mModificato As Boolean
    Private mIsOK As Boolean
    Private mEP As New ErrorProvider

#Region " Windows Form Designer generated code "
    Public Sub New(ByVal ma As LandadorApplication)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        'Add any initialization after the InitializeComponent() call
        mLandadorApplication = ma
        mProject = ma.Progetto
        mInitOK = True

    End Sub
    ''' <summary>
    ''' Settaggio iniziale delle posizioni dello splitter e delle ampezze delle colonne di grdlefte
    ''' </summary>
    Public Property Setting() As MappingSetting
        Get
            Dim r As New MappingSetting()
            r.Left = Left
            r.Top = Top
            r.Width = Width
            r.Height = Height
            r.State = WindowState
            r.SplitPosition = VSplitter.SplitPosition
            r.LeftSplitPosition = ctlDatabase.SplitPosition
            r.RightSplitPosition = ctlModnet.SplitPosizion
            ' Clearing before AddRange means the returned lists hold only the current widths,
            ' whatever a new MappingSetting starts with.
            r.LeftGrdColumnsWidth.Clear()
            r.LeftGrdColumnsWidth.AddRange(ctlDatabase.GrdColumnsWidth)
            r.RightGrdColumnsWidth.Clear()
            r.RightGrdColumnsWidth.AddRange(ctlModnet.GrdColumnsWidth)
            Return r
        End Get
        Set(ByVal value As MappingSetting)
            If value IsNot Nothing Then
                With value
                    SetBounds(.Left, .Top, .Width, .Height)
                    ' A saved minimized state is written back into the passed setting as Normal,
                    ' so restoring never reopens the form minimized.
                    If .State = FormWindowState.Minimized Then .State = FormWindowState.Normal
                    WindowState = .State
                    VSplitter.SplitPosition = .SplitPosition
                    ' A zero or negative saved position is skipped, so the control keeps its own
                    ' splitter position, for example when LeftSplitPosition is 0.
                    If .LeftSplitPosition > 0 Then
                        ctlDatabase.SplitPosition = .LeftSplitPosition
                    End If
                    If .RightSplitPosition > 0 Then
                        ctlModnet.SplitPosizion = .RightSplitPosition
                    End If
                    ctlDatabase.GrdColumnsWidth = .LeftGrdColumnsWidth
                    ctlModnet.GrdColumnsWidth = .RightGrdColumnsWidth
                End With
            End If

        End Set
    End Property
#End Region

    Private Sub rendering()
        ' With the default Control color the form keeps its designer colors; otherwise the
        ' splitter gets DarkColor with 30 and both labels DarkColor with 15 of the owner's color.
        If Owner.BackColor = SystemColors.Control Then Return
        Dim c As Color = Owner.BackColor
        Dim col15 As Color = Controlli.Drawing.Colors.DarkColor(c, 15)
        Dim col30 As Color = Controlli.Drawing.Colors.DarkColor(c, 30)
        VSplitter.BackColor = col30
        lblPnlDX.BackColor = col15
        lblPnlSX.BackColor = col15
        Me.BackColor = c
    End Sub


    Private Sub form_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Icon = AssemblyVersion.Icon
        rendering()
        ctlDatabase.UpdateTV(mProject.DatabaseProject, mProject.DatabaseMappings)
        ctlModnet.UpdateTV(mProject.Connessioni)
    End Sub

    ''' <summary>
    ''' una variabile del cablaggio è stata aggiunta al controllo, eseguiamo il map
    ''' </summary>
    Private Sub ctlDatabase_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles ctlDatabase.DragDrop
        ' GetData returns Nothing when the drop carries no List(Of Driver.Variabile), so other
        ' drags are ignored.
        Dim dati As Object = e.Data.GetData(GetType(List(Of Driver.Variabile)))
        If dati IsNot Nothing Then
            dragDropVar(DirectCast(dati, List(Of Driver.Variabile)))
        End If
    End Sub
    ''' <summary>
    ''' Any text change on the database control flags the application as modified.
    ''' </summary>
    Private Sub ctlDatabase_Changed(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctlDatabase.TextChanged
        mLandadorApplication.Modificato = True
    End Sub

    Private Sub dragDropVar(ByVal variabili As List(Of Driver.Variabile))

        ' Nothing is mapped unless the control reports a valid starting row; EliminaVariabili
        ' receives the dropped count before any mapping is built.
        If ctlDatabase.IsStartingRowOK() Then
            ctlDatabase.EliminaVariabili(variabili.Count)
            Dim ind As Integer = 0
            For Each v As Driver.Variabile In variabili
                ' The ind-th dropped variable is paired with GetVar(ind); the loop stops at the
                ' first Nothing, so 5 dropped variables with only 3 available rows give 3
                ' mappings.
                Dim db As Database.Driver.Variabile = ctlDatabase.GetVar(ind)
                If db Is Nothing Then Exit For
                Dim mp As New Mapping.Mapping(New Mapping.ModbusMap(v), New Mapping.DatabaseMap(db))
                mProject.DatabaseMappings.Add(mp)
                ' The database variable is the dictionary key pointing to the same Mapping just
                ' added to DatabaseMappings.
                mProject.DatabaseProject.DictionaryVars.Add(db, mp)
                ind += 1
            Next
            ' The grid is refreshed once after all mappings are added, and the modified flag is
            ' set even when the loop created none.
            ctlDatabase.UpdateGrid()
            mLandadorApplication.Modificato = True
        End If
    End Sub


    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        ' Tag supplies the help topic name, so it must be set or ToString fails on Nothing.
        mLandadorApplication.HTMLHelp.VisualizzaTopic(Me.Tag.ToString(), Nothing)
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub btnDatabase_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDatabase.Click
        Close()
    End Sub
End Class
End Namespace
