Partial Class KMJ701
    Inherits System.Windows.Forms.Form

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    '注意: 以下為 Windows Form 設計工具需要的程式
    '可以使用 Windows Form 設計工具進行修改。
    '請不要使用程式碼編輯器進行修改。
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(KMJ701))
        Me.MainMenu1 = New System.Windows.Forms.MainMenu
        Me.MenuItem2 = New System.Windows.Forms.MenuItem
        Me.MenuItem3 = New System.Windows.Forms.MenuItem
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.CancelS = New System.Windows.Forms.Button
        Me.J23_01 = New System.Windows.Forms.TextBox
        Me.loadstatus = New System.Windows.Forms.Label
        Me.J23_list = New System.Windows.Forms.ListBox
        Me.CancelA = New System.Windows.Forms.Button
        Me.Label3 = New System.Windows.Forms.Label
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.SuspendLayout()
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.Add(Me.MenuItem2)
        Me.MainMenu1.MenuItems.Add(Me.MenuItem3)
        '
        'MenuItem2
        '
        Me.MenuItem2.Text = "開始下載"
        '
        'MenuItem3
        '
        Me.MenuItem3.Text = "點貨作業"
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.Label1.Location = New System.Drawing.Point(2, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(237, 24)
        Me.Label1.Text = "下載揀貨單作業"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.HotTrack
        Me.Label2.Enabled = False
        Me.Label2.Location = New System.Drawing.Point(8, 24)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(224, 2)
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular)
        Me.Label4.Location = New System.Drawing.Point(28, 35)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(68, 20)
        Me.Label4.Text = "揀貨單號"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label6
        '
        Me.Label6.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular)
        Me.Label6.Location = New System.Drawing.Point(55, 66)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(131, 20)
        Me.Label6.Text = "揀貨單號下載清單"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'CancelS
        '
        Me.CancelS.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.CancelS.Location = New System.Drawing.Point(35, 210)
        Me.CancelS.Name = "CancelS"
        Me.CancelS.Size = New System.Drawing.Size(72, 20)
        Me.CancelS.TabIndex = 7
        Me.CancelS.Text = "單筆清除"
        '
        'J23_01
        '
        Me.J23_01.BackColor = System.Drawing.Color.White
        Me.J23_01.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular)
        Me.J23_01.Location = New System.Drawing.Point(93, 33)
        Me.J23_01.Name = "J23_01"
        Me.J23_01.Size = New System.Drawing.Size(112, 23)
        Me.J23_01.TabIndex = 4
        '
        'loadstatus
        '
        Me.loadstatus.Enabled = False
        Me.loadstatus.Location = New System.Drawing.Point(0, 4)
        Me.loadstatus.Name = "loadstatus"
        Me.loadstatus.Size = New System.Drawing.Size(18, 20)
        Me.loadstatus.Text = "0"
        Me.loadstatus.Visible = False
        '
        'J23_list
        '
        Me.J23_list.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular)
        Me.J23_list.Location = New System.Drawing.Point(35, 89)
        Me.J23_list.Name = "J23_list"
        Me.J23_list.Size = New System.Drawing.Size(170, 116)
        Me.J23_list.TabIndex = 12
        '
        'CancelA
        '
        Me.CancelA.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.CancelA.Location = New System.Drawing.Point(133, 210)
        Me.CancelA.Name = "CancelA"
        Me.CancelA.Size = New System.Drawing.Size(72, 20)
        Me.CancelA.TabIndex = 13
        Me.CancelA.Text = "全部清除"
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.HotTrack
        Me.Label3.Enabled = False
        Me.Label3.Location = New System.Drawing.Point(28, 60)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(184, 1)
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(35, 242)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(170, 20)
        Me.ProgressBar1.Value = 1
        Me.ProgressBar1.Visible = False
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
        'KMJ701
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(240, 268)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.CancelA)
        Me.Controls.Add(Me.J23_list)
        Me.Controls.Add(Me.loadstatus)
        Me.Controls.Add(Me.J23_01)
        Me.Controls.Add(Me.CancelS)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.PictureBox1)
        Me.Font = New System.Drawing.Font("Courier New", 9.0!, System.Drawing.FontStyle.Regular)
        Me.Menu = Me.MainMenu1
        Me.Name = "KMJ701"
        Me.Text = "KMJ701"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents CancelS As System.Windows.Forms.Button
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents J23_01 As System.Windows.Forms.TextBox
    Friend WithEvents loadstatus As System.Windows.Forms.Label
    Friend WithEvents J23_list As System.Windows.Forms.ListBox
    Friend WithEvents CancelA As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
End Class
