''' <summary>KMJ702: choosing a pick list, counting by barcode, and the upload.</summary>
Public Class CountingTests
    ''' <summary>
    ''' Each test gets its own seeded catalog, which the upload tests query after uploading.
    ''' </summary>
    Private ReadOnly catalog As String = Erp.Seeded()

    Public Sub New()
        Device.Fresh()
        Device.Settings(Erp.Host, catalog, debug:="Y")
        ' Ui.Reset after the download keeps setup messages out of each test's expected texts.
        Device.Download("P202612160101", "P202612160201")
        Ui.Reset()
    End Sub

    ''' <summary>
    ''' Enter in J53_01 loads the chosen list into the screen.
    ''' </summary>
    Private Shared Sub Choose(ByVal form As KMJ702, ByVal number As String)
        form.J53_01.Text = number
        Ui.Press(form.J53_01, Keys.Enter)
    End Sub

    ''' <summary>
    ''' Enter in the barcode box looks the item up; Enter in the quantity box then commits the count
    ''' without BtnOK.
    ''' </summary>
    Private Shared Sub Count(ByVal form As KMJ702, ByVal barcode As String, ByVal quantity As String)
        form.J54_23.Text = barcode
        Ui.Press(form.J54_23, Keys.Enter)
        form.J54_52.Text = quantity
        Ui.Press(form.J54_52, Keys.Enter)
    End Sub

    <Fact>
    Public Sub Counting_spreads_the_count_over_the_lines_and_marks_the_grid()
        Ui.Run(Sub()
                   Dim form As New KMJ702
                   form.Show()
                   Choose(form, "P202612160101")
                   ' The 13-character number is shown cut to 11 characters, and the box is locked
                   ' once a list is chosen.
                   Assert.Equal("P2026121601", form.J53_01.Text)
                   Assert.True(form.J53_01.ReadOnly)
                   Assert.Equal("大華超市", form.J53_21.Text)
                   Assert.Equal("P202612160101 - 大華超市", form.ListBox1.Items(0))
                   Assert.Equal("01", form.ListBox2.Items(0))
                   Dim grid As DataTable = CType(form.Grid1.DataSource, DataTable)
                   Assert.Equal(2, grid.Rows.Count)

                   form.J54_23.Text = "4710001"
                   Ui.Press(form.J54_23, Keys.Enter)
                   Assert.Equal("I001", form.J54_05.Text)
                   Assert.Equal("蘋果汁", form.J54_21.Text)
                   ' J54_51 shows the ordered quantity summed over the item's two lines: 5 + 3 =
                   ' 8.0.
                   Assert.Equal("8.0", form.J54_51.Text)
                   Assert.Equal("一般", form.J53_06.Text)
                   ' Unchecking J54_08 leaves the grid column empty and stores "N" in every local
                   ' line of the item.
                   form.J54_08.Checked = False
                   form.J54_52.Text = "10"
                   ' A count of 10 against 8 ordered marks the grid row with "*" and gives the
                   ' warning asserted after the form closes.
                   form.BtnOK.PerformClick()
                   Dim row As DataRow = grid.Rows(form.Grid1.CurrentRowIndex)
                   Assert.Equal("I001", row("J54_05"))
                   Assert.Equal("10.0", row("J54_52").ToString)
                   Assert.Equal("*", row("state"))
                   Assert.Equal("", row("J54_08"))
                   ' After a commit the item fields are cleared for the next barcode.
                   Assert.Equal("", form.J54_05.Text)
                   form.Close()
               End Sub)
        Assert.Equal(New String() {"注意：點貨數已更新，[點貨數]與[訂貨數]不同!! "}, Ui.Texts())
        ' J54_51 of 5 and 3: the last line takes the excess.
        Assert.Equal("5,5", Device.Counted("J54_01='P202612160101' and J54_05='I001'"))
        Assert.Equal("N", Device.Local("select min(J54_08) from J54 where J54_05='I001' and J54_01='P202612160101'"))
        Assert.Equal("U0001", Device.Local("select J53_08 from J53 where J53_01='P202612160101'"))
        ' Style 111 formats J53_09 as yyyy/MM/dd, so the commit stamps today's date on the list.
        Assert.Equal(Now.ToString("yyyy/MM/dd"), Device.Local("select convert(nvarchar,J53_09,111) from J53 where J53_01='P202612160101'"))
    End Sub

    <Fact>
    Public Sub A_second_count_is_added_or_replaces_as_answered()
        ' The answers are used in order by the two "add to the existing count?" questions: the
        ' first replaces and the second adds.
        Ui.Answers.Enqueue(False)
        Ui.Answers.Enqueue(True)
        Ui.Run(Sub()
                   Dim form As New KMJ702
                   form.Show()
                   Choose(form, "P202612160101")
                   Count(form, "4710001", "3")
                   Assert.Equal("3,0", Device.Counted("J54_01='P202612160101' and J54_05='I001'"))
                   ' Answered False, 4 replaces the 3 and sits on the first line.
                   Count(form, "4710001", "4")
                   Assert.Equal("4,0", Device.Counted("J54_01='P202612160101' and J54_05='I001'"))
                   ' Answered True, 4 + 4 = 8, spread as 5 and 3; with 8 equal to the ordered
                   ' total, the row mark clears and the plain "updated" message appears.
                   Count(form, "4710001", "4")
                   Assert.Equal("5,3", Device.Counted("J54_01='P202612160101' and J54_05='I001'"))
                   Assert.Equal("", CType(form.Grid1.DataSource, DataTable).Rows(form.Grid1.CurrentRowIndex)("state"))
                   form.Close()
               End Sub)
        Assert.Equal(New String() {"注意：點貨數已更新，[點貨數]與[訂貨數]不同!! ",
                                   "該品項已有點貨數量，數量是否累加?", "注意：點貨數已更新，[點貨數]與[訂貨數]不同!! ",
                                   "該品項已有點貨數量，數量是否累加?", "點貨數已更新!!"}, Ui.Texts())
    End Sub

    <Fact>
    Public Sub Counts_below_the_safety_count_or_out_of_range_are_refused()
        Ui.Run(Sub()
                   Dim form As New KMJ702
                   form.Show()
                   Choose(form, "P202612160101")
                   ' 5 is below the safety count; -1, 100000000 and "abc" are each refused as
                   ' abnormal, and none of them is stored.
                   Count(form, "4710002", "5")
                   Count(form, "4710002", "-1")
                   Count(form, "4710002", "100000000")
                   Count(form, "4710002", "abc")
                   Assert.Equal("0", Device.Counted("J54_01='P202612160101' and J54_05='I002'"))
                   ' 6 is accepted but differs from the ordered quantity, so the warning follows.
                   Count(form, "4710002", "6")
                   form.Close()
               End Sub)
        Assert.Equal(New String() {"未達RF安全點貨量，請重新輸入!", "點貨數量異常!!", "點貨數量異常!!", "點貨數量異常!!", "注意：點貨數已更新，[點貨數]與[訂貨數]不同!! "}, Ui.Texts())
        Assert.Equal("6", Device.Counted("J54_01='P202612160101' and J54_05='I002'"))
    End Sub

    <Fact>
    Public Sub Unknown_numbers_and_barcodes_are_told_and_the_screen_is_cleared_or_switched()
        Ui.Run(Sub()
                   Dim form As New KMJ702
                   form.Show()
                   ' An unknown number clears the box and leaves no list chosen.
                   Choose(form, "P000000000000")
                   Assert.Equal("", form.J53_01.Text)
                   Choose(form, "P202612160101")
                   form.J54_23.Text = "9999999"
                   ' An unknown barcode leaves the item fields empty.
                   Ui.Press(form.J54_23, Keys.Enter)
                   Assert.Equal("", form.J54_05.Text)

                   ' A tap on a grid row loads that item.
                   form.Grid1.CurrentRowIndex = 1
                   Assert.Equal("I002", form.J54_05.Text)
                   Assert.Equal("柳橙汁", form.J54_21.Text)
                   ' BtnChg drops the chosen list: the number box is empty and editable again, and
                   ' ListBox1 is emptied.
                   form.BtnChg.PerformClick()
                   Assert.Equal("", form.J53_01.Text)
                   Assert.False(form.J53_01.ReadOnly)
                   Assert.Equal(0, form.ListBox1.Items.Count)
                   ' BtnDL opens KMJ701, which shows up as the last recorded text.
                   form.BtnDL.PerformClick()
                   form.Close()
               End Sub)
        Assert.Equal(New String() {"查無該揀貨單號!!", "查無該條碼!!", "KMJ701"}, Ui.Texts())
    End Sub

    <Fact>
    Public Sub Without_downloaded_lines_it_opens_the_download()
        ' With every local J54 line deleted, the menu gives the message, opens KMJ701, and opens
        ' KMJ702 after it.
        DataModule.DataChang("delete J54 ", "", "", "")
        Ui.Run(Sub() Global.drabeZo.My.MyProject.Forms.Form1.MenuKMJ702.PerformClick())
        Assert.Equal(New String() {"尚未下載揀貨單!!", "KMJ701", "KMJ702"}, Ui.Texts())
    End Sub

    ''' <summary>
    ''' Takes barcode and quantity pairs; with no arguments the loop does not run and the upload
    ''' goes ahead with no counts.
    ''' </summary>
    Private Sub Upload(ByVal ParamArray counts() As String)
        Ui.Run(Sub()
                   Dim form As New KMJ702
                   form.Show()
                   Choose(form, "P202612160101")
                   For i As Integer = 0 To counts.Length - 1 Step 2
                       Count(form, counts(i), counts(i + 1))
                   Next
                   ' The reset keeps the counting messages out of the texts, so callers see only
                   ' the upload's own messages; the queued True confirms the upload question.
                   Ui.Reset()
                   Ui.Answers.Enqueue(True)
                   form.BtnUL.PerformClick()
                   form.Close()
               End Sub)
    End Sub

    <Fact>
    Public Sub Upload_writes_counts_and_status_to_the_server_and_deletes_local_lists_when_set()
        ' J50_04 set to "Y" makes the upload delete the local lists afterwards, as the last two
        ' assertions check.
        DataModule.DataChang("update J50 set J50_04=@key1 where J50_00='1' ", "Y", "", "")
        Upload("4710001", "8", "4710002", "6")
        Assert.Equal(New String() {"尚有[訂單數]與[點貨數]不同資料!!是否確定要上傳點貨資料?", "點貨資料上傳完成!!", "KMJ701"}, Ui.Texts())
        ' The two I001 lines carry 5 and 3, the I002 line carries 6, and each line's J24_08
        ' becomes "Y".
        Assert.Equal("5|60|Y,3|36|Y,6|9|Y", Erp.Scalar(catalog, "select group_concat(J24_52 || '|' || J24_52A || '|' || J24_08, ',') from (select * from J24 where J24_01='P202612160101' and J24_04<>'2' order by J24_50)"))
        ' The uploaded list's J23_16 moves to 2.
        Assert.Equal("2|U0001|U0001", Erp.Scalar(catalog, "select J23_16 || '|' || J23_08 || '|' || J23_24 from J23 where J23_01='P202612160101'"))
        Assert.Equal(Today, CDate(Erp.Scalar(catalog, "select J23_09 from J23 where J23_01='P202612160101'")).Date)
        ' The second downloaded list is uploaded in the same run, even though nothing in it was
        ' counted.
        Assert.Equal("2", Erp.Scalar(catalog, "select J23_16 from J23 where J23_01='P202612160201'"))
        Assert.Equal("0", Device.Local("select count(*) from J53 where 1=1 "))
        Assert.Equal("0", Device.Local("select count(*) from J54 where 1=1 "))
    End Sub

    <Fact>
    Public Sub Upload_skips_a_list_whose_status_changed_and_keeps_local_lists()
        ' A list whose server status is no longer the one downloaded is skipped by the upload.
        Erp.Exec(catalog, "update J23 set J23_16='3' where J23_01='P202612160201'")
        ' I002 has no unit factor: its stock quantity is 0, not the factor of the line before it.
        Erp.Exec(catalog, "delete from I09 where I09_01='I002'")
        Upload("4710001", "8", "4710002", "6")
        ' With I09 rows gone for I002, that line's J24_52A is 0 while the I001 lines keep 60 and
        ' 36.
        Assert.Equal("60,36,0", Erp.Scalar(catalog, "select group_concat(J24_52A, ',') from (select * from J24 where J24_01='P202612160101' and J24_04<>'2' order by J24_50)"))
        ' The skip is written only to the log; the user still sees the success message.
        Assert.Equal("點貨資料上傳完成!!", Ui.Texts()(1))
        Assert.Equal("3", Erp.Scalar(catalog, "select J23_16 from J23 where J23_01='P202612160201'"))
        ' The skipped list's counts on the server stay at 0.
        Assert.Equal("0,0", Erp.Scalar(catalog, "select group_concat(J24_52, ',') from J24 where J24_01='P202612160201'"))
        Assert.Equal("2", Erp.Scalar(catalog, "select J23_16 from J23 where J23_01='P202612160101'"))
        Assert.Contains("揀貨單P202612160201狀態已變更，上傳失敗!!", File.ReadAllText(Device.Folder & "cmartlog.txt", Text.Encoding.Unicode))
        ' Without the J50_04 setting of the previous test, both local lists remain after the
        ' upload.
        Assert.Equal("2", Device.Local("select count(*) from J53 where 1=1 "))
    End Sub

    <Fact>
    Public Sub Upload_says_so_when_the_server_is_not_reachable()
        ' An unreachable server makes the upload stop after the confirmation, with the list's
        ' J23_16 still 1.
        DataModule.DataChang("update J50 set J50_01=@key1 where J50_00='1' ", "127.0.0.1,9", "", "")
        Upload()
        Assert.Equal(New String() {"尚有[訂單數]與[點貨數]不同資料!!是否確定要上傳點貨資料?", "連線失敗，請確認網路是否連線或主機IP、資料庫設定!!"}, Ui.Texts())
        Assert.Equal("1", Erp.Scalar(catalog, "select J23_16 from J23 where J23_01='P202612160101'"))
    End Sub
End Class
