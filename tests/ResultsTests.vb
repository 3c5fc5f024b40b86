''' <summary>KMJ703 (check results, correct a count) and KMJ704 (choose lists and upload).</summary>
Public Class ResultsTests
    ''' <summary>
    ''' A newly seeded catalog per test instance, so each test uploads against untouched server
    ''' rows.
    ''' </summary>
    Private ReadOnly catalog As String = Erp.Seeded()

    Public Sub New()
        Device.Fresh()
        Device.Settings(Erp.Host, catalog)
        ' Both lists are downloaded first, and Reset then drops the completion message so each
        ' test sees only its own messages.
        Device.Download("P202612160101", "P202612160201")
        Ui.Reset()
    End Sub

    <Fact>
    Public Sub KMJ703_lists_the_pick_lists_and_corrects_a_count_over_the_lines()
        Ui.Run(Sub()
                   Dim form As New KMJ703
                   form.Show()
                   Assert.Equal(2, CType(form.Grid1.DataSource, DataTable).Rows.Count)
                   Assert.False(form.MenuItem2.Enabled)
                   form.Grid1.CurrentRowIndex = 0
                   ' Tapping the current row opens that list's lines on the second tab and enables
                   ' MenuItem2.
                   Ui.Tap(form.Grid1)
                   Assert.Equal(1, form.TabControl1.SelectedIndex)
                   Assert.True(form.MenuItem2.Enabled)
                   Dim items As DataTable = CType(form.Grid2.DataSource, DataTable)
                   Assert.Equal("I001", items.Rows(0)("J54_05"))
                   Assert.Equal("4710001", form.J54_23.Text)
                   ' A count that is not a number is refused before the list is stamped.
                   form.J54_52.Text = ""
                   Ui.Press(form.J54_52, Keys.Enter)
                   Assert.Equal("", Device.Local("select J53_08 from J53 where J53_01='P202612160101'"))

                   ' A count is spread over the item's lines in J54_50 order, each filled to its
                   ' J54_51: 7 gives 5 to the first line and the remaining 2 to the second.
                   form.J54_52.Text = "7"
                   Ui.Press(form.J54_52, Keys.Enter)
                   Assert.Equal("5,2,0", Device.Counted("J54_01='P202612160101'"))
                   ' MenuItem2 saves like Enter: 10 fills the first line with 5 and puts all the
                   ' rest, 5, on the last line although it ordered 3.
                   form.J54_52.Text = "10"
                   form.MenuItem2.PerformClick()
                   Assert.Equal("5,5,0", Device.Counted("J54_01='P202612160101'"))
                   ' 8 equals 5 plus 3, so each line ends at its ordered count.
                   form.J54_52.Text = "8"
                   Ui.Press(form.J54_52, Keys.Enter)
                   Assert.Equal("5,3,0", Device.Counted("J54_01='P202612160101'"))
                   ' The item counted as ordered is no longer marked, so the other one comes first.
                   items = CType(form.Grid2.DataSource, DataTable)
                   Assert.Equal("I002", items.Rows(0)("J54_05"))
                   Assert.Equal("", items.Rows(1)("state"))
                   form.TabControl1.SelectedIndex = 0
                   Assert.False(form.MenuItem2.Enabled)
                   form.Close()
               End Sub)
        Assert.Equal(New String() {"點貨數量異常!!"}, Ui.Texts())
        ' A saved count stamps the header with Form1.UserID, Amy rather than U0001, and fills
        ' J53_09.
        Assert.Equal("Amy", Device.Local("select J53_08 from J53 where J53_01='P202612160101'"))
        Assert.NotEqual("", Device.Local("select J53_09 from J53 where J53_01='P202612160101'"))
    End Sub

    <Fact>
    Public Sub KMJ703_and_KMJ704_close_when_nothing_is_downloaded()
        ' Only J54 is emptied; J53 keeps its rows, yet both screens report nothing downloaded.
        DataModule.DataChang("delete J54 ", "", "", "")
        Ui.Run(Sub()
                   Global.drabeZo.My.MyProject.Forms.Form1.MenuKMJ703.PerformClick()
                   Global.drabeZo.My.MyProject.Forms.Form1.MenuKMJ704.PerformClick()
               End Sub)
        Assert.Equal(New String() {"尚未下載揀貨單!!", "尚未下載揀貨單!!"}, Ui.Texts())
    End Sub

    <Fact>
    Public Sub KMJ704_moves_lists_across_keeping_them_sorted()
        Ui.Run(Sub()
                   Dim form As New KMJ704
                   form.Show()
                   Assert.Equal(New Object() {"P202612160101 - 大華超市", "P202612160201 - 小明商店"}, form.ListBox1.Items.Cast(Of Object).ToArray())
                   form.btnDel.PerformClick()
                   form.btnAdd.PerformClick()
                   ' Moving index 1 before index 0 shows that ListBox2 keeps its entries sorted,
                   ' not in arrival order.
                   form.ListBox1.SelectedIndex = 1
                   form.btnDel.PerformClick()
                   form.ListBox1.SelectedIndex = 0
                   form.btnDel.PerformClick()
                   Assert.Equal(New Object() {"P202612160101 - 大華超市", "P202612160201 - 小明商店"}, form.ListBox2.Items.Cast(Of Object).ToArray())
                   Assert.Equal(0, form.ListBox1.Items.Count)
                   form.MenuItem2.PerformClick()
                   form.ListBox2.SelectedIndex = 1
                   form.btnAdd.PerformClick()
                   form.ListBox2.SelectedIndex = 0
                   form.btnAdd.PerformClick()
                   Assert.Equal(New Object() {"P202612160101 - 大華超市", "P202612160201 - 小明商店"}, form.ListBox1.Items.Cast(Of Object).ToArray())
                   form.Close()
               End Sub)
        Assert.Equal(New String() {"請選擇要刪除的單號!!", "請選擇要新增的單號!!", "至少選擇一筆揀貨單號!!"}, Ui.Texts())
    End Sub

    ''' <summary>Uploads P202612160101 counted as ordered; True when the screen is usable after.</summary>
    Private Function UploadFirstList() As Boolean
        ' Counts every line of the first list as ordered and stamps its header as KMJ703 would, so
        ' the upload has finished counts to send.
        DataModule.DataChang("update J54 set J54_52=J54_51 where J54_01=@key1 ", "P202612160101", "", "")
        DataModule.DataChang("update J53 set J53_08=@key1,J53_09=getdate() where J53_01=@key2 ", "U0001", "P202612160101", "")
        Dim enabled As Boolean
        Ui.Run(Sub()
                   Dim form As New KMJ704
                   form.Show()
                   ' Moving P202612160201 down leaves only the first list in ListBox1, the one
                   ' that gets uploaded.
                   form.ListBox1.SelectedIndex = 1
                   form.btnDel.PerformClick()
                   form.MenuItem2.PerformClick()
                   ' Read before Close, to show that a failed upload does not leave the form
                   ' disabled.
                   enabled = form.Enabled
                   form.Close()
               End Sub)
        Return enabled
    End Function

    <Fact>
    Public Sub KMJ704_uploads_the_lists_left_in_the_upper_list()
        UploadFirstList()
        Assert.Equal(New String() {"點貨資料上傳完成!!"}, Ui.Texts())
        ' J24_52A is the count times the I09 factor: 5×12=60 and 3×12=36 for I001, and 8×1.5=12
        ' for I002; the status 2 line is left out of the check.
        Assert.Equal("5|60,3|36,8|12", Erp.Scalar(catalog, "select group_concat(J24_52 || '|' || J24_52A, ',') from (select * from J24 where J24_01='P202612160101' and J24_04<>'2' order by J24_50)"))
        ' J23_16 moves from 1 to 2, and J23_08 takes the local J53_08 stamp.
        Assert.Equal("2|U0001", Erp.Scalar(catalog, "select J23_16 || '|' || J23_08 from J23 where J23_01='P202612160101'"))
        Assert.Equal(Today, CDate(Erp.Scalar(catalog, "select J23_09 from J23 where J23_01='P202612160101'")).Date)
        Assert.Equal("1", Erp.Scalar(catalog, "select J23_16 from J23 where J23_01='P202612160201'"))
        ' With J50_04 at N, both local headers survive the upload.
        Assert.Equal("2", Device.Local("select count(*) from J53 where 1=1 "))
    End Sub

    <Fact>
    Public Sub KMJ704_writes_no_stock_quantity_for_a_line_without_a_unit_factor()
        ' Without I002's I09 row, its line gets a J24_52A of 0 while J24_52 still carries 8.
        Erp.Exec(catalog, "delete from I09 where I09_01='I002'")
        UploadFirstList()
        Assert.Equal("5|60,3|36,8|0", Erp.Scalar(catalog, "select group_concat(J24_52 || '|' || J24_52A, ',') from (select * from J24 where J24_01='P202612160101' and J24_04<>'2' order by J24_50)"))
    End Sub

    <Fact>
    Public Sub KMJ704_rolls_back_and_says_so_when_the_server_refuses_the_status()
        ' The trigger makes any change of J23_16 fail on the server.
        Erp.Exec(catalog, "create trigger refuse before update of J23_16 on J23 begin select raise(abort, 'refused'); end")
        Assert.True(UploadFirstList())
        Assert.Equal(New String() {"點貨資料上傳失敗!!"}, Ui.Texts())
        ' All four counts, seeded as 0, are still 0, so no count write outlived the refused status
        ' update.
        Assert.Equal("0,0,0,0", Erp.Scalar(catalog, "select group_concat(J24_52, ',') from J24 where J24_01='P202612160101'"))
    End Sub

    <Fact>
    Public Sub KMJ704_leaves_a_list_the_server_no_longer_waits_for_and_deletes_local_lists_when_set()
        ' Setting J50_04 to Y turns on deleting the local lists after upload.
        DataModule.DataChang("update J50 set J50_04=@key1 where J50_00='1' ", "Y", "", "")
        ' With J23_16 no longer 1, the list is skipped without an error, and its counts and status
        ' are left as they were.
        Erp.Exec(catalog, "update J23 set J23_16='9' where J23_01='P202612160101'")
        UploadFirstList()
        Assert.Equal(New String() {"點貨資料上傳完成!!"}, Ui.Texts())
        Assert.Equal("0,0,0,0", Erp.Scalar(catalog, "select group_concat(J24_52, ',') from J24 where J24_01='P202612160101'"))
        Assert.Equal("9", Erp.Scalar(catalog, "select J23_16 from J23 where J23_01='P202612160101'"))
        ' The local lists are deleted even though nothing was sent, because J50_04 is Y.
        Assert.Equal("0", Device.Local("select count(*) from J53 where 1=1 "))
    End Sub
End Class
