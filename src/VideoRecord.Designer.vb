<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class VideoRecord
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
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TextBox路径 = New System.Windows.Forms.TextBox()
        Me.Button浏览 = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TextBox文件名 = New System.Windows.Forms.TextBox()
        Me.RadioButton主头 = New System.Windows.Forms.RadioButton()
        Me.RadioButton主副头 = New System.Windows.Forms.RadioButton()
        Me.Button开始 = New System.Windows.Forms.Button()
        Me.Button取消 = New System.Windows.Forms.Button()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(15, 20)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(82, 15)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "保存路径："
        '
        'TextBox路径
        '
        Me.TextBox路径.Location = New System.Drawing.Point(100, 16)
        Me.TextBox路径.Name = "TextBox路径"
        Me.TextBox路径.Size = New System.Drawing.Size(250, 25)
        Me.TextBox路径.TabIndex = 1
        '
        'Button浏览
        '
        Me.Button浏览.Location = New System.Drawing.Point(360, 14)
        Me.Button浏览.Name = "Button浏览"
        Me.Button浏览.Size = New System.Drawing.Size(70, 29)
        Me.Button浏览.TabIndex = 2
        Me.Button浏览.Text = "浏览"
        Me.Button浏览.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(15, 57)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(67, 15)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "文件名："
        '
        'TextBox文件名
        '
        Me.TextBox文件名.Location = New System.Drawing.Point(100, 53)
        Me.TextBox文件名.Name = "TextBox文件名"
        Me.TextBox文件名.Size = New System.Drawing.Size(250, 25)
        Me.TextBox文件名.TabIndex = 4
        '
        'RadioButton主头
        '
        Me.RadioButton主头.AutoSize = True
        Me.RadioButton主头.Checked = True
        Me.RadioButton主头.Location = New System.Drawing.Point(100, 92)
        Me.RadioButton主头.Name = "RadioButton主头"
        Me.RadioButton主头.Size = New System.Drawing.Size(88, 19)
        Me.RadioButton主头.TabIndex = 5
        Me.RadioButton主头.TabStop = True
        Me.RadioButton主头.Text = "主头录像"
        Me.RadioButton主头.UseVisualStyleBackColor = True
        '
        'RadioButton主副头
        '
        Me.RadioButton主副头.AutoSize = True
        Me.RadioButton主副头.Location = New System.Drawing.Point(210, 92)
        Me.RadioButton主副头.Name = "RadioButton主副头"
        Me.RadioButton主副头.Size = New System.Drawing.Size(103, 19)
        Me.RadioButton主副头.TabIndex = 6
        Me.RadioButton主副头.Text = "主副头录像"
        Me.RadioButton主副头.UseVisualStyleBackColor = True
        '
        'Button开始
        '
        Me.Button开始.Location = New System.Drawing.Point(240, 126)
        Me.Button开始.Name = "Button开始"
        Me.Button开始.Size = New System.Drawing.Size(90, 31)
        Me.Button开始.TabIndex = 7
        Me.Button开始.Text = "开始录像"
        Me.Button开始.UseVisualStyleBackColor = True
        '
        'Button取消
        '
        Me.Button取消.Location = New System.Drawing.Point(340, 126)
        Me.Button取消.Name = "Button取消"
        Me.Button取消.Size = New System.Drawing.Size(90, 31)
        Me.Button取消.TabIndex = 8
        Me.Button取消.Text = "取消"
        Me.Button取消.UseVisualStyleBackColor = True
        '
        'VideoRecord
        '
        Me.AcceptButton = Me.Button开始
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Button取消
        Me.ClientSize = New System.Drawing.Size(445, 172)
        Me.Controls.Add(Me.Button取消)
        Me.Controls.Add(Me.Button开始)
        Me.Controls.Add(Me.RadioButton主副头)
        Me.Controls.Add(Me.RadioButton主头)
        Me.Controls.Add(Me.TextBox文件名)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Button浏览)
        Me.Controls.Add(Me.TextBox路径)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "VideoRecord"
        Me.ShowIcon = False
        Me.Text = "录像"
        Me.TopMost = True
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TextBox路径 As System.Windows.Forms.TextBox
    Friend WithEvents Button浏览 As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TextBox文件名 As System.Windows.Forms.TextBox
    Friend WithEvents RadioButton主头 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton主副头 As System.Windows.Forms.RadioButton
    Friend WithEvents Button开始 As System.Windows.Forms.Button
    Friend WithEvents Button取消 As System.Windows.Forms.Button
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
End Class
