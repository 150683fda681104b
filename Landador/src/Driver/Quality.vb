' Data quality codes, stored as Short, that the tag notification delegates pass along with each
' tag.
Namespace Driver

    ''' <summary>
    ''' Qualità del dato
    ''' </summary>
    Public Enum Quality As Short
        ''' <summary>
        ''' Values from Bad to OutOfService step by four, from 0 up to 28.
        ''' </summary>
        Bad = 0
        ConfigurationError = 4
        NotConnected = 8
        DeviceFailure = 12
        SensorFailure = 16
        LastKnownValue = 20
        CommFailure = 24
        OutOfService = 28
        Uncertain = 64
        Good = 192
    End Enum

End Namespace
