<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class WiseShoot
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

    '注意:  以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Button开始 = New System.Windows.Forms.Button()
        Me.Button暂停 = New System.Windows.Forms.Button()
        Me.Button停止 = New System.Windows.Forms.Button()
        Me.Button关闭 = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.TrackBar1 = New System.Windows.Forms.TrackBar()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.TrackBar灵敏度 = New System.Windows.Forms.TrackBar()
        Me.TrackBar相差度 = New System.Windows.Forms.TrackBar()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        CType(Me.TrackBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TrackBar灵敏度, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TrackBar相差度, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(92, 30)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(75, 15)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "已拍张数:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(183, 30)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(15, 15)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "0"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(240, 30)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(76, 15)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "检测中..."
        Me.Label3.Visible = False
        '
        'Button开始
        '
        Me.Button开始.Location = New System.Drawing.Point(57, 76)
        Me.Button开始.Margin = New System.Windows.Forms.Padding(4)
        Me.Button开始.Name = "Button开始"
        Me.Button开始.Size = New System.Drawing.Size(64, 31)
        Me.Button开始.TabIndex = 3
        Me.Button开始.Text = "开始"
        Me.Button开始.UseVisualStyleBackColor = True
        '
        'Button暂停
        '
        Me.Button暂停.Enabled = False
        Me.Button暂停.Location = New System.Drawing.Point(126, 76)
        Me.Button暂停.Margin = New System.Windows.Forms.Padding(4)
        Me.Button暂停.Name = "Button暂停"
        Me.Button暂停.Size = New System.Drawing.Size(64, 31)
        Me.Button暂停.TabIndex = 3
        Me.Button暂停.Text = "暂停"
        Me.Button暂停.UseVisualStyleBackColor = True
        '
        'Button停止
        '
        Me.Button停止.Enabled = False
        Me.Button停止.Location = New System.Drawing.Point(196, 76)
        Me.Button停止.Margin = New System.Windows.Forms.Padding(4)
        Me.Button停止.Name = "Button停止"
        Me.Button停止.Size = New System.Drawing.Size(64, 31)
        Me.Button停止.TabIndex = 3
        Me.Button停止.Text = "停止"
        Me.Button停止.UseVisualStyleBackColor = True
        '
        'Button关闭
        '
        Me.Button关闭.Location = New System.Drawing.Point(266, 76)
        Me.Button关闭.Margin = New System.Windows.Forms.Padding(4)
        Me.Button关闭.Name = "Button关闭"
        Me.Button关闭.Size = New System.Drawing.Size(64, 31)
        Me.Button关闭.TabIndex = 3
        Me.Button关闭.Text = "关闭"
        Me.Button关闭.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.CheckBox1)
        Me.GroupBox1.Controls.Add(Me.Label9)
        Me.GroupBox1.Controls.Add(Me.TrackBar1)
        Me.GroupBox1.Controls.Add(Me.Label8)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.TrackBar灵敏度)
        Me.GroupBox1.Controls.Add(Me.TrackBar相差度)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Location = New System.Drawing.Point(20, 158)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox1.Size = New System.Drawing.Size(428, 234)
        Me.GroupBox1.TabIndex = 4
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "参数调节"
        Me.GroupBox1.Visible = False
        '
        'CheckBox1
        '
        Me.CheckBox1.AutoSize = True
        Me.CheckBox1.Location = New System.Drawing.Point(319, 36)
        Me.CheckBox1.Margin = New System.Windows.Forms.Padding(4)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(89, 19)
        Me.CheckBox1.TabIndex = 9
        Me.CheckBox1.Text = "自动调节"
        Me.CheckBox1.UseVisualStyleBackColor = True
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(292, 38)
        Me.Label9.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(15, 15)
        Me.Label9.TabIndex = 8
        Me.Label9.Text = "0"
        '
        'TrackBar1
        '
        Me.TrackBar1.Location = New System.Drawing.Point(108, 32)
        Me.TrackBar1.Margin = New System.Windows.Forms.Padding(4)
        Me.TrackBar1.Name = "TrackBar1"
        Me.TrackBar1.Size = New System.Drawing.Size(181, 56)
        Me.TrackBar1.TabIndex = 7
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(25, 38)
        Me.Label8.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(67, 15)
        Me.Label8.TabIndex = 6
        Me.Label8.Text = "亮度调节"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(352, 180)
        Me.Label7.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(23, 15)
        Me.Label7.TabIndex = 5
        Me.Label7.Text = "80"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(352, 119)
        Me.Label6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(23, 15)
        Me.Label6.TabIndex = 4
        Me.Label6.Text = "10"
        '
        'TrackBar灵敏度
        '
        Me.TrackBar灵敏度.Location = New System.Drawing.Point(108, 172)
        Me.TrackBar灵敏度.Margin = New System.Windows.Forms.Padding(4)
        Me.TrackBar灵敏度.Maximum = 90
        Me.TrackBar灵敏度.Minimum = 1
        Me.TrackBar灵敏度.Name = "TrackBar灵敏度"
        Me.TrackBar灵敏度.Size = New System.Drawing.Size(237, 56)
        Me.TrackBar灵敏度.TabIndex = 3
        Me.TrackBar灵敏度.TickFrequency = 0
        Me.TrackBar灵敏度.Value = 80
        '
        'TrackBar相差度
        '
        Me.TrackBar相差度.Location = New System.Drawing.Point(108, 114)
        Me.TrackBar相差度.Margin = New System.Windows.Forms.Padding(4)
        Me.TrackBar相差度.Maximum = 99
        Me.TrackBar相差度.Name = "TrackBar相差度"
        Me.TrackBar相差度.Size = New System.Drawing.Size(237, 56)
        Me.TrackBar相差度.TabIndex = 2
        Me.TrackBar相差度.TickFrequency = 0
        Me.TrackBar相差度.Value = 10
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(25, 176)
        Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(52, 15)
        Me.Label5.TabIndex = 1
        Me.Label5.Text = "灵敏度"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(25, 116)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(52, 15)
        Me.Label4.TabIndex = 0
        Me.Label4.Text = "相差度"
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(339, 76)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(64, 31)
        Me.Button1.TabIndex = 5
        Me.Button1.Text = "更多"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'WiseShoot
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(461, 134)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Button关闭)
        Me.Controls.Add(Me.Button停止)
        Me.Controls.Add(Me.Button暂停)
        Me.Controls.Add(Me.Button开始)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "WiseShoot"
        Me.Text = "智能连拍"
        Me.TopMost = True
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.TrackBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TrackBar灵敏度, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TrackBar相差度, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Button开始 As System.Windows.Forms.Button
    Friend WithEvents Button暂停 As System.Windows.Forms.Button
    Friend WithEvents Button停止 As System.Windows.Forms.Button
    Friend WithEvents Button关闭 As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents TrackBar灵敏度 As System.Windows.Forms.TrackBar
    Friend WithEvents TrackBar相差度 As System.Windows.Forms.TrackBar
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents TrackBar1 As System.Windows.Forms.TrackBar
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Public count As Integer = 0
    Private isStop As Boolean = False
    Friend WithEvents Button1 As System.Windows.Forms.Button
End Class
