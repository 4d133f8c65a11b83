' Compresses the data written to it into a temporary stream, either in memory or in a temp file,
' and on Close appends the result to the parent zip as one entry. AddEntryToArchive replaces any
' entry of the same name and writes the new entry where the central directory began. It then
' writes the central directory again after the entry. Calling Finish before Close skips the add,
' so the written data is discarded. Either way, the temp stream is closed and any temp file is
' deleted.
Imports C1.C1Zip

Namespace ZipDecryption
Friend Class TempEntryWriter
    Inherits C1ZStreamWriter

    Private parentZip As C1ZipFile
    Private targetEntryName As String
    Private tempFileName As String
    Private sourceFileName As String
    Private isFinished As Boolean
    Private entryDateTime As DateTime

    Friend Sub New(ByVal zipFile As C1ZipFile, ByVal fileName As String, ByVal entryName As String, ByVal dateTime As DateTime, ByVal memory As Boolean)
        Dim tempStream As IO.Stream
        ' When memory is True a MemoryStream is used; otherwise the zip's own temp file name is
        ' used if set, else a new system temp file, opened with no sharing.
        If memory Then
            tempFileName = Nothing
            tempStream = New IO.MemoryStream()
        Else
            tempFileName = zipFile.TempFileNameValue
            If tempFileName Is Nothing OrElse tempFileName.Length = 0 Then tempFileName = IO.Path.GetTempFileName()
            tempStream = New IO.FileStream(tempFileName, IO.FileMode.Create, IO.FileAccess.ReadWrite, IO.FileShare.None)
        End If

        parentZip = zipFile
        targetEntryName = entryName
        sourceFileName = fileName
        entryDateTime = dateTime
        isFinished = False
        InitializeStream(tempStream, zipFile.CompressionLevel, False, True)
        ' Close closes the temp stream itself in its Finally block, after reading it back.
        OwnsBaseStream = False
    End Sub

    Public Sub Finish()
        isFinished = True
    End Sub

    Public Overrides Sub Close()
        ' close this stream
        MyBase.Close()

        Try
            ' add entry to archive
            If Not isFinished Then
                BaseStream.Position = 0
                AddEntryToArchive()
            End If
        Finally
            ' Runs even if adding the entry fails. The TypeOf check keeps memory mode, where
            ' tempFileName is Nothing, from deleting a file.
            BaseStream.Close()
            If TypeOf BaseStream Is IO.FileStream Then
                ' delete temp file used to compress data
                IO.File.Delete(tempFileName)
            End If
        End Try
    End Sub

    Private Sub AddEntryToArchive()
        ' create entry from temp stream
        Dim entry As New C1ZipEntry(parentZip)
        entry.Initialize(sourceFileName, targetEntryName, entryDateTime)

        ' delete existing entry
        Dim i As Integer = parentZip.Entries.IndexOf(entry.FileName)
        ' An existing entry with the same name is removed first, so the new entry replaces it
        ' instead of sitting beside it.
        If i >= 0 Then
            parentZip.Remove(i)
        End If

        ' get stream to add data to
        Dim zipStream As IO.Stream = Nothing
        Try
            zipStream = parentZip.OpenFile(parentZip.FileName)

            ' add header and copy data to zip stream
            parentZip.EntryList.Add(entry)
            ' The new local header starts where the central directory started, and SetLength cuts
            ' off the old directory, which is written again at the end.
            entry.LocalHeaderOffset = parentZip.BaseOffset + parentZip.CentralDirectoryOffset
            zipStream.SetLength(entry.LocalHeaderOffset)
            zipStream.Position = entry.LocalHeaderOffset
            ' This first header is a placeholder; it is rewritten below once the sizes and
            ' checksum are known.
            entry.WriteLocalHeader(zipStream)
            Dim dataStream As IO.Stream = BaseStream
            dataStream.Position = 0
            If entry.IsEncrypted Then
                Dim encryptor As New ZipEntryDecryptStream(entry, zipStream)
                Dim header(11) As Byte
                encryptor.WriteEncryptionHeader(CLng(entry.ModifiedTime) << 16, header)
                zipStream.Write(header, 0, header.Length)
                C1ZipFile.CopyStream(encryptor, dataStream, dataStream.Length)
                ' The 12-byte encryption header counts toward the compressed size, so 1000
                ' compressed bytes are recorded as 1012.
                entry.CompressedSizeRaw = MyBase.SizeCompressedLong + 12
            Else
                C1ZipFile.CopyStream(zipStream, dataStream, dataStream.Length)
                entry.CompressedSizeRaw = MyBase.SizeCompressedLong
            End If
            entry.UncompressedSizeRaw = MyBase.SizeUncompressedLong
            entry.CrcValue = MyBase.Checksum

            ' write entry header
            entry.PrepareZip64Extra()
            zipStream.Position = entry.LocalHeaderOffset
            entry.WriteLocalHeader(zipStream)

            ' update archive's central directory length
            zipStream.Position = zipStream.Length
            parentZip.CentralDirectoryOffset = zipStream.Position

            ' commit changes to zip
            parentZip.WriteArchive(zipStream)
        Finally
            ' dispose of stream
            parentZip.CloseUnlessBatch(zipStream)
        End Try
    End Sub
End Class
End Namespace
