Namespace Checksums
''' <summary>
''' The CRC-32 of the zip format (reflected polynomial &amp;HEDB88320), kept in a Long that holds
''' the unsigned 32-bit value.
''' </summary>
Friend Class Crc32
    Inherits ICrc32

    Private Shared ReadOnly table() As Long = BuildTable()

    Private Shared Function BuildTable() As Long()
        Dim t(255) As Long
        For n As Integer = 0 To 255
            Dim c As Long = n
            For k As Integer = 1 To 8
                c = If((c And 1L) <> 0, &HEDB88320L Xor (c >> 1), c >> 1)
            Next
            t(n) = c
        Next
        Return t
    End Function

    ''' <summary>
    ''' One byte through the CRC register, without the inversion at the start and the end. The key
    ''' update of the traditional zip encryption uses this form.
    ''' </summary>
    Friend Shared Function UpdateByte(ByVal crc As Long, ByVal value As Integer) As Long
        Return table(CInt((crc Xor value) And &HFFL)) Xor (crc >> 8)
    End Function

    ''' <summary>
    ''' Continues the CRC crc (0 to start) over count bytes of buffer from offset and returns it.
    ''' Example: "123456789" from 0 gives &amp;HCBF43926.
    ''' </summary>
    Public Function ComputeChecksum(ByVal crc As Long, ByVal buffer() As Byte, ByVal offset As Integer, ByVal count As Integer) As Long
        Dim c As Long = (crc And &HFFFFFFFFL) Xor &HFFFFFFFFL
        For i As Integer = offset To offset + count - 1
            c = UpdateByte(c, buffer(i))
        Next
        Return c Xor &HFFFFFFFFL
    End Function
End Class
End Namespace
