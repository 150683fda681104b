' Runs the main window's menus, tray icon and recent-project list. Recent files are kept as items
' of the msFileProgettiRecenti drop-down, each titled with a two-digit index, " - " and the path.
' FileRecenti and aggiornaFileRecenti read and rewrite that text, and the click handler strips the
' prefix again to open the file. Resizing, minimising and the tray menu share mStatoFinestra and
' mSettingsReaded: minimising hides the form, and the tray's double-click or show item applies
' saved window settings once, then shows the form in its last non-minimised state.
Imports Landador.Controlli

Namespace Finestre
Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form
    Implements ILandadorFormMain ' Implementa le funzionalità comuni a tutte le finestre applicative

    Public Sub New(ByVal ma As LandadorApplication)
        InitializeComponent()
        ' Kept for the settings, help, licence and logger calls made by the handlers below.
        mLandadorApplication = ma
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            ' The designer container and the tray icon are released only on explicit disposal; the
            ' base call still runs in both cases.
            If components IsNot Nothing Then components.Dispose()
            ' Mono's NotifyIcon does not join the container: left to its finalizer, removing the
            ' tray icon waits at exit for an X event that no message loop reads any more.
            NI.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

#Region "Gestione Log"
    ' Ritorna il componente di log.
    Public ReadOnly Property LogControl() As McLog.ILogControl Implements ILandadorFormMain.LogControl
        Get
            ' Exposes the embedded logger control through the interface, so callers need not know
            ' the concrete form.
            Return Me.ctlLogger
        End Get
    End Property
#End Region


#Region "Funzioni e Proprietà per la gestione della lista Progetti recenti"
    Private mNomeFile As String = NO_NAME
    ''' <summary>
    ''' Builds the menu text as a zero-padded index plus " - " plus the path, so the prefix is five
    ''' characters for indexes 1 to 99. For example, 3 and "C:\a.prj" give "03 - C:\a.prj", and
    ''' Substring(5) returns "C:\a.prj".
    ''' </summary>
    Private Function getFileRecenteText(ByVal i As Integer, ByVal nomefile As String) As String
        Return i.ToString("00") + " - " + nomefile
    End Function
    Public Property FileRecenti() As List(Of String)
        Get
            Dim ris As New List(Of String)
            Dim voci As ToolStripItemCollection = Me.msFileProgettiRecenti.DropDownItems
            For i As Integer = 0 To voci.Count - 1
                ' Drops the five-character "NN - " prefix so callers get bare paths, in menu
                ' order.
                ris.Add(voci(i).Text.Substring(5))
            Next
            Return ris
        End Get
        Set(ByVal value As List(Of String))
            ' A Nothing list leaves the menu as it is.
            If value Is Nothing Then Exit Property
            Dim i As Integer = 0
            Dim nuovo As ToolStripItem
            Dim newnomefile As String

            Dim voci As ToolStripItemCollection = Me.msFileProgettiRecenti.DropDownItems
            For j As Integer = 0 To value.Count - 1
                newnomefile = value.Item(j).ToString
                ' Empty paths and files no longer on disk are skipped, and the index counts only
                ' kept entries. For example, ["a", "", "missing", "b"] with "a" and "b" present
                ' gives "01 - a" and "02 - b".
                If newnomefile.Length > 0 AndAlso IO.File.Exists(newnomefile) Then
                    nuovo = New ToolStripMenuItem
                    nuovo.Text = getFileRecenteText(i + 1, newnomefile)
                    AddHandler nuovo.Click, mEventHandlerFileRecenti
                    ' Kept entries go at positions 0, 1, 2… ahead of any items already in the
                    ' drop-down.
                    voci.Insert(i, nuovo)
                    i += 1
                End If
            Next
        End Set
    End Property
    Private Sub aggiornaFileRecenti(ByVal nomeFile As String)
        Dim nuovo As ToolStripItem


        ' Aggiorna la lista e le shortcut
        Dim voci As ToolStripItemCollection = Me.msFileProgettiRecenti.DropDownItems
        nuovo = New ToolStripMenuItem
        nuovo.Text = getFileRecenteText(1, nomeFile)
        AddHandler nuovo.Click, mEventHandlerFileRecenti
        ' The newly opened file always goes to the top as entry 01, before any older copy is
        ' removed.
        voci.Insert(0, nuovo)

        ' After the insert, an item that was at index i-1 with number i now sits at index i. So a
        ' match on getFileRecenteText(i, nomeFile) finds the earlier copy of the same path.
        ' Walking backwards keeps indexes valid while removing.
        For i As Integer = voci.Count - 1 To 1 Step -1
            If voci(i).Text = getFileRecenteText(i, nomeFile) Then
                RemoveHandler voci(i).Click, mEventHandlerFileRecenti
                voci.RemoveAt(i)
            End If
        Next

        ' Aggiorna gli indici
        For i As Integer = 1 To voci.Count - 1
            ' Renumbers every item below the top to its position plus one, reusing the path after
            ' the old prefix.
            voci(i).Text = getFileRecenteText(i + 1, voci(i).Text.Substring(5))
        Next

        ' Trims the list when it has grown to 21 entries, detaching the handler before removing
        ' the item at MAX_FILE_RECENTI.
        If voci.Count = 21 Then
            RemoveHandler voci(MAX_FILE_RECENTI).Click, mEventHandlerFileRecenti
            voci.RemoveAt(MAX_FILE_RECENTI)
        End If
    End Sub

    Private Sub msFileRecentiClick(ByVal sender As Object, ByVal e As EventArgs)
        ' The sender's text minus its "NN - " prefix is the path to open.
        fileApri(CType(sender, ToolStripMenuItem).Text.Substring(5))
    End Sub
#End Region

#Region "awareTreeView"

    Private mAppunti As New ArrayList
    Private mIsColumnResizing As Boolean = False
    Private mImgVariableMap As New Hashtable

    ''' <summary>
    ''' One shared delegate instance is used by every AddHandler and RemoveHandler on recent items,
    ''' so removal detaches the same handler that was attached.
    ''' </summary>
    Private mEventHandlerFileRecenti As New EventHandler(AddressOf msFileRecentiClick)

#End Region

#Region "windows events"

#Region "Gestione Resize e Move"
#End Region

    ''' <summary>
    ''' Runs on both Resize and Move, so size and position are recorded after either change.
    ''' </summary>
    Private Sub dimensioni_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize, MyBase.Move
        If Me.WindowState = FormWindowState.Normal Then
            ' Serve a memorizzare i valori solo in modalità NORMALE.
            ' Questo perchè in memoria vanno memorizzati per ripristinare
            ' la dimensione di una finestra in modalità NORAMLE.
            If Me.Left <> -32000 Then mLeft = Me.Left
            ' A Left or Top of -32000 is not stored, so mLeft and mTop keep the last other value.
            If Me.Top <> -32000 Then mTop = Me.Top
            mWidth = Me.Width
            mHeight = Me.Height
        End If
        If Me.WindowState = FormWindowState.Minimized Then
            ' Minimising hides the form, leaving only the tray icon. mStatoFinestra is not
            ' overwritten here, so restoring returns to Normal or Maximized as before.
            Me.Hide()
        Else
            ' Modalità Forzata perchè altrimenti in modalità ICON 
            ' il codice che gestisce gli STAT precedenti non funziona.
            mStatoFinestra = Me.WindowState
        End If
    End Sub

    Private mSettingsReaded As Boolean = False
    Private mStatoFinestra As FormWindowState = FormWindowState.Normal

#End Region

#Region "InternalEventsHandler"


    Private Sub cmNiNascondi_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmNiNascondi.Click
        Me.Hide()
    End Sub
    Private Sub cmNI_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles cmNI.Opening
        ' The tray menu shows only the action that fits the current visibility.
        cmNiNascondi.Visible = Me.Visible
        cmNiVisualizza.Visible = Not Me.Visible
    End Sub
    Private Sub NI_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles NI.DoubleClick, cmNiVisualizza.Click
        ' Saved window settings are applied only on the first restore; later restores keep
        ' whatever the user has since done.
        If Not mSettingsReaded Then
            mSettingsReaded = True
            Try
                If mLandadorApplication.Setting.SettingsFinestra IsNot Nothing Then
                    ' Applies the stored settings and takes their WindowState as the state to
                    ' restore into.
                    Impostazioni = mLandadorApplication.Setting.SettingsFinestra
                    mStatoFinestra = mLandadorApplication.Setting.SettingsFinestra.WindowState
                Else
                    ' With nothing saved, the window restores at the system default location in
                    ' Normal state.
                    Me.StartPosition = FormStartPosition.WindowsDefaultLocation
                    Me.WindowState = FormWindowState.Normal
                    mStatoFinestra = FormWindowState.Normal
                End If
            Catch ex As Exception
                ' Occorre per ritornare in visibile.
            End Try
        End If
        ' Runs even when reading settings threw, so the window always comes back visible.
        Me.Show()
        Me.WindowState = mStatoFinestra
    End Sub

    Private Sub frm_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        ' With the "reduced" option checked, the window hides as soon as it first appears, so the
        ' application starts in the tray.
        If msStrumentiRidotto.Checked Then Me.Hide()
    End Sub

    ' Gestione eventi per status e serializzazione impostazioni di ogni finetra.
#Region "Gestione Serializzazione Dimensioni Window e Component toolbar"
    Private Sub msAiutoGuida_Click(ByVal sender As Object, ByVal e As EventArgs) Handles msAiutoGuida.Click
        With mLandadorApplication
            .HTMLHelp.VisualizzaTopic(.HelpPrefix & "Default.htm", Nothing)
        End With
    End Sub

    Public Sub ShowAbout(Optional ByVal width As Integer = 0)
        ' Show About Form
        Dim frmA As New frmAbout
        ' A positive width widens the dialog by that many pixels; zero or less keeps its default
        ' width.
        If width > 0 Then
            With frmA
                .Width = .Width + width
            End With
        End If

        frmA.LogoImage = AssemblyVersion.LogoAbout
        frmA.Web = "http://www.vendor.example"
        frmA.Email = "info@vendor.example"
        frmA.ApplicationName = Configurazione.App.Descrizione
        frmA.Version = Configurazione.App.FullVersionFormatted
        frmA.Company = "Landador S.r.l."
        ' The year range ends at the current year, computed when the dialog opens.
        frmA.Copyright = MLS.Copyright & " 2002-" & DateTime.Now.Date.Year.ToString & " Landador S.r.l."
        frmA.ByLandador = False
        frmA.FileInfo = mLandadorApplication.GetLicenseTermsFile()

        With frmA
            .ShowAbout(Me)
        End With
    End Sub

    Private Sub msAiutoRegistrazione_Click(ByVal sender As Object, ByVal e As EventArgs) Handles msAiutoRegistrazione.Click
        mLandadorApplication.License.ShowLicenceForm(Me)
    End Sub
    Private Sub msAiutoUpdate_Click(ByVal sender As Object, ByVal e As EventArgs) Handles msAiutoUpdate.Click
        Landador.Update.CheckUpdate.ShowUpdateForm(34, Me)
    End Sub
    Public Sub ShowLogger()
        Me.TabControl.SelectedTab = Me.tpLog
    End Sub

    Private Sub msStrumentiOpzioni_Click(ByVal sender As Object, ByVal e As EventArgs) Handles msStrumentiOpzioni.Click
        Dim opzioni As New frmOpzioni(mLandadorApplication)
        opzioni.ShowDialog(Me)
        ' A form shown with ShowDialog is not disposed on close, so it is released here once the
        ' dialog returns.
        opzioni.Dispose()
        ' for update time in list.
        updateDateTimeFormat()
        ' Addresses in the grids take the new hex and zero-based options at once.
        AggiornaGrids()
    End Sub
    Private Sub msStrumentiOpzioniDebug_Click(ByVal sender As Object, ByVal e As EventArgs) Handles msStrumentiOpzioniDebug.Click
        Dim Debug, Trace, Log, Counter, Report, Email As Boolean
        ' All six logger options are offered as enabled before the dialog opens.
        Debug = True : Trace = True : Log = True : Counter = True : Report = True : Email = True
        If mLandadorApplication.Logger.ShowSettingForm( _
            Me, _
            mLandadorApplication.HTMLHelp, _
            Debug, _
            Trace, _
            Log, _
            Counter, _
            Report, _
            Email, _
            mLandadorApplication.HelpPrefix _
         ) = DialogResult.OK Then
            ' Only an OK result copies the logger's settings into the application settings and
            ' saves them.
            mLandadorApplication.Setting.SettingsLog = mLandadorApplication.Logger.Impostazioni
            mLandadorApplication.Setting.Save()
        End If
    End Sub
    Private Sub msStrumentiAvvio_Click(ByVal sender As Object, ByVal e As EventArgs) Handles msStrumentiAvvio.Click
        Me.msStrumentiAvvio.Checked = Not Me.msStrumentiAvvio.Checked
        If Me.msStrumentiAvvio.Checked Then
            ' Keeps the rule that start-up loading implies the last-project option: checking one
            ' also checks the other.
            Me.msStrumentiUltimoProgetto.Checked = True
        End If
    End Sub
    Private Sub msStrumentiUltimoProgetto_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles msStrumentiUltimoProgetto.Click
        Me.msStrumentiUltimoProgetto.Checked = Not Me.msStrumentiUltimoProgetto.Checked
        If Not Me.msStrumentiUltimoProgetto.Checked Then
            ' Unchecking the last-project option also clears start-up loading, so the rule above
            ' holds from both sides.
            Me.msStrumentiAvvio.Checked = False
        End If
    End Sub

    Private Sub msStrumentiRidotto_Click(ByVal sender As Object, ByVal e As EventArgs) Handles msStrumentiRidotto.Click
        Me.msStrumentiRidotto.Checked = Not Me.msStrumentiRidotto.Checked
    End Sub

    Private Sub msStrumentiSimulation_Click(ByVal sender As Object, ByVal e As EventArgs) Handles msStrumentiSimulation.Click
        Me.msStrumentiSimulation.Checked = Not Me.msStrumentiSimulation.Checked
    End Sub

    Private Sub msStrumentiTopMost_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles msStrumentiTopMost.Click
        Me.msStrumentiTopMost.Checked = Not Me.msStrumentiTopMost.Checked
        ' The window's TopMost flag always follows the menu check.
        Me.TopMost = Me.msStrumentiTopMost.Checked
    End Sub

    ' Dimenioni Finestre
    Private Sub msStrumentiXX_Click(ByVal sender As Object, ByVal e As EventArgs) Handles msStrumentiItaliano.Click, msStrumentiInglese.Click
        ' Captures the window settings before switching language and applies the captured settings
        ' again once the language is set.
        Dim imp As ImpostazioniFinestra = Me.Impostazioni
        If sender Is Me.msStrumentiItaliano Then
            setLanguage(Languages.ITALIAN)
        Else
            setLanguage(Languages.ENGLISH)
        End If
        Impostazioni = imp
    End Sub

#End Region

#Region "msFile"
    ''' <summary>
    ''' Exit from the main menu and from the tray menu both go through a normal Close.
    ''' </summary>
    Private Sub msFileEsci_Click(ByVal sender As Object, ByVal e As EventArgs) Handles msFileEsci.Click, cmNiEsci.Click
        Me.Close()
    End Sub

    Private Sub msFileSalva_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles msFileSalva.Click
        fileSalva()
    End Sub

    Private Sub msFileSalvaConNome_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles msFileSalvaConNome.Click
        fileSalvaConNome()
    End Sub

    Private Sub msFileNuovo_Click(ByVal sender As Object, ByVal e As EventArgs) Handles msFileNuovo.Click
        fileNuovo()
    End Sub

#End Region

#End Region

#Region "awareTreeView"

    Private mForCitect As String = String.Empty
    Private mVariabili As New List(Of Driver.Variabile)

#End Region

#Region "Generated"

#End Region

End Class
End Namespace
