Imports Microsoft.Win32

Namespace Tests
''' <summary>
''' The program's jobs, through its own forms and handlers, with the PowerPoint stand-in beside
''' the tests. Each test runs under its own HOME (see README), so the registry starts empty.
''' </summary>
<TestFixture>
Public Class ProgramTests

    ''' <summary>
    ''' Set again by MakeFiles before each test; every deck path in the tests is built from it.
    ''' </summary>
    Private dir As String

    <SetUp>
    Public Sub MakeFiles()
        ' Each search below runs against this set of files: two decks that hold the keywords, one
        ' that can't be opened, and two that are never opened.
        dir = NewFolder()
        ' The decks are a.pptx, with slide 1 holding "alpha beta" and "slide notes" after the bar,
        ' slide 2 "gamma" and slide 3 "Alpha only"; a search for "alpha" therefore hits pages 1
        ' and 3, and only page 1 holds both keywords.
        MakeDeck(Path.Combine(dir, "a.pptx"), "master words", "alpha beta|slide notes", "gamma", "Alpha only")
        ' Presentation reads the package whatever its extension, so this ".ppt" file is searched
        ' like a .pptx and gives a second hit row.
        MakeDeck(Path.Combine(dir, "b.ppt"), "", "Alpha Beta")
        ' Not a zip package, so opening it throws; the search logs it as "<Open Error>" and counts
        ' one error.
        File.WriteAllText(Path.Combine(dir, "broken.pptx"), "not a presentation")
        ' Holds both keywords, but its extension keeps it out of the file list, so it must never
        ' appear among the hits.
        File.WriteAllText(Path.Combine(dir, "x.ppt.pdf"), "alpha beta")
        ' A dot-file with both keywords, also expected to stay out of the file list.
        MakeDeck(Path.Combine(dir, ".hidden.pptx"), "", "alpha beta")
    End Sub

    <TearDown>
    Public Sub CloseForms()
        CloseAll()
        ' Passing False lets the delete pass quietly when a test wrote no settings.
        Registry.CurrentUser.DeleteSubKeyTree("Software\privelix", False)
    End Sub

    <Test>
    Public Sub StartsAsTheLimitedEdition()
        Dim f As ObneBex.frmMain = StartMain()
        Assert.That(f.Text, [Is].EqualTo("モジサーチ (機能限定版)"))
        ' The list is 2 pixels narrower than Panel1.
        Assert.That(f.lvResultFinal.Width, [Is].EqualTo(f.SplitContainer1.Panel1.Width - 2), "the result list fills its panel")
        Assert.That(f.license_ToolStripMenuItem.Available Or f.preferences_ToolStripMenuItem.Available Or f.uninstall_ToolStripMenuItem.Available, [Is].False)
        ' Search targets are fixed in the limited edition, and its settings are written.
        Assert.That(f.Page_ToolStripMenuItem1.Enabled Or f.Note_ToolStripMenuItem1.Enabled Or f.Master_ToolStripMenuItem1.Enabled, [Is].False)
        ' The limited edition stores notes as "0" and the language as "1", which is Japanese
        ' (English is "2", as LanguageIsSwitchedAndStored shows).
        Assert.That(f.regRead("notes") & f.regRead("lang"), [Is].EqualTo("01"))
        ' The version comes from Application.Version, "16.0".
        Assert.That(My.MyProject.Forms.AboutBox1.LabelPPTVersion.Text, [Is].EqualTo(" PowerPoint Version 16.0"))
    End Sub

    <Test>
    Public Sub SearchListsHitPagesAndLogsOpenErrors()
        Dim f As ObneBex.frmMain = StartMain()
        Search(f, dir, "alpha beta")
        ' A row is file name, page right-aligned in four characters, size in bytes, last write
        ' time and folder, joined with bars.
        Dim row = Function(name As String) name & "|   1|" & New FileInfo(Path.Combine(dir, name)).Length & "|" & File.GetLastWriteTime(Path.Combine(dir, name)) & "|" & dir
        ' Slide 3 of a.pptx lacks "beta", so each deck gives a single row.
        Assert.That(Rows(f), [Is].EqualTo({row("a.pptx"), row("b.ppt")}))
        ' The three listed files are a.pptx, b.ppt and broken.pptx.
        Assert.That(f.lstResult.Items.Count, [Is].EqualTo(3), "the pdf and the dot-file are left out")
        Assert.That(f.txtLog.Text, [Is].EqualTo("<Open Error>" & Path.Combine(dir, "broken.pptx")))
        ' The count of 2 searched files leaves out the one that failed to open.
        Assert.That(f.ToolStripStatusLabelCnt.Text, [Is].EqualTo("2ファイル検索しました。(1 エラー)"))

        Search(f, dir, "delta")
        Assert.That(Messages, Has.Member("「delta」を含むファイルは見つかりませんでした。"))
    End Sub

    <Test>
    Public Sub KeywordsMustAllMatchIgnoringCaseAndWidth()
        Dim f As ObneBex.frmMain = StartMain()
        Dim deck As String = Path.Combine(dir, "a.pptx")
        ' Full-width letters and any case still match, so slides 1 and 3 both hit; EquivalentTo
        ' ignores their order.
        Search(f, deck, "ＡＬＰＨＡ")
        Assert.That(Rows(f).Select(Function(r) r.Split("|"c)(1)), [Is].EquivalentTo({"   1", "   3"}))
        ' A full-width space separates the two keywords, and a page must hold both, leaving page
        ' 1.
        Search(f, deck, "beta　ALPHA")
        Assert.That(Rows(f).Select(Function(r) r.Split("|"c)(1)), [Is].EqualTo({"   1"}))
    End Sub

    <Test>
    Public Sub TheLimitedEditionStopsAfterFiveHitPages()
        ' Seven hit slides, but the limit stops the rows at five.
        MakeDeck(Path.Combine(dir, "many.pptx"), "", "hit", "hit", "hit", "hit", "hit", "hit", "hit")
        Dim f As ObneBex.frmMain = StartMain()
        Search(f, Path.Combine(dir, "many.pptx"), "hit")
        Assert.That(Rows(f).Length, [Is].EqualTo(5))
    End Sub

    <Test>
    Public Sub EmptyInputGivesAWarningAndNoSearch()
        Dim f As ObneBex.frmMain = StartMain()
        f.txtSearchWord.Text = "alpha"
        f.btnSearch.PerformClick()
        ' Pump waits until the first message box appears, giving up after the limit in its second
        ' argument.
        Pump(Function() Messages.Count > 0, 5)
        f.txtFolderName.Text = dir
        ' A keyword of spaces only counts as empty, so this click gives the second warning instead
        ' of searching.
        f.txtSearchWord.Text = " "
        f.btnSearch.PerformClick()
        Pump(Function() Messages.Count > 1, 5)
        Assert.That(Messages, [Is].EqualTo({"検索するフォルダまたはファイルを入力してください。", "検索キーワードを入力してください。"}))
        ' Neither click started a search, so the search button is still shown and the file list is
        ' empty.
        Assert.That(f.btnSearch.Visible And f.lstResult.Items.Count = 0, [Is].True)
    End Sub

    <Test>
    Public Sub CancelStopsTheSearch()
        Dim f As ObneBex.frmMain = StartMain()
        f.txtFolderName.Text = dir
        f.txtSearchWord.Text = "alpha"
        f.btnSearch.PerformClick()
        ' The worker waits for the form to take its first path, so the flag is up before it looks.
        f.btnCancel.PerformClick()
        ' A search asked for before the worker has stopped starts no second worker.
        f.btnSearch.PerformClick()
        ' The folder panel is enabled again only once the worker has stopped.
        Pump(Function() f.pnlFolderSelect.Enabled, 10)
        Assert.That(f.btnSearch.Visible And f.pnlFolderSelect.Enabled, [Is].True)
        ' An empty status label followed by zero rows concatenates to "0".
        Assert.That(f.ToolStripStatusLabelCnt.Text & f.lvResultFinal.Items.Count, [Is].EqualTo("0"))
    End Sub

    <Test>
    Public Sub TemplateColourFilter()
        Dim deck As String = Path.Combine(dir, "colour.pptx")
        ' The third field sets a slide's background; Master turns "0000FF" into 255 * 65536 =
        ' 16711680. Slide 2 has none of its own and takes the slide master's.
        MakeDeck(deck, "", "alpha||0000FF", "alpha", "alpha||00FF00")
        Dim f As ObneBex.frmMain = StartMain()
        ' Page numbers are sorted so the comparison doesn't depend on row order.
        Dim pages = Function() String.Join(",", Rows(f).Select(Function(r) r.Split("|"c)(1).Trim()).OrderBy(Function(p) p))
        ' A slide that fails the filter is skipped, and the slides after it are still searched.
        f.rbColor1.Checked = True
        Search(f, deck, "alpha")
        ' The first colour option keeps only slide 2, the one without a colour of its own.
        Assert.That(pages(), [Is].EqualTo("2"))
        f.rbColor2.Checked = True
        Search(f, deck, "alpha")
        ' The second option keeps the two slides coloured blue and green.
        Assert.That(pages(), [Is].EqualTo("1,3"))
        f.rbColor3.Checked = True
        Search(f, deck, "alpha")
        ' The third option applies no filter.
        Assert.That(pages(), [Is].EqualTo("1,2,3"))
    End Sub

    <Test>
    Public Sub TargetsBehindTheEditionCheck()
        Dim f As ObneBex.frmMain = StartMain()
        ' Both private fields are forced so that the target menu items take effect.
        SetPrivate(f, "isLimitedEdition", False)
        SetPrivate(f, "findLimit", 0)
        Dim deck As String = Path.Combine(dir, "a.pptx")
        f.Slide_ToolStripMenuItem1.Checked = False
        f.Note_ToolStripMenuItem1.Checked = True
        f.Master_ToolStripMenuItem1.Checked = True
        Search(f, deck, "notes")
        ' The columns after the page are slide, notes and master; "○" marks where the hit was
        ' found.
        Assert.That(Rows(f)(0), Does.StartWith("a.pptx|   1|－|○|－|"))
        Search(f, deck, "master")
        ' A master hit has no page, shown as "－".
        Assert.That(Rows(f)(0), Does.StartWith("a.pptx|－|－|－|○|"))
        f.Page_ToolStripMenuItem1.Checked = False
        f.Slide_ToolStripMenuItem1.Checked = True
        f.Note_ToolStripMenuItem1.Checked = False
        Search(f, deck, "alpha")
        ' With Page unchecked the page column shows an ASCII "-", and both hits on pages 1 and 3
        ' share this prefix.
        Assert.That(Rows(f), Has.All.StartWith("a.pptx|-|○|－|－|"))
    End Sub

    <Test>
    Public Sub ColumnClickSortsAndToggles()
        Dim f As ObneBex.frmMain = StartMain()
        Search(f, dir, "alpha")
        Dim names = Function() String.Join(",", Rows(f).Select(Function(r) r.Split("|"c)(0)))
        CallPrivate(f, "lvResultFinal_ColumnClick", f.lvResultFinal, New ColumnClickEventArgs(0))
        ' The first click on column 0 sorts by name ascending; the second reverses it.
        Assert.That(names(), [Is].EqualTo("a.pptx,a.pptx,b.ppt"))
        CallPrivate(f, "lvResultFinal_ColumnClick", f.lvResultFinal, New ColumnClickEventArgs(0))
        Assert.That(names(), [Is].EqualTo("b.ppt,a.pptx,a.pptx"))
    End Sub

    <Test>
    Public Sub DoubleClickOpensTheHitPage()
        Dim f As ObneBex.frmMain = StartMain()
        Search(f, Path.Combine(dir, "a.pptx"), "only")
        f.lvResultFinal.Items(0).Selected = True
        Dim out As New StringWriter
        Dim stdout As TextWriter = Console.Out
        Console.SetOut(out)
        Try
            ' Standard output is captured because opening and selecting are only reported there;
            ' Finally restores it even when the handler throws.
            CallPrivate(f, "lvResultFinal_DoubleClick", f.lvResultFinal, EventArgs.Empty)
        Finally
            Console.SetOut(stdout)
        End Try
        Assert.That(out.ToString(), Does.Contain("opened " & dir & "\a.pptx").And.Contain("slide 3 selected"))

        File.Delete(Path.Combine(dir, "a.pptx"))
        ' The row is still selected, but its file is gone, so the handler shows a not-found
        ' message instead of opening it.
        CallPrivate(f, "lvResultFinal_DoubleClick", f.lvResultFinal, EventArgs.Empty)
        Pump(Function() Messages.Count > 0, 5)
        Assert.That(Messages(0), Does.EndWith("a.pptxが見つかりませんでした。"))
    End Sub

    <Test>
    Public Sub DropKeepsPresentationsAndFolders()
        Dim f As ObneBex.frmMain = StartMain()
        Dim drop = Function(paths() As String) New DragEventArgs(New DataObject(DataFormats.FileDrop, paths), 0, 0, 0, DragDropEffects.Copy, DragDropEffects.None)
        Dim missing As DragEventArgs = drop({dir, Path.Combine(dir, "none.pptx")})
        CallPrivate(f, "txtFolderName_DragEnter", f.txtFolderName, missing)
        ' One missing path refuses the whole drop.
        Assert.That(missing.Effect, [Is].EqualTo(DragDropEffects.None))
        Dim good As DragEventArgs = drop({Path.Combine(dir, "a.pptx"), Path.Combine(dir, "x.ppt.pdf"), dir})
        CallPrivate(f, "txtFolderName_DragEnter", f.txtFolderName, good)
        CallPrivate(f, "txtFolderName_DragDrop", f.txtFolderName, good)
        Assert.That(good.Effect, [Is].EqualTo(DragDropEffects.Copy))
        ' The pdf is dropped silently, and each kept path is followed by a line break.
        Assert.That(f.txtFolderName.Text, [Is].EqualTo(Path.Combine(dir, "a.pptx") & Environment.NewLine & dir & Environment.NewLine))
        ' Select Files offers the presentations and slide shows.
        Assert.That(f.OpenFileDialog1.Filter.Split("|"c), [Is].EqualTo({"すべてのファイル (*.*)", "*.*", "プレゼンテーションとスライドショー (*.ppt*;*.pps*)", "*.ppt*;*.pps*"}))
    End Sub

    <Test>
    Public Sub LanguageIsSwitchedAndStored()
        Dim f As ObneBex.frmMain = StartMain()
        f.en_ToolStripMenuItem.PerformClick()
        Assert.That(f.Text & "/" & f.btnSearch.Text & "/" & f.regRead("lang"), [Is].EqualTo("ObneBex (limited edition)/Find!/2"))
        ' The next start reads the stored language; the limited edition then stores Japanese again.
        CallPrivate(f, "initIni")
        Assert.That(f.en_ToolStripMenuItem.Checked And f.lngCode = 2, [Is].True)
        f.ja_ToolStripMenuItem.PerformClick()
        ' Japanese stores "1", and the button text has a full-width space.
        Assert.That(f.btnSearch.Text & f.regRead("lang"), [Is].EqualTo("検　索1"))
    End Sub

    <Test>
    Public Sub PreferencesShowStoredValuesApplyAndSave()
        Dim f As ObneBex.frmMain = StartMain()
        f.regWrite("masters", "1")
        f.regWrite("lang", "2")
        Dim p As ObneBex.frmPreferences = My.MyProject.Forms.frmPreferences
        p.Show()
        CallPrivate(p, "frmPreferences_Activated", p, EventArgs.Empty)
        ' The stored lang "2" selects combo index 1, and notes is still the "0" written at start.
        Assert.That(p.Masters_CheckBox.Checked And Not p.Notes_CheckBox.Checked And p.lng_ComboBox.SelectedIndex = 1, [Is].True)
        p.Notes_CheckBox.Checked = True
        ' Save writes the settings but leaves the form open.
        p.btnSave.PerformClick()
        Assert.That(f.regRead("notes"), [Is].EqualTo("1"))
        p.Pages_CheckBox.Checked = False
        ' Ok applies the form to the menu and language, then closes and disposes it.
        p.btnOk.PerformClick()
        Assert.That(Not f.Page_ToolStripMenuItem1.Checked And f.btnSearch.Text = "Find!" And p.IsDisposed, [Is].True)
        ' The disposed default instance is replaced by a new one when read again.
        p = My.MyProject.Forms.frmPreferences
        p.Show()
        p.btnCancel.PerformClick()
        Assert.That(p.IsDisposed, [Is].True)
    End Sub

    <Test>
    Public Sub AWrongLicenceKeyIsRefused()
        Dim f As ObneBex.frmMain = StartMain()
        Dim r As ObneBex.frmRegist = My.MyProject.Forms.frmRegist
        r.flg_strInitCode2.Text = f.strInitCode2
        r.flg_data1.Text = ""
        r.Show()
        ' The four key boxes get a key that the entered init code does not accept.
        r.liky1.Text = "1" : r.liky2.Text = "2" : r.liky3.Text = "3" : r.liky4.Text = "4"
        r.btnRegist.PerformClick()
        Pump(Function() Messages.Count > 0, 5)
        Assert.That(Messages, [Is].EqualTo({"入力されたキーに誤りがあります。" & vbNewLine & "ご確認ください。"}))
        ' A refused key leaves the form open and writes no licence data.
        Assert.That(r.Visible And r.flg_data1.Text = "", [Is].True)
    End Sub

    <Test>
    Public Sub UninstallDeletesTheSettingsAfterOk()
        Dim f As ObneBex.frmMain = StartMain()
        AnswerBoxes(DialogResult.Cancel)
        CallPrivate(f, "uninstall_ToolStripMenuItem_Click", f, EventArgs.Empty)
        ' Cancelling leaves the settings in place.
        Assert.That(f.regRead("lang"), [Is].EqualTo("1"))
        AnswerBoxes(DialogResult.OK)
        CallPrivate(f, "uninstall_ToolStripMenuItem_Click", f, EventArgs.Empty)
        ' After OK, regRead returns "nokey" for the deleted value, and the main form is closed.
        Assert.That(f.regRead("lang") & f.IsDisposed, [Is].EqualTo("nokeyTrue"))
    End Sub

    <Test>
    Public Sub ResizeAndSplitterKeepTheLayoutAndQuitCloses()
        Dim f As ObneBex.frmMain = StartMain()
        f.Size = New Drawing.Size(900, 700)
        ' At a width of 900 the panel is 900 - 39 = 861 wide, and at a height of 700 the split
        ' container is 700 - 270 = 430 high.
        Assert.That(f.pnlFolderSelect.Width & "," & f.SplitContainer1.Height, [Is].EqualTo("861,430"))
        ' The file button stays 124 pixels from the panel's right edge.
        Assert.That(f.btnSelectFile.Left, [Is].EqualTo(861 - 124))
        f.SplitContainer1.SplitterDistance = 100
        ' Moving the splitter resizes the list to fill Panel1 and the log to Panel2 less 2 pixels.
        Assert.That(f.lvResultFinal.Height & "," & f.txtLog.Height, [Is].EqualTo(f.SplitContainer1.Panel1.Height & "," & (f.SplitContainer1.Panel2.Height - 2)))
        f.quit_ToolStripMenuItem.PerformClick()
        Assert.That(f.IsDisposed, [Is].True)
    End Sub

End Class
End Namespace
