<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class KMJ702
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    '注意: 以下為 Windows Form 設計工具所需的程序
    '可以使用 Windows Form 設計工具進行修改。
    '請不要使用程式碼編輯器進行修改。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(KMJ702))
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.J53_01 = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.J53_21 = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Grid1 = New System.Windows.Forms.DataGrid
        Me.J54_23 = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.J53_06 = New System.Windows.Forms.TextBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.J54_21 = New System.Windows.Forms.TextBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.J54_51 = New System.Windows.Forms.TextBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.J54_52 = New System.Windows.Forms.TextBox
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.Label11 = New System.Windows.Forms.Label
        Me.J54_08 = New System.Windows.Forms.CheckBox
        Me.MainMenu1 = New System.Windows.Forms.MainMenu
        Me.BtnMenu = New System.Windows.Forms.MenuItem
        Me.BtnDL = New System.Windows.Forms.MenuItem
        Me.btnPrint = New System.Windows.Forms.MenuItem
        Me.BtnUL = New System.Windows.Forms.MenuItem
        Me.BtnChg = New System.Windows.Forms.MenuItem
        Me.BtnExit = New System.Windows.Forms.MenuItem
        Me.BtnOK = New System.Windows.Forms.MenuItem
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar
        Me.ListBox1 = New System.Windows.Forms.ListBox
        Me.ListBox2 = New System.Windows.Forms.ListBox
        Me.Label12 = New System.Windows.Forms.Label
        Me.RowIndex = New System.Windows.Forms.Label
        Me.J53_03 = New System.Windows.Forms.TextBox
        Me.J53_23 = New System.Windows.Forms.TextBox
        Me.J53_22 = New System.Windows.Forms.TextBox
        Me.J53_24 = New System.Windows.Forms.TextBox
        Me.J54_05 = New System.Windows.Forms.TextBox
        Me.J53_25 = New System.Windows.Forms.TextBox
        Me.J54_07A = New System.Windows.Forms.TextBox
        Me.J54_07 = New System.Windows.Forms.TextBox
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.Label1.Location = New System.Drawing.Point(0, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(240, 24)
        Me.Label1.Text = "點貨條碼檢核作業"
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
        'J53_01
        '
        Me.J53_01.BackColor = System.Drawing.Color.White
        Me.J53_01.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular)
        Me.J53_01.Location = New System.Drawing.Point(60, 29)
        Me.J53_01.Name = "J53_01"
        Me.J53_01.Size = New System.Drawing.Size(103, 23)
        Me.J53_01.TabIndex = 6
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular)
        Me.Label4.Location = New System.Drawing.Point(-4, 31)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(68, 20)
        Me.Label4.Text = "揀貨單號"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'J53_21
        '
        Me.J53_21.BackColor = System.Drawing.Color.Gainsboro
        Me.J53_21.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular)
        Me.J53_21.Location = New System.Drawing.Point(60, 53)
        Me.J53_21.Name = "J53_21"
        Me.J53_21.ReadOnly = True
        Me.J53_21.Size = New System.Drawing.Size(103, 23)
        Me.J53_21.TabIndex = 9
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular)
        Me.Label3.Location = New System.Drawing.Point(-4, 55)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(68, 20)
        Me.Label3.Text = "客戶名稱"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Grid1
        '
        Me.Grid1.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Grid1.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular)
        Me.Grid1.Location = New System.Drawing.Point(0, 156)
        Me.Grid1.Name = "Grid1"
        Me.Grid1.RowHeadersVisible = False
        Me.Grid1.Size = New System.Drawing.Size(240, 112)
        Me.Grid1.TabIndex = 11
        '
        'J54_23
        '
        Me.J54_23.BackColor = System.Drawing.Color.White
        Me.J54_23.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular)
        Me.J54_23.Location = New System.Drawing.Point(34, 108)
        Me.J54_23.Name = "J54_23"
        Me.J54_23.Size = New System.Drawing.Size(107, 23)
        Me.J54_23.TabIndex = 17
        '
        'Label5
        '
        Me.Label5.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular)
        Me.Label5.Location = New System.Drawing.Point(-5, 110)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(45, 20)
        Me.Label5.Text = "條碼"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'J53_06
        '
        Me.J53_06.BackColor = System.Drawing.Color.Gainsboro
        Me.J53_06.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular)
        Me.J53_06.Location = New System.Drawing.Point(34, 132)
        Me.J53_06.Name = "J53_06"
        Me.J53_06.ReadOnly = True
        Me.J53_06.Size = New System.Drawing.Size(52, 23)
        Me.J53_06.TabIndex = 20
        '
        'Label6
        '
        Me.Label6.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular)
        Me.Label6.Location = New System.Drawing.Point(-5, 134)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(45, 20)
        Me.Label6.Text = "揀貨"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'J54_21
        '
        Me.J54_21.BackColor = System.Drawing.Color.Gainsboro
        Me.J54_21.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular)
        Me.J54_21.Location = New System.Drawing.Point(34, 84)
        Me.J54_21.Name = "J54_21"
        Me.J54_21.ReadOnly = True
        Me.J54_21.Size = New System.Drawing.Size(176, 23)
        Me.J54_21.TabIndex = 26
        '
        'Label8
        '
        Me.Label8.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular)
        Me.Label8.Location = New System.Drawing.Point(-5, 85)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(45, 20)
        Me.Label8.Text = "品名"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'J54_51
        '
        Me.J54_51.BackColor = System.Drawing.Color.Gainsboro
        Me.J54_51.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular)
        Me.J54_51.Location = New System.Drawing.Point(187, 108)
        Me.J54_51.Name = "J54_51"
        Me.J54_51.ReadOnly = True
        Me.J54_51.Size = New System.Drawing.Size(47, 23)
        Me.J54_51.TabIndex = 29
        '
        'Label9
        '
        Me.Label9.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular)
        Me.Label9.Location = New System.Drawing.Point(144, 110)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(45, 20)
        Me.Label9.Text = "訂單數"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'J54_52
        '
        Me.J54_52.BackColor = System.Drawing.Color.White
        Me.J54_52.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular)
        Me.J54_52.Location = New System.Drawing.Point(187, 132)
        Me.J54_52.Name = "J54_52"
        Me.J54_52.Size = New System.Drawing.Size(47, 23)
        Me.J54_52.TabIndex = 32
        '
        'Label10
        '
        Me.Label10.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular)
        Me.Label10.Location = New System.Drawing.Point(144, 134)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(46, 20)
        Me.Label10.Text = "點貨數"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.SystemColors.HotTrack
        Me.Label7.Enabled = False
        Me.Label7.Location = New System.Drawing.Point(6, 78)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(227, 1)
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
        'Label11
        '
        Me.Label11.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular)
        Me.Label11.Location = New System.Drawing.Point(87, 134)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(38, 20)
        Me.Label11.Text = "裝箱"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'J54_08
        '
        Me.J54_08.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular)
        Me.J54_08.Location = New System.Drawing.Point(123, 133)
        Me.J54_08.Name = "J54_08"
        Me.J54_08.Size = New System.Drawing.Size(16, 19)
        Me.J54_08.TabIndex = 58
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.Add(Me.BtnMenu)
        Me.MainMenu1.MenuItems.Add(Me.BtnOK)
        '
        'BtnMenu
        '
        Me.BtnMenu.MenuItems.Add(Me.BtnDL)
        Me.BtnMenu.MenuItems.Add(Me.btnPrint)
        Me.BtnMenu.MenuItems.Add(Me.BtnUL)
        Me.BtnMenu.MenuItems.Add(Me.BtnChg)
        Me.BtnMenu.MenuItems.Add(Me.BtnExit)
        Me.BtnMenu.Text = "功能表"
        '
        'BtnDL
        '
        Me.BtnDL.Text = "下載揀貨單"
        '
        'btnPrint
        '
        Me.btnPrint.Text = "列印標籤"
        '
        'BtnUL
        '
        Me.BtnUL.Text = "上傳點貨單"
        '
        'BtnChg
        '
        Me.BtnChg.Text = "換單點貨"
        '
        'BtnExit
        '
        Me.BtnExit.Text = "離開"
        '
        'BtnOK
        '
        Me.BtnOK.Text = "確定"
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(34, 194)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(170, 20)
        Me.ProgressBar1.Value = 1
        Me.ProgressBar1.Visible = False
        '
        'ListBox1
        '
        Me.ListBox1.Location = New System.Drawing.Point(3, 29)
        Me.ListBox1.Name = "ListBox1"
        Me.ListBox1.Size = New System.Drawing.Size(28, 44)
        Me.ListBox1.TabIndex = 73
        Me.ListBox1.Visible = False
        '
        'ListBox2
        '
        Me.ListBox2.BackColor = System.Drawing.Color.Gainsboro
        Me.ListBox2.Location = New System.Drawing.Point(201, 30)
        Me.ListBox2.Name = "ListBox2"
        Me.ListBox2.Size = New System.Drawing.Size(31, 44)
        Me.ListBox2.TabIndex = 87
        Me.ListBox2.TabStop = False
        '
        'Label12
        '
        Me.Label12.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular)
        Me.Label12.Location = New System.Drawing.Point(161, 30)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(45, 20)
        Me.Label12.Text = "頁次"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'RowIndex
        '
        Me.RowIndex.Enabled = False
        Me.RowIndex.Location = New System.Drawing.Point(226, 0)
        Me.RowIndex.Name = "RowIndex"
        Me.RowIndex.Size = New System.Drawing.Size(16, 20)
        Me.RowIndex.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.RowIndex.Visible = False
        '
        'J53_03
        '
        Me.J53_03.BackColor = System.Drawing.Color.Gainsboro
        Me.J53_03.Location = New System.Drawing.Point(164, 53)
        Me.J53_03.Name = "J53_03"
        Me.J53_03.ReadOnly = True
        Me.J53_03.Size = New System.Drawing.Size(7, 21)
        Me.J53_03.TabIndex = 102
        Me.J53_03.Visible = False
        '
        'J53_23
        '
        Me.J53_23.BackColor = System.Drawing.Color.Gainsboro
        Me.J53_23.Location = New System.Drawing.Point(181, 53)
        Me.J53_23.Name = "J53_23"
        Me.J53_23.ReadOnly = True
        Me.J53_23.Size = New System.Drawing.Size(7, 21)
        Me.J53_23.TabIndex = 103
        Me.J53_23.Visible = False
        '
        'J53_22
        '
        Me.J53_22.BackColor = System.Drawing.Color.Gainsboro
        Me.J53_22.Location = New System.Drawing.Point(172, 53)
        Me.J53_22.Name = "J53_22"
        Me.J53_22.ReadOnly = True
        Me.J53_22.Size = New System.Drawing.Size(8, 21)
        Me.J53_22.TabIndex = 119
        Me.J53_22.Visible = False
        '
        'J53_24
        '
        Me.J53_24.BackColor = System.Drawing.Color.Gainsboro
        Me.J53_24.Location = New System.Drawing.Point(189, 53)
        Me.J53_24.Name = "J53_24"
        Me.J53_24.ReadOnly = True
        Me.J53_24.Size = New System.Drawing.Size(7, 21)
        Me.J53_24.TabIndex = 135
        Me.J53_24.Visible = False
        '
        'J54_05
        '
        Me.J54_05.BackColor = System.Drawing.Color.Gainsboro
        Me.J54_05.Location = New System.Drawing.Point(142, 109)
        Me.J54_05.Name = "J54_05"
        Me.J54_05.ReadOnly = True
        Me.J54_05.Size = New System.Drawing.Size(7, 21)
        Me.J54_05.TabIndex = 151
        Me.J54_05.Visible = False
        '
        'J53_25
        '
        Me.J53_25.BackColor = System.Drawing.Color.Gainsboro
        Me.J53_25.Location = New System.Drawing.Point(197, 53)
        Me.J53_25.Name = "J53_25"
        Me.J53_25.ReadOnly = True
        Me.J53_25.Size = New System.Drawing.Size(7, 21)
        Me.J53_25.TabIndex = 167
        Me.J53_25.Visible = False
        '
        'J54_07A
        '
        Me.J54_07A.BackColor = System.Drawing.Color.Gainsboro
        Me.J54_07A.Location = New System.Drawing.Point(213, 84)
        Me.J54_07A.Name = "J54_07A"
        Me.J54_07A.ReadOnly = True
        Me.J54_07A.Size = New System.Drawing.Size(21, 21)
        Me.J54_07A.TabIndex = 183
        '
        'J54_07
        '
        Me.J54_07.BackColor = System.Drawing.Color.Gainsboro
        Me.J54_07.Location = New System.Drawing.Point(230, 84)
        Me.J54_07.Name = "J54_07"
        Me.J54_07.ReadOnly = True
        Me.J54_07.Size = New System.Drawing.Size(7, 21)
        Me.J54_07.TabIndex = 184
        Me.J54_07.Visible = False
        '
        'KMJ702
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(240, 268)
        Me.Controls.Add(Me.J54_07)
        Me.Controls.Add(Me.J54_07A)
        Me.Controls.Add(Me.J53_25)
        Me.Controls.Add(Me.J53_01)
        Me.Controls.Add(Me.J54_08)
        Me.Controls.Add(Me.J54_05)
        Me.Controls.Add(Me.J53_24)
        Me.Controls.Add(Me.J53_22)
        Me.Controls.Add(Me.J53_23)
        Me.Controls.Add(Me.J53_03)
        Me.Controls.Add(Me.RowIndex)
        Me.Controls.Add(Me.ListBox2)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.J54_52)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.J54_51)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.J54_21)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.J53_06)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.J54_23)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Grid1)
        Me.Controls.Add(Me.J53_21)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.ListBox1)
        Me.KeyPreview = True
        Me.Menu = Me.MainMenu1
        Me.Name = "KMJ702"
        Me.Text = "KMJ702"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents J53_01 As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents J53_21 As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents J54_23 As System.Windows.Forms.TextBox
    Friend WithEvents J53_06 As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents J54_21 As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents J54_51 As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents J54_52 As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents Grid1 As System.Windows.Forms.DataGrid
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents J54_08 As System.Windows.Forms.CheckBox
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents BtnMenu As System.Windows.Forms.MenuItem
    Friend WithEvents BtnOK As System.Windows.Forms.MenuItem
    Friend WithEvents BtnDL As System.Windows.Forms.MenuItem
    Friend WithEvents BtnUL As System.Windows.Forms.MenuItem
    Friend WithEvents BtnExit As System.Windows.Forms.MenuItem
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents ListBox1 As System.Windows.Forms.ListBox
    Friend WithEvents ListBox2 As System.Windows.Forms.ListBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents RowIndex As System.Windows.Forms.Label
    Friend WithEvents btnPrint As System.Windows.Forms.MenuItem
    Friend WithEvents J53_03 As System.Windows.Forms.TextBox
    Friend WithEvents J53_23 As System.Windows.Forms.TextBox
    Friend WithEvents J53_22 As System.Windows.Forms.TextBox
    Friend WithEvents J53_24 As System.Windows.Forms.TextBox
    Friend WithEvents J54_05 As System.Windows.Forms.TextBox
    Friend WithEvents J53_25 As System.Windows.Forms.TextBox
    Friend WithEvents J54_07A As System.Windows.Forms.TextBox
    Friend WithEvents J54_07 As System.Windows.Forms.TextBox
    Friend WithEvents BtnChg As System.Windows.Forms.MenuItem
End Class
