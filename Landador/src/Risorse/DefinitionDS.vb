Namespace Risorse
''' <summary>
''' Definizioni del protocollo: tipi di dato, aree di memoria, combinazioni ammesse tipo/area/PLC
''' con i codici funzione, e testi delle eccezioni.
''' </summary>
<Global.System.ComponentModel.DesignerCategoryAttribute("code")>
Partial Public Class DefinitionDS
    Inherits Global.System.Data.DataSet

    ''' <summary>
    ''' These are created with the dataset and exposed unchanged by the properties below. The
    ''' constructor wires them into Tables and Relations, so they must already exist, which the
    ''' field initializers ensure.
    ''' </summary>
    Private ReadOnly tableElencoTipoDati As New ElencoTipoDatiDataTable
    Private ReadOnly tableElencoArea As New ElencoAreaDataTable
    Private ReadOnly tableTipoDati As New TipoDatiDataTable
    Private ReadOnly tableMainCodes As New MainCodesDataTable
    Private ReadOnly tableSubCodes As New SubCodesDataTable

    Public Sub New()
        MyBase.New()
        Me.DataSetName = "DefinitionDS"
        Me.Namespace = "http://tempuri.org/DefinitionDS.xsd"
        ' The fixed en-US locale keeps string comparison and sorting in these tables independent
        ' of the user's culture.
        Me.Locale = New Global.System.Globalization.CultureInfo("en-US")
        ' The tables must join the dataset before the relations are added, since both ends of a
        ' relation have to belong to the same DataSet.
        Me.Tables.AddRange(New Global.System.Data.DataTable() {tableElencoTipoDati, tableElencoArea, tableTipoDati, tableMainCodes, tableSubCodes})
        ' Adding a relation by its two columns also creates a unique constraint on the parent ID
        ' and a foreign key on the child. So every IDTipoDati in TipoDati must exist in
        ' ElencoTipoDati once constraints are enforced; TipoDatiRow.ElencoTipoDatiRow looks the
        ' parent up by this name.
        Me.Relations.Add("ElencoTipoDati_TipoDati", tableElencoTipoDati.IDColumn, tableTipoDati.Columns("IDTipoDati"))
        ' This is the same link for areas: IDArea must match an ElencoArea ID, and ElencoAreaRow
        ' reads it through this relation name.
        Me.Relations.Add("ElencoArea_TipoDati", tableElencoArea.IDColumn, tableTipoDati.Columns("IDArea"))
    End Sub

    Public ReadOnly Property ElencoTipoDati() As ElencoTipoDatiDataTable
        Get
            Return tableElencoTipoDati
        End Get
    End Property

    Public ReadOnly Property ElencoArea() As ElencoAreaDataTable
        Get
            Return tableElencoArea
        End Get
    End Property

    Public ReadOnly Property TipoDati() As TipoDatiDataTable
        Get
            Return tableTipoDati
        End Get
    End Property

    Public ReadOnly Property MainCodes() As MainCodesDataTable
        Get
            Return tableMainCodes
        End Get
    End Property

    Public ReadOnly Property SubCodes() As SubCodesDataTable
        Get
            Return tableSubCodes
        End Get
    End Property

    ''' <summary>
    ''' Columns come as name/type pairs, so the number of arguments must be even; key says how many
    ''' of the leading columns form the primary key.
    ''' </summary>
    Private Shared Sub addColumns(ByVal table As Global.System.Data.DataTable, ByVal key As Integer, ByVal ParamArray columns() As Object)
        ' Step 2 walks the pairs; for TipoDati the 16 arguments give 8 columns, with i running 0,
        ' 2, … 14.
        For i As Integer = 0 To columns.Length - 1 Step 2
            table.Columns.Add(CStr(columns(i)), CType(columns(i + 1), Global.System.Type))
        Next
        ' Take(key) picks the first key columns in the order they were added. With TipoDati's key
        ' of 3 that is IDTipoDati, IDArea and IDTipoPLC, which is also the order Rows.Find must
        ' receive.
        table.PrimaryKey = table.Columns.Cast(Of Global.System.Data.DataColumn).Take(key).ToArray()
    End Sub

#Region "ElencoTipoDati / ElencoArea"
    ''' <summary>
    ''' Tipi di dato: ID = codice del tipo, NumElem = numero di registri a 16 bit occupati.
    ''' </summary>
    Public Class ElencoTipoDatiDataTable
        Inherits TabDS.ID_NomeDataTable

        Public Sub New()
            MyBase.New("ElencoTipoDati")
            ' NumElem is the only column this table adds to its ID/Nome base.
            Me.Columns.Add("NumElem", GetType(Integer))
        End Sub

        ''' <summary>
        ''' Shadows the base indexer to return the typed row; the cast holds because
        ''' NewRowFromBuilder builds every row of this table as an ElencoTipoDatiRow.
        ''' </summary>
        Default Public Shadows ReadOnly Property Item(ByVal index As Integer) As ElencoTipoDatiRow
            Get
                Return CType(Me.Rows(index), ElencoTipoDatiRow)
            End Get
        End Property

        ''' <summary>
        ''' Rows.Find returns Nothing for an unknown ID and throws if the table has no primary key.
        ''' This constructor sets none, so the key must come from the base table.
        ''' </summary>
        Public Shadows Function FindByID(ByVal ID As Integer) As ElencoTipoDatiRow
            Return CType(Me.Rows.Find(ID), ElencoTipoDatiRow)
        End Function

        ''' <summary>
        ''' GetRowType and NewRowFromBuilder make rows created by NewRow or by loading XML instances
        ''' of the typed row class; the other tables below override both in the same way.
        ''' </summary>
        Protected Overrides Function GetRowType() As Global.System.Type
            Return GetType(ElencoTipoDatiRow)
        End Function

        Protected Overrides Function NewRowFromBuilder(ByVal builder As Global.System.Data.DataRowBuilder) As Global.System.Data.DataRow
            Return New ElencoTipoDatiRow(builder)
        End Function
    End Class

    Public Class ElencoTipoDatiRow
        Inherits TabDS.ID_NomeRow

        Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
            MyBase.New(rb)
        End Sub

        Public ReadOnly Property NumElem() As Integer
            Get
                ' A DBNull NumElem makes this cast throw, so every data type row needs a value.
                Return CType(Me("NumElem"), Integer)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Aree di memoria: 0 coil, 1 ingressi digitali, 3 input register, 4 holding register.
    ''' </summary>
    Public Class ElencoAreaDataTable
        Inherits TabDS.ID_NomeDataTable

        Public Sub New()
            MyBase.New("ElencoArea")
        End Sub
    End Class
#End Region

#Region "TipoDati"
    ''' <summary>
    ''' Combinazioni ammesse di tipo di dato, area e tipo di PLC, con i codici funzione di lettura e
    ''' scrittura (0 = area non scrivibile), Bit (booleano dentro un registro) e gli indirizzi ammessi.
    ''' </summary>
    Public Class TipoDatiDataTable
        Inherits Global.System.Data.TypedTableBase(Of TipoDatiRow)

        Public Sub New()
            MyBase.New()
            Me.TableName = "TipoDati"
            ' The table has eight columns with the first three as key: one row per combination of
            ' data type, area and PLC type, so a duplicate triple is rejected.
            addColumns(Me, 3, "IDTipoDati", GetType(Integer), "IDArea", GetType(Integer), "IDTipoPLC", GetType(Integer),
                       "FCRead", GetType(Byte), "FCWrite", GetType(Byte), "Bit", GetType(Boolean),
                       "MinAddress", GetType(Integer), "MaxAddress", GetType(Integer))
        End Sub

        Public Function FindByIDTipoDatiIDAreaIDTipoPLC(ByVal IDTipoDati As Integer, ByVal IDArea As Integer, ByVal IDTipoPLC As Integer) As TipoDatiRow
            ' The array must follow the key order IDTipoDati, IDArea, IDTipoPLC; Nothing means the
            ' table holds no such combination.
            Return CType(Me.Rows.Find(New Object() {IDTipoDati, IDArea, IDTipoPLC}), TipoDatiRow)
        End Function

        Protected Overrides Function GetRowType() As Global.System.Type
            Return GetType(TipoDatiRow)
        End Function

        Protected Overrides Function NewRowFromBuilder(ByVal builder As Global.System.Data.DataRowBuilder) As Global.System.Data.DataRow
            Return New TipoDatiRow(builder)
        End Function
    End Class

    Public Class TipoDatiRow
        Inherits Global.System.Data.DataRow

        Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
            MyBase.New(rb)
        End Sub

        Public ReadOnly Property IDTipoDati() As Integer
            Get
                ' As with the other properties of this row, the cast throws on DBNull, so loaded
                ' rows need every column filled.
                Return CType(Me("IDTipoDati"), Integer)
            End Get
        End Property

        Public ReadOnly Property IDArea() As Integer
            Get
                Return CType(Me("IDArea"), Integer)
            End Get
        End Property

        Public ReadOnly Property FCRead() As Byte
            Get
                Return CType(Me("FCRead"), Byte)
            End Get
        End Property

        Public ReadOnly Property FCWrite() As Byte
            Get
                Return CType(Me("FCWrite"), Byte)
            End Get
        End Property

        Public ReadOnly Property Bit() As Boolean
            Get
                Return CType(Me("Bit"), Boolean)
            End Get
        End Property

        Public ReadOnly Property MinAddress() As Integer
            Get
                Return CType(Me("MinAddress"), Integer)
            End Get
        End Property

        Public ReadOnly Property MaxAddress() As Integer
            Get
                Return CType(Me("MaxAddress"), Integer)
            End Get
        End Property

        Public ReadOnly Property ElencoTipoDatiRow() As ElencoTipoDatiRow
            Get
                ' GetParentRow returns Nothing when no ElencoTipoDati row matches IDTipoDati.
                Return CType(Me.GetParentRow("ElencoTipoDati_TipoDati"), ElencoTipoDatiRow)
            End Get
        End Property

        Public ReadOnly Property ElencoAreaRow() As TabDS.ID_NomeRow
            Get
                ' This is typed as the base ID/Nome row, since ElencoAreaDataTable declares no row
                ' class of its own.
                Return CType(Me.GetParentRow("ElencoArea_TipoDati"), TabDS.ID_NomeRow)
            End Get
        End Property
    End Class
#End Region

#Region "MainCodes / SubCodes"
    ''' <summary>
    ''' Testi dei codici di eccezione per protocollo (0 = Modbus).
    ''' </summary>
    Public Class MainCodesDataTable
        Inherits Global.System.Data.TypedTableBase(Of MainCodesRow)

        Public Sub New()
            MyBase.New()
            Me.TableName = "MainCodes"
            ' The key is MainCode then Protocol; Errors holds the text.
            addColumns(Me, 2, "MainCode", GetType(Integer), "Protocol", GetType(Integer), "Errors", GetType(String))
        End Sub

        Public Function FindByMainCodeProtocol(ByVal MainCode As Integer, ByVal Protocol As Integer) As MainCodesRow
            ' The order is MainCode, Protocol, the reverse of the first two SubCodes key columns.
            ' For example, code 2 for Modbus is Find({2, 0}) here but starts with {0, 2, ...} in
            ' SubCodes.
            Return CType(Me.Rows.Find(New Object() {MainCode, Protocol}), MainCodesRow)
        End Function

        Protected Overrides Function GetRowType() As Global.System.Type
            Return GetType(MainCodesRow)
        End Function

        Protected Overrides Function NewRowFromBuilder(ByVal builder As Global.System.Data.DataRowBuilder) As Global.System.Data.DataRow
            Return New MainCodesRow(builder)
        End Function
    End Class

    Public Class MainCodesRow
        Inherits Global.System.Data.DataRow

        Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
            MyBase.New(rb)
        End Sub

        Public ReadOnly Property Errors() As String
            Get
                ' Errors is cast from the column value, so a DBNull text throws rather than
                ' returning an empty string.
                Return CType(Me("Errors"), String)
            End Get
        End Property
    End Class

    Public Class SubCodesDataTable
        Inherits Global.System.Data.TypedTableBase(Of SubCodesRow)

        Public Sub New()
            MyBase.New()
            Me.TableName = "SubCodes"
            ' There are four columns with the first three as key: Protocol, MainCode, SubCode.
            addColumns(Me, 3, "Protocol", GetType(Integer), "MainCode", GetType(Integer), "SubCode", GetType(Integer), "Errors", GetType(String))
        End Sub

        Public Function FindByProtocolMainCodeSubCode(ByVal Protocol As Integer, ByVal MainCode As Integer, ByVal SubCode As Integer) As SubCodesRow
            ' Returns Nothing when a main code has no entry for this subcode.
            Return CType(Me.Rows.Find(New Object() {Protocol, MainCode, SubCode}), SubCodesRow)
        End Function

        Protected Overrides Function GetRowType() As Global.System.Type
            Return GetType(SubCodesRow)
        End Function

        Protected Overrides Function NewRowFromBuilder(ByVal builder As Global.System.Data.DataRowBuilder) As Global.System.Data.DataRow
            Return New SubCodesRow(builder)
        End Function
    End Class

    Public Class SubCodesRow
        Inherits Global.System.Data.DataRow

        Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
            MyBase.New(rb)
        End Sub

        Public ReadOnly Property Errors() As String
            Get
                ' As in MainCodesRow, a DBNull text makes this cast throw.
                Return CType(Me("Errors"), String)
            End Get
        End Property
    End Class
#End Region
End Class
End Namespace
