' Computes an Adler-32 checksum over byte ranges and keeps the running result in adlerValue
' between calls. ComputeChecksum decides whether to restart, then feeds the range to Update and
' returns the stored value. Update does all the arithmetic on two 16-bit sums packed into one
' Long.
Namespace Checksums
Partial Friend Class Adler32
    Inherits ICrc32

    ''' <summary>
    ''' Largest prime below 65536; both running sums are reduced modulo it.
    ''' </summary>
    Private Const AdlerBase As Integer = 65521
    ''' <summary>
    ''' Most bytes summed between reductions; after each block of up to this many bytes, both sums
    ''' are taken modulo AdlerBase, as standard Adler-32 does to keep them small.
    ''' </summary>
    Private Const MaxBlockLength As Integer = 5552
    ''' <summary>
    ''' Packed state: s1 in the low 16 bits and s2 in the high 16 bits, starting from the Adler-32
    ''' initial value 1.
    ''' </summary>
    Private adlerValue As Long = 1

    ''' <summary>
    ''' A value of 1 or a Nothing buffer calls Reset first. Any other value continues from the
    ''' stored adlerValue instead of seeding from value, and a Nothing buffer returns the value
    ''' after Reset without updating.
    ''' </summary>
    Public Function ComputeChecksum(ByVal value As Long, ByVal buf() As Byte, ByVal index As Integer, ByVal len As Integer) As Long
        If value = 1L OrElse buf Is Nothing Then
            Reset()
        End If

        If buf IsNot Nothing Then
            Update(buf, index, len)
        End If

        Return GetValue()
    End Function

    Private Function GetValue() As Long
        Return adlerValue
    End Function

    Private Sub Update(ByVal b() As Byte, ByVal off As Integer, ByVal len As Integer)
        If b Is Nothing OrElse off < 0 OrElse len < 0 OrElse (off + len > b.Length) Then
            Throw New ArgumentException(ZipDecryption.MessageLocalizer.Localize("Bad parameters in call to Adler.update."))
        End If
        ' Example: from 1, adding the single byte 97 gives s1 = 98 and s2 = 98, so adlerValue
        ' becomes 98 << 16 Or 98.
        Dim s1 As Long = adlerValue And &HFFFFL
        Dim s2 As Long = (adlerValue >> 16) And &HFFFFL
        Dim k As Integer
        Dim i As Integer = off
        Dim n As Integer = len

        While n > 0
            k = If(n < MaxBlockLength, n, MaxBlockLength) ' avoid overflow
            n -= k
            While k >= 16
                ' unroll loop to speed things up
                s2 += InlineAssignHelper(s1, s1 + (b(i) And &HFF)) : i += 1
                s2 += InlineAssignHelper(s1, s1 + (b(i) And &HFF)) : i += 1
                s2 += InlineAssignHelper(s1, s1 + (b(i) And &HFF)) : i += 1
                s2 += InlineAssignHelper(s1, s1 + (b(i) And &HFF)) : i += 1
                s2 += InlineAssignHelper(s1, s1 + (b(i) And &HFF)) : i += 1
                s2 += InlineAssignHelper(s1, s1 + (b(i) And &HFF)) : i += 1
                s2 += InlineAssignHelper(s1, s1 + (b(i) And &HFF)) : i += 1
                s2 += InlineAssignHelper(s1, s1 + (b(i) And &HFF)) : i += 1
                s2 += InlineAssignHelper(s1, s1 + (b(i) And &HFF)) : i += 1
                s2 += InlineAssignHelper(s1, s1 + (b(i) And &HFF)) : i += 1
                s2 += InlineAssignHelper(s1, s1 + (b(i) And &HFF)) : i += 1
                s2 += InlineAssignHelper(s1, s1 + (b(i) And &HFF)) : i += 1
                s2 += InlineAssignHelper(s1, s1 + (b(i) And &HFF)) : i += 1
                s2 += InlineAssignHelper(s1, s1 + (b(i) And &HFF)) : i += 1
                s2 += InlineAssignHelper(s1, s1 + (b(i) And &HFF)) : i += 1
                s2 += InlineAssignHelper(s1, s1 + (b(i) And &HFF)) : i += 1
                k -= 16
            End While

            While k <> 0
                s2 += InlineAssignHelper(s1, s1 + (b(i) And &HFF)) : i += 1
                k -= 1
            End While

            s1 = s1 Mod AdlerBase
            s2 = s2 Mod AdlerBase
        End While

        adlerValue = (s2 << 16) Or s1
    End Sub
    ''' <summary>
    ''' Assigns value to target and returns it, so s1 is updated before its new value is added to
    ''' s2.
    ''' </summary>
    Private Shared Function InlineAssignHelper(Of T)(ByRef target As T, ByVal value As T) As T
        target = value
        Return value
    End Function
End Class
End Namespace
