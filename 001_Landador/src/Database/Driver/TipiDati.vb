Namespace Database.Driver

  ''' <summary>
  ''' Variabile.TipoDati letto dal driver: stessi valori di Landador.Data.DatabaseDataType.
  ''' </summary>
  Public Enum TipoDatiEnum
    iBool = Data.DatabaseDataType.BOOLEAN
    iByte = Data.DatabaseDataType.BYTE
    iInt2 = Data.DatabaseDataType.INT16
    iInt4 = Data.DatabaseDataType.INT32
    iInt8 = Data.DatabaseDataType.INT64
    iReal4 = Data.DatabaseDataType.SINGLE
    iReal8 = Data.DatabaseDataType.DOUBLE
    iString = Data.DatabaseDataType.STRING
    iDateTime = Data.DatabaseDataType.db_datetime
  End Enum

  ''' <summary>
  ''' Variabile.TipoDati letto per l'elenco dei trigger: None non è un tipo di Landador.Data.DatabaseDataType,
  ''' per cui nessuna variabile di un tipo valido ne resta esclusa.
  ''' </summary>
  Public Enum DataType
    None = -1
  End Enum

End Namespace
