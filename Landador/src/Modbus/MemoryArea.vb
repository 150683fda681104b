Imports System.Collections.ObjectModel
Imports System.Xml.Serialization

Namespace Modbus

    ''' <summary>
    ''' Tabella Modbus di un'area; i valori sono i codici di Driver.ProtocolArea.
    ''' </summary>
    Public Enum MemoryAreaType
        Coils = 0
        DiscreteInputs = 1
        InputRegisters = 3
        HoldingRegisters = 4
    End Enum

    ''' <summary>
    ''' Una tabella Modbus dello slave: <see cref="Size"/> coil o registri a partire da
    ''' <see cref="StartAddress"/> (base 1, come <see cref="Variable.AddressBase1"/>). L'immagine
    ''' tiene un elemento per coil o registro (0/1 per i coil) e non è salvata.
    ''' </summary>
    Public Class MemoryArea

        Private ReadOnly mVariables As Variables
        Private mData As UShort() = New UShort() {}
        Friend ReadOnly SyncRoot As New Object

        Public Sub New()
            mVariables = New Variables(Me)
        End Sub

#Region "Proprieta"

        Public Property Name As String = String.Empty

        Public Property AreaType As MemoryAreaType = MemoryAreaType.HoldingRegisters

        Public Property StartAddress As Integer = 1

        Public Property Size As Integer
            Get
                Return mData.Length
            End Get
            Set(value As Integer)
                SyncLock SyncRoot
                    Array.Resize(mData, value)
                End SyncLock
            End Set
        End Property

        Public ReadOnly Property IsRegisterArea As Boolean
            Get
                Return AreaType = MemoryAreaType.InputRegisters OrElse AreaType = MemoryAreaType.HoldingRegisters
            End Get
        End Property

        Public ReadOnly Property Variables As Variables
            Get
                Return mVariables
            End Get
        End Property

        <XmlIgnore>
        Public Property Slave As ModbusSlave
            Get
                Return mSlave
            End Get
            Friend Set(value As ModbusSlave)
                mSlave = value
            End Set
        End Property
        Private mSlave As ModbusSlave

#End Region

#Region "Immagine"

        ''' <summary>
        ''' Copia di count elementi da offset (0 = StartAddress); Nothing se escono dall'area.
        ''' </summary>
        Friend Function Leggi(offset As Integer, count As Integer) As UShort()
            SyncLock SyncRoot
                If offset < 0 OrElse count < 1 OrElse offset + count > mData.Length Then Return Nothing
                Dim valori(count - 1) As UShort
                Array.Copy(mData, offset, valori, 0, count)
                Return valori
            End SyncLock
        End Function

        ''' <summary>
        ''' Scrive gli elementi da offset. Se la scrittura viene da un master, ogni variabile che ne
        ''' tocca almeno un elemento solleva <see cref="Variable.Written"/>.
        ''' </summary>
        Friend Sub Scrivi(offset As Integer, valori As UShort(), daMaster As Boolean)
            Dim scritte As New List(Of KeyValuePair(Of Variable, Object))
            SyncLock SyncRoot
                If offset < 0 OrElse offset + valori.Length > mData.Length Then Exit Sub
                Array.Copy(valori, 0, mData, offset, valori.Length)
                If daMaster = False Then Exit Sub
                ' I valori del master si prendono qui: fuori dal lock il campo può già averli riscritti.
                For Each var As Variable In mVariables.ToArray()
                    Dim varOffset = var.AddressBase1 - StartAddress
                    If varOffset < offset + valori.Length AndAlso varOffset + var.Elements > offset Then
                        scritte.Add(New KeyValuePair(Of Variable, Object)(var, var.Value))
                    End If
                Next
            End SyncLock
            For Each s In scritte
                s.Key.OnWritten(s.Value)
            Next
        End Sub

#End Region

    End Class

    ''' <summary>
    ''' Le aree di uno slave, per nome o per indice.
    ''' </summary>
    Public Class MemoryAreas
        Inherits KeyedCollection(Of String, MemoryArea)

        Private ReadOnly mSlave As ModbusSlave

        Public Sub New()
            Me.New(Nothing)
        End Sub

        Friend Sub New(slave As ModbusSlave)
            MyBase.New(Nothing, -1)
            mSlave = slave
        End Sub

        Protected Overrides Function GetKeyForItem(item As MemoryArea) As String
            Return item.Name
        End Function

        Protected Overrides Sub InsertItem(index As Integer, item As MemoryArea)
            MyBase.InsertItem(index, item)
            item.Slave = mSlave
        End Sub

        Protected Overrides Sub RemoveItem(index As Integer)
            Me(index).Slave = Nothing
            MyBase.RemoveItem(index)
        End Sub

        Protected Overrides Sub ClearItems()
            For Each area As MemoryArea In Me
                area.Slave = Nothing
            Next
            MyBase.ClearItems()
        End Sub

    End Class

End Namespace
