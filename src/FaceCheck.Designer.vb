<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FaceCheck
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
        Me.PictureBoxFace = New System.Windows.Forms.PictureBox()
        Me.labelname = New System.Windows.Forms.Label()
        Me.Labelid = New System.Windows.Forms.Label()
        Me.PictureBoxIc = New System.Windows.Forms.PictureBox()
        Me.Label信息 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Button结果 = New System.Windows.Forms.Button()
        Me.Label性别 = New System.Windows.Forms.Label()
        Me.Label生日 = New System.Windows.Forms.Label()
        Me.Label签发 = New System.Windows.Forms.Label()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.LabelRz = New System.Windows.Forms.Label()
        Me.LabelFinger = New System.Windows.Forms.Label()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.Button2 = New System.Windows.Forms.Button()
        CType(Me.PictureBoxFace, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBoxIc, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PictureBoxFace
        '
        Me.PictureBoxFace.Location = New System.Drawing.Point(344, 35)
        Me.PictureBoxFace.Name = "PictureBoxFace"
        Me.PictureBoxFace.Size = New System.Drawing.Size(160, 160)
        Me.PictureBoxFace.TabIndex = 0
        Me.PictureBoxFace.TabStop = False
        '
        'labelname
        '
        Me.labelname.AutoSize = True
        Me.labelname.Font = New System.Drawing.Font("宋体", 13.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.labelname.Location = New System.Drawing.Point(247, 237)
        Me.labelname.Name = "labelname"
        Me.labelname.Size = New System.Drawing.Size(0, 24)
        Me.labelname.TabIndex = 2
        '
        'Labelid
        '
        Me.Labelid.AutoSize = True
        Me.Labelid.Font = New System.Drawing.Font("楷体", 13.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Labelid.Location = New System.Drawing.Point(277, 302)
        Me.Labelid.Name = "Labelid"
        Me.Labelid.Size = New System.Drawing.Size(0, 24)
        Me.Labelid.TabIndex = 3
        '
        'PictureBoxIc
        '
        Me.PictureBoxIc.Image = My.Resources.Resources.male1
        Me.PictureBoxIc.Location = New System.Drawing.Point(90, 35)
        Me.PictureBoxIc.Name = "PictureBoxIc"
        Me.PictureBoxIc.Size = New System.Drawing.Size(160, 160)
        Me.PictureBoxIc.TabIndex = 4
        Me.PictureBoxIc.TabStop = False
        '
        'Label信息
        '
        Me.Label信息.AutoSize = True
        Me.Label信息.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label信息.ForeColor = System.Drawing.Color.Red
        Me.Label信息.Location = New System.Drawing.Point(40, 455)
        Me.Label信息.Name = "Label信息"
        Me.Label信息.Size = New System.Drawing.Size(0, 20)
        Me.Label信息.TabIndex = 5
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("宋体", 13.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label1.Location = New System.Drawing.Point(138, 237)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(73, 24)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "姓名:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("宋体", 13.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label2.Location = New System.Drawing.Point(31, 302)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(198, 24)
        Me.Label2.TabIndex = 7
        Me.Label2.Text = "公民身份证号码:"
        '
        'Button结果
        '
        Me.Button结果.Location = New System.Drawing.Point(359, 228)
        Me.Button结果.Name = "Button结果"
        Me.Button结果.Size = New System.Drawing.Size(131, 47)
        Me.Button结果.TabIndex = 8
        Me.Button结果.Text = "导出Excel结果"
        Me.Button结果.UseVisualStyleBackColor = True
        '
        'Label性别
        '
        Me.Label性别.AutoSize = True
        Me.Label性别.ForeColor = System.Drawing.SystemColors.Control
        Me.Label性别.Location = New System.Drawing.Point(362, 493)
        Me.Label性别.Name = "Label性别"
        Me.Label性别.Size = New System.Drawing.Size(37, 15)
        Me.Label性别.TabIndex = 9
        Me.Label性别.Text = "性别"
        '
        'Label生日
        '
        Me.Label生日.AutoSize = True
        Me.Label生日.ForeColor = System.Drawing.SystemColors.Control
        Me.Label生日.Location = New System.Drawing.Point(405, 493)
        Me.Label生日.Name = "Label生日"
        Me.Label生日.Size = New System.Drawing.Size(37, 15)
        Me.Label生日.TabIndex = 10
        Me.Label生日.Text = "生日"
        '
        'Label签发
        '
        Me.Label签发.AutoSize = True
        Me.Label签发.ForeColor = System.Drawing.SystemColors.Control
        Me.Label签发.Location = New System.Drawing.Point(446, 493)
        Me.Label签发.Name = "Label签发"
        Me.Label签发.Size = New System.Drawing.Size(37, 15)
        Me.Label签发.TabIndex = 11
        Me.Label签发.Text = "签发"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("宋体", 13.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label3.Location = New System.Drawing.Point(31, 354)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(173, 24)
        Me.Label3.TabIndex = 12
        Me.Label3.Text = "人证比对状态:"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("宋体", 13.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label4.Location = New System.Drawing.Point(31, 407)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(173, 24)
        Me.Label4.TabIndex = 13
        Me.Label4.Text = "指纹比对状态:"
        '
        'LabelRz
        '
        Me.LabelRz.AutoSize = True
        Me.LabelRz.Font = New System.Drawing.Font("楷体", 13.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.LabelRz.Location = New System.Drawing.Point(247, 354)
        Me.LabelRz.Name = "LabelRz"
        Me.LabelRz.Size = New System.Drawing.Size(0, 24)
        Me.LabelRz.TabIndex = 14
        '
        'LabelFinger
        '
        Me.LabelFinger.AutoSize = True
        Me.LabelFinger.Font = New System.Drawing.Font("楷体", 13.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.LabelFinger.Location = New System.Drawing.Point(247, 407)
        Me.LabelFinger.Name = "LabelFinger"
        Me.LabelFinger.Size = New System.Drawing.Size(0, 24)
        Me.LabelFinger.TabIndex = 15
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(32, 228)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(100, 47)
        Me.Button1.TabIndex = 16
        Me.Button1.Text = "选择图片"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(502, 228)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(173, 47)
        Me.Button2.TabIndex = 17
        Me.Button2.Text = "导出人脸核验结果"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'FaceCheck
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(686, 531)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.LabelFinger)
        Me.Controls.Add(Me.LabelRz)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label签发)
        Me.Controls.Add(Me.Label生日)
        Me.Controls.Add(Me.Label性别)
        Me.Controls.Add(Me.Button结果)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label信息)
        Me.Controls.Add(Me.PictureBoxIc)
        Me.Controls.Add(Me.Labelid)
        Me.Controls.Add(Me.labelname)
        Me.Controls.Add(Me.PictureBoxFace)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "FaceCheck"
        Me.Text = "FaceCheck"
        CType(Me.PictureBoxFace, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBoxIc, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents PictureBoxFace As System.Windows.Forms.PictureBox
    Friend WithEvents labelname As System.Windows.Forms.Label
    Friend WithEvents Labelid As System.Windows.Forms.Label
    Friend WithEvents PictureBoxIc As System.Windows.Forms.PictureBox
    Friend WithEvents Label信息 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Button结果 As System.Windows.Forms.Button
    Friend WithEvents Label性别 As System.Windows.Forms.Label
    Friend WithEvents Label生日 As System.Windows.Forms.Label
    Friend WithEvents Label签发 As System.Windows.Forms.Label
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents LabelRz As System.Windows.Forms.Label
    Friend WithEvents LabelFinger As System.Windows.Forms.Label
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents Button2 As System.Windows.Forms.Button
End Class
