Namespace Risorse
''' <summary>
''' Tabelle ID/Nome: colonna 0 ID (chiave), colonna 1 Nome, come le vogliono le combo.
''' ID_NomeDataTable e' anche la base delle tabelle ID/Nome degli altri DataSet di configurazione.
''' </summary>
<Global.System.ComponentModel.DesignerCategoryAttribute("code")>
Partial Public Class TabDS
    Inherits Global.System.Data.DataSet

    ''' <summary>
    ''' TypedTableBase supplies typed enumeration over ID_NomeRow; the other ID/Name tables derive
    ''' from this class.
    ''' </summary>
    Public Class ID_NomeDataTable
        Inherits Global.System.Data.TypedTableBase(Of ID_NomeRow)

        Public Sub New()
            ' Default table name; derived tables pass their own name to the protected constructor.
            Me.New("ID_Nome")
        End Sub

        Protected Sub New(ByVal tableName As String)
            MyBase.New()
            Me.TableName = tableName
            ' ID is a non-null Integer, and with the primary key below it is also unique, so
            ' adding a second row with the same ID throws ConstraintException.
            Me.Columns.Add("ID", GetType(Integer)).AllowDBNull = False
            Me.Columns.Add("Nome", GetType(String))
            ' The key is the index that FindByID and Rows.Find search on.
            Me.PrimaryKey = New Global.System.Data.DataColumn() {Me.IDColumn}
        End Sub

        Public ReadOnly Property IDColumn() As Global.System.Data.DataColumn
            Get
                Return Me.Columns("ID")
            End Get
        End Property

        Public ReadOnly Property Count() As Integer
            Get
                ' Rows.Count also counts rows marked Deleted until AcceptChanges is called.
                Return Me.Rows.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As ID_NomeRow
            Get
                ' The cast holds because NewRowFromBuilder makes every row this table creates an
                ' ID_NomeRow.
                Return CType(Me.Rows(index), ID_NomeRow)
            End Get
        End Property

        Public Function FindByID(ByVal ID As Integer) As ID_NomeRow
            ' Returns Nothing when no row has that ID.
            Return CType(Me.Rows.Find(ID), ID_NomeRow)
        End Function

        Public Sub AddID_NomeRow(ByVal ID As Integer, ByVal Nome As String)
            ' Values go in column order, ID then Nome.
            Me.Rows.Add(ID, Nome)
        End Sub

        Protected Overrides Function GetRowType() As Global.System.Type
            Return GetType(ID_NomeRow)
        End Function

        ''' <summary>
        ''' Makes NewRow and Rows.Add build ID_NomeRow instances, which the casts in Item and
        ''' FindByID rely on.
        ''' </summary>
        Protected Overrides Function NewRowFromBuilder(ByVal builder As Global.System.Data.DataRowBuilder) As Global.System.Data.DataRow
            Return New ID_NomeRow(builder)
        End Function
    End Class

    Public Class ID_NomeRow
        Inherits Global.System.Data.DataRow

        Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
            MyBase.New(rb)
        End Sub

        Public Property ID() As Integer
            Get
                Return CType(Me("ID"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("ID") = value
            End Set
        End Property

        Public Property Nome() As String
            Get
                ' Nome allows DBNull; for such a row this conversion throws InvalidCastException,
                ' so check IsNull("Nome") first.
                Return CType(Me("Nome"), String)
            End Get
            Set(ByVal value As String)
                Me("Nome") = value
            End Set
        End Property
    End Class
End Class
End Namespace
