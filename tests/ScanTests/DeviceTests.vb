''' <summary>
''' The ID-card reader and the fingerprint scanner. App.Start names the card file (SCAN_IDCARD), so
''' the reader is found at start; a test puts a card on it by writing that file.
''' </summary>
<Collection("App")>
Public Class DeviceTests
    Private Shared ReadOnly Folder As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "scan-devices")).FullName

    Private Shared Function Card() As String
        Return Environment.GetEnvironmentVariable("SCAN_IDCARD")
    End Function

    ''' <summary>Takes the card off the reader, with the files the reader left in the program folder.</summary>
    Private Shared Sub TakeCard()
        For Each f In {Card(), Application.StartupPath & "\zp.bmp", Application.StartupPath & "\FP.dat"}
            File.Delete(f)
        Next
    End Sub

    ''' <summary>An 8-bit grey 256x360 BMP: the pattern f(x, y) (0-1) inside an oval, white around.</summary>
    Private Shared Function Finger(ByVal name As String, ByVal f As Func(Of Double, Double, Double)) As String
        Dim file As String = Path.Combine(Folder, name)
        Using w As New BinaryWriter(System.IO.File.Create(file))
            w.Write("BM".ToCharArray()) : w.Write(1078 + 92160) : w.Write(0) : w.Write(1078)
            w.Write(40) : w.Write(256) : w.Write(360) : w.Write(CShort(1)) : w.Write(CShort(8))
            w.Write(0) : w.Write(92160) : w.Write(2835) : w.Write(2835) : w.Write(256) : w.Write(0)
            For g As Integer = 0 To 255
                w.Write(New Byte() {CByte(g), CByte(g), CByte(g), 0})
            Next
            For y As Integer = 359 To 0 Step -1
                For x As Integer = 0 To 255
                    Dim inside As Boolean = ((x - 128) / 110) ^ 2 + ((y - 180) / 165) ^ 2 < 1
                    w.Write(CByte(If(inside, 255 * f(x, y), 255)))
                Next
            Next
        End Using
        Return file
    End Function

    ''' <summary>Puts a card on the reader: its fields, a 102x126 photo and the given finger.</summary>
    Private Shared Sub PutCard(ByVal fingerFile As String)
        Dim photo As String = Path.Combine(Folder, "photo.bmp")
        Using bmp As New Bitmap(102, 126)
            bmp.Save(photo, Imaging.ImageFormat.Bmp)
        End Using
        File.WriteAllText(Card(), "name=张三" & vbLf & "sex=男" & vbLf & "nation=汉" & vbLf & "birth=19900102" & vbLf &
                          "address=北京市东城区某路1号" & vbLf & "id=110101199001021234" & vbLf & "issue=北京市公安局" & vbLf &
                          "start=20150304" & vbLf & "end=20350304" & vbLf & "photo=" & photo & vbLf & "finger=" & fingerFile & vbLf)
    End Sub

    <Fact>
    Public Sub IdCardButtonShowsTheCardOnTheReader()
        Start()
        PutCard("")
        Try
            Assert.True(OnUi(Function() Main.ToolStripButton身份证.Visible), "no reader found at start")
            OnUi(Sub() Main.ToolStripButton身份证.PerformClick())
            Dim form = OnUi(Function() Scan.My.MyProject.Forms.身份证)
            Assert.True(WaitFor(Function() form.GetCardMessage(1) = "110101199001021234", 10), "card not read")
            Assert.Equal("姓名：张三", OnUi(Function() form.Label姓名.Text))
            Assert.Equal("出生：1990.01.02", OnUi(Function() form.Label出生.Text))
            Assert.Equal("住址：北京市东城区某路1号", OnUi(Function() form.Label住址.Text))
            Assert.Equal("有效期限：2015.03.04-2035.03.04", OnUi(Function() form.Label有效期限.Text))
            Assert.Equal(New Size(102, 126), OnUi(Function() form.PictureBox照片.Image.Size))
        Finally
            OnUi(Sub() Scan.My.MyProject.Forms.身份证.Close())
            TakeCard()
        End Try
    End Sub

    ''' <summary>
    ''' The steps of FingerprintCheck (StartIC, StartFingerInit, CheckFingerData, DoVerifyFinger) on
    ''' the files where it reads them. Its form cannot run here: it reports through a WebBrowser,
    ''' which has no engine under Mono (Document stays Nothing).
    ''' </summary>
    <Fact>
    Public Sub FingerMatchesTheCardsFingerOnly()
        Start()
        Dim rings As String = Finger("rings.bmp", Function(x, y) 0.5 + 0.45 * Math.Sin(Math.Sqrt((x - 128) ^ 2 + (0.75 * (y - 180)) ^ 2) / 3))
        Dim stripes As String = Finger("stripes.bmp", Function(x, y) 0.5 + 0.45 * Math.Sin((0.8 * x + 0.6 * y) / 2.5))
        Dim oldFinger As String = Environment.GetEnvironmentVariable("SCAN_FINGER")
        PutCard(rings)
        Try
            Assert.Equal(1, Scan.IDCardProcess.Authenticate())
            Assert.Equal(1, Scan.IDCardProcess.Read_Content(1))
            Scan.IDCardProcess.GetBmpPhotoExt()
            Using photo As New Bitmap(Application.StartupPath & "\zp.bmp")
                Assert.Equal(102, photo.Width)
            End Using
            Dim template() As Byte = File.ReadAllBytes(Application.StartupPath & "\FP.dat")
            Assert.Equal(512, template.Length)
            Assert.Equal(1, Scan.FingerprintProcess.FP_Begin())
            For Each f In {rings, stripes}
                Environment.SetEnvironmentVariable("SCAN_FINGER", f)
                Assert.Equal(1, Scan.FingerprintProcess.LIVESCAN_Init())
                Dim raw(92160) As Byte, score(1) As Byte, similarity(1) As Single
                Scan.FingerprintProcess.LIVESCAN_BeginCapture(0)
                Assert.True(Scan.FingerprintProcess.LIVESCAN_GetFPRawData(0, raw) > 0)
                Scan.FingerprintProcess.FP_GetQualityScore(raw, score)
                Scan.FingerprintProcess.LIVESCAN_EndCapture(0)
                Assert.True(score(0) > 55, "quality " & score(0))
                Scan.FingerprintProcess.FP_ImageMatch(raw, Scan.Scan.getptr(template), similarity)
                Assert.Equal(f = rings, Int(similarity(0) * 100) > 45)
            Next
        Finally
            Environment.SetEnvironmentVariable("SCAN_FINGER", oldFinger)
            TakeCard()
        End Try
    End Sub
End Class
