Partial Class bluetooth
    Inherits System.Windows.Forms.Form

    '表單覆寫 Dispose 以清除元件清單。
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    '注意: 以下為 Windows Form 設計工具所需的程序
    '可以使用 Windows Form 設計工具進行修改。
    '請不要使用程式碼編輯器進行修改。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(bluetooth))
        Me.user_name = New System.Windows.Forms.Label
        Me.address = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtCount = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.txtDelay = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.MainMenu1 = New System.Windows.Forms.MainMenu
        Me.Button1 = New System.Windows.Forms.MenuItem
        Me.Button2 = New System.Windows.Forms.MenuItem
        Me.J53_03 = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.J53_22 = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.J53_23 = New System.Windows.Forms.TextBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.btnBlue = New System.Windows.Forms.Button
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.blueState = New System.Windows.Forms.TextBox
        Me.J53_01A = New System.Windows.Forms.TextBox
        Me.J53_24 = New System.Windows.Forms.TextBox
        Me.Label10 = New System.Windows.Forms.Label
        Me.J53_25 = New System.Windows.Forms.TextBox
        Me.Label11 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'user_name
        '
        Me.user_name.Location = New System.Drawing.Point(3, 0)
        Me.user_name.Name = "user_name"
        Me.user_name.Size = New System.Drawing.Size(100, 20)
        Me.user_name.Visible = False
        '
        'address
        '
        Me.address.BackColor = System.Drawing.Color.Gainsboro
        Me.address.Location = New System.Drawing.Point(104, 189)
        Me.address.Name = "address"
        Me.address.ReadOnly = True
        Me.address.Size = New System.Drawing.Size(94, 21)
        Me.address.TabIndex = 34
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(12, 189)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(97, 20)
        Me.Label1.Text = "印表機MAC位址"
        '
        'txtCount
        '
        Me.txtCount.Location = New System.Drawing.Point(69, 132)
        Me.txtCount.Name = "txtCount"
        Me.txtCount.Size = New System.Drawing.Size(29, 21)
        Me.txtCount.TabIndex = 37
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(12, 133)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(61, 20)
        Me.Label2.Text = "張      數"
        '
        'txtDelay
        '
        Me.txtDelay.Location = New System.Drawing.Point(41, 235)
        Me.txtDelay.Name = "txtDelay"
        Me.txtDelay.Size = New System.Drawing.Size(29, 21)
        Me.txtDelay.TabIndex = 42
        Me.txtDelay.Visible = False
        '
        'Label3
        '
        Me.Label3.Enabled = False
        Me.Label3.Location = New System.Drawing.Point(6, 236)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(47, 20)
        Me.Label3.Text = "間隔"
        Me.Label3.Visible = False
        '
        'PictureBox1
        '
        Me.PictureBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(0, 0)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(240, 268)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.Add(Me.Button1)
        Me.MainMenu1.MenuItems.Add(Me.Button2)
        '
        'Button1
        '
        Me.Button1.Text = "列印"
        '
        'Button2
        '
        Me.Button2.Text = "離開"
        '
        'J53_03
        '
        Me.J53_03.BackColor = System.Drawing.Color.Gainsboro
        Me.J53_03.Location = New System.Drawing.Point(69, 36)
        Me.J53_03.Name = "J53_03"
        Me.J53_03.ReadOnly = True
        Me.J53_03.Size = New System.Drawing.Size(85, 21)
        Me.J53_03.TabIndex = 49
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(12, 37)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(61, 20)
        Me.Label4.Text = "客戶代號"
        '
        'J53_22
        '
        Me.J53_22.BackColor = System.Drawing.Color.Gainsboro
        Me.J53_22.Location = New System.Drawing.Point(69, 60)
        Me.J53_22.Name = "J53_22"
        Me.J53_22.ReadOnly = True
        Me.J53_22.Size = New System.Drawing.Size(160, 21)
        Me.J53_22.TabIndex = 52
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(12, 61)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(61, 20)
        Me.Label5.Text = "客戶名稱"
        '
        'J53_23
        '
        Me.J53_23.BackColor = System.Drawing.Color.Gainsboro
        Me.J53_23.Location = New System.Drawing.Point(200, 108)
        Me.J53_23.Name = "J53_23"
        Me.J53_23.ReadOnly = True
        Me.J53_23.Size = New System.Drawing.Size(29, 21)
        Me.J53_23.TabIndex = 55
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(169, 110)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(37, 20)
        Me.Label6.Text = "路線"
        '
        'btnBlue
        '
        Me.btnBlue.Location = New System.Drawing.Point(140, 162)
        Me.btnBlue.Name = "btnBlue"
        Me.btnBlue.Size = New System.Drawing.Size(58, 21)
        Me.btnBlue.TabIndex = 64
        Me.btnBlue.Text = "btnBlue"
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(12, 164)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(86, 20)
        Me.Label7.Text = "目前藍芽狀態"
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.SystemColors.HotTrack
        Me.Label8.Enabled = False
        Me.Label8.Location = New System.Drawing.Point(9, 24)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(224, 2)
        '
        'Label9
        '
        Me.Label9.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.Label9.Location = New System.Drawing.Point(3, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(237, 24)
        Me.Label9.Text = "客戶標籤列印"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'blueState
        '
        Me.blueState.BackColor = System.Drawing.Color.Gainsboro
        Me.blueState.Location = New System.Drawing.Point(104, 162)
        Me.blueState.Name = "blueState"
        Me.blueState.ReadOnly = True
        Me.blueState.Size = New System.Drawing.Size(30, 21)
        Me.blueState.TabIndex = 77
        '
        'J53_01A
        '
        Me.J53_01A.BackColor = System.Drawing.Color.Gainsboro
        Me.J53_01A.Location = New System.Drawing.Point(173, 36)
        Me.J53_01A.Name = "J53_01A"
        Me.J53_01A.ReadOnly = True
        Me.J53_01A.Size = New System.Drawing.Size(25, 21)
        Me.J53_01A.TabIndex = 89
        Me.J53_01A.Visible = False
        '
        'J53_24
        '
        Me.J53_24.BackColor = System.Drawing.Color.Gainsboro
        Me.J53_24.Location = New System.Drawing.Point(69, 108)
        Me.J53_24.Name = "J53_24"
        Me.J53_24.ReadOnly = True
        Me.J53_24.Size = New System.Drawing.Size(85, 21)
        Me.J53_24.TabIndex = 90
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(12, 110)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(64, 20)
        Me.Label10.Text = "出  貨 倉"
        '
        'J53_25
        '
        Me.J53_25.BackColor = System.Drawing.Color.Gainsboro
        Me.J53_25.Location = New System.Drawing.Point(69, 84)
        Me.J53_25.Name = "J53_25"
        Me.J53_25.ReadOnly = True
        Me.J53_25.Size = New System.Drawing.Size(160, 21)
        Me.J53_25.TabIndex = 104
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(12, 85)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(61, 20)
        Me.Label11.Text = "指送地點"
        '
        'bluetooth
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(240, 268)
        Me.ControlBox = False
        Me.Controls.Add(Me.J53_25)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.J53_24)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.J53_01A)
        Me.Controls.Add(Me.blueState)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.btnBlue)
        Me.Controls.Add(Me.J53_23)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.J53_22)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.J53_03)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.txtDelay)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txtCount)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.address)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.user_name)
        Me.Controls.Add(Me.PictureBox1)
        Me.Menu = Me.MainMenu1
        Me.Name = "bluetooth"
        Me.Text = "bluetooth"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents user_name As System.Windows.Forms.Label
    Friend WithEvents address As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtCount As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtDelay As System.Windows.Forms.TextBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents Button1 As System.Windows.Forms.MenuItem
    Friend WithEvents Button2 As System.Windows.Forms.MenuItem
    Friend WithEvents J53_03 As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents J53_22 As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents J53_23 As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents btnBlue As System.Windows.Forms.Button
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents blueState As System.Windows.Forms.TextBox
    Friend WithEvents J53_01A As System.Windows.Forms.TextBox
    Friend WithEvents J53_24 As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents J53_25 As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
End Class
