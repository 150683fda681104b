Namespace Utility

    ''' <summary>
    ''' Tabelle di configurazione della libreria di utilità.
    ''' </summary>
    Public Class UtilityConfig

        Private Shared ReadOnly mConfig As New UtilityConfig()
        Private ReadOnly mDateTimeFormats As New DataTable("DateTimeFormats")

        Public Shared ReadOnly Property Config As UtilityConfig
            Get
                Return mConfig
            End Get
        End Property

        Private Sub New()
            mDateTimeFormats.Columns.Add("ID", GetType(Integer))
            mDateTimeFormats.Columns.Add("Nome", GetType(String))
            For i As Integer = 0 To Global.Landador.Utility.DateTimeFormats.Formati.Length - 1
                mDateTimeFormats.Rows.Add(i, Global.Landador.Utility.DateTimeFormats.Formati(i)(2))
            Next
        End Sub

        ''' <summary>
        ''' Formati di data e ora (ID, testo) nell'ordine di <see cref="DateTimeFormats.Index"/>.
        ''' </summary>
        Public ReadOnly Property DateTimeFormats As DataTable
            Get
                Return mDateTimeFormats
            End Get
        End Property

    End Class

End Namespace
