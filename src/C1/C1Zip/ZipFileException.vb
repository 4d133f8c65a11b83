Namespace C1.C1Zip
    ''' <summary>
    ''' Raised when a zip file or one of its entries cannot be read or written.
    ''' </summary>
    Public Class ZipFileException
        Inherits Exception

        Private fileNameValue As String

        Public Sub New(ByVal message As String, ByVal fileName As String)
            MyBase.New(message)
            fileNameValue = fileName
        End Sub
        ''' <summary>
        ''' The archive or entry the error is about.
        ''' </summary>
        Public ReadOnly Property FileName() As String
            Get
                Return fileNameValue
            End Get
        End Property
    End Class
End Namespace
