Namespace RegularExpressions

    ''' <summary>
    ''' Espressioni regolari dei campi di input: per ogni tipo il pattern e il messaggio di errore.
    ''' </summary>
    Public Class RegExp

#Region " Patterns "
        ''' <summary>
        ''' Nome, Tag, VariableName, Identifier and DriverName have no case of their own in
        ''' GetPattern or GetErrorMessage, so they share the Case Else rule; only HostName and
        ''' RealNumber differ.
        ''' </summary>
        Public Enum Patterns
            Nome
            Tag
            VariableName
            Identifier
            DriverName
            HostName
            RealNumber
        End Enum
#End Region

#Region " Pattern e messaggi "
        ''' <summary>
        ''' Pattern completo (ancorato) del tipo indicato.
        ''' </summary>
        Public Shared Function GetPattern(ByVal type As Patterns) As String
            Select Case type
                Case Patterns.HostName
                    Return "^((\\\\[a-zA-Z]\w*\\[a-zA-Z]\w*|[a-zA-Z][\w-]*(\.[a-zA-Z0-9][\w-]*)*|((25[0-5]|2[0-4]\d|1?\d?\d)\.){3}(25[0-5]|2[0-4]\d|1?\d?\d)))$"
                Case Patterns.RealNumber
                    ' The current culture's decimal separator goes inside a character class and is
                    ' optional, with at least one digit before it. Under a comma culture -12,5 and
                    ' 1,2E+3 pass, while ,5 and -12.5 fail.
                    Return "^(([-+]?[0-9]+[" & Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator & "]?[0-9]*([eE][-+]?[0-9]+)?))$"
                Case Else
                    Return "^((\w{1,32}))$"
            End Select
        End Function

        ''' <summary>
        ''' Messaggio di errore del tipo indicato, nella lingua dell'interfaccia.
        ''' </summary>
        Public Shared Function GetErrorMessage(ByVal type As Patterns) As String
            ' Only an English interface gets English text; every other language falls back to
            ' Italian.
            Dim en As Boolean = Globalization.CultureInfo.CurrentUICulture.TwoLetterISOLanguageName = "en"
            Select Case type
                Case Patterns.HostName
                    Return Risorse.TestiCommon.ErroreHostName
                Case Patterns.RealNumber
                    Return If(en, "Enter a number (e.g. -12.5 or 1.2E+3).",
                                  "Inserire un numero (es. -12,5 oppure 1,2E+3).")
                Case Else
                    Return If(en, "Enter from 1 to 32 characters: letters, digits or '_'.",
                                  "Inserire da 1 a 32 caratteri: lettere, cifre o '_'.")
            End Select
        End Function
#End Region

    End Class

End Namespace
