''' <summary>
''' Timed burst. Start hands the count to Scan (AllCount, read by Timer连拍_Tick) and starts
''' Scan.Timer连拍, which takes one shot per tick, writes Label4 and stops itself at AllCount.
''' While this window is visible Scan skips its name and password dialogs.
''' </summary>
Public Class TimingShot

    Public AllCount As Integer = 0

    '开始
    Private Sub Button开始_Click(sender As Object, e As EventArgs) Handles Button开始.Click
        AllCount = CInt(NumericUpDown张数.Value)
        Scan.SetShotCount()
        Scan.control_disaenable()
        Scan.Timer连拍.Interval = CInt(NumericUpDown间隔.Value) * 1000
        Scan.Timer连拍.Enabled = True
    End Sub

    '停止
    Private Sub Button停止_Click(sender As Object, e As EventArgs) Handles Button停止.Click
        Scan.Timer连拍.Enabled = False
        control_enable()
    End Sub

    '关闭
    Private Sub Button关闭_Click(sender As Object, e As EventArgs) Handles Button关闭.Click
        Me.Close()
    End Sub

    '控件可用: the controls Scan.control_disaenable turned off when this window was opened
    Public Sub control_enable()
        Scan.ComboBox主摄像头.Enabled = True
        Scan.ComboBox主头分辨率.Enabled = True
        Scan.ComboBox文件类型.Enabled = True
        Scan.Button主图像设置.Enabled = True
        Scan.CheckBox打水印.Enabled = True
        Scan.Button配水印.Enabled = True
        Scan.Button定时连拍.Enabled = True
        Scan.Button主头拍照.Enabled = True
        Scan.Button连拍.Enabled = True
        Scan.Button浏览.Enabled = True
        Scan.Button默认.Enabled = True
    End Sub

    '窗体关闭
    Private Sub TimingShot_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Scan.Timer连拍.Enabled = False
        control_enable()
    End Sub

    '窗体加载
    Private Sub TimingShot_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' 0 Simplified Chinese (designer text), 1 Traditional Chinese, any other language English.
        If Scan.ComboBox语言.SelectedIndex = 1 Then
            Me.Text = "定時連拍"
            Label1.Text = "拍攝間隔(秒)："
            Label2.Text = "拍攝張數："
            Label3.Text = "已拍張數："
            Button开始.Text = "開始"
            Button停止.Text = "停止"
            Button关闭.Text = "關閉"
        ElseIf Scan.ComboBox语言.SelectedIndex >= 2 Then
            Me.Text = "Timed Snap"
            Label1.Text = "Interval (s):"
            Label2.Text = "Count:"
            Label3.Text = "Num:"
            Button开始.Text = "Start"
            Button停止.Text = "Stop"
            Button关闭.Text = "Close"
        End If
    End Sub
End Class
