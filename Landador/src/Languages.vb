''' <summary>
''' Lingua dell'interfaccia.
''' </summary>
Public Enum Languages
    ENGLISH = 0
    ITALIAN = 1
End Enum
