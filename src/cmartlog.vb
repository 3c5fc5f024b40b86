''' <summary>
''' Shows the whole log file that drabeZo_log appends to, reading it as UTF-16 just as it is
''' written; if the file does not exist, the text box is left as it was.
''' </summary>
Public Class cmartlog

    Private Sub cmartlog_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If System.IO.File.Exists("\Program Files\drabeZo\cmartlog.txt") Then
            LogText.Text = System.IO.File.ReadAllText("\Program Files\drabeZo\cmartlog.txt", System.Text.Encoding.Unicode)
        End If
    End Sub

    Private Sub MenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem1.Click
        Me.Close()
    End Sub
End Class
