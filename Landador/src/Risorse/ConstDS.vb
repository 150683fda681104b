Namespace Risorse
Partial Class ConstDS

    ' The field initializer runs in the generated constructor right after MyBase.New, so the table
    ' is in the DataSet before InitClass sets its namespace and before any ReadXml.
    Private ReadOnly tableDateTimeFormats As DateTimeFormatsDataTable = addTable(New DateTimeFormatsDataTable)

    Private Function addTable(ByVal table As DateTimeFormatsDataTable) As DateTimeFormatsDataTable
        MyBase.Tables.Add(table)
        Return table
    End Function

    Public ReadOnly Property DateTimeFormats() As DateTimeFormatsDataTable
        Get
            Return Me.tableDateTimeFormats
        End Get
    End Property

    ''' <summary>
    ''' Formati data/ora: Nome e' il formato completo di data, ora e millisecondi; Date e Time i
    ''' formati della sola data e della sola ora. L'ID e' l'indice del formato scelto.
    ''' </summary>
    Public Class DateTimeFormatsDataTable
        Inherits TabDS.ID_NomeDataTable

        Public Sub New()
            MyBase.New("DateTimeFormats")
            Me.Columns.Add("Date", GetType(String))
            Me.Columns.Add("Time", GetType(String))
        End Sub
    End Class

End Class
End Namespace
