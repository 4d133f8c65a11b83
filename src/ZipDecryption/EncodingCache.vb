Namespace ZipDecryption
''' <summary>
''' The encoding of entry names, comments and passwords. UTF-8: it reads the names of archives that
''' set flag bit 11 (and every ASCII name, as in packages); the entries written here keep bit 11
''' clear, so other tools show a non-ASCII name written here in their own code page.
''' </summary>
Friend NotInheritable Class EncodingCache
    Private Sub New()
    End Sub

    Friend Shared ReadOnly Property Encoding() As System.Text.Encoding
        Get
            Return System.Text.Encoding.UTF8
        End Get
    End Property
End Class
End Namespace
