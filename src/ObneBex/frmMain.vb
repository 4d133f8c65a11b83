' Searches PowerPoint presentations for a word: the user names files or folders and a search word,
' and a background thread expands the folders into a list of presentation files, opens each
' through PowerPoint automation and records the slides, notes and slide masters that match. The
' worker thread does not change controls itself; it calls Me.Invoke with delegates for small UI
' methods that update the progress bar, the log box and the result list view, and ends with
' ThreadCompleted or ThreadCanceled to unlock the form. The canceled flag is locked so that both
' threads see the same value, and it is how the Cancel button stops the worker. Before the form
' loads, the constructor reads the license state from the current user's registry key and may show
' the registration dialog or quit; that state decides which columns, menu items and limits apply.
' Interface texts come from aryMsg and from lang_ja or lang_en, and the chosen language is stored
' in the registry.
Imports System.Runtime.CompilerServices
Imports System.IO
Imports System.Security.Cryptography
Imports C1.C1Zip
Imports System.Windows.Forms
Imports System.Drawing
Imports Microsoft.Win32
Imports System.ComponentModel
Imports System.Threading
Imports System.Net.NetworkInformation

Namespace ObneBex
Public Class frmMain

#Region "宣言"



    ''' <summary>
    ''' Each delegate matches one UI method further down. SearchMain wraps those methods in these
    ''' delegates and passes them to Me.Invoke, because Windows Forms controls may only be changed
    ''' on the thread that created them. A new UI update from the worker needs its own delegate
    ''' here.
    ''' </summary>
    Private Delegate Sub InitProgressBarDelegate()
    Private Delegate Sub UpdateProgressBarDelegate(ByVal s As String)
    Private Delegate Sub IncProgressBarDelegate(ByVal i As Object)
    Private Delegate Sub IncProgressBar2Delegate(ByVal i As Object)
    Private Delegate Sub ThreadCompletedDelegate()
    Private Delegate Sub ThreadCanceledDelegate()
    Private Delegate Sub AddlstResultDelegate(ByVal s As String)
    Private Delegate Sub ClearlstResultFinalDelegate()
    Private Delegate Sub initlvResultFinalDelegate()
    Private Delegate Sub AddlstResultFinalDelegate(ByVal o As Object)
    Private Delegate Sub AddlvResultFinalDelegate(ByVal o As Object)
    Private Delegate Sub SortlvResultFinalDelegate()
    Private Delegate Sub puttxtLogDelegate(ByVal s As String)


    Private _canceled As Boolean = False
    Private ReadOnly canceledSyncObject As New Object()

    ''' <summary>
    ''' The Cancel button sets this on the UI thread while SearchMain polls it on the worker thread.
    ''' Both sides go through this property, so every read and write holds canceledSyncObject. Only
    ''' btnSearch_Click resets it to False, just before it starts a new worker.
    ''' </summary>
    Private Property canceled() As Boolean
        Get
            SyncLock canceledSyncObject
                Return _canceled
            End SyncLock
        End Get
        Set(ByVal value As Boolean)
            SyncLock canceledSyncObject
                _canceled = value
            End SyncLock
        End Set
    End Property

    ''' <summary>
    ''' These are progress counters for the status bar. InitProgressBar zeroes both, IncProgressBar2
    ''' adds one to cnt for each finished file, and puttxtLog adds one to cnt_err for each log line.
    ''' SearchMain declares a local cnt of its own, which hides this field inside that method.
    ''' </summary>
    Private cnt As Integer
    Private cnt_err As Integer
    ''' <summary>
    ''' log_str holds the text the log box should show, and log_upd is 1 while code writes to the
    ''' box on purpose. txtLog_TextChanged puts log_str back whenever the text changes while log_upd
    ''' is 0, which undoes any typing in the box.
    ''' </summary>
    Private log_str As String = ""
    Private log_upd As Integer = 0

    ''' <summary>
    ''' This is the current search thread. btnSearch_Click checks IsAlive so that only one search
    ''' runs at a time. The thread is marked as a background thread, so closing the form does not
    ''' wait for it.
    ''' </summary>
    Private workerThread As Thread

    ''' <summary>
    ''' IniFile is the executable path with ".exe" replaced by ".ini". FullPath must be declared
    ''' before aryMsg, because row 36 of that table is built from it, and field initializers run in
    ''' textual order.
    ''' </summary>
    Public FullPath As String = Application.ExecutablePath
    Public IniFile As String = Replace(FullPath, ".exe", ".ini")

    ''' <summary>
    ''' These are the Win32 profile-file functions called by GetIni and PutIni. The A aliases are
    ''' the ANSI versions, and a Declare with no charset modifier marshals its strings as ANSI.
    ''' </summary>
    Public Declare Function WritePrivateProfileString _
    Lib "KERNEL32.DLL" Alias "WritePrivateProfileStringA" ( _
     ByVal lpAppName As String, _
     ByVal lpKeyName As String, _
     ByVal lpString As String, _
     ByVal lpFileName As String) As Integer

    Public Declare Function GetPrivateProfileString _
    Lib "KERNEL32.DLL" Alias "GetPrivateProfileStringA" ( _
          ByVal lpAppName As String, _
          ByVal lpKeyName As String, _
          ByVal lpDefault As String, _
          ByVal lpReturnedString As String, _
          ByVal nSize As Integer, _
          ByVal lpFileName As String) As Integer

    '言語コードは、今後言語追加に合わせて番号と対応するように追加していく。
    Public lngCode As Integer = 1

    'メッセージ言語テーブル記述時の添字（列）に合わせて定数を定義しておく
    '（1行言語追加するたびに添字を増やす必要があるため）
    Const iCode As Integer = 0
    ''' <summary>
    ''' iJPN and iENG equal the lngCode values 1 and 2, which are the Japanese and English columns
    ''' of aryMsg. Column 0 holds each row's code label.
    ''' </summary>
    Const iJPN As Integer = 1
    Const iENG As Integer = 2

    ''' <summary>
    ''' The message table is indexed as aryMsg(row, column): column 0 is a code label, 1 is Japanese
    ''' and 2 is English, and callers pass lngCode as the column. Rows are looked up by position,
    ''' not by the label text, so inserting a row shifts every later row number used in this file.
    ''' Callers fill the placeholders %d, %s and %n with Replace; for example, row 6 with 12 days
    ''' becomes "Trial Period    Remaining 12 Days".
    ''' </summary>
    Public aryMsg(,) As String = {{" 0", "PowerPointがインストールされていません。", "PowerPoint is not installed."}, _
                                     {" 1", "エラー", "Error"}, _
                                     {" 2", "試用を開始する", "Start Trial"}, _
                                     {" 3", "試用期間は終了しました。", "Trial is end."}, _
                                     {" 4", "終了", "Quit"}, _
                                     {" 5", "登録済み", "Registered"}, _
                                     {" 6", "試用期間　　残り %d日", "Trial Period    Remaining %d Days"}, _
                                     {" 7", "が見つかりませんでした。", " is not found."}, _
                                     {" 8", "フォルダ選択を使って正しいフォルダを選択してください。", " "}, _
                                     {" 9", "ファイル名", "Filename"}, _
                                     {"10", "フルパス", "Fullpath"}, _
                                     {"11", "名前", "Name"}, _
                                     {"12", "ページ", "Page"}, _
                                     {"13", "スライド", "Slides"}, _
                                     {"14", "ノート", "Notes"}, _
                                     {"15", "マスタ", "Masters"}, _
                                     {"16", "サイズ", "Size"}, _
                                     {"17", "更新日", "Update"}, _
                                     {"18", "フォルダ名", "Folder"}, _
                                     {"19", "検索するフォルダまたはファイルを入力してください。", "Select retrieved folder or file"}, _
                                     {"20", "検索キーワードを入力してください。", "Input the search word"}, _
                                     {"21", "「%s」を含むファイルは見つかりませんでした。", "'%s' is not found"}, _
                                     {"23", "ファイル検索", "Result"}, _
                                     {"23", "異常終了", "Abnormal termination"}, _
                                     {"24", "製品登録されました。", "Ragistrated."}, _
                                     {"25", "お買い上げありがとうございました", "Thank you"}, _
                                     {"26", "入力されたキーに誤りがあります。" _
                                            , "Invalidkey"}, _
                                     {"27", "ご確認ください。", ""}, _
                                     {"28", "登録", "Registration"}, _
                                     {"29", "必要なファイルがありません", "There is no necessary file."}, _
                                     {"30", "確認", "Alert"}, _
                                     {"31", "ファイル検索しました。", "files processed."}, _
                                     {"32", " エラー", " error."}, _
                                     {"33", " (試用中)", " (trial use)"}, _
                                     {"34", " (機能限定版)", " (limited edition)"}, _
                                     {"35", "アンインストール", "uninstall"}, _
                                     {"36", "OKをクリックして、このファイル（" + FullPath + "）を削除してください。", "delete this executable file(" + FullPath + ") after OK button click."}, _
                                     {"37", "機能限定版（検索結果は%n行まで）", "limited edition(result is only %n line)"}}

    ''' <summary>
    ''' btnSearch_Click copies the path box and the search word box into these on the UI thread, so
    ''' the worker reads these strings and not the controls.
    ''' </summary>
    Private FName As String
    Private SrchWord As String

    ''' <summary>
    ''' isLimitedEdition selects the reduced layout: fewer result columns, locked search options,
    ''' the findLimit cap and hidden menu items. is_unRegistared sets it, and a registration clears
    ''' it. When Mode_Demo is True, the trial branches skip the registration dialog.
    ''' </summary>
    Private isLimitedEdition As Boolean = False
    Private Mode_Demo As Boolean = False

    Private strInitDate As String
    Private strInitCode As String = "XXXX-XXXX-XXXX"  '初期化状態を示す（モジサーチの登録コードに該当する文字列なので使用しない）
    ''' <summary>
    ''' is_unRegistared compares the unprotected registry value data2 with this string to decide
    ''' whether a registration is valid. Each ShowDialog of frmRegist receives it through the
    ''' flg_strInitCode2 label, which is blanked again once the dialog closes.
    ''' </summary>
    Public strInitCode2 As String = "XXXX-XXXX-XXXX-XXXX"
    ''' <summary>
    ''' is_TrialMode and isLimitedEdition choose the title suffix and the tryremain text in lang_ja
    ''' and lang_en. is_quit is set when the registration dialog ends with "quit"; New then skips
    ''' the announcement, and frmMain_Load closes the form.
    ''' </summary>
    Private is_TrialMode As Boolean = False
    Private is_quit As Boolean = False

    ''' <summary>
    ''' trialdays is the trial length in days, and dtLimit is the moment the trial ends. findLimit
    ''' is the number of hit slides after which SearchMain stops, and zero or less means no cap.
    ''' With trialdays at 0 and findLimit at 5, is_unRegistared takes its limited-edition branch.
    ''' </summary>
    Private trialdays As Integer
    Private dtLimit As DateTime
    Private findLimit As Integer = 5

    ''' <summary>
    ''' This is the announcement feed, read in New when a network is available. Its items(1).title
    ''' is compared with the application version.
    ''' </summary>
    Private announcement As clsAnnouncementXML

#End Region

    ''' <summary>
    ''' Builds the form, then settles the license state first. That state decides whether an
    ''' announcement is shown and whether frmMain_Load closes the form at once.
    ''' </summary>
    Public Sub New()

        InitializeComponent()

        ' This runs before the language setting is applied, because initIni runs in frmMain_Load.
        ' lngCode is still 1 here, so the dialog texts set here are Japanese; lang_ja and lang_en
        ' later rewrite some of them.
        is_unRegistared()

        ' The announcement is fetched only when the program is not quitting and a network
        ' interface is up. A dialog is shown only when the feed's second item has a non-empty
        ' title that differs from the running version, so an up-to-date install sees nothing.
        If is_quit = False And System.Net.NetworkInformation.NetworkInterface.GetIsNetworkAvailable() = True Then
            Console.WriteLine("ネットワークに接続されています。")

            announcement = New clsAnnouncementXML(isLimitedEdition)

            If announcement.items(1).title <> "" Then
                Dim AppVersion = My.Application.Info.Version.ToString()
                Console.WriteLine("Version = " + AppVersion)
                Console.WriteLine("Title = " + announcement.items(1).title)

                If announcement.items(1).title <> AppVersion Then


                    ' When the saved language is English, frmAnnouncement uses its own English
                    ' text. Otherwise the 20 entries of items_announcement are scanned for the one
                    ' whose title matches the new version. Its description is shown with the three
                    ' <br> forms turned into line breaks and the <p> tags removed; Label1 moves up
                    ' beside the picture, and Label2 is emptied. If no entry matches, the dialog
                    ' keeps its designed text.
                    If regRead("lang") = "2" Then
                        frmAnnouncement.lng_en()
                    Else
                        For i As Integer = 0 To 19
                            If announcement.items_announcement(i).title = announcement.items(1).title Then
                                frmAnnouncement.Label1.Location = New System.Drawing.Point(frmAnnouncement.Label1.Location.X, frmAnnouncement.PictureBox1.Location.Y)
                                frmAnnouncement.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
                                frmAnnouncement.Label1.Text = Replace(Replace(Replace(Replace(Replace(announcement.items_announcement(i).description, "<br>", vbCrLf), "<br />", vbCrLf), "<br/>", vbCrLf), "<p>", ""), "</p>", "")
                                frmAnnouncement.Label2.Text = ""
                                Exit For
                            End If
                        Next
                    End If
                    frmAnnouncement.ShowDialog()
                End If
            End If
        Else
            Console.WriteLine("ネットワークに接続されていません。")
        End If
    End Sub

    ''' <summary>
    ''' Applies the license state to the menus, arranges the overlay controls and checks that
    ''' PowerPoint can be started. After that it loads the saved settings and any paths given on the
    ''' command line.
    ''' </summary>
    Private Sub frmMain_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' is_unRegistared has already called Application.Exit when the user quit the registration
        ' dialog. Here the form is hidden and closed so that it never appears.
        If is_quit = True Then
            Me.Visible = False
            Me.Close()
            Exit Sub
        End If


        '機能限定版（無料）の場合
        If isLimitedEdition = True Then
            ' In the limited edition the license entry, preferences, uninstall and the separator
            ' are hidden, and the four search-scope options are locked at their current check
            ' state. license_ToolStripMenuItem_Click turns these back on after a registration.
            license_ToolStripMenuItem.Visible = False
            Page_ToolStripMenuItem1.Enabled = False
            Slide_ToolStripMenuItem1.Enabled = False
            Note_ToolStripMenuItem1.Enabled = False
            Master_ToolStripMenuItem1.Enabled = False
            ToolStripMenuItem2.Visible = False
            preferences_ToolStripMenuItem.Visible = False
            uninstall_ToolStripMenuItem.Visible = False
        Else
            If is_TrialMode = True Then
                'トライアル中の場合
                uninstall_ToolStripMenuItem.Visible = False
            Else
                '正規品の場合
                license_ToolStripMenuItem.Visible = False
            End If
        End If

        ' btnCancel is placed exactly over btnSearch and stays hidden; the pnlSearch offset is
        ' added because btnSearch sits inside that panel. During a search the two buttons swap
        ' visibility, and frmMain_Resize repeats this placement.
        btnCancel.Enabled = False
        btnCancel.Visible = False

        btnCancel.Top = pnlSearch.Top + btnSearch.Top
        btnCancel.Left = pnlSearch.Left + btnSearch.Left
        ' Label2 becomes a child of PictureBox1, so its form coordinates are converted to
        ' coordinates relative to the picture box; this keeps it at the same spot on screen.
        PictureBox1.Visible = False
        PictureBox1.Controls.Add(Label2)
        Label2.Top = Label2.Top - PictureBox1.Top
        Label2.Left = Label2.Left - PictureBox1.Left
        ' Lays the form out for its size once it is shown: under Mono the last Resize before Load
        ' comes before the split panels have their sizes, which leaves the result list 1x1.
        frmMain_Resize(Me, EventArgs.Empty)
        ' Mono counts a smaller window frame than Windows, so the split panels reach into the status
        ' strip: keep the strip on top.
        StatusStrip1.BringToFront()

        ' Starting PowerPoint once here both checks that it is installed and reads its version
        ' into PPT_VERSION. The About box shows that version, and SearchMain uses it to choose a
        ' search class. If the COM object cannot be created, the "not installed" text from row 0
        ' is shown with the "Error" caption from row 1, and the application exits. iCode and iJPN,
        ' which are 0 and 1, serve as those row numbers.
        Dim objPPT
        Try
            objPPT = CreateObject("PowerPoint.Application")
        Catch ex As Exception
            MessageBox.Show(aryMsg(iCode, lngCode), aryMsg(iJPN, lngCode), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            objPPT = Nothing
            Application.Exit()
            Exit Sub
        End Try


        PPT_VERSION = objPPT.Version
        AboutBox1.LabelPPTVersion.Text = " PowerPoint Version " & PPT_VERSION
        ToolStripStatusLabelVersion.Text = ""
        ToolStripStatusLabelCnt.Text = ""
        ToolStripStatusLabelFilename.Text = ""
        objPPT = Nothing

        ' initIni loads the search-scope options and the language from the registry. It must come
        ' after is_unRegistared, which may rewrite those values for a new trial, a new
        ' registration or the limited edition.
        initIni()


        Dim args As String() = Environment.GetCommandLineArgs()
        ' Arguments after the executable path are appended one per line, as Select Files does.
        If args.Length > 1 Then
            Dim i As Integer = 0
            For Each s As String In args
                If i > 0 Then
                    txtFolderName.AppendText(s + System.Environment.NewLine)
                End If
                i += 1
            Next
        End If
    End Sub

    ''' <summary>
    ''' Works out the license state from the registry value data1 and, where needed, shows frmRegist
    ''' modally. regRead returns "nokey" when the program's key does not exist, "novalue" when data1
    ''' is missing and "registered" after a license was stored; otherwise data1 holds the protected
    ''' first-run date. The outcome is is_TrialMode, isLimitedEdition and, through
    ''' frmRegist.flg_data1, whether to quit or to store a new registration.
    ''' </summary>
    Private Sub is_unRegistared()
        Console.WriteLine("is_unRegistared")

        frmRegist.msg1_1.Text = aryMsg(24, lngCode)
        frmRegist.msg1_2.Text = aryMsg(25, lngCode)
        frmRegist.msg2_1.Text = aryMsg(26, lngCode) + vbNewLine + aryMsg(27, lngCode)
        frmRegist.msg2_2.Text = aryMsg(28, lngCode)

        strInitDate = regRead("data1")

        ' strInitCode is cleared here and is filled from data2 only in the "registered" branches.
        strInitCode = ""

        ' When both limits are zero or less, the program runs as a full edition with no trial.
        ' Without a valid registration, the dialog is shown with flg_data1 preset to "quit", so
        ' closing it without registering ends the program. Any positive limit leads to the Else
        ' branch; with the defaults, trialdays 0 and findLimit 5, that branch is taken.
        If trialdays <= 0 And findLimit <= 0 Then   '両方とも未設定→制限版扱い
            findLimit = 0
            Dim bln_frmRegist As Boolean = True
            ' A stored registration counts only when data2, after DPAPIClass.UnProtectedString,
            ' equals strInitCode2. On a match the dialog is skipped and the key input fields are
            ' hidden.
            If strInitDate = "registered" Then
                strInitCode = regRead("data2")
                strInitCode = DPAPIClass.UnProtectedString(strInitCode)
                If strInitCode <> strInitCode2 Then
                    Console.WriteLine("不正登録")
                    bln_frmRegist = True
                Else
                    Console.WriteLine("登録済み")
                    bln_frmRegist = False
                    License_ToolStripMenuItem.Visible = False
                    frmRegist.tryremain.Text = aryMsg(5, lngCode)
                    frmRegist.liky1.Visible = False
                    frmRegist.liky2.Visible = False
                    frmRegist.liky3.Visible = False
                    frmRegist.liky4.Visible = False
                    frmRegist.lbl_liky.Visible = False
                    isLimitedEdition = False
                End If
            End If

            ' The license panel moves up to where GroupBox1 was, and the trial text and the group
            ' box are hidden. If the dialog reports "registered", all four search-scope options
            ' are turned on and Japanese is chosen in the registry before initIni reads them.
            If bln_frmRegist = True Then
                Console.WriteLine("初回起動")
                frmRegist.Panel1.Location = New Point(frmRegist.Panel1.Location.X, frmRegist.GroupBox1.Location.Y + 8)
                frmRegist.flg_data1.Text = "quit"
                frmRegist.tryremain.Visible = False
                frmRegist.GroupBox1.Visible = False
                frmRegist.btnContinue.Text = aryMsg(4, lngCode)
                frmRegist.flg_strInitCode2.Text = strInitCode2
                frmRegist.ShowDialog()
                frmRegist.flg_strInitCode2.Text = ""
                If frmRegist.flg_data1.Text = "registered" Then
                    frmPreferences.Notes_CheckBox.Checked = True
                    frmPreferences.Masters_CheckBox.Checked = True
                    regWrite("page", "1")
                    regWrite("slides", "1")
                    regWrite("notes", "1")
                    regWrite("masters", "1")
                    regWrite("lang", "1")
                End If
            End If

        Else
            'どちらかに正の数があるので制限版にはならない
            isLimitedEdition = True

            ' In the trial branch the content of data1 decides the case. "nokey" is a first run
            ' and "registered" is a stored license. "novalue", or a value that parses as a plain
            ' date, is invalid. Anything else is unprotected and read as the first-run date.
            If trialdays > 0 Then
                '制限期間あり（試用版）
                If strInitDate = "nokey" Then
                    '初回起動のはず
                    Console.WriteLine("初回起動")

                    ' On a first run the dialog offers "Start Trial" with the full number of days.
                    ' Then data2 gets a protected placeholder, and default options are written:
                    ' pages and slides on, notes and masters off, Japanese.
                    frmRegist.btnContinue.Text = aryMsg(2, lngCode)
                    frmRegist.tryremain.Text = Replace(aryMsg(6, lngCode), "%d", trialdays.ToString)
                    If Mode_Demo = False Then
                        frmRegist.flg_strInitCode2.Text = strInitCode2
                        frmRegist.ShowDialog()
                        frmRegist.flg_strInitCode2.Text = ""
                    End If

                    '初回→登録キー生成
                    strInitDate = Now().ToString("yyyy/MM/dd")
                    ' The date is stored only in protected form; the final Else branch unprotects
                    ' it again before parsing it.
                    strInitDate = DPAPIClass.ProtectedString(strInitDate)
                    '合致するキー生成
                    regWrite("data1", strInitDate)
                    regWrite("data2", DPAPIClass.ProtectedString("notregistared"))
                    regWrite("page", "1")
                    regWrite("slides", "1")
                    regWrite("notes", "0")
                    regWrite("masters", "0")
                    regWrite("lang", "1")
                    is_TrialMode = True
                    isLimitedEdition = False
                ElseIf strInitDate = "registered" Then
                    strInitCode = regRead("data2")
                    strInitCode = DPAPIClass.UnProtectedString(strInitCode)
                    If strInitCode <> strInitCode2 Then
                        Console.WriteLine("不正登録")
                        frmRegist.tryremain.Text = aryMsg(3, lngCode)
                        frmRegist.btnContinue.Text = aryMsg(4, lngCode)
                        frmRegist.flg_strInitCode2.Text = strInitCode2
                        frmRegist.ShowDialog()
                        frmRegist.flg_strInitCode2.Text = ""
                    Else
                        Console.WriteLine("登録済み")
                        License_ToolStripMenuItem.Visible = False
                        frmRegist.tryremain.Text = aryMsg(5, lngCode)
                        frmRegist.liky1.Visible = False
                        frmRegist.liky2.Visible = False
                        frmRegist.liky3.Visible = False
                        frmRegist.liky4.Visible = False
                        frmRegist.lbl_liky.Visible = False
                        isLimitedEdition = False
                    End If
                ElseIf strInitDate = "novalue" Or checkDate(strInitDate) Then
                    Console.WriteLine("登録コード不正")
                    frmRegist.tryremain.Text = aryMsg(3, lngCode)
                    frmRegist.btnContinue.Text = aryMsg(4, lngCode)
                    frmRegist.flg_strInitCode2.Text = strInitCode2
                    frmRegist.ShowDialog()
                    frmRegist.flg_strInitCode2.Text = ""
                Else
                    ' The trial ends trialdays + 1 days after the stored date. For example, with
                    ' trialdays 30 and a first run on day D, dtLimit is midnight at the start of
                    ' D+31. At noon on D+10 the remaining span is 20 days and 12 hours, shown as
                    ' 20, because TimeSpan.Days drops the part day.
                    strInitDate = DPAPIClass.UnProtectedString(strInitDate)
                    dtLimit = DateTime.Parse(strInitDate)
                    dtLimit = dtLimit.AddDays(trialdays + 1)

                    If dtLimit <= Now() Then
                        '期間終了
                        Console.WriteLine("試用期間終了")
                        frmRegist.tryremain.Text = aryMsg(3, lngCode)
                        frmRegist.btnContinue.Text = aryMsg(4, lngCode)
                        If Mode_Demo = False Then
                            frmRegist.flg_strInitCode2.Text = strInitCode2
                            frmRegist.ShowDialog()
                            frmRegist.flg_strInitCode2.Text = ""
                        End If
                    Else
                        '期間中
                        Console.WriteLine("試用期間中")
                        frmRegist.tryremain.Text = Replace(aryMsg(6, lngCode), "%d", (dtLimit - Now()).Days.ToString)
                        is_TrialMode = True
                        isLimitedEdition = False
                    End If
                End If
            Else
                '期間未設定
                If findLimit > 0 Then
                    If strInitDate = "registered" Then
                        If strInitCode = strInitCode2 Then
                        End If
                    End If
                End If
            End If
        End If

        ' is_quit makes New skip the announcement and makes frmMain_Load close the form at once.
        If frmRegist.flg_data1.Text = "quit" Then
            is_quit = True
            Application.Exit()
            Exit Sub
        ElseIf frmRegist.flg_data1.Text = "registered" Then
            regWrite("data1", "registered")
            regWrite("data2", frmRegist.flg_data2.Text)
            frmRegist.flg_data1.Text = ""
            frmRegist.flg_data2.Text = ""
            is_TrialMode = False
            isLimitedEdition = False
        End If

        ' The title suffix marks trial or limited use. For the limited edition the registry is
        ' reset on every start: a protected placeholder in data2, pages and slides on, notes and
        ' masters off, and language 1. As a result, initIni then always applies Japanese.
        If is_TrialMode = True Then
            Me.Text = Me.Text + aryMsg(33, lngCode)
        ElseIf isLimitedEdition = True Then
            Me.Text = Me.Text + aryMsg(34, lngCode)
            frmRegist.tryremain.Text = Replace(aryMsg(37, lngCode), "%n", findLimit.ToString)

            regWrite("data2", DPAPIClass.ProtectedString("notregistared"))
            regWrite("page", "1")
            regWrite("slides", "1")
            regWrite("notes", "0")
            regWrite("masters", "0")
            regWrite("lang", "1")

        End If

    End Sub

    ''' <summary>
    ''' Each option is stored in the registry as "0" or "1". "0" unchecks both the menu item and the
    ''' matching frmPreferences checkbox, and "1" leaves the designed state. Anything else,
    ''' including the "nokey" or "novalue" that regRead returns, is rewritten as "1". Language "2"
    ''' selects English; any other value is stored as "1", and Japanese is applied.
    ''' </summary>
    Private Sub initIni()
        Console.WriteLine("initIni")
        If regRead("page") = "0" Then
            Page_ToolStripMenuItem1.Checked = False
            frmPreferences.Pages_CheckBox.Checked = False
        ElseIf regRead("page") <> "1" Then
            regWrite("page", "1")
        End If
        If regRead("slides") = "0" Then
            Slide_ToolStripMenuItem1.Checked = False
            frmPreferences.Slides_CheckBox.Checked = False
        ElseIf regRead("slides") <> "1" Then
            regWrite("slides", "1")
        End If
        If regRead("notes") = "0" Then
            Note_ToolStripMenuItem1.Checked = False
            frmPreferences.Notes_CheckBox.Checked = False
        ElseIf regRead("notes") <> "1" Then
            regWrite("notes", "1")
        End If
        If regRead("masters") = "0" Then
            Master_ToolStripMenuItem1.Checked = False
            frmPreferences.Masters_CheckBox.Checked = False
        ElseIf regRead("masters") <> "1" Then
            regWrite("masters", "1")
        End If
        If regRead("lang") = "2" Then
            lang_en()
            ja_ToolStripMenuItem.Checked = False
            en_ToolStripMenuItem.Checked = True
        Else
            regWrite("lang", "1")
            lang_ja()
            ja_ToolStripMenuItem.Checked = True
            en_ToolStripMenuItem.Checked = False
        End If

    End Sub

    Private Sub btnSelectFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectFolder.Click, selectFolder_ToolStripMenuItem.Click
        OpenFolderSelectDialog()
    End Sub

    Private Sub lvResult_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lvResultFinal.SelectedIndexChanged

    End Sub


    ''' <summary>
    ''' Checks that the path box holds an existing folder, then lists every *.ppt file under it,
    ''' subfolders included, in lstResult for Button1 to search. A missing folder brings up the
    ''' not-found message from rows 7 and 8 and moves focus to the folder button.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim strFolder As String = txtFolderName.Text
        If Directory.Exists(strFolder) = False Then
            MessageBox.Show(strFolder + aryMsg(7, lngCode) + vbNewLine + aryMsg(8, lngCode), aryMsg(1, lngCode), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            btnSelectFolder.Focus()
            Exit Sub
        End If

        lstResult.Items.Clear()

        Dim files As String() = Directory.GetFiles(strFolder, "*.ppt", SearchOption.AllDirectories)

        For Each file As String In files
            lstResult.Items.Add(file)
        Next


    End Sub


    ''' <summary>
    ''' Searches each file in lstResult on the UI thread. Every presentation is opened read-only
    ''' without a window, and its slides' shapes are passed to clsSerachDefault.SearchText until one
    ''' returns 1. Matching paths are collected in files. The list box and a four-column list view
    ''' (name, size, modified date, full path) are then rebuilt from those paths.
    ''' </summary>
    Private Sub Button1_Click_1(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click

        Dim objPPT
        Dim objPres
        Dim objSlide
        Dim lng As Integer = 0

        objPPT = CreateObject("PowerPoint.Application")

        Dim strSearch As String = txtSearchWord.Text

        Dim cnt As Integer = 0
        Dim files() As String


        For i As Integer = 0 To (lstResult.Items.Count - 1)

            ' lng is reset for each file so that a hit in the previous file is not carried into
            ' this one.
            lng = 0 '2006/06/06

            objPres = objPPT.Presentations.Open(lstResult.Items(i).ToString, True, False, False)
            For Each objSlide In objPres.Slides
                For Each objElement In objSlide.Shapes      '検索
                    lng = New clsSerachDefault().SearchText(objElement, strSearch)     '全スライドをサーチ
                    If lng = 1 Then Exit For
                Next
                If lng = 1 Then Exit For
            Next

            If lng = 1 Then                         'マッチしていたら
                cnt += 1                            'リストを更新
                ' files grows by one for each hit, so after the loop its first cnt entries are
                ' filled. With no hits, files stays Nothing, and both fill loops run zero times.
                ReDim Preserve files(cnt - 1)
                files(cnt - 1) = lstResult.Items(i).ToString
            End If

            objPres.Close()
        Next

        objPPT = Nothing

        Dim j As Integer

        lstResultFinal.Items.Clear()
        For j = 0 To (cnt - 1)
            lstResultFinal.Items.Add(files(j))
        Next

        lvResultFinal.Clear()
        lvResultFinal.View = View.Details


        lvResultFinal.Columns.Add(aryMsg(9, lngCode), 240)

        lvResultFinal.Columns.Add(aryMsg(16, lngCode), 60)
        lvResultFinal.Columns.Add(aryMsg(17, lngCode), 120)
        lvResultFinal.Columns.Add(aryMsg(10, lngCode), 240)

        For j = 0 To (cnt - 1)
            Dim f As New System.IO.FileInfo(files(j))
            Dim lvi As New ListViewItem(f.Name)
            lvi.SubItems.Add(f.Length.ToString)
            lvi.SubItems.Add(f.LastWriteTime)
            lvi.SubItems.Add(f.FullName)
            lvResultFinal.Items.Add(lvi)
        Next
        Return
    End Sub

    ''' <summary>
    ''' Copies the inputs, validates them, locks the form and starts SearchMain on a new background
    ''' thread. The search and path panels, the result list and the menu are disabled, and Cancel
    ''' takes the Search button's place. The log is cleared with log_upd set to 1, so
    ''' txtLog_TextChanged does not restore the old text.
    ''' </summary>
    Private Sub btnSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSearch.Click
        Me.Cursor = Cursors.WaitCursor

        FName = txtFolderName.Text
        SrchWord = txtSearchWord.Text

        ' A cancelled search may still be finishing; a second worker is not started beside it.
        If CheckInput() = True AndAlso Not (workerThread IsNot Nothing AndAlso workerThread.IsAlive) Then
            canceled = False

            pnlSearch.Enabled = False
            btnSearch.Visible = False

            btnCancel.Enabled = True
            btnCancel.Visible = True

            pnlFolderSelect.Enabled = False

            lvResultFinal.Enabled = False
            MenuStrip1.Enabled = False

            ToolStripStatusLabelCnt.Text = ""
            log_upd = 1
            txtLog.Text = ""
            log_str = ""
            log_upd = 0
            btnCancel.Focus()

            ' lstResult is emptied here, and the worker refills it with the expanded file list.
            lstResult.Items.Clear()

            workerThread = New Thread(AddressOf Me.SearchMain)
            workerThread.IsBackground = True
            workerThread.Start()
        End If

        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Opens the double-clicked result in a visible PowerPoint window and selects the hit slide.
    ''' The folder comes from the last column, index 7 in the full layout or 4 in the limited one
    ''' (see initlvResultFinal), and is joined with the file name from column 0.
    ''' </summary>
    Private Sub lvResultFinal_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvResultFinal.DoubleClick

        Dim strFileName, strFolder As String

        strFileName = lvResultFinal.Items(lvResultFinal.SelectedIndices(0)).SubItems(0).Text
        If isLimitedEdition = False Then
            strFolder = lvResultFinal.Items(lvResultFinal.SelectedIndices(0)).SubItems(7).Text
        Else
            strFolder = lvResultFinal.Items(lvResultFinal.SelectedIndices(0)).SubItems(4).Text
        End If
        strFileName = "" + strFolder + "\" + strFileName + ""

        If Directory.Exists(strFolder) = False Then
            MessageBox.Show(strFileName + aryMsg(7, lngCode), "", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If
        ' Both the folder and the joined path must exist; otherwise the not-found message names
        ' the path and nothing is opened.
        If My.Computer.FileSystem.FileExists(Trim(strFileName)) = False Then
            MessageBox.Show(strFileName + aryMsg(7, lngCode), "", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If

        Dim objPPT = CreateObject("PowerPoint.Application")
        objPPT.Visible = True

        ' The arguments are ReadOnly False, Untitled False and WithWindow True, so the user gets
        ' an editable window.
        Dim objPres = objPPT.Presentations.Open(strFileName, False, False, True)

        ' Column 1 holds either a space-padded page number or a dash. Val gives 0 for a dash, so
        ' only rows with a real page select a slide; for example, "  12" selects slide 12.
        If Val(lvResultFinal.Items(lvResultFinal.SelectedIndices(0)).SubItems(1).Text) <> 0 Then
            objPres.Slides(CInt(lvResultFinal.Items(lvResultFinal.SelectedIndices(0)).SubItems(1).Text)).Select()
        End If

        objPres = Nothing
        objPPT = Nothing


    End Sub

    Private Sub versionInfo_ToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles versionInfo_ToolStripMenuItem.Click
        AboutBox1.ShowDialog()
    End Sub

    ''' <summary>
    ''' Ties the layout to the form size with fixed margins. Both panels span the form width less
    ''' 39, their buttons sit 124 pixels left of the panel's right edge, and the text boxes are 163
    ''' narrower than the panel. For an 800-pixel-wide form this gives panels of 761, buttons at x =
    ''' 637 and text boxes 598 wide. The split container takes the form height less 270, and the
    ''' result list and the log fill its two panels.
    ''' </summary>
    Private Sub frmMain_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        pnlFolderSelect.Size = New System.Drawing.Size(Me.Size.Width - 39, pnlFolderSelect.Height)
        btnSelectFile.Location = New Point(pnlFolderSelect.Width - 124, btnSelectFile.Location.Y)
        btnSelectFolder.Location = New Point(pnlFolderSelect.Width - 124, btnSelectFolder.Location.Y)
        txtFolderName.Size = New System.Drawing.Size(pnlFolderSelect.Width - 163, txtFolderName.Height)

        pnlSearch.Size = New System.Drawing.Size(Me.Size.Width - 39, pnlSearch.Height)
        btnSearch.Location = New Point(pnlSearch.Width - 124, btnSearch.Location.Y)
        txtSearchWord.Size = New System.Drawing.Size(pnlSearch.Width - 163, txtSearchWord.Height)

        SplitContainer1.Size = New Size(Me.Size.Width - 39, Me.Size.Height - 270)
        lvResultFinal.Size = New Size(SplitContainer1.Panel1.Width - 2, SplitContainer1.Panel1.Height)

        txtLog.Size = New Size(SplitContainer1.Panel2.Width, SplitContainer1.Panel2.Height)
        txtLog.Top = 0
        txtLog.Left = 0

        ' PictureBox1 is centred horizontally and shifted 10 pixels left, and btnCancel is put
        ' back over btnSearch.
        PictureBox1.Left = Me.Size.Width / 2 - PictureBox1.Width / 2 - 10
        btnCancel.Top = pnlSearch.Top + btnSearch.Top
        btnCancel.Left = pnlSearch.Left + btnSearch.Left

    End Sub

    Private Sub txtSearchWord_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtSearchWord.KeyPress
        Select Case e.KeyChar
            Case "0"c To "9"c  '入力キーが0〜9ならば
            Case "k"c
            Case "m"c
            Case "j"c
            Case "o"c
            Case "n"c
            Case vbCr
            Case vbBack
            Case "."
        End Select
    End Sub

    ''' <summary>
    ''' Only a confirmed choice replaces the path box; Cancel leaves whatever paths were already
    ''' there.
    ''' </summary>
    Private Sub OpenFolderSelectDialog()
        Dim result As DialogResult = FolderBrowserDialog1.ShowDialog()
        If result <> Windows.Forms.DialogResult.Cancel Then
            txtFolderName.Text = FolderBrowserDialog1.SelectedPath
        End If
    End Sub

    ''' <summary>
    ''' The file name is cleared so the dialog opens blank. After a confirmed choice, the box is
    ''' replaced by the chosen files, one per line, and SearchMain later splits them into separate
    ''' paths.
    ''' </summary>
    Private Sub OpenFileSelectDialog()
        Dim result As DialogResult
        OpenFileDialog1.FileName = ""
        'ダイアログボックス表示
        result = OpenFileDialog1.ShowDialog()
        If result <> Windows.Forms.DialogResult.Cancel Then
            txtFolderName.Clear()
            Dim fileName As String() = OpenFileDialog1.FileNames
            For i As Integer = 0 To fileName.Length - 1
                txtFolderName.AppendText(fileName(i) + System.Environment.NewLine)
            Next
        End If
    End Sub


    ''' <summary>
    ''' Rebuilds the result columns for a new search. The full layout has 8 columns: name, page,
    ''' slide, notes, master, size, modified date and folder. The limited edition drops the three
    ''' hit-place columns, leaving 5. SearchMain adds sub-items in the same order, and
    ''' lvResultFinal_DoubleClick reads the folder from index 7 or 4, so these three places must be
    ''' changed together. Ascending sorting orders rows by their first column as they arrive.
    ''' </summary>
    Private Sub initlvResultFinal()
        With lvResultFinal
            .Clear()
            .View = View.Details
            .AllowColumnReorder = True
            .Sorting = System.Windows.Forms.SortOrder.Ascending
            .FullRowSelect = True
            .Columns.Add(aryMsg(11, lngCode), 240)
            .Columns.Add(aryMsg(12, lngCode), 60)

            If isLimitedEdition = False Then
                .Columns.Add(aryMsg(13, lngCode), 60)   'スライド
                .Columns.Add(aryMsg(14, lngCode), 60)   'ノート
                .Columns.Add(aryMsg(15, lngCode), 60)   'マスタ
            End If

            .Columns.Add(aryMsg(16, lngCode), 60)

            .Columns.Add(aryMsg(17, lngCode), 120)
            .Columns.Add(aryMsg(18, lngCode), 240)

            ' The page and hit-mark columns are centred, and the size column is right-aligned; the
            ' size column is at index 5 in the full layout and at index 2 in the limited one.
            .Columns(1).TextAlign = HorizontalAlignment.Center
            If isLimitedEdition = False Then
                .Columns(2).TextAlign = HorizontalAlignment.Center
                .Columns(3).TextAlign = HorizontalAlignment.Center
                .Columns(4).TextAlign = HorizontalAlignment.Center
                .Columns(5).TextAlign = HorizontalAlignment.Right
            Else
                .Columns(2).TextAlign = HorizontalAlignment.Right

            End If
        End With

    End Sub


    ''' <summary>
    ''' Validates the copies in FName and SrchWord, not the text boxes. A blank path, after Trim, is
    ''' reported first and moves focus to the folder button; otherwise a blank search word moves
    ''' focus to the word box. Returns True only when both are non-blank.
    ''' </summary>
    Private Function CheckInput() As Boolean

        CheckInput = True

        If Trim(FName).Equals("") Then
            MessageBox.Show(aryMsg(19, lngCode), aryMsg(1, lngCode), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            btnSelectFolder.Focus()
            CheckInput = False
        Else
            If Trim(SrchWord).Equals("") Then
                MessageBox.Show(aryMsg(20, lngCode), aryMsg(1, lngCode), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                txtSearchWord.Focus()
                CheckInput = False
            End If
        End If

    End Function

    ''' <summary>
    ''' Runs a search on the worker thread. It expands the path list into lstResult, starts
    ''' PowerPoint and picks a search class by version. Then, for each file, it searches the slide
    ''' master, each slide and each notes page as the options allow, and collects the hit pages of
    ''' that file. Rows are added through Me.Invoke as each file finishes; at the end the list box
    ''' is refilled, the view is sorted or a not-found message is shown, and ThreadCompleted runs. A
    ''' cancel while the list is being built calls ThreadCanceled instead and returns.
    ''' </summary>
    Private Sub SearchMain()

        Dim itfPPT As itfSearch
        Dim itfPPTFile As itfSearch

        Dim objPres
        Dim objElement
        Dim objChildSlide

        Dim cnt As Integer = 0

        Dim cntHit As Integer = 0


        Dim files() As String

        ' hitPages holds the slide numbers that hit in the current file, and hitPlaces, at the
        ' same index, says where the hit was: 1 for slide, 2 for notes, 3 for both. Both arrays
        ' are resized from index 0 on the first hit of each file, so they describe only the
        ' current file when its rows are built.
        Dim hitPages() As Integer
        Dim hitPlaces() As Integer

        Dim ProtectedFlg As Boolean = False


        ' There is one delegate for each UI update. Each is passed to Me.Invoke, which runs the
        ' method on the UI thread and waits for it to finish.
        Dim InvokeCompleted As New ThreadCompletedDelegate(AddressOf Me.ThreadCompleted)
        Dim InvokeCanceled As New ThreadCanceledDelegate(AddressOf Me.ThreadCanceled)
        Dim InitProgressBar As New InitProgressBarDelegate(AddressOf Me.InitProgressBar)
        Dim IncProgressBar As New IncProgressBarDelegate(AddressOf Me.IncProgressBar)
        Dim IncProgressBar2 As New IncProgressBar2Delegate(AddressOf Me.IncProgressBar2)
        Dim UpdateProgressBar As New UpdateProgressBarDelegate(AddressOf Me.UpdateProgressBar)
        Dim AddlstResult As New AddlstResultDelegate(AddressOf Me.AddlstResult)
        Dim ClearlstResultFinal As New ClearlstResultFinalDelegate(AddressOf Me.ClearlstResultFinal)
        Dim AddlstResultFinal As New AddlstResultFinalDelegate(AddressOf Me.AddlstResultFinal)
        Dim AddlvResultFinal As New AddlvResultFinalDelegate(AddressOf Me.AddlvResultFinal)
        Dim SortlvResultFinal As New SortlvResultFinalDelegate(AddressOf Me.SortlvResultFinal)
        Dim initlvResultFinal2 As New initlvResultFinalDelegate(AddressOf Me.initlvResultFinal)
        Dim puttxtLog As New puttxtLogDelegate(AddressOf Me.puttxtLog)


        FName = FName.Replace(vbCrLf, vbCr) 'Internet Explore 改行がシングルになってしまう対応
        ' Each path entry is checked in turn. An existing file is taken as it is, and an existing
        ' folder is searched, subfolders included, for names matching *.ppt*. An entry that is
        ' neither is dropped without a message. Names starting with "." and paths whose last three
        ' characters are pdf are skipped; for example, "deck.ppt.pdf" matches the pattern but is
        ' left out.
        Dim aryFile As String() = FName.Split(Environment.NewLine)

        For Each s As String In aryFile
            If Len(Trim(s)) > 0 Then
                If Not File.Exists(s) Then
                    If Not Directory.Exists(s) Then
                    Else
                        Dim aryFiles As String() = Directory.GetFiles(s, "*.ppt*", SearchOption.AllDirectories)
                        For Each aryFile2 As String In aryFiles
                            If Mid(Path.GetFileName(aryFile2), 1, 1) <> "." And LCase(Mid(aryFile2, aryFile2.Length - 2, 3)) <> "pdf" Then
                                Me.Invoke(AddlstResult, aryFile2)
                            End If
                        Next
                    End If
                Else
                    If Mid(Path.GetFileName(s), 1, 1) <> "." And LCase(Mid(s, s.Length - 2, 3)) <> "pdf" Then
                        Me.Invoke(AddlstResult, s)
                    End If
                End If
            End If
            ' Cancel is checked once per path entry. During this listing phase, a cancel ends the
            ' thread through ThreadCanceled and no results are shown.
            If canceled = True Then
                Me.Invoke(InvokeCanceled)
                Exit Sub
            End If
        Next

        ' PowerPoint is started again on this thread for the search. If that fails, the
        ' not-installed message is shown and the thread returns.
        Dim objPPT
        Try
            objPPT = CreateObject("PowerPoint.Application")
        Catch ex As Exception
            MessageBox.Show(aryMsg(iCode, lngCode), aryMsg(iJPN, lngCode), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            objPres = Nothing
            objPPT = Nothing
            Exit Sub
        End Try

        PPT_VERSION = objPPT.Version

        ' Three-letter files are searched with clsSearch2007 for PowerPoint 12 and later, and with
        ' clsSerachDefault before that. Files with a four-letter extension always use
        ' clsSearch2007x, chosen per file below.
        If PPT_VERSION >= 12 Then
            itfPPT = New clsSearch2007
        Else
            itfPPT = New clsSerachDefault
        End If

        Dim msp2007x As New clsSearch2007x


        Dim slideCnt As Integer = 0
        Dim slideHitCnt As Integer = 0
        Dim slideHitCntAll As Integer = 0
        Dim fileHitCnt As Integer = 0

        ' The columns are rebuilt on the UI thread before any row is added.
        Me.Invoke(initlvResultFinal2)

        '制限版
        If isLimitedEdition = True Then
            ' In the limited edition the master and notes searches are switched off for every
            ' search, whatever the saved options say.
            Master_ToolStripMenuItem1.Checked = False
            Note_ToolStripMenuItem1.Checked = False
        End If

        Dim file_name = ""

        ' docType is 1 for files also read as a zip archive and 0 for the others. It also decides
        ' whether a shape loop stops after its first SearchText call.
        Dim docType As Integer = 0
        Try
            Dim PPT_File As New C1ZipFile
            Try
                Me.Invoke(InitProgressBar)
                ' Files are processed in list order. Before each file the status text shows its
                ' 0-based index through IncProgressBar, and after it the finished count through
                ' IncProgressBar2.
                For cnt = 0 To (lstResult.Items.Count - 1)

                    Me.Invoke(IncProgressBar, cnt)

                    slideCnt = 0
                    slideHitCnt = 0
                    Dim fileHitFlgPage As Boolean = False
                    Dim fileHitFlgMaster As Boolean = False
                    Dim fileHitFlgSlides As Boolean = False
                    Dim fileHitFlgNotes As Boolean = False

                    If hitPages IsNot Nothing Then Array.Clear(hitPages, 0, UBound(hitPages))

                    If hitPlaces IsNot Nothing Then Array.Clear(hitPlaces, 0, UBound(hitPlaces))

                    file_name = lstResult.Items(cnt).ToString

                    Me.Invoke(UpdateProgressBar, System.IO.Path.GetFileName(file_name))


                    ' All three version branches open the file read-only, without an untitled copy
                    ' and without a window; from version 11 on, the path is given with a
                    ' "::unknown" suffix. Any failure to open is logged, and the file is skipped
                    ' through NextFile. That jump also skips the progress step, so cnt counts only
                    ' the files that were searched.
                    If PPT_VERSION >= 14 Then

                        Try
                            objPres = objPPT.Presentations.Open(file_name & "::unknown", True, False, False)

                        Catch ex As Exception
                            Me.Invoke(puttxtLog, "<Open Error>" + file_name)
                            GoTo NextFile
                        End Try
                    ElseIf PPT_VERSION >= 11 Then

                        Try
                            objPres = objPPT.Presentations.Open(file_name & "::unknown", True, False, False)
                        Catch ex As Exception
                            Me.Invoke(puttxtLog, "<Open Error>" + file_name)
                            GoTo NextFile
                        End Try

                    Else
                        Try
                            objPres = objPPT.Presentations.Open(file_name, True, False, False)

                        Catch ex As Exception
                            Me.Invoke(puttxtLog, "<Open Error>" + file_name)
                            GoTo NextFile
                        End Try
                    End If
                    ' A Nothing result is logged as an open error and skipped in the same way.
                    If objPres Is Nothing And ProtectedFlg = False Then
                        Me.Invoke(puttxtLog, "<Open Error> " + file_name)
                        GoTo NextFile
                    ElseIf ProtectedFlg = True Then
                        Me.Invoke(puttxtLog, "<Protected File> " + file_name)
                    End If

                    Dim extension = Replace(Path.GetExtension(file_name), ".", "")
                    Console.WriteLine("拡張子:" + extension)

                    ' A four-letter extension such as pptx is also opened as a zip archive with
                    ' C1ZipFile, and the search receives that archive. A three-letter extension
                    ' such as ppt is searched only through the COM shapes. The archive is closed
                    ' after the file's rows are added.
                    If Len(extension) = 4 Then
                        docType = 1
                        PPT_File.Open(file_name)
                        itfPPTFile = msp2007x
                        Console.WriteLine("---2007x---")
                    Else
                        docType = 0
                        itfPPTFile = itfPPT
                        Console.WriteLine("拡張子:" + extension)
                        Console.WriteLine("---2007---")
                    End If

                    Dim ret As Integer = 0
                    Dim retMaster As Integer = 0
                    Dim retPage As Integer = 0

                    ' In the master search, SearchText returns 1 on a match, which marks the file
                    ' as having a master hit. For zip-read files the loop stops after the first
                    ' shape, so SearchText runs once with the archive, slide number 1 and the part
                    ' name "slideMaster".
                    If Master_ToolStripMenuItem1.Checked = True Then
                        For Each objElement In objPres.SlideMaster.Shapes
                            ret = itfPPTFile.SearchText(objElement, SrchWord, PPT_File, slideCnt + 1, "slideMaster")
                            If ret = 1 Then   'マッチしていたら
                                fileHitFlgMaster = True
                                Exit For
                            End If
                            If docType = 1 Then Exit For
                        Next

                        If objPres.NotesMaster.Shapes.Count > 0 Then
                            For Each objElement In objPres.NotesMaster.Shapes
                                Exit For
                            Next
                        End If

                        If objPres.HandoutMaster.Shapes.Count > 0 Then
                            For Each objElement In objPres.HandoutMaster.Shapes
                                Exit For
                            Next
                        End If

                    End If

                    For Each objChildSlide In objPres.Slides
                        Dim ret2 As Integer = 0
                        Dim fileHitFlgPage2 As Boolean = False
                        Dim fileHitFlgNotes2 As Boolean = False

                        Dim fileHitFlgPageAll As Integer = 0

                        ' slideCnt numbers slides from 1 in presentation order. It is counted
                        ' before the colour filter, so a skipped slide still uses up its number,
                        ' and later hits keep their real slide numbers.
                        slideCnt = slideCnt + 1

                        'マスターのテンプレートカラー（Color1-白、Color2-それ以外）をチェック
                        ' 16777215 is &HFFFFFF, white. Continue For skips a slide that fails the
                        ' colour filter; the remaining slides of this file are still searched.
                        If rbColor1.Checked = True Then
                            '白
                            If (objPres.SlideMaster.Background.Fill.ForeColor.RGB <> 16777215 Or objChildSlide.Background.Fill.ForeColor.RGB <> 16777215) Then    'スライドマスターが白でないor現在のスライドが白でない
                                Continue For
                            End If
                        ElseIf rbColor2.Checked = True Then
                            '白意外
                            If (objPres.SlideMaster.Background.Fill.ForeColor.RGB = 16777215 And objChildSlide.Background.Fill.ForeColor.RGB = 16777215) Then    'スライドマスターも現在のスライドも白
                                Continue For
                            End If
                        End If

                        ' In the slide search, the first matching shape sets fileHitFlgPage for
                        ' the file and fileHitFlgPage2 for this slide. Zip-read files make one
                        ' call per slide, with the part name "slide".
                        If Slide_ToolStripMenuItem1.Checked = True Then
                            For Each objElement In objChildSlide.Shapes
                                ret2 = itfPPTFile.SearchText(objElement, SrchWord, PPT_File, slideCnt, "slide")
                                If ret2 = 1 Then   'マッチしていたら
                                    fileHitFlgPage = True

                                    fileHitFlgPage2 = True
                                    Exit For
                                End If
                                If docType = 1 Then Exit For
                            Next
                        End If

                        ' The notes search works the same way on the slide's notes page, with the
                        ' part name "notesSlide". A notes hit also sets fileHitFlgPage, so it
                        ' produces a page row.
                        If Note_ToolStripMenuItem1.Checked = True Then
                            For Each objElement In objChildSlide.NotesPage.Shapes
                                ret2 = itfPPTFile.SearchText(objElement, SrchWord, PPT_File, slideCnt, "notesSlide")
                                If ret2 = 1 Then   'マッチしていたら
                                    fileHitFlgPage = True
                                    fileHitFlgNotes2 = True
                                    Exit For
                                End If
                                If docType = 1 Then Exit For
                            Next
                        End If

                        ' A slide with any hit adds one entry to both arrays. For example, a match
                        ' on slide 4 in both its text and its notes gives a hitPages entry of 4
                        ' and a hitPlaces entry of 1 + 2 = 3.
                        If fileHitFlgPage2 Or fileHitFlgNotes2 Then
                            ReDim Preserve hitPages(slideHitCnt) '検索にヒットしたページを格納;ヒットしたページの数だけ格納枠を作成
                            hitPages(slideHitCnt) = slideCnt '検出されたページに枠を割り当てる
                            If fileHitFlgPage2 = True Then fileHitFlgPageAll = fileHitFlgPageAll + 1
                            If fileHitFlgNotes2 = True Then fileHitFlgPageAll = fileHitFlgPageAll + 2

                            ReDim Preserve hitPlaces(slideHitCnt) '検索にヒットした場所を格納するための配列 1=スライドのみ・2=ノートのみ・3=スライド・ノート
                            hitPlaces(slideHitCnt) = fileHitFlgPageAll '検出された位置を割り当てる

                            slideHitCnt = slideHitCnt + 1
                            slideHitCntAll = slideHitCntAll + 1

                        End If

                        ' Without per-page output the file needs only one hit per chosen target.
                        ' With slides and notes both on, the loop ends at the first slide whose
                        ' place value reaches 3; with notes only, at 2; with slides only, at 1.
                        ' Rows are still built from hitPages, but their page cell shows a dash.
                        If Page_ToolStripMenuItem1.Checked = False Then
                            'ページ単位で表示しない場合、検索対象すべてでヒットしたところで抜ける
                            If (fileHitFlgPageAll >= 3 And Slide_ToolStripMenuItem1.Checked And Note_ToolStripMenuItem1.Checked) Or (fileHitFlgPageAll >= 2 And Not Slide_ToolStripMenuItem1.Checked And Note_ToolStripMenuItem1.Checked) Or (fileHitFlgPageAll >= 1 And Slide_ToolStripMenuItem1.Checked And Not Note_ToolStripMenuItem1.Checked) Then
                                Exit For
                            End If
                        End If

                        ' And binds tighter than Or, so this means canceled Or (findLimit > 0 And
                        ' slideHitCntAll >= findLimit). slideHitCntAll counts hit slides across
                        ' all files. With findLimit 5, the slide loop stops at the fifth hit slide
                        ' of the search, and the check after the file then stops the file loop
                        ' too.
                        If canceled = True Or (findLimit > 0) And (slideHitCntAll >= findLimit) Then
                            Exit For
                        End If
                    Next

                    'ファイル別検索にもっていく
                    If fileHitFlgMaster = True Then  'マッチしていたら
                        fileHitCnt = fileHitCnt + 1

                        ' files gets one entry per master row and one per file with page hits, so
                        ' a file that hits in both places appears twice in lstResultFinal.
                        ReDim Preserve files(fileHitCnt - 1)
                        '検索結果をアレイに格納する（検索録を保存する変数ではるので操作に問題ない）
                        files(fileHitCnt - 1) = lstResult.Items(cnt).ToString

                        ' The size cell is the byte count from FileInfo.Length, the date cell is
                        ' LastWriteTime, and the last cell is the folder, which the double-click
                        ' handler joins with the name.
                        Dim f As New System.IO.FileInfo(files(fileHitCnt - 1))
                        Dim lvi As New ListViewItem(f.Name)
                        lvi.SubItems.Add("－")
                        If isLimitedEdition = False Then
                            lvi.SubItems.Add("－")
                            lvi.SubItems.Add("－")
                            lvi.SubItems.Add("○")
                        End If
                        lvi.SubItems.Add(f.Length.ToString)
                        lvi.SubItems.Add(f.LastWriteTime)
                        lvi.SubItems.Add(f.DirectoryName)
                        Me.Invoke(AddlvResultFinal, lvi)
                    End If

                    'スライド検索にももっていく
                    If fileHitFlgPage = True Then  'マッチしていたら
                        fileHitCnt = fileHitCnt + 1

                        ReDim Preserve files(fileHitCnt - 1)
                        files(fileHitCnt - 1) = lstResult.Items(cnt).ToString
                        Dim f As New System.IO.FileInfo(files(fileHitCnt - 1))

                        '結果を表示
                        Dim i As Integer
                        For i = UBound(hitPages) To 0 Step -1

                            Dim lvi As New ListViewItem(f.Name)
                            If Page_ToolStripMenuItem1.Checked = False Then   'スライド数
                                lvi.SubItems.Add("-")
                            Else
                                lvi.SubItems.Add(Right("    " + hitPages(i).ToString, 4))
                            End If

                            If isLimitedEdition = False Then
                                Select Case hitPlaces(i)
                                    Case 3
                                        lvi.SubItems.Add("○")    'スライド
                                        lvi.SubItems.Add("○")    'ノート
                                    Case 2
                                        lvi.SubItems.Add("－")    'スライド
                                        lvi.SubItems.Add("○")   'ノート
                                    Case 1
                                        lvi.SubItems.Add("○")    'スライド
                                        lvi.SubItems.Add("－")    'ノート
                                End Select
                                lvi.SubItems.Add("－")
                            End If

                            lvi.SubItems.Add(f.Length.ToString)
                            lvi.SubItems.Add(f.LastWriteTime)
                            lvi.SubItems.Add(f.DirectoryName)
                            Me.Invoke(AddlvResultFinal, lvi)
                        Next
                        cntHit = cntHit + 1
                    End If


                    If PPT_VERSION >= 14 And ProtectedFlg = True Then
                    Else
                        objPres.Close()
                    End If

                    If Len(extension) = 4 Then PPT_File.Close()

                    ' The progress step and finished count follow each searched file. A cancel or
                    ' a reached findLimit then jumps to Canceled, past the remaining files, so the
                    ' rows gathered so far are still listed and ThreadCompleted still runs.
                    Me.Invoke(IncProgressBar2, cnt + 1)
                    If canceled = True Or (findLimit > 0) And (slideHitCntAll >= findLimit) Then
                        GoTo Canceled
                    End If

NextFile:
                Next

Canceled:

                ' The list box gets every entry of files. Then the list view is sorted, or the
                ' not-found message is shown if it is empty.
                Me.Invoke(ClearlstResultFinal)

                For j As Integer = 0 To (fileHitCnt - 1)
                    Me.Invoke(AddlstResultFinal, files(j))
                Next
                Me.Invoke(SortlvResultFinal)      '7.3.0


            Catch ex As Exception
                ' An error while searching is shown together with the file being processed. The
                ' Finally block drops the COM and zip references in either case.
                MessageBox.Show(ex.Message & vbCrLf & file_name, aryMsg(23, lngCode), MessageBoxButtons.OK, MessageBoxIcon.Error)
            Finally
                objElement = Nothing
                objChildSlide = Nothing
                objPres = Nothing
                objPPT = Nothing
                PPT_File = Nothing
            End Try

        Catch ex As Exception
            ' Errors outside the file loop, such as creating the zip object, are shown with the
            ' "necessary file missing" text from row 29.
            MessageBox.Show(ex.Message & vbCrLf & aryMsg(29, lngCode), aryMsg(1, lngCode), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        ' This point is reached on a normal end, on a cancel during the search, on a reached limit
        ' and after a caught error. The file name label is cleared, and ThreadCompleted unlocks
        ' the form.
        Me.Invoke(UpdateProgressBar, "")
        Me.Invoke(InvokeCompleted)

    End Sub

    ''' <summary>
    ''' Runs on the UI thread before the file loop. The bar's maximum becomes the file count when
    ''' there is at least one file, and the counters behind the final status text are zeroed.
    ''' </summary>
    Private Sub InitProgressBar()
        ToolStripProgressBar.Visible = True
        If lstResult.Items.Count - 1 >= 0 Then
            ToolStripProgressBar.Maximum = lstResult.Items.Count
        End If
        ToolStripProgressBar.Value = 0
        ToolStripStatusLabelCnt.Text = 0
        cnt = 0
        cnt_err = 0
    End Sub

    ''' <summary>
    ''' Shows "i/total" with the 0-based index of the file about to be searched, for example "0/12"
    ''' for the first of twelve files.
    ''' </summary>
    Private Sub IncProgressBar(ByVal i As Object)
        ToolStripStatusLabelCnt.Text = i.ToString + "/" + ToolStripProgressBar.Maximum.ToString
    End Sub

    ''' <summary>
    ''' Called after a file is done, with its 1-based number, so the text reaches "12/12" after the
    ''' last of twelve files; it also counts the file in cnt.
    ''' </summary>
    Private Sub IncProgressBar2(ByVal i As Object)
        ToolStripProgressBar.PerformStep()
        ToolStripStatusLabelCnt.Text = i.ToString + "/" + ToolStripProgressBar.Maximum.ToString
        cnt = cnt + 1
    End Sub


    Private Sub UpdateProgressBar(ByVal s As String)
        ToolStripProgressBar.Visible = True
        ToolStripStatusLabelFilename.Text = s
    End Sub

    Private Sub AddlstResult(ByVal s As String)
        lstResult.Items.Add(s)
    End Sub

    Private Sub ClearlstResultFinal()
        lstResultFinal.Items.Clear()
    End Sub


    Private Sub AddlstResultFinal(ByVal o As Object)
        lstResultFinal.Items.Add(o)
    End Sub


    Private Sub AddlvResultFinal(ByVal o As Object)
        lvResultFinal.Items.Add(o)
    End Sub

    ''' <summary>
    ''' An empty result view means no file had a hit. The message puts the search word in place of
    ''' %s and uses row 22 as its caption.
    ''' </summary>
    Private Sub SortlvResultFinal()
        If lvResultFinal.Items.Count > 0 Then
            lvResultFinal.Sort()
        Else
            '2007/05/09
            MessageBox.Show(Replace(aryMsg(21, lngCode), "%s", SrchWord), aryMsg(22, lngCode), MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    ''' <summary>
    ''' Appends one line to the log with log_upd at 1, then saves the whole text in log_str so that
    ''' txtLog_TextChanged can restore it later. Every call counts as an error in cnt_err, so this
    ''' method should be used only for problem lines.
    ''' </summary>
    Private Sub puttxtLog(ByVal s As String)
        log_upd = 1
        If txtLog.TextLength > 0 Then
            txtLog.AppendText(vbCrLf)
        End If
        txtLog.AppendText(s)
        log_str = txtLog.Text
        log_upd = 0
        txtLog.Refresh()
        btnCancel.Focus()

        cnt_err += 1
    End Sub

    ''' <summary>
    ''' Shows the final status, for example "10files processed.(2 error.)" in English, since row 31
    ''' has no leading space. It hides the progress bar, the picture and Cancel, and re-enables
    ''' everything btnSearch_Click disabled.
    ''' </summary>
    Private Sub ThreadCompleted()

        ToolStripStatusLabelCnt.Text = cnt.ToString + aryMsg(31, lngCode) + "(" + cnt_err.ToString + aryMsg(32, lngCode) + ")"

        ToolStripProgressBar.Visible = False
        ToolStripStatusLabelFilename.Text = ""

        btnCancel.Enabled = False
        btnCancel.Visible = False
        PictureBox1.Visible = False

        pnlSearch.Enabled = True

        btnSearch.Visible = True
        pnlFolderSelect.Enabled = True

        lvResultFinal.Enabled = True
        MenuStrip1.Enabled = True
        txtSearchWord.Focus()

    End Sub

    ''' <summary>
    ''' Restores the controls after a cancel during the listing phase. Unlike ThreadCompleted, it
    ''' leaves the status count and PictureBox1 as they were.
    ''' </summary>
    Private Sub ThreadCanceled()
        ToolStripProgressBar.Visible = False
        ToolStripStatusLabelFilename.Text = ""

        btnCancel.Enabled = False
        btnCancel.Visible = False

        pnlSearch.Enabled = True
        btnSearch.Visible = True
        pnlFolderSelect.Enabled = True

        lvResultFinal.Enabled = True
        MenuStrip1.Enabled = True
        txtSearchWord.Focus()
    End Sub

    Private Sub CommonToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Toggles the check mark of the menu item that raised the event.
        Dim menu As ToolStripMenuItem = DirectCast(sender, ToolStripMenuItem)

        If menu.Checked Then
            menu.Checked = False
        Else
            menu.Checked = True
        End If
    End Sub

    Private Sub quit_ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles quit_ToolStripMenuItem.Click
        Me.Close()
    End Sub

    Private Sub フォルダの選択ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        OpenFolderSelectDialog()
    End Sub

    ''' <summary>
    ''' Accepts a drop only when it carries file-system paths and every one of them exists as a file
    ''' or a folder. Otherwise Effect keeps its initial value, and the drop is refused.
    ''' </summary>
    Private Sub txtFolderName_DragEnter(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles txtFolderName.DragEnter
        If e.Data.GetDataPresent(DataFormats.FileDrop) = False Then
            Return
        End If

        Dim str As String() = DirectCast(e.Data.GetData(DataFormats.FileDrop), String())

        For i As Integer = 0 To str.Length - 1
            If File.Exists(str(i)) = False Then
                If Directory.Exists(str(i)) = False Then
                    Return
                End If
            End If
        Next
        e.Effect = DragDropEffects.Copy
    End Sub

    ''' <summary>
    ''' Replaces the box with the dropped folders and the files whose extension starts with ppt, one
    ''' per line, and leaves out other files. Mid from position 2 skips the dot, so ".pptx" yields
    ''' "ppt".
    ''' </summary>
    Private Sub txtFolderName_DragDrop(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles txtFolderName.DragDrop
        Dim str As String() = DirectCast(e.Data.GetData(DataFormats.FileDrop), String())

        txtFolderName.Clear()

        For i As Integer = 0 To str.Length - 1
            If LCase(Mid(System.IO.Path.GetExtension(str(i)), 2, 3)) = "ppt" Or Directory.Exists(str(i)) Then
                txtFolderName.AppendText(str(i) + System.Environment.NewLine)
            End If
        Next
    End Sub

    Private Sub btnSelectFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectFile.Click, selectFile_ToolStripMenuItem.Click
        OpenFileSelectDialog()
    End Sub

    Private Sub ファイルの選択ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        OpenFileSelectDialog()
    End Sub


    ''' <summary>
    ''' Switches every visible text to Japanese. lngCode 1 makes later aryMsg lookups use the
    ''' Japanese column, and the title, buttons, menus and the frmRegist and frmPreferences texts
    ''' are set directly. The trial line is recomputed from dtLimit, or filled with findLimit for
    ''' the limited edition. lang_en mirrors this method, so a new control needs a text in both.
    ''' </summary>
    Public Sub lang_ja()
        lngCode = 1

        Me.Text = "モジサーチ"
        If is_TrialMode = True Then
            Me.Text = Me.Text + aryMsg(33, lngCode)
        ElseIf isLimitedEdition = True Then
            Me.Text = Me.Text + aryMsg(34, lngCode)
        End If

        btnSearch.Text = "検　索"
        btnCancel.Text = "中　止"

        btnSelectFile.Text = "ファイルの選択 "
        btnSelectFolder.Text = "フォルダの選択 "

        lblSearchWord.Text = "検索キーワード"
        lblFolderName.Text = "ファイル/フォルダ"
        Label1.Text = "テンプレートカラー"
        rbColor1.Text = "白"
        rbColor2.Text = "白以外"
        rbColor3.Text = "すべて"

        File_ToolStripMenuItem.Text = "ファイル(&F)"
        selectFile_ToolStripMenuItem.Text = "ファイルの選択"
        selectFolder_ToolStripMenuItem.Text = "フォルダの選択"

        quit_ToolStripMenuItem.Text = "終了(&X)"

        Option_ToolStripMenuItem.Text = "オプション(&O)"
        searchCondition_ToolStripMenuItem.Text = "検索条件"
        Page_ToolStripMenuItem1.Text = "ページ"
        Slide_ToolStripMenuItem1.Text = "スライド"
        Note_ToolStripMenuItem1.Text = "ノート"
        Master_ToolStripMenuItem1.Text = "マスタ"

        language_ToolStripMenuItem.Text = "言語(Language)"
        ja_ToolStripMenuItem.Text = "日本語(Japanese)"
        en_ToolStripMenuItem.Text = "英語(English)"

        preferences_ToolStripMenuItem.Text = "環境設定"

        Help_ToolStripMenuItem.Text = "ヘルプ(&H)"
        homepage_ToolStripMenuItem.Text = "ホームページ"
        onlineManual_ToolStripMenuItem.Text = "オンラインマニュアル"
        faq_ToolStripMenuItem.Text = "Q&&A(よくある質問と答え)"
        license_ToolStripMenuItem.Text = "ライセンス入力"
        uninstall_ToolStripMenuItem.Text = "アンインストール"
        versionInfo_ToolStripMenuItem.Text = "バージョン情報"

        frmRegist.Text = "ライセンス入力"
        frmRegist.btnContinue.Text = "試用を続ける"
        frmRegist.btnBuy.Text = "ライセンス購入"
        frmRegist.btnRegist.Text = "ライセンス登録"
        frmRegist.lbl_liky.Text = "ライセンスキー"
        If is_TrialMode = True Then
            frmRegist.tryremain.Text = Replace(aryMsg(6, lngCode), "%d", (dtLimit - Now()).Days.ToString)
        ElseIf isLimitedEdition = True Then
            frmRegist.tryremain.Text = Replace(aryMsg(37, lngCode), "%n", findLimit.ToString)
        End If

        frmPreferences.Text = "環境設定"
        frmPreferences.GroupBox1.Text = "検索条件"

        frmPreferences.Pages_CheckBox.Text = "ページ"
        frmPreferences.Slides_CheckBox.Text = "スライド"
        frmPreferences.Notes_CheckBox.Text = "ノート"
        frmPreferences.Masters_CheckBox.Text = "マスタ"

        frmPreferences.lblLng.Text = "言語(Language)"
        frmPreferences.lng_ComboBox.Items(0) = "日本語(Japanese)"
        frmPreferences.lng_ComboBox.Items(1) = "英語(English)"
        frmPreferences.lng_ComboBox.SelectedIndex = 0

        frmPreferences.btnOk.Text = "OK"
        frmPreferences.btnSave.Text = "保存"
        frmPreferences.btnCancel.Text = "キャンセル"

    End Sub

    ''' <summary>
    ''' English counterpart of lang_ja, with lngCode 2; it also selects item 1 in the preferences
    ''' language list.
    ''' </summary>
    Public Sub lang_en()
        lngCode = 2

        Me.Text = "ObneBex"
        If is_TrialMode = True Then
            Me.Text = Me.Text + aryMsg(33, lngCode)
        ElseIf isLimitedEdition = True Then
            Me.Text = Me.Text + aryMsg(34, lngCode)
        End If

        btnSearch.Text = "Find!"
        btnCancel.Text = "Cancel"

        btnSelectFile.Text = "Select Files  "
        btnSelectFolder.Text = "Select Folder "

        lblSearchWord.Text = "Search Word"
        lblFolderName.Text = "Files / folder"
        Label1.Text = "Color of Template"
        rbColor1.Text = "White"
        rbColor2.Text = "Non-white"
        rbColor3.Text = "All"

        File_ToolStripMenuItem.Text = "File(&F)"
        selectFile_ToolStripMenuItem.Text = "Select Files"
        selectFolder_ToolStripMenuItem.Text = "Select Folder"

        quit_ToolStripMenuItem.Text = "Quit(&X)"

        Option_ToolStripMenuItem.Text = "Option(&O)"
        searchCondition_ToolStripMenuItem.Text = "Retrieved Item"
        Page_ToolStripMenuItem1.Text = "Pages"
        Slide_ToolStripMenuItem1.Text = "Slides"
        Note_ToolStripMenuItem1.Text = "Notes"
        Master_ToolStripMenuItem1.Text = "Masters"

        language_ToolStripMenuItem.Text = "Language(言語)"
        ja_ToolStripMenuItem.Text = "Japanese(日本語)"
        en_ToolStripMenuItem.Text = "English(英語)"

        preferences_ToolStripMenuItem.Text = "Preferences"

        Help_ToolStripMenuItem.Text = "Help(&H)"
        homepage_ToolStripMenuItem.Text = "website"
        onlineManual_ToolStripMenuItem.Text = "Online Manual"
        faq_ToolStripMenuItem.Text = "FAQs"
        license_ToolStripMenuItem.Text = "Enter Registration Key"
        uninstall_ToolStripMenuItem.Text = "uninstall"
        versionInfo_ToolStripMenuItem.Text = "Version Information"

        frmRegist.Text = "Registration"
        frmRegist.btnContinue.Text = "Continue Trial"
        frmRegist.btnBuy.Text = "Buy"
        frmRegist.btnRegist.Text = "Register"
        frmRegist.lbl_liky.Text = "License Key"

        If is_TrialMode = True Then
            frmRegist.tryremain.Text = Replace(aryMsg(6, lngCode), "%d", (dtLimit - Now()).Days.ToString)
        ElseIf isLimitedEdition = True Then
            frmRegist.tryremain.Text = Replace(aryMsg(37, lngCode), "%n", findLimit.ToString)
        End If

        frmPreferences.Text = "Preferences"
        frmPreferences.GroupBox1.Text = "Retrieved Item"

        frmPreferences.Pages_CheckBox.Text = "Pages"
        frmPreferences.Slides_CheckBox.Text = "Slides"
        frmPreferences.Notes_CheckBox.Text = "Notes"
        frmPreferences.Masters_CheckBox.Text = "Masters"

        frmPreferences.lblLng.Text = "Language(言語)"
        frmPreferences.lng_ComboBox.Items(0) = "Japanese(日本語)"
        frmPreferences.lng_ComboBox.Items(1) = "English(英語)"
        frmPreferences.lng_ComboBox.SelectedIndex = 1

        frmPreferences.btnOk.Text = "OK"
        frmPreferences.btnSave.Text = "SAVE"
        frmPreferences.btnCancel.Text = "CANCEL"
    End Sub

    ''' <summary>
    ''' If the item is checked after the click, Japanese is applied and saved as "1", and English is
    ''' unchecked. If the click left the item unchecked, it is checked again, so one language always
    ''' stays selected.
    ''' </summary>
    Private Sub ja_ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ja_ToolStripMenuItem.Click
        If ja_ToolStripMenuItem.Checked = True Then

            lang_ja()
            regWrite("lang", "1")
            en_ToolStripMenuItem.Checked = False

        Else
            ja_ToolStripMenuItem.Checked = True
        End If
    End Sub

    ''' <summary>
    ''' Same as the Japanese handler, but for English, which is saved as "2".
    ''' </summary>
    Private Sub en_ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles en_ToolStripMenuItem.Click
        If en_ToolStripMenuItem.Checked = True Then

            lang_en()
            regWrite("lang", "2")

            ja_ToolStripMenuItem.Checked = False

        Else
            en_ToolStripMenuItem.Checked = True
        End If
    End Sub

    ''' <summary>
    ''' Reads one value with GetPrivateProfileString into a 255-character buffer and returns the
    ''' text before the first null character, which the API writes after the value.
    ''' </summary>
    Public Function GetIni(ByVal ApName As String, ByVal KeyName As String, ByVal Defaults As String, ByVal Filename As String) As String
        '戻り値用インスタンスの作成
        Dim lpReturnedString As String = Space(255)
        'GetPrivateProfileString APIの実行
        GetPrivateProfileString(ApName, KeyName, Defaults, lpReturnedString, Len(lpReturnedString), Filename)
        '戻り値
        GetIni = Strings.Left(lpReturnedString, InStr(lpReturnedString, Chr(0)) - 1)
    End Function

    Public Sub PutIni(ByVal ApName As String, ByVal KeyName As String, ByVal Param As String, ByVal Filename As String)
        WritePrivateProfileString(ApName, KeyName, Param, Filename)
    End Sub

    ''' <summary>
    ''' Writes a string value under the program's key in HKEY_CURRENT_USER and creates the key on
    ''' first use. Every setting, including the license values data1 and data2, is written here as
    ''' REG_SZ.
    ''' </summary>
    Public Sub regWrite(ByVal skey As String, ByVal val As String)
        ''HKEY_CURRENT_USERキーを開く
        ''Writableを指定して書き込みできるようにする
        Const keyName As String = "Software\privelix\ObneBex"

        'サブキーを作成または開く
        Dim regkey As Microsoft.Win32.RegistryKey = _
        Microsoft.Win32.Registry.CurrentUser.CreateSubKey(keyName)

        '値を書き込む (REG_SZで書き込まれる)
        regkey.SetValue(skey, val)

        regkey.Close()
    End Sub


    ''' <summary>
    ''' Reads a string value from the same key. Instead of Nothing, it returns "nokey" when the key
    ''' does not exist and "novalue" when the value is missing; is_unRegistared and initIni test for
    ''' these words.
    ''' </summary>
    Public Function regRead(ByVal skey As String) As String
        Const keyName As String = "Software\privelix\ObneBex"

        '既存のサブキーを開く
        '書き込みを可能にする場合は、
        'OpenSubKeyメソッドの第2引数にTrueを指定する
        Dim regkey As Microsoft.Win32.RegistryKey = _
        Microsoft.Win32.Registry.CurrentUser.OpenSubKey(keyName, False)

        '開けないときは、Nothingが返される
        If regkey Is Nothing Then
            Return "nokey"
        End If

        '値を読み込む
        'REG_SZ、REG_EXPAND_SZで書き込まれているときは文字列として取得できる
        Dim name As String = DirectCast(regkey.GetValue(skey), String)
        If name Is Nothing Then
            name = "novalue"
        End If

        regkey.Close()
        Return name
    End Function

    ''' <summary>
    ''' Removes the parent of the key that regWrite uses, with everything below it, so all settings
    ''' and license values are gone. The DeleteSubKey call before it passes False, so a missing
    ''' "sub" key raises no error.
    ''' </summary>
    Private Sub regDelete()
        Const keyName As String = "Software\privelix"

        'レジストリキーを開く
        '書き込みできるようにするときは、Trueにする
        Dim regkey As Microsoft.Win32.RegistryKey = _
        Microsoft.Win32.Registry.CurrentUser.OpenSubKey(keyName, True)

        '指定するサブキーが存在しないときは、Nothingが返される
        If regkey Is Nothing Then
            Return
        End If

        '"sub"というサブキーを削除する
        'サブキーを消す時は、DeleteSubKeyメソッドを使用する
        'DeleteSubKeyTreeメソッドを使用すると、サブキーも削除できる
        regkey.DeleteSubKey("sub", False)

        regkey.Close()

        'キー全体の削除
        Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree(keyName)
    End Sub

    ''' <summary>
    ''' Returns True when the text parses as a date under the current culture. is_unRegistared uses
    ''' it on the raw data1 value.
    ''' </summary>
    Private Function checkDate(ByVal s As String) As Boolean
        Dim date1 As DateTime

        If DateTime.TryParse(s, date1) = True Then
            Return True
        Else
            Return False
        End If
    End Function


    ''' <summary>
    ''' Lets the user register at any time. The result flags and the four key boxes are cleared, and
    ''' the dialog is shown with strInitCode2 in its hidden label. A "registered" result is stored
    ''' in the registry as at startup; the title then loses its trial or limited suffix, and the key
    ''' input is hidden.
    ''' </summary>
    Private Sub license_ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles license_ToolStripMenuItem.Click

        frmRegist.flg_data1.Text = ""
        frmRegist.flg_data2.Text = ""

        frmRegist.liky1.Text = ""
        frmRegist.liky2.Text = ""
        frmRegist.liky3.Text = ""
        frmRegist.liky4.Text = ""

        frmRegist.flg_strInitCode2.Text = strInitCode2
        frmRegist.ShowDialog()
        frmRegist.flg_strInitCode2.Text = ""
        If frmRegist.flg_data1.Text = "registered" Then
            regWrite("data1", "registered")
            regWrite("data2", frmRegist.flg_data2.Text)
            frmRegist.flg_data1.Text = ""
            frmRegist.flg_data2.Text = ""
            is_TrialMode = False
            isLimitedEdition = False
            If lngCode = 1 Then
                Me.Text = "モジサーチ"
            ElseIf lngCode = 2 Then
                Me.Text = "ObneBex"
            End If
            ' Undoes what frmMain_Load hides or disables for the limited edition.
            Page_ToolStripMenuItem1.Enabled = True
            Slide_ToolStripMenuItem1.Enabled = True
            Note_ToolStripMenuItem1.Enabled = True
            Master_ToolStripMenuItem1.Enabled = True
            ToolStripMenuItem2.Visible = True
            preferences_ToolStripMenuItem.Visible = True
            license_ToolStripMenuItem.Visible = False
            uninstall_ToolStripMenuItem.Visible = True

            frmRegist.tryremain.Text = aryMsg(5, lngCode)
            frmRegist.liky1.Visible = False
            frmRegist.liky2.Visible = False
            frmRegist.liky3.Visible = False
            frmRegist.liky4.Visible = False
            frmRegist.lbl_liky.Visible = False
            isLimitedEdition = False
        End If
    End Sub

    Private Sub preferences_ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles preferences_ToolStripMenuItem.Click
        frmPreferences.ShowDialog()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' The search button and the menu come back at once; pnlFolderSelect and the result list
        ' stay disabled until the worker reports back.
        btnCancel.Enabled = False
        btnCancel.Visible = False

        pnlSearch.Enabled = True
        btnSearch.Visible = True
        MenuStrip1.Enabled = True

        ' This only raises the flag. The worker stops after the current slide or file, and
        ' ThreadCompleted or ThreadCanceled restores the remaining controls. btnSearch_Click
        ' starts no new search until then.
        canceled = True

    End Sub

    ''' <summary>
    ''' Keeps the result list and the log filling their panels when the splitter moves;
    ''' frmMain_Resize does the same when the form is resized.
    ''' </summary>
    Private Sub SplitContainer1_SplitterMoved(ByVal sender As Object, ByVal e As System.Windows.Forms.SplitterEventArgs) Handles SplitContainer1.SplitterMoved

        lvResultFinal.Size = New Size(SplitContainer1.Panel1.Width - 2, SplitContainer1.Panel1.Height)
        txtLog.Size = New Size(SplitContainer1.Panel2.Width - 2, SplitContainer1.Panel2.Height - 2)

    End Sub

    ''' <summary>
    ''' Puts back log_str after any change made while log_upd is 0, so the log box shows only what
    ''' puttxtLog wrote.
    ''' </summary>
    Private Sub txtLog_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtLog.TextChanged
        If log_upd = 0 Then
            txtLog.Text = log_str
        End If
    End Sub

    ''' <summary>
    ''' Opens a page of the product's website in the default browser.
    ''' </summary>
    Private Sub faq_ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles faq_ToolStripMenuItem.Click
        System.Diagnostics.Process.Start("http://product-site.example/support_faq/")
    End Sub

    Private Sub onlineManual_ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles onlineManual_ToolStripMenuItem.Click
        System.Diagnostics.Process.Start("http://product-site.example/summary/")
    End Sub

    Private Sub homepage_ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles homepage_ToolStripMenuItem.Click
        System.Diagnostics.Process.Start("http://product-site.example/")
    End Sub

    ''' <summary>
    ''' The next sort direction for each column is kept in a static array of 9 entries that persists
    ''' between clicks. The first click on a column passes 0 to ListViewItemComparer, the next
    ''' passes 1, and the two alternate from then on. Assigning ListViewItemSorter re-sorts the
    ''' list.
    ''' </summary>
    Private Sub lvResultFinal_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lvResultFinal.ColumnClick
        Static arrColumn(8) As Integer
        If arrColumn(e.Column) = 0 Then
            Me.lvResultFinal.ListViewItemSorter = New ListViewItemComparer(e.Column, 0)
            arrColumn(e.Column) = 1
        Else
            Me.lvResultFinal.ListViewItemSorter = New ListViewItemComparer(e.Column, 1)
            arrColumn(e.Column) = 0
        End If
    End Sub

    ''' <summary>
    ''' After the user confirms, the registry settings are deleted and the form is closed; as the
    ''' message says, the user deletes the executable.
    ''' </summary>
    Private Sub uninstall_ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles uninstall_ToolStripMenuItem.Click
        If MessageBox.Show(aryMsg(36, lngCode), aryMsg(35, lngCode), MessageBoxButtons.OKCancel, MessageBoxIcon.Warning) = Windows.Forms.DialogResult.OK Then
            regDelete()
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Returns the last iLength characters, or the whole string when it is shorter; it is used to
    ''' right-align page numbers, so Right("    12", 4) gives "  12". Inside this class it hides the
    ''' Visual Basic Right function.
    ''' </summary>
    Public Shared Function Right(ByVal stTarget As String, _
                                ByVal iLength As Integer) As String

        If (iLength > stTarget.Length) Then
            Return stTarget
        Else
            Return stTarget.Substring(stTarget.Length - iLength)
        End If
    End Function

End Class

End Namespace
