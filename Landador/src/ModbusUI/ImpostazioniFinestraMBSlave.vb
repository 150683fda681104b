Namespace ModbusUI

    ''' <summary>
    ''' Posizione, dimensioni, stato e divisore della finestra degli slave Modbus, salvati nelle
    ''' impostazioni.
    ''' </summary>
    Public Class ImpostazioniFinestraMBSlave

        Public Property Left As Integer
        Public Property Top As Integer
        Public Property Width As Integer
        Public Property Height As Integer
        Public Property WindowState As FormWindowState = FormWindowState.Normal
        Public Property PosSplitter As Integer

    End Class

End Namespace
