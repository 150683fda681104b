' Dialog that edits the current project's options through check boxes and a date/time format
' combo. On load, the combo is filled, the owner's background colour is copied, and the stored
' options are copied into the controls. Any control change marks the dialog as modified and
' refreshes the navigation bar buttons. Apply writes the controls back to the options object and
' marks the whole application as modified. OK applies first, but only when something changed.
#Region " Imports "
Imports Landador.Driver
#End Region

Namespace Finestre
Friend Class frmOpzioni
#Region " Variabili e costanti private "
    ''' <summary>
    ''' Every call to modificato sets this to True; it is passed to the navigation bar as the OK
    ''' state.
    ''' </summary>
    Private mIsOK As Boolean
    Private mModificato As Boolean
    Private mLandadorApplication As LandadorApplication
    Private mEP As New ErrorProvider
#End Region

#Region " Costruttore "
    Sub New(ByVal ma As LandadorApplication)

        InitializeComponent()

        mLandadorApplication = ma

        ' Aggiungere le eventuali istruzioni di inizializzazione dopo la chiamata a InitializeComponent()
    End Sub
#End Region

#Region " HELP "
    Private Sub NavigationBar_ButtonHelpClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NavigationBar.ButtonHelpClick
        With mLandadorApplication
            ' The help topic name is HelpPrefix followed by the form's Tag, so Tag must be set or
            ' ToString fails.
            .HTMLHelp.VisualizzaTopic(.HelpPrefix & Me.Tag.ToString, Nothing)
        End With

    End Sub
#End Region

#Region " CLICK DEI BOTTONI PRESENTI NELLA NAVIGATION BAR"

    Private Sub NavigationBar_ButtonOkClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NavigationBar.ButtonOkClick
        ' Goes through the Apply button's click, which raises ButtonApplyClick and so reaches
        ' applica; the form then closes whether or not anything was applied.
        If mModificato Then
            NavigationBar.btnApply.PerformClick()
        End If
        Me.Close()
    End Sub

    Private Sub NavigationBar_ButtonApplyClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NavigationBar.ButtonApplyClick
        applica()
    End Sub

#End Region

#Region " applica "
    Private Sub applica()
        fromForm()
    End Sub
#End Region

#Region " dal form al database "
    Private Sub fromForm()
        ' Each control is written to its option, with the combo's SelectedIndex used as the format
        ' index.
        With mLandadorApplication.Progetto.OpzioniProgetto
            .UpdateValueOnlyOnChange = Me.chkUpdateValueOnlyOnChange.Checked
            .UpdateValueAfterWrite = Me.chkUpdateValueAfterWrite.Checked
            .RereadAfterWrite = Me.chkRereadAfterWrite.Checked
            .CloseWithClientConnected = Me.chkCloseWithClientConnected.Checked
            .AddressHexFormat = Me.chkAddressHexFormat.Checked
            .AddressStartFromZero = Me.chkAddressStartFromZero.Checked
            .DateTimeFormat.Index = Me.cmbDateTimeFormatIndex.SelectedIndex
        End With
        ' Clears the dialog's own modified flag and raises the application-wide one, so the change
        ' stays pending at project level.
        modificato(False)
        mLandadorApplication.Modificato = True
    End Sub
#End Region

#Region " dal database al form "
    Private Sub toFrm()
        With mLandadorApplication.Progetto.OpzioniProgetto
            Me.chkUpdateValueOnlyOnChange.Checked = .UpdateValueOnlyOnChange
            Me.chkRereadAfterWrite.Checked = .RereadAfterWrite
            Me.chkUpdateValueAfterWrite.Checked = .UpdateValueAfterWrite
            Me.chkCloseWithClientConnected.Checked = .CloseWithClientConnected
            Me.chkAddressHexFormat.Checked = .AddressHexFormat
            Me.chkAddressStartFromZero.Checked = .AddressStartFromZero
            Me.cmbDateTimeFormatIndex.SelectedIndex = .DateTimeFormat.Index
        End With
        ' Setting the controls above raises their change events, which call modificato(True);
        ' resetting here makes a freshly loaded form start unmodified.
        modificato(False)
    End Sub
#End Region

#Region " init "
    Private Sub init()
        Me.Icon = AssemblyVersion.Icon
        Me.AcceptButton = NavigationBar.btnOK
        Me.CancelButton = NavigationBar.btnCancel

        ' The combo must be filled before toFrm sets SelectedIndex, which is why Load calls init
        ' first.
        Utils.ControlUtils.SetDataSourceCombo(cmbDateTimeFormatIndex, UtilityConfig.Config.DateTimeFormats)

    End Sub
#End Region

#Region " rendering "
    Private Sub rendering()
        ' Needs an Owner, so the form must be shown with one; the colour is copied only when the
        ' owner uses a non-default background.
        If Me.Owner.BackColor <> System.Drawing.SystemColors.Control Then Me.BackColor = Me.Owner.BackColor
    End Sub
#End Region

#Region " Form Load "
    ''' <summary>
    ''' The order matters: populate the combo, apply colours, load values, then focus the first
    ''' check box.
    ''' </summary>
    Private Sub frm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        init()
        rendering()
        toFrm()
        Me.chkUpdateValueOnlyOnChange.Select()
    End Sub
#End Region

#Region " Modificato "
    Private Sub controlChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkUpdateValueOnlyOnChange.CheckedChanged, _
                                                                                            chkUpdateValueAfterWrite.CheckedChanged, _
                                                                                            chkRereadAfterWrite.CheckedChanged, _
                                                                                            chkAddressStartFromZero.CheckedChanged, _
                                                                                            chkAddressHexFormat.CheckedChanged, _
                                                                                            chkCloseWithClientConnected.CheckedChanged, _
                                                                                            cmbDateTimeFormatIndex.SelectedIndexChanged

        ' Controls of this type also get an error icon set or cleared from their own validity
        ' check; every sender still marks the form modified.
        If TypeOf sender Is Landador.Controlli.RegExTextBox2 Then
            With CType(sender, Landador.Controlli.RegExTextBox2)
                If .IsValid Then
                    mEP.SetError(CType(sender, Control), String.Empty)
                Else
                    mEP.SetError(CType(sender, Control), .GetErrorMessage)
                End If
            End With
        End If
        modificato(True)
    End Sub

    Private Sub modificato(ByVal val As Boolean)
        mModificato = val
        mIsOK = True
        ' Passes the OK state and the modified state so the bar can enable its buttons to match.
        NavigationBar.UpdateNavButtons(mIsOK, val)
    End Sub
#End Region

End Class
End Namespace
