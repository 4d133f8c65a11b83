Imports System.IO
Imports System.IO.Compression

Namespace C1.C1Zip
    ''' <summary>
    ''' Deflates what is written into a base stream as raw deflate data (zip method 8, no zlib
    ''' header) and keeps the CRC32 and both sizes of it. The framework's DeflateStream does the
    ''' deflating.
    ''' </summary>
    Friend Class C1ZStreamWriter
        Inherits Stream

        Private baseStreamValue As Stream
        Private deflater As DeflateStream
        Private crc As New Checksums.Crc32
        Private crcValue As Long
        Private startPosition As Long
        Private compressedSize As Long
        Private uncompressedSize As Long
        ' While True, Close also closes the base stream.
        Friend OwnsBaseStream As Boolean

        ' The base stream must be seekable: the compressed size is the distance it moved. No zlib
        ' header (nor its Adler32) is written here, so zlibHeader must be False.
        Friend Sub InitializeStream(ByVal baseStream As Stream, ByVal level As CompressionLevelEnum, ByVal zlibHeader As Boolean, ByVal ownsBase As Boolean)
            If zlibHeader Then Throw New NotSupportedException()
            baseStreamValue = baseStream
            OwnsBaseStream = ownsBase
            startPosition = baseStream.Position
            ' The framework knows three levels: BestCompression and the default both give Optimal.
            Dim frameworkLevel As CompressionLevel = CompressionLevel.Optimal
            If level = CompressionLevelEnum.NoCompression Then
                frameworkLevel = CompressionLevel.NoCompression
            ElseIf level = CompressionLevelEnum.BestSpeed Then
                frameworkLevel = CompressionLevel.Fastest
            End If
            deflater = New DeflateStream(baseStream, frameworkLevel, True)
        End Sub

        Friend ReadOnly Property BaseStream() As Stream
            Get
                Return baseStreamValue
            End Get
        End Property
        ' Bytes the deflater wrote to the base stream; final after Close.
        Friend ReadOnly Property SizeCompressedLong() As Long
            Get
                Return compressedSize
            End Get
        End Property
        Friend ReadOnly Property SizeUncompressedLong() As Long
            Get
                Return uncompressedSize
            End Get
        End Property
        ' CRC32 of the bytes written, as the signed value the headers store.
        Friend ReadOnly Property Checksum() As Int32
            Get
                Return CInt((crcValue Xor &H80000000L) - &H80000000L)
            End Get
        End Property

        Public Overrides Sub Write(ByVal buffer() As Byte, ByVal offset As Integer, ByVal count As Integer)
            crcValue = crc.ComputeChecksum(crcValue, buffer, offset, count)
            uncompressedSize += count
            deflater.Write(buffer, offset, count)
        End Sub

        ''' <summary>
        ''' Ends the deflate data, fixes the compressed size and, if it owns it, closes the base
        ''' stream. A second call does nothing more.
        ''' </summary>
        Public Overrides Sub Close()
            If deflater IsNot Nothing Then
                deflater.Close()
                deflater = Nothing
                ' For no input the deflater writes nothing, which is no deflate data; 3, 0 is an
                ' empty final block.
                If baseStreamValue.Position = startPosition Then baseStreamValue.Write(New Byte() {3, 0}, 0, 2)
                compressedSize = baseStreamValue.Position - startPosition
                If OwnsBaseStream Then baseStreamValue.Close()
            End If
            MyBase.Close()
        End Sub

        Public Overrides Sub Flush()
            deflater.Flush()
        End Sub

        Public Overrides ReadOnly Property CanRead() As Boolean
            Get
                Return False
            End Get
        End Property
        Public Overrides ReadOnly Property CanSeek() As Boolean
            Get
                Return False
            End Get
        End Property
        Public Overrides ReadOnly Property CanWrite() As Boolean
            Get
                Return deflater IsNot Nothing
            End Get
        End Property
        Public Overrides ReadOnly Property Length() As Long
            Get
                Return uncompressedSize
            End Get
        End Property
        Public Overrides Property Position() As Long
            Get
                Return uncompressedSize
            End Get
            Set(ByVal value As Long)
                Throw C1ZipFile.NotSupported("Seek not supported. ")
            End Set
        End Property
        Public Overrides Function Read(ByVal buffer() As Byte, ByVal offset As Integer, ByVal count As Integer) As Integer
            Throw C1ZipFile.NotSupported("Read not supported.")
        End Function
        Public Overrides Function Seek(ByVal offset As Long, ByVal origin As SeekOrigin) As Long
            Throw C1ZipFile.NotSupported("Seek not supported. ")
        End Function
        Public Overrides Sub SetLength(ByVal value As Long)
            Throw C1ZipFile.NotSupported("SetLength not supported.")
        End Sub
    End Class
End Namespace
