Namespace Utils

    ''' <summary>
    ''' Lettura e scrittura di un singolo bit di un byte o di un registro a 16 bit.
    ''' </summary>
    Public Module BitUtils

        Public Function GetBit(ByVal value As Byte, ByVal bit As Integer) As Boolean
            ' Bits count from 0 at the least significant end: for bit 3 the mask is 8, so value 12
            ' (1100b) gives True.
            Return (value And (1 << bit)) <> 0
        End Function

        Public Function GetBit(ByVal value As Short, ByVal bit As Integer) As Boolean
            ' CInt sign-extends, so bit 15 reads the sign: -32768 gives True.
            Return (CInt(value) And (1 << bit)) <> 0
        End Function

        Public Sub SetBit(ByRef value As Byte, ByVal bit As Integer, ByVal state As Boolean)
            If state Then
                ' bit must be 0 to 7; bit 8 gives a result above 255 and CByte throws
                ' OverflowException.
                value = CByte(value Or (1 << bit))
            Else
                ' Clearing bit 0 of 255: 255 And Not 1 = 254.
                value = CByte(value And Not (1 << bit) And &HFF)
            End If
        End Sub

        Public Sub SetBit(ByRef value As Short, ByVal bit As Integer, ByVal state As Boolean)
            ' Masking keeps the 16-bit pattern of a negative Short as 0 to 65535.
            Dim v As Integer = CInt(value) And &HFFFF
            If state Then
                v = v Or (1 << bit)
            Else
                v = v And Not (1 << bit)
            End If
            ' Back to the signed range: setting bit 15 on 0 gives 32768, which is stored as
            ' -32768.
            value = CShort(If(v > &H7FFF, v - &H10000, v))
        End Sub

    End Module

End Namespace
