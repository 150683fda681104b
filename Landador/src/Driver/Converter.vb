Option Explicit On
Imports Landador.Extensions
Imports Landador.Utils

Namespace Driver

    ''' <summary>
    ''' A measurement is 4 bytes: a 24-bit little-endian mantissa in bytes 0 to 2 and a signed
    ''' power-of-ten exponent in byte 3, value = mantissa × 10^exponent.
    ''' </summary>
    Public Module Converter

        ' Legge 4 byte per dare una misura.
        Public Function BytesToUnsignedMesurement(ByVal value As Byte(), ByVal startIndex As Integer) As Single
            ' Siamo un po' stretti con i bit
            ' 3 byte per il contenuto con segno e 1 byte per l'esponente componendo un fattore di 10 con esponente positivo
            Dim nValue As Single = BitConverter.ToUInt32(New Byte() {value(startIndex), value(startIndex + 1), value(startIndex + 2), 0}, 0)
            Dim nExp As Single = value(startIndex + 3).ToSByte
            Return nValue * (Math.Pow(10, nExp))
        End Function

        ' Converte il numero 
        Public Function UnsignedMesurementToBytes(ByVal value As Single) As Byte()
            ' The mantissa is scaled as large as fits: 123.45 becomes mantissa 12345000 with
            ' exponent -5, and 20000000 becomes 2000000 with exponent 1.
            Dim bRet(3) As Byte

            ' Siamo un po' stretti con i bit
            ' 3 byte per il contenuto con segno e 1 byte per l'esponente componendo un fattore di 10 con esponente positivo
            Dim maxValue As Decimal = 16777215   ' 2^24 - 1
            Dim decimalValue As Decimal
            If value < 0 Then
                decimalValue = 0
                ' Al momento per gestire le grandezze senza segno, se il valore è negativo lo porto a zero
            Else
                ' A Single beyond the Decimal range (about 7.9e28) throws OverflowException on
                ' this conversion.
                decimalValue = value
            End If

            Dim dExp = 0

            If (decimalValue >= maxValue) Then
                While (decimalValue >= maxValue)
                    dExp += 1
                    If (dExp >= 127) Then
                        Return bRet
                    End If
                    decimalValue = decimalValue / 10

                End While
            ElseIf (decimalValue < maxValue) Then
                ' Zero never leaves this loop by itself: dExp falls to -128 and four zero bytes
                ' are returned, which decode back to 0.
                Do While (decimalValue * 10 < maxValue)
                    dExp -= 1
                    ' Sicurezza per non andare sotto il limite di byte (non dovrebbe accadere)
                    If (dExp <= -128) Then
                        Return bRet
                    End If
                    decimalValue = decimalValue * 10
                Loop
            End If

            ' abbiamo adeguato Esponente e mantissa affinche la mantissa sia bella tonda e 
            '  X 10 elevato 
            bRet = BitConverter.GetBytes(Convert.ToInt32(decimalValue))
            ' Convert.ToInt32 rounds to nearest, ties to even. The mantissa stays below 2^24, so
            ' byte 3 of the Int32 is zero before the exponent overwrites it.
            bRet(3) = CSByte(dExp).ToByte()

            Return bRet

        End Function

        ' Legge 4 byte per dare una misura.
        Public Function BytesToSignedMesurement(ByVal value As Byte(), ByVal startIndex As Integer) As Single
            ' Siamo un po' stretti con i bit
            ' 3 byte per il contenuto con segno e 1 byte per l'esponente componendo un fattore di 10 con esponente positivo
            Dim bSignExtend As Byte
            ' sign extension
            If GetBit(value(startIndex + 2), 7) Then
                bSignExtend = &HFF
            Else
                bSignExtend = &H0
            End If
            ' When bit 7 of the third byte is set the top byte is filled with FF, so ToInt32
            ' yields the negative 24-bit value; FE FF FF gives -2.
            Dim nValue As Single = BitConverter.ToInt32(New Byte() {value(startIndex), value(startIndex + 1), value(startIndex + 2), bSignExtend}, 0)
            Dim nExp As Single = value(startIndex + 3).ToSByte
            Return nValue * (Math.Pow(10, nExp))
        End Function

        ' Converte il numero 
        Public Function SignedMesurementToBytes(ByVal value As Single) As Byte()
            Dim bRet(3) As Byte
            ' Siamo un po' stretti con i bit
            ' 3 byte per il contenuto con segno e 1 byte per l'esponente componendo un fattore di 10 con esponente positivo
            Dim maxValue As Decimal = 8388607       ' 2^23 - 1
            ' Magnitude is kept below 2^23 so that its negation still fits a 24-bit two's
            ' complement field.
            Dim decimalValue As Decimal = Math.Abs(value)
            Dim dExp = 0

            If (decimalValue >= maxValue) Then
                While (decimalValue >= maxValue)
                    dExp += 1
                    If (dExp >= 127) Then
                        Return bRet
                    End If
                    decimalValue = decimalValue / 10
                End While
            ElseIf (decimalValue < maxValue) Then
                While (decimalValue * 10 < maxValue)
                    dExp -= 1
                    ' Sicurezza per non andare sotto il limite di byte (non dovrebbe accadere)
                    If (dExp <= -128) Then
                        Return bRet
                    End If
                    decimalValue = decimalValue * 10
                End While
            End If

            ' abbiamo adeguato Esponente e mantissa affinche la mantissa sia bella tonda e 
            '  X 10 elevato 
            Dim intValue As Integer = Convert.ToInt32(decimalValue)
            ' aggiungiamo il segno negativo (siccome e' signed vale la formula del complemento a 2
            If value < 0 Then
                intValue = -intValue
            End If
            bRet = BitConverter.GetBytes(intValue)
            ' For negatives GetBytes puts FF in byte 3, which the exponent replaces; bytes 0 to 2
            ' keep the mantissa. Example: -1.5 gives mantissa -1500000, exponent -6.
            bRet(3) = CSByte(dExp).ToByte()

            Return bRet

        End Function
    End Module
End Namespace
