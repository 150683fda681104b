Namespace Utils

    Public NotInheritable Class Converter

        Private Sub New()
        End Sub

        ''' <summary>
        ''' Testo di un valore qualsiasi di variabile: vuoto per Nothing/DBNull, gli array
        ''' elemento per elemento separati da spazio.
        ''' </summary>
        Public Shared Function AllToString(ByVal value As Object) As String
            If value Is Nothing OrElse TypeOf value Is DBNull Then Return String.Empty
            If TypeOf value Is String Then Return CStr(value)
            If TypeOf value Is Array Then
                Return String.Join(" ", CType(value, Array).Cast(Of Object).Select(Function(o) AllToString(o)))
            End If
            Return value.ToString()
        End Function

    End Class

End Namespace
