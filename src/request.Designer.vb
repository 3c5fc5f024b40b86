<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class request
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Msg = New System.Windows.Forms.Label
        Me.Msg2 = New System.Windows.Forms.Label
        Me.YN = New System.Windows.Forms.TextBox
        Me.Button2 = New System.Windows.Forms.Button
        Me.Button1 = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'Msg
        '
        Me.Msg.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.Msg.Location = New System.Drawing.Point(8, 70)
        Me.Msg.Name = "Msg"
        Me.Msg.Size = New System.Drawing.Size(224, 40)
        Me.Msg.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Msg2
        '
        Me.Msg2.ForeColor = System.Drawing.Color.FromArgb(192, 0, 0)
        Me.Msg2.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular)
        Me.Msg2.Location = New System.Drawing.Point(8, 40)
        Me.Msg2.Name = "Msg2"
        Me.Msg2.Size = New System.Drawing.Size(224, 24)
        Me.Msg2.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'YN
        '
        Me.YN.Location = New System.Drawing.Point(8, 230)
        Me.YN.Name = "YN"
        Me.YN.Size = New System.Drawing.Size(20, 21)
        Me.YN.Visible = False
        '
        'Button2
        '
        Me.Button2.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Regular)
        Me.Button2.Location = New System.Drawing.Point(30, 130)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(80, 30)
        Me.Button2.TabIndex = 0
        Me.Button2.Text = "確定"
        '
        'Button1
        '
        Me.Button1.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Regular)
        Me.Button1.Location = New System.Drawing.Point(130, 130)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(80, 30)
        Me.Button1.TabIndex = 1
        Me.Button1.Text = "取消"
        '
        'request
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(240, 268)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.YN)
        Me.Controls.Add(Me.Msg2)
        Me.Controls.Add(Me.Msg)
        Me.Name = "request"
        Me.Text = "request"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Msg As System.Windows.Forms.Label
    Friend WithEvents Msg2 As System.Windows.Forms.Label
    Friend WithEvents YN As System.Windows.Forms.TextBox
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
End Class
