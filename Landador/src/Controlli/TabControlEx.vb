Namespace Controlli

    ''' <summary>
    ''' TabControl dell'applicazione. Bevel, TabColorDarker e UseBackColorBehindTabs sono opzioni
    ''' di aspetto impostate dai designer; il disegno resta quello del TabControl.
    ''' </summary>
    Public Class TabControlEx
        Inherits TabControl

        Public Property Bevel As Boolean
        Public Property TabColorDarker As Boolean
        Public Property UseBackColorBehindTabs As Boolean

    End Class

End Namespace
