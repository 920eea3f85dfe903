''' <summary>
''' CRC-16/CCITT-FALSE: polynomial &amp;H1021, initial value &amp;HFFFF, no reflection, no final
''' XOR. The check value of the ASCII bytes "123456789" is &amp;H29B1.
''' </summary>
Public Class CRC_16

    Public Shared Function ComputeCRC(ByVal data As Byte()) As UShort
        Dim crc As Integer = &HFFFF
        For Each b As Byte In data
            crc = crc Xor (CInt(b) << 8)
            For bit As Integer = 0 To 7
                If (crc And &H8000) <> 0 Then
                    crc = ((crc << 1) Xor &H1021) And &HFFFF
                Else
                    crc = (crc << 1) And &HFFFF
                End If
            Next
        Next
        Return CUShort(crc)
    End Function

End Class
