Imports System.IO.Compression
Imports System.Reflection
Imports System.Threading

<Assembly: Apartment(ApartmentState.STA)>

Namespace Tests
''' <summary>
''' Drives the program as a user would: pumps its message loop, answers its message boxes, reaches
''' its private handlers, and makes small presentation packages.
''' </summary>
Public Module Support

    ''' <summary>The texts of the message boxes answered so far.</summary>
    Public Messages As New List(Of String)
    ''' <summary>
    ''' This is the result given to every box the timer closes. It stays OK until AnswerBoxes
    ''' changes it.
    ''' </summary>
    Private answerWith As DialogResult = DialogResult.OK
    ''' <summary>
    ''' The timer is created on the first AnswerBoxes call and left running for the rest of the test
    ''' run.
    ''' </summary>
    Private closer As System.Windows.Forms.Timer

    ''' <summary>From now on every message box is answered with result and its text recorded.</summary>
    Public Sub AnswerBoxes(ByVal result As DialogResult)
        answerWith = result
        ' Each call starts a fresh record, so Messages holds only the boxes answered since the
        ' latest call.
        Messages.Clear()
        ' A second timer would answer each box twice and record its text twice, so later calls
        ' only change the result.
        If closer Is Nothing Then
            ' A Windows Forms timer ticks on the UI thread whenever messages are pumped, including
            ' inside the modal loop of an open box. This means boxes are answered even while the
            ' code that showed them is blocked.
            closer = New System.Windows.Forms.Timer With {.Interval = 50}
            AddHandler closer.Tick, AddressOf CloseBoxes
            closer.Start()
        End If
    End Sub

    Private Sub CloseBoxes(ByVal sender As Object, ByVal e As EventArgs)
        ' The forms are copied to an array first because answering a box closes it and changes
        ' OpenForms during the loop.
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToArray()
            ' Boxes are found by type name. The Visible check skips a box that was already
            ' answered but is not yet gone.
            If f.GetType().Name = "MessageBoxForm" AndAlso f.Visible Then
                ' The text comes from the form's non-public msgbox_text field. If that field were
                ' absent, GetField would return Nothing and this line would throw.
                Messages.Add(CStr(f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)))
                ' Setting DialogResult on a form shown modally closes it and hands this result
                ' back to the code that showed it.
                f.DialogResult = answerWith
            End If
        Next
    End Sub

    ''' <summary>
    ''' This runs the message loop in 10 ms steps until done returns True or the time runs out. A
    ''' timeout is silent, so callers must check the outcome themselves.
    ''' </summary>
    Public Sub Pump(ByVal done As Func(Of Boolean), Optional ByVal seconds As Integer = 30)
        Dim limit As DateTime = DateTime.Now.AddSeconds(seconds)
        Do
            Application.DoEvents()
            Thread.Sleep(10)
        Loop Until done() OrElse DateTime.Now > limit
    End Sub

    ''' <summary>The main form as the program starts it: the default instance, shown.</summary>
    Public Function StartMain() As ObneBex.frmMain
        ' Any box raised while the form loads is answered with OK.
        AnswerBoxes(DialogResult.OK)
        ' This is the project's default instance, so code that refers to frmMain by its class name
        ' works on this same form.
        Dim f As ObneBex.frmMain = My.MyProject.Forms.frmMain
        f.Show()
        ' This waits at most five seconds for the form to become visible.
        Pump(Function() f.Visible, 5)
        ' The test runner's own arguments reach the box like a user's paths; they are not ours.
        f.txtFolderName.Clear()
        Return f
    End Function

    Public Sub CloseAll()
        ' The forms are snapshotted again, since each Close removes a form from OpenForms.
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToArray()
            f.Close()
        Next
        ' This pumps until OpenForms is empty or five seconds pass, so the closing handlers get to
        ' run.
        Pump(Function() Application.OpenForms.Count = 0, 5)
    End Sub

    Public Function CallPrivate(ByVal target As Object, ByVal name As String, ParamArray args() As Object) As Object
        ' This finds a non-public instance method by name. A missing name gives Nothing and then a
        ' NullReferenceException, and an overloaded name gives an AmbiguousMatchException.
        ' Exceptions thrown by the method arrive wrapped in a TargetInvocationException.
        Return target.GetType().GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(target, args)
    End Function

    Public Sub SetPrivate(ByVal target As Object, ByVal name As String, ByVal value As Object)
        ' This sets a non-public instance field by name. A missing name throws the same way as in
        ' CallPrivate.
        target.GetType().GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(target, value)
    End Sub

    ''' <summary>Runs a search from the form's own button and waits for it to end.</summary>
    Public Sub Search(ByVal f As ObneBex.frmMain, ByVal paths As String, ByVal words As String)
        f.txtFolderName.Text = paths
        f.txtSearchWord.Text = words
        ' The label is cleared so the wait below cannot be satisfied by the count text of a
        ' previous search.
        f.ToolStripStatusLabelCnt.Text = ""
        f.btnSearch.PerformClick()
        ' The search is taken as finished once the search button is visible again and the status
        ' label holds a "(". This waits up to the default 30 seconds.
        Pump(Function() f.btnSearch.Visible AndAlso f.ToolStripStatusLabelCnt.Text.Contains("("))
    End Sub

    ''' <summary>Rows of the results list, each as its cells joined with "|".</summary>
    Public Function Rows(ByVal f As ObneBex.frmMain) As String()
        ' The first cell is the item's own text, so an item "a" with one more cell "b" reads as
        ' "a|b".
        Return f.lvResultFinal.Items.Cast(Of ListViewItem)().Select( _
            Function(i) String.Join("|", i.SubItems.Cast(Of ListViewItem.ListViewSubItem)().Select(Function(s) s.Text))).ToArray()
    End Function

    Public Function NewFolder() As String
        ' Each call makes a new folder under the temp path, named with the GUID's 32 hex digits.
        ' Nothing here deletes it.
        Dim d As String = Path.Combine(Path.GetTempPath(), "obnebex-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(d)
        Return d
    End Function

    ''' <summary>
    ''' These namespaces are declared on every part's root so the a:, p: and r: prefixes used in the
    ''' shape XML resolve.
    ''' </summary>
    Private Const NsP As String = "xmlns:a=""http://schemas.openxmlformats.org/drawingml/2006/main"" xmlns:p=""http://schemas.openxmlformats.org/presentationml/2006/main"" xmlns:r=""http://schemas.openxmlformats.org/officeDocument/2006/relationships"""
    ''' <summary>
    ''' The relationship kind taken from each target's file name is appended to this to form the
    ''' Type.
    ''' </summary>
    Private Const NsRel As String = "http://schemas.openxmlformats.org/officeDocument/2006/relationships/"

    ''' <summary>A text shape, for a slide, its notes or the master.</summary>
    Public Function TextShape(ByVal text As String) As String
        ' Every shape gets id 2. The text is escaped, so "a<b" is stored as "a&lt;b" and the XML
        ' stays well-formed.
        Return "<p:sp><p:nvSpPr><p:cNvPr id=""2"" name=""Text""/><p:cNvSpPr/><p:nvPr/></p:nvSpPr><p:spPr/><p:txBody><a:bodyPr/><a:p><a:r><a:t>" & _
            Security.SecurityElement.Escape(text) & "</a:t></a:r></a:p></p:txBody></p:sp>"
    End Function

    Private Function Part(ByVal root As String, ByVal shapes As String, ByVal color As String) As String
        ' A background element is added only when a colour is given, as six hex digits.
        Dim bg As String = If(color = "", "", "<p:bg><p:bgPr><a:solidFill><a:srgbClr val=""" & color & """/></a:solidFill><a:effectLst/></p:bgPr></p:bg>")
        ' Plain text, including an empty string, is wrapped in a text shape. Only text starting
        ' with "<" is used as shape XML unchanged.
        If Not shapes.StartsWith("<") Then shapes = TextShape(shapes)
        Return "<?xml version=""1.0"" encoding=""UTF-8""?><p:" & root & " " & NsP & "><p:cSld>" & bg & "<p:spTree>" & shapes & "</p:spTree></p:cSld></p:" & root & ">"
    End Function

    Private Function Rels(ByVal ParamArray targets() As String) As String
        Dim s As String = "<?xml version=""1.0"" encoding=""UTF-8""?><Relationships xmlns=""http://schemas.openxmlformats.org/package/2006/relationships"">"
        For i As Integer = 0 To targets.Length - 1
            ' The lazy letters before the digits give the kind. For example,
            ' "../notesSlides/notesSlide3.xml" gives "notesSlide" and "slides/slide12.xml" gives
            ' "slide".
            Dim kind As String = Regex.Match(targets(i), "(\w+?)\d+\.xml$").Groups(1).Value
            ' Ids follow the order of the targets, starting at rId1.
            s &= "<Relationship Id=""rId" & (i + 1) & """ Type=""" & NsRel & kind & """ Target=""" & targets(i) & """/>"
        Next
        Return s & "</Relationships>"
    End Function

    ''' <summary>
    ''' Writes a presentation package. Each slide is "text", "text|notes" or "text|notes|RRGGBB"
    ''' (its own background); a text starting with "&lt;" is the slide's shape XML itself.
    ''' </summary>
    Public Sub MakeDeck(ByVal fileName As String, ByVal master As String, ByVal ParamArray slides() As String)
        ' The master goes first so it becomes rId1 and slide n becomes rId(n+1). This matches the
        ' r:id written into the slide list.
        Dim targets As New List(Of String) From {"slideMasters/slideMaster1.xml"}
        Dim ids As String = ""
        Using zip As New ZipArchive(File.Create(fileName), ZipArchiveMode.Create)
            For n As Integer = 1 To slides.Length
                Dim f() As String = slides(n - 1).Split("|"c)
                targets.Add("slides/slide" & n & ".xml")
                ' Slide ids start at 256 for slide 1.
                ids &= "<p:sldId id=""" & (255 + n) & """ r:id=""rId" & (n + 1) & """/>"
                Write(zip, "ppt/slides/slide" & n & ".xml", Part("sld", f(0), If(f.Length > 2, f(2), "")))
                ' Notes and the slide's relationship part are written only when the notes field is
                ' non-empty. So "text||FF0000" gives a coloured slide without notes.
                If f.Length > 1 AndAlso f(1) <> "" Then
                    Write(zip, "ppt/slides/_rels/slide" & n & ".xml.rels", Rels("../slideLayouts/slideLayout1.xml", "../notesSlides/notesSlide" & n & ".xml"))
                    Write(zip, "ppt/notesSlides/notesSlide" & n & ".xml", Part("notes", f(1), ""))
                End If
            Next
            ' The master also takes "text|RRGGBB", with a white background when no colour is
            ' given.
            Dim m() As String = master.Split("|"c)
            Write(zip, "ppt/slideMasters/slideMaster1.xml", Part("sldMaster", m(0), If(m.Length > 1, m(1), "FFFFFF")))
            Write(zip, "ppt/_rels/presentation.xml.rels", Rels(targets.ToArray()))
            Write(zip, "ppt/presentation.xml", "<?xml version=""1.0"" encoding=""UTF-8""?><p:presentation " & NsP & _
                "><p:sldMasterIdLst><p:sldMasterId id=""2147483648"" r:id=""rId1""/></p:sldMasterIdLst><p:sldIdLst>" & ids & "</p:sldIdLst></p:presentation>")
        End Using
    End Sub

    Public Sub Write(ByVal zip As ZipArchive, ByVal name As String, ByVal text As String)
        ' Disposing the writer closes the entry stream, which is when its content is stored. Each
        ' call creates a new entry, even when the name already exists.
        Using w As New StreamWriter(zip.CreateEntry(name).Open())
            w.Write(text)
        End Using
    End Sub

End Module
End Namespace
