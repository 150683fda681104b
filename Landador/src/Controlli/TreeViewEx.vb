Namespace Controlli

    ''' <summary>
    ''' TreeView dell'applicazione (albero connessioni/dispositivi).
    ''' </summary>
    Public Class TreeViewEx
        Inherits TreeView
    End Class

End Namespace
