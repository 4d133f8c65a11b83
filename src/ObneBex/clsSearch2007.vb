Namespace ObneBex
''' <summary>
''' Search of three-letter-extension files for PowerPoint 12 and later. It walks PowerPoint's
''' object model the same way as clsSerachDefault, so it is that search.
''' </summary>
Public Class clsSearch2007
    Inherits clsSerachDefault

End Class
End Namespace
