' Map bound to a driver Variabile. Each Updated event of the variable pushes its value into the
' base's MappedVar. Writes go to the variable only when the value differs, and reads report a
' value and Good quality only while the variable is Connesso.
Namespace Mapping
Public Class ModbusMap
  Inherits Map
  Private WithEvents mItem As Landador.Driver.Variabile
  Public Sub New(ByVal item As Driver.Variabile)
    MyBase.New()
    Me.Item = item
  End Sub
#Region "Proprietà della mappa"

#Region "Parametri"
  ''' <summary>
  ''' Ritorna i parametri di questa mappatura
  ''' </summary>
  Public Overrides ReadOnly Property Parameters() As System.Collections.Generic.List(Of String)
    Get
      Dim l As New List(Of String)
      ' Yields an empty list unless the variable, its device and its connection are all set.
      ' Otherwise it gives three entries, in order: connection name, device name, variable name.
      If mItem IsNot Nothing Then
        If mItem.Dispositivo IsNot Nothing Then
          If mItem.Dispositivo.Connessione IsNot Nothing Then
            l.Add(mItem.Dispositivo.Connessione.Name)
            l.Add(mItem.Dispositivo.Name)
            l.Add(mItem.Name)
          End If
        End If
      End If
      Return l
    End Get
  End Property

  ''' <summary>
  ''' Variabile modbus
  ''' </summary>
  <Xml.Serialization.XmlIgnore> _
  Public Property Item() As Landador.Driver.Variabile
    Get
      Return mItem
    End Get
    Set(ByVal value As Landador.Driver.Variabile)
      ' Assigning the WithEvents field moves the Updated subscription from the old variable to the
      ' new one.
      mItem = value
    End Set
  End Property
  Private Sub mItem_Updated(sender As Object, e As EventArgs) Handles mItem.Updated
    ' The null-conditional call skips the write when no variable is mapped on the base.
    MyBase.MappedVar?.Write(mItem.Value)
  End Sub
#End Region

#Region "Proprietà modificabili"
  ''' <summary>
  ''' Scrive un valore nella variabile modbus
  ''' </summary>
  ''' <param name="o">Nuovo valore</param>
  Public Overrides Sub Write(ByVal o As Object)
    ' Compares both type and text. Integer 5 over Integer 5 is skipped, but Integer 5 over a Short
    ' 5, or the string "5" over Integer 5, is written because the types differ.
    If o.GetType IsNot mItem.Value.GetType OrElse o.ToString <> mItem.Value.ToString Then
      mItem.WriteValue(o)
    End If
  End Sub

  ''' <summary>
  ''' Indica se è scrivibile
  ''' </summary>
  Public Overrides ReadOnly Property IsWritable() As Boolean
    Get
      Return True
    End Get
  End Property
#End Region

#Region "Letture"
  ''' <summary>
  ''' Ritorna il valore della variabile
  ''' </summary>
  Public Overrides Function GetValue() As Object
    ' Gives Nothing rather than a stale value while the variable is not connected.
    If mItem.Status = Driver.StatoEnum.Connesso Then
      Return mItem.Value
    End If
    Return Nothing
  End Function

  ''' <summary>
  ''' Qualità della variabile
  ''' </summary>
  Public Overrides Function GetQuality() As Quality
    If mItem.Status = Driver.StatoEnum.Connesso Then
      Return Quality.Good
    Else
      Return Quality.Bad
    End If
  End Function
#End Region

#End Region

  Public Overrides Function GetValueToString() As String
    ' An unset variable gives an empty string here, unlike GetValue and GetQuality, which read
    ' mItem directly.
    If mItem Is Nothing Then Return String.Empty
    Return mItem.ValueToString()
  End Function
End Class
End Namespace
