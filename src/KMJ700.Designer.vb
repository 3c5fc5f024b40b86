<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class KMJ700
    Inherits System.Windows.Forms.Form

    'Form 覆寫 Dispose 以清除元件清單。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(KMJ700))
        Me.MainMenu1 = New System.Windows.Forms.MainMenu
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.MenuItem2 = New System.Windows.Forms.MenuItem
        Me.J50_03 = New System.Windows.Forms.TextBox
        Me.J50_01 = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.J50_02 = New System.Windows.Forms.TextBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.msg1 = New System.Windows.Forms.Label
        Me.J50_04 = New System.Windows.Forms.CheckBox
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.J50_05 = New System.Windows.Forms.TextBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.J50_06 = New System.Windows.Forms.CheckBox
        Me.OpenLog = New System.Windows.Forms.Button
        Me.ClearLog = New System.Windows.Forms.Button
        Me.flength = New System.Windows.Forms.TextBox
        Me.Label10 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.Add(Me.MenuItem1)
        Me.MainMenu1.MenuItems.Add(Me.MenuItem2)
        '
        'MenuItem1
        '
        Me.MenuItem1.Text = "離開"
        '
        'MenuItem2
        '
        Me.MenuItem2.Text = "存檔"
        '
        'J50_03
        '
        Me.J50_03.BackColor = System.Drawing.Color.FromArgb(224, 224, 224)
        Me.J50_03.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular)
        Me.J50_03.Location = New System.Drawing.Point(124, 190)
        Me.J50_03.Name = "J50_03"
        Me.J50_03.ReadOnly = True
        Me.J50_03.Size = New System.Drawing.Size(108, 26)
        Me.J50_03.TabIndex = 2
        Me.J50_03.TabStop = False
        '
        'J50_01
        '
        Me.J50_01.BackColor = System.Drawing.Color.White
        Me.J50_01.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular)
        Me.J50_01.Location = New System.Drawing.Point(97, 57)
        Me.J50_01.Name = "J50_01"
        Me.J50_01.Size = New System.Drawing.Size(135, 26)
        Me.J50_01.TabIndex = 0
        '
        'Label5
        '
        Me.Label5.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Regular)
        Me.Label5.Location = New System.Drawing.Point(8, 192)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(126, 19)
        Me.Label5.Text = "帳號最近更新日期"
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Regular)
        Me.Label4.Location = New System.Drawing.Point(12, 60)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(92, 20)
        Me.Label4.Text = "主機 IP"
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.HotTrack
        Me.Label2.Enabled = False
        Me.Label2.Location = New System.Drawing.Point(8, 24)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(224, 2)
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.Label1.Location = New System.Drawing.Point(0, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(240, 24)
        Me.Label1.Text = "系統設定"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label3
        '
        Me.Label3.ForeColor = System.Drawing.Color.FromArgb(192, 0, 0)
        Me.Label3.Location = New System.Drawing.Point(1, 111)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(239, 20)
        Me.Label3.Text = "*欲連線，主機 IP、資料庫，請勿空白!!"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'J50_02
        '
        Me.J50_02.BackColor = System.Drawing.Color.White
        Me.J50_02.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular)
        Me.J50_02.Location = New System.Drawing.Point(97, 84)
        Me.J50_02.Name = "J50_02"
        Me.J50_02.Size = New System.Drawing.Size(135, 26)
        Me.J50_02.TabIndex = 1
        '
        'Label6
        '
        Me.Label6.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Regular)
        Me.Label6.Location = New System.Drawing.Point(11, 87)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(92, 20)
        Me.Label6.Text = "主機資料庫"
        '
        'msg1
        '
        Me.msg1.ForeColor = System.Drawing.Color.FromArgb(192, 0, 0)
        Me.msg1.Location = New System.Drawing.Point(35, 32)
        Me.msg1.Name = "msg1"
        Me.msg1.Size = New System.Drawing.Size(170, 20)
        Me.msg1.Text = "初次使用系統請先設定連線"
        Me.msg1.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'J50_04
        '
        Me.J50_04.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.J50_04.Location = New System.Drawing.Point(19, 136)
        Me.J50_04.Name = "J50_04"
        Me.J50_04.Size = New System.Drawing.Size(23, 20)
        Me.J50_04.TabIndex = 8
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
        'Label7
        '
        Me.Label7.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Regular)
        Me.Label7.Location = New System.Drawing.Point(40, 137)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(195, 20)
        Me.Label7.Text = "上傳後是否自動刪除揀貨單資料"
        '
        'J50_05
        '
        Me.J50_05.BackColor = System.Drawing.Color.White
        Me.J50_05.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular)
        Me.J50_05.Location = New System.Drawing.Point(124, 163)
        Me.J50_05.Name = "J50_05"
        Me.J50_05.Size = New System.Drawing.Size(108, 26)
        Me.J50_05.TabIndex = 18
        '
        'Label8
        '
        Me.Label8.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Regular)
        Me.Label8.Location = New System.Drawing.Point(8, 164)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(126, 20)
        Me.Label8.Text = "印表機MAC位址"
        '
        'Label9
        '
        Me.Label9.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Regular)
        Me.Label9.Location = New System.Drawing.Point(40, 221)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(105, 20)
        Me.Label9.Text = "啟動偵錯模式"
        '
        'J50_06
        '
        Me.J50_06.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.J50_06.Location = New System.Drawing.Point(19, 220)
        Me.J50_06.Name = "J50_06"
        Me.J50_06.Size = New System.Drawing.Size(20, 20)
        Me.J50_06.TabIndex = 30
        '
        'OpenLog
        '
        Me.OpenLog.Location = New System.Drawing.Point(152, 220)
        Me.OpenLog.Name = "OpenLog"
        Me.OpenLog.Size = New System.Drawing.Size(82, 20)
        Me.OpenLog.TabIndex = 32
        Me.OpenLog.Text = "開啟記錄檔"
        '
        'ClearLog
        '
        Me.ClearLog.Location = New System.Drawing.Point(152, 243)
        Me.ClearLog.Name = "ClearLog"
        Me.ClearLog.Size = New System.Drawing.Size(82, 20)
        Me.ClearLog.TabIndex = 33
        Me.ClearLog.Text = "清除記錄檔"
        '
        'flength
        '
        Me.flength.BackColor = System.Drawing.Color.FromArgb(224, 224, 224)
        Me.flength.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular)
        Me.flength.Location = New System.Drawing.Point(92, 242)
        Me.flength.Name = "flength"
        Me.flength.ReadOnly = True
        Me.flength.Size = New System.Drawing.Size(57, 26)
        Me.flength.TabIndex = 34
        Me.flength.TabStop = False
        '
        'Label10
        '
        Me.Label10.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Regular)
        Me.Label10.Location = New System.Drawing.Point(5, 244)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(90, 20)
        Me.Label10.Text = "記錄檔大小"
        '
        'KMJ700
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(240, 268)
        Me.Controls.Add(Me.flength)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.ClearLog)
        Me.Controls.Add(Me.OpenLog)
        Me.Controls.Add(Me.J50_06)
        Me.Controls.Add(Me.J50_05)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.J50_04)
        Me.Controls.Add(Me.msg1)
        Me.Controls.Add(Me.J50_02)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.J50_03)
        Me.Controls.Add(Me.J50_01)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.PictureBox1)
        Me.Menu = Me.MainMenu1
        Me.Name = "KMJ700"
        Me.Text = "KMJ700"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents J50_03 As System.Windows.Forms.TextBox
    Friend WithEvents J50_01 As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents J50_02 As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents msg1 As System.Windows.Forms.Label
    Friend WithEvents J50_04 As System.Windows.Forms.CheckBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents J50_05 As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents J50_06 As System.Windows.Forms.CheckBox
    Friend WithEvents OpenLog As System.Windows.Forms.Button
    Friend WithEvents ClearLog As System.Windows.Forms.Button
    Friend WithEvents flength As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
End Class
