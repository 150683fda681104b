Namespace Controlli

    ''' <summary>
    ''' ComboBox dei dialoghi.
    ''' </summary>
    Public Class ComboBoxEx2
        Inherits ComboBox

        ''' <summary>
        ''' Come ComboBox.SelectedValue; un valore enum cerca la riga col suo valore intero, come
        ''' fa .NET sulle colonne ID intere delle tabelle (Mono confronta i tipi e non la trova).
        ''' </summary>
        Public Shadows Property SelectedValue As Object
            Get
                Return MyBase.SelectedValue
            End Get
            Set(value As Object)
                If value IsNot Nothing AndAlso value.GetType().IsEnum Then value = Convert.ChangeType(value, [Enum].GetUnderlyingType(value.GetType()))
                MyBase.SelectedValue = value
            End Set
        End Property
    End Class

End Namespace
