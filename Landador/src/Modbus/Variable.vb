Imports System.Collections.ObjectModel
Imports System.Xml.Serialization

Namespace Modbus

    ''' <summary>
    ''' Una variabile dello slave: occupa <see cref="Elements"/> coil o registri dell'area da
    ''' <see cref="AddressBase1"/>, o il solo bit <see cref="Bit"/> (0..15) di un registro.
    ''' <see cref="Value"/> legge e scrive l'immagine dell'area; quando un master scrive uno dei
    ''' suoi elementi solleva <see cref="Written"/>.
    ''' </summary>
    Public Class Variable

        ''' <summary>
        ''' Un master ha scritto (FC5, 6, 15, 16) almeno un elemento della variabile. Sollevato sul
        ''' thread del client; il valore scritto dal master è in e.Value (<see cref="Value"/> può
        ''' essere già stato riscritto dal campo).
        ''' </summary>
        Public Event Written As EventHandler(Of WrittenEventArgs)

        Private mMemoryArea As MemoryArea

#Region "Proprieta"

        Public Property Name As String = String.Empty

        Public Property AddressBase1 As Integer

        Public Property DataType As ModbusSlaveDataType

        ''' <summary>
        ''' Numero di caratteri di una stringa.
        ''' </summary>
        Public Property Length As Integer

        ''' <summary>
        ''' Bit del registro (0..15) per un booleano in un'area di registri, altrimenti -1.
        ''' </summary>
        Public Property Bit As Integer = -1

        <XmlIgnore>
        Public Property MemoryArea As MemoryArea
            Get
                Return mMemoryArea
            End Get
            Friend Set(value As MemoryArea)
                mMemoryArea = value
            End Set
        End Property

        ''' <summary>
        ''' Coil o registri occupati: uno in un'area di bit.
        ''' </summary>
        Public ReadOnly Property Elements As Integer
            Get
                If mMemoryArea IsNot Nothing AndAlso mMemoryArea.IsRegisterArea = False Then Return 1
                Select Case DataType
                    Case ModbusSlaveDataType.TYPE_LONG, ModbusSlaveDataType.TYPE_ULONG, ModbusSlaveDataType.TYPE_REAL
                        Return 2
                    Case ModbusSlaveDataType.TYPE_LONG64, ModbusSlaveDataType.TYPE_ULONG64, ModbusSlaveDataType.TYPE_DOUBLE
                        Return 4
                    Case ModbusSlaveDataType.TYPE_STRING
                        Return Math.Max(1, (Length + 1) \ 2)
                    Case Else
                        Return 1
                End Select
            End Get
        End Property

        ''' <summary>
        ''' Il valore nell'immagine dell'area, del tipo .NET di <see cref="DataType"/> (Boolean,
        ''' Short, UShort, Integer, UInteger, Long, ULong, Single, Double, String). Nothing fuori
        ''' da un'area. Scriverlo aggiorna i registri letti dai master e non solleva Written.
        ''' </summary>
        <XmlIgnore>
        Public Property Value As Object
            Get
                Dim area = mMemoryArea
                If area Is Nothing Then Return Nothing
                Dim registri = area.Leggi(AddressBase1 - area.StartAddress, Elements)
                If registri Is Nothing Then Return Nothing
                Return decodifica(registri, area.IsRegisterArea)
            End Get
            Set(value As Object)
                Dim area = mMemoryArea
                If area Is Nothing OrElse value Is Nothing Then Exit Property
                Dim offset = AddressBase1 - area.StartAddress
                SyncLock area.SyncRoot
                    Dim registri = area.Leggi(offset, Elements)
                    If registri Is Nothing Then Exit Property
                    codifica(value, registri, area.IsRegisterArea)
                    area.Scrivi(offset, registri, False)
                End SyncLock
            End Set
        End Property

#End Region

        Friend Sub OnWritten(valore As Object)
            RaiseEvent Written(Me, New WrittenEventArgs(valore))
        End Sub

#Region "Codifica"

        Private Function decodifica(registri As UShort(), areaRegistri As Boolean) As Object
            If areaRegistri = False Then Return registri(0) <> 0
            If DataType = ModbusSlaveDataType.TYPE_BOOLEAN Then
                If Bit >= 0 Then Return ((registri(0) >> Bit) And 1) = 1
                Return registri(0) <> 0
            End If
            ' Byte big-endian, parola alta per prima.
            Dim b(registri.Length * 2 - 1) As Byte
            For i As Integer = 0 To registri.Length - 1
                b(2 * i) = CByte(registri(i) >> 8)
                b(2 * i + 1) = CByte(registri(i) And &HFF)
            Next
            If DataType = ModbusSlaveDataType.TYPE_STRING Then
                Return Text.Encoding.ASCII.GetString(b, 0, Math.Min(Length, b.Length)).TrimEnd(ChrW(0))
            End If
            Array.Reverse(b)
            Select Case DataType
                Case ModbusSlaveDataType.TYPE_INT : Return BitConverter.ToInt16(b, 0)
                Case ModbusSlaveDataType.TYPE_UINT : Return BitConverter.ToUInt16(b, 0)
                Case ModbusSlaveDataType.TYPE_LONG : Return BitConverter.ToInt32(b, 0)
                Case ModbusSlaveDataType.TYPE_ULONG : Return BitConverter.ToUInt32(b, 0)
                Case ModbusSlaveDataType.TYPE_LONG64 : Return BitConverter.ToInt64(b, 0)
                Case ModbusSlaveDataType.TYPE_ULONG64 : Return BitConverter.ToUInt64(b, 0)
                Case ModbusSlaveDataType.TYPE_REAL : Return BitConverter.ToSingle(b, 0)
                Case Else : Return BitConverter.ToDouble(b, 0)
            End Select
        End Function

        Private Sub codifica(value As Object, registri As UShort(), areaRegistri As Boolean)
            If areaRegistri = False OrElse DataType = ModbusSlaveDataType.TYPE_BOOLEAN Then
                Dim acceso = Convert.ToBoolean(value)
                If areaRegistri AndAlso Bit >= 0 Then
                    Dim maschera = CUShort(1 << Bit)
                    registri(0) = If(acceso, registri(0) Or maschera, registri(0) And Not maschera)
                Else
                    registri(0) = If(acceso, 1US, 0US)
                End If
                Exit Sub
            End If
            Dim b As Byte()
            Select Case DataType
                Case ModbusSlaveDataType.TYPE_STRING
                    b = New Byte(registri.Length * 2 - 1) {}
                    Dim testo = Text.Encoding.ASCII.GetBytes(Convert.ToString(value))
                    Array.Copy(testo, b, Math.Min(Math.Min(testo.Length, Length), b.Length))
                Case ModbusSlaveDataType.TYPE_INT : b = BitConverter.GetBytes(Convert.ToInt16(value))
                Case ModbusSlaveDataType.TYPE_UINT : b = BitConverter.GetBytes(Convert.ToUInt16(value))
                Case ModbusSlaveDataType.TYPE_LONG : b = BitConverter.GetBytes(Convert.ToInt32(value))
                Case ModbusSlaveDataType.TYPE_ULONG : b = BitConverter.GetBytes(Convert.ToUInt32(value))
                Case ModbusSlaveDataType.TYPE_LONG64 : b = BitConverter.GetBytes(Convert.ToInt64(value))
                Case ModbusSlaveDataType.TYPE_ULONG64 : b = BitConverter.GetBytes(Convert.ToUInt64(value))
                Case ModbusSlaveDataType.TYPE_REAL : b = BitConverter.GetBytes(Convert.ToSingle(value))
                Case Else : b = BitConverter.GetBytes(Convert.ToDouble(value))
            End Select
            If DataType <> ModbusSlaveDataType.TYPE_STRING Then Array.Reverse(b)
            For i As Integer = 0 To registri.Length - 1
                registri(i) = CUShort(b(2 * i) * 256 + b(2 * i + 1))
            Next
        End Sub

#End Region

    End Class

    Public Class WrittenEventArgs
        Inherits EventArgs
        Public ReadOnly Property Value As Object
        Friend Sub New(value As Object)
            Me.Value = value
        End Sub
    End Class

    ''' <summary>
    ''' Le variabili di un'area, per nome o per indice.
    ''' </summary>
    Public Class Variables
        Inherits KeyedCollection(Of String, Variable)

        Private ReadOnly mMemoryArea As MemoryArea

        Public Sub New()
            Me.New(Nothing)
        End Sub

        Friend Sub New(area As MemoryArea)
            MyBase.New(Nothing, -1)
            mMemoryArea = area
        End Sub

        Protected Overrides Function GetKeyForItem(item As Variable) As String
            Return item.Name
        End Function

        Protected Overrides Sub InsertItem(index As Integer, item As Variable)
            MyBase.InsertItem(index, item)
            item.MemoryArea = mMemoryArea
        End Sub

        Protected Overrides Sub RemoveItem(index As Integer)
            Me(index).MemoryArea = Nothing
            MyBase.RemoveItem(index)
        End Sub

        Protected Overrides Sub ClearItems()
            For Each var As Variable In Me
                var.MemoryArea = Nothing
            Next
            MyBase.ClearItems()
        End Sub

        ''' <summary>
        ''' La variabile con quel nome, o Nothing.
        ''' </summary>
        Public Function GetVariable(name As String) As Variable
            If Contains(name) Then Return Me(name)
            Return Nothing
        End Function

    End Class

End Namespace
