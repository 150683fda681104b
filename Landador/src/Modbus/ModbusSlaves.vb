Imports System.Collections.ObjectModel

Namespace Modbus

    ''' <summary>
    ''' Gli slave Modbus TCP del progetto, per nome o per indice. I nomi sono letti a ogni ricerca,
    ''' quindi uno slave si può rinominare dopo l'inserimento.
    ''' </summary>
    Public Class ModbusSlaves
        Inherits KeyedCollection(Of String, ModbusSlave)

        Public Event Log(sender As Object, e As McLog.Log.LogEventArgs)

        Public Sub New()
            MyBase.New(Nothing, -1)
        End Sub

        Protected Overrides Function GetKeyForItem(item As ModbusSlave) As String
            Return item.Name
        End Function

        Protected Overrides Sub InsertItem(index As Integer, item As ModbusSlave)
            MyBase.InsertItem(index, item)
            item.Parent = Me
        End Sub

        Protected Overrides Sub RemoveItem(index As Integer)
            Me(index).Disconnect()
            Me(index).Parent = Nothing
            MyBase.RemoveItem(index)
        End Sub

        Protected Overrides Sub ClearItems()
            For Each slave As ModbusSlave In Me
                slave.Disconnect()
                slave.Parent = Nothing
            Next
            MyBase.ClearItems()
        End Sub

#Region "Azioni"

        ''' <summary>
        ''' Avvia ogni slave; uno che non parte (porta occupata) è scritto nel log e gli altri partono.
        ''' </summary>
        Public Sub ConnectAll()
            For Each slave As ModbusSlave In Me
                Try
                    slave.Connect()
                Catch ex As Exception
                    slave.WriteLog(String.Format(ModbusUI.TestiModbusSlave.AvvioFallito, slave.Name, slave.Port, ex.Message), TipoLog.Error)
                End Try
            Next
        End Sub

        Public Sub DisconnectAll()
            For Each slave As ModbusSlave In Me
                slave.Disconnect()
            Next
        End Sub

        Friend Sub OnLog(sender As Object, e As McLog.Log.LogEventArgs)
            RaiseEvent Log(sender, e)
        End Sub

#End Region

    End Class

End Namespace
