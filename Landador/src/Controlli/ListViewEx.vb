Namespace Controlli

    ''' <summary>
    ''' ListView dell'applicazione; DefaultHeaderBackColor è il colore di sfondo delle intestazioni.
    ''' </summary>
    Public Class ListViewEx
        Inherits ListView

        Public Shared ReadOnly Property DefaultHeaderBackColor As Color = Color.FromArgb(208, 223, 242)

    End Class

End Namespace
