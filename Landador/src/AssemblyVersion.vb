Friend Module AssemblyVersion

    Private Const UTILITY_VERSION As String = "3.36.2026.0309"

    Public Const Company As String = "Landador"
    Public Const CompanyFull As String = "Landador S.r.l."
    Public Const Copyright As String = "Copyright © 2002-2026 Landador S.r.l."
    Public Const CompanyWEB As String = "http://www.company.example"
    Public Const CompanyEmail As String = "info@company.example"
    Public Const OPTION_NUMBER As Integer = 4
    Private Const WINDOWS_SERVICE_OPTION As String = "Windows Service"
    Private Const DATABASE_OPTION As String = "Database"

    ''' <summary>
    ''' Shares its text with the private DATABASE_OPTION constant but is declared separately, so
    ''' changing one does not change the other.
    ''' </summary>
    Public Const ApplicationName As String = "Database"
    Public Const GUID As String = "C21F711D-454A-4C3B-AECD-C692D87E8C5A"

    ''' <summary>
    ''' The public Version mirrors the private UTILITY_VERSION, so only that constant needs
    ''' changing.
    ''' </summary>
    Public Const Version As String = UTILITY_VERSION

End Module
