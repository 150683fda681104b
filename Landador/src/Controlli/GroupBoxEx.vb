Namespace Controlli

    ''' <summary>
    ''' GroupBox dei dialoghi.
    ''' </summary>
    Public Class GroupBoxEx
        Inherits GroupBox
    End Class

End Namespace
