Namespace Modbus

    ''' <summary>
    ''' Tipo dati di una <see cref="Variable"/> dello slave: decide quanti registri occupa e come
    ''' il valore vi è codificato (parola alta per prima).
    ''' </summary>
    Public Enum ModbusSlaveDataType
        TYPE_BOOLEAN = 0
        TYPE_INT = 1
        TYPE_UINT = 2
        TYPE_LONG = 3
        TYPE_ULONG = 4
        TYPE_LONG64 = 5
        TYPE_ULONG64 = 6
        TYPE_REAL = 7
        TYPE_DOUBLE = 8
        TYPE_STRING = 9
    End Enum

End Namespace
