' Holds the driver's Modbus function codes as Byte values, so each one fits the single function
' byte of a Modbus frame, together with the numbers for the protocol's memory areas.
Namespace Driver

    Friend Enum FunctionCode As Byte
        ReadCoilStatus = 1
        ReadInputStatus = 2
        ReadHoldingRegisters = 3  '(letture parole)
        ReadInputRegisters = 4    '(analogiche)
        ForceSingleCoil = 5       '(output singolo)
        PresetSingleRegister = 6  '(singola parola)
        ForceMultipleCoils = 15   '(output multiplo)
        PresetMultipleRegisters = 16
        ReadFileRecord = 20
        WriteFileRecord = 21
        Errore = 255

    End Enum
    ''' <summary>
    ''' These values match the leading digit of classic Modbus addresses: 0 for coils, 1 for
    ''' discrete inputs, 3 for input registers and 4 for holding registers. No area 2 exists.
    ''' </summary>
    Friend Enum ProtocolArea
        OutputCoil = 0
        InputCoil = 1
        InputRegister = 3
        OutputRegister = 4
    End Enum

End Namespace
