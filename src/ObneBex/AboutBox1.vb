Namespace ObneBex
''' <summary>
''' Version Information dialog. frmMain's frmMain_Load fills LabelPPTVersion.
''' </summary>
Public Class AboutBox1

    Private Sub OKButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKButton.Click
        Me.Close()
    End Sub

End Class
End Namespace
