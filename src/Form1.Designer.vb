<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.MainMenu1 = New System.Windows.Forms.MainMenu
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.MenuItem2 = New System.Windows.Forms.MenuItem
        Me.MenuKMJ700 = New System.Windows.Forms.MenuItem
        Me.MenuKMJ701 = New System.Windows.Forms.MenuItem
        Me.MenuKMJ702 = New System.Windows.Forms.MenuItem
        Me.MenuKMJ703 = New System.Windows.Forms.MenuItem
        Me.MenuKMJ704 = New System.Windows.Forms.MenuItem
        Me.MenuBluetooth = New System.Windows.Forms.MenuItem
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.UserID = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.UserID2 = New System.Windows.Forms.TextBox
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
        Me.MenuItem2.MenuItems.Add(Me.MenuKMJ700)
        Me.MenuItem2.MenuItems.Add(Me.MenuKMJ701)
        Me.MenuItem2.MenuItems.Add(Me.MenuKMJ702)
        Me.MenuItem2.MenuItems.Add(Me.MenuKMJ703)
        Me.MenuItem2.MenuItems.Add(Me.MenuKMJ704)
        Me.MenuItem2.MenuItems.Add(Me.MenuBluetooth)
        Me.MenuItem2.Text = "功能"
        '
        'MenuKMJ700
        '
        Me.MenuKMJ700.Text = "系統設定"
        '
        'MenuKMJ701
        '
        Me.MenuKMJ701.Text = "下載揀貨單"
        '
        'MenuKMJ702
        '
        Me.MenuKMJ702.Text = "點貨作業"
        '
        'MenuKMJ703
        '
        Me.MenuKMJ703.Text = "點貨條碼檢核結果查詢"
        '
        'MenuKMJ704
        '
        Me.MenuKMJ704.Text = "點貨完成上傳主機作業"
        '
        'MenuBluetooth
        '
        Me.MenuBluetooth.Text = "藍芽傳輸"
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.Label1.Location = New System.Drawing.Point(0, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(240, 24)
        Me.Label1.Text = "點貨作業系統"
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
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Regular)
        Me.Label3.Location = New System.Drawing.Point(12, 60)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(80, 20)
        Me.Label3.Text = "點貨人員"
        '
        'UserID
        '
        Me.UserID.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular)
        Me.UserID.Location = New System.Drawing.Point(97, 57)
        Me.UserID.Name = "UserID"
        Me.UserID.Size = New System.Drawing.Size(135, 26)
        Me.UserID.TabIndex = 0
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Regular)
        Me.Label4.Location = New System.Drawing.Point(12, 92)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(80, 20)
        Me.Label4.Text = "人員代號"
        '
        'UserID2
        '
        Me.UserID2.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular)
        Me.UserID2.Location = New System.Drawing.Point(97, 89)
        Me.UserID2.MaxLength = 8
        Me.UserID2.Name = "UserID2"
        Me.UserID2.Size = New System.Drawing.Size(135, 26)
        Me.UserID2.TabIndex = 1
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(240, 268)
        Me.Controls.Add(Me.UserID2)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.UserID)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Menu = Me.MainMenu1
        Me.Name = "Form1"
        Me.Text = "drabeZo"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuKMJ700 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuKMJ701 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuKMJ702 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuKMJ703 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuKMJ704 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuBluetooth As System.Windows.Forms.MenuItem
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents UserID As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents UserID2 As System.Windows.Forms.TextBox
End Class
