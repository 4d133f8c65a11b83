Namespace C1.C1Zip
    ''' <summary>
    ''' How hard new entries are deflated. Every level still writes method 8 (deflate);
    ''' NoCompression writes deflate's stored blocks.
    ''' </summary>
    Public Enum CompressionLevelEnum
        DefaultCompression = -1
        NoCompression = 0
        BestSpeed = 1
        BestCompression = 9
    End Enum
End Namespace
