' Lets the user review page, slide, note and master options and the language, and pass them to
' frmMain. When the form becomes active it loads the stored values into its controls. OK copies
' them onto frmMain's menu items and language, then closes. Save only writes them through
' frmMain.regWrite. Cancel discards them.
Namespace ObneBex
Public Class frmPreferences

    '結果一覧の「OK」ボタンがクリックされた場合
    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click


        frmMain.Page_ToolStripMenuItem1.Checked = Pages_CheckBox.Checked
        frmMain.Slide_ToolStripMenuItem1.Checked = Slides_CheckBox.Checked
        frmMain.Note_ToolStripMenuItem1.Checked = Notes_CheckBox.Checked
        frmMain.Master_ToolStripMenuItem1.Checked = Masters_CheckBox.Checked
        ' Index 1 is the only one that picks English. Index 0 or any other index, such as -1 when
        ' nothing is selected, falls back to Japanese, and the two menu check marks are kept
        ' mutually exclusive.
        If lng_ComboBox.SelectedIndex = 0 Then
            frmMain.lang_ja()
            frmMain.ja_ToolStripMenuItem.Checked = True
            frmMain.en_ToolStripMenuItem.Checked = False
        ElseIf lng_ComboBox.SelectedIndex = 1 Then
            frmMain.lang_en()
            frmMain.ja_ToolStripMenuItem.Checked = False
            frmMain.en_ToolStripMenuItem.Checked = True
        Else
            frmMain.lang_ja()
            frmMain.ja_ToolStripMenuItem.Checked = True
            frmMain.en_ToolStripMenuItem.Checked = False
        End If

        ' Nothing is stored here, so these choices last only until Save writes them.
        Me.Close()
    End Sub

    '結果一覧の「保存」ボタンがクリックされた場合
    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click

        ' Each option is stored as "1" when checked and "0" when not. This handler does not update
        ' frmMain or close the form.
        If Pages_CheckBox.Checked = True Then
            frmMain.regWrite("page", "1")
        Else
            frmMain.regWrite("page", "0")
        End If

        If Slides_CheckBox.Checked = True Then
            frmMain.regWrite("slides", "1")
        Else
            frmMain.regWrite("slides", "0")
        End If

        If Notes_CheckBox.Checked = True Then
            frmMain.regWrite("notes", "1")
        Else
            frmMain.regWrite("notes", "0")
        End If

        If Masters_CheckBox.Checked = True Then
            frmMain.regWrite("masters", "1")
        Else
            frmMain.regWrite("masters", "0")
        End If
        ' Language is stored as "1" for Japanese and "2" for English, with the same fallback to
        ' Japanese as OK.
        If lng_ComboBox.SelectedIndex = 0 Then
            frmMain.regWrite("lang", "1")
        ElseIf lng_ComboBox.SelectedIndex = 1 Then
            frmMain.regWrite("lang", "2")
        Else
            frmMain.regWrite("lang", "1")
        End If
    End Sub

    '結果一覧の「キャンセル」ボタンがクリックされた場合
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Closes without touching frmMain or the stored values.
        Me.Close()
    End Sub

    ''' <summary>
    ''' Runs every time the form is activated, so switching away and back reloads stored values and
    ''' drops unsaved edits.
    ''' </summary>
    Private Sub frmPreferences_Activated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Activated

        ' Only "2" selects English. Any other returned value selects Japanese.
        If frmMain.regRead("lang") = "2" Then
            lng_ComboBox.SelectedIndex = 1
        Else
            lng_ComboBox.SelectedIndex = 0
        End If

        ' Only an exact "0" clears a box. Any other returned value leaves it checked.
        If frmMain.regRead("page") = "0" Then
            Pages_CheckBox.Checked = False
        Else
            Pages_CheckBox.Checked = True
        End If
        If frmMain.regRead("slides") = "0" Then
            Slides_CheckBox.Checked = False
        Else
            Slides_CheckBox.Checked = True
        End If
        If frmMain.regRead("notes") = "0" Then
            Notes_CheckBox.Checked = False
        Else
            Notes_CheckBox.Checked = True
        End If
        If frmMain.regRead("masters") = "0" Then
            Masters_CheckBox.Checked = False
        Else
            Masters_CheckBox.Checked = True
        End If


    End Sub
End Class
End Namespace
