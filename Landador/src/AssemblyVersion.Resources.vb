''' <summary>
''' Membri di AssemblyVersion che danno le immagini dell'applicazione.
''' </summary>
Partial Friend Module AssemblyVersion

    Public Const ImportEnabled As Boolean = True

    Public ReadOnly Property Icon As Icon
        Get
            Return My.Resources.AppIcon
        End Get
    End Property

    Public ReadOnly Property LogoAbout As Image
        Get
            Return My.Resources.AppIcon.ToBitmap()
        End Get
    End Property

End Module
