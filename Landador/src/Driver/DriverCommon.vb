Namespace Driver

    ''' <summary>
    ''' Funzioni comuni del driver Modbus. Gli array sono in ordine macchina (little-endian) prima
    ''' dell'Array.Reverse finale.
    ''' </summary>
    Friend Module DriverCommon

        ''' <summary>Codici area (Variabile.Tipo) delle aree a bit.</summary>
        Public Const coil As Integer = 0
        Public Const input As Integer = 1

        ''' <summary>
        ''' CRC-16/MODBUS dei primi length bytes: 2 bytes, il meno significativo per primo.
        ''' </summary>
        Public Function CRC(ByVal bytes As Byte(), ByVal length As Integer) As Byte()
            Dim value As Integer = &HFFFF
            For i As Integer = 0 To length - 1
                value = value Xor bytes(i)
                For b As Integer = 1 To 8
                    If (value And 1) = 1 Then
                        value = (value >> 1) Xor &HA001
                    Else
                        value >>= 1
                    End If
                Next
            Next
            Return New Byte() {CByte(value And &HFF), CByte(value >> 8)}
        End Function

        ''' <summary>Il più piccolo multiplo di modulo non minore di value.</summary>
        Public Function CeilingModulo(ByVal modulo As Integer, ByVal value As Integer) As Integer
            Return ((value + modulo - 1) \ modulo) * modulo
        End Function

        ''' <summary>Scambia i due bytes di ogni word.</summary>
        Public Sub SwapByte(ByVal bytes As Byte())
            swap(bytes, 1)
        End Sub

        ''' <summary>Scambia le due word di ogni dword.</summary>
        Public Sub SwapWord(ByVal bytes As Byte())
            swap(bytes, 2)
        End Sub

        ''' <summary>Scambia le due dword di ogni valore a 64 bit.</summary>
        Public Sub SwapDword(ByVal bytes As Byte())
            swap(bytes, 4)
        End Sub

        Private Sub swap(ByVal bytes As Byte(), ByVal size As Integer)
            For i As Integer = 0 To bytes.Length - 2 * size Step 2 * size
                For j As Integer = i To i + size - 1
                    Dim b As Byte = bytes(j)
                    bytes(j) = bytes(j + size)
                    bytes(j + size) = b
                Next
            Next
        End Sub

        ''' <summary>BCD a 4 cifre: &amp;H34, &amp;H12 dà 1234.</summary>
        Public Function BCD2Integer(ByVal lowByte As Byte, ByVal highByte As Byte) As Integer
            Return bcd(highByte) * 100 + bcd(lowByte)
        End Function

        Private Function bcd(ByVal b As Byte) As Integer
            Return (b >> 4) * 10 + (b And &HF)
        End Function

        ''' <summary>BCD a 4 cifre, il byte basso per primo: 1234 dà {&amp;H34, &amp;H12}.</summary>
        Public Function Integer2BCD(ByVal value As Integer) As Byte()
            Return New Byte() {CByte((value \ 10 Mod 10) << 4 Or value Mod 10),
                               CByte((value \ 1000 Mod 10) << 4 Or value \ 100 Mod 10)}
        End Function

    End Module

End Namespace
