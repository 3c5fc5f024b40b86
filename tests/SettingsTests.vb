Imports System.Data.SqlServerCe

''' <summary>The start (Form1), KMJ700's settings, the log and the rules in DataModule they rest on.</summary>
Public Class SettingsTests

    ''' <summary>
    ''' Only Fresh runs here, so these tests start with no database file and no J50 settings.
    ''' </summary>
    Public Sub New()
        Device.Fresh()
    End Sub

    <Fact>
    Public Sub Form1_menu_opens_each_screen_and_exits()
        Ui.Run(Sub()
                   Dim start As Form1 = Global.drabeZo.My.MyProject.Forms.Form1
                   start.Show()
                   ' Each screen opens modally, so Ui records it by type name and closes it.
                   start.MenuKMJ700.PerformClick()
                   start.MenuKMJ701.PerformClick()
                   ' A form is recorded only after its Load has run, so KMJ702's own name follows
                   ' the message and the KMJ701 that its Load produces.
                   start.MenuKMJ702.PerformClick()
                   start.MenuKMJ703.PerformClick()
                   start.MenuKMJ704.PerformClick()
                   start.MenuBluetooth.PerformClick()
                   start.MenuItem1.PerformClick()
                   Assert.True(start.IsDisposed)
               End Sub)
        ' KMJ702 finds nothing downloaded and opens KMJ701; KMJ703 and KMJ704 say so and close.
        Assert.Equal(New String() {"KMJ700", "KMJ701", "尚未下載揀貨單!!", "KMJ701", "KMJ702", "尚未下載揀貨單!!", "尚未下載揀貨單!!", "xxbluetooth"}, Ui.Texts())
    End Sub

    <Fact>
    Public Sub KMJ700_shows_the_first_use_hint_then_saves_and_shows_the_settings()
        Ui.Run(Sub()
                   Dim form As New KMJ700
                   form.Show()
                   ' Nothing has been saved yet, so the first-use hint shows and the date field
                   ' shows today.
                   Assert.True(form.msg1.Visible)
                   Assert.Equal(Now.ToString("yyyy/MM/dd"), form.J50_03.Text)
                   Assert.False(form.J50_04.Checked)
                   form.J50_01.Text = "127.0.0.1"
                   form.J50_02.Text = "erp"
                   form.J50_04.Checked = True
                   ' The apostrophe in J50_05 checks that a quote is stored and read back
                   ' unchanged.
                   form.J50_05.Text = "0016'0996514A"
                   form.J50_06.Checked = True
                   form.MenuItem2.PerformClick()
                   Assert.True(form.IsDisposed)

                   form = New KMJ700
                   form.Show()
                   ' Once saved, the hint is hidden and every field reloads from J50.
                   Assert.False(form.msg1.Visible)
                   Assert.Equal("127.0.0.1", form.J50_01.Text)
                   Assert.Equal("erp", form.J50_02.Text)
                   Assert.True(form.J50_04.Checked)
                   Assert.Equal("0016'0996514A", form.J50_05.Text)
                   Assert.True(form.J50_06.Checked)
                   form.Close()
               End Sub)
        Assert.Equal(New String() {"存檔完成!!"}, Ui.Texts())
        ' Saving updates the one J50 row instead of adding another.
        Assert.Equal("1", Device.Local("select count(*) from J50 where 1=1 "))
    End Sub

    <Fact>
    Public Sub KMJ700_shows_the_log_size_rounded_to_KB_opens_and_clears_the_log()
        ' Debug mode, J50_06 set to Y, is needed for the log lines to be written at all.
        Device.Settings("", "", debug:="Y")
        DataModule.drabeZo_log("***測試作業開始***", 1)
        DataModule.drabeZo_log("步驟一", 0)
        ' Pads the UTF-16 log to 1536 bytes at two bytes per x: a 200-byte log would get 668
        ' characters, which is 1336 bytes.
        File.AppendAllText(Device.Folder & "cmartlog.txt", New String("x"c, (1536 - CInt(New FileInfo(Device.Folder & "cmartlog.txt").Length)) \ 2), Text.Encoding.Unicode)
        Dim shownLog As String = Nothing
        ' The log viewer is a modal form, so OnDialog takes its text and closes it with MenuItem1.
        Ui.OnDialog = Sub(f As Form)
                          shownLog = CType(f, cmartlog).LogText.Text
                          CType(f, cmartlog).MenuItem1.PerformClick()
                      End Sub
        ' These are the answers for the two clear prompts: the first is cancelled and the second
        ' confirmed.
        Ui.Answers.Enqueue(False)
        Ui.Answers.Enqueue(True)
        Ui.Run(Sub()
                   Dim form As New KMJ700
                   form.Show()
                   ' 1536 bytes are 1.5KB, which CInt rounds to 2.
                   Assert.Equal("2KB", form.flength.Text)
                   form.OpenLog.PerformClick()
                   ' The first prompt is declined, so the size is unchanged.
                   form.ClearLog.PerformClick()
                   Assert.Equal("2KB", form.flength.Text)
                   form.ClearLog.PerformClick()
                   Assert.Equal("0KB", form.flength.Text)
                   form.Close()
               End Sub)
        Assert.Contains("***測試作業開始***", shownLog)
        Assert.Contains("步驟一", shownLog)
        Assert.Equal(New String() {"cmartlog", "確定要清除記錄檔?", "確定要清除記錄檔?", "清除記錄檔完成!!"}, Ui.Texts())
        ' The file is emptied, not deleted, since ReadAllText would throw on a missing file.
        Assert.Equal("", File.ReadAllText(Device.Folder & "cmartlog.txt", Text.Encoding.Unicode))
    End Sub

    <Fact>
    Public Sub Log_lines_are_written_only_in_debug_mode()
        Device.Settings("", "", debug:="N")
        DataModule.drabeZo_log("不記錄", 0)
        ' With debug off, not even the file is created.
        Assert.False(File.Exists(Device.Folder & "cmartlog.txt"))
        ' The flag is read again on each log call, so turning it on in J50 takes effect at once.
        DataModule.DataChang("update J50 set J50_06=@key1 where J50_00='1' ", "Y", "", "")
        DataModule.drabeZo_log("記錄", 0)
        Assert.Contains("記錄", File.ReadAllText(Device.Folder & "cmartlog.txt", Text.Encoding.Unicode))
    End Sub

    <Fact>
    Public Sub CreateJ50_makes_file_table_and_row_once_and_leaves_an_existing_J50_alone()
        DataModule.CreateJ50()
        ' On a fresh device, CreateJ50 makes the database file, the table and its one row, with
        ' both flags defaulting to N.
        Assert.True(File.Exists(Device.Folder & "cmartmb.sdf"))
        Assert.Equal("N", Device.Local("select J50_04 from J50 where J50_00='1' "))
        Assert.Equal("N", Device.Local("select J50_06 from J50 where J50_00='1' "))
        DataModule.DataChang("update J50 set J50_01=@key1 where J50_00='1' ", "10.0.0.9", "", "")
        ' A second call keeps the edited row and adds no other.
        DataModule.CreateJ50()
        Assert.Equal("1", Device.Local("select count(*) from J50 where 1=1 "))
        Assert.Equal("10.0.0.9", Device.Local("select J50_01 from J50 where 1=1 "))
    End Sub

    <Fact>
    Public Sub ChkTableExists_is_true_for_a_missing_table_and_false_for_an_existing_one()
        DataModule.CreateJ50()
        Dim cn As New SqlCeConnection("Data Source =\program files\drabezo\cmartmb.sdf; Password =<password>")
        cn.Open()
        Dim cmd As New SqlCeCommand("", cn)
        ' True means the table is missing: CreateJ50 does not create J54, while J50 exists.
        Assert.True(DataModule.ChkTableExists("J54", cmd))
        Assert.False(DataModule.ChkTableExists("J50", cmd))
        cn.Close()
    End Sub
End Class
