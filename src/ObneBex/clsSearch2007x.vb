' Checks whether a search string occurs in a PowerPoint package opened as a C1ZipFile, for one
' slide, one notes page or every master of one kind. SearchText splits the string into
' space-separated keywords and dispatches on prmShapeType to one of three search routines. Each
' routine reads a part's XML, and also the parts its .rels file targets, through regSearchFile and
' regSearchText, which both load text via zipRead. A part counts as a hit only when every
' non-blank keyword is found in its tag-stripped text, and the routines return 1 for a hit and 0
' otherwise.
Option Explicit On
Option Strict On

Imports ObneBex.modCommon
Imports System.IO
Imports System.Text.RegularExpressions
Imports C1.C1Zip

Namespace ObneBex
''' <summary>
''' Implements itfSearch and keeps no fields, so each call works only on the zip and arguments it is
''' given.
''' </summary>
Public Class clsSearch2007x
    Implements itfSearch

    ''' <summary>
    ''' oShape is not read. Returns 1 or 0 from the routine chosen by prmShapeType; for "slide"
    ''' prmPageCount is the slide number N in "ppt/slides/slideN.xml".
    ''' </summary>
    Public Function SearchText(ByVal oShape As Object _
                             , ByVal SearchString As String _
                             , Optional ByVal objZip As C1ZipFile = Nothing _
                             , Optional ByVal prmPageCount As Integer = 0 _
                             , Optional ByVal prmShapeType As String = "") As Integer Implements itfSearch.SearchText

        Dim ret As Integer = 0

        Dim arySearchStrings As Array = Split(Replace(SearchString, "　", " "), " "c)

        ' A zip with no entries ends the call at once with the Integer default, 0.
        If objZip.Entries.Count = 0 Then
            Exit Function
        End If


        '--------------------------------------------------------------------
        Select Case prmShapeType
            Case "slide"
                ret = SearchTextForSlides(arySearchStrings, objZip, prmPageCount, prmShapeType)
            Case "notesSlide"
                ret = SearchTextForNotes(arySearchStrings, objZip, prmPageCount, prmShapeType)
            Case "slideMaster"
                ret = SearchTextForMasters(arySearchStrings, objZip, prmShapeType)
            Case "notesMaster"
                ret = SearchTextForMasters(arySearchStrings, objZip, prmShapeType)
            Case "handoutMaster"
                ret = SearchTextForMasters(arySearchStrings, objZip, prmShapeType)
            Case Else
                ' Any unlisted type is sent to the slide routine, which searches only for "slide",
                ' so such types always return 0.
                ret = SearchTextForSlides(arySearchStrings, objZip, prmPageCount, prmShapeType)
        End Select
        '--------------------------------------------------------------------


        Return ret

    End Function


    ''' --------------------------------------------------------------------
    ''' <summary>
    ''' SearchTextForSlidesスライド検索
    ''' </summary>
    ''' <param name="arySearchStrings">検索キーワード[]</param>
    ''' <param name="objZip">対象Zipファイル</param>
    ''' <param name="prmPageCount">ページ番号</param>
    ''' <param name="prmShapeType">オブジェクトタイプ (notesSlide、slideMaster、slideLayout...)</param>
    ''' <returns>ヒットしたらtrue</returns>
    ''' --------------------------------------------------------------------
    Private Function SearchTextForSlides(ByVal arySearchStrings As Array _
                                         , ByVal objZip As C1ZipFile _
                                         , ByVal prmPageCount As Integer _
                                         , ByVal prmShapeType As String _
                                         ) As Integer
        Dim ret As Integer = 0
        Dim fn As String = ""

        ' The check guards the Case Else route, where another type would otherwise build a wrong
        ' part name.
        If prmShapeType = "slide" Then
            Try
                ' For slide 3 this builds "ppt/slides/slide3.xml".
                fn = "ppt/" & prmShapeType & "s/" & prmShapeType & "" & prmPageCount & ".xml"
                ' ------------------------------------------------------------------------------------------------
                ' ■slide本体を検索
                If regSearchText(objZip, fn, arySearchStrings) > 0 Then
                    ret = 1

                Else
                    ' ------------------------------------------------------------------------------------------------
                    ' ■slideの親の親 <-> slideLayout
                    For Each objMatch As Match In regSearchFile(objZip, "ppt/" & prmShapeType & "s/_rels/" & prmShapeType & "" & prmPageCount & ".xml.rels", "Target=""([^""]*.xml)""")
                        ' regSearchFile wraps the pattern in its own group, so group 1 is the
                        ' whole Target attribute and group 2 is the bare path.
                        Dim fn2 As String = objMatch.Groups(2).Value
                        ' Rels targets are relative to the slides folder, so
                        ' "../charts/chart1.xml" becomes "ppt/charts/chart1.xml"; targets without
                        ' "../" stay as written.
                        If Mid(fn2, 1, 3) = "../" Then fn2 = "ppt/" & Mid(fn2, 4)

                        ' Layout, master and notes parts are skipped, so only the slide's own
                        ' related parts (charts, diagrams and the like) can turn a miss on the
                        ' slide body into a hit. Any exception in this block is swallowed and ret
                        ' keeps the value reached so far.
                        If InStr(fn2, "Master") <= 0 And InStr(fn2, "Layout") <= 0 And InStr(fn2, "note") <= 0 And InStr(fn2, "note") <= 0 Then
                            If regSearchText(objZip, fn2, arySearchStrings) > 0 Then
                                ret = 1
                                Exit For
                            End If
                        End If

                    Next

                End If

            Catch
            End Try
        End If


        Return ret
    End Function

    ''' --------------------------------------------------------------------
    ''' <summary>
    ''' SearchTextForNotesノート検索
    ''' </summary>
    ''' <param name="arySearchStrings">検索キーワード[]</param>
    ''' <param name="objZip">対象Zipファイル</param>
    ''' <param name="prmPageCount">ページ番号</param>
    ''' <param name="prmShapeType">オブジェクトタイプ (notesSlide、slideMaster、slideLayout...)</param>
    ''' <returns>ヒットしたらtrue</returns>
    ''' --------------------------------------------------------------------
    Private Function SearchTextForNotes(ByVal arySearchStrings As Array _
                                         , ByVal objZip As C1ZipFile _
                                         , ByVal prmPageCount As Integer _
                                         , ByVal prmShapeType As String _
                                         ) As Integer
        Dim ret As Integer = 0

        ' The notes are found through the slide's rels file, not the notes part's own rels.
        If prmShapeType = "notesSlide" Then
            Try
                ' ------------------------------------------------------------------------------------------------
                ' ■notesSlideの親の親 <-> notesMaster
                For Each objMatch As Match In regSearchFile(objZip, "ppt/slides/_rels/slide" & prmPageCount & ".xml.rels", "Target=""([^""]*.xml)""")
                    Dim fn2 As String = objMatch.Groups(2).Value
                    If Mid(fn2, 1, 3) = "../" Then fn2 = "ppt/" & Mid(fn2, 4)

                    ' Only layouts and masters are excluded, so the notesSlide target and any
                    ' other related part of the slide, such as a chart, is searched. The first hit
                    ' ends the loop.
                    If InStr(fn2, "Master") <= 0 And InStr(fn2, "Layout") <= 0 Then
                        If regSearchText(objZip, fn2, arySearchStrings) > 0 Then
                            ret = 1
                            Exit For
                        End If
                    End If

                Next

            Catch
            End Try
        End If
        Return ret
    End Function

    ''' --------------------------------------------------------------------
    ''' <summary>
    ''' SearchTextForMastersマスター検索
    ''' </summary>
    ''' <param name="arySearchStrings">検索キーワード[]</param>
    ''' <param name="objZip">対象Zipファイル</param>
    ''' <param name="prmShapeType">オブジェクトタイプ (notesSlide、slideMaster、slideLayout...)</param>
    ''' <returns>ヒットしたらtrue</returns>
    ''' --------------------------------------------------------------------
    Private Function SearchTextForMasters(ByVal arySearchStrings As Array _
                                         , ByVal objZip As C1ZipFile _
                                         , ByVal prmShapeType As String _
                                         ) As Integer
        Dim ret As Integer = 0
        Dim fn As String = ""

        '----------------------------------------------------
        ' ■xxxMaster
        Dim mcMasters As MatchCollection = regSearchFile(objZip, "ppt/_rels/presentation.xml.rels", "Target=""(" & prmShapeType & "[^""]*.xml)""")
        ' The number of rels targets that begin with the type name (e.g. "slideMaster…xml") gives
        ' a count, and the parts are assumed to be numbered 1 to that count. For example, two
        ' matches lead to searching slideMaster1.xml and slideMaster2.xml.
        For i As Integer = 1 To mcMasters.Count

            Try
                ' A failure on one master is caught inside the loop, so later masters are still
                ' tried. ret is never reset, so one hit anywhere makes the result 1.
                fn = "ppt/" & prmShapeType & "s/" & prmShapeType & "" & i & ".xml"

                ' ------------------------------------------------------------------------------------------------
                ' ■xxxMaster本体を検索
                If regSearchText(objZip, fn, arySearchStrings) > 0 Then
                    ret = 1

                Else
                    ' ■xxxMasterの子 <-> slide 2017.10 Add
                    For Each objMatch2 As Match In regSearchFile(objZip, "ppt/" & prmShapeType & "s/_rels/" & prmShapeType & "" & i & ".xml.rels", "Target=""([^""]*.xml)""")
                        ' Path conversion matches the slide routine; here every related part is
                        ' searched without filtering.
                        Dim fn2 As String = objMatch2.Groups(2).Value
                        If Mid(fn2, 1, 3) = "../" Then fn2 = "ppt/" & Mid(fn2, 4)

                        If regSearchText(objZip, fn2, arySearchStrings) > 0 Then
                            ret = 1
                            Exit For
                        End If
                    Next

                End If

            Catch
            End Try

        Next

        Return ret
    End Function

    ''' --------------------------------------------------------------------
    ''' <summary>
    ''' regSearchFile正規表現検索
    ''' </summary>
    ''' <param name="objZip">対象Zipファイル</param>
    ''' <param name="fn">検索するファイル名</param>
    ''' <param name="kwd">検索キーワード</param>
    ''' --------------------------------------------------------------------
    Private Function regSearchFile(ByVal objZip As C1ZipFile _
                                 , ByVal fn As String _
                                 , ByVal kwd As String _
                                   ) As MatchCollection

        ' The outer group shifts every group in kwd up by one, which is why callers read
        ' Groups(2).
        Dim strPattern As String = "(" & kwd & ")"
        Dim body As String = zipRead(objZip, fn)

        ' The pattern is matched case-insensitively, and Singleline lets "." cross line breaks.
        Dim r As New Regex(strPattern, RegexOptions.IgnoreCase Or RegexOptions.Singleline)
        Return r.Matches(body)

    End Function

    ''' --------------------------------------------------------------------
    ''' <summary>
    ''' regSearchText正規表現検索
    ''' </summary>
    ''' <param name="objZip">対象Zipファイル</param>
    ''' <param name="fn">検索するファイル名</param>
    ''' <param name="kwds">検索キーワード[]</param>
    ''' <history>
    ''' 2017.07.05 1KeywordのためHit数が正しくない。ステータスカウンター修正。
    ''' </history>
    ''' --------------------------------------------------------------------
    Private Function regSearchText(ByVal objZip As C1ZipFile _
                                 , ByVal fn As String _
                                 , ByVal kwds As Array _
                                   ) As Integer

        Dim body As String = zipRead(objZip, fn)
        Dim ret As Integer = 0
        Dim log As String = ""

        ' ------------------------------------------------------------------------------------------------
        ' 回転している文字を認識できてないので、一旦取り除き
        If InStr(fn, "chart") <= 0 Then
            ' Paragraph and text-body ends become line breaks, so words from different paragraphs
            ' are not joined once tags are stripped.
            body = Regex.Replace(body, "</p:txBody>", vbCrLf)
            body = Regex.Replace(body, "</a:p>", vbCrLf)
            body = Regex.Replace(body, "</a:p>", vbCrLf)
            ' "<a:tableStyleId>X</a:tableStyleId>" becomes "<a:tableStyleIdX/a:tableStyleId>", one
            ' tag-like span that the strip below removes together with its content. The style ID
            ' therefore never matches a keyword.
            body = Regex.Replace(body, "<a:tableStyleId>", "<a:tableStyleId")
            body = Regex.Replace(body, "</a:tableStyleId>", "/a:tableStyleId>")
        Else
            ' For chart parts, each cell value ends in a line break. Formula and number-format
            ' contents are folded into tags in the same way as the table style ID, so only values
            ' remain.
            body = Regex.Replace(body, "</c:v>", vbCrLf)
            body = Regex.Replace(body, "<c:f>", "<c:f")
            body = Regex.Replace(body, "</c:f>", "/c:f>")
            body = Regex.Replace(body, "<c:formatCode>", "<c:formatCode")
            body = Regex.Replace(body, "</c:formatCode>", "/c:formatCode>")
        End If
        ' All remaining tags are dropped, leaving text content and the inserted line breaks.
        body = Regex.Replace(body, "<[^>]*>", "")
        ' The escaped text "&lt;#&gt;" is removed so it cannot match a keyword.
        body = Regex.Replace(body, "&lt;#&gt;", "")
        ' The same ConvertUpper and ConvertWide pass runs on each keyword below, so both sides are
        ' compared in one normalized form.
        body = modCommon.ConvertWide(modCommon.ConvertUpper(body))

        ' ------------------------------------------------------------------------------------------------
        ' 検索したい文字列が含まれるか？
        For Each kwd As String In kwds


            kwd = modCommon.ConvertWide(modCommon.ConvertUpper(kwd))
            ' Writes the keyword and the whole normalized body to the console for each keyword.
            System.Console.WriteLine("========================== (" & kwd & ")" & vbCrLf & body & vbCrLf & "==========================")

            ' Blank keywords add nothing to log, so they neither help nor block a hit.
            If Trim(kwd) = "" Then Continue For

            ' The keyword is used as a regex pattern, so characters such as "." or "(" act as
            ' regex syntax rather than as literal text.
            Dim strPattern As String = "(" & kwd & ")"
            Dim r As New Regex(strPattern, RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            Dim mc As MatchCollection = r.Matches(body)

            ' Each keyword adds its match count in asterisks, so counts of 2 and 0 give "*2**0*".
            log = log & "*" & mc.Count & "*"
        Next

        '-------------------------------------------------------
        'デバッグ出力
        System.Console.WriteLine(" >> " & log)

        'Zipファイル内のXMLファイル内にヒットしたキーワードの数を計測する。
        If Len(log) > 0 And InStr(log, "*0*") <= 0 Then
            ' A hit needs at least one counted keyword and no "*0*" entry, meaning every non-blank
            ' keyword matched. "*10**3*" is a hit because "*0*" never occurs when no count is
            ' exactly zero. "*2**0*" is not a hit, and an all-blank keyword list leaves log empty,
            ' which also gives 0.
            ret = 1
        Else
            ret = 0
        End If

        Return ret
    End Function

    ''' --------------------------------------------------------------------
    ''' <summary>
    ''' zip内のファイルを1つ開いて読み込み
    ''' </summary>
    ''' <param name="objZip">対象zipファイル</param>
    ''' <param name="fn">対象ファイル</param>
    ''' <returns>ファイルの内容（テキスト）を返す</returns>
    ''' --------------------------------------------------------------------
    Private Function zipRead(ByVal objZip As C1ZipFile, ByVal fn As String) As String

        'XMLを読み込み
        Dim objStream As IO.Stream = objZip.Entries(fn).OpenReader
        Dim xml As String = ""
        Try
            ' Part XML is read as UTF-8 text.
            Dim objStreamReader As New IO.StreamReader(objStream, System.Text.Encoding.UTF8)
            xml = objStreamReader.ReadToEnd()
        Catch ex As Exception
            ' On a read failure the user sees an error dialog asking to choose the file again, and
            ' the empty result makes the caller's match count 0.
            System.Windows.Forms.MessageBox.Show("指定された形式のZIPファイルではありません。" & vbCr & "もう一度ファイルを選んでください", ex.Message, MessageBoxButtons.OK, MessageBoxIcon.Error)
            objStream.Close()
            Return ""
        End Try
        ' The entry stream is closed on both the success and failure paths.
        objStream.Close()

        Return xml
    End Function

End Class

End Namespace
