<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.button4 = New System.Windows.Forms.Button()
        Me.button3 = New System.Windows.Forms.Button()
        Me.button7 = New System.Windows.Forms.Button()
        Me.button2 = New System.Windows.Forms.Button()
        Me.button1 = New System.Windows.Forms.Button()
        Me.button5 = New System.Windows.Forms.Button()
        Me.ContiStart = New System.Windows.Forms.Button()
        Me.ZeroPos = New System.Windows.Forms.Button()
        Me.groupBox4 = New System.Windows.Forms.GroupBox()
        Me.label6 = New System.Windows.Forms.Label()
        Me.label5 = New System.Windows.Forms.Label()
        Me.ZActPos = New System.Windows.Forms.TextBox()
        Me.ZActVel = New System.Windows.Forms.TextBox()
        Me.label4 = New System.Windows.Forms.Label()
        Me.YActPos = New System.Windows.Forms.TextBox()
        Me.YActVel = New System.Windows.Forms.TextBox()
        Me.label3 = New System.Windows.Forms.Label()
        Me.XActPos = New System.Windows.Forms.TextBox()
        Me.XActVel = New System.Windows.Forms.TextBox()
        Me.label2 = New System.Windows.Forms.Label()
        Me.label7 = New System.Windows.Forms.Label()
        Me.textBox1 = New System.Windows.Forms.TextBox()
        Me.label8 = New System.Windows.Forms.Label()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.MaxVel = New System.Windows.Forms.NumericUpDown()
        Me.Button6 = New System.Windows.Forms.Button()
        Me.groupBox4.SuspendLayout()
        CType(Me.MaxVel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'button4
        '
        Me.button4.Location = New System.Drawing.Point(12, 147)
        Me.button4.Name = "button4"
        Me.button4.Size = New System.Drawing.Size(88, 31)
        Me.button4.TabIndex = 122
        Me.button4.Text = "强制输出"
        Me.button4.UseVisualStyleBackColor = True
        '
        'button3
        '
        Me.button3.Location = New System.Drawing.Point(112, 57)
        Me.button3.Name = "button3"
        Me.button3.Size = New System.Drawing.Size(88, 31)
        Me.button3.TabIndex = 121
        Me.button3.Text = "复位锁存器"
        Me.button3.UseVisualStyleBackColor = True
        '
        'button7
        '
        Me.button7.Location = New System.Drawing.Point(112, 12)
        Me.button7.Name = "button7"
        Me.button7.Size = New System.Drawing.Size(88, 31)
        Me.button7.TabIndex = 120
        Me.button7.Text = "配置锁存器"
        Me.button7.UseVisualStyleBackColor = True
        '
        'button2
        '
        Me.button2.Location = New System.Drawing.Point(12, 102)
        Me.button2.Name = "button2"
        Me.button2.Size = New System.Drawing.Size(88, 31)
        Me.button2.TabIndex = 119
        Me.button2.Text = "添加比较点"
        Me.button2.UseVisualStyleBackColor = True
        '
        'button1
        '
        Me.button1.Location = New System.Drawing.Point(12, 57)
        Me.button1.Name = "button1"
        Me.button1.Size = New System.Drawing.Size(88, 31)
        Me.button1.TabIndex = 118
        Me.button1.Text = "配置比较器"
        Me.button1.UseVisualStyleBackColor = True
        '
        'button5
        '
        Me.button5.Location = New System.Drawing.Point(12, 12)
        Me.button5.Name = "button5"
        Me.button5.Size = New System.Drawing.Size(88, 31)
        Me.button5.TabIndex = 117
        Me.button5.Text = "比较器使能"
        Me.button5.UseVisualStyleBackColor = True
        '
        'ContiStart
        '
        Me.ContiStart.Location = New System.Drawing.Point(12, 223)
        Me.ContiStart.Name = "ContiStart"
        Me.ContiStart.Size = New System.Drawing.Size(88, 31)
        Me.ContiStart.TabIndex = 124
        Me.ContiStart.Text = "启动插补"
        Me.ContiStart.UseVisualStyleBackColor = True
        '
        'ZeroPos
        '
        Me.ZeroPos.Location = New System.Drawing.Point(136, 223)
        Me.ZeroPos.Name = "ZeroPos"
        Me.ZeroPos.Size = New System.Drawing.Size(88, 31)
        Me.ZeroPos.TabIndex = 123
        Me.ZeroPos.Text = "位置清零"
        Me.ZeroPos.UseVisualStyleBackColor = True
        '
        'groupBox4
        '
        Me.groupBox4.Controls.Add(Me.label6)
        Me.groupBox4.Controls.Add(Me.label5)
        Me.groupBox4.Controls.Add(Me.ZActPos)
        Me.groupBox4.Controls.Add(Me.ZActVel)
        Me.groupBox4.Controls.Add(Me.label4)
        Me.groupBox4.Controls.Add(Me.YActPos)
        Me.groupBox4.Controls.Add(Me.YActVel)
        Me.groupBox4.Controls.Add(Me.label3)
        Me.groupBox4.Controls.Add(Me.XActPos)
        Me.groupBox4.Controls.Add(Me.XActVel)
        Me.groupBox4.Controls.Add(Me.label2)
        Me.groupBox4.Location = New System.Drawing.Point(251, 12)
        Me.groupBox4.Name = "groupBox4"
        Me.groupBox4.Size = New System.Drawing.Size(226, 123)
        Me.groupBox4.TabIndex = 125
        Me.groupBox4.TabStop = False
        Me.groupBox4.Text = "显示"
        '
        'label6
        '
        Me.label6.AutoSize = True
        Me.label6.Location = New System.Drawing.Point(142, 18)
        Me.label6.Name = "label6"
        Me.label6.Size = New System.Drawing.Size(65, 12)
        Me.label6.TabIndex = 20
        Me.label6.Text = "当前位置："
        '
        'label5
        '
        Me.label5.AutoSize = True
        Me.label5.Location = New System.Drawing.Point(60, 17)
        Me.label5.Name = "label5"
        Me.label5.Size = New System.Drawing.Size(65, 12)
        Me.label5.TabIndex = 19
        Me.label5.Text = "当前速度："
        '
        'ZActPos
        '
        Me.ZActPos.Location = New System.Drawing.Point(142, 92)
        Me.ZActPos.Name = "ZActPos"
        Me.ZActPos.Size = New System.Drawing.Size(72, 21)
        Me.ZActPos.TabIndex = 18
        '
        'ZActVel
        '
        Me.ZActVel.Location = New System.Drawing.Point(60, 92)
        Me.ZActVel.Name = "ZActVel"
        Me.ZActVel.Size = New System.Drawing.Size(76, 21)
        Me.ZActVel.TabIndex = 17
        '
        'label4
        '
        Me.label4.AutoSize = True
        Me.label4.Location = New System.Drawing.Point(21, 95)
        Me.label4.Name = "label4"
        Me.label4.Size = New System.Drawing.Size(35, 12)
        Me.label4.TabIndex = 16
        Me.label4.Text = "Z轴："
        '
        'YActPos
        '
        Me.YActPos.Location = New System.Drawing.Point(142, 65)
        Me.YActPos.Name = "YActPos"
        Me.YActPos.Size = New System.Drawing.Size(72, 21)
        Me.YActPos.TabIndex = 15
        '
        'YActVel
        '
        Me.YActVel.Location = New System.Drawing.Point(60, 65)
        Me.YActVel.Name = "YActVel"
        Me.YActVel.Size = New System.Drawing.Size(76, 21)
        Me.YActVel.TabIndex = 14
        '
        'label3
        '
        Me.label3.AutoSize = True
        Me.label3.Location = New System.Drawing.Point(21, 68)
        Me.label3.Name = "label3"
        Me.label3.Size = New System.Drawing.Size(35, 12)
        Me.label3.TabIndex = 13
        Me.label3.Text = "Y轴："
        '
        'XActPos
        '
        Me.XActPos.Location = New System.Drawing.Point(142, 38)
        Me.XActPos.Name = "XActPos"
        Me.XActPos.Size = New System.Drawing.Size(72, 21)
        Me.XActPos.TabIndex = 12
        '
        'XActVel
        '
        Me.XActVel.Location = New System.Drawing.Point(60, 38)
        Me.XActVel.Name = "XActVel"
        Me.XActVel.Size = New System.Drawing.Size(76, 21)
        Me.XActVel.TabIndex = 11
        '
        'label2
        '
        Me.label2.AutoSize = True
        Me.label2.Location = New System.Drawing.Point(21, 41)
        Me.label2.Name = "label2"
        Me.label2.Size = New System.Drawing.Size(35, 12)
        Me.label2.TabIndex = 8
        Me.label2.Text = "X轴："
        '
        'label7
        '
        Me.label7.AutoSize = True
        Me.label7.Location = New System.Drawing.Point(272, 215)
        Me.label7.Name = "label7"
        Me.label7.Size = New System.Drawing.Size(65, 12)
        Me.label7.TabIndex = 131
        Me.label7.Text = "锁存个数："
        '
        'textBox1
        '
        Me.textBox1.Location = New System.Drawing.Point(349, 212)
        Me.textBox1.Name = "textBox1"
        Me.textBox1.Size = New System.Drawing.Size(55, 21)
        Me.textBox1.TabIndex = 126
        '
        'label8
        '
        Me.label8.AutoSize = True
        Me.label8.Location = New System.Drawing.Point(272, 156)
        Me.label8.Name = "label8"
        Me.label8.Size = New System.Drawing.Size(77, 12)
        Me.label8.TabIndex = 127
        Me.label8.Text = "插补最大速："
        '
        'Timer1
        '
        '
        'MaxVel
        '
        Me.MaxVel.Location = New System.Drawing.Point(349, 154)
        Me.MaxVel.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.MaxVel.Name = "MaxVel"
        Me.MaxVel.Size = New System.Drawing.Size(55, 21)
        Me.MaxVel.TabIndex = 128
        Me.MaxVel.Value = New Decimal(New Integer() {2000, 0, 0, 0})
        '
        'Button6
        '
        Me.Button6.Location = New System.Drawing.Point(12, 273)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(88, 31)
        Me.Button6.TabIndex = 132
        Me.Button6.Text = "停止插补"
        Me.Button6.UseVisualStyleBackColor = True
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(518, 325)
        Me.Controls.Add(Me.Button6)
        Me.Controls.Add(Me.label7)
        Me.Controls.Add(Me.textBox1)
        Me.Controls.Add(Me.MaxVel)
        Me.Controls.Add(Me.label8)
        Me.Controls.Add(Me.groupBox4)
        Me.Controls.Add(Me.ContiStart)
        Me.Controls.Add(Me.ZeroPos)
        Me.Controls.Add(Me.button4)
        Me.Controls.Add(Me.button3)
        Me.Controls.Add(Me.button7)
        Me.Controls.Add(Me.button2)
        Me.Controls.Add(Me.button1)
        Me.Controls.Add(Me.button5)
        Me.Name = "Form1"
        Me.Text = "Form1"
        Me.groupBox4.ResumeLayout(False)
        Me.groupBox4.PerformLayout()
        CType(Me.MaxVel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents button4 As System.Windows.Forms.Button
    Private WithEvents button3 As System.Windows.Forms.Button
    Private WithEvents button7 As System.Windows.Forms.Button
    Private WithEvents button2 As System.Windows.Forms.Button
    Private WithEvents button1 As System.Windows.Forms.Button
    Private WithEvents button5 As System.Windows.Forms.Button
    Private WithEvents ContiStart As System.Windows.Forms.Button
    Private WithEvents ZeroPos As System.Windows.Forms.Button
    Private WithEvents groupBox4 As System.Windows.Forms.GroupBox
    Private WithEvents label6 As System.Windows.Forms.Label
    Private WithEvents label5 As System.Windows.Forms.Label
    Private WithEvents ZActPos As System.Windows.Forms.TextBox
    Private WithEvents ZActVel As System.Windows.Forms.TextBox
    Private WithEvents label4 As System.Windows.Forms.Label
    Private WithEvents YActPos As System.Windows.Forms.TextBox
    Private WithEvents YActVel As System.Windows.Forms.TextBox
    Private WithEvents label3 As System.Windows.Forms.Label
    Private WithEvents XActPos As System.Windows.Forms.TextBox
    Private WithEvents XActVel As System.Windows.Forms.TextBox
    Private WithEvents label2 As System.Windows.Forms.Label
    Private WithEvents label7 As System.Windows.Forms.Label
    Private WithEvents textBox1 As System.Windows.Forms.TextBox
    Private WithEvents label8 As System.Windows.Forms.Label

    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Private WithEvents MaxVel As System.Windows.Forms.NumericUpDown
    Private WithEvents Button6 As System.Windows.Forms.Button

End Class
