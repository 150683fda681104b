Namespace Risorse
''' <summary>
''' Costanti localizzate (tabelle ID/Nome). Il Nome dipende dalla lingua: i dati vengono dalla
''' risorsa ConstantLoc, che ha il satellite inglese.
''' </summary>
<Global.System.ComponentModel.DesignerCategoryAttribute("code")>
Partial Public Class ConstLocDS
    Inherits Global.System.Data.DataSet

    ''' <summary>
    ''' Each table is built once with the dataset and never replaced, so references taken from the
    ''' properties below stay valid when rows are cleared and loaded again.
    ''' </summary>
    Private ReadOnly tableTipoConnessione As New TipoConnessioneDataTable
    Private ReadOnly tableParity As New ParityDataTable
    Private ReadOnly tableViews As New ViewsDataTable
    Private ReadOnly tableIntervals As New IntervalsDataTable
    Private ReadOnly tableSimulationType As New SimulationTypeDataTable

    Public Sub New()
        MyBase.New()
        Me.DataSetName = "ConstLocDS"
        Me.Namespace = "http://tempuri.org/ConstLocDS.xsd"
        ' The locale is fixed to en-US, so string comparison and sorting inside these tables do
        ' not follow the user's culture, even though the Nome text is localized.
        Me.Locale = New Global.System.Globalization.CultureInfo("en-US")
        ' Adding the five tables here makes them part of the dataset, so ReadXml and Clear called
        ' on the dataset reach them.
        Me.Tables.AddRange(New Global.System.Data.DataTable() {tableTipoConnessione, tableParity, tableViews, tableIntervals, tableSimulationType})
    End Sub

    ''' <summary>
    ''' Returns the same instance every time; the other table properties below work the same way.
    ''' </summary>
    Public ReadOnly Property TipoConnessione() As TipoConnessioneDataTable
        Get
            Return tableTipoConnessione
        End Get
    End Property

    Public ReadOnly Property Parity() As ParityDataTable
        Get
            Return tableParity
        End Get
    End Property

    Public ReadOnly Property Views() As ViewsDataTable
        Get
            Return tableViews
        End Get
    End Property

    Public ReadOnly Property Intervals() As IntervalsDataTable
        Get
            Return tableIntervals
        End Get
    End Property

    Public ReadOnly Property SimulationType() As SimulationTypeDataTable
        Get
            Return tableSimulationType
        End Get
    End Property

    ''' <summary>
    ''' Per il driver i tipi di connessione (Driver.TipiConnessione), per l'add-on database i tipi di
    ''' database (Database.Driver.DatabaseTypes).
    ''' </summary>
    Public Class TipoConnessioneDataTable
        Inherits TabDS.ID_NomeDataTable
        ''' <summary>
        ''' Like the four table classes below, this one adds no columns to its ID/Nome base; it
        ''' differs only in the text passed to the base constructor.
        ''' </summary>
        Public Sub New()
            MyBase.New("TipoConnessione")
        End Sub
    End Class

    ''' <summary>
    ''' Nell'ordine di DriverIO.ParityEnum.
    ''' </summary>
    Public Class ParityDataTable
        Inherits TabDS.ID_NomeDataTable
        Public Sub New()
            MyBase.New("Parity")
        End Sub
    End Class

    Public Class ViewsDataTable
        Inherits TabDS.ID_NomeDataTable
        Public Sub New()
            MyBase.New("Views")
        End Sub
    End Class

    ''' <summary>
    ''' Intervalli di campionamento, ID in millisecondi.
    ''' </summary>
    Public Class IntervalsDataTable
        Inherits TabDS.ID_NomeDataTable
        Public Sub New()
            MyBase.New("Intervals")
        End Sub
    End Class

    Public Class SimulationTypeDataTable
        Inherits TabDS.ID_NomeDataTable
        Public Sub New()
            ' As with the other four tables, only the text passed to the ID/Nome base sets it
            ' apart.
            MyBase.New("SimulationType")
        End Sub
    End Class
End Class
End Namespace
