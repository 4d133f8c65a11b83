Imports C1.C1Zip

Namespace ZipDecryption
''' <summary>
''' The traditional PKWARE encryption of one entry's data, keyed by the password of the entry's
''' archive. Reading decrypts what the base stream holds; writing encrypts into the base stream.
''' Every byte is passed on at once, nothing is buffered. Closing closes the base stream.
''' </summary>
Friend Class ZipEntryDecryptStream
    Inherits IO.Stream

    Private baseStream As IO.Stream
    Private entry As C1ZipEntry
    ' The three 32-bit keys, held unsigned in Longs.
    Private key0 As Long = 305419896L
    Private key1 As Long = 591751049L
    Private key2 As Long = 878082192L

    Friend Sub New(ByVal entry As C1ZipEntry, ByVal stream As IO.Stream)
        Me.entry = entry
        baseStream = stream
        For Each b As Byte In EncodingCache.Encoding.GetBytes(entry.Owner.Password)
            UpdateKeys(b)
        Next
    End Sub

    ''' <summary>
    ''' Fills header with the 12-byte encryption header, already encrypted: 11 random bytes and the
    ''' check byte, which is bits 24 to 31 of value (the CRC, or the DOS time shifted left by 16).
    ''' The caller writes it to the base stream before the data.
    ''' </summary>
    Friend Sub WriteEncryptionHeader(ByVal value As Long, ByVal header() As Byte)
        Using random As Security.Cryptography.RandomNumberGenerator = Security.Cryptography.RandomNumberGenerator.Create()
            random.GetBytes(header)
        End Using
        header(11) = CByte((value >> 24) And &HFFL)
        For i As Integer = 0 To 11
            header(i) = Encrypt(header(i))
        Next
    End Sub

    ''' <summary>
    ''' Reads and decrypts the 12-byte header and tells whether its check byte fits the entry: the
    ''' high byte of the DOS time when the entry has a data descriptor (flag bit 3), otherwise the
    ''' high byte of the CRC. A wrong password still passes one time in 256.
    ''' </summary>
    Friend Function ReadEncryptionHeader() As Boolean
        Dim header(11) As Byte
        Dim total As Integer = 0
        While total < 12
            Dim n As Integer = Read(header, total, 12 - total)
            If n = 0 Then Return False
            total += n
        End While
        Dim check As Integer = If(entry.HasDataDescriptor, (entry.ModifiedTime >> 8) And &HFF, (entry.CRC32 >> 24) And &HFF)
        Return header(11) = check
    End Function

    Private Sub UpdateKeys(ByVal plain As Integer)
        key0 = Checksums.Crc32.UpdateByte(key0, plain)
        key1 = ((key1 + (key0 And &HFFL)) * 134775813L + 1L) And &HFFFFFFFFL
        key2 = Checksums.Crc32.UpdateByte(key2, CInt(key1 >> 24))
    End Sub

    Private Function KeyByte() As Integer
        Dim t As Long = (key2 Or 2L) And &HFFFFL
        Return CInt(((t * (t Xor 1L)) >> 8) And &HFFL)
    End Function

    Private Function Encrypt(ByVal plain As Byte) As Byte
        Dim result As Byte = CByte(plain Xor KeyByte())
        UpdateKeys(plain)
        Return result
    End Function

    Public Overrides Function Read(ByVal buffer() As Byte, ByVal offset As Integer, ByVal count As Integer) As Integer
        Dim n As Integer = baseStream.Read(buffer, offset, count)
        For i As Integer = offset To offset + n - 1
            buffer(i) = CByte(buffer(i) Xor KeyByte())
            UpdateKeys(buffer(i))
        Next
        Return n
    End Function

    Public Overrides Sub Write(ByVal buffer() As Byte, ByVal offset As Integer, ByVal count As Integer)
        Dim encrypted(count - 1) As Byte
        For i As Integer = 0 To count - 1
            encrypted(i) = Encrypt(buffer(offset + i))
        Next
        baseStream.Write(encrypted, 0, count)
    End Sub

    Public Overrides Sub Close()
        baseStream.Close()
        MyBase.Close()
    End Sub

    Public Overrides Sub Flush()
        baseStream.Flush()
    End Sub

    Public Overrides ReadOnly Property CanRead() As Boolean
        Get
            Return baseStream.CanRead
        End Get
    End Property
    Public Overrides ReadOnly Property CanSeek() As Boolean
        Get
            Return False
        End Get
    End Property
    Public Overrides ReadOnly Property CanWrite() As Boolean
        Get
            Return baseStream.CanWrite
        End Get
    End Property
    Public Overrides ReadOnly Property Length() As Long
        Get
            Throw C1ZipFile.NotSupported("Seek not supported. ")
        End Get
    End Property
    Public Overrides Property Position() As Long
        Get
            Throw C1ZipFile.NotSupported("Seek not supported. ")
        End Get
        Set(ByVal value As Long)
            Throw C1ZipFile.NotSupported("Seek not supported. ")
        End Set
    End Property
    Public Overrides Function Seek(ByVal offset As Long, ByVal origin As IO.SeekOrigin) As Long
        Throw C1ZipFile.NotSupported("Seek not supported. ")
    End Function
    Public Overrides Sub SetLength(ByVal value As Long)
        Throw C1ZipFile.NotSupported("SetLength not supported.")
    End Sub
End Class
End Namespace
