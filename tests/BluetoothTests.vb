''' <summary>Label printing (bluetooth, from KMJ702) and the Bluetooth transfer screen (xxbluetooth).</summary>
Public Class BluetoothTests
    ''' <summary>
    ''' Each test gets its own catalog from Erp.Seeded; every server-side assertion below reads it
    ''' through Erp.Scalar, so a test never sees another test's writes.
    ''' </summary>
    Private ReadOnly catalog As String = Erp.Seeded()
    ''' <summary>
    ''' The GUID in "N" format makes the printer folder unique per test instance; a printed label
    ''' lands in a file named after the printer's MAC address inside it, which the printing tests
    ''' read back.
    ''' </summary>
    Private ReadOnly printers As String = Path.Combine(Path.GetTempPath(), "drabezo-printers-" & Guid.NewGuid().ToString("N"))

    ''' <summary>
    ''' The environment variables are set before Device.Fresh and any form runs, so whatever reads
    ''' them finds the test paths; Ui.Reset comes last so that no text recorded during setup reaches
    ''' a test's assertions.
    ''' </summary>
    Public Sub New()
        ' Unlike the printer folder, the radio file has a fixed name, so every test instance
        ' shares it and the constructor resets it.
        Environment.SetEnvironmentVariable("DRABEZO_RADIO", Path.Combine(Path.GetTempPath(), "drabezo-radio-tests"))
        Environment.SetEnvironmentVariable("DRABEZO_PRINTER_DIR", printers)
        Directory.CreateDirectory(printers)
        ' Mode 1 makes the label screen open with its radio state showing "on", as the first
        ' printing test asserts.
        Radio("1")
        Device.Fresh()
        ' The mac setting is the printer address the label screen shows in its address box.
        Device.Settings(Erp.Host, catalog, mac:="001609964A4A")
        ' Both pick lists are downloaded, so the tests can check that only the printed list's
        ' J23_51 changes.
        Device.Download("P202612160101", "P202612160201")
        Ui.Reset()
    End Sub

    ''' <summary>
    ''' Writes the mode with no newline; the radio test trims when it reads the file back.
    ''' </summary>
    Private Shared Sub Radio(ByVal mode As String)
        File.WriteAllText(Environment.GetEnvironmentVariable("DRABEZO_RADIO"), mode)
    End Sub

    ''' <summary>KMJ702's 列印標籤 for a chosen pick list; the label screen is handed to print.</summary>
    Private Shared Sub OnLabelScreen(ByVal print As Action(Of bluetooth), Optional ByVal number As String = "P202612160101")
        ' KMJ702 opens the label screen as a dialog; the hook hands it to print and then closes
        ' it, so the print button's handler returns and the Run body can close KMJ702.
        Ui.OnDialog = Sub(f As Form)
                          print(CType(f, bluetooth))
                          f.Close()
                      End Sub
        ' Enter in J53_01 loads the pick list, and the print button needs that list before it can
        ' fill the label screen.
        Ui.Run(Sub()
                   Dim form As New KMJ702
                   form.Show()
                   form.J53_01.Text = number
                   Ui.Press(form.J53_01, Keys.Enter)
                   form.btnPrint.PerformClick()
                   form.Close()
               End Sub)
    End Sub

    <Fact>
    Public Sub Printing_sends_each_box_label_and_adds_the_boxes_to_the_server()
        ' The label screen is filled from the settings and the chosen list; J53_01A shows the
        ' 13-character number cut to its first 11 characters.
        OnLabelScreen(Sub(label As bluetooth)
                          Assert.Equal("001609964A4A", label.address.Text)
                          Assert.Equal("P2026121601", label.J53_01A.Text)
                          Assert.Equal("on", label.blueState.Text)
                          ' Two boxes with a delay of 0 give two labels numbered 1/2 and 2/2.
                          label.txtCount.Text = "2"
                          label.txtDelay.Text = "0"
                          label.Button1.PerformClick()
                      End Sub)
        ' Only the dialog's name is recorded, so a successful print shows no message box.
        Assert.Equal(New String() {"bluetooth"}, Ui.Texts())
        ' Each label has seven CRLF-ended lines, and the last line carries the box number over the
        ' total; the second label differs only in "2/2".
        Dim label1 As String = String.Join(vbCrLf, "揀貨單號：P2026121601", "C001　", "中壢門市", "02-2345-6789　", "出貨倉：主倉", "點貨人員：Amy", "箱數：1/2") & vbCrLf
        Assert.Equal(label1 & label1.Replace("1/2", "2/2"), File.ReadAllText(Path.Combine(printers, "001609964A4A"), Text.Encoding.Default))
        ' J23_51 on the server takes the box count, 2; the other list reads 3.
        Assert.Equal("2", Erp.Scalar(catalog, "select J23_51 from J23 where J23_01='P202612160101'"))
        Assert.Equal("3", Erp.Scalar(catalog, "select J23_51 from J23 where J23_01='P202612160201'"))
    End Sub

    <Fact>
    Public Sub Printing_adds_the_boxes_of_a_pick_list_with_a_short_number()
        ' A pick list whose number, P9, is shorter than 11 characters, with one line and J23_51
        ' starting at 0.
        Erp.Exec(catalog, "insert into J23 (J23_00,J23_00A,J23_01,J23_01A,J23_02,J23_03,J23_16,J23_18,J23_51) values ('1','A','P9','P9','2026-12-16 10:00:00','C001','1','S01',0);" &
                 "insert into J24 (J24_00,J24_00A,J24_01,J24_02,J24_04,J24_05,J24_07,J24_18,J24_49,J24_50,J24_51,J24_52) values ('1','A','P9','2026-12-16 10:00:00','1','I001','1','S01',1,1,2,0)")
        Device.Download("P9")
        OnLabelScreen(Sub(label As bluetooth)
                          label.txtCount.Text = "1"
                          label.Button1.PerformClick()
                      End Sub, "P9")
        ' The short number is printed whole rather than cut.
        Assert.StartsWith("揀貨單號：P9" & vbCrLf, File.ReadAllText(Path.Combine(printers, "001609964A4A"), Text.Encoding.Default))
        ' One box printed moves J23_51 from 0 to 1.
        Assert.Equal("1", Erp.Scalar(catalog, "select J23_51 from J23 where J23_01='P9'"))
    End Sub

    <Fact>
    Public Sub Printing_refuses_bad_input_a_radio_that_is_off_and_an_unreachable_printer_or_server()
        OnLabelScreen(Sub(label As bluetooth)
                          ' Four refusals in the order of the messages asserted below: empty
                          ' address, an address with colons (格式錯誤), empty count, count of zero.
                          For Each input As String() In {New String() {"", "1"}, New String() {"00:16:09:96:51:4A", "1"}, New String() {"001609964A4A", ""}, New String() {"001609964A4A", "0"}}
                              label.address.Text = input(0)
                              label.txtCount.Text = input(1)
                              label.Button1.PerformClick()
                          Next
                          label.txtCount.Text = "1"
                          ' Only the label's text is set to "off", while the radio file still says
                          ' 1, so the refusal goes by blueState.Text.
                          label.blueState.Text = "off"
                          label.Button1.PerformClick()
                          label.blueState.Text = "on"
                          ' A printer folder that does not exist gives "Bluetooth open fial"; the
                          ' folder is restored straight after, so the next click fails only on the
                          ' server.
                          Environment.SetEnvironmentVariable("DRABEZO_PRINTER_DIR", "/nonexistent")
                          label.Button1.PerformClick()
                          Environment.SetEnvironmentVariable("DRABEZO_PRINTER_DIR", printers)
                          ' Points the server setting in J50_01 at an address where no server
                          ' answers, which gives the connection-failure message.
                          DataModule.DataChang("update J50 set J50_01=@key1 where J50_00='1' ", "127.0.0.1,9", "", "")
                          label.Button1.PerformClick()
                          ' After each refusal and failure the print button is enabled again.
                          Assert.True(label.Button1.Enabled)
                      End Sub)
        Assert.Equal(New String() {"bluetooth", "請輸入MAC Address", "格式錯誤", "請輸入列印張數", "列印張數不可為零", "請先開啟藍芽!!", "Bluetooth open fial", "連線失敗，請確認網路是否連線或主機IP、資料庫設定!!"}, Ui.Texts())
        ' J23_51 stays at 0: none of the failed attempts added boxes.
        Assert.Equal("0", Erp.Scalar(catalog, "select J23_51 from J23 where J23_01='P202612160101'"))
    End Sub

    <Fact>
    Public Sub The_radio_button_turns_the_radio_off_and_on_and_follows_its_state()
        Radio("0")
        Dim label As bluetooth = Nothing
        Ui.Run(Sub()
                   label = New bluetooth
                   label.Show()
                   Assert.Equal("off", label.blueState.Text)
                   label.btnBlue.PerformClick()
               End Sub)
        Ui.WaitFor(Function() label.blueState.Text = "on", "the radio on")
        ' The button writes mode 1 to the radio file.
        Assert.Equal("1", File.ReadAllText(Environment.GetEnvironmentVariable("DRABEZO_RADIO")).Trim)
        ' The button text tracks the state: 關閉 while on, 開啟 while off.
        Assert.Equal("關閉", label.btnBlue.Text)
        Ui.Run(Sub() label.btnBlue.PerformClick())
        Ui.WaitFor(Function() label.blueState.Text = "off", "the radio off")
        Assert.Equal("開啟", label.btnBlue.Text)
        Ui.Run(Sub() label.Close())
    End Sub

    <Fact>
    Public Sub Transfer_carries_the_text_to_the_listening_side_which_listens_again()
        Radio("0")
        Dim form As xxbluetooth = Nothing
        Ui.Run(Sub()
                   form = New xxbluetooth
                   form.Show()
                   ' Sending to the short address "00:16" is refused with exactly one message,
                   ' asserted just below.
                   form.address.Text = "00:16"
                   form.Button2.PerformClick()
                   form.address.Text = "00:16:09:96:51:4A"
                   form.Button1.PerformClick()
               End Sub)
        Assert.Single(Ui.Texts())
        Ui.Reset()
        ' Button1's text turns to 關 once the radio is on.
        Ui.WaitFor(Function() form.Button1.Text = "關", "the radio on")
        ' A second 啟動服務 while the first still waits for a client.
        Ui.Run(Sub() form.ButtonServerListen.PerformClick())
        Ui.Run(Sub() form.ButtonServerListen.PerformClick())
        ' Gives the listening side time to start waiting for a client before the send.
        Threading.Thread.Sleep(500)
        Ui.Run(Sub()
                   form.sendStr.Text = "第一箱 OK"
                   form.Button2.PerformClick()
               End Sub)
        ' The receiving side reports the text with a carriage return appended, and the sending
        ' side reports "Send end!".
        Ui.WaitFor(Function() Ui.Texts().Contains("第一箱 OK" & vbCr) AndAlso Ui.Texts().Contains("Send end!"), "both sides")
        Assert.Equal("Connected", form.labelState.Text)
        ' The two sides' callbacks race, so the listening side's line may come at any place.
        Dim items As Object() = form.info.Items.Cast(Of Object).ToArray()
        Assert.Contains("Get Stream", items)
        ' With "Get Stream" taken out, the sending side's lines must come in this exact order.
        Assert.Equal(New Object() {"Send Start!!", "Connect Successful!!", "Data Sending...", "Data Sended"}, items.Where(Function(item) item <> "Get Stream").ToArray())
        ' Sending again closes the first link, so the service listens again; the new link is
        ' refused, as the service is stopped until then. As on the device, controls may be
        ' touched only from the thread that made them.
        Control.CheckForIllegalCrossThreadCalls = True
        Try
            ' The two texts from the first send are still recorded, so a third text means the new
            ' link was refused.
            Ui.Run(Sub() form.Button2.PerformClick())
            Ui.WaitFor(Function() form.labelState.Text = "Listening..." AndAlso Ui.Texts().Length = 3, "the service listening again")
        Finally
            ' Restored in Finally so that a timed-out wait does not leave the cross-thread check
            ' on for later tests.
            Control.CheckForIllegalCrossThreadCalls = False
        End Try
        Ui.Run(Sub() form.Close())
    End Sub

End Class
