' Edits one variable of a device, either creating it or changing one already in the device's
' variable list, and can step through that list. On load the area combo is filled from
' configuration; choosing an area rebuilds the data-type combo, and choosing a data type sets the
' address limits, the bit or length controls and the scaling bounds. Every edit goes through
' modifica, which recomputes validity and updates the navigation and duplicate buttons. applica
' then builds a fresh Variabile from the controls and swaps it into the list at the same index,
' retargeting mappings and command references; while the driver runs it only updates a few fields
' in place. The window position is kept in shared fields, so each new instance opens where the
' last one closed.
Option Explicit On
Option Strict On

Imports Landador.Driver
Imports Landador.Controlli
Imports Landador.Utility
Imports Landador.Extensions
Imports Landador.LandadorGlobals
Imports Landador.Limitazioni


Namespace Finestre
Friend Class frmVariabili

#Region "Variabili"

    ''' <summary>
    ''' Shared by all instances: -1 means no position saved yet. frm_Closing writes these and
    ''' posizionaFinestra reads them.
    ''' </summary>
    Private Shared mLeft As Integer = -1
    Private Shared mTop As Integer = -1

#End Region
#Region "Controlli & finestra"

    Private mLandadorApplication As LandadorApplication
    Private mDispositivo As Driver.Dispositivo
    Private mVariabile As Driver.Variabile
    Private mNodoDispositivo As NodoDispositivo
    ''' <summary>
    ''' True while the form edits a variable not yet in the device list. applica clears it once the
    ''' variable has been added.
    ''' </summary>
    Private mNuova As Boolean
    ''' <summary>
    ''' Area id read from cmbTipo; it filters the data types offered and the data-type row lookup.
    ''' </summary>
    Private mArea As Integer
    ''' <summary>
    ''' Row of the selected data type. checkBit reads it, so it must be set before checkBit runs.
    ''' </summary>
    Private mTipoDato As Risorse.DefinitionDS.TipoDatiRow
    Private ValAmmessi As String = Risorse.TestiCommon.ValoriAmmessi
    ''' <summary>
    ''' Set only by modifica. OK applies only when both flags are true, and scrolling only happens
    ''' while mIsOK is true.
    ''' </summary>
    Private mModificato As Boolean
    Private mIsOK As Boolean
    Private mEP As New ErrorProvider
    ''' <summary>
    ''' Last data control the user left; doScroll gives focus back to it when a button is active.
    ''' </summary>
    Private mControlloPrec As Control
    ''' <summary>
    ''' When true, addresses are shown and typed 0-based. This shifts the limits and the default
    ''' address, and decides which address property is written.
    ''' </summary>
    Private mIsBaseZero As Boolean
    ''' <summary>
    ''' Set right after InitializeComponent, so modifica ignores change events raised while the
    ''' designer code builds the controls.
    ''' </summary>
    Private mInitOK As Boolean
    ''' <summary>
    ''' Bound to cmbTipo in frm_Load. mTabellaTipoDati, bound to cmbTipoDati, is cleared and
    ''' refilled on every area change.
    ''' </summary>
    Private mTabellaTipi As New Risorse.TabDS.ID_NomeDataTable
    Private mTabellaTipoDati As New Risorse.TabDS.ID_NomeDataTable

    ''' <summary>
    ''' Passing Nothing for var opens the form on a new variable. disp must not be Nothing, because
    ''' its Dispositivo is read at once.
    ''' </summary>
    Public Sub New(ByVal ma As LandadorApplication, ByVal disp As NodoDispositivo, ByVal var As Driver.Variabile)

        'Presentazione della finestra
        InitializeComponent()
        mInitOK = True
        'Inizializzazione delle variabili private della form
        mLandadorApplication = ma
        mNodoDispositivo = disp
        mDispositivo = mNodoDispositivo.Dispositivo
        mVariabile = var
        mNuova = (var Is Nothing)
        posizionaFinestra()
    End Sub

    ''' <summary>
    ''' Shortcut for creating a new variable.
    ''' </summary>
    Public Sub New(ByVal ma As LandadorApplication, ByVal disp As NodoDispositivo)

        Me.New(ma, disp, Nothing)

    End Sub

    ''' <summary>
    ''' Manual start position is needed, otherwise Left and Top set here would be overridden when
    ''' the form is shown.
    ''' </summary>
    Private Sub posizionaFinestra()
        If mLeft <> -1 OrElse mTop <> -1 Then
            Me.StartPosition = FormStartPosition.Manual
            Me.Left = mLeft
            Me.Top = mTop
        End If
    End Sub
    Private Sub NavigationBar_ButtonHelpClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles NavigationBar.ButtonHelpClick

        ' The help topic is taken from the form's Tag.
        mLandadorApplication.HTMLHelp.VisualizzaTopic(Me.Tag.ToString, Nothing)

    End Sub

    Private Sub NavigationBar_ButtonOkClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles NavigationBar.ButtonOkClick

        ' Unsaved, valid changes are applied first; the form closes either way.
        If mModificato AndAlso mIsOK Then

            'Apply modifiche al dispositivo/variabile
            applica()

        End If
        Me.Close()
    End Sub

    ''' <summary>
    ''' Applies without checking mIsOK itself; modifica passes mIsOK and the modified flag to the
    ''' navigation bar buttons.
    ''' </summary>
    Private Sub NavigationBar_ButtonApplyClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles NavigationBar.ButtonApplyClick

        'Apply modifiche al dispositivo/variabile
        applica()

    End Sub

    ''' <summary>
    ''' While the driver runs, only the editable fields are copied onto the existing object.
    ''' Otherwise a new object from getNewClass is appended (new variable) or replaces the old one
    ''' at its same index.
    ''' </summary>
    Private Sub applica()

        Dim var As Driver.Variabile
        Dim i As Integer = -1
        Dim vecchioNome As String

        If mLandadorApplication.DriverAvviato Then
            applicaDriverAvviato()
        Else
            var = getNewClass()
            If mNuova Then
                mVariabile = var
                mDispositivo.Variabili.Add(mVariabile)
                mNuova = False
            Else
                'Il nome della vecchia variabile deve essere salvato
                vecchioNome = mVariabile.Name

                ' The index is taken before removal so Insert puts the replacement back in the
                ' same row.
                i = mDispositivo.Variabili.IndexOf(mVariabile)
                mDispositivo.Variabili.Remove(mVariabile)
                ' Mappings are looked up by the old object, so this must run before mVariabile is
                ' reassigned below; each one is repointed at the new object.
                Dim maps As List(Of Mapping.Mapping) = mLandadorApplication.Progetto.GetMappings(mVariabile)
                For Each item As Mapping.Mapping In maps
                    item.Map1 = New Mapping.ModbusMap(var)
                Next

                mVariabile = var
                mDispositivo.Variabili.Insert(i, mVariabile)
                ' A rename is carried into each command by inserting the new name at the old
                ' name's position and then removing the old one. Example: {"A","B","C"} renaming B
                ' to X gives {"A","X","B","C"}, then {"A","X","C"}, keeping the order.
                If mVariabile.Name <> vecchioNome Then
                    For Each com As Driver.Command In mDispositivo.Commands
                        If com.NomeVariabili.Contains(vecchioNome) Then
                            com.NomeVariabili.Insert(com.NomeVariabili.IndexOf(vecchioNome), mVariabile.Name)
                            com.NomeVariabili.Remove(vecchioNome)
                        End If
                    Next
                End If

            End If
        End If

        ' After applying, the form counts as unmodified, the project as changed, and the grid row
        ' of the variable is selected (list index plus one).
        modifica(False)
        mLandadorApplication.Modificato = True
        mLandadorApplication.FormMain.AggiornaGrids()

        mLandadorApplication.FormMain.GridSelection(elementIndex + 1)

    End Sub

    ''' <summary>
    ''' Runs first in frm_Load, because the area and data-type handlers called later depend on
    ''' mIsBaseZero and the hex setting.
    ''' </summary>
    Private Sub init()

        Icon = AssemblyVersion.Icon
        AcceptButton = NavigationBar.btnOK
        CancelButton = NavigationBar.btnCancel

        mIsBaseZero = mLandadorApplication.Progetto.OpzioniProgetto.AddressStartFromZero

        'Si inseriscono i range accettati a inizio tooltip
        txtRefreshTime.AddMinMaxToToolTip(TT, Driver.Variabile.RefreshTimeMin, Driver.Variabile.RefreshTimeMax)
        txtLength.AddMinMaxToToolTip(TT, Decimal.One, Driver.Variabile.LengthMax)

        ' Sezione Indirizzi in Codice HEX/DEC
        If mLandadorApplication.Progetto.OpzioniProgetto.AddressHexFormat Then
            txtIndirizzo.Hexadecimal = True
            lblIndirizzo.Text &= " (Hex)"
        End If

        ' Registers performScroll as the callback the navigation bar calls for First, Next,
        ' Previous and Last.
        NavigationBar.PerformScroll = AddressOf performScroll

    End Sub

    ''' <summary>
    ''' Takes the owner's background only when it differs from the system default; Owner must be set
    ''' when the form is shown.
    ''' </summary>
    Private Sub rendering()

        If Not Owner.BackColor = SystemColors.Control Then
            BackColor = Owner.BackColor
            tc.BackColor = BackColor
        End If

    End Sub

    ''' <summary>
    ''' Order matters: init and the combo bindings come first, then the area list, then the
    ''' data-type list via the area handler, and finally either defaults or the edited variable.
    ''' </summary>
    Private Sub frm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim ts As Risorse.DefinitionDS.TipoDatiRow
        Dim sOrig As String
        Dim i As Integer
        Dim tds() As Risorse.DefinitionDS.TipoDatiRow

        init()
        rendering()

        ' The length box and the byte-offset checkbox share one position; checkBit shows one or
        ' the other.
        txtLength.Left = chkByteOffset.Left

        'Riempie il combo tipo Plc
        Utils.ControlUtils.SetDataSourceCombo(Me.cmbTipo, mTabellaTipi)
        Utils.ControlUtils.SetDataSourceCombo(Me.cmbTipoDati, mTabellaTipoDati)

        ' Several data types share one area, so an area is added only the first time it appears.
        tds = modMain.LandadorApplication.Config.TipoDatiFindByIDTipoPLC(0)

        For i = 0 To tds.Length - 1
            ts = tds(i)
            If mTabellaTipi.FindByID(ts.IDArea) Is Nothing Then
                mTabellaTipi.AddID_NomeRow(ts.IDArea, ts.ElencoAreaRow.Nome)
            End If
        Next

        'La prima volta viene valorizzato a mano per inizializzare
        cmbTipo_SelectedIndexChanged(Nothing, Nothing)

        'Se il driver è avviato non posso modificare i dati anagrafici della variabile
        If mLandadorApplication.DriverAvviato Then
            txtNome.Enabled = False
            txtIndirizzo.Enabled = False
            cmbTipo.Enabled = False
            cmbTipoDati.Enabled = False
            cmbBit.Enabled = False
            btnDuplica.Enabled = False
            chkSoloInScrittura.Enabled = False
            chkByteOffset.Enabled = False
            txtLength.Enabled = False
            tpScaling.Enabled = False
        End If

        ' Highlights the refresh time when the device has refresh time enabled.
        If mDispositivo.EnableRefreshTime Then
            txtRefreshTime.BackColor = Color.AliceBlue
        End If

        'Inizializzazione proprietà MinValue/MaxValue per Variabile Scalata
        'Si utilizza lo stesso formattatore di un numero associato alla stringa della cultura in uso

        ' Variabile di scambio
        If System.Globalization.CultureInfo.CurrentUICulture.IsNeutralCulture Then
            ' For a neutral UI culture the parameterless ToString is used; otherwise the constant
            ' is formatted with the UI culture, since the bounds are stored as text.
            sOrig = (-1.7798941929329858E+308).ToString
        Else
            sOrig = (-1.7798941929329858E+308).ToString(System.Globalization.CultureInfo.CurrentUICulture)
        End If

        ' The same constant, negative for the minimum and positive for the maximum, bounds both
        ' scaled fields whatever the data type.
        txtScaledHigh.MinValue = sOrig
        txtScaledLow.MinValue = sOrig

        If System.Globalization.CultureInfo.CurrentUICulture.IsNeutralCulture Then
            sOrig = (1.7798941929329858E+308).ToString
        Else
            sOrig = (1.7798941929329858E+308).ToString(System.Globalization.CultureInfo.CurrentUICulture)
        End If

        txtScaledHigh.MaxValue = sOrig
        txtScaledLow.MaxValue = sOrig

        ' A new variable starts from the cancella defaults. Then the output-register area is
        ' selected by value, which overrides the index set in cancella.
        If mNuova Then
            cancella()
            cmbTipo.SelectedValue = CInt(ProtocolArea.OutputRegister)
        Else
            ' An existing variable is loaded into the controls, which ends with modifica(False).
            toFrm()

        End If

        txtNome.Select()

    End Sub

    ''' <summary>
    ''' The previous data-type id is kept so the same type can be selected again in the new area. If
    ''' the new area lacks it, SelectedValue stays Nothing and the first type is taken.
    ''' </summary>
    Private Sub cmbTipo_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbTipo.SelectedIndexChanged

        ' CInt of Nothing gives 0, so the first call, before any selection, asks for id 0.
        Dim id As Integer = CInt(cmbTipoDati.SelectedValue)

        ' Clearing the bound table drops the current selection, which is why the id is read before
        ' this.
        mTabellaTipoDati.Clear()
        mArea = CInt(cmbTipo.SelectedValue)

        For Each ts As Risorse.DefinitionDS.TipoDatiRow In mLandadorApplication.Config.TipoDatiFindByIDTipoPLCIDTipoArea(0, mArea)
            If mTabellaTipoDati.FindByID(ts.IDTipoDati) Is Nothing Then
                mTabellaTipoDati.AddID_NomeRow(ts.IDTipoDati, ts.ElencoTipoDatiRow.Nome)
            End If
        Next

        cmbTipoDati.SelectedValue = id

        If cmbTipoDati.SelectedValue Is Nothing Then
            ' Needs at least one data type for the area.
            cmbTipoDati.SelectedIndex = 0
        End If

        ' Called directly so limits and layout are refreshed even when the data-type selection did
        ' not change.
        cmbTipoDati_SelectedIndexChanged(Nothing, Nothing)

    End Sub

    ''' <summary>
    ''' Looks up the row for data type, area and PLC type 0. Its address limits are 1-based; in
    ''' base-zero mode both move down by one, so limits 1 and 100 become 0 and 99.
    ''' </summary>
    Private Sub cmbTipoDati_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbTipoDati.SelectedIndexChanged

        Dim vMin, vMax As Integer
        Dim baseMsg As String

        If Not cmbTipoDati.SelectedValue Is Nothing Then

            mTipoDato = mLandadorApplication.Config.Definition.TipoDati.FindByIDTipoDatiIDAreaIDTipoPLC(CInt(cmbTipoDati.SelectedValue), mArea, 0)
            vMin = mTipoDato.MinAddress
            vMax = mTipoDato.MaxAddress
            baseMsg = Risorse.TestiCommon.Base.FormatWith(1)

            If mIsBaseZero Then
                vMin -= 1
                vMax -= 1
                baseMsg = Risorse.TestiCommon.Base.FormatWith(0)
            End If
            txtIndirizzo.Minimum = New Decimal(vMin)
            txtIndirizzo.Maximum = New Decimal(vMax)

            ' Sezione Indirizzi in Codice HEX/DEC
            If mLandadorApplication.Progetto.OpzioniProgetto.AddressHexFormat Then
                ' X4 pads to at least four hex digits: 0 shows as 0000 and 255 as 00FF.
                TT.SetToolTip(txtIndirizzo, ValAmmessi & vMin.ToString("X4") & "-" & vMax.ToString("X4") & " - " & baseMsg)
            Else
                TT.SetToolTip(txtIndirizzo, ValAmmessi & CStr(vMin) & "-" & CStr(vMax) & " - " & baseMsg)
            End If
            ' Needs mTipoDato, set above.
            checkBit()

            lblDataType.Text = cmbTipoDati.Text
            setScaledProperty(CType(CInt(cmbTipoDati.SelectedValue), ProtocolDataType))
            ' This marks the form as modified; toFrm clears the flag again at its end.
            modifica(True)
        End If

    End Sub

    ''' <summary>
    ''' Resets the layout to the byte-offset case, then switches to one of three layouts: bit types
    ''' show the bit combo, strings show the length box, and all others show the byte-offset
    ''' checkbox.
    ''' </summary>
    Private Sub checkBit()

        ' imposta lblBit.Visible e cmbBit.Visible se il tipo dati corrisponde ad un Bit (include Array)
        cmbBit.Visible = False
        lblBit.Visible = False

        lblByteOffset.Text = "Byte offset"
        chkByteOffset.Visible = True
        lblByteOffset.Visible = True
        txtLength.Visible = False

        'Bit
        If mTipoDato.Bit Then
            ' Resets the bit to index 0, which is why toFrm sets the bit only after the data type.
            cmbBit.SelectedIndex = 0
            chkByteOffset.Checked = False
            cmbBit.Visible = True
            lblBit.Visible = True
            chkByteOffset.Visible = False
            lblByteOffset.Visible = False

        Else
            ' Index -1 is what getNewClass stores as Bit for non-bit types.
            cmbBit.SelectedIndex = -1

            'Stringa
            If mTipoDato.IDTipoDati = ProtocolDataType.TYPE_STRING Then
                lblByteOffset.Visible = True
                lblByteOffset.Text = Risorse.TestiCommon.Lunghezza
                txtLength.Visible = True
                chkByteOffset.Visible = False
            End If

        End If

    End Sub

    ''' <summary>
    ''' Remembers the last data control left so doScroll can give focus back to it.
    ''' </summary>
    Private Sub ctl_Leave(ByVal sender As Object, ByVal e As EventArgs) Handles txtNome.Leave, txtDescrizione.Leave, cmbTipo.Leave, _
    cmbTipoDati.Leave, cmbBit.Leave, txtIndirizzo.Leave, txtRefreshTime.Leave, chkAttivo.Leave, txtScaledHigh.Leave, _
    txtScaledLow.Leave, txtRowHigh.Leave, txtRowLow.Leave, chkScalingEnabled.Leave

        mControlloPrec = CType(sender, Control)

    End Sub

    Private Sub textbox_Enter(ByVal sender As Object, ByVal e As System.EventArgs) _
                                Handles txtNome.Enter, txtDescrizione.Enter

        selectText(sender)
    End Sub

    Private Sub frm_Closing(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing

        mLeft = Me.Left
        mTop = Me.Top

    End Sub

    ''' <summary>
    ''' Every sender here is a RegExTextBox2, txtNome included. The error icon is set or cleared
    ''' from the box's own validation, then validity is recomputed.
    ''' </summary>
    Private Sub eventiValidating(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
        txtScaledLow.TextChanged, txtScaledHigh.TextChanged, txtRowHigh.TextChanged, txtRowLow.TextChanged, txtNome.TextChanged

        Dim c As RegExTextBox2

        c = CType(sender, RegExTextBox2)
        If c.IsValid Then
            mEP.SetError(c, String.Empty)
        Else
            mEP.SetError(c, c.GetErrorMessage)
        End If

        modifica(True)

    End Sub


#End Region

#Region "Routines"

    ''' <summary>
    ''' Defaults for a new variable. The first address is 0 or 1 to match the base mode, so it falls
    ''' inside the limits set by the data-type handler.
    ''' </summary>
    Private Sub cancella()

        txtNome.Text = String.Empty
        txtDescrizione.Text = String.Empty
        If mIsBaseZero Then
            txtIndirizzo.Value = Decimal.Zero
        Else
            txtIndirizzo.Value = Decimal.One
        End If

        ' Setting the area index runs the area handler, rebuilding the data-type list before the
        ' next line picks its second entry, so that list needs at least two items.
        cmbTipo.SelectedIndex = 3
        cmbTipoDati.SelectedIndex = 1
        cmbBit.SelectedIndex = 0
        txtRefreshTime.Value = 1000
        chkAttivo.Checked = True
        chkByteOffset.Checked = False
        txtLength.SetValue(24)

        chkScalingEnabled.Checked = False
        txtRowHigh.Text = CStr(1000)
        txtRowLow.Text = CStr(0)
        txtScaledHigh.Text = CStr(1000)
        txtScaledLow.Text = CStr(0)

    End Sub

    ''' <summary>
    ''' Changes the existing object in place and copies only the fields still enabled while the
    ''' driver runs.
    ''' </summary>
    Private Sub applicaDriverAvviato()

        Dim v As Driver.Variabile

        v = mVariabile
        v.RefreshTime = Decimal.ToInt32(txtRefreshTime.Value)
        v.Attivo = chkAttivo.Checked
        v.Description = txtDescrizione.Text
    End Sub


    ''' <summary>
    ''' Always builds a new object instead of editing mVariabile, so applica can swap it in and
    ''' repoint mappings from the old instance.
    ''' </summary>
    Private Function getNewClass() As Driver.Variabile

        Dim v As New Driver.Variabile
        Dim s As Driver.Scaling

        With v
            .Name = txtNome.Text
            .Tipo = CInt(cmbTipo.SelectedValue)
            'Se non ci deve essere l'offset l'indirizzo è quello immesso
            'se c'è l'offset, l'indirizzo è quello -1. Comunque nel file vale sempre 0-based
            If mIsBaseZero Then
                .IndirizzoBase0 = txtIndirizzo.IntegerValue()
            Else
                .Indirizzo = txtIndirizzo.IntegerValue()
            End If
            ' Combo index, 0 to 15 for bit types and -1 otherwise (see checkBit).
            .Bit = cmbBit.SelectedIndex
            ' The checkbox becomes 1 or 0.
            .ByteOffset = If(chkByteOffset.Checked, 1, 0)
            .TipoDati = CInt(cmbTipoDati.SelectedValue)

            .Length = txtLength.IntegerValue()
            .RefreshTime = txtRefreshTime.IntegerValue()
            .SoloInScrittura = chkSoloInScrittura.Checked
            .Attivo = chkAttivo.Checked
            ' A new object always starts unsubscribed.
            .Subscribed = False
            .Description = txtDescrizione.Text

        End With

        'Si creano le informazioni di scalatura 
        s = v.Scaling
        ' The four bounds are parsed only when scaling is enabled; otherwise they are left as the
        ' new object provides them.
        s.Enabled = chkScalingEnabled.Checked
        If s.Enabled Then
            s.RowHigh = Double.Parse(txtRowHigh.Text)
            s.RowLow = Double.Parse(txtRowLow.Text)
            s.ScaledHigh = Double.Parse(txtScaledHigh.Text)
            s.ScaledLow = Double.Parse(txtScaledLow.Text)
        End If

        getNewClass = v

    End Function

#End Region

#Region "ToFrm, modifica controlli"

    ''' <summary>
    ''' Order matters: the area first (rebuilds the data types), then the data type (runs checkBit,
    ''' which resets the bit), then the bit.
    ''' </summary>
    Private Sub toFrm()
        Dim v As Driver.Variabile
        Dim s As Driver.Scaling

        v = mVariabile

        txtNome.Text = v.Name
        cmbTipo.SelectedValue = v.Tipo

        'Se non ci deve essere l'offset l'indirizzo è quello immesso
        'se c'è l'offset, l'indirizzo è quello -1. Comunque nel file vale sempre 0-based
        If mIsBaseZero Then
            SetValue(txtIndirizzo, v.IndirizzoBase0)
        Else
            SetValue(txtIndirizzo, v.Indirizzo)

        End If
        ' The data type first: a change of it runs checkBit, which resets the bit.
        cmbTipoDati.SelectedValue = v.TipoDati
        cmbBit.SelectedIndex = v.Bit
        SetValue(txtRefreshTime, v.RefreshTime)
        chkAttivo.Checked = v.Attivo
        chkSoloInScrittura.Checked = v.SoloInScrittura
        txtDescrizione.Text = v.Description
        ' Any positive stored offset shows as checked.
        chkByteOffset.Checked = v.ByteOffset > 0 ' la lettura da vecchi file

        SetValue(txtLength, v.Length)

        ' Sezione SCALING

        s = mVariabile.Scaling
        chkScalingEnabled.Checked = s.Enabled

        txtRowHigh.Text = s.RowHigh.ToString
        txtRowLow.Text = s.RowLow.ToString
        txtScaledHigh.Text = s.ScaledHigh.ToString
        txtScaledLow.Text = s.ScaledLow.ToString

        ' The control assignments above raise change events that call modifica(True), so the flag
        ' is cleared last.
        modifica(False)
        mLandadorApplication.FormMain.GridSelection(elementIndex + 1)

    End Sub

    ''' <summary>
    ''' Every other edit only marks the form as modified and rechecks validity.
    ''' </summary>
    Private Sub controlChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtDescrizione.TextChanged, chkAttivo.CheckedChanged, _
        chkScalingEnabled.CheckedChanged, txtRefreshTime.ValueChanged, _
        cmbBit.SelectedIndexChanged, txtIndirizzo.TextChanged, chkByteOffset.CheckedChanged, chkSoloInScrittura.CheckedChanged, _
        txtLength.ValueChanged

        modifica(True)

    End Sub

    ''' <summary>
    ''' Valid means a valid name and, when scaling is on, four valid scaling fields. The name must
    ''' also be unused in the device unless it is the variable's own unchanged name, so renaming A
    ''' to an existing B fails while keeping A passes.
    ''' </summary>
    Private Sub modifica(ByVal modificato As Boolean)

        If mInitOK Then

            mModificato = modificato
            mIsOK = txtNome.IsValid AndAlso (Not chkScalingEnabled.Checked OrElse _
                                            (txtScaledHigh.IsValid AndAlso txtScaledLow.IsValid AndAlso _
                                             txtRowHigh.IsValid AndAlso txtRowLow.IsValid) _
                                            )

            If mNuova Then
                mIsOK = mIsOK AndAlso Not mDispositivo.IsPresent(txtNome.Text)

            Else
                If txtNome.Text <> mVariabile.Name Then
                    mIsOK = mIsOK AndAlso Not mDispositivo.IsPresent(txtNome.Text)
                End If

            End If


            NavigationBar.UpdateNavButtons(elementIndex, elementsCount, mIsOK, modificato)
            ' Duplicate is offered only for a saved, valid, unchanged existing variable while the
            ' driver is stopped.
            btnDuplica.Enabled = mIsOK AndAlso Not modificato AndAlso Not mLandadorApplication.DriverAvviato AndAlso Not mNuova

        End If

    End Sub


    ''' <summary>
    ''' Compares exact types, so other TextBox subclasses are skipped.
    ''' </summary>
    Private Sub selectText(ByVal c As Object)

        If Not c Is Nothing Then
            If (c.GetType Is GetType(TextBox)) OrElse c.GetType Is GetType(RegExTextBox2) Then
                CType(c, TextBox).SelectAll()
            End If
        End If

    End Sub


#End Region


#Region "Eventi menu contestuale"

    ''' <summary>
    ''' The copy goes right after the source: a bit type moves to the next bit, wrapping from 15 to
    ''' bit 0 of the next address (10/15 gives 11/0, 10/3 gives 10/4); any other type moves by its
    ''' element count.
    ''' </summary>
    Private Sub btnDuplica_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDuplica.Click

        Dim v As Driver.Variabile

        v = mVariabile.DeepClone
        v.Name = mDispositivo.GetUniqueVarName(v.Name)

        If v.IsBit Then

            If v.Bit = 15 Then
                v.Bit = 0
                v.Indirizzo += 1
            Else
                v.Bit += 1
            End If

        Else
            v.Indirizzo += v.NumeroElementi()

        End If

        ' Appended at the end and made current before doScroll, which then loads it into the form;
        ' nothing is applied first because Duplicate requires no pending changes.
        mDispositivo.Variabili.Add(v)
        mVariabile = v
        modMain.LandadorApplication.FormMain.AggiornaGrids()

        'Dovendo accodare il num di variabili coincide con l ultimo indice
        doScroll(mDispositivo.Variabili.Count - 1)

        txtNome.Focus()

        mLandadorApplication.Modificato = True
    End Sub
#End Region


#Region "Proprietà"

    ''' <summary>
    ''' After applying a new variable this is the object added to the device; it stays Nothing if a
    ''' new variable was never applied.
    ''' </summary>
    Public ReadOnly Property Variabile() As Driver.Variabile
        Get
            Return mVariabile
        End Get
    End Property

#End Region

#Region "ScalingProperty"

    ''' <summary>
    ''' BCD and boolean cannot be scaled, so scaling is unchecked and locked. For other types the
    ''' raw-value bounds follow the type's range and are then copied to the low raw field; a type
    ''' not listed keeps the previous bounds.
    ''' </summary>
    Private Sub setScaledProperty(ByVal dt As ProtocolDataType)

        If dt = Driver.ProtocolDataType.TYPE_BCD OrElse dt = ProtocolDataType.TYPE_BOOLEAN Then
            ' non permettere la scalatura per BOOL e BCD
            chkScalingEnabled.Checked = False
            chkScalingEnabled.Enabled = False
            txtRowHigh.Enabled = False
            txtRowLow.Enabled = False
            txtScaledHigh.Enabled = False
            txtScaledLow.Enabled = False

        Else

            chkScalingEnabled.Enabled = True
            txtRowHigh.Enabled = True
            txtRowLow.Enabled = True
            txtScaledHigh.Enabled = True
            txtScaledLow.Enabled = True

            Dim rtb As RegExTextBox2 = txtRowHigh
            If dt = Driver.ProtocolDataType.TYPE_INT Then
                'Intero - 16bit con segno
                rtb.MinValue = Short.MinValue.ToString
                rtb.MaxValue = Short.MaxValue.ToString
            ElseIf dt = Driver.ProtocolDataType.TYPE_UINT Then
                'Intero - 16bit senza segno
                rtb.MinValue = UInt16.MinValue.ToString
                rtb.MaxValue = UInt16.MaxValue.ToString
            ElseIf dt = Driver.ProtocolDataType.TYPE_LONG Then
                'Long - 32bit con segno
                rtb.MinValue = Int32.MinValue.ToString
                rtb.MaxValue = Int32.MaxValue.ToString
            ElseIf dt = Driver.ProtocolDataType.TYPE_ULONG Then
                'Long - 32bit senza segno
                rtb.MinValue = UInt32.MinValue.ToString
                rtb.MaxValue = UInt32.MaxValue.ToString
            ElseIf dt = Driver.ProtocolDataType.TYPE_ULONG64 Then
                'Long - 64bit senza segno
                rtb.MinValue = UInt64.MinValue.ToString
                rtb.MaxValue = UInt64.MaxValue.ToString
            ElseIf dt = Driver.ProtocolDataType.TYPE_LONG64 Then
                'Long - 64bit con segno
                rtb.MinValue = Int64.MinValue.ToString
                rtb.MaxValue = Int64.MaxValue.ToString
            ElseIf dt = Driver.ProtocolDataType.TYPE_REAL Then
                'Reale - 32bit
                rtb.MinValue = Single.MinValue.ToString
                rtb.MaxValue = Single.MaxValue.ToString
            ElseIf dt = Driver.ProtocolDataType.TYPE_SMESUREMENT Then
                'Misura con segno
                rtb.MinValue = Single.MinValue.ToString
                rtb.MaxValue = Single.MaxValue.ToString
            ElseIf dt = Driver.ProtocolDataType.TYPE_UMESUREMENT Then
                'Misura senza segno
                rtb.MinValue = "0"
                rtb.MaxValue = Single.MaxValue.ToString
            ElseIf dt = Driver.ProtocolDataType.TYPE_DOUBLE Then
                'Reale - 64bit
                rtb.MinValue = Double.MinValue.ToString
                rtb.MaxValue = Double.MaxValue.ToString
            End If

            txtRowLow.MinValue = rtb.MinValue
            txtRowLow.MaxValue = rtb.MaxValue

        End If

    End Sub

#End Region

#Region "Scroll"

    Private ReadOnly Property elementsCount() As Integer
        Get
            Return mDispositivo.Variabili.Count
        End Get
    End Property

    ''' <summary>
    ''' -1 while a new variable has not yet been added to the list.
    ''' </summary>
    Private ReadOnly Property elementIndex() As Integer
        Get
            Return mDispositivo.Variabili.IndexOf(mVariabile)
        End Get
    End Property

    ''' <summary>
    ''' Page Down and Page Up move one variable only while the form is valid, staying within the
    ''' list.
    ''' </summary>
    Private Sub frm_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Dim i As Integer


        If mIsOK Then
            If e.KeyCode = Keys.PageDown Then
                i = elementIndex
                If i < (elementsCount - 1) Then
                    doScroll(i + 1)
                End If
            ElseIf e.KeyCode = Keys.PageUp Then
                i = elementIndex
                If i > 0 Then
                    doScroll(i - 1)

                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Pending valid changes are applied before switching; while the form is invalid the current
    ''' variable stays loaded.
    ''' </summary>
    Private Sub doScroll(ByVal index As Integer)
        If mIsOK Then
            If mModificato Then applica()
            mVariabile = mDispositivo.Variabili(index)
            toFrm()
        End If

        ' Sezione Selezione bottone Ok a Schermo
        If Me.ActiveControl.GetType Is GetType(Button) Then
            ' When a button holds focus after scrolling, focus returns to the last data control
            ' left.
            If Not mControlloPrec Is Nothing Then Me.ActiveControl = mControlloPrec
        Else
            ' giro per settare a schermo il focus per il controllo attivo
            Dim ControlloAttivo As Control

            ControlloAttivo = Me.ActiveControl
            Me.ActiveControl = Nothing
            Me.ActiveControl = ControlloAttivo

        End If

        ' fine sezione
    End Sub

    ''' <summary>
    ''' Next and Previous are relative to the current variable's index in the device list.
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
