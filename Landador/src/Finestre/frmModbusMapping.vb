' Lets the user map the project's driver variables onto a Modbus slave memory area by dragging
' them onto the ModbusSlave control, and saves and restores the window layout. On load the form
' takes its colours from its owner and fills the slave and connection trees from the project. A
' drop runs dragDropVar in two passes: it counts how many addresses the dropped list will take,
' clears that span with EliminaVariabili, then creates one Modbus variable per driver variable at
' consecutive addresses. Each pair is stored both in the project's Mappings and in DictionaryVars,
' keyed by the Modbus variable, before the grid is refreshed and the application marked as
' modified.
Option Strict On
Option Explicit On
Namespace Finestre
Friend Class frmModbusMapping
    Inherits System.Windows.Forms.Form
    Private mInitOK As Boolean
    ''' <summary>
    ''' Project taken from the application at construction; dragDropVar adds its mappings and
    ''' dictionary entries to this object.
    ''' </summary>
    Private mProject As Driver.Project
    Private mLandadorApplication As Landador.LandadorApplication
    Private mModificato As Boolean
    Private mIsOK As Boolean

    Public Sub New(ByVal ma As Landador.LandadorApplication)
        InitializeComponent()

        mLandadorApplication = ma
        mProject = ma.Progetto
        mInitOK = True
    End Sub

    ''' <summary>
    ''' Get builds a new snapshot of bounds, window state, splitter positions and right grid column
    ''' widths on every call; Set applies a stored snapshot and ignores Nothing.
    ''' </summary>
    Public Property Setting() As Landador.Mapping.MappingSetting
        Get
            Dim x As Mapping.MappingSetting
            x = New Landador.Mapping.MappingSetting
            x.Left = Left
            x.Top = Top
            x.Width = Width
            x.Height = Height
            x.State = WindowState
            x.SplitPosition = VSplitter.SplitPosition
            x.LeftSplitPosition = ModbusSlave.SplitPosizion
            x.RightSplitPosition = ctlModnet.SplitPosizion
            x.RightGrdColumnsWidth.Clear()
            x.RightGrdColumnsWidth.AddRange(ctlModnet.GrdColumnsWidth)
            Return x
        End Get
        Set(ByVal value As Landador.Mapping.MappingSetting)
            If value Is Nothing = False Then
                With value
                    SetBounds(.Left, .Top, .Width, .Height)
                    ' A stored Minimized state is changed to Normal on the passed object itself,
                    ' so the form never reopens minimized.
                    If .State = FormWindowState.Minimized Then .State = FormWindowState.Normal
                    WindowState = .State
                    VSplitter.SplitPosition = .SplitPosition
                    ' Split positions of zero or less are skipped and the controls keep their
                    ' current positions.
                    If .LeftSplitPosition > 0 Then ModbusSlave.SplitPosizion = .LeftSplitPosition
                    If .RightSplitPosition > 0 Then ctlModnet.SplitPosizion = .RightSplitPosition
                    ctlModnet.GrdColumnsWidth = .RightGrdColumnsWidth
                End With
            End If
        End Set
    End Property

    Private Sub rendering()
        ' Reads Owner, so the form must be shown with an owner; an owner with the default Control
        ' colour leaves the form's own colours untouched.
        If Owner.BackColor = SystemColors.Control Then Exit Sub

        Dim baseColor, col15, col30 As System.Drawing.Color
        baseColor = Owner.BackColor
        col15 = Landador.Controlli.Drawing.Colors.DarkColor(baseColor, 15)
        col30 = Landador.Controlli.Drawing.Colors.DarkColor(baseColor, 30)

        VSplitter.BackColor = col30
        lblPnlDX.BackColor = col15
        lblPnlSX.BackColor = col15
        BackColor = baseColor
    End Sub

    Private Sub form_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Icon = AssemblyVersion.Icon
        rendering()
        ' rendering runs before the trees are filled; the slave tree receives the slaves,
        ' DictionaryVars and Mappings, the Modbus tree only the connections.
        ModbusSlave.UpdateTV(mProject.Slaves, mProject.DictionaryVars, mProject.Mappings)
        ctlModnet.UpdateTV(mProject.Connessioni)
    End Sub

    Private Sub ModbusSlave_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles ModbusSlave.DragDrop
        Dim dati As Object
        ' Only drag data stored as a List(Of Variabile) is used; any other format gives Nothing
        ' and the drop is ignored.
        dati = e.Data.GetData(GetType(System.Collections.Generic.List(Of Landador.Driver.Variabile)))

        If dati Is Nothing = False Then
            dragDropVar(CType(dati, System.Collections.Generic.List(Of Landador.Driver.Variabile)))
        End If
    End Sub

    Private Sub ModbusSlave_Changed(ByVal sender As Object, ByVal e As System.EventArgs) Handles ModbusSlave.TextChanged
        mLandadorApplication.Modificato = True
    End Sub

    Private Sub dragDropVar(ByVal variabili As Generic.List(Of Driver.Variabile))
        Dim DriverVariable As Driver.Variabile
        Dim ModbusVariable As Modbus.Variable
        Dim startIndex As UShort
        Dim startBitIndex As Integer
        Dim registroBitAperto As Boolean

        ' When no starting row is reported, the drop is abandoned before anything is deleted or
        ' added.
        If ModbusSlave.GetStartingRow(startIndex, startBitIndex) = False Then Exit Sub

        'primo passaggio calcolo i nuovi elementi
        Dim newNumeroElementi As Integer
        Dim newOffset As Integer = 0

        ' Stays True only when, in a register area, every dropped variable is boolean; outside
        ' register areas it is never cleared.
        Dim AreaFilled As Boolean = True

        ' In a register area booleans share registers at 16 bits each. Example: startBitIndex 0, a
        ' boolean and then a variable with NumeroElementi 2 gives offset 1, then 2 elements plus 1
        ' for the open boolean register, so 3 registers.
        If (ModbusSlave.MemoryArea.IsRegisterArea) Then
            newOffset = startBitIndex
            For Each DriverVariable In variabili
                If (DriverVariable.TipoDati = Driver.ProtocolDataType.TYPE_BOOLEAN) Then
                    newOffset = newOffset + 1
                    ' A register is counted once its 16th bit is taken, or when a non-boolean
                    ' follows booleans in it.
                    If (newOffset = 16) Then
                        newOffset = 0
                        newNumeroElementi = newNumeroElementi + 1
                    End If
                Else
                    AreaFilled = False
                    newNumeroElementi = newNumeroElementi + DriverVariable.NumeroElementi
                    If newOffset > 0 Then newNumeroElementi = newNumeroElementi + 1
                    newOffset = 0
                End If
            Next
        Else
            For Each DriverVariable In variabili
                newNumeroElementi = newNumeroElementi + DriverVariable.NumeroElementi
            Next
        End If

        ' Receives the start address and the element count worked out above, before any new
        ' variable is added.
        ModbusSlave.EliminaVariabili(AreaFilled, startIndex, newNumeroElementi)

        registroBitAperto = False

        For Each DriverVariable In variabili
            ' registroBitAperto is True while the last variable was a boolean in a part-filled register.
            If registroBitAperto = True Then
                If Not DriverVariable.TipoDati = Driver.ProtocolDataType.TYPE_BOOLEAN Then
                    '  se il tipo dati della variabile trascinata
                    '  non è Boolean e la variabile precedente lo era
                    '  allora azzero il registro
                    ' quindi se c'è spazio sul registro lo lo incremento
                    ' altrimenti passo al prossimo registro modbus
                    startBitIndex = 0
                    startIndex = startIndex + 1US
                    registroBitAperto = False
                End If
            End If

            'creo una nuova variabile modbus
            ModbusVariable = New Landador.Modbus.Variable()
            With ModbusVariable
                ' GetVarName is called again for each variable, and each variable is added to the
                ' area before the next call, so names in one drop do not repeat.
                .Name = GetVarName(ModbusSlave.MemoryArea)
                .AddressBase1 = startIndex
                .DataType = convertDataType(DriverVariable.Datatype)
                .Length = DriverVariable.Length

                ' Example: startBitIndex 14 with three booleans puts them at bits 14 and 15 of
                ' startIndex, then bit 0 of startIndex+1.
                If ModbusSlave.MemoryArea.IsRegisterArea AndAlso _
                    DriverVariable.TipoDati = Driver.ProtocolDataType.TYPE_BOOLEAN Then

                    .Bit = startBitIndex
                    startBitIndex = startBitIndex + 1
                    If startBitIndex = 16 Then
                        startBitIndex = 0
                        startIndex = startIndex + 1US
                        registroBitAperto = False
                    Else
                        'se sono qui ho scritto una variabile boolean nell'indirizzo startindex
                        registroBitAperto = True
                    End If
                Else
                    ' Non-boolean variables, and every variable outside register areas, get Bit -1
                    ' and advance the address by their NumeroElementi.
                    .Bit = -1
                    startBitIndex = 0
                    startIndex = CType(startIndex + DriverVariable.NumeroElementi, UShort)
                End If
            End With

            ModbusSlave.MemoryArea.Variables.Add(ModbusVariable)

            Dim m As Landador.Mapping.Mapping
            ' Each driver variable and its new Modbus variable are paired in one Mapping, which
            ' goes both into the Mappings list and into DictionaryVars under the Modbus variable.
            m = New Landador.Mapping.Mapping(New Landador.Mapping.ModbusMap(DriverVariable), New Landador.Mapping.ModbusSlaveMap(ModbusVariable))
            mProject.Mappings.Add(m)

            mProject.DictionaryVars.Add(ModbusVariable, m)
        Next

        ModbusSlave.UpdateGrid()
        mLandadorApplication.Modificato = True
    End Sub

    Private Shared Function GetVarName(ByVal ma As Landador.Modbus.MemoryArea) As String
        ' The Static counter is shared by every form instance and is never reset, so numbering
        ' carries on across drops. Example: an area holding "0" and "1" with the counter at 0
        ' returns "2", and the counter stays at 2 until that name is taken.
        Static nextName As Integer = 0
        While ma.Variables.Contains(nextName.ToString())
            nextName += 1
        End While
        Return nextName.ToString
    End Function

    Private Function convertDataType(ByVal t As Driver.ProtocolDataType) As Landador.Modbus.ModbusSlaveDataType
        Dim dm As Modbus.ModbusSlaveDataType

        ' BCD maps to INT and both measurement types map to REAL; the other listed types keep the
        ' same name.
        Select Case t
            Case Driver.ProtocolDataType.TYPE_BOOLEAN
                dm = Modbus.ModbusSlaveDataType.TYPE_BOOLEAN
            Case Driver.ProtocolDataType.TYPE_BCD
                dm = Modbus.ModbusSlaveDataType.TYPE_INT
            Case Driver.ProtocolDataType.TYPE_DOUBLE
                dm = Modbus.ModbusSlaveDataType.TYPE_DOUBLE
            Case Driver.ProtocolDataType.TYPE_INT
                dm = Modbus.ModbusSlaveDataType.TYPE_INT
            Case Driver.ProtocolDataType.TYPE_LONG
                dm = Modbus.ModbusSlaveDataType.TYPE_LONG
            Case Driver.ProtocolDataType.TYPE_LONG64
                dm = Modbus.ModbusSlaveDataType.TYPE_LONG64
            Case Driver.ProtocolDataType.TYPE_REAL
                dm = Modbus.ModbusSlaveDataType.TYPE_REAL
            Case Driver.ProtocolDataType.TYPE_SMESUREMENT, Driver.ProtocolDataType.TYPE_UMESUREMENT
                dm = Modbus.ModbusSlaveDataType.TYPE_REAL
            Case Driver.ProtocolDataType.TYPE_UINT
                dm = Modbus.ModbusSlaveDataType.TYPE_UINT
            Case Driver.ProtocolDataType.TYPE_ULONG
                dm = Modbus.ModbusSlaveDataType.TYPE_ULONG
            Case Driver.ProtocolDataType.TYPE_ULONG64
                dm = Modbus.ModbusSlaveDataType.TYPE_ULONG64
            Case Driver.ProtocolDataType.TYPE_STRING
                dm = Modbus.ModbusSlaveDataType.TYPE_STRING
        End Select

        ' A type not listed above leaves dm unassigned, so the enum's zero value is returned.
        Return dm
    End Function

    Private Sub btnHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        mLandadorApplication.HTMLHelp.VisualizzaTopic(Tag.ToString, Nothing)
    End Sub

    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Close()
    End Sub

    Private Sub btnModbusSlave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnModbusSlave.Click
        ' Closes the form, the same as btnClose.
        Close()
    End Sub

    Private mEP As New ErrorProvider
End Class
End Namespace
