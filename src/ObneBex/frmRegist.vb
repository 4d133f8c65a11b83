' Registration dialog: the four key fields are joined with hyphens and compared with the text of
' flg_strInitCode2, and the outcome is left in the Text of flg_data1 and flg_data2 when the form
' closes.
Namespace ObneBex
Public Class frmRegist
    Private chkBtnclick As Boolean = False

    Private Sub frmRegist_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        ' Clearing the entered key on close means the next showing of this form starts with empty
        ' fields.
        liky1.Text = ""
        liky2.Text = ""
        liky3.Text = ""
        liky4.Text = ""

    End Sub

    Private Sub btnContinue_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnContinue.Click
        Console.WriteLine("試用ボタンクリック")
        ' Only a Quit-labelled button sets flg_data1 to "quit"; otherwise closing leaves flg_data1
        ' unchanged.
        If btnContinue.Text = "終了" Or btnContinue.Text = "Quit" Then
            flg_data1.Text = "quit"
        End If

        Me.Close()
    End Sub

    Private Sub btnBuy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBuy.Click
        System.Diagnostics.Process.Start("http://www.shop.example/dl/")

    End Sub

    Private Sub btnRegist_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRegist.Click
        chkBtnclick = True
        ' Fields "AB", "CD", "EF" and "GH" give "AB-CD-EF-GH".
        Dim k As String = liky1.Text & "-" & liky2.Text & "-" & liky3.Text & "-" & liky4.Text
        If k = flg_strInitCode2.Text Then
            flg_data1.Text = "registered"
            ' flg_data2 holds the key as returned by DPAPIClass.ProtectedString, not the typed
            ' text.
            flg_data2.Text = DPAPIClass.ProtectedString(k)
            System.Windows.Forms.MessageBox.Show(msg1_1.Text, msg1_2.Text, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning)
            '終了
            Me.Close()
        Else
            ' On a mismatch the form stays open with the entries kept, so the user can correct
            ' them.
            System.Windows.Forms.MessageBox.Show(msg2_1.Text, msg2_2.Text, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning)
        End If
    End Sub
End Class
End Namespace
