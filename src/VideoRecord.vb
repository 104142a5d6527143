''' <summary>
''' Asks where to record and which cameras, then hands over to Scan.InitVido and closes:
''' 0 records the main camera, 1 the main and secondary cameras stacked (InitVido itself checks
''' that the secondary camera is open and has the main camera's size).
''' </summary>
Public Class VideoRecord

    '窗体加载
    Private Sub VideoRecord_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        TextBox路径.Text = Scan.TextBox文件目录.Text
        TextBox文件名.Text = Format(Now, "yyyyMMddHHmmss")
        ' Scan's isOpenSecCam is Private; the "open secondary camera" box is checked while it is open.
        RadioButton主副头.Enabled = Scan.CheckBox打开副摄像头.Checked
        RadioButton主头.Checked = True
    End Sub

    '浏览
    Private Sub Button浏览_Click(sender As Object, e As EventArgs) Handles Button浏览.Click
        FolderBrowserDialog1.SelectedPath = TextBox路径.Text
        If FolderBrowserDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            TextBox路径.Text = FolderBrowserDialog1.SelectedPath
        End If
    End Sub

    '开始录像
    Private Sub Button开始_Click(sender As Object, e As EventArgs) Handles Button开始.Click
        Scan.videoPath = TextBox路径.Text
        Scan.videoFileName = TextBox文件名.Text & ".avi"
        If RadioButton主副头.Checked Then
            Scan.InitVido(1)
        Else
            Scan.InitVido(0)
        End If
        Me.Close()
    End Sub

    '取消
    Private Sub Button取消_Click(sender As Object, e As EventArgs) Handles Button取消.Click
        Me.Close()
    End Sub
End Class
