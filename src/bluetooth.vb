' Prints shipping labels on a Bluetooth serial printer, then records how many were printed in SQL
' Server. The constructor checks that Print.txt and Uniserver.dll are present, loads the printer
' MAC address from J50, and shows the radio state. bsp_changed keeps that state display current.
' button1_Click, or Enter in txtCount, checks the input and opens the port through ChkConnect. It
' then fills the Print.txt placeholders from the form fields, sends every non-blank line once per
' copy, and adds the copy count to J23. The shared handles hBt and hCom are opened by ChkConnect
' and reset to IntPtr.Zero in the Finally block of button1_Click.
Imports Microsoft.WindowsMobile.Status
Imports System.IO
Imports System.Text
Imports System.Threading
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports System.Data.SqlClient

Partial Public Class bluetooth
    Inherits System.Windows.Forms.Form

#Region " Windows Form 設計工具產生的程式碼 "

    Public Sub New()
        MyBase.New()

        '此為 Windows Form 設計工具所需的呼叫。
        InitializeComponent()

        ' The CodeBase URI is turned into a file path through Uri.LocalPath, so Print.txt and
        ' Uniserver.dll are looked for beside the running assembly.
        StartupPath = System.IO.Path.GetDirectoryName(New Uri([Assembly].GetExecutingAssembly().GetName().CodeBase).LocalPath)
        PrintFile = System.IO.Path.Combine(StartupPath, "Print.txt")
        If Not File.Exists(PrintFile) Then
            MessageBox.Show("Print.txt檔不存在", "BluetoothPrintTest", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
            Application.Exit()
        End If
        If Not File.Exists(System.IO.Path.Combine(StartupPath, "Uniserver.dll")) Then
            MessageBox.Show("Uniserver.dll不存在", "BluetoothPrintTest", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
            Application.Exit()
        End If

        ' The query has no real filter, so the address comes from whatever value String_ReturnCe
        ' returns for J50_05.
        address.Text = DataModule.String_ReturnCe("select J50_05 from J50 where 1=1")

        txtCount.Text = "1"
        txtDelay.Text = "3"

        txtCount.Focus()
        txtCount.SelectAll()

        ' If BthGetMode writes no value, mode stays PowerOff and the form shows the radio as off.
        Dim mode As RadioMode = RadioMode.PowerOff

        BthGetMode(mode)

        If mode = RadioMode.Connectable Then
            btnBlue.Text = "關閉"
            blueState.Text = "on"
        Else
            btnBlue.Text = "開啟"
            blueState.Text = "off"
        End If

    End Sub

#End Region
    ''' <summary>
    ''' Declared WithEvents so that bsp_changed receives its Changed events; their NewValue is
    ''' compared against RadioMode.
    ''' </summary>
    Friend WithEvents bsp As New Microsoft.WindowsMobile.Status.SystemState(CType(146, SystemProperty))
    Dim StartupPath As String = String.Empty
    Dim PrintFile As String = String.Empty

    <DllImport("UniServer.dll", EntryPoint:="uniLoadBTPort")> _
    Public Shared Function uniLoadBTPort(ByVal szMacAddr As String, ByVal dwPortNum As UInt32) As IntPtr
    End Function
    <DllImport("UniServer.dll", EntryPoint:="uniLoadBTPort2")> _
    Public Shared Function uniLoadBTPort2(ByVal szMacAddr As String, ByRef dwPortNum As UInt32) As IntPtr
    End Function
    <DllImport("UniServer.dll", EntryPoint:="uniUnloadBTPort")> _
    Public Shared Function uniUnloadBTPort(ByVal hBTDevice As IntPtr) As UInt32
    End Function

    <DllImport("UniServer.dll", EntryPoint:="uniOpenComport")> _
    Public Shared Function uniOpenComport(ByVal dwComport As UInt32, ByVal dwBaudRate As UInt32) As IntPtr
    End Function
    <DllImport("UniServer.dll", EntryPoint:="uniCloseComport")> _
    Public Shared Function uniCloseComport(ByVal hComport As IntPtr) As UInt32
    End Function
    <DllImport("uniServer.dll", EntryPoint:="uniComSend")> _
    Public Shared Function uniComSend(ByVal hComport As IntPtr, ByVal lpBuffer As Byte(), ByVal dwNumberOfBytesToWrite As UInt32) As UInt32
    End Function


    ''' <summary>
    ''' The shared handles use IntPtr.Zero to mean "not open". ChkConnect opens the ports only while
    ''' hBt is Zero, and PortNo is filled by uniLoadBTPort2 before uniOpenComport uses it.
    ''' </summary>
    Public Shared hBt As IntPtr = IntPtr.Zero
    Public Shared hCom As IntPtr = IntPtr.Zero
    Public Shared PortNo As UInt32 = 0

    Private Sub button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

    Private Sub button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Try
            drabeZo_log("***標籤列印作業開始***", 1)
            ' These controls stay disabled for the whole run; the Finally block enables them
            ' again, even after an early Return from a check below.
            txtCount.Enabled = False
            Button2.Enabled = False
            Me.Button1.Enabled = False

            If address.Text.Trim = String.Empty Then
                MessageBox.Show("請輸入MAC Address", "列印標籤", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
                Return
            End If
            ' Only the length is checked. A bare 12-character address passes, while the colon form
            ' "AA:BB:CC:DD:EE:FF" has 17 characters and is rejected.
            If address.Text.Length <> 12 Then
                MessageBox.Show("格式錯誤", "列印標籤", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
                Return
            End If
            If txtCount.Text.Trim = String.Empty Then
                MessageBox.Show("請輸入列印張數", "列印標籤", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
                Return
            End If
            If Integer.Parse(txtCount.Text) = 0 Then
                MessageBox.Show("列印張數不可為零", "列印標籤", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
                Return
            End If
            ' blueState is kept in step with the radio by the constructor and bsp_changed.
            If blueState.Text = "off" Then
                MsgBox("請先開啟藍芽!!")
                Return
            End If

            ' ChkConnect shows its own message on failure, so this line only needs to stop.
            If Not ChkConnect() Then Return

            Dim szListTitleFormat As String = String.Empty
            ' The template is read with Encoding.Default, and the same encoding turns each line
            ' into bytes before sending.
            Using reader As New StreamReader(PrintFile, Encoding.Default)
                szListTitleFormat = reader.ReadToEnd()
            End Using
            Dim dwErr As UInt32 = 0

            szListTitleFormat = szListTitleFormat.Replace("{J53_01A}", "揀貨單號：" + J53_01A.Text.Trim())
            szListTitleFormat = szListTitleFormat.Replace("{J53_03}", J53_03.Text.Trim() + "　")
            ' The {J53_22} slot prefers J53_25. If J53_25 is "B2" it prints B2, and if J53_25 is
            ' blank it prints J53_22.
            szListTitleFormat = szListTitleFormat.Replace("{J53_22}", CStr(IIf(J53_25.Text.Trim = "", J53_22.Text.Trim, J53_25.Text.Trim)))
            szListTitleFormat = szListTitleFormat.Replace("{J53_23}", J53_23.Text.Trim + "　")
            szListTitleFormat = szListTitleFormat.Replace("{J53_24}", "出貨倉：" + J53_24.Text.Trim)
            szListTitleFormat = szListTitleFormat.Replace("{UserID}", "點貨人員：" + Form1.UserID.Text.Trim)

            Dim list() As String
            For i As Integer = 1 To Integer.Parse(txtCount.Text)
                Application.DoEvents()
                ' The box counter is filled in per copy; copy 3 of 5 becomes "箱數：3/5".
                Dim page As String = szListTitleFormat.Replace("{txtCount}", "箱數：" & i.ToString.Trim & "/" + txtCount.Text.Trim)
                ' CR and LF are separate split characters, so each CRLF leaves an empty entry; the
                ' check below skips it, and each line gets its own vbCrLf again when sent.
                list = page.Split(vbCrLf.ToCharArray())

                For j As Integer = 0 To list.Length - 1
                    If list(j) Is Nothing OrElse list(j).Trim = String.Empty Then
                        Continue For
                    End If

                    Dim sendbuf() As Byte = Encoding.Default.GetBytes(list(j) & vbCrLf)
                    ' A non-zero result from uniComSend is treated as a failed send.
                    dwErr = uniComSend(hCom, sendbuf, CType(sendbuf.Length, UInt32))
                    Thread.Sleep(10)
                    If dwErr <> 0 Then
                        ' Decrementing i cancels the outer loop's next increment, so after
                        ' reconnecting the same copy is sent again. Exit For drops the rest of its
                        ' lines, so the label restarts from its first line.
                        i = i - 1
                        MessageBox.Show("列印出現問題，按下確認後將重新連線!")

                        ' Both handles are closed and set to Zero so that ChkConnect opens the
                        ' ports again. If that fails, the Return skips the J23 update.
                        If hCom <> IntPtr.Zero Then
                            uniCloseComport(hCom)
                            hCom = IntPtr.Zero
                        End If
                        If hBt <> IntPtr.Zero Then
                            uniUnloadBTPort(hBt)
                            hBt = IntPtr.Zero
                        End If
                        Thread.Sleep(300)

                        If Not ChkConnect() Then Return

                        Exit For
                    End If
                Next
                ' The wait comes between copies, not after the last one; 3 copies with a delay of
                ' 3 means two 3-second waits.
                If i <> Integer.Parse(txtCount.Text) Then
                    If txtDelay.Text.Trim <> String.Empty Then
                        Thread.Sleep(Integer.Parse(txtDelay.Text) * 1000)
                    End If
                End If
            Next

            Dim dbcDatabase As String, dbcadress As String
            ' The server and database names come from J50, and the login part of the connection
            ' string comes from the ServerLogin app setting.
            dbcadress = String_ReturnCe("select J50_01 from J50 where 1=1 ")
            dbcDatabase = String_ReturnCe("select J50_02 from J50 where 1=1 ")
            Dim Sconn As New SqlConnection("Data Source=" & dbcadress & ";Initial Catalog=" & dbcDatabase & ";Persist Security Info=True;" & ConfigurationManager.AppSettings("ServerLogin"))

            Sconn.Open()

            Dim shcPrt As SqlCommand = New SqlCommand("", Sconn)
            ' Adds the number of copies printed to J23_51 on the row whose J23_00 is "1" and whose
            ' J23_01A matches the pick number.
            shcPrt.CommandText = "update J23 " + _
                "set J23_51=J23_51+@J23_51 " + _
                "where J23_00=@J23_00 " + _
                "and J23_01A=@J23_01A "
            shcPrt.Parameters.Clear()
            shcPrt.Parameters.Add("@J23_51", SqlDbType.Int).Value = Integer.Parse(txtCount.Text.Trim())
            shcPrt.Parameters.Add("@J23_00", SqlDbType.NVarChar).Value = "1"
            ' At most the first 11 characters of the pick number, as KMJ702 keeps them.
            shcPrt.Parameters.Add("@J23_01A", SqlDbType.NVarChar).Value = Strings.Left(J53_01A.Text.Trim, 11)

            shcPrt.ExecuteNonQuery()
            Sconn.Close()
            Sconn.Dispose()
            drabeZo_log("貨單號 " & J53_01A.Text.Trim & "標籤列印完成", 0)

        Catch ex As SqlException
            ' Only SqlException is caught here; any other exception passes up after the Finally
            ' block runs.
            MessageBox.Show("連線失敗，請確認網路是否連線或主機IP、資料庫設定!!", "列印標籤", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
        Finally
            ' The COM port is closed before the Bluetooth port it runs on is unloaded, and both
            ' handles are set to Zero so the next run starts from nothing.
            If hCom <> IntPtr.Zero Then
                uniCloseComport(hCom)
                hCom = IntPtr.Zero
            End If
            If hBt <> IntPtr.Zero Then
                uniUnloadBTPort(hBt)
                hBt = IntPtr.Zero
            End If
            txtCount.Enabled = True
            Button2.Enabled = True
            Me.Button1.Enabled = True
        End Try

        ' This is not reached after a Return inside the Try, so the end entry is written only when
        ' the run completes or an SqlException is caught.
        drabeZo_log("***標籤列印作業結束***", 2)
    End Sub

    ''' <summary>
    ''' Returns True at once if hBt is already set. Otherwise it tries loading the Bluetooth port up
    ''' to three times, then opening its COM port at 9600 baud up to three times. If the COM port
    ''' fails, the Bluetooth port is unloaded so that the next call retries both. The cursor is
    ''' reset on every return path.
    ''' </summary>
    Private Function ChkConnect() As Boolean
        Cursor.Current = Cursors.WaitCursor

        If hBt = IntPtr.Zero Then
            For i As Integer = 0 To 2
                hBt = uniLoadBTPort2(address.Text, PortNo)
                If hBt <> IntPtr.Zero Then Exit For
            Next
            If hBt = IntPtr.Zero Then
                MessageBox.Show("Bluetooth open fial")
                Cursor.Current = Cursors.Default
                Return False
            End If
            For i As Integer = 0 To 2
                hCom = uniOpenComport(PortNo, 9600)
                If hCom <> IntPtr.Zero Then Exit For
            Next
            If hCom = IntPtr.Zero Then
                uniUnloadBTPort(hBt)
                hBt = IntPtr.Zero
                MessageBox.Show("Bluetooth open fial")
                Cursor.Current = Cursors.Default
                Return False
            End If
        End If

        Cursor.Current = Cursors.Default
        Return True
    End Function

    ''' <summary>
    ''' Blocks any key that is neither a digit nor a control key such as Backspace, by marking the
    ''' event handled.
    ''' </summary>
    Private Sub textBox2_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        e.Handled = Not (Char.IsDigit(e.KeyChar) OrElse Char.IsControl(e.KeyChar))
    End Sub

    ''' <summary>
    ''' The label drawing is left to DrawLabelOnPictureBox and is repainted whenever the picture box
    ''' paints.
    ''' </summary>
    Private Sub PictureBox1_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PictureBox1.Paint
        DrawLabelOnPictureBox(PictureBox1, e.Graphics)
    End Sub


    ''' <summary>
    ''' The button caption chooses the action, but only bsp_changed updates the caption after the
    ''' radio actually changes mode.
    ''' </summary>
    Private Sub btnBlue_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBlue.Click
        If btnBlue.Text = "關閉" Then
            BthSetMode(RadioMode.PowerOff)
        Else
            BthSetMode(RadioMode.Connectable)
        End If
    End Sub

    Private Sub bsp_changed(ByVal sender As Object, ByVal args As ChangeEventArgs) Handles bsp.Changed
        ' Only Connectable shows "on". As in the constructor, Discoverable is displayed as
        ' "off".
        If args.NewValue = RadioMode.Connectable Then
            btnBlue.Text = "關閉"
            blueState.Text = "on"
        Else
            btnBlue.Text = "開啟"
            blueState.Text = "off"
        End If
    End Sub

#Region "BlueToothRadio"
    ''' <summary>
    ''' BthSetMode and BthGetMode pass RadioMode as an integer; their return codes are not checked
    ''' by the callers here.
    ''' </summary>
    <DllImport("BthUtil.dll", SetLastError:=True)> _
    Public Shared Function BthSetMode(ByVal dwMode As RadioMode) As Integer
    End Function

    <DllImport("BthUtil.dll", SetLastError:=True)> _
    Public Shared Function BthGetMode(ByRef dwMode As RadioMode) As Integer
    End Function

    Public Enum RadioMode As Integer
        Connectable = 1
        Discoverable = 2
        PowerOff = 0
    End Enum
#End Region


    ''' <summary>
    ''' Enter starts the same print run as Button1; button1_Click does not use its sender or event
    ''' arguments, so Nothing is passed for both.
    ''' </summary>
    Private Sub txtCount_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtCount.KeyDown
        If e.KeyCode = Keys.Enter Then
            button1_Click(Nothing, Nothing)
        End If
    End Sub

End Class
