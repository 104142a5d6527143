<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class WaterMark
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
        Me.TextBox水印内容 = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ComboBox字体 = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.ComboBox颜色 = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.NumericUpDown大小 = New System.Windows.Forms.NumericUpDown()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.NumericUpDown不透明度 = New System.Windows.Forms.NumericUpDown()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.NumericUpDown偏移X = New System.Windows.Forms.NumericUpDown()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.NumericUpDown偏移Y = New System.Windows.Forms.NumericUpDown()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.NumericUpDown角度 = New System.Windows.Forms.NumericUpDown()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.NumericUpDown行距 = New System.Windows.Forms.NumericUpDown()
        Me.CheckBox全屏水印 = New System.Windows.Forms.CheckBox()
        Me.CheckBox添加时间 = New System.Windows.Forms.CheckBox()
        Me.Button确定 = New System.Windows.Forms.Button()
        Me.Button取消 = New System.Windows.Forms.Button()
        CType(Me.NumericUpDown大小, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown不透明度, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown偏移X, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown偏移Y, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown角度, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown行距, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(15, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(67, 15)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "水印内容："
        '
        'TextBox水印内容
        '
        Me.TextBox水印内容.AcceptsReturn = True
        Me.TextBox水印内容.Location = New System.Drawing.Point(15, 38)
        Me.TextBox水印内容.Multiline = True
        Me.TextBox水印内容.Name = "TextBox水印内容"
        Me.TextBox水印内容.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TextBox水印内容.Size = New System.Drawing.Size(420, 80)
        Me.TextBox水印内容.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(15, 135)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(37, 15)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "字体："
        '
        'ComboBox字体
        '
        Me.ComboBox字体.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox字体.FormattingEnabled = True
        Me.ComboBox字体.Items.AddRange(New Object() {"宋体", "黑体", "幼圆", "楷体", "新宋体"})
        Me.ComboBox字体.Location = New System.Drawing.Point(100, 131)
        Me.ComboBox字体.Name = "ComboBox字体"
        Me.ComboBox字体.Size = New System.Drawing.Size(110, 23)
        Me.ComboBox字体.TabIndex = 3
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(235, 135)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(37, 15)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "颜色："
        '
        'ComboBox颜色
        '
        Me.ComboBox颜色.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox颜色.FormattingEnabled = True
        Me.ComboBox颜色.Items.AddRange(New Object() {"白色", "黑色", "红色", "蓝色", "绿色", "黄色"})
        Me.ComboBox颜色.Location = New System.Drawing.Point(325, 131)
        Me.ComboBox颜色.Name = "ComboBox颜色"
        Me.ComboBox颜色.Size = New System.Drawing.Size(110, 23)
        Me.ComboBox颜色.TabIndex = 5
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(15, 170)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(37, 15)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "大小："
        '
        'NumericUpDown大小
        '
        Me.NumericUpDown大小.Location = New System.Drawing.Point(100, 166)
        Me.NumericUpDown大小.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.NumericUpDown大小.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumericUpDown大小.Name = "NumericUpDown大小"
        Me.NumericUpDown大小.Size = New System.Drawing.Size(110, 25)
        Me.NumericUpDown大小.TabIndex = 7
        Me.NumericUpDown大小.Value = New Decimal(New Integer() {50, 0, 0, 0})
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(235, 170)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(67, 15)
        Me.Label5.TabIndex = 8
        Me.Label5.Text = "不透明度："
        '
        'NumericUpDown不透明度
        '
        Me.NumericUpDown不透明度.Location = New System.Drawing.Point(325, 166)
        Me.NumericUpDown不透明度.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
        Me.NumericUpDown不透明度.Name = "NumericUpDown不透明度"
        Me.NumericUpDown不透明度.Size = New System.Drawing.Size(110, 25)
        Me.NumericUpDown不透明度.TabIndex = 9
        Me.NumericUpDown不透明度.Value = New Decimal(New Integer() {255, 0, 0, 0})
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(15, 205)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(67, 15)
        Me.Label6.TabIndex = 10
        Me.Label6.Text = "水平偏移："
        '
        'NumericUpDown偏移X
        '
        Me.NumericUpDown偏移X.Location = New System.Drawing.Point(100, 201)
        Me.NumericUpDown偏移X.Maximum = New Decimal(New Integer() {100, 0, 0, 0})
        Me.NumericUpDown偏移X.Name = "NumericUpDown偏移X"
        Me.NumericUpDown偏移X.Size = New System.Drawing.Size(110, 25)
        Me.NumericUpDown偏移X.TabIndex = 11
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(235, 205)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(67, 15)
        Me.Label7.TabIndex = 12
        Me.Label7.Text = "垂直偏移："
        '
        'NumericUpDown偏移Y
        '
        Me.NumericUpDown偏移Y.Location = New System.Drawing.Point(325, 201)
        Me.NumericUpDown偏移Y.Maximum = New Decimal(New Integer() {100, 0, 0, 0})
        Me.NumericUpDown偏移Y.Name = "NumericUpDown偏移Y"
        Me.NumericUpDown偏移Y.Size = New System.Drawing.Size(110, 25)
        Me.NumericUpDown偏移Y.TabIndex = 13
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(15, 240)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(37, 15)
        Me.Label8.TabIndex = 14
        Me.Label8.Text = "角度："
        '
        'NumericUpDown角度
        '
        Me.NumericUpDown角度.Location = New System.Drawing.Point(100, 236)
        Me.NumericUpDown角度.Maximum = New Decimal(New Integer() {360, 0, 0, 0})
        Me.NumericUpDown角度.Name = "NumericUpDown角度"
        Me.NumericUpDown角度.Size = New System.Drawing.Size(110, 25)
        Me.NumericUpDown角度.TabIndex = 15
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(235, 240)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(37, 15)
        Me.Label9.TabIndex = 16
        Me.Label9.Text = "行距："
        '
        'NumericUpDown行距
        '
        Me.NumericUpDown行距.Location = New System.Drawing.Point(325, 236)
        Me.NumericUpDown行距.Maximum = New Decimal(New Integer() {100, 0, 0, 0})
        Me.NumericUpDown行距.Name = "NumericUpDown行距"
        Me.NumericUpDown行距.Size = New System.Drawing.Size(110, 25)
        Me.NumericUpDown行距.TabIndex = 17
        '
        'CheckBox全屏水印
        '
        Me.CheckBox全屏水印.AutoSize = True
        Me.CheckBox全屏水印.Location = New System.Drawing.Point(100, 275)
        Me.CheckBox全屏水印.Name = "CheckBox全屏水印"
        Me.CheckBox全屏水印.Size = New System.Drawing.Size(84, 19)
        Me.CheckBox全屏水印.TabIndex = 18
        Me.CheckBox全屏水印.Text = "全屏水印"
        Me.CheckBox全屏水印.UseVisualStyleBackColor = True
        '
        'CheckBox添加时间
        '
        Me.CheckBox添加时间.AutoSize = True
        Me.CheckBox添加时间.Location = New System.Drawing.Point(325, 275)
        Me.CheckBox添加时间.Name = "CheckBox添加时间"
        Me.CheckBox添加时间.Size = New System.Drawing.Size(84, 19)
        Me.CheckBox添加时间.TabIndex = 19
        Me.CheckBox添加时间.Text = "添加时间"
        Me.CheckBox添加时间.UseVisualStyleBackColor = True
        '
        'Button确定
        '
        Me.Button确定.Location = New System.Drawing.Point(255, 310)
        Me.Button确定.Name = "Button确定"
        Me.Button确定.Size = New System.Drawing.Size(85, 31)
        Me.Button确定.TabIndex = 20
        Me.Button确定.Text = "确定"
        Me.Button确定.UseVisualStyleBackColor = True
        '
        'Button取消
        '
        Me.Button取消.Location = New System.Drawing.Point(350, 310)
        Me.Button取消.Name = "Button取消"
        Me.Button取消.Size = New System.Drawing.Size(85, 31)
        Me.Button取消.TabIndex = 21
        Me.Button取消.Text = "取消"
        Me.Button取消.UseVisualStyleBackColor = True
        '
        'WaterMark
        '
        Me.AcceptButton = Me.Button确定
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Button取消
        Me.ClientSize = New System.Drawing.Size(450, 355)
        Me.Controls.Add(Me.Button取消)
        Me.Controls.Add(Me.Button确定)
        Me.Controls.Add(Me.CheckBox添加时间)
        Me.Controls.Add(Me.CheckBox全屏水印)
        Me.Controls.Add(Me.NumericUpDown行距)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.NumericUpDown角度)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.NumericUpDown偏移Y)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.NumericUpDown偏移X)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.NumericUpDown不透明度)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.NumericUpDown大小)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.ComboBox颜色)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.ComboBox字体)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.TextBox水印内容)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "WaterMark"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "水印设置"
        CType(Me.NumericUpDown大小, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown不透明度, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown偏移X, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown偏移Y, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown角度, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown行距, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TextBox水印内容 As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ComboBox字体 As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents ComboBox颜色 As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents NumericUpDown大小 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents NumericUpDown不透明度 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents NumericUpDown偏移X As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents NumericUpDown偏移Y As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents NumericUpDown角度 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents NumericUpDown行距 As System.Windows.Forms.NumericUpDown
    Friend WithEvents CheckBox全屏水印 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox添加时间 As System.Windows.Forms.CheckBox
    Friend WithEvents Button确定 As System.Windows.Forms.Button
    Friend WithEvents Button取消 As System.Windows.Forms.Button
End Class
