Namespace Database.Driver

  ''' <summary>
  ''' Variabile.TipoDati letto per l'elenco dei trigger: None non è un tipo di Landador.Data.DatabaseDataType,
  ''' per cui nessuna variabile di un tipo valido ne resta esclusa.
  ''' </summary>
  Public Enum DataType
    None = -1
  End Enum

End Namespace
