' Models one stored file or folder of a zip archive, plus a collection that fronts the owning
' archive's entry list. Each C1ZipEntry keeps the raw header fields in the little-endian layout
' that BinaryReader and BinaryWriter use. ReadCentralHeader fills them from the central directory,
' and ReadLocalHeader then seeks to the entry's local header using the offset found there.
' ParseExtraField replaces any 32-bit value set to 0xFFFFFFFF with its ZIP64 value. For writing,
' Initialize sets defaults for a new entry, PrepareZip64Extra builds the ZIP64 block when a value
' outgrows 32 bits, and the two Write methods emit headers with such values clamped to the marker.
' Most public operations on an entry or on C1ZipEntryCollection check their arguments and then
' delegate to the owning C1ZipFile, so all of them share that archive's state.
Option Strict On

Imports System.IO

Namespace C1.C1Zip
    ''' <summary>
    ''' Represents single entry in C1ZipFile.
    ''' </summary>
    ''' <remarks>
    ''' A zip entry represents a file or folder that is inside of zip file. Entries are
    ''' most commonly created when compressing new files, and obtained in bulk by
    ''' the C1ZipFile.Extract method when extracting existing zip files.  In either case, 
    ''' the application program need not create or configure entry instances directly.
    ''' </remarks>
    Public Class C1ZipEntry

        ''' <summary>
        ''' Entries are created only inside the assembly and are bound to one archive for life,
        ''' because most members below forward work to that owner.
        ''' </summary>
        Friend Sub New(ByVal parentFile As C1ZipFile)
            Owner = parentFile
        End Sub
        ''' <summary>
        ''' The archive this entry belongs to; it supplies BaseOffset, CompressionLevel, Password
        ''' and the OpenReader, Extract, Remove and comment operations.
        ''' </summary>
        Friend Owner As C1ZipFile
#Region " local file header fields "
        ''' <summary>
        ''' Present only in the central header, so ReadLocalHeader never touches it; it is set by
        ''' ReadCentralHeader, Initialize and PrepareZip64Extra.
        ''' </summary>
        Friend VersionMadeBy As Int16
        ' offset: 4
        Friend VersionNeeded As Int16
        ' offset: 6
        Friend Flags As Int16
        ' offset: 8
        Friend CompressionMethod As Int16
        ' offset: 10
        Friend ModifiedTime As Int16
        ' offset: 12
        Friend ModifiedDate As Int16
        ' offset: 14
        Friend CrcValue As Int32
        ' offset: 18
        Friend CompressedSizeRaw As Int64
        ' offset: 22
        Friend UncompressedSizeRaw As Int64
        ' offset: 26
        Friend NameLength As Int16
        ' offset: 28
        Friend ExtraLength As Int16
#End Region

#Region " central directory fields "
        ' offset: 32
        Friend CommentLength As Int16
        ' offset: 34
        Friend DiskNumberStart As Int16
        ' offset: 36
        Friend InternalAttributes As Int16
        ' offset: 38
        Friend ExternalAttributes As Int32
        ' offset: 42
        Friend LocalHeaderOffset As Int64
        ' offset: 46
        ' file name (variable) 
        'extra field (variable)
        'file comment (variable)
#End Region

#Region " data elements "
        ''' <summary>
        ''' Entry path using '/' separators once it has passed through Initialize; read from the
        ''' central header when opening an archive.
        ''' </summary>
        Friend EntryName As String
        ''' <summary>
        ''' Raw extra-field blocks as stored on disk, each a 2-byte id, a 2-byte size and that many
        ''' data bytes; written back as is whenever ExtraLength is positive.
        ''' </summary>
        Friend ExtraData As Byte()
        ''' <summary>
        ''' Never null after ReadCentralHeader or Initialize, which matters because
        ''' WriteCentralHeader encodes it without a check.
        ''' </summary>
        Friend CommentText As String
#End Region

#Region " constants "
        ''' <summary>
        ''' Fixed part of a central directory record, signature included; name, extra and comment
        ''' bytes come after it.
        ''' </summary>
        Friend Const CentralHeaderSize As Integer = 46
        ''' <summary>
        ''' Fixed part of a local header, signature included; only the name and extra bytes follow,
        ''' because local headers carry no comment.
        ''' </summary>
        Friend Const LocalHeaderSize As Integer = 30
        ''' <summary>
        ''' Header id of the ZIP64 extended information block in the extra field.
        ''' </summary>
        Friend Const Zip64ExtraId As UInt16 = 1
#End Region

#Region " object model "
        ''' <summary>
        ''' Gets a string that represents a stored file.
        ''' </summary>
        Public ReadOnly Property FileName() As String
            Get
                Return EntryName
            End Get
        End Property
        ''' <summary>
        ''' Gets the size of the uncompressed file entry data, as stored in the Zip file.
        ''' </summary>
        ''' <value>The size as an integer; use SizeUncompressedLong for entries
        ''' larger than 2 gigabytes.</value>
        Public ReadOnly Property SizeUncompressed() As Integer
            Get
                ' Raw sizes are 64-bit so that ZIP64 entries fit; this narrow view refuses
                ' anything above Int32.MaxValue rather than wrapping to a negative number.
                Const maxSize As Int64 = Int32.MaxValue
                If UncompressedSizeRaw > maxSize Then
                    Dim message As String = ZipDecryption.MessageLocalizer.Localize("Size is too large to be represented as an Int32, use SizeUncompressedLong instead.")
                    Throw New ZipFileException(message, FileName)
                End If
                Return CInt(UncompressedSizeRaw)
            End Get
        End Property
        ''' <summary>
        ''' Gets the size of the compressed file Entry data, as stored in the Zip file.
        ''' </summary>
        ''' <value>The size as an integer; use SizeCompressedLong for entries
        ''' larger than 2 gigabytes.</value>
        Public ReadOnly Property SizeCompressed() As Integer
            Get
                ' Same guard as SizeUncompressed, applied to the compressed size.
                Const maxSize As Int64 = Int32.MaxValue
                If CompressedSizeRaw > maxSize Then
                    Dim message As String = ZipDecryption.MessageLocalizer.Localize("Size is too large to be represented as an Int32, use SizeCompressedLong instead.")
                    Throw New ZipFileException(message, FileName)
                End If
                Return CInt(CompressedSizeRaw)
            End Get
        End Property
        ''' <summary>
        ''' Gets the size of the uncompressed file entry data, as stored in the Zip file.
        ''' </summary>
        Public ReadOnly Property SizeUncompressedLong() As Int64
            Get
                Return UncompressedSizeRaw
            End Get
        End Property
        ''' <summary>
        ''' Gets the size of the compressed file entry data, as stored in the Zip file.
        ''' </summary>
        Public ReadOnly Property SizeCompressedLong() As Int64
            Get
                Return CompressedSizeRaw
            End Get
        End Property
        ''' <summary>
        ''' Gets the CRC32 of the uncompressed data for this ZipEntry.
        ''' </summary>
        ''' <value>CRC32.</value>
        Public ReadOnly Property CRC32() As Int32
            Get
                Return CrcValue
            End Get
        End Property
        ''' <summary>
        ''' Gets the file's last modification time in the zip file.
        ''' </summary>
        Public ReadOnly Property [Date]() As DateTime
            Get
                ' Decodes the packed DOS date and time words; a stored value that does not form a
                ' valid calendar date comes back as DateTime.MinValue.
                Return DosToDateTime(ModifiedDate, ModifiedTime)
            End Get
        End Property
        ''' <summary>
        ''' A Comment associated with this entry.
        ''' </summary>
        ''' <value>A string representing the comment attached to the ZipEntry.</value>
        Public Property Comment() As String
            Get
                Return CommentText
            End Get
            Set(ByVal value As String)
                ' Assigning routes through the owner so the archive itself is updated; CommentText
                ' changes only if the owner writes it back.
                Owner.SetEntryComment(FileName, value)
            End Set
        End Property
        ''' <summary>
        ''' Gets the attributes of the entry as they are recorded in the ZIP file.
        ''' </summary>
        Public ReadOnly Property Attributes() As IO.FileAttributes
            Get
                ' The 32-bit external attribute word is cast straight to FileAttributes, so on
                ' Windows-made archives the low bits line up with the DOS attribute flags.
                Return CType(ExternalAttributes, IO.FileAttributes)
            End Get
        End Property
        ''' <summary>
        ''' Returns true if the entry is protected with a password.
        ''' </summary>
        Public ReadOnly Property IsEncrypted() As Boolean
            Get
                ' Bit 0 of the general purpose flags marks an encrypted entry; SetFlags sets it
                ' for new entries whenever the owner has a password.
                Return (Flags And &H1) <> 0
            End Get
        End Property
        ''' <summary>
        ''' Verifies if CRC32 of the uncompressed data matches the stored one.
        ''' </summary>
        ''' <returns>Returns True if CRC32 is correct and False otherwise.</returns>
        Public Function CheckCRC32() As Boolean
            ' Holds the running CRC as a 64-bit value; only its low 32 bits are compared at the
            ' end.
            Dim crcResult As Int64 = 0
            Dim reader As Stream = Nothing
            Try
                ' The reader yields decompressed data, so the checksum is taken over the original
                ' bytes, as the stored CRC is.
                reader = OpenReader()
                Dim crc As New Checksums.Crc32
                Dim remaining As Int64 = UncompressedSizeRaw
                ' A 256 KiB buffer, since a VB array bound is the last index: 262143 gives 262144
                ' bytes.
                Dim buffer(262143) As Byte
                ' Reads at most UncompressedSizeRaw bytes. A stream that ends early stops the
                ' loop, leaving a checksum of partial data that will normally not match.
                While (remaining > 0)
                    ' Math.Min keeps the request within both the buffer and the remaining count,
                    ' so the narrowing CInt cannot overflow.
                    Dim toRead As Integer = CInt(Math.Min(buffer.Length, remaining))
                    Dim bytesRead As Integer = reader.Read(buffer, 0, toRead)
                    If (bytesRead = 0) Then
                        Exit While
                    End If
                    remaining -= bytesRead
                    ' Each call continues from the previous result, so feeding the data in chunks
                    ' gives the same CRC as one pass over the whole entry.
                    crcResult = crc.ComputeChecksum(crcResult, buffer, 0, bytesRead)
                End While
            Catch
                crcResult = CLng(CrcValue) + 1
                ' Read or decompression errors reach the caller; the Finally block still closes
                ' the reader first.
                Throw
            Finally
                If (reader IsNot Nothing) Then
                    reader.Close()
                End If
            End Try
            ' Both sides are masked to 32 bits so that a negative stored Int32 CRC compares equal
            ' to the unsigned value the checksum produces.
            Return ((crcResult And &HFFFFFFFFL) = (CLng(CrcValue) And &HFFFFFFFFL))
        End Function
        ''' <summary>
        ''' Verifies if password is correct. 
        ''' </summary>
        ''' <returns>Returns true if password is correct.</returns>
        ''' <seealso cref="C1ZipFile.Password"/>
        Public Function CheckPassword() As Boolean
            ' Validation is done by the owner against its current Password.
            Return Owner.CheckPassword(Me)
        End Function
        ''' <summary>
        ''' Opens Stream to decompress and read single entry from Zip file.
        ''' </summary>
        ''' <returns>A Stream to provide decompressed data from the entry.</returns>
        ''' <seealso cref="Extract"/>
        Public Function OpenReader() As Stream
            ' The caller owns the returned stream and must close it, as CheckCRC32 does.
            Return Owner.OpenReader(Me)
        End Function
        ''' <summary>
        ''' Decompress entry to destination 
        ''' </summary>
        ''' <param name="destFileName">Destination file name.</param>
        ''' <remarks>
        ''' <p>This method extracts the content of the entry and saves 
        ''' it to the file location specified by destFileName. </p>
        ''' </remarks>
        Public Sub Extract(ByVal destFileName As String)
            ' Delegates to the owner, which decides how the destination file is created and
            ' written.
            Owner.Extract(Me, destFileName)
        End Sub
        ''' <summary>
        ''' Removes this entry from the Zip archive.
        ''' </summary>
        Public Sub Remove()
            ' After this call the entry should not be used, because the owner has taken it out of
            ' its list.
            Owner.Remove(Me)
        End Sub
#End Region

#Region "serialization code"

#Region "read code"
        ''' <summary>
        ''' Reads the local header of this entry.
        ''' </summary>
        ''' <param name="fs">Stream of the zip file.</param>
        ''' <returns>Returns False if the header signature does not match.</returns>
        Friend Function ReadLocalHeader(ByVal fs As Stream) As Boolean
            ' Stream position: to the beginning of this entry's local header
            fs.Position = Owner.BaseOffset + Me.LocalHeaderOffset
            ' Not wrapped in Using: disposing a BinaryReader closes the underlying stream, which
            ' the caller still needs.
            Dim br As New BinaryReader(fs)

            ' Check sanity:
            Dim signature() As Byte = br.ReadBytes(LocalHeaderSignature.Length)
            ' A short read or a wrong signature returns False instead of throwing, so the caller
            ' decides how to treat a bad header.
            If (signature.Length <> LocalHeaderSignature.Length) OrElse (Not C1ZipFile.MatchesSignatureAt(signature, LocalHeaderSignature, 0)) Then
                Return False
            End If
            ' OK, now read it:
            Me.VersionNeeded = br.ReadInt16()
            Me.Flags = br.ReadInt16()
            Me.CompressionMethod = br.ReadInt16()
            Me.ModifiedTime = br.ReadInt16()
            Me.ModifiedDate = br.ReadInt16()
            ' Held in locals first, because these three values are applied only when no data
            ' descriptor follows the data.
            Dim crc As Integer = br.ReadInt32()
            ' these are not allowed to be 64 bits in the local file entry header
            Dim compressedSize As UInt32 = br.ReadUInt32()
            ' Stored as unsigned so a 0xFFFFFFFF ZIP64 marker stays distinguishable and is not
            ' read as -1.
            Dim uncompressedSize As UInt32 = br.ReadUInt32()
            Me.NameLength = br.ReadInt16()
            Me.ExtraLength = br.ReadInt16()

            ' With bit 3 set, the local header CRC and sizes are normally zero and the real values
            ' follow the data. The values already taken from the central header are then kept.
            If (Not HasDataDescriptor) Then
                ' without a data descriptor the local header holds the actual values
                If (crc <> 0) Then
                    Me.CrcValue = crc
                End If
                ' 0xFFFFFFFF means the real size sits in the ZIP64 extra field. Skipping the
                ' assignment keeps the central directory value; ParseExtraField checks for that
                ' marker in the raw fields.
                If (compressedSize <> UInt32.MaxValue) Then
                    Me.CompressedSizeRaw = compressedSize
                End If
                If (uncompressedSize <> UInt32.MaxValue) Then
                    Me.UncompressedSizeRaw = uncompressedSize
                End If
            End If

            ' The file name comes before the extra field.
            br.ReadBytes(Me.NameLength)
            If (Me.ExtraLength > 0) Then
                Me.ExtraData = br.ReadBytes(Me.ExtraLength)
                ' Runs against the field values as they now stand, so a 0xFFFFFFFF size taken from
                ' either header is replaced by its 64-bit value.
                ParseExtraField()
            End If
            Return True
        End Function
        ''' <summary>
        ''' Walks the extra-field blocks. For the ZIP64 block it reads an 8-byte value only for each
        ''' of uncompressed size, compressed size and header offset that still holds 0xFFFFFFFF, in
        ''' that order, and skips any other block by its size.
        ''' </summary>
        Private Sub ParseExtraField()
            ' Four bytes hold just one block's id and size, with no data, so there is nothing to
            ' pick up from anything that short.
            If ExtraData Is Nothing OrElse ExtraData.Length <= 4 Then
                Return
            End If
            Using extraStream As New IO.MemoryStream(ExtraData)
                Dim reader As New IO.BinaryReader(extraStream)
                While (reader.PeekChar() > -1)
                    Dim headerId As UInt16 = reader.ReadUInt16()
                    Dim dataSize As UInt16 = reader.ReadUInt16()
                    If (headerId = Zip64ExtraId) Then
                        ' The ZIP64 block can hold at most three 8-byte values and a 4-byte disk
                        ' number, which is 28 bytes; anything larger is reported as corrupt.
                        If (dataSize > 28) Then
                            Dim message As String = ZipDecryption.MessageLocalizer.Localize("Inconsistent datasize for ZIP64 extra field.")
                            Throw New ZipFileException(message, FileName)
                        End If
                        ' Each value is present only when its 32-bit field holds the marker. For
                        ' example, if just the compressed size is 0xFFFFFFFF, the block's first 8
                        ' bytes are the compressed size.
                        If (Me.UncompressedSizeRaw = UInt32.MaxValue) Then
                            EnsureZip64Data(dataSize)
                            Me.UncompressedSizeRaw = reader.ReadInt64()
                            ' Subtracting what was consumed lets the ReadBytes call below skip
                            ' exactly the rest of the block, such as a trailing disk number.
                            dataSize = CUShort(dataSize - 8)
                        End If
                        If (Me.CompressedSizeRaw = UInt32.MaxValue) Then
                            EnsureZip64Data(dataSize)
                            Me.CompressedSizeRaw = reader.ReadInt64()
                            dataSize = CUShort(dataSize - 8)
                        End If
                        If (Me.LocalHeaderOffset = UInt32.MaxValue) Then
                            EnsureZip64Data(dataSize)
                            Me.LocalHeaderOffset = reader.ReadInt64()
                            dataSize = CUShort(dataSize - 8)
                        End If
                    End If
                    ' Other block ids are skipped whole. Inside a ZIP64 block this skips whatever
                    ' remains after the consumed values.
                    reader.ReadBytes(dataSize)
                End While
            End Using
        End Sub
        ''' <summary>
        ''' Throws when fewer than 8 bytes are left in the ZIP64 block for the next expected value,
        ''' rather than reading into the following block.
        ''' </summary>
        Private Sub EnsureZip64Data(ByVal size As Integer)
            If size < 8 Then
                Dim message As String = ZipDecryption.MessageLocalizer.Localize("Missing data for ZIP64 extra field")
                Throw New ZipFileException(message, FileName)
            End If
        End Sub
        ''' <summary>
        ''' Builds the ZIP64 extra field when a size or the header offset exceeds 32 bits,
        ''' and raises both version fields to 4.5.
        ''' </summary>
        Friend Sub PrepareZip64Extra()
            ' Only values above 0xFFFFFFFF need the block. A value exactly equal to that marker is
            ' clamped to itself by the writers, but no block is built for it.
            If Me.CompressedSizeRaw > UInt32.MaxValue OrElse _
                Me.UncompressedSizeRaw > UInt32.MaxValue OrElse _
                Me.LocalHeaderOffset > UInt32.MaxValue Then

                Using ms As New IO.MemoryStream()
                    Using sw As New IO.BinaryWriter(ms)
                        ' Header ID, then the data size, which is filled in once the values are written.
                        sw.Write(Zip64ExtraId)
                        ' Size placeholder; the real size is known only after the optional values
                        ' are written and is patched in at byte offset 2.
                        sw.Write(CUShort(0))
                        ' The order of uncompressed size, compressed size, then header offset
                        ' matches the order ParseExtraField reads them back in.
                        If Me.UncompressedSizeRaw > UInt32.MaxValue Then
                            sw.Write(Me.UncompressedSizeRaw)
                        End If
                        If Me.CompressedSizeRaw > UInt32.MaxValue Then
                            sw.Write(Me.CompressedSizeRaw)
                        End If
                        If Me.LocalHeaderOffset > UInt32.MaxValue Then
                            sw.Write(Me.LocalHeaderOffset)
                        End If
                        sw.Flush()
                        Me.ExtraData = ms.ToArray()
                        ' The data size excludes the 4-byte id and size header. For example, with
                        ' only the uncompressed size present the array is 12 bytes and the stored
                        ' size is 8.
                        BitConverter.GetBytes(CUShort(Me.ExtraData.Length - 4)).CopyTo(Me.ExtraData, 2)
                        ' ExtraData is replaced outright, so ExtraLength must follow it for both
                        ' header writers to emit and count the new block.
                        Me.ExtraLength = CShort(Me.ExtraData.Length)

                        ' 45 is version 4.5, the version that introduced ZIP64; the made-by field
                        ' is raised with it.
                        Me.VersionNeeded = 45
                        Me.VersionMadeBy = Me.VersionNeeded
                    End Using
                End Using
            End If
        End Sub
        ''' <summary>
        ''' Reads one central directory record from the stream's current position, leaving the
        ''' stream at the next record. Returns False only for a missing or wrong signature and
        ''' throws when the name or comment is cut short.
        ''' </summary>
        Friend Function ReadCentralHeader(ByVal fs As Stream) As Boolean
            Dim encoding As System.Text.Encoding = ZipDecryption.EncodingCache.Encoding
            ' Not disposed, so that fs stays open for the following records.
            Dim br As New BinaryReader(fs)

            ' check sanity
            Dim signature() As Byte = br.ReadBytes(CentralDirSignature.Length)
            If (signature.Length <> CentralDirSignature.Length) OrElse (Not C1ZipFile.MatchesSignatureAt(signature, CentralDirSignature, 0)) Then
                Return False
            End If

            Me.VersionMadeBy = br.ReadInt16()
            Me.VersionNeeded = br.ReadInt16()
            Me.Flags = br.ReadInt16()
            Me.CompressionMethod = br.ReadInt16()
            Me.ModifiedTime = br.ReadInt16()
            Me.ModifiedDate = br.ReadInt16()
            Me.CrcValue = br.ReadInt32()
            ' Read as unsigned so sizes and offset between 2 GB and 4 GB stay positive in the
            ' 64-bit fields, and 0xFFFFFFFF stays recognizable as the ZIP64 marker.
            Me.CompressedSizeRaw = br.ReadUInt32()
            Me.UncompressedSizeRaw = br.ReadUInt32()
            Me.NameLength = br.ReadInt16()
            Me.ExtraLength = br.ReadInt16()
            Me.CommentLength = br.ReadInt16()
            Me.DiskNumberStart = br.ReadInt16()
            Me.InternalAttributes = br.ReadInt16()
            Me.ExternalAttributes = br.ReadInt32()
            ' Relative to Owner.BaseOffset; ReadLocalHeader adds both to find the local header.
            Me.LocalHeaderOffset = br.ReadUInt32()

            Dim nameBytes() As Byte = br.ReadBytes(Me.NameLength)
            If (nameBytes.Length <> Me.NameLength) Then
                Dim message As String = ZipDecryption.MessageLocalizer.Localize("Zip file is corrupted (wrong entry name size).")
                ' EntryName has not been decoded yet, so FileName here still holds whatever value
                ' the entry had before this call.
                Throw New ZipFileException(message, FileName)
            End If
            ' The archive-wide encoding from EncodingCache is used for names and comments, both
            ' here and in the writers, so text round-trips only under that same encoding.
            Me.EntryName = encoding.GetString(nameBytes, 0, nameBytes.Length)

            If (Me.ExtraLength > 0) Then
                ' Kept even when it holds non-ZIP64 blocks, because the writers copy ExtraData
                ' back out verbatim.
                Me.ExtraData = br.ReadBytes(Me.ExtraLength)
                ' validate extra fields and pick up data if needed.
                ParseExtraField()
            End If

            ' Set to empty first, so an entry without a comment never leaves CommentText null.
            Me.CommentText = String.Empty
            If Me.CommentLength > 0 Then
                Dim commentBytes() As Byte = br.ReadBytes(CommentLength)
                If commentBytes.Length <> CommentLength Then
                    ' Zip file is corrupted
                    Dim message As String = ZipDecryption.MessageLocalizer.Localize("Zip file is corrupted (wrong entry comment size).")
                    Throw (New ZipFileException(message, Me.FileName))
                End If
                Me.CommentText = encoding.GetString(commentBytes, 0, commentBytes.Length)
            End If
            Return True
        End Function
#End Region

#Region "write code"
        ''' <summary>
        ''' Writes the central directory header of this entry.
        ''' </summary>
        ''' <param name="fs">Stream to save entry to.</param>
        ''' <returns>Returns the number of bytes written.</returns>
        Friend Function WriteCentralHeader(ByVal fs As Stream) As Integer
            Dim encoding As System.Text.Encoding = ZipDecryption.EncodingCache.Encoding
            Dim nameBytes() As Byte
            Dim commentBytes() As Byte

            ' Both lengths are taken from the encoded bytes and not from the strings. Initialize
            ' sets NameLength from the character count, and any character that encodes to more
            ' than one byte makes the two differ.
            nameBytes = encoding.GetBytes(EntryName)
            commentBytes = encoding.GetBytes(CommentText)

            Me.NameLength = CShort(nameBytes.Length)
            Me.CommentLength = CShort(commentBytes.Length)

            ' Not disposed, so that the archive stream stays open for the remaining records.
            Dim writer As New BinaryWriter(fs)
            writer.Write(CentralDirSignature)
            writer.Write(Me.VersionMadeBy)
            writer.Write(Me.VersionNeeded)
            writer.Write(Me.Flags)
            writer.Write(Me.CompressionMethod)
            writer.Write(Me.ModifiedTime)
            writer.Write(Me.ModifiedDate)
            writer.Write(Me.CrcValue)
            ' Sizes above 32 bits are written as 0xFFFFFFFF; their real values must already be in
            ' ExtraData via PrepareZip64Extra for a reader to recover them.
            writer.Write(ClampToUInt32(Me.CompressedSizeRaw))
            writer.Write(ClampToUInt32(Me.UncompressedSizeRaw))
            writer.Write(Me.NameLength)
            writer.Write(Me.ExtraLength)
            writer.Write(Me.CommentLength)
            writer.Write(Me.DiskNumberStart)
            writer.Write(Me.InternalAttributes)
            writer.Write(Me.ExternalAttributes)
            ' Clamped the same way as the sizes, so an offset past 4 GB also relies on the ZIP64
            ' block.
            writer.Write(ClampToUInt32(Me.LocalHeaderOffset))
            writer.Write(nameBytes)
            If Me.ExtraLength > 0 Then
                writer.Write(Me.ExtraData)
            End If
            writer.Write(commentBytes)

            ' The byte count of this record, computed from the lengths set above and not from the
            ' stream position.
            Return (CentralHeaderSize + NameLength + ExtraLength + CommentLength)
        End Function
        ''' <summary>
        ''' Writes the local header of this entry.
        ''' </summary>
        ''' <param name="fs">Stream to save entry to.</param>
        ''' <returns>Returns the number of bytes written.</returns>
        Friend Function WriteLocalHeader(ByVal fs As Stream) As Integer
            Dim encoding As System.Text.Encoding = ZipDecryption.EncodingCache.Encoding
            ' Recomputed here as well, so the local header is correct even if WriteCentralHeader
            ' has not run yet.
            Dim nameBytes() As Byte = encoding.GetBytes(EntryName)
            NameLength = CShort(nameBytes.Length)
            Dim writer As New BinaryWriter(fs)
            writer.Write(LocalHeaderSignature)
            ' The local header has no version-made-by field, so the layout moves straight from the
            ' signature to version needed.
            writer.Write(VersionNeeded)
            writer.Write(Flags)
            writer.Write(CompressionMethod)
            writer.Write(ModifiedTime)
            writer.Write(ModifiedDate)
            writer.Write(CrcValue)
            ' When Flags has bit 3 set, these values may still be zero at this point.
            writer.Write(ClampToUInt32(CompressedSizeRaw))
            writer.Write(ClampToUInt32(UncompressedSizeRaw))
            writer.Write(NameLength)
            writer.Write(ExtraLength)
            ' file name 
            writer.Write(nameBytes)
            ' extra field 
            If (ExtraLength > 0) Then
                writer.Write(ExtraData)
            End If
            ' Together with the data written after it, this lets the caller work out where the
            ' next local header begins.
            Return (LocalHeaderSize + NameLength + ExtraLength)
        End Function
#End Region

#End Region

#Region " helpers "
        ''' <summary>
        ''' Values below 0xFFFFFFFF pass through unchanged, and everything from the marker up is
        ''' written as the marker. For example, 5,000,000,000 becomes 4294967295, while 1,000 stays
        ''' 1,000.
        ''' </summary>
        Private Function ClampToUInt32(ByVal value As Int64) As UInt32
            Return CUInt(If(value < UInt32.MaxValue, value And &HFFFFFFFFL, UInt32.MaxValue))
        End Function
        ''' <summary>
        ''' Sets up a new entry with the given name and modification date.
        ''' </summary>
        Friend Sub Initialize(ByVal fileName As String, ByVal entryName As String, ByVal dateTime As DateTime)
            ' Zip paths use '/', so both native separators are converted before the name is
            ' stored.
            entryName = NormalizeName(entryName)

            Me.EntryName = entryName
            ' This is a character count; both header writers recompute it from the encoded bytes
            ' before it is written.
            Me.NameLength = CShort(Me.EntryName.Length)

            ' blank 
            Me.CommentText = String.Empty

            ' no comments 
            Me.CommentLength = 0

            ' Method 8 is deflate. Version 20 (2.0) is what deflate requires, unless
            ' PrepareZip64Extra later raises it to 4.5.
            Me.CompressionMethod = 8
            Me.VersionMadeBy = 20
            Me.VersionNeeded = 20

            ' Depends on the owner's current CompressionLevel and Password, so those must be set
            ' before entries are created.
            SetFlags()

            SetDosDateTime(dateTime)

            ' New entries carry only the Archive attribute, whatever attributes the source file
            ' has.
            Me.ExternalAttributes = IO.FileAttributes.Archive
        End Sub
        Friend ReadOnly Property HasDataDescriptor() As Boolean
            Get
                ' Bit 3 of the general purpose flags says the CRC and sizes follow the compressed
                ' data rather than sitting in the local header.
                Return (Flags And &H8) <> 0
            End Get
        End Property
        ''' <summary>
        ''' Time word: bits 0-4 are seconds/2, 5-10 minutes, 11-15 hours. Date word: bits 0-4 day,
        ''' 5-8 month, 9-15 years since 1980. For example, time 28079 gives seconds 15*2=30, minutes
        ''' 877 And 63=45, hours 13, i.e. 13:45:30.
        ''' </summary>
        Private Shared Function DosToDateTime(ByVal wDosDate As Int32, ByVal wDosTime As Int32) As DateTime
            ' Masking to 16 bits undoes the sign extension that happens when a negative Int16 is
            ' widened, so a high bit set in the stored word does not corrupt the fields.
            Dim dosTime As UInt16 = CUShort(wDosTime And &HFFFF)
            Dim dosDate As UInt16 = CUShort(wDosDate And &HFFFF)
            Dim seconds As Int32 = (dosTime And 31) << 1
            Dim minutes As Int32 = (dosTime >> 5) And 63
            Dim hours As Int32 = (dosTime >> 11) And 31
            Dim day As Int32 = dosDate And 31
            Dim month As Int32 = (dosDate >> 5) And 15
            Dim year As Int32 = ((dosDate >> 9) And 127) + 1980
            Dim result As DateTime = DateTime.MinValue
            ' A month or day of 0 is impossible, and any other invalid combination is caught
            ' below; both cases leave DateTime.MinValue.
            If (month > 0 And day > 0) Then
                Try
                    result = New DateTime(year, month, day, hours, minutes, seconds)
                Catch
                End Try
            End If
            Return result
        End Function
        Private Sub SetDosDateTime(ByVal time As DateTime)
            ' Years before 1980 clamp to offset 0, since the format cannot express them.
            Dim yearOffset As Int32 = Math.Max(time.Year - 1980, 0)
            ModifiedDate = TruncateToInt16(time.Day + (time.Month << 5) + (yearOffset << 9))
            ' Seconds are halved, so odd seconds are lost. For example, 13:45:31 gives 15 + 45*32
            ' + 13*2048 = 28079, which reads back as 13:45:30.
            ModifiedTime = TruncateToInt16((time.Second >> 1) + (time.Minute << 5) + (time.Hour << 11))
        End Sub
        ''' <summary>
        ''' Reinterprets the low 16 bits as a signed Int16 without overflow. For example, 40000
        ''' (high bit set) becomes 40000 - 65536 = -25536, while CShort(40000) alone would throw.
        ''' </summary>
        Private Shared Function TruncateToInt16(ByVal value As Int32) As Int16
            Return CShort((value And &HFFFF) - ((value And &H8000) << 1))
        End Function
        Private Sub SetFlags()
            ' Bits 1-2 carry the deflate option: 2 for best compression, 4 for best speed and 6
            ' for no compression; any other level leaves them 0.
            Flags = 0
            Select Case Owner.CompressionLevel
                Case CompressionLevelEnum.BestCompression
                    Flags = 2
                Case CompressionLevelEnum.BestSpeed
                    Flags = 4
                Case CompressionLevelEnum.NoCompression
                    Flags = 6
            End Select
            If (Owner.Password.Length > 0) Then
                ' 9 sets bit 0 (encrypted) and bit 3 (data descriptor follows), which
                ' HasDataDescriptor and IsEncrypted then report.
                Flags = CShort(Flags Or 9)
            End If
        End Sub
        ''' <summary>
        ''' On platforms where both separator properties are '/', this leaves the name unchanged.
        ''' </summary>
        Private Shared Function NormalizeName(ByVal str As String) As String
            str = str.Replace(IO.Path.DirectorySeparatorChar, "/"c)
            Return str.Replace(IO.Path.AltDirectorySeparatorChar, "/"c)
        End Function
#End Region

#Region " global headers "
        ''' <summary>
        ''' Compared by ReadCentralHeader and written first by WriteCentralHeader.
        ''' </summary>
        Friend Shared CentralDirSignature() As Byte = New Byte() {80, 75, 1, 2}
        ''' <summary>
        ''' Compared by ReadLocalHeader and written first by WriteLocalHeader.
        ''' </summary>
        Friend Shared LocalHeaderSignature() As Byte = New Byte() {80, 75, 3, 4}
#End Region
    End Class
    ''' <summary>
    ''' Enumerates entries.
    ''' </summary>
    Public Class C1ZipEntryCollection
        Implements IEnumerable, System.Collections.Generic.IEnumerable(Of C1ZipEntry)

        ''' <summary>
        ''' The collection stores no entries of its own; every member reads or changes the owner's
        ''' EntryList, so changes to the archive show up at once.
        ''' </summary>
        Private zipFile As C1ZipFile

        Friend Sub New(ByVal owner As C1ZipFile)
            zipFile = owner
        End Sub


        ''' <summary>
        ''' Both enumerators come straight from the owner's list, so iteration sees the live archive
        ''' contents.
        ''' </summary>
        Private Function GetEntryEnumerator() As IEnumerator(Of C1ZipEntry) Implements IEnumerable(Of C1ZipEntry).GetEnumerator
            Return zipFile.EntryList.GetEnumerator
        End Function
        Private Function GetObjectEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return zipFile.EntryList.GetEnumerator
        End Function


        Public ReadOnly Property Count() As Integer
            Get
                Return zipFile.EntryList.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(ByVal index As Integer) As C1ZipEntry
            Get
                Return zipFile.EntryList(index)
            End Get
        End Property
        ''' <summary>
        ''' Looks the name up case-insensitively and returns Nothing instead of throwing when no
        ''' entry matches.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal name As String) As C1ZipEntry
            Get
                Dim index As Integer = IndexOf(name)
                If index >= 0 Then
                    Return Item(index)
                Else
                    Return Nothing
                End If
            End Get
        End Property
        Public Function Contains(ByVal name As String) As Boolean
            If IndexOf(name) >= 0 Then
                Return True
            Else
                Return False
            End If
        End Function
        ''' <summary>
        ''' Returns true if the collection contains the entry.
        ''' </summary>
        Public Function Contains(ByVal entry As C1ZipEntry) As Boolean
            If IndexOf(entry) >= 0 Then
                Return True
            Else
                Return False
            End If
        End Function
        ''' <summary>
        ''' Linear search with ordinal, case-insensitive comparison; the first match wins, so
        ''' "A.txt" finds an entry stored as "a.txt".
        ''' </summary>
        Public Function IndexOf(ByVal name As String) As Integer
            Dim i As Integer
            Dim total As Integer = Me.Count
            For i = 0 To total - 1
                Dim entryName As String = Item(i).FileName
                If [String].Equals(name, entryName, StringComparison.OrdinalIgnoreCase) Then
                    Return i
                End If
            Next i
            Return -1
        End Function
        ''' <summary>
        ''' Matches on the entry object itself, not on its name.
        ''' </summary>
        Public Function IndexOf(ByVal entry As C1ZipEntry) As Integer
            Return zipFile.EntryList.IndexOf(entry)
        End Function

#Region "Add file"
        Public Sub Add(ByVal fileName As String)
            ' A pathLevels of 0 makes the entry name just the file's own name, with no folders.
            Add(fileName, 0)
        End Sub
        Public Sub Add(ByVal fileNames() As String)
            Dim i As Integer
            For i = 0 To fileNames.Length - 1
                Me.Add(fileNames(i), 0)
            Next i
        End Sub
        Public Sub Add(ByVal fileName As String, ByVal pathLevels As Integer)
            Dim entryName As String = C1ZipEntryCollection.BuildEntryName(fileName, pathLevels)
            Add(fileName, entryName)
        End Sub
        Public Sub Add(ByVal fileName As String, ByVal entryName As String)
            ' The source's last write time is used when the path exists; otherwise the current
            ' time becomes the entry date.
            Dim lastModified As DateTime = If(System.IO.File.Exists(fileName) OrElse IO.Directory.Exists(fileName), _
                IO.File.GetLastWriteTime(fileName), DateTime.Now)
            Add(fileName, entryName, lastModified)
        End Sub
        Public Sub Add(ByVal fileName As String, ByVal entryName As String, ByVal dateTime As DateTime)
            ' Only the path strings are compared, case-insensitively, so a different spelling of
            ' the same file is not caught here.
            If String.Equals(fileName, zipFile.FileName, StringComparison.OrdinalIgnoreCase) Then
                Dim s As String = ZipDecryption.MessageLocalizer.Localize("Can't add a zip file to itself.")
                Throw New ArgumentException(s)
            End If

            Dim isFileExists As Boolean = System.IO.File.Exists(fileName)
            ' Directories are accepted too, which is how AddFolder records empty folders.
            Dim isDirectoryExists As Boolean = Not isFileExists AndAlso IO.Directory.Exists(fileName)
            If Not isFileExists AndAlso Not isDirectoryExists Then
                Dim s As String = ZipDecryption.MessageLocalizer.Localize("File not found: '{0}'.")
                s = String.Format(s, fileName)
                Throw New IO.FileNotFoundException(s)
            End If

            zipFile.Add(fileName, entryName, dateTime)
        End Sub

#End Region

#Region " Add stream "
        Public Sub Add(ByVal stream As Stream, ByVal entryName As String)
            ' Only a FileStream exposes a path to take a timestamp from; any other stream is
            ' stamped with the current time.
            Dim fileStream As System.IO.FileStream = TryCast(stream, System.IO.FileStream)
            Dim fileName As String
            fileName = If(fileStream IsNot Nothing, fileStream.Name, Nothing)
            Dim lastModified As DateTime = If(fileName IsNot Nothing AndAlso (System.IO.File.Exists(fileName) OrElse IO.Directory.Exists(fileName)), _
                IO.File.GetLastWriteTime(fileName), DateTime.Now)
            Add(stream, entryName, lastModified)
        End Sub
        Public Sub Add(ByVal stream As Stream, ByVal entryName As String, ByVal dateTime As DateTime)
            Me.zipFile.Add(stream, entryName, dateTime)
        End Sub
#End Region

        Public Sub AddFolder(ByVal path As String)
            ' Defaults to every file, recursing into all subfolders.
            AddFolder(path, "*.*", True, 0)
        End Sub
        Public Sub AddFolder(ByVal path As String, ByVal searchPattern As String)
            AddFolder(path, searchPattern, True, 0)
        End Sub

        Public Sub AddFolder(ByVal path As String, ByVal searchPattern As String, ByVal includeSubfolders As Boolean)
            AddFolder(path, searchPattern, includeSubfolders, 0)
        End Sub
        ''' <summary>
        ''' level counts how deep below the starting folder this call is and doubles as pathLevels.
        ''' Files directly in path get bare names, and a file one folder down keeps that folder's
        ''' name, so the starting folder's own name never appears in entries.
        ''' </summary>
        Private Sub AddFolder(ByVal path As String, ByVal searchPattern As String, ByVal includeSubfolders As Boolean, ByVal level As Integer)
            ' searchPattern filters files only; every subfolder is still searched.
            Dim files() As String = System.IO.Directory.GetFiles(path, searchPattern)
            Dim folders() As String = System.IO.Directory.GetDirectories(path)
            ' Only an empty subfolder is recorded, as its own entry named with level-1 parent
            ' folders; an empty starting folder adds nothing.
            If files.Length = 0 AndAlso folders.Length = 0 AndAlso level > 0 Then
                Add(path, level - 1)
            End If
            For Each file As String In files
                Me.Add(file, level)
            Next file

            If (Not includeSubfolders) Then
                Exit Sub
            End If
            For Each dir As String In folders
                ' Recursion always passes True, because includeSubfolders only matters for the
                ' first call.
                AddFolder(dir, searchPattern, True, level + 1)
            Next dir

        End Sub
        Public Sub ExtractFolder(ByVal path As String)
            ' Each entry's stored folder part is recreated under path. For example, an entry
            ' "docs/a.txt" is written to path\docs\a.txt.
            For Each entry As C1ZipEntry In Me
                Dim fileName As String = entry.FileName
                Dim dir As String = System.IO.Path.Combine(path, System.IO.Path.GetDirectoryName(fileName))
                Dim file As String = System.IO.Path.GetFileName(fileName)
                ' Entries whose names climb out of path, such as "../a.txt", are refused before
                ' any folder is created or file written.
                If Not IsInsideFolder(path, System.IO.Path.Combine(dir, file)) Then
                    Dim message As String = ZipDecryption.MessageLocalizer.Localize("Entry name points outside of the destination folder.")
                    Throw New ZipFileException(message, fileName)
                End If
                If Not System.IO.Directory.Exists(dir) Then
                    System.IO.Directory.CreateDirectory(dir)
                End If
                ' Extracts by name, which goes through IndexOf and its case-insensitive lookup.
                Me.Extract(entry.FileName, System.IO.Path.Combine(dir, file))
            Next
        End Sub
        ''' <summary>
        ''' An empty base path means the current directory. The trailing separator stops a sibling
        ''' from matching: for a root "out", "out\" is not a prefix of "outside\a.txt".
        ''' </summary>
        Private Shared Function IsInsideFolder(ByVal basePath As String, ByVal target As String) As Boolean
            Dim separator As String = System.IO.Path.DirectorySeparatorChar.ToString()
            Dim root As String = System.IO.Path.GetFullPath(If(String.IsNullOrEmpty(basePath), ".", basePath))
            If Not root.EndsWith(separator, StringComparison.Ordinal) Then
                root = root & separator
            End If
            Dim fullTarget As String = System.IO.Path.GetFullPath(target)
            ' The second test accepts a target that resolves to the root folder itself.
            Return fullTarget.StartsWith(root, StringComparison.OrdinalIgnoreCase) OrElse _
                String.Equals(fullTarget & separator, root, StringComparison.OrdinalIgnoreCase)
        End Function

        Public Sub Remove(ByVal index As Integer)
            zipFile.Remove(index)
        End Sub
        Public Sub Remove(ByVal fileName As String)
            ' do not throw exception if file not found.
            Remove(IndexOf(fileName))
        End Sub

        Public Sub Remove(ByVal indices() As Integer)
            zipFile.Remove(indices)
        End Sub
        ''' <summary>
        ''' Names that are not found turn into -1 in the index array handed to the owner.
        ''' </summary>
        Public Sub Remove(ByVal entryNames() As String)
            Dim indices(entryNames.Length - 1) As Integer
            Dim i As Integer
            For i = 0 To entryNames.Length - 1
                indices(i) = IndexOf(entryNames(i))
            Next i
            Remove(indices)
        End Sub
        Public Sub Extract(ByVal index As Integer, ByVal destFileName As String)
            ' Only the paths' text is compared, so a relative or differently spelled path to the
            ' archive is not caught.
            If String.Equals(destFileName, zipFile.FileName, StringComparison.OrdinalIgnoreCase) Then
                Dim s As String = ZipDecryption.MessageLocalizer.Localize("Can't extract entry over parent zip file.")
                Throw New ArgumentException(s, destFileName)
            End If
            ' Also catches the -1 that IndexOf returns for an unknown name in Extract(entryName,
            ' destFileName).
            If index < 0 OrElse index >= Count Then
                Dim s As String = ZipDecryption.MessageLocalizer.Localize("Invalid index or entry name.")
                Throw New IndexOutOfRangeException(s)
            End If
            zipFile.Extract(index, destFileName)
        End Sub
        Public Sub Extract(ByVal entryName As String, ByVal destFileName As String)
            Extract(IndexOf(entryName), destFileName)
        End Sub
        Public Sub Extract(ByVal index As Integer)
            ' Writes beside the archive file, using only the entry's file name without its
            ' folders. When the archive has no file name, the destination is that bare name,
            ' relative to the current directory.
            Dim destination As String = If(zipFile.FileName.Length > 0, IO.Path.GetDirectoryName(zipFile.FileName), String.Empty)
            If destination.Length > 0 Then
                destination = destination & System.IO.Path.DirectorySeparatorChar
            End If
            destination = destination & IO.Path.GetFileName(zipFile.Entries(index).FileName)
            Extract(index, destination)
        End Sub
        Public Sub Extract(ByVal entryName As String)
            Extract(IndexOf(entryName))
        End Sub

        Public Function OpenWriter(ByVal entryName As String, ByVal useMemory As Boolean) As Stream
            ' The new entry is dated with the current time; useMemory is passed through unchanged
            ' to the owner.
            Return zipFile.OpenWriter(entryName, DateTime.Now, useMemory)
        End Function
        Public Function OpenWriter(ByVal entryName As String, ByVal dateTime As DateTime, ByVal useMemory As Boolean) As Stream
            Return zipFile.OpenWriter(entryName, dateTime, useMemory)
        End Function
        '''<summary>
        '''Builds an entry name from the file name and the given number of parent folders.
        '''</summary>
        '''<param name="fileName">File to be compressed.</param>
        '''<param name="pathLevels">Number of parent folders kept in the entry name.</param>
        Friend Shared Function BuildEntryName(ByVal fileName As String, ByVal pathLevels As Integer) As String
            ' Adds one parent folder name per level, innermost first. For example, a.txt in folder
            ' docs inside data, with pathLevels 2, gives data, docs and a.txt joined by the
            ' platform separator, which Initialize later turns into '/'.
            Dim name As String = System.IO.Path.GetFileName(fileName)
            ' DirectoryInfo is used only to walk up Parent, so it works whether fileName is a file
            ' or a folder.
            Dim info As New IO.DirectoryInfo(fileName)
            Dim i As Integer
            For i = 0 To pathLevels - 1
                name = String.Format("{0}{1}{2}", info.Parent.Name, System.IO.Path.DirectorySeparatorChar, name)
                info = info.Parent
            Next i
            Return name
        End Function

    End Class
End Namespace
