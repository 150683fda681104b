Namespace Utils

    Public NotInheritable Class HardwareInfo

        Private Sub New()
        End Sub

        ''' <summary>
        ''' Piattaforma codificata nel codice di installazione (nibble alto, valori 0..5).
        ''' </summary>
        Public Enum Platforms
            Unknown = 0
            X86 = 1
            X64 = 2
            Itanium = 3
            Arm = 4
            Arm64 = 5
        End Enum

    End Class

End Namespace
