Namespace Checksums
''' <summary>
''' Common base of the checksum classes (Crc32, Adler32). It holds nothing: each class keeps its own
''' running value and its own update call.
''' </summary>
Friend MustInherit Class ICrc32
End Class
End Namespace
