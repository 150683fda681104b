Namespace Controlli

    ''' <summary>
    ''' Bottone dei dialoghi (immagine dall'IconImageList).
    ''' </summary>
    Public Class ButtonEx2
        Inherits Button
    End Class

End Namespace
