Namespace Utility

    ''' <summary>
    ''' Formato di data e ora scelto per indice nell'elenco fisso <see cref="Formati"/>. Solo
    ''' Index viene serializzato; le stringhe di formato derivano da esso.
    ''' </summary>
    Public Class DateTimeFormats

        ''' <summary>
        ''' Per ogni indice: data, ora, data e ora con millisecondi.
        ''' </summary>
        Friend Shared ReadOnly Formati As String()() = {
            New String() {"dd/MM/yyyy", "HH:mm:ss", "dd/MM/yyyy HH:mm:ss.fff"},
            New String() {"MM/dd/yyyy", "hh:mm:ss tt", "MM/dd/yyyy hh:mm:ss.fff tt"},
            New String() {"yyyy-MM-dd", "HH:mm:ss", "yyyy-MM-dd HH:mm:ss.fff"}}

        Private mIndex As Integer

        Public Property Index As Integer
            Get
                Return mIndex
            End Get
            Set(value As Integer)
                mIndex = value
            End Set
        End Property

        Public ReadOnly Property [Date] As String
            Get
                Return Formati(mIndex)(0)
            End Get
        End Property

        Public ReadOnly Property Time As String
            Get
                Return Formati(mIndex)(1)
            End Get
        End Property

        Public ReadOnly Property DateTimeMs As String
            Get
                Return Formati(mIndex)(2)
            End Get
        End Property

    End Class

End Namespace
