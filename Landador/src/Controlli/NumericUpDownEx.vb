Namespace Controlli

    ''' <summary>
    ''' NumericUpDown con il valore letto come intero.
    ''' </summary>
    Public Class NumericUpDownEx
        Inherits NumericUpDown

        Public ReadOnly Property IntegerValue As Integer
            Get
                Return CInt(Value)
            End Get
        End Property

    End Class

End Namespace
