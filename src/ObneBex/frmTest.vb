' Test form that runs the shared text conversions from TextBox1 into TextBox2 and tries out a file
' picker; each button works on its own, with no state kept between clicks.
Namespace ObneBex
Public Class frmTest

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click

        TextBox2.Text = ConvertWide(TextBox1.Text)

    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click

        TextBox2.Text = ConvertUpper(TextBox1.Text)

    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click

        ' Widening runs before uppercasing, so the text is converted to full-width first and the
        ' uppercase step then acts on those full-width letters.
        Dim strText As String

        '全角へ変換
        strText = ConvertWide(TextBox1.Text)

        '大文字へ変換
        TextBox2.Text = ConvertUpper(strText)

    End Sub

    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click

        Dim selectDlg As New OpenFileDialog()

        selectDlg.Title = "ファイルまたはフォルダの選択"
        selectDlg.InitialDirectory = System.Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory)
        selectDlg.Filter = "Microsoft PowerPoint プレゼンテーション|*.ppt;*.pptx|すべてのファイル|*.*"
        selectDlg.FilterIndex = 1
        selectDlg.RestoreDirectory = True

        ' Several files may be chosen, but FileName gives only the first selection, so only that
        ' one is shown.
        selectDlg.Multiselect = True
        selectDlg.ShowHelp = False
        selectDlg.ShowReadOnly = True
        selectDlg.ReadOnlyChecked = True

        If selectDlg.ShowDialog() = DialogResult.OK Then

            MessageBox.Show(selectDlg.FileName)

        End If

        ' The dialog is released whether or not the user pressed OK.
        selectDlg.Dispose()

    End Sub
End Class
End Namespace
