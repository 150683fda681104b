Namespace Data

  ''' <summary>
  ''' Tipi dei campi di un database. I valori sono gli ID di Definition.ElencoTipoDati e quelli di
  ''' Variabile.TipoDati del modulo Database.
  ''' </summary>
  Public Enum DatabaseDataType
    [BOOLEAN] = 0
    [BYTE] = 1
    INT16 = 2
    INT32 = 3
    INT64 = 4
    [SINGLE] = 5
    [DOUBLE] = 6
    [STRING] = 7
    db_datetime = 8
  End Enum

End Namespace
