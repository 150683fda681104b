' Connects one database variable (Variabile) to the mapping layer as a Map. Reads return the
' variable's value, its string form, and a quality derived from its connection status. Writes
' assign the value and push it to the database only when its text has changed or the variable is
' not connected. The held variable's VarChanged event drives the other direction: it copies a
' connected variable's new value into MappedVar when the text differs.
Imports Landador.Database.Driver
Imports Landador.Database
Imports Landador.Mapping.Driver
Imports Landador.Utils
Imports System.Xml.Serialization

Namespace Mapping

    Public Class DatabaseMap
        Inherits Map

        Public Sub New(ByVal item As Variabile)
            Me.Item = item
        End Sub


        Public Overrides ReadOnly Property Parameters() As System.Collections.Generic.List(Of String)
            Get
                ' The list stays empty unless the variable, its device and the device's connection
                ' all exist; otherwise it holds the path connection name, device name, variable
                ' name.
                Dim params As New List(Of String)
                If mItem IsNot Nothing AndAlso mItem.Dispositivo IsNot Nothing AndAlso mItem.Dispositivo.Connessione IsNot Nothing Then
                    params.Add(mItem.Dispositivo.Connessione.Name)
                    params.Add(mItem.Dispositivo.Name)
                    params.Add(mItem.Name)
                End If
                Return params
            End Get
        End Property

        <XmlIgnore()> _
        Public Property Item() As Variabile
            Get
                Return mItem
            End Get
            Set(ByVal value As Variabile)
                mItem = value
            End Set
        End Property

        Public Overrides Sub Write(ByVal o As Object)
            ' Compares string forms, so writing the same text skips the database update, while a
            ' non-connected variable is always written. mItem must already be set because it is
            ' dereferenced without a check.
            If mItem.NonConnesso OrElse Not Converter.AllToString(o) = mItem.ValueToString Then
                mItem.Value = o
                mItem.UpdateDatabase()
            End If
        End Sub

        Public Overrides ReadOnly Property IsWritable() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides Function GetValue() As Object
            Return mItem.Value
        End Function

        Public Overrides Function GetQuality() As Quality

            If mItem IsNot Nothing Then
                ' Only Connesso gives Good; Disconnesso, Errore, Indefinito and LastKnowValue all
                ' give Bad.
                Select Case mItem.Status
                    Case StatoEnum.Connesso
                        Return Quality.Good
                    Case Else
                        Return Quality.Bad
                End Select
            Else
                Return Quality.Invalid
            End If

        End Function

        Public Overrides Function GetValueToString() As String
            If mItem Is Nothing OrElse mItem.NonConnesso Then
                Return String.Empty
            End If
            Return mItem.ValueToString
        End Function

        Private Sub updateVarMap()
            If mItem.Status = StatoEnum.Connesso Then
                If Not MappedVar Is Nothing Then
                    Dim mapValue As Object = mItem.Value
                    ' Nothing values are not copied, and a value whose text already matches
                    ' MappedVar is not written again.
                    If Not mapValue Is Nothing AndAlso mapValue.ToString <> MappedVar.GetValueToString Then
                        MappedVar.Write(mapValue)
                    End If
                Else
                    'MAPPED VAR NOT FOUND
                End If
            End If
        End Sub


        Private Sub mItem_VarChanged(ByVal sender As Object, ByVal e As EventArgs) Handles mItem.VarChanged
            updateVarMap()
        End Sub


#Region " Private Memebers "

        ''' <summary>
        ''' With WithEvents, the Handles clause follows whatever variable Item currently holds, so
        ''' reassigning Item moves the VarChanged subscription to the new variable.
        ''' </summary>
        Private WithEvents mItem As Variabile
#End Region

    End Class

End Namespace
