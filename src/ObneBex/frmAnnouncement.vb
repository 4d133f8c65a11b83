Namespace ObneBex
''' <summary>
''' Shown by frmMain.New when the announcement feed names a version other than the program's.
''' </summary>
Public Class frmAnnouncement

    Public Sub lng_en()
        Me.Text = "Announcement"
        Label1.Text = "A new version has been released."
        Label2.Text = "Please download it from our website."
        btnClose.Text = "Close"
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

End Class
End Namespace
