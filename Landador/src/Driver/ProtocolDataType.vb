Namespace Driver

    ''' <summary>
    ''' Tipi di dato gestiti dal protocollo
    ''' </summary>
    Public Enum ProtocolDataType As Integer
        ''' <summary>
        ''' Codes are set explicitly and run without gaps from 0 to 12; changing or reordering one
        ''' changes the integer that name stands for.
        ''' </summary>
        TYPE_BOOLEAN = 0
        TYPE_INT = 1
        TYPE_UINT = 2
        TYPE_LONG = 3
        TYPE_REAL = 4
        TYPE_DOUBLE = 5
        TYPE_BCD = 6
        ''' <summary>
        ''' Numbering does not follow size: the 64-bit types (8, 9) come after TYPE_ULONG (7).
        ''' </summary>
        TYPE_ULONG = 7
        TYPE_ULONG64 = 8
        TYPE_LONG64 = 9
        TYPE_UMESUREMENT = 10
        TYPE_SMESUREMENT = 11
        TYPE_STRING = 12
    End Enum

    ''' <summary>
    ''' Notifica di rimozione di un tag dinamico
    ''' </summary>
    ''' <param name="item">tag</param>
    Public Delegate Sub RemoveDynamicItemDelegate(ByVal item As IVariable)

    ''' <summary>
    ''' Notifiche dei tag
    ''' </summary>
    ''' <param name="item">tag</param>
    ''' <param name="quality">qualità</param>
    Public Delegate Sub TagDelegate(ByVal item As IVariable, ByVal quality As Quality)

    ''' <summary>
    ''' Notifiche dei tag con timestamp
    ''' </summary>
    ''' <param name="item">tag</param>
    ''' <param name="quality">qualità</param>
    ''' <param name="timestamp">timestamp</param>
    Public Delegate Sub TagWithTimestampDelegate(ByVal item As IVariable, ByVal quality As Quality, ByVal timestamp As DateTime)

End Namespace
