<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class InputFileName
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
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.Button确定 = New System.Windows.Forms.Button()
        Me.Button取消 = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(112, 15)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "请输入文件名："
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(15, 40)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(300, 25)
        Me.TextBox1.TabIndex = 1
        '
        'Button确定
        '
        Me.Button确定.Location = New System.Drawing.Point(135, 78)
        Me.Button确定.Name = "Button确定"
        Me.Button确定.Size = New System.Drawing.Size(85, 30)
        Me.Button确定.TabIndex = 2
        Me.Button确定.Text = "确定"
        Me.Button确定.UseVisualStyleBackColor = True
        '
        'Button取消
        '
        Me.Button取消.Location = New System.Drawing.Point(230, 78)
        Me.Button取消.Name = "Button取消"
        Me.Button取消.Size = New System.Drawing.Size(85, 30)
        Me.Button取消.TabIndex = 3
        Me.Button取消.Text = "取消"
        Me.Button取消.UseVisualStyleBackColor = True
        '
        'InputFileName
        '
        Me.AcceptButton = Me.Button确定
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Button取消
        Me.ClientSize = New System.Drawing.Size(330, 122)
        Me.Controls.Add(Me.Button取消)
        Me.Controls.Add(Me.Button确定)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "InputFileName"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "文件名"
        Me.TopMost = True
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Button确定 As System.Windows.Forms.Button
    Friend WithEvents Button取消 As System.Windows.Forms.Button
End Class
