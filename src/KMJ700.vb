''' <summary>
''' Settings form that loads values from table J50 into its controls on open, saves them back from
''' the save menu item, and lets the user view or empty a log text file. On load, it first checks
''' whether the database file is missing and shows msg1 if so. It then calls CreateJ50 before every
''' J50 read, fills each control, and shows the log size in KB. Saving updates the J50 row, reloads
''' the fields it can change, and closes the form. Clearing the log needs a "Y" from the request
''' dialog first.
''' </summary>
Public Class KMJ700
    Dim ds As New DataSet

    Private Sub MenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem1.Click
        Me.Close()
    End Sub
    Private Sub KMJ700_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If System.IO.File.Exists("\program files\drabezo\cmartmb.sdf") = False Then
            msg1.Visible = True
        Else
            msg1.Visible = False
        End If
        CreateJ50()
        Try
            ' Each field comes from its own query with no row filter. A failed read skips all
            ' later reads, and the controls already filled keep their values.
            J50_01.Text = String_ReturnCe("select J50_01 from J50 where 1=1 ")
            J50_02.Text = String_ReturnCe("select J50_02 from J50 where 1=1 ")
            ' CONVERT style 111 gives the date as yyyy/mm/dd text.
            J50_03.Text = String_ReturnCe("select convert(nvarchar,J50_03,111) from J50 where 1=1 ")
            Dim chk1 As String = String_ReturnCe("select J50_04 from J50 where 1=1 ")
            ' Only an exact "Y" ticks the box; empty or any other value leaves it unticked.
            If chk1 = "Y" Then
                J50_04.Checked = True
            Else
                J50_04.Checked = False
            End If
            J50_05.Text = String_ReturnCe("select J50_05 from J50 where 1=1 ")
            Dim chk2 As String = String_ReturnCe("select J50_06 from J50 where 1=1 ")
            If chk2 = "Y" Then
                J50_06.Checked = True
            Else
                J50_06.Checked = False
            End If
        Catch ex As Exception

        End Try
        Dim filename1 As String = "\Program Files\drabeZo\cmartlog.txt"
        If System.IO.File.Exists(filename1) Then
            Dim logFile As New IO.FileInfo(filename1)
            ' CInt rounds half to even: 1536 bytes gives 1.5, shown as "2KB", while 2560 bytes
            ' gives 2.5, shown as "2KB".
            flength.Text = CInt(logFile.Length / 1024).ToString.Trim & "KB"
        Else
            flength.Text = "0KB"
        End If
    End Sub

    Private Sub MenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem2.Click
        ' J50_01, J50_02 and J50_04 are passed as @key1 to @key3. J50_05 is put straight into the
        ' SQL with its quotes doubled, and J50_06 becomes Y or N. Only the row with J50_00='1' is
        ' updated, and J50_03 is never written.
        DataChang("update J50 set J50_01=@key1,J50_02=@key2,J50_04=@key3,J50_05='" & J50_05.Text.Trim.Replace("'", "''") & "',J50_06='" & IIf(J50_06.Checked, "Y", "N") & "' where J50_00='1' ", J50_01.Text.Trim, J50_02.Text.Trim, IIf(J50_04.Checked, "Y", "N"))
        MsgBox("存檔完成!!")
        J50_01.Text = String_ReturnCe("select J50_01 from J50 where 1=1 ")
        J50_02.Text = String_ReturnCe("select J50_02 from J50 where 1=1 ")
        Dim chk1 As String = String_ReturnCe("select J50_04 from J50 where 1=1 ")
        If chk1 = "Y" Then
            J50_04.Checked = True
        Else
            J50_04.Checked = False
        End If
        Dim chk2 As String = String_ReturnCe("select J50_06 from J50 where 1=1 ")
        If chk2 = "Y" Then
            J50_06.Checked = True
        Else
            J50_06.Checked = False
        End If
        Me.Close()
    End Sub

    Private Sub PictureBox1_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PictureBox1.Paint
        DrawLabelOnPictureBox(PictureBox1, e.Graphics)
    End Sub

    Private Sub ClearLog_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ClearLog.Click
        Dim msgform As New request
        msgform.Msg.Text = "確定要清除記錄檔?"
        msgform.ShowDialog()
        If msgform.YN.Text.Trim = "Y" Then
            ' Append False truncates the file, so writing an empty string empties it.
            Dim writer As New System.IO.StreamWriter("\Program Files\drabeZo\cmartlog.txt", False, System.Text.Encoding.Unicode)
            writer.Write("")
            writer.Close()
            writer.Dispose()
            MsgBox("清除記錄檔完成!!")
            Dim filename1 As String = "\Program Files\drabeZo\cmartlog.txt"
            If System.IO.File.Exists(filename1) Then
                Dim logFile As New IO.FileInfo(filename1)
                flength.Text = CInt(logFile.Length / 1024).ToString.Trim & "KB"
            Else
                flength.Text = "0KB"
            End If
        End If
    End Sub

    Private Sub OpenLog_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OpenLog.Click
        Dim frmLog As New cmartlog
        frmLog.ShowDialog()
    End Sub
End Class
