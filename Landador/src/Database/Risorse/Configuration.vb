' Loads three typed DataSets from XML text held in resources and gives the rest of the database
' code access to them and to several of their tables. Load must run before any table is read,
' because the DataSets start empty. Shared helpers look up a name by ID, or an ID by name, in any
' table with the ID in its first column and the name in its second. Instance helpers turn protocol
' error codes into text and filter data-type rows by PLC type and area.
Imports System.IO

Namespace Database.Risorse
Public Class Configuration

#Region "Data Variables"
    Private mConstants As New ConstDS
    Private mConstantsLoc As New ConstLocDS
    Private mDefinition As New DefinitionDS
#End Region

#Region "Load"
    Public Sub Load()
        Dim StringReader As StringReader

        StringReader = New StringReader(Res.Constant)
        ' Each DataSet is cleared before reading, so calling Load again replaces the rows instead
        ' of adding duplicates, and each reader is closed once its DataSet is filled.
        mConstants.Clear()
        mConstants.ReadXml(StringReader)
        StringReader.Close()

        StringReader = New StringReader(Res.ConstantLoc)
        mConstantsLoc.Clear()
        mConstantsLoc.ReadXml(StringReader)
        StringReader.Close()

        StringReader = New StringReader(Res.Definition)
        mDefinition.Clear()
        mDefinition.ReadXml(StringReader)
        StringReader.Close()
    End Sub
#End Region


#Region "DataSet"
    Friend ReadOnly Property Constants() As ConstDS
        Get
            Return mConstants
        End Get
    End Property

    Friend ReadOnly Property ConstantsLoc() As ConstLocDS
        Get
            Return mConstantsLoc
        End Get
    End Property

    Public ReadOnly Property Definition() As DefinitionDS
        Get
            Return mDefinition
        End Get
    End Property
#End Region

#Region "Constant data tables"
    Friend ReadOnly Property Parity() As ConstLocDS.ParityDataTable
        Get
            Return mConstantsLoc.Parity
        End Get
    End Property
    Friend ReadOnly Property Views() As ConstLocDS.ViewsDataTable
        Get
            Return mConstantsLoc.Views
        End Get
    End Property
    Friend ReadOnly Property TipoConnessione() As ConstLocDS.TipoConnessioneDataTable
        Get
            Return mConstantsLoc.TipoConnessione
        End Get
    End Property
    Friend ReadOnly Property Intervals() As ConstLocDS.IntervalsDataTable
        Get
            Return mConstantsLoc.Intervals
        End Get
    End Property
    Friend ReadOnly Property SimulationType() As ConstLocDS.SimulationTypeDataTable
        Get
            Return mConstantsLoc.SimulationType
        End Get
    End Property

    Friend ReadOnly Property Baudrate() As ConstDS.BaudrateDataTable
        Get
            Return mConstants.Baudrate
        End Get
    End Property


    Friend ReadOnly Property DateTimeFormats() As ConstDS.DateTimeFormatsDataTable
        Get
            Return mConstants.DateTimeFormats
        End Get
    End Property
    Friend ReadOnly Property VarDataType() As ConstDS.VarDataTypeDataTable
        Get
            Return mConstants.VarDataType
        End Get
    End Property

#End Region

#Region "FindByIDValue DataTable's"
    Public Shared Function GetNomeFromID(ByVal dt As DataTable, ByVal ID As Integer) As String
        Dim RowA() As DataRow
        Dim ColName As String
        ' Only column positions matter here: column 0 is taken as the ID and column 1 as the name.
        ' For a first column called Code and ID 3, the filter is Code=3, and the result is the
        ' first matching row's name, or an empty string when no row matches.
        ColName = dt.Columns(0).ColumnName
        RowA = dt.Select(ColName & "=" & CStr(ID))

        If RowA.Length = 0 Then
            Return String.Empty
        Else : Return RowA(0).Item(1).ToString
        End If
    End Function

    Public Shared Function GetIDFromNome(ByVal dt As DataTable, ByVal name As String) As Integer
        Dim RowA() As DataRow
        Dim ColName As String
        ColName = dt.Columns(1).ColumnName
        ' Single quotes in the name are doubled so the filter literal stays intact, so O'Neil
        ' becomes 'O''Neil'. The first match's column 0 value is returned as an Integer, or -1
        ' when no row has that name.
        RowA = dt.Select(ColName & "='" & Replace(name, "'", "''") & "'")

        If RowA.Length = 0 Then
            Return -1
        Else : Return CInt(RowA(0).Item(0))
        End If
    End Function
#End Region

#Region "Definition table functions"

#Region "Function GetErrorCode"
    Public Function GetErrorCode(ByVal protocol As Integer, ByVal i As Integer, ByVal j As Integer) As String
        Dim mainRow As DefinitionDS.MainCodesRow
        ' The generated Find methods take their key values in the order their names list them, so
        ' the main code comes first in this lookup and the protocol comes first in the sub-code
        ' lookup below.
        mainRow = mDefinition.MainCodes.FindByMainCodeProtocol(i, protocol)
        If mainRow Is Nothing Then
            Return "Undefined error"
        Else
            Dim subRow As DefinitionDS.SubCodesRow
            subRow = mDefinition.SubCodes.FindByProtocolMainCodeSubCode(protocol, i, j)
            ' A missing sub-code falls back to the main text alone. When both are found, the
            ' result is the main text, a dash, then the sub text.
            If subRow Is Nothing Then
                Return mainRow.Errors
            Else
                Return mainRow.Errors & " - " & subRow.Errors
            End If
        End If
    End Function
#End Region


#End Region

#Region "TipoDati funcions"
    Friend Function TipoDatiFindByIDTipoPLC(ByVal tipoPLC As Integer) As DefinitionDS.TipoDatiRow()
        ' Both columns are integers, so the numbers go into the filter expression without quoting.
        Return mDefinition.TipoDati.Select("IDTipoPLC=" & tipoPLC)
    End Function
    Friend Function TipoDatiFindByIDTipoPLCIDTipoArea(ByVal tipoPLC As Integer, ByVal area As Integer) As DefinitionDS.TipoDatiRow()
        Return mDefinition.TipoDati.Select("IDTipoPLC=" & tipoPLC & " AND IDArea=" & area)
    End Function
#End Region


End Class
End Namespace
