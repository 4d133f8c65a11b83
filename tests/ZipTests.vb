Imports System.IO.Compression
Imports System.Text
Imports C1.C1Zip

Namespace Tests
''' <summary>
''' The zip library through the calls the program and its users make: C1ZipFile, its Entries
''' collection and the entries, on archives made in a temp folder.
''' </summary>
<TestFixture>
Public Class ZipTests

    ''' <summary>
    ''' This is the per-test scratch folder, made in SetUp and deleted with all its content in
    ''' TearDown.
    ''' </summary>
    Private dir As String

    <SetUp>
    Public Sub MakeFolder()
        dir = Path.Combine(Path.GetTempPath(), "ziptests-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
    End Sub

    <TearDown>
    Public Sub RemoveFolder()
        Directory.Delete(dir, True)
    End Sub

    ''' <summary>An archive made by the framework's ZipArchive, one entry per name and text.</summary>
    Private Function MakeZip(ByVal ParamArray namesAndTexts() As String) As String
        ' The file name is always the same, so a second call in one test overwrites the first
        ' archive.
        Dim file As String = Path.Combine(dir, "made.zip")
        Using archive As New ZipArchive(New FileStream(file, FileMode.Create), ZipArchiveMode.Create)
            ' Arguments come in name-and-text pairs. An odd count runs past the end at i + 1.
            For i As Integer = 0 To namesAndTexts.Length - 1 Step 2
                Using w As New StreamWriter(archive.CreateEntry(namesAndTexts(i)).Open())
                    w.Write(namesAndTexts(i + 1))
                End Using
            Next
        End Using
        Return file
    End Function

    ''' <summary>An empty archive: the end record alone.</summary>
    Private Function EmptyZip() As String
        Dim file As String = Path.Combine(dir, "new.zip")
        ' The record is twenty-two bytes: the signature, then zeros for the disk numbers, both
        ' entry counts, the directory size and offset, and the comment length.
        Dim record(21) As Byte
        ' "PK" followed by the bytes 5 and 6 fills the first four bytes.
        Encoding.ASCII.GetBytes("PK" & ChrW(5) & ChrW(6)).CopyTo(record, 0)
        IO.File.WriteAllBytes(file, record)
        Return file
    End Function

    ''' <summary>
    ''' One stored (method 0) entry, written field by field, since the framework's writer deflates
    ''' everything under Mono. The data starts at byte 30 + the name's length.
    ''' </summary>
    Private Function StoredZip(ByVal name As String, ByVal data() As Byte) As String
        ' This is the CRC-32 that zip uses, computed bit by bit with the reflected polynomial. It
        ' starts from all ones and is inverted when written.
        Dim crc As UInteger = &HFFFFFFFFUI
        For Each b As Byte In data
            crc = crc Xor b
            For k As Integer = 1 To 8
                crc = If((crc And 1UI) <> 0, (crc >> 1) Xor &HEDB88320UI, crc >> 1)
            Next
        Next
        Dim nameBytes() As Byte = Encoding.ASCII.GetBytes(name)
        Dim file As String = Path.Combine(dir, "stored.zip")
        Using w As New BinaryWriter(IO.File.Create(file))
            ' Local header, data, central header: version 20, no flags, method 0, 1 Jan 1980.
            w.Write(&H4034B50) : w.Write(20S) : w.Write(0S) : w.Write(0S) : w.Write(0S) : w.Write(&H21S)
            ' Both sizes equal the data length because method 0 stores the bytes unchanged. The
            ' extra-field length is 0.
            w.Write(Not crc) : w.Write(data.Length) : w.Write(data.Length) : w.Write(CShort(nameBytes.Length)) : w.Write(0S)
            ' For "a.txt" the data begins at byte 35, which the CRC test below overwrites.
            w.Write(nameBytes) : w.Write(data)
            ' The central directory begins right after the data, and the end record stores this
            ' offset.
            Dim directoryStart As Integer = CInt(w.BaseStream.Position)
            ' Version made by and version needed are both 20. Flags, method, time and the 1980
            ' date follow as in the local header.
            w.Write(&H2014B50) : w.Write(20S) : w.Write(20S) : w.Write(0S) : w.Write(0S) : w.Write(0S) : w.Write(&H21S)
            w.Write(Not crc) : w.Write(data.Length) : w.Write(data.Length) : w.Write(CShort(nameBytes.Length))
            ' The extra, comment, disk and internal-attribute fields are 16-bit zeros. The
            ' external attributes and the local header's offset are 32-bit zeros, since the only
            ' local header starts at byte 0.
            w.Write(0S) : w.Write(0S) : w.Write(0S) : w.Write(0S) : w.Write(0) : w.Write(0) : w.Write(nameBytes)
            ' End record: one entry, the directory's size and start.
            Dim directorySize As Integer = CInt(w.BaseStream.Position) - directoryStart
            ' The disk numbers are 0, followed by one entry on this disk and one in total.
            w.Write(&H6054B50) : w.Write(0S) : w.Write(0S) : w.Write(1S) : w.Write(1S)
            ' The trailing 0 is the archive comment's length.
            w.Write(directorySize) : w.Write(directoryStart) : w.Write(0S)
        End Using
        Return file
    End Function

    Private Shared Function Text(ByVal entry As C1ZipEntry) As String
        ' Entries are decoded as UTF-8, which is how the StreamWriter in MakeZip stores text.
        Using reader As New StreamReader(entry.OpenReader(), Encoding.UTF8)
            Return reader.ReadToEnd()
        End Using
    End Function

    <Test>
    Public Sub ReadsEntriesAndTheirText()
        Dim zip As New C1ZipFile
        ' The 5000-character entry checks that a longer entry reads back whole, not only a short
        ' one.
        zip.Open(MakeZip("ppt/slides/slide1.xml", "<p>スライド</p>", "ppt/notes.xml", New String("n"c, 5000)))
        Assert.AreEqual(2, zip.Entries.Count)
        Assert.AreEqual("<p>スライド</p>", Text(zip.Entries("ppt/slides/slide1.xml")))
        ' The upper-case name finds the same entry, so the lookup ignores case.
        Assert.AreEqual(New String("n"c, 5000), Text(zip.Entries("PPT/NOTES.XML")))
        ' An absent name gives Nothing rather than an exception.
        Assert.IsNull(zip.Entries("missing.xml"))
    End Sub

    <Test>
    Public Sub ExtractsAnEntryAndAWholeFolder()
        Dim zip As New C1ZipFile
        zip.Open(MakeZip("a.txt", "first", "sub/b.txt", "second"))
        Dim one As String = Path.Combine(dir, "one.txt")
        ' Extract writes one entry to the given file path, whatever folder the entry name holds.
        zip.Entries("sub/b.txt").Extract(one)
        Assert.AreEqual("second", IO.File.ReadAllText(one))
        Dim folder As String = Path.Combine(dir, "out")
        ' ExtractFolder recreates the entries' folders, so "sub/b.txt" lands in out/sub.
        zip.Entries.ExtractFolder(folder)
        Assert.AreEqual("first", IO.File.ReadAllText(Path.Combine(folder, "a.txt")))
        Assert.AreEqual("second", IO.File.ReadAllText(Path.Combine(folder, "sub", "b.txt")))
    End Sub

    <Test>
    Public Sub ExtractFolderRefusesANameOutsideTheFolder()
        Dim zip As New C1ZipFile
        zip.Open(MakeZip("../x.txt", "escape"))
        Dim folder As String = Path.Combine(dir, "out")
        ' "../x.txt" would resolve to dir itself. The call must throw, and the next line checks
        ' that nothing was written there.
        Assert.Throws(Of ZipFileException)(Sub() zip.Entries.ExtractFolder(folder))
        Assert.IsFalse(IO.File.Exists(Path.Combine(dir, "x.txt")))
    End Sub

    <Test>
    Public Sub AddsFileFolderStreamAndWriterThenRemoves()
        Dim source As String = Path.Combine(dir, "source.txt")
        IO.File.WriteAllText(source, "from a file")
        Dim folder As String = Path.Combine(dir, "folder")
        Directory.CreateDirectory(folder)
        Dim zipName As String = EmptyZip()
        Dim zip As New C1ZipFile
        zip.Open(zipName)
        ' The second argument is the entry name, so the file is stored under docs/ whatever its
        ' path on disk.
        zip.Entries.Add(source, "docs/source.txt")
        ' A folder on its own becomes an entry named with a trailing slash.
        zip.Entries.Add(folder)
        zip.Entries.Add(New MemoryStream(Encoding.UTF8.GetBytes("from a stream")), "stream.txt")
        Using writer As Stream = zip.Entries.OpenWriter("written.txt", True)
            ' These bytes are written through a stream opened on the archive rather than added
            ' from a file or a MemoryStream.
            Dim data() As Byte = Encoding.UTF8.GetBytes(New String("w"c, 100000))
            writer.Write(data, 0, data.Length)
        End Using
        ' Writing a name again replaces the entry.
        zip.Entries.Add(New MemoryStream(Encoding.UTF8.GetBytes("again")), "stream.txt")
        ' The entry is removed through the entry itself, and the reopened list below no longer has
        ' it.
        zip.Entries("docs/source.txt").Remove()

        ' Reopening reads the archive back from disk, so the checks cover what was written, not
        ' what was held in memory.
        zip.Open(zipName)
        ' stream.txt was first added before written.txt but now comes after it. This shows that
        ' replacing an entry puts it at the end.
        CollectionAssert.AreEqual({"folder/", "written.txt", "stream.txt"}, zip.Entries.Select(Function(e) e.FileName))
        Assert.AreEqual("again", Text(zip.Entries("stream.txt")))
        Assert.AreEqual(100000, Text(zip.Entries("written.txt")).Length)
        ' The framework's own reader agrees.
        Using archive As New ZipArchive(IO.File.OpenRead(zipName))
            Using reader As New StreamReader(archive.GetEntry("written.txt").Open())
                Assert.AreEqual(New String("w"c, 100000), reader.ReadToEnd())
            End Using
        End Using
    End Sub

    <Test>
    Public Sub KeepsAnEntryCommentAfterReopening()
        Dim zipName As String = MakeZip("a.txt", "first", "b.txt", "second")
        Dim zip As New C1ZipFile
        zip.Open(zipName)
        ' The comment is non-ASCII and must survive Close and a fresh Open.
        zip.Entries("a.txt").Comment = "コメント"
        zip.Close()
        zip.Open(zipName)
        Assert.AreEqual("コメント", zip.Entries("a.txt").Comment)
        ' The other entry's data is unchanged by saving the comment.
        Assert.AreEqual("second", Text(zip.Entries("b.txt")))
    End Sub

    <Test>
    Public Sub EncryptsAndDecryptsWithThePassword()
        Dim zipName As String = EmptyZip()
        Dim zip As New C1ZipFile
        ' The password is set before the entry is added so the new entry is encrypted with it.
        zip.Password = "secret"
        zip.Open(zipName)
        zip.Entries.Add(New MemoryStream(Encoding.UTF8.GetBytes("hidden text")), "hidden.txt")

        zip.Open(zipName)
        Dim entry As C1ZipEntry = zip.Entries("hidden.txt")
        Assert.IsTrue(entry.IsEncrypted)
        Assert.IsTrue(entry.CheckPassword())
        Assert.AreEqual("hidden text", Text(entry))
        ' The entry fetched earlier follows the archive's password when it changes, so "wrong"
        ' fails the check.
        zip.Password = "wrong"
        Assert.IsFalse(entry.CheckPassword())
        zip.Password = Nothing
        ' With no password the read fails at OpenReader, and the message names the password.
        Dim ex As ZipFileException = Assert.Throws(Of ZipFileException)(Sub() entry.OpenReader())
        StringAssert.Contains("Password", ex.Message)
    End Sub

    <Test>
    Public Sub ReadsAStoredEntryAndCheckCRC32FindsACorruptedByte()
        Dim zipName As String = StoredZip("a.txt", Encoding.ASCII.GetBytes("plain stored text"))
        Dim zip As New C1ZipFile
        zip.Open(zipName)
        Assert.AreEqual("plain stored text", Text(zip.Entries("a.txt")))
        ' The CRC written by StoredZip must match the data as stored.
        Assert.IsTrue(zip.Entries("a.txt").CheckCRC32())
        Dim bytes() As Byte = IO.File.ReadAllBytes(zipName)
        ' Byte 35 is the first data byte, so "plain" becomes "Plain" while the stored CRC stays
        ' the old one.
        bytes(30 + 5) = AscW("P"c)
        IO.File.WriteAllBytes(zipName, bytes)
        ' The read still succeeds and shows the changed byte. This means reading alone does not
        ' check the CRC, and entry data is read from disk again rather than kept from the first
        ' Open.
        Assert.AreEqual("Plain stored text", Text(zip.Entries("a.txt")))
        Assert.IsFalse(zip.Entries("a.txt").CheckCRC32())
    End Sub

    <Test>
    Public Sub WritesAndReadsBackTheZip64ExtraField()
        Dim zip As New C1ZipFile
        ' Both sizes exceed the 32-bit maximum of 4294967295, so the headers must carry them in a
        ' Zip64 extra field.
        Dim written As New C1ZipEntry(zip) With {.EntryName = "big.bin", .CommentText = "", .UncompressedSizeRaw = 5000000000L, .CompressedSizeRaw = 4500000000L}
        ' This builds that extra field from the raw sizes before any header is written.
        written.PrepareZip64Extra()
        Dim headers As New MemoryStream
        written.WriteLocalHeader(headers)
        Dim local As New C1ZipEntry(zip)
        Assert.IsTrue(local.ReadLocalHeader(headers))
        ' The extra field must come back byte for byte from the local header, where it follows the
        ' name.
        CollectionAssert.AreEqual(written.ExtraData, local.ExtraData, "the extra field follows the name")
        ' The stream is emptied so the central header is written from position 0.
        headers.SetLength(0)
        written.WriteCentralHeader(headers)
        ' The stream is rewound so reading starts at the header's signature.
        headers.Position = 0
        Dim central As New C1ZipEntry(zip)
        Assert.IsTrue(central.ReadCentralHeader(headers))
        ' Read from the central header, the 64-bit sizes come back in full.
        Assert.AreEqual({5000000000L, 4500000000L}, {central.SizeUncompressedLong, central.SizeCompressedLong})
    End Sub

    <Test>
    Public Sub RefusesAFileThatIsNotAZip()
        Dim file As String = Path.Combine(dir, "not.pptx")
        IO.File.WriteAllText(file, "just some text, no archive")
        ' Call lets the lambda invoke Open on a new instance. Plain text must be rejected with a
        ' ZipFileException.
        Assert.Throws(Of ZipFileException)(Sub() Call New C1ZipFile().Open(file))
    End Sub
End Class
End Namespace
