Imports System.IO.Compression

Namespace Tests
''' <summary>
''' The rules the search rests on: the package search (clsSearch2007x), the object-model search
''' (clsSerachDefault through the PowerPoint stand-in), and the announcement feed.
''' </summary>
<TestFixture>
Public Class SearchRuleTests

    <Test>
    Public Sub PackageSearchReadsSlideNotesMasterAndChartParts()
        Dim deck As String = Path.Combine(NewFolder(), "d.pptx")
        ' Slide 1 holds "alpha" with notes "notes words" and slide 2 holds "beta" with no notes.
        ' MakeDeck therefore writes no relationship part for slide 2, and the one added below is
        ' its only one.
        MakeDeck(deck, "master words", "alpha|notes words", "beta")
        ' The package is reopened for update so that slide 2 can be linked to a chart through its
        ' relationship part. The chart checks below depend on the search reaching the chart from
        ' that slide.
        Using zip As New ZipArchive(File.Open(deck, FileMode.Open), ZipArchiveMode.Update)
            Write(zip, "ppt/slides/_rels/slide2.xml.rels", "<Relationships><Relationship Id=""rId1"" Target=""../charts/chart1.xml""/></Relationships>")
            ' The chart carries a formula in c:f and a value in c:v, and only the value is
            ' expected to be found.
            Write(zip, "ppt/charts/chart1.xml", "<c:chartSpace><c:f>Sheet1!$A$1</c:f><c:v>Revenue</c:v></c:chartSpace>")
        End Using
        Dim zipFile As New C1.C1Zip.C1ZipFile
        zipFile.Open(deck)
        Dim search As New ObneBex.clsSearch2007x
        ' The first argument is passed as Nothing. The page number and the part name pick which
        ' part of the opened package is searched.
        Dim hit = Function(words As String, page As Integer, part As String) search.SearchText(Nothing, words, zipFile, page, part)
        ' In order, the expected results say: "alpha" is found on slide 1 and not on slide 2. The
        ' notes text counts only in the notesSlide part. The master's words match in either order.
        ' The chart value matches case-insensitively from the slide that links it. The chart
        ' formula does not match.
        Assert.That({hit("alpha", 1, "slide"), hit("alpha", 2, "slide"), hit("notes", 1, "slide"), hit("notes", 1, "notesSlide"), _
                     hit("words master", 1, "slideMaster"), hit("REVENUE", 2, "slide"), hit("Sheet1", 2, "slide")}, _
                    [Is].EqualTo({1, 0, 0, 1, 1, 1, 0}))
        zipFile.Close()
    End Sub

    <Test>
    Public Sub ObjectModelSearchReadsTextTablesAndGroups()
        Dim deck As String = Path.Combine(NewFolder(), "d.ppt")
        ' The slide's shape tree holds, in order, a text shape, a two-cell table and a group
        ' wrapping one more text shape. Each character of the results below lines up with one of
        ' these three.
        MakeDeck(deck, "", TextShape("Hello World") & _
            "<p:graphicFrame><p:nvGraphicFramePr><p:cNvPr id=""3"" name=""Table""/><p:cNvGraphicFramePr/><p:nvPr/></p:nvGraphicFramePr><p:xfrm/><a:graphic>" & _
            "<a:graphicData uri=""http://schemas.openxmlformats.org/drawingml/2006/table""><a:tbl><a:tr h=""0""><a:tc><a:txBody><a:bodyPr/><a:p><a:r><a:t>x</a:t></a:r></a:p></a:txBody></a:tc>" & _
            "<a:tc><a:txBody><a:bodyPr/><a:p><a:r><a:t>Cell Text</a:t></a:r></a:p></a:txBody></a:tc></a:tr></a:tbl></a:graphicData></a:graphic></p:graphicFrame>" & _
            "<p:grpSp><p:nvGrpSpPr><p:cNvPr id=""4"" name=""Group""/><p:cNvGrpSpPr/><p:nvPr/></p:nvGrpSpPr><p:grpSpPr/>" & TextShape("Grouped") & "</p:grpSp>")
        ' This is late-bound through the PowerPoint.Application ProgID, so the calls below are
        ' resolved at run time.
        Dim ppt As Object = CreateObject("PowerPoint.Application")
        ' The deck is opened read-only, as a titled presentation and without a window.
        Dim pres As Object = ppt.Presentations.Open(deck, True, False, False)
        Dim search As New ObneBex.clsSearch2007
        ' There is one search result per top-level shape, joined together, so "100" means only the
        ' text shape matched.
        Dim hits = Function(words As String) String.Join("", CType(pres.Slides(1).Shapes, IEnumerable).Cast(Of Object)().Select(Function(s) search.SearchText(s, words)))
        ' Full-width "ＨＥＬＬＯ" matching "Hello World" shows that width and case are ignored. The
        ' table's second cell and the grouped shape are reached through their containers.
        Assert.That({hits("ＨＥＬＬＯ"), hits("cell text"), hits("grouped")}, [Is].EqualTo({"100", "010", "001"}))
        pres.Close()
    End Sub

    <Test>
    Public Sub AnnouncementFeedGivesTheNewestEntry()
        Dim cwd As String = Environment.CurrentDirectory
        ' clsAnnouncementXML(True) reads feed_test.xml from the current directory. Giving each run
        ' a fresh folder keeps it from seeing another run's file.
        Environment.CurrentDirectory = NewFolder()
        Try
            File.WriteAllText("feed_test.xml", "<rss version=""2.0""><channel><title>News</title><item><title>2.0.0.0</title><description>New&lt;br&gt;things</description></item>" & _
                              "<item><title>1.0.0.0</title><description>old</description></item></channel></rss>")
            Dim a As New ObneBex.clsAnnouncementXML(True)
            ' items counts from 1 and items_announcement from 0, and both start with the feed's
            ' first entry. The escaped &lt;br&gt; comes back as a real <br> tag.
            Assert.That(a.items(1).title & "/" & a.items_announcement(0).description & "/" & a.items_announcement(1).title, [Is].EqualTo("2.0.0.0/New<br>things/1.0.0.0"))
            ' An unterminated feed yields an empty title rather than an exception. A missing file,
            ' checked below, does the same.
            File.WriteAllText("feed_test.xml", "<rss><channel>")
            Assert.That(New ObneBex.clsAnnouncementXML(True).items(1).title, [Is].EqualTo(""))
            File.Delete("feed_test.xml")
            Assert.That(New ObneBex.clsAnnouncementXML(True).items_announcement(0).title, [Is].EqualTo(""))
        Finally
            ' This is restored in Finally because the current directory belongs to the whole
            ' process, and later tests resolve relative paths against it.
            Environment.CurrentDirectory = cwd
        End Try
    End Sub

End Class
End Namespace
