Namespace Controlli

    ''' <summary>
    ''' ComboBox dei dialoghi.
    ''' </summary>
    Public Class ComboBoxEx2
        Inherits ComboBox
    End Class

End Namespace
