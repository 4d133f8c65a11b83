Namespace C1.C1Zip
    ''' <summary>
    ''' Raised when a zip file or one of its entries cannot be read or written. fileName names the
    ''' archive or entry the error is about; no caller reads it back.
    ''' </summary>
    Public Class ZipFileException
        Inherits Exception

        Public Sub New(ByVal message As String, ByVal fileName As String)
            MyBase.New(message)
        End Sub
    End Class
End Namespace
