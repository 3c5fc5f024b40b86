<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class xxbluetooth
    Inherits System.Windows.Forms.Form

    'Form 覆寫 Dispose 以清除元件清單。
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    '注意: 以下為 Windows Form 設計工具所需的程序
    '可以使用 Windows Form 設計工具進行修改。
    '請不要使用程式碼編輯器進行修改。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.user_name = New System.Windows.Forms.Label
        Me.Button1 = New System.Windows.Forms.Button
        Me.Button2 = New System.Windows.Forms.Button
        Me.ButtonServerListen = New System.Windows.Forms.Button
        Me.info = New System.Windows.Forms.ListBox
        Me.address = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.labelState = New System.Windows.Forms.Label
        Me.sendStr = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'user_name
        '
        Me.user_name.Location = New System.Drawing.Point(3, 0)
        Me.user_name.Name = "user_name"
        Me.user_name.Size = New System.Drawing.Size(100, 20)
        Me.user_name.Visible = False
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(6, 268)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(72, 20)
        Me.Button1.TabIndex = 10
        Me.Button1.Text = "開"
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(162, 268)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(72, 20)
        Me.Button2.TabIndex = 18
        Me.Button2.Text = "傳檔"
        '
        'ButtonServerListen
        '
        Me.ButtonServerListen.Location = New System.Drawing.Point(84, 268)
        Me.ButtonServerListen.Name = "ButtonServerListen"
        Me.ButtonServerListen.Size = New System.Drawing.Size(72, 20)
        Me.ButtonServerListen.TabIndex = 28
        Me.ButtonServerListen.Text = "啟動服務"
        '
        'info
        '
        Me.info.Location = New System.Drawing.Point(6, 73)
        Me.info.Name = "info"
        Me.info.Size = New System.Drawing.Size(228, 184)
        Me.info.TabIndex = 33
        '
        'address
        '
        Me.address.Location = New System.Drawing.Point(39, 3)
        Me.address.Name = "address"
        Me.address.Size = New System.Drawing.Size(195, 21)
        Me.address.TabIndex = 34
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(6, 6)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(47, 20)
        Me.Label1.Text = "MAC"
        '
        'labelState
        '
        Me.labelState.Location = New System.Drawing.Point(134, 54)
        Me.labelState.Name = "labelState"
        Me.labelState.Size = New System.Drawing.Size(100, 20)
        Me.labelState.Text = "Label2"
        '
        'sendStr
        '
        Me.sendStr.Location = New System.Drawing.Point(38, 30)
        Me.sendStr.Name = "sendStr"
        Me.sendStr.Size = New System.Drawing.Size(195, 21)
        Me.sendStr.TabIndex = 37
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(3, 31)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(47, 20)
        Me.Label2.Text = "Send"
        '
        'bluetooth
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(240, 294)
        Me.ControlBox = False
        Me.Controls.Add(Me.info)
        Me.Controls.Add(Me.sendStr)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.labelState)
        Me.Controls.Add(Me.address)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ButtonServerListen)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.user_name)
        Me.Name = "bluetooth"
        Me.Text = "bluetooth"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents user_name As System.Windows.Forms.Label
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents info As System.Windows.Forms.ListBox
    Friend WithEvents address As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents labelState As System.Windows.Forms.Label
    Friend WithEvents sendStr As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ButtonServerListen As System.Windows.Forms.Button
End Class
