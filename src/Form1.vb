''' <summary>
''' A menu form: every item except MenuItem1 opens one screen (KMJ700 to KMJ704, or xxbluetooth)
''' with ShowDialog, so the menu waits until that screen is closed, while MenuItem1 closes this
''' form.
''' </summary>
Public Class Form1

    Private Sub MenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem1.Click
        Me.Close()
    End Sub

    Private Sub MenuKMJ700_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuKMJ700.Click
        ' A new instance is made on each click, so every opening starts from the screen's initial
        ' state rather than from what was left the last time.
        Dim form As New KMJ700
        form.ShowDialog()
    End Sub

    Private Sub MenuKMJ701_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuKMJ701.Click
        Dim form As New KMJ701
        form.ShowDialog()
    End Sub

    Private Sub MenuKMJ702_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuKMJ702.Click
        Dim form As New KMJ702
        form.ShowDialog()
    End Sub

    Private Sub MenuKMJ703_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuKMJ703.Click
        Dim form As New KMJ703
        form.ShowDialog()
    End Sub

    Private Sub MenuKMJ704_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuKMJ704.Click
        Dim form As New KMJ704
        form.ShowDialog()
    End Sub

    Private Sub MenuBluetooth_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuBluetooth.Click
        Dim form As New xxbluetooth
        form.ShowDialog()
    End Sub
End Class
