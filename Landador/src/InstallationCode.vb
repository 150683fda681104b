' Encodes bytes into a checksummed base-32 text form and decodes installation codes from it.
' Encoding prefixes a random seed, stores each byte as a running sum mod 256, pads to a multiple
' of five bytes and appends a sum checksum. Each five bytes then become eight characters from a
' 32-character alphabet. Decoding reverses these steps and returns Nothing for a bad character,
' length or checksum. InstallationCode strips the dash separators, decodes the rest, reads its
' IDs, version and platform from fixed byte positions, and compares codes by their decoded bytes.
Imports Landador.Utils
Imports Landador.Extensions

Friend Module Base32

    ''' <summary>
    ''' Alphabet of 32 digits; a character's position in it is its 5-bit digit value.
    ''' </summary>
    Private Const VALID_CHARS As String = ("0AB1CD2EF3GH4JK5LM6NP7QR8TUV9WXY")

    Public Function StrToBase32(ByVal str As String) As String
        ' VB treats Nothing as equal to an empty string, so Nothing also returns empty here. This
        ' keeps the Nothing from StringToBytes out of BytesToBase32.
        If (str = String.Empty) Then
            Return String.Empty
        Else
            Return BytesToBase32(StringToBytes(str))
        End If
    End Function

    Public Function Base32ToStr(ByVal Base32Str As String) As String
        Return BytesToString(Base32ToBytes(Base32Str))
    End Function

    Public Function BytesToBase32(ByVal bytes() As Byte) As String
        Dim HexStr As String = String.Empty
        Dim BaseStr As String = String.Empty
        Dim val As Integer

        Dim b() As Byte
        ' The buffer length is the payload plus seed and checksum, rounded up to a multiple of 5.
        ' For example, 3 bytes give 5 and 4 bytes give (6 \ 5 + 1) * 5 = 10.
        If ((bytes.Length + 2) Mod 5) <> 0 Then
            ReDim b(CInt(((bytes.Length + 2) \ 5 + 1) * 5 - 1))
        Else
            ReDim b(bytes.Length + 2 - 1)
        End If

        Randomize()
        ' The random seed makes the same input encode differently on each call. Decoding uses only
        ' differences between neighbouring bytes, so the seed cancels out.
        b(0) = CByte(255.0F * Rnd())

        For i As Integer = 1 To bytes.Length
            ' Each byte is stored as its sum with the previously stored byte, mod 256. For
            ' example, seed 200 and input 100 store 44.
            b(i) = CByte((CInt(bytes(i - 1)) + b(i - 1)) Mod 256)
        Next

        For i As Integer = bytes.Length + 1 To b.Length - 2
            ' Padding repeats the last stored byte, so each pad decodes to a zero difference. A
            ' 4-byte input therefore decodes to 8 bytes, the last four of them 0.
            b(i) = b(i - 1)
        Next

        ' val starts at 0 and sums every byte except the last; the last byte becomes that sum mod
        ' 256.
        For i As Integer = 0 To b.Length - 2
            val += b(i)
        Next
        b(b.Length - 1) = CByte(val Mod 256)

        For i As Integer = 0 To b.Length - 1
            HexStr &= Hex(b(i)).PadLeft(2, "0"c)
        Next

        For i As Integer = 0 To (HexStr.Length \ 5 - 1)
            ' Each group of 5 hex digits (20 bits, 2.5 bytes) becomes 4 base-32 digits, least
            ' significant first, so every 5 bytes yield 8 characters.
            val = CInt("&H" & Mid$(HexStr, 1 + i * 5, 5))
            For ii As Integer = 1 To 4
                BaseStr &= VALID_CHARS.Chars(val Mod 32)
                val \= 32
            Next
        Next
        Return BaseStr

    End Function

    Public Function Base32ToBytes(ByVal Base32Str As String) As Byte()
        Dim HexStr As String = String.Empty
        Try
            ' Only multiples of 8 characters are accepted, so the hex string has an even length
            ' that splits into whole bytes. An empty string passes this test but fails at
            ' b(b.Length - 1), and the Catch returns Nothing.
            If Base32Str.Length Mod 8 = 0 Then
                For i As Integer = 0 To (Base32Str.Length \ 4 - 1)

                    Dim val As Integer = 0

                    For ii As Integer = 0 To 3
                        ' indice returns position + 1 so that 0 can mean a character outside the
                        ' alphabet, which rejects the whole string.
                        Dim index As Integer = indice(Base32Str.Chars(i * 4 + ii))
                        If index <> 0 Then
                            ' Rebuilds the 20-bit group from 4 little-endian base-32 digits. The
                            ' largest possible value, 32^4 - 1, fits in the 5 hex digits written
                            ' next.
                            val += (index - 1) * CInt(32 ^ ii)
                        Else
                            Return Nothing
                        End If
                    Next
                    HexStr &= Hex(val).PadLeft(5, "0"c)

                Next

                Dim b(HexStr.Length \ 2 - 1) As Byte
                For i As Integer = 0 To CInt(HexStr.Length / 2) - 1
                    b(i) = CByte("&H" & Mid$(HexStr, (i * 2) + 1, 2))
                Next

                Dim total As Integer = 0
                For i As Integer = 0 To b.Length - 2
                    total += b(i)
                Next

                ' The last byte must equal the sum of all the others mod 256, matching what
                ' BytesToBase32 wrote.
                If b(b.Length - 1) = total Mod 256 Then
                    Dim byteString(b.Length - 3) As Byte
                    For i As Integer = 0 To b.Length - 3
                        ' Differences between neighbours undo the running sum, and + 256 keeps the
                        ' result non-negative: 44 - 200 + 256 = 100. Seed and checksum are
                        ' dropped, so the result is 2 bytes shorter than b.
                        byteString(i) = CByte((CInt(b(i + 1)) - b(i) + 256) Mod 256)
                    Next
                    Return byteString

                Else
                    Return Nothing
                End If
            Else
                Return Nothing
            End If
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    Public Function TogliSeparatore(ByVal str As String) As String
        If str Is Nothing Then
            Return Nothing
        Else
            If (str = String.Empty) Then
                Return String.Empty
            End If

            ' Accepts groups of 4 joined by single dashes. "ABCD-EFGH" has length 9, and (9 + 1) \
            ' 5 * 4 = 8, so the dash-free text must be exactly 8 long. Any other shape returns an
            ' empty string.
            If ((str.Length + 1) Mod 5) = 0 Then
                Dim len As Integer = ((str.Length + 1) \ 5) * 4
                Dim s As String = String.Join(String.Empty, str.Split("-"c))
                If s.Length = len Then Return s
            End If
            Return String.Empty
        End If
    End Function
    Public Function InserisciSeparatore(ByVal str As String) As String
        Dim strResult As String = String.Empty
        If str Is Nothing Then
            Return Nothing
        Else
            If (str = String.Empty) Then
                Return String.Empty
            End If

            If (str.Length Mod 4) = 0 Then

                ' Inverse of TogliSeparatore: 8 characters become two groups of 4 joined by one
                ' dash.
                For i As Integer = 0 To str.Length \ 4 - 1
                    If Not (i = 0) Then strResult &= "-"
                    strResult &= Mid$(str, i * 4 + 1, 4)
                Next
                Return strResult
            Else
                Return String.Empty
            End If
        End If
    End Function

    Private Function indice(ByVal c As Char) As Integer
        For i As Integer = 0 To (VALID_CHARS.Length - 1)
            If VALID_CHARS.Chars(i) = c Then
                Return (i + 1)
            End If
        Next
        Return 0
    End Function

    Public Function BytesToString(ByVal bytes() As Byte) As String
        Dim Base32Str As String = String.Empty
        If (bytes Is Nothing) Then Return String.Empty
        For i As Integer = 0 To bytes.Length - 1
            ' Chr maps each byte through the current ANSI code page, and StringToBytes uses Asc
            ' for the reverse mapping.
            Base32Str &= Chr(bytes(i))
        Next
        Return Base32Str
    End Function

    Public Function StringToBytes(ByVal str As String) As Byte()
        ' An empty or Nothing input gives Nothing, not an empty array.
        If str = String.Empty Then Return Nothing

        Dim bytes(str.Length - 1) As Byte
        For i As Integer = 0 To str.Length - 1
            bytes(i) = CByte(Asc(str.Chars(i)))
        Next
        Return bytes
    End Function

End Module


Friend Class InstallationCode
    Private ReadOnly mInstallationCodeString As String

    Private ReadOnly mApplicationID As String
    Private ReadOnly mHardwareID As String
    Private ReadOnly mMajorVersion As Integer
    Private ReadOnly mMinorVersion As Integer
    Private ReadOnly mComputerType As HardwareInfo.Platforms = CType(0, HardwareInfo.Platforms)

    Public ReadOnly Property ComputerType As HardwareInfo.Platforms
        Get
            Return mComputerType
        End Get
    End Property

    Public ReadOnly Property MajorVersion As Integer
        Get
            Return mMajorVersion
        End Get
    End Property

    Public ReadOnly Property MinorVersion As Integer
        Get
            Return mMinorVersion
        End Get
    End Property

    Public ReadOnly Property HardwareID As String
        Get
            Return mHardwareID
        End Get
    End Property

    Public ReadOnly Property ApplicationID As String
        Get
            Return mApplicationID
        End Get
    End Property

    Public ReadOnly Property InstallationCodeString As String
        Get
            Return mInstallationCodeString
        End Get
    End Property

    Public Sub New(installationCodeString As String)
        mInstallationCodeString = installationCodeString

        Dim b() As Byte = Nothing
        ' Only strings passing IsNotEmptyOrWhiteSpace are decoded. A failed decode also leaves b
        ' as Nothing.
        If installationCodeString.IsNotEmptyOrWhiteSpace Then
            b = Base32.Base32ToBytes(Base32.TogliSeparatore(installationCodeString))
        End If

        If b IsNot Nothing Then

            mCodice = b

            ' Read as characters, the first 8 decoded bytes are the application ID and the next 8
            ' are the hardware ID.
            mApplicationID = Left$(Base32.BytesToString(b), 8)
            mHardwareID = Mid$(Base32.BytesToString(b), 9, 8)
            ' The second-to-last byte packs two values: the low 4 bits are the major version and
            ' the high 4 bits the platform. For example, &H23 gives major version 3 and platform
            ' 2.
            Dim mv As Byte = CByte(b(b.Length - 2))
            mMajorVersion = mv And 15
            mMinorVersion = CInt(b(b.Length - 1))

            ' Platform values of 6 or more fall back to 0.
            If CByte(mv >> 4) < 6 Then
                mComputerType = CType(CByte(mv >> 4), HardwareInfo.Platforms)
            Else
                mComputerType = CType(0, HardwareInfo.Platforms)
            End If


        Else
            mCodice = Nothing

            mApplicationID = String.Empty
            ' Versions of -1 mark a code that could not be decoded.
            mMajorVersion = -1
            mMinorVersion = -1
            mHardwareID = String.Empty
            mComputerType = CType(0, HardwareInfo.Platforms)
        End If

    End Sub

    ''' <summary>
    ''' Holds the decoded bytes, or Nothing when decoding failed. Equality compares only this array.
    ''' </summary>
    Friend mCodice() As Byte

    Public Shared Operator <>(ByVal ic1 As InstallationCode, ByVal ic2 As InstallationCode) As Boolean
        Return Not (ic1 = ic2)
    End Operator

    Public Shared Operator =(ByVal ic1 As InstallationCode, ByVal ic2 As InstallationCode) As Boolean
        ' Two codes are equal when their arrays match in length and in every byte, or when both
        ' are Nothing; if only one is Nothing they are unequal. The decoded bytes exclude the
        ' random seed, so two different encodings of the same data compare equal.
        If (ic1.mCodice IsNot Nothing) AndAlso (ic2.mCodice IsNot Nothing) Then
            Dim valTrue As Boolean = False
            If ic1.mCodice.Length = ic2.mCodice.Length Then
                valTrue = True
                For i As Integer = 0 To ic1.mCodice.Length - 1
                    valTrue = valTrue And (ic1.mCodice(i) = ic2.mCodice(i))
                Next
            End If
            Return valTrue

        ElseIf (ic1.mCodice Is Nothing) AndAlso (ic2.mCodice Is Nothing) Then
            Return True
        Else
            Return False
        End If
    End Operator

End Class
