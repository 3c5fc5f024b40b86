''' <summary>KMJ701: pick lists down from the ERP server into J53 and J54.</summary>
Public Class DownloadTests
    ''' <summary>
    ''' Each test gets a new instance, so each starts from a newly seeded catalog with the two
    ''' waiting pick lists.
    ''' </summary>
    Private ReadOnly catalog As String = Erp.Seeded()

    Public Sub New()
        ' Fresh comes first because it deletes the database file and sets Form1.UserID2 to U0001,
        ' the value asserted below; Settings then recreates J50 aimed at this catalog.
        Device.Fresh()
        Device.Settings(Erp.Host, catalog)
    End Sub

    <Fact>
    Public Sub Download_stores_headers_and_lines_and_writes_the_downloader_back()
        Dim status As String = Nothing
        Ui.Run(Sub()
                   Dim form As New KMJ701
                   form.Show()
                   form.J23_01.Text = "P202612160101"
                   Ui.Press(form.J23_01, Keys.Enter)
                   form.J23_01.Text = "P202612160201"
                   Ui.Press(form.J23_01, Keys.Enter)
                   form.MenuItem2.PerformClick()
                   ' Read here, inside the UI action, because the download closes and disposes the
                   ' form.
                   status = form.loadstatus.Text
                   Assert.True(form.IsDisposed)
               End Sub)
        Assert.Equal(New String() {"揀貨單下載完成"}, Ui.Texts())
        Assert.Equal("1", status)
        ' Both headers carry U0001 from Form1.UserID2, and J53_08 stays empty until KMJ703 saves a
        ' count.
        Assert.Equal("2", Device.Local("select count(*) from J53 where J53_10='U0001' and J53_07 is null and J53_08='' and J53_09 is null"))
        ' Names are joined in during download: C001 from V34, S01 from J02 and J23_06 '25A' from
        ' V32.
        Assert.Equal("大華超市", Device.Local("select J53_21 from J53 where J53_01='P202612160101'"))
        Assert.Equal("中壢門市", Device.Local("select J53_25 from J53 where J53_01='P202612160101'"))
        Assert.Equal("一般", Device.Local("select J53_06 from J53 where J53_01='P202612160101'"))
        ' Lines of status 1, 3, 4, 6 and 8 only, each with its header's J23_01A and I04/I09 names.
        Assert.Equal("5", Device.Local("select count(*) from J54 where J54_08='Y'"))
        ' I003 appears only on the status 2 line, so its absence shows that line was skipped.
        Assert.Equal("0", Device.Local("select count(*) from J54 where J54_05='I003'"))
        Assert.Equal("P2026121602", Device.Local("select J54_01A from J54 where J54_01='P202612160201' and J54_50=2"))
        ' The third line of the first list is I002, so its name, short name and barcode come from
        ' I04 and its unit from I09.
        Assert.Equal("柳橙汁|OJ|4710002|瓶", Device.Local("select J54_21 || '|' || J54_22 || '|' || J54_23 || '|' || J54_07A from J54 where J54_01='P202612160101' and J54_50=3"))
        Assert.Equal("2", Erp.Scalar(catalog, "select count(*) from J23 where J23_24='U0001'"))

        ' A second download replaces the local rows.
        Device.Download("P202612160201")
        ' One header and two lines: the earlier list was cleared rather than kept beside the new
        ' one.
        Assert.Equal("1", Device.Local("select count(*) from J53 where 1=1 "))
        Assert.Equal("2", Device.Local("select count(*) from J54 where 1=1 "))
    End Sub

    <Fact>
    Public Sub Keying_refuses_duplicates_and_clears_one_or_all()
        Ui.Run(Sub()
                   Dim form As New KMJ701
                   form.Show()
                   ' Downloading with an empty list shows the first expected message and keeps the
                   ' form open.
                   form.MenuItem2.PerformClick()
                   For Each number As String In New String() {"A", "B", "C", "B"}
                       form.J23_01.Text = number
                       Ui.Press(form.J23_01, Keys.Enter)
                   Next
                   Assert.Equal(3, form.J23_list.Items.Count)
                   form.J23_list.SelectedIndex = 1
                   form.CancelS.PerformClick()
                   Assert.Equal(New Object() {"A", "C"}, form.J23_list.Items.Cast(Of Object).ToArray())
                   form.CancelA.PerformClick()
                   Assert.Equal(0, form.J23_list.Items.Count)
                   form.Close()
               End Sub)
        Assert.Equal(New String() {"至少輸入一筆揀貨單號!!", "該揀貨單號已存在!!"}, Ui.Texts())
    End Sub

    <Fact>
    Public Sub No_matching_header_leaves_the_local_tables_untouched()
        Device.Download("P202612160101")
        Ui.Reset()
        Device.Download("P999999999999")
        Assert.Equal(New String() {"查無符合的揀貨單號!!"}, Ui.Texts())
        ' The earlier list is still stored, so a failed lookup clears nothing.
        Assert.Equal("P202612160101", Device.Local("select J53_01 from J53 where 1=1 "))
    End Sub

    <Fact>
    Public Sub Server_not_reachable_says_so()
        ' The host now names port 9 instead of the test server's 14333, so the connection fails.
        DataModule.DataChang("update J50 set J50_01=@key1 where J50_00='1' ", "127.0.0.1,9", "", "")
        Device.Download("P202612160101")
        Assert.Equal(New String() {"連線失敗，請確認網路是否連線或主機IP、資料庫設定!!"}, Ui.Texts())
    End Sub

    <Fact>
    Public Sub Without_the_database_file_the_form_closes()
        ' Settings in the constructor created the file, and deleting it makes KMJ701 refuse to
        ' open.
        File.Delete(Device.Folder & "cmartmb.sdf")
        Ui.Run(Sub() Global.drabeZo.My.MyProject.Forms.Form1.MenuKMJ701.PerformClick())
        Assert.Equal(New String() {"請先執行資料下載!!"}, Ui.Texts())
    End Sub
End Class
