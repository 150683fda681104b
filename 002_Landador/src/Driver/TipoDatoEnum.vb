Namespace Driver

    ''' <summary>
    ''' Tipi di dato come li decodifica la Connessione; i valori sono quelli di ProtocolDataType,
    ''' perché si confrontano con Variabile.TipoDati.
    ''' </summary>
    Friend Enum TipoDatoEnum
        Bit = 0
        Int = 1
        UInt = 2
        DInt = 3
        Real = 4
        LReal = 5
        BCD = 6
        UDInt = 7
        ULInt = 8
        LInt = 9
        UnsignedMeasure = 10
        SignedMeasure = 11
        Ascii = 12
    End Enum

End Namespace
