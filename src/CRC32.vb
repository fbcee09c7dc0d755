Option Strict On

Public Class CRC32
    Private Const BUFFER_SIZE As Integer = 1024
    Private crc32Table() As Integer

    Public Function GetCrc32(ByRef stream As System.IO.Stream) As Integer
        Dim crc32Result As Integer = &HFFFFFFFF
        Dim buffer(BUFFER_SIZE) As Byte
        Dim readSize As Integer = BUFFER_SIZE
        ' Reading starts wherever the stream is positioned and continues until Read returns 0, so
        ' only the bytes from there to the end are checksummed.
        Dim count As Integer = stream.Read(buffer, 0, readSize)
        Dim i As Integer
        Dim iLookup As Integer

        Do While (count > 0)
            For i = 0 To count - 1
                iLookup = (crc32Result And &HFF) Xor buffer(i)
                ' Integer is signed, so a plain shift would drag the sign bit in. Clearing the low
                ' byte, dividing by &H100 and masking to 24 bits gives an unsigned shift right by
                ' 8. For example, &HFFFFFF00 (-256) \ &H100 = -1, and -1 And &HFFFFFF = &HFFFFFF.
                crc32Result = ((crc32Result And &HFFFFFF00) \ &H100) And &HFFFFFF
                crc32Result = crc32Result Xor crc32Table(iLookup)
            Next i
            count = stream.Read(buffer, 0, readSize)
        Loop

        Return Not (crc32Result)
    End Function


    Public Sub New()
        Const dwPolynomial As Integer = &HEDB88320
        Dim i, j As Integer
        Dim dwCrc As Integer

        ' The table gets 257 slots, but only 0–255 are filled and read, because iLookup is always
        ' a byte value.
        ReDim crc32Table(256)

        For i = 0 To 255
            dwCrc = i
            For j = 8 To 1 Step -1
                If (dwCrc And 1) <> 0 Then
                    ' Dividing by 2 after clearing bit 0, then masking with &H7FFFFFFF, acts as an
                    ' unsigned shift right by 1 on a signed Integer.
                    dwCrc = ((dwCrc And &HFFFFFFFE) \ 2) And &H7FFFFFFF
                    dwCrc = dwCrc Xor dwPolynomial
                Else
                    dwCrc = ((dwCrc And &HFFFFFFFE) \ 2) And &H7FFFFFFF
                End If
            Next j
            crc32Table(i) = dwCrc
        Next i
    End Sub
End Class
