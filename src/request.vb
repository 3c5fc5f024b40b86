Public Class request

    ' 確定: YN holds "Y" for the caller to read after ShowDialog returns.
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        YN.Text = "Y"
        Me.Close()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        YN.Text = "N"
        Me.Close()
    End Sub
End Class
