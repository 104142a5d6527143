<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class 身份证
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
        Me.PictureBox照片 = New System.Windows.Forms.PictureBox()
        Me.Label姓名 = New System.Windows.Forms.Label()
        Me.Label性别 = New System.Windows.Forms.Label()
        Me.Label民族 = New System.Windows.Forms.Label()
        Me.Label出生 = New System.Windows.Forms.Label()
        Me.Label住址 = New System.Windows.Forms.Label()
        Me.Label身份号码 = New System.Windows.Forms.Label()
        Me.Label签发机关 = New System.Windows.Forms.Label()
        Me.Label有效期限 = New System.Windows.Forms.Label()
        Me.Label提示 = New System.Windows.Forms.Label()
        Me.Timer读卡 = New System.Windows.Forms.Timer(Me.components)
        CType(Me.PictureBox照片, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PictureBox照片
        '
        Me.PictureBox照片.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBox照片.Location = New System.Drawing.Point(328, 15)
        Me.PictureBox照片.Name = "PictureBox照片"
        Me.PictureBox照片.Size = New System.Drawing.Size(107, 132)
        Me.PictureBox照片.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox照片.TabIndex = 0
        Me.PictureBox照片.TabStop = False
        '
        'Label姓名
        '
        Me.Label姓名.Location = New System.Drawing.Point(15, 15)
        Me.Label姓名.Name = "Label姓名"
        Me.Label姓名.Size = New System.Drawing.Size(300, 20)
        Me.Label姓名.TabIndex = 1
        Me.Label姓名.Text = "姓名："
        '
        'Label性别
        '
        Me.Label性别.Location = New System.Drawing.Point(15, 42)
        Me.Label性别.Name = "Label性别"
        Me.Label性别.Size = New System.Drawing.Size(140, 20)
        Me.Label性别.TabIndex = 2
        Me.Label性别.Text = "性别："
        '
        'Label民族
        '
        Me.Label民族.Location = New System.Drawing.Point(160, 42)
        Me.Label民族.Name = "Label民族"
        Me.Label民族.Size = New System.Drawing.Size(140, 20)
        Me.Label民族.TabIndex = 3
        Me.Label民族.Text = "民族："
        '
        'Label出生
        '
        Me.Label出生.Location = New System.Drawing.Point(15, 69)
        Me.Label出生.Name = "Label出生"
        Me.Label出生.Size = New System.Drawing.Size(300, 20)
        Me.Label出生.TabIndex = 4
        Me.Label出生.Text = "出生："
        '
        'Label住址
        '
        Me.Label住址.Location = New System.Drawing.Point(15, 96)
        Me.Label住址.Name = "Label住址"
        Me.Label住址.Size = New System.Drawing.Size(300, 44)
        Me.Label住址.TabIndex = 5
        Me.Label住址.Text = "住址："
        '
        'Label身份号码
        '
        Me.Label身份号码.Location = New System.Drawing.Point(15, 147)
        Me.Label身份号码.Name = "Label身份号码"
        Me.Label身份号码.Size = New System.Drawing.Size(300, 20)
        Me.Label身份号码.TabIndex = 6
        Me.Label身份号码.Text = "公民身份号码："
        '
        'Label签发机关
        '
        Me.Label签发机关.Location = New System.Drawing.Point(15, 174)
        Me.Label签发机关.Name = "Label签发机关"
        Me.Label签发机关.Size = New System.Drawing.Size(420, 20)
        Me.Label签发机关.TabIndex = 7
        Me.Label签发机关.Text = "签发机关："
        '
        'Label有效期限
        '
        Me.Label有效期限.Location = New System.Drawing.Point(15, 201)
        Me.Label有效期限.Name = "Label有效期限"
        Me.Label有效期限.Size = New System.Drawing.Size(420, 20)
        Me.Label有效期限.TabIndex = 8
        Me.Label有效期限.Text = "有效期限："
        '
        'Label提示
        '
        Me.Label提示.ForeColor = System.Drawing.Color.Blue
        Me.Label提示.Location = New System.Drawing.Point(15, 232)
        Me.Label提示.Name = "Label提示"
        Me.Label提示.Size = New System.Drawing.Size(420, 20)
        Me.Label提示.TabIndex = 9
        Me.Label提示.Text = "请将身份证放在读卡器上"
        '
        'Timer读卡
        '
        Me.Timer读卡.Interval = 1000
        '
        '身份证
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(450, 265)
        Me.Controls.Add(Me.Label提示)
        Me.Controls.Add(Me.Label有效期限)
        Me.Controls.Add(Me.Label签发机关)
        Me.Controls.Add(Me.Label身份号码)
        Me.Controls.Add(Me.Label住址)
        Me.Controls.Add(Me.Label出生)
        Me.Controls.Add(Me.Label民族)
        Me.Controls.Add(Me.Label性别)
        Me.Controls.Add(Me.Label姓名)
        Me.Controls.Add(Me.PictureBox照片)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "身份证"
        Me.ShowIcon = False
        Me.Text = "身份证读取"
        CType(Me.PictureBox照片, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PictureBox照片 As System.Windows.Forms.PictureBox
    Friend WithEvents Label姓名 As System.Windows.Forms.Label
    Friend WithEvents Label性别 As System.Windows.Forms.Label
    Friend WithEvents Label民族 As System.Windows.Forms.Label
    Friend WithEvents Label出生 As System.Windows.Forms.Label
    Friend WithEvents Label住址 As System.Windows.Forms.Label
    Friend WithEvents Label身份号码 As System.Windows.Forms.Label
    Friend WithEvents Label签发机关 As System.Windows.Forms.Label
    Friend WithEvents Label有效期限 As System.Windows.Forms.Label
    Friend WithEvents Label提示 As System.Windows.Forms.Label
    Friend WithEvents Timer读卡 As System.Windows.Forms.Timer
End Class
