Namespace ObneBex
''' <summary>
''' One search over a shape, or over a part of a package file, shared by clsSearch2007x and
''' clsSerachDefault. Returns 1 on a hit and 0 otherwise.
''' </summary>
Public Interface itfSearch

    Function SearchText(ByVal oShape As Object, ByVal SearchString As String, Optional ByVal objZip As C1.C1Zip.C1ZipFile = Nothing, Optional ByVal prmPageCount As Integer = 0, Optional ByVal prmShapeType As String = "") As Integer

End Interface
End Namespace
