Namespace ObneBex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.btnSelectFolder = New System.Windows.Forms.Button()
        Me.txtFolderName = New System.Windows.Forms.TextBox()
        Me.lblFolderName = New System.Windows.Forms.Label()
        Me.lblSearchWord = New System.Windows.Forms.Label()
        Me.txtSearchWord = New System.Windows.Forms.TextBox()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.lstResult = New System.Windows.Forms.ListBox()
        Me.lstResultFinal = New System.Windows.Forms.ListBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.btnSearch = New System.Windows.Forms.Button()
        Me.rbColor2 = New System.Windows.Forms.RadioButton()
        Me.rbColor1 = New System.Windows.Forms.RadioButton()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.File_ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.selectFile_ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.selectFolder_ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator()
        Me.quit_ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Option_ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.searchCondition_ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Page_ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Slide_ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Note_ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Master_ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.language_ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ja_ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.en_ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripSeparator()
        Me.preferences_ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Help_ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.homepage_ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem4 = New System.Windows.Forms.ToolStripSeparator()
        Me.onlineManual_ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.faq_ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripSeparator()
        Me.license_ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.versionInfo_ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.ToolStripStatusLabelVersion = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripProgressBar = New System.Windows.Forms.ToolStripProgressBar()
        Me.ToolStripStatusLabelCnt = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabelFilename = New System.Windows.Forms.ToolStripStatusLabel()
        Me.pnlSearch = New System.Windows.Forms.Panel()
        Me.rbColor3 = New System.Windows.Forms.RadioButton()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.pnlFolderSelect = New System.Windows.Forms.Panel()
        Me.btnSelectFile = New System.Windows.Forms.Button()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.BackgroundWorker1 = New System.ComponentModel.BackgroundWorker()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lvResultFinal = New System.Windows.Forms.ListView()
        Me.txtLog = New System.Windows.Forms.TextBox()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.uninstall_ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuStrip1.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.pnlSearch.SuspendLayout()
        Me.pnlFolderSelect.SuspendLayout()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'FolderBrowserDialog1
        '
        Me.FolderBrowserDialog1.ShowNewFolderButton = False
        '
        'btnSelectFolder
        '
        Me.btnSelectFolder.Image = CType(resources.GetObject("btnSelectFolder.Image"), System.Drawing.Image)
        Me.btnSelectFolder.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnSelectFolder.Location = New System.Drawing.Point(405, 41)
        Me.btnSelectFolder.Name = "btnSelectFolder"
        Me.btnSelectFolder.Size = New System.Drawing.Size(106, 30)
        Me.btnSelectFolder.TabIndex = 1
        Me.btnSelectFolder.Text = "フォルダの選択 "
        Me.btnSelectFolder.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnSelectFolder.UseVisualStyleBackColor = True
        '
        'txtFolderName
        '
        Me.txtFolderName.AllowDrop = True
        Me.txtFolderName.Location = New System.Drawing.Point(11, 18)
        Me.txtFolderName.Multiline = True
        Me.txtFolderName.Name = "txtFolderName"
        Me.txtFolderName.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtFolderName.Size = New System.Drawing.Size(366, 45)
        Me.txtFolderName.TabIndex = 0
        '
        'lblFolderName
        '
        Me.lblFolderName.AutoSize = True
        Me.lblFolderName.Location = New System.Drawing.Point(9, 3)
        Me.lblFolderName.Name = "lblFolderName"
        Me.lblFolderName.Size = New System.Drawing.Size(80, 12)
        Me.lblFolderName.TabIndex = 2
        Me.lblFolderName.Text = "ファイル/フォルダ"
        '
        'lblSearchWord
        '
        Me.lblSearchWord.AutoSize = True
        Me.lblSearchWord.Location = New System.Drawing.Point(9, 3)
        Me.lblSearchWord.Name = "lblSearchWord"
        Me.lblSearchWord.Size = New System.Drawing.Size(77, 12)
        Me.lblSearchWord.TabIndex = 3
        Me.lblSearchWord.Text = "検索キーワード"
        '
        'txtSearchWord
        '
        Me.txtSearchWord.Location = New System.Drawing.Point(11, 21)
        Me.txtSearchWord.Name = "txtSearchWord"
        Me.txtSearchWord.Size = New System.Drawing.Size(366, 19)
        Me.txtSearchWord.TabIndex = 2
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(608, 70)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(88, 19)
        Me.Button2.TabIndex = 6
        Me.Button2.Text = "TEST検索"
        Me.Button2.UseVisualStyleBackColor = True
        Me.Button2.Visible = False
        '
        'lstResult
        '
        Me.lstResult.FormattingEnabled = True
        Me.lstResult.ItemHeight = 12
        Me.lstResult.Location = New System.Drawing.Point(608, 100)
        Me.lstResult.Name = "lstResult"
        Me.lstResult.Size = New System.Drawing.Size(528, 184)
        Me.lstResult.TabIndex = 7
        Me.lstResult.Visible = False
        '
        'lstResultFinal
        '
        Me.lstResultFinal.FormattingEnabled = True
        Me.lstResultFinal.ItemHeight = 12
        Me.lstResultFinal.Location = New System.Drawing.Point(608, 315)
        Me.lstResultFinal.Name = "lstResultFinal"
        Me.lstResultFinal.Size = New System.Drawing.Size(528, 184)
        Me.lstResultFinal.TabIndex = 8
        Me.lstResultFinal.Visible = False
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(608, 290)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(88, 19)
        Me.Button1.TabIndex = 9
        Me.Button1.Text = "TEST検索2"
        Me.Button1.UseVisualStyleBackColor = True
        Me.Button1.Visible = False
        '
        'btnSearch
        '
        Me.btnSearch.Location = New System.Drawing.Point(405, 23)
        Me.btnSearch.Name = "btnSearch"
        Me.btnSearch.Size = New System.Drawing.Size(106, 52)
        Me.btnSearch.TabIndex = 3
        Me.btnSearch.Text = "検　索"
        Me.btnSearch.UseVisualStyleBackColor = True
        '
        'rbColor2
        '
        Me.rbColor2.AutoSize = True
        Me.rbColor2.Location = New System.Drawing.Point(182, 52)
        Me.rbColor2.Name = "rbColor2"
        Me.rbColor2.Size = New System.Drawing.Size(59, 16)
        Me.rbColor2.TabIndex = 1
        Me.rbColor2.Text = "白以外"
        Me.rbColor2.UseVisualStyleBackColor = True
        '
        'rbColor1
        '
        Me.rbColor1.AutoSize = True
        Me.rbColor1.Location = New System.Drawing.Point(128, 52)
        Me.rbColor1.Name = "rbColor1"
        Me.rbColor1.Size = New System.Drawing.Size(35, 16)
        Me.rbColor1.TabIndex = 0
        Me.rbColor1.Text = "白"
        Me.rbColor1.UseVisualStyleBackColor = True
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.File_ToolStripMenuItem, Me.Option_ToolStripMenuItem, Me.Help_ToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(550, 26)
        Me.MenuStrip1.TabIndex = 10
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'File_ToolStripMenuItem
        '
        Me.File_ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.selectFile_ToolStripMenuItem, Me.selectFolder_ToolStripMenuItem, Me.ToolStripMenuItem1, Me.quit_ToolStripMenuItem})
        Me.File_ToolStripMenuItem.Name = "File_ToolStripMenuItem"
        Me.File_ToolStripMenuItem.ShortcutKeyDisplayString = ""
        Me.File_ToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Alt Or System.Windows.Forms.Keys.F), System.Windows.Forms.Keys)
        Me.File_ToolStripMenuItem.Size = New System.Drawing.Size(85, 22)
        Me.File_ToolStripMenuItem.Text = "ファイル(&F)"
        '
        'selectFile_ToolStripMenuItem
        '
        Me.selectFile_ToolStripMenuItem.Name = "selectFile_ToolStripMenuItem"
        Me.selectFile_ToolStripMenuItem.Size = New System.Drawing.Size(160, 22)
        Me.selectFile_ToolStripMenuItem.Text = "ファイルの選択"
        '
        'selectFolder_ToolStripMenuItem
        '
        Me.selectFolder_ToolStripMenuItem.Name = "selectFolder_ToolStripMenuItem"
        Me.selectFolder_ToolStripMenuItem.Size = New System.Drawing.Size(160, 22)
        Me.selectFolder_ToolStripMenuItem.Text = "フォルダの選択"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(157, 6)
        '
        'quit_ToolStripMenuItem
        '
        Me.quit_ToolStripMenuItem.Name = "quit_ToolStripMenuItem"
        Me.quit_ToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Alt Or System.Windows.Forms.Keys.X), System.Windows.Forms.Keys)
        Me.quit_ToolStripMenuItem.Size = New System.Drawing.Size(160, 22)
        Me.quit_ToolStripMenuItem.Text = "終了(&X)"
        '
        'Option_ToolStripMenuItem
        '
        Me.Option_ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.searchCondition_ToolStripMenuItem, Me.language_ToolStripMenuItem, Me.ToolStripMenuItem2, Me.preferences_ToolStripMenuItem})
        Me.Option_ToolStripMenuItem.Name = "Option_ToolStripMenuItem"
        Me.Option_ToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Alt Or System.Windows.Forms.Keys.O), System.Windows.Forms.Keys)
        Me.Option_ToolStripMenuItem.Size = New System.Drawing.Size(99, 22)
        Me.Option_ToolStripMenuItem.Text = "オプション(&O)"
        '
        'searchCondition_ToolStripMenuItem
        '
        Me.searchCondition_ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Page_ToolStripMenuItem1, Me.Slide_ToolStripMenuItem1, Me.Note_ToolStripMenuItem1, Me.Master_ToolStripMenuItem1})
        Me.searchCondition_ToolStripMenuItem.Name = "searchCondition_ToolStripMenuItem"
        Me.searchCondition_ToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.searchCondition_ToolStripMenuItem.Text = "検索条件"
        '
        'Page_ToolStripMenuItem1
        '
        Me.Page_ToolStripMenuItem1.Checked = True
        Me.Page_ToolStripMenuItem1.CheckOnClick = True
        Me.Page_ToolStripMenuItem1.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Page_ToolStripMenuItem1.Name = "Page_ToolStripMenuItem1"
        Me.Page_ToolStripMenuItem1.Size = New System.Drawing.Size(124, 22)
        Me.Page_ToolStripMenuItem1.Text = "ページ"
        '
        'Slide_ToolStripMenuItem1
        '
        Me.Slide_ToolStripMenuItem1.Checked = True
        Me.Slide_ToolStripMenuItem1.CheckOnClick = True
        Me.Slide_ToolStripMenuItem1.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Slide_ToolStripMenuItem1.Name = "Slide_ToolStripMenuItem1"
        Me.Slide_ToolStripMenuItem1.Size = New System.Drawing.Size(124, 22)
        Me.Slide_ToolStripMenuItem1.Text = "スライド"
        '
        'Note_ToolStripMenuItem1
        '
        Me.Note_ToolStripMenuItem1.Checked = True
        Me.Note_ToolStripMenuItem1.CheckOnClick = True
        Me.Note_ToolStripMenuItem1.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Note_ToolStripMenuItem1.Name = "Note_ToolStripMenuItem1"
        Me.Note_ToolStripMenuItem1.Size = New System.Drawing.Size(152, 22)
        Me.Note_ToolStripMenuItem1.Text = "ノート"
        '
        'Master_ToolStripMenuItem1
        '
        Me.Master_ToolStripMenuItem1.Checked = True
        Me.Master_ToolStripMenuItem1.CheckOnClick = True
        Me.Master_ToolStripMenuItem1.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Master_ToolStripMenuItem1.Name = "Master_ToolStripMenuItem1"
        Me.Master_ToolStripMenuItem1.Size = New System.Drawing.Size(152, 22)
        Me.Master_ToolStripMenuItem1.Text = "マスタ"
        '
        'language_ToolStripMenuItem
        '
        Me.language_ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ja_ToolStripMenuItem, Me.en_ToolStripMenuItem})
        Me.language_ToolStripMenuItem.Name = "language_ToolStripMenuItem"
        Me.language_ToolStripMenuItem.Size = New System.Drawing.Size(124, 22)
        Me.language_ToolStripMenuItem.Text = "言語"
        '
        'ja_ToolStripMenuItem
        '
        Me.ja_ToolStripMenuItem.Checked = True
        Me.ja_ToolStripMenuItem.CheckOnClick = True
        Me.ja_ToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ja_ToolStripMenuItem.Name = "ja_ToolStripMenuItem"
        Me.ja_ToolStripMenuItem.Size = New System.Drawing.Size(112, 22)
        Me.ja_ToolStripMenuItem.Text = "日本語"
        '
        'en_ToolStripMenuItem
        '
        Me.en_ToolStripMenuItem.CheckOnClick = True
        Me.en_ToolStripMenuItem.Name = "en_ToolStripMenuItem"
        Me.en_ToolStripMenuItem.Size = New System.Drawing.Size(112, 22)
        Me.en_ToolStripMenuItem.Text = "英語"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(121, 6)
        '
        'preferences_ToolStripMenuItem
        '
        Me.preferences_ToolStripMenuItem.Name = "preferences_ToolStripMenuItem"
        Me.preferences_ToolStripMenuItem.Size = New System.Drawing.Size(124, 22)
        Me.preferences_ToolStripMenuItem.Text = "環境設定"
        '
        'Help_ToolStripMenuItem
        '
        Me.Help_ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.homepage_ToolStripMenuItem, Me.ToolStripMenuItem4, Me.onlineManual_ToolStripMenuItem, Me.faq_ToolStripMenuItem, Me.ToolStripMenuItem3, Me.license_ToolStripMenuItem, Me.uninstall_ToolStripMenuItem, Me.versionInfo_ToolStripMenuItem})
        Me.Help_ToolStripMenuItem.Name = "Help_ToolStripMenuItem"
        Me.Help_ToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Alt Or System.Windows.Forms.Keys.H), System.Windows.Forms.Keys)
        Me.Help_ToolStripMenuItem.Size = New System.Drawing.Size(75, 22)
        Me.Help_ToolStripMenuItem.Text = "ヘルプ(&H)"
        '
        'homepage_ToolStripMenuItem
        '
        Me.homepage_ToolStripMenuItem.Name = "homepage_ToolStripMenuItem"
        Me.homepage_ToolStripMenuItem.Size = New System.Drawing.Size(220, 22)
        Me.homepage_ToolStripMenuItem.Text = "ホームページ"
        '
        'ToolStripMenuItem4
        '
        Me.ToolStripMenuItem4.Name = "ToolStripMenuItem4"
        Me.ToolStripMenuItem4.Size = New System.Drawing.Size(217, 6)
        '
        'onlineManual_ToolStripMenuItem
        '
        Me.onlineManual_ToolStripMenuItem.Name = "onlineManual_ToolStripMenuItem"
        Me.onlineManual_ToolStripMenuItem.Size = New System.Drawing.Size(220, 22)
        Me.onlineManual_ToolStripMenuItem.Text = "オンラインマニュアル"
        '
        'faq_ToolStripMenuItem
        '
        Me.faq_ToolStripMenuItem.Name = "faq_ToolStripMenuItem"
        Me.faq_ToolStripMenuItem.Size = New System.Drawing.Size(220, 22)
        Me.faq_ToolStripMenuItem.Text = "Q&&A(よくある質問と答え)"
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(217, 6)
        '
        'license_ToolStripMenuItem
        '
        Me.license_ToolStripMenuItem.Name = "license_ToolStripMenuItem"
        Me.license_ToolStripMenuItem.Size = New System.Drawing.Size(220, 22)
        Me.license_ToolStripMenuItem.Text = "ライセンス入力"
        '
        'versionInfo_ToolStripMenuItem
        '
        Me.versionInfo_ToolStripMenuItem.Name = "versionInfo_ToolStripMenuItem"
        Me.versionInfo_ToolStripMenuItem.Size = New System.Drawing.Size(220, 22)
        Me.versionInfo_ToolStripMenuItem.Text = "バージョン情報"
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabelVersion, Me.ToolStripProgressBar, Me.ToolStripStatusLabelCnt, Me.ToolStripStatusLabelFilename})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 433)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(550, 23)
        Me.StatusStrip1.TabIndex = 11
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'ToolStripStatusLabelVersion
        '
        Me.ToolStripStatusLabelVersion.Name = "ToolStripStatusLabelVersion"
        Me.ToolStripStatusLabelVersion.Size = New System.Drawing.Size(50, 18)
        Me.ToolStripStatusLabelVersion.Text = "Version"
        '
        'ToolStripProgressBar
        '
        Me.ToolStripProgressBar.Name = "ToolStripProgressBar"
        Me.ToolStripProgressBar.Size = New System.Drawing.Size(100, 17)
        Me.ToolStripProgressBar.Step = 1
        Me.ToolStripProgressBar.Visible = False
        '
        'ToolStripStatusLabelCnt
        '
        Me.ToolStripStatusLabelCnt.Name = "ToolStripStatusLabelCnt"
        Me.ToolStripStatusLabelCnt.Size = New System.Drawing.Size(42, 18)
        Me.ToolStripStatusLabelCnt.Text = "Count"
        '
        'ToolStripStatusLabelFilename
        '
        Me.ToolStripStatusLabelFilename.Name = "ToolStripStatusLabelFilename"
        Me.ToolStripStatusLabelFilename.Size = New System.Drawing.Size(63, 18)
        Me.ToolStripStatusLabelFilename.Text = "FileName"
        '
        'pnlSearch
        '
        Me.pnlSearch.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlSearch.Controls.Add(Me.rbColor3)
        Me.pnlSearch.Controls.Add(Me.Label1)
        Me.pnlSearch.Controls.Add(Me.lblSearchWord)
        Me.pnlSearch.Controls.Add(Me.btnSearch)
        Me.pnlSearch.Controls.Add(Me.rbColor1)
        Me.pnlSearch.Controls.Add(Me.rbColor2)
        Me.pnlSearch.Controls.Add(Me.txtSearchWord)
        Me.pnlSearch.Location = New System.Drawing.Point(11, 109)
        Me.pnlSearch.Name = "pnlSearch"
        Me.pnlSearch.Size = New System.Drawing.Size(529, 89)
        Me.pnlSearch.TabIndex = 12
        '
        'rbColor3
        '
        Me.rbColor3.AutoSize = True
        Me.rbColor3.Checked = True
        Me.rbColor3.Location = New System.Drawing.Point(256, 52)
        Me.rbColor3.Name = "rbColor3"
        Me.rbColor3.Size = New System.Drawing.Size(52, 16)
        Me.rbColor3.TabIndex = 5
        Me.rbColor3.TabStop = True
        Me.rbColor3.Text = "すべて"
        Me.rbColor3.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(26, 52)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(86, 12)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "テンプレートカラー"
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(417, 191)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(106, 51)
        Me.btnCancel.TabIndex = 6
        Me.btnCancel.Text = "中　止"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'pnlFolderSelect
        '
        Me.pnlFolderSelect.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlFolderSelect.Controls.Add(Me.btnSelectFile)
        Me.pnlFolderSelect.Controls.Add(Me.lblFolderName)
        Me.pnlFolderSelect.Controls.Add(Me.txtFolderName)
        Me.pnlFolderSelect.Controls.Add(Me.btnSelectFolder)
        Me.pnlFolderSelect.Location = New System.Drawing.Point(11, 27)
        Me.pnlFolderSelect.Name = "pnlFolderSelect"
        Me.pnlFolderSelect.Size = New System.Drawing.Size(529, 76)
        Me.pnlFolderSelect.TabIndex = 13
        '
        'btnSelectFile
        '
        Me.btnSelectFile.Image = CType(resources.GetObject("btnSelectFile.Image"), System.Drawing.Image)
        Me.btnSelectFile.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnSelectFile.Location = New System.Drawing.Point(405, 11)
        Me.btnSelectFile.Name = "btnSelectFile"
        Me.btnSelectFile.Size = New System.Drawing.Size(106, 30)
        Me.btnSelectFile.TabIndex = 3
        Me.btnSelectFile.Text = "ファイルの選択 "
        Me.btnSelectFile.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnSelectFile.UseVisualStyleBackColor = True
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        Me.OpenFileDialog1.Filter = "すべてのファイル (*.*)|*.*|プレゼンテーションとスライドショー (*.ppt*;*.pps*)|*" & _
            ".ppt*;*.pps*"
        Me.OpenFileDialog1.FilterIndex = 2
        Me.OpenFileDialog1.Multiselect = True
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Location = New System.Drawing.Point(11, 204)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label2)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lvResultFinal)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.BackColor = System.Drawing.SystemColors.Control
        Me.SplitContainer1.Panel2.Controls.Add(Me.txtLog)
        Me.SplitContainer1.Panel2MinSize = 2
        Me.SplitContainer1.Size = New System.Drawing.Size(529, 226)
        Me.SplitContainer1.SplitterDistance = 200
        Me.SplitContainer1.SplitterWidth = 2
        Me.SplitContainer1.TabIndex = 14
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(275, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(38, 12)
        Me.Label2.TabIndex = 8
        Me.Label2.Text = "Label2"
        '
        'lvResultFinal
        '
        Me.lvResultFinal.Location = New System.Drawing.Point(0, 0)
        Me.lvResultFinal.Name = "lvResultFinal"
        Me.lvResultFinal.Size = New System.Drawing.Size(527, 197)
        Me.lvResultFinal.TabIndex = 7
        Me.lvResultFinal.UseCompatibleStateImageBehavior = False
        '
        'txtLog
        '
        Me.txtLog.BackColor = System.Drawing.SystemColors.Control
        Me.txtLog.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtLog.Location = New System.Drawing.Point(1, 3)
        Me.txtLog.Multiline = True
        Me.txtLog.Name = "txtLog"
        Me.txtLog.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtLog.Size = New System.Drawing.Size(525, 19)
        Me.txtLog.TabIndex = 0
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.Color.Transparent
        Me.PictureBox1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(216, 188)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(119, 166)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox1.TabIndex = 16
        Me.PictureBox1.TabStop = False
        Me.PictureBox1.UseWaitCursor = True
        '
        'uninstall_ToolStripMenuItem
        '
        Me.uninstall_ToolStripMenuItem.Name = "uninstall_ToolStripMenuItem"
        Me.uninstall_ToolStripMenuItem.Size = New System.Drawing.Size(220, 22)
        Me.uninstall_ToolStripMenuItem.Text = "アンインストール"
        '
        'frmMain
        '
        Me.AcceptButton = Me.btnSearch
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(550, 456)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.pnlFolderSelect)
        Me.Controls.Add(Me.pnlSearch)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.lstResultFinal)
        Me.Controls.Add(Me.lstResult)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "frmMain"
        Me.Text = "モジサーチ"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.pnlSearch.ResumeLayout(False)
        Me.pnlSearch.PerformLayout()
        Me.pnlFolderSelect.ResumeLayout(False)
        Me.pnlFolderSelect.PerformLayout()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.PerformLayout()
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.Panel2.PerformLayout()
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents btnSelectFolder As System.Windows.Forms.Button
    Friend WithEvents txtFolderName As System.Windows.Forms.TextBox
    Friend WithEvents lblFolderName As System.Windows.Forms.Label
    Friend WithEvents lblSearchWord As System.Windows.Forms.Label
    Friend WithEvents txtSearchWord As System.Windows.Forms.TextBox
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents lstResult As System.Windows.Forms.ListBox
    Friend WithEvents lstResultFinal As System.Windows.Forms.ListBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents btnSearch As System.Windows.Forms.Button
    Friend WithEvents rbColor2 As System.Windows.Forms.RadioButton
    Friend WithEvents rbColor1 As System.Windows.Forms.RadioButton
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents File_ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents quit_ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Help_ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents versionInfo_ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents ToolStripProgressBar As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents pnlSearch As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents pnlFolderSelect As System.Windows.Forms.Panel
    Friend WithEvents btnSelectFile As System.Windows.Forms.Button
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents ToolStripStatusLabelVersion As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabelCnt As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents selectFile_ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents selectFolder_ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Option_ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents searchCondition_ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Page_ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Slide_ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Note_ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Master_ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents language_ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ja_ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents en_ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents preferences_ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents license_ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents homepage_ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents onlineManual_ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents faq_ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents rbColor3 As System.Windows.Forms.RadioButton
    Friend WithEvents BackgroundWorker1 As System.ComponentModel.BackgroundWorker
    Friend WithEvents ToolStripStatusLabelFilename As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents lvResultFinal As System.Windows.Forms.ListView
    Friend WithEvents txtLog As System.Windows.Forms.TextBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents uninstall_ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem


End Class
End Namespace
