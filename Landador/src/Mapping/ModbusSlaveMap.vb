Namespace Mapping
''' <summary>
''' Capo di una mappatura su una variabile di uno slave Modbus. I valori del campo arrivano da
''' Write e finiscono nell'immagine dello slave; quando un master scrive la variabile, il valore va
''' a MappedVar (la variabile di campo).
''' </summary>
Public Class ModbusSlaveMap
  Inherits Map
  Private WithEvents mItem As Modbus.Variable

  Public Sub New(ByVal item As Modbus.Variable)
    MyBase.New()
    mItem = item
  End Sub

  <Xml.Serialization.XmlIgnore>
  Public ReadOnly Property Item() As Modbus.Variable
    Get
      Return mItem
    End Get
  End Property

  ''' <summary>
  ''' Slave, area e variabile; vuota se la variabile non è più in un'area di uno slave.
  ''' </summary>
  Public Overrides ReadOnly Property Parameters() As List(Of String)
    Get
      Dim l As New List(Of String)
      Dim area = mItem.MemoryArea
      If area IsNot Nothing AndAlso area.Slave IsNot Nothing Then
        l.Add(area.Slave.Name)
        l.Add(area.Name)
        l.Add(mItem.Name)
      End If
      Return l
    End Get
  End Property

  ''' <summary>
  ''' Il valore del campo passa nell'immagine dello slave, da cui lo leggono i master.
  ''' </summary>
  Public Overrides Sub Write(ByVal o As Object)
    mItem.Value = o
  End Sub

  Public Overrides ReadOnly Property IsWritable() As Boolean
    Get
      Return True
    End Get
  End Property

  Public Overrides Function GetValue() As Object
    Return mItem.Value
  End Function

  Public Overrides Function GetQuality() As Quality
    If mItem.MemoryArea Is Nothing Then Return Quality.Bad
    Return Quality.Good
  End Function

  Public Overrides Function GetValueToString() As String
    Dim v = mItem.Value
    If v Is Nothing Then Return String.Empty
    Return v.ToString()
  End Function

  Private Sub mItem_Written(sender As Object, e As Modbus.WrittenEventArgs) Handles mItem.Written
    ' La scrittura del master va alla variabile di campo (ModbusMap.Write → Variabile.WriteValue).
    MyBase.MappedVar?.Write(e.Value)
  End Sub
End Class
End Namespace
