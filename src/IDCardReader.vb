''' <summary>
''' ID-card reader window. While it is shown, Timer读卡 polls the termb reader once a second and
''' shows the fields of a card that authenticates, with the photo the reader writes to zp.bmp.
''' </summary>
Public Class 身份证

    ' ID number of the last card read; "" until a card is read.
    Private idNumber As String = ""

    ''' <summary>
    ''' 1 returns the ID number of the last card read ("" without one); other types return "".
    ''' Never Nothing.
    ''' </summary>
    Public Function GetCardMessage(ByVal type As Integer) As String
        If type = 1 Then
            Return idNumber
        End If
        Return ""
    End Function

    '窗体加载
    Private Sub 身份证_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        IDCardProcess.InitCommExt()
        Timer读卡.Enabled = True
    End Sub

    '窗体关闭
    Private Sub 身份证_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Timer读卡.Enabled = False
        IDCardProcess.CloseComm()
    End Sub

    '读卡
    Private Sub Timer读卡_Tick(sender As Object, e As EventArgs) Handles Timer读卡.Tick
        If IDCardProcess.Authenticate() <> 1 Then
            Exit Sub
        End If
        If IDCardProcess.Read_Content(1) <> 1 Then
            Exit Sub
        End If
        IDCardProcess.GetBmpPhotoExt()

        Dim buffer(128) As Byte
        IDCardProcess.getName(buffer, 128)
        Label姓名.Text = "姓名：" & BufferText(buffer)
        buffer = New Byte(128) {}
        IDCardProcess.getSex(buffer, 128)
        Label性别.Text = "性别：" & BufferText(buffer)
        buffer = New Byte(128) {}
        IDCardProcess.getNation(buffer, 128)
        Label民族.Text = "民族：" & BufferText(buffer)
        buffer = New Byte(128) {}
        IDCardProcess.getBirthdate(buffer, 128)
        Label出生.Text = "出生：" & DateText(BufferText(buffer))
        buffer = New Byte(128) {}
        IDCardProcess.getAddress(buffer, 128)
        Label住址.Text = "住址：" & BufferText(buffer)
        buffer = New Byte(128) {}
        IDCardProcess.getIDNum(buffer, 128)
        ' The number becomes a folder name for callers, so path characters are dropped.
        Dim id As String = BufferText(buffer)
        For Each c As Char In "\/:*?""<>|"
            id = id.Replace(c.ToString(), "")
        Next
        idNumber = id
        Label身份号码.Text = "公民身份号码：" & idNumber
        buffer = New Byte(128) {}
        IDCardProcess.getIssue(buffer, 128)
        Label签发机关.Text = "签发机关：" & BufferText(buffer)
        buffer = New Byte(128) {}
        IDCardProcess.getEffectedDate(buffer, 128)
        Dim effected As String = DateText(BufferText(buffer))
        buffer = New Byte(128) {}
        IDCardProcess.getExpiredDate(buffer, 128)
        Label有效期限.Text = "有效期限：" & effected & "-" & DateText(BufferText(buffer))

        ' The photo is read through a stream, so zp.bmp is not kept locked for the next card (and
        ' the path goes through the managed file API, which also takes the "\" path under Mono).
        Dim photoPath As String = Application.StartupPath & "\zp.bmp"
        Dim oldImage As Image = PictureBox照片.Image
        PictureBox照片.Image = Nothing
        If oldImage IsNot Nothing Then
            oldImage.Dispose()
        End If
        If System.IO.File.Exists(photoPath) Then
            Using ms As New System.IO.MemoryStream(System.IO.File.ReadAllBytes(photoPath))
                Using bmp As New Bitmap(ms)
                    PictureBox照片.Image = New Bitmap(bmp)
                End Using
            End Using
        End If
        Label提示.Text = "读卡成功"
    End Sub

    ' Text the reader wrote into buffer, up to the first NUL.
    Private Function BufferText(ByVal buffer() As Byte) As String
        Dim s As String = System.Text.Encoding.Default.GetString(buffer)
        Dim i As Integer = s.IndexOf(ChrW(0))
        If i >= 0 Then
            s = s.Substring(0, i)
        End If
        Return s.Trim()
    End Function

    ' yyyyMMdd becomes yyyy.MM.dd; anything else (e.g. 长期) is kept as it is.
    Private Function DateText(ByVal s As String) As String
        If s.Length = 8 Then
            Return Mid(s, 1, 4) & "." & Mid(s, 5, 2) & "." & Mid(s, 7, 2)
        End If
        Return s
    End Function
End Class
