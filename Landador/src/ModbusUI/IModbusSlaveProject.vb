Namespace ModbusUI

    ''' <summary>
    ''' Ciò che le finestre degli slave Modbus usano del progetto: gli slave e le loro mappature,
    ''' anche per variabile dello slave.
    ''' </summary>
    Public Interface IModbusSlaveProject

        ReadOnly Property Slaves() As Modbus.ModbusSlaves
        ReadOnly Property Mappings() As List(Of Mapping.Mapping)
        ReadOnly Property DictionaryVars() As Dictionary(Of Modbus.Variable, Mapping.Mapping)

    End Interface

End Namespace
