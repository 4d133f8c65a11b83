' A plain stand-in for PowerPoint's automation object ("PowerPoint.Application") on this machine,
' which has no PowerPoint. Mono has no COM: its VB run-time CreateObject finds this class by its
' ProgId among the DLLs in the program's folder. Only the members ObneBex calls are here.
' Presentations.Open reads the Office Open XML package, whatever the extension, with ZipArchive
' and System.Xml: slides in presentation order, their notes, and the slide, notes and handout
' masters (shapes: Slides.vb). Left out: legacy binary .ppt and encrypted files (Open throws),
' passwords (a "::password" suffix is dropped), saving, and windows: opening with a window or
' selecting a slide only writes a line to standard output.
Imports System.IO
Imports System.IO.Compression
Imports System.Runtime.InteropServices
Imports System.Xml

Namespace PowerPoint

<ComVisible(True), ProgId("PowerPoint.Application")>
Public Class Application

    Public ReadOnly Property Version As String = "16.0"

    ' Nothing to show on this machine; kept so that the program can set it.
    Public Property Visible As Boolean

    Public ReadOnly Property Presentations As New Presentations

End Class

Public Class Presentations

    ' ReadOnly and Untitled change nothing here: the stand-in never writes the file.
    Public Function Open(ByVal FileName As String, Optional ByVal [ReadOnly] As Boolean = False, Optional ByVal Untitled As Boolean = False, Optional ByVal WithWindow As Boolean = True) As Presentation
        ' "path::password" opens a protected file in PowerPoint. The password is dropped; a
        ' "::" followed by a folder separator belongs to the path and stays.
        Dim i As Integer = FileName.LastIndexOf("::")
        If i > 0 AndAlso FileName.IndexOfAny(New Char() {"/"c, "\"c}, i) < 0 Then
            FileName = FileName.Substring(0, i)
        End If

        Dim pres As New Presentation(FileName)
        If WithWindow Then Console.WriteLine("PowerPoint stand-in: opened " & FileName)
        Return pres
    End Function

End Class

Public Class Presentation

    Public ReadOnly Property Slides As New ItemList(Of Slide)
    Public ReadOnly Property SlideMaster As Master
    Public ReadOnly Property NotesMaster As Master
    Public ReadOnly Property HandoutMaster As Master

    ' A file that is not a zip package (a legacy .ppt, an encrypted package) throws here.
    Friend Sub New(ByVal fileName As String)
        Using zip As New ZipArchive(File.OpenRead(fileName), ZipArchiveMode.Read)
            Dim rels As List(Of String()) = ReadRels(zip, "ppt/presentation.xml")
            Dim pres As XmlDocument = ReadPart(zip, "ppt/presentation.xml")
            If pres Is Nothing Then Throw New InvalidDataException("No presentation part in " & fileName)

            ' A master without a background colour of its own is white.
            SlideMaster = New Master(ReadPart(zip, RelTarget(rels, "/slideMaster")), Nothing)
            NotesMaster = New Master(ReadPart(zip, RelTarget(rels, "/notesMaster")), Nothing)
            HandoutMaster = New Master(ReadPart(zip, RelTarget(rels, "/handoutMaster")), Nothing)

            For Each sldId As XmlElement In pres.SelectNodes("/p:presentation/p:sldIdLst/p:sldId", Ns)
                Dim slidePart As String = RelTarget(rels, "", sldId.GetAttribute("id", RelNs))
                Dim notesPart As String = RelTarget(ReadRels(zip, slidePart), "/notesSlide")
                Slides.Items.Add(New Slide(Slides.Count + 1, ReadPart(zip, slidePart), ReadPart(zip, notesPart), SlideMaster))
            Next
        End Using
    End Sub

    ' Everything was read at Open, so closing only lets go of the slides.
    Public Sub Close()
        Slides.Items.Clear()
    End Sub

End Class

' Reading the parts of the package.
Friend Module Package

    Friend Const RelNs As String = "http://schemas.openxmlformats.org/officeDocument/2006/relationships"
    Friend ReadOnly Ns As XmlNamespaceManager = MakeNs()

    Private Function MakeNs() As XmlNamespaceManager
        Dim m As New XmlNamespaceManager(New NameTable)
        m.AddNamespace("p", "http://schemas.openxmlformats.org/presentationml/2006/main")
        m.AddNamespace("a", "http://schemas.openxmlformats.org/drawingml/2006/main")
        m.AddNamespace("rel", "http://schemas.openxmlformats.org/package/2006/relationships")
        Return m
    End Function

    ' The part as XML, or Nothing when the package has no such part.
    Friend Function ReadPart(ByVal zip As ZipArchive, ByVal partName As String) As XmlDocument
        If partName Is Nothing Then Return Nothing
        Dim entry As ZipArchiveEntry = zip.GetEntry(partName)
        If entry Is Nothing Then Return Nothing
        Dim doc As New XmlDocument
        Using s As Stream = entry.Open()
            doc.Load(s)
        End Using
        Return doc
    End Function

    ' The relationships of a part, in file order, each as {Id, Type, part name of the target}.
    Friend Function ReadRels(ByVal zip As ZipArchive, ByVal partName As String) As List(Of String())
        Dim result As New List(Of String())
        If partName Is Nothing Then Return result
        Dim folder As String = Path.GetDirectoryName(partName).Replace("\", "/")
        Dim doc As XmlDocument = ReadPart(zip, folder & "/_rels/" & Path.GetFileName(partName) & ".rels")
        If doc Is Nothing Then Return result
        For Each r As XmlElement In doc.SelectNodes("/rel:Relationships/rel:Relationship", Ns)
            If r.GetAttribute("TargetMode") <> "External" Then
                result.Add(New String() {r.GetAttribute("Id"), r.GetAttribute("Type"), Resolve(folder, r.GetAttribute("Target"))})
            End If
        Next
        Return result
    End Function

    ' The target of the first relationship whose type ends with typeEnd (and with the given Id,
    ' if one is given), or Nothing.
    Friend Function RelTarget(ByVal rels As List(Of String()), ByVal typeEnd As String, Optional ByVal id As String = Nothing) As String
        For Each r As String() In rels
            If (id Is Nothing OrElse r(0) = id) AndAlso r(1).EndsWith(typeEnd) Then Return r(2)
        Next
        Return Nothing
    End Function

    ' A target is relative to the folder of its source part, or absolute from the package root.
    Private Function Resolve(ByVal folder As String, ByVal target As String) As String
        Dim parts As New List(Of String)
        If Not target.StartsWith("/") Then target = folder & "/" & target
        For Each s As String In target.Split("/"c)
            If s = ".." Then
                If parts.Count > 0 Then parts.RemoveAt(parts.Count - 1)
            ElseIf s <> "" And s <> "." Then
                parts.Add(s)
            End If
        Next
        Return String.Join("/", parts)
    End Function

End Module

End Namespace
