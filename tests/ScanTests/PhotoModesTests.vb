''' <summary>
''' Puts a page on the desk under the main camera for the photo tests, and the first frame back
''' after them. The frame file is replaced at once (the camera never reads half of it); the new
''' frame is there once its top-left desk pixel reaches mainBuf.
''' </summary>
Public Class PageFrame
    Implements IDisposable
    Private Shared ReadOnly Shown As String = Path.Combine(Frames, "a.bmp")
    Private ReadOnly original As Byte()

    Public Sub New()
        Start()
        Assert.True(WaitFor(Function() Main.xxptr <> IntPtr.Zero), "no frame")
        original = File.ReadAllBytes(Shown)
        Using frame = PhotoModesTests.Page()
            Show(frame)
        End Using
    End Sub

    Public Shared Sub Show(ByVal frame As Bitmap)
        frame.Save(Shown & ".tmp", Imaging.ImageFormat.Bmp)
        Put(frame.GetPixel(0, 0).B)
    End Sub

    Private Shared Sub Put(ByVal corner As Byte)
        File.Replace(Shown & ".tmp", Shown, Nothing)
        Assert.True(WaitFor(Function() Main.mainBuf(0) = corner), "the new frame did not arrive")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        File.WriteAllBytes(Shown & ".tmp", original)
        Using first As New Bitmap(New MemoryStream(original))
            Put(first.GetPixel(0, 0).B)
        End Using
    End Sub
End Class

<Collection("App")>
Public Class PhotoModesTests
    Implements IClassFixture(Of PageFrame)

    Private Const Qr As String = "QR-PAGE-42"
    ' The 21 x 21 modules of the QR code of Qr, row after row, 1 = dark.
    Private Shared ReadOnly QrBits As Byte() = Convert.FromBase64String("/ov8FRBugrt0BduvrsFtB/qv4BEA5qeZArOfx3AB7VRp6wBQ8/mNsFEKumMN0b4utx8FLF/r64A=")

    ''' <summary>
    ''' The camera frame, drawn at half the camera's 2592 x 1944 (the stand-in doubles it): a white
    ''' 1200 x 1500 page turned by turn degrees on a desk of grey level desk, holding ten left-aligned
    ''' bars like lines of text (the first a thick one) and the QR code of Qr below them; a blue
    ''' patch and a white card on the desk. Without sheet, the bare desk.
    ''' </summary>
    Friend Shared Function Page(Optional ByVal turn As Single = 4, Optional ByVal desk As Integer = 35, Optional ByVal sheet As Boolean = True) As Bitmap
        Dim bmp As New Bitmap(1296, 972, Imaging.PixelFormat.Format24bppRgb)
        Using g = Graphics.FromImage(bmp)
            g.Clear(Color.FromArgb(desk, desk, desk))
            g.ScaleTransform(0.5F, 0.5F)
            If Not sheet Then Return bmp
            g.FillRectangle(Brushes.Blue, 100, 100, 200, 200)
            g.FillRectangle(Brushes.White, 2150, 250, 360, 280)
            g.TranslateTransform(1150, 972)
            g.RotateTransform(turn)
            g.TranslateTransform(-600, -750)
            g.FillRectangle(Brushes.White, 0, 0, 1200, 1500)
            g.FillRectangle(Brushes.Black, 100, 150, 600, 40)
            For k = 1 To 9
                g.FillRectangle(Brushes.Black, 100, 160 + k * 60, {820, 700, 900, 500, 860, 650, 780, 420, 880}(k - 1), 14)
            Next
            For i = 0 To 21 * 21 - 1
                If (QrBits(i \ 8) >> (7 - i Mod 8) And 1) = 1 Then g.FillRectangle(Brushes.Black, 100 + (i Mod 21) * 14, 1000 + (i \ 21) * 14, 14, 14)
            Next
        End Using
        Return bmp
    End Function

    ''' <summary>Puts the settings these tests change back to colour, jpg, time names, no extras.</summary>
    Private Shared Sub Reset()
        OnUi(Sub()
                 Main.ComboBox文件类型.SelectedIndex = 1
                 Main.ColorCheckBox.Checked = True
                 Main.GrayCheckBox.Checked = False
                 Main.BlackCheckBox.Checked = False
                 Main.Config.isDelBackCol = False
                 Main.CheckBox自动纠偏.Checked = False
                 Main.CheckBox黑边补白.Checked = False
                 Main.Config.isCheckDir = 0
                 Main.RadioButton单图.Checked = True
                 Main.Checkbox镜像拍摄.Checked = False
                 Main.CheckBox打水印.Checked = False
                 Main.CheckBoxQR.Checked = False
                 Main.CheckBox定义文件夹.Checked = False
                 Main.RadioButton2.Checked = True
                 Main.TextBox后缀.Text = "0001"
             End Sub)
    End Sub

    ''' <summary>
    ''' Presses the photo button and returns the files written (relative to the save folder) once
    ''' the list has grown by n; answer is typed into the name dialog when it asks.
    ''' </summary>
    Private Shared Function Capture(Optional ByVal n As Integer = 1, Optional ByVal answer As String = Nothing) As String()
        Dim folder As String = Saved("")
        Directory.CreateDirectory(folder)
        Dim before = Directory.GetFiles(folder, "*", SearchOption.AllDirectories)
        Dim count As Integer = OnUi(Function() Main.ListView1.Items.Count)
        Main.BeginInvoke(New Action(Sub() Main.Button主头拍照.PerformClick()))
        If answer IsNot Nothing Then
            Dim ask = OnUi(Function() Scan.My.MyProject.Forms.InputFileName)
            Assert.True(WaitFor(Function() ask.Visible), "no name asked")
            OnUi(Sub()
                     ask.TextBox1.Text = answer
                     ask.Button确定.PerformClick()
                 End Sub)
        End If
        Assert.True(WaitFor(Function() Main.ListView1.Items.Count >= count + n), "no thumbnail added")
        Return Directory.GetFiles(folder, "*", SearchOption.AllDirectories).Except(before).Select(Function(f) f.Substring(folder.Length + 1)).OrderBy(Function(f) f).ToArray()
    End Function

    ''' <summary>The path of a file in the save folder.</summary>
    Private Shared Function Saved(ByVal name As String) As String
        Return Path.Combine(OnUi(Function() Main.TextBox文件目录.Text).Replace("\", "/"), name)
    End Function

    Private Shared Function Dark(ByVal c As Color) As Boolean
        Return c.R < 100 And c.G < 100 And c.B < 100
    End Function

    <Fact>
    Public Sub EachColourModeWritesAFileOfTheChosenType()
        Reset()
        ' colour, grey (mirrored as png), black-and-white, colour with background removal; file type
        ' index, extension
        For Each m As (mode As Integer, type As Integer, ext As String) In {(0, 2, ".tif"), (1, 4, ".png"), (2, 0, ".bmp"), (3, 1, ".jpg"), (1, 5, ".gif")}
            OnUi(Sub()
                     Main.ComboBox文件类型.SelectedIndex = m.type
                     Main.GrayCheckBox.Checked = (m.mode = 1)
                     Main.BlackCheckBox.Checked = (m.mode = 2)
                     Main.ColorCheckBox.Checked = (m.mode = 0 Or m.mode = 3)
                     Main.Config.isDelBackCol = (m.mode = 3)
                     Main.Checkbox镜像拍摄.Checked = (m.type = 4)
                 End Sub)
            Dim files = Capture()
            Assert.Single(files)
            Assert.EndsWith(m.ext, files(0))
            Using img As New Bitmap(Saved(files(0)))
                Assert.Equal(2592, img.Width)
                Dim patch = img.GetPixel(200, 200), paper = img.GetPixel(1000, 1200), desk = img.GetPixel(1200, 100)
                Select Case m.mode
                    Case 0, 3
                        Assert.True(patch.B > 200 And patch.R < 50 And patch.G < 50, "blue patch lost: " & patch.ToString())
                        Assert.True(paper.R > 200, "page not white")
                    Case 1
                        Assert.True(patch.R = patch.G And patch.G = patch.B And patch.B < 80, "not grey: " & patch.ToString())
                        ' mirrored (png): the card from the right lies on the left
                        If m.type = 4 Then Assert.True(img.GetPixel(300, 400).R > 200, "not mirrored")
                    Case 2
                        ' Otsu splits the dark desk from the page: black and white only.
                        Assert.Equal({0, 255}, {desk.R, paper.R})
                        Assert.True(patch.R = 0 And patch.B = 0)
                End Select
            End Using
        Next
        ' libgdiplus writes no 8-bit TIFF: a grey tif photo shows the save's error and lists nothing.
        OnUi(Sub()
                 Main.ComboBox文件类型.SelectedIndex = 2
                 Main.GrayCheckBox.Checked = True
                 Main.ColorCheckBox.Checked = False
             End Sub)
        Dim count As Integer = OnUi(Function() Main.ListView1.Items.Count)
        Dim shown = DocumentTests.Answering(Sub()
                                                Main.Button主头拍照.PerformClick()
                                                Dim until = Now.AddSeconds(3)
                                                While Now < until
                                                    Application.DoEvents()
                                                End While
                                            End Sub)
        Assert.Equal({"MessageBoxForm"}, shown)
        Assert.Equal(count, OnUi(Function() Main.ListView1.Items.Count))
        Reset()
    End Sub

    <Fact>
    Public Sub TiltedPageComesOutCroppedStraightAndWhiteEdged()
        Reset()
        OnUi(Sub()
                 Main.ComboBox文件类型.SelectedIndex = 0
                 Main.CheckBox自动纠偏.Checked = True
                 Main.CheckBox黑边补白.Checked = True
                 Main.Checkbox镜像拍摄.Checked = True
             End Sub)
        Dim files = Capture()
        Using img As New Bitmap(Saved(files.Single()))
            ' page bounds: the page alone, at its own size
            Assert.InRange(img.Width, 1180, 1220)
            Assert.InRange(img.Height, 1480, 1520)
            ' black border filled white: no dark pixel on the outer rows and columns
            For x = 0 To img.Width - 1 Step 7
                Assert.False(Dark(img.GetPixel(x, 0)) Or Dark(img.GetPixel(x, img.Height - 1)), "dark edge at x " & x)
            Next
            For y = 0 To img.Height - 1 Step 7
                Assert.False(Dark(img.GetPixel(0, y)) Or Dark(img.GetPixel(img.Width - 1, y)), "dark edge at y " & y)
            Next
            ' deskewed: the thick bar's top edge is level; mirrored: the bars end at the right
            Dim top = Function(x As Integer) Enumerable.Range(0, 400).First(Function(y) Dark(img.GetPixel(x, y)))
            Assert.InRange(top(img.Width - 150) - top(img.Width - 650), -3, 3)
            Assert.False(Dark(img.GetPixel(150, top(img.Width - 400) + 20)))
        End Using

        ' several pages: the page and the card, each on its own (numbered names: two files may
        ' be written in the same hundredth of a second)
        OnUi(Sub()
                 Main.RadioButton多图.Checked = True
                 Main.RadioButton1.Checked = True
                 Main.TextBox命名.Text = "M"
             End Sub)
        files = Capture(2)
        Assert.Equal(2, files.Length)
        Assert.Contains(files, Function(f) Image.FromFile(Saved(f)).Width < 400)
        OnUi(Sub() Main.TextBox命名.Text = "IMG")
        Reset()
    End Sub

    ''' <summary>Runs body with another frame under the camera, then puts the page back.</summary>
    Private Shared Sub WithFrame(ByVal frame As Bitmap, ByVal body As Action)
        Reset()
        Try
            PageFrame.Show(frame)
            body()
        Finally
            frame.Dispose()
            Using p = Page()
                PageFrame.Show(p)
            End Using
            Reset()
        End Try
    End Sub

    <Fact>
    Public Sub DeskewWithoutAPageSavesTheWholeFrame()
        WithFrame(Page(desk:=30, sheet:=False),
                  Sub()
                      OnUi(Sub() Main.CheckBox自动纠偏.Checked = True)
                      Using img As New Bitmap(Saved(Capture().Single()))
                          Assert.Equal(2592, img.Width)
                      End Using
                  End Sub)
    End Sub

    <Fact>
    Public Sub UpsideDownPageIsTurnedUpright()
        WithFrame(Page(turn:=184, desk:=33),
                  Sub()
                      OnUi(Sub()
                               Main.Config.isCheckDir = 1
                               Main.ComboBox文件类型.SelectedIndex = 0
                           End Sub)
                      ' the whole tilted frame: no lines to tell its direction by, so it stays
                      Using img As New Bitmap(Saved(Capture().Single()))
                          Assert.Equal(2592, img.Width)
                      End Using
                      OnUi(Sub() Main.CheckBox自动纠偏.Checked = True)
                      Using img As New Bitmap(Saved(Capture().Single()))
                          ' the thick bar at the top left, nothing where it lay upside down
                          Assert.True(Dark(img.GetPixel(200, 170)), "not upright")
                          Assert.False(Dark(img.GetPixel(img.Width - 200, img.Height - 170)))
                      End Using
                  End Sub)
    End Sub

    <Fact>
    Public Sub WatermarkSetUpInItsFormIsDrawn()
        Reset()
        OnUi(Sub()
                 Main.TabControl1.SelectedTab = Main.TabPage2
                 Main.Button配水印.PerformClick()
             End Sub)
        Dim form = OnUi(Function() Scan.My.MyProject.Forms.WaterMark)
        OnUi(Sub()
                 form.TextBox水印内容.Text = "水印 WM"
                 form.ComboBox颜色.SelectedIndex = 2
                 form.NumericUpDown大小.Value = 60
                 form.NumericUpDown不透明度.Value = 255
                 form.NumericUpDown偏移X.Value = 100
                 form.NumericUpDown偏移Y.Value = 100
                 form.NumericUpDown角度.Value = 0
                 form.CheckBox全屏水印.Checked = False
                 form.Button确定.PerformClick()
                 Main.CheckBox打水印.Checked = True
                 Main.ComboBox文件类型.SelectedIndex = 4
             End Sub)
        Using img As New Bitmap(Saved(Capture().Single()))
            ' offsets 100 put the text at the top left, in red over the dark desk
            Dim red = (From x In Enumerable.Range(0, 200), y In Enumerable.Range(0, 60) Let c = img.GetPixel(2 * x, 2 * y) Where c.R > 200 And c.G < 80 And c.B < 80).Count()
            Assert.True(red > 300, "watermark pixels: " & red)
        End Using
        OnUi(Sub() Main.TabControl1.SelectedTab = Main.TabPage1)
        Reset()
    End Sub

    <Fact>
    Public Sub NamesFollowTheChosenRule()
        Reset()
        OnUi(Sub()
                 Main.RadioButton1.Checked = True
                 Main.TextBox命名.Text = "T"
                 Main.TextBox后缀.Text = "0007"
             End Sub)
        Assert.Equal({"T_0007.jpg"}, Capture())
        Assert.Equal("0008", OnUi(Function() Main.TextBox后缀.Text))
        OnUi(Sub()
                 Main.TextBox命名.Text = "IMG"
                 Main.TextBox后缀.Text = ""
             End Sub)
        ' Without the suffix F12 is refused, as the photo button is: a message and no file.
        Dim before = Directory.GetFiles(Saved(""), "*", SearchOption.AllDirectories)
        Dim shown = DocumentTests.Answering(Sub() GetType(Control).GetMethod("OnKeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Main, {New KeyEventArgs(Keys.F12)}))
        Threading.Thread.Sleep(1000)
        Assert.Equal({"MessageBoxForm"}, shown)
        Assert.Equal(before, Directory.GetFiles(Saved(""), "*", SearchOption.AllDirectories))
        OnUi(Sub() Main.RadioButton2.Checked = True)
        ' the suffix is needed by the custom rule only
        Assert.Matches("^\d{16}\.jpg$", Capture().Single())
        OnUi(Sub() Main.RadioButton3.Checked = True)
        Assert.Matches("^" & Qr & "(_\d+)?\.jpg$", Capture().Single())
        OnUi(Sub() Main.RadioButton8.Checked = True)
        Assert.Matches("^" & Qr & "_\d+\.jpg$", Capture().Single())
        OnUi(Sub() Main.RadioButton4.Checked = True)
        Assert.Equal({"typed.jpg"}, Capture(answer:="typed"))
        OnUi(Sub() Main.RadioButton5.Checked = True)
        Assert.Matches("^" & Format(Now, "yyyy-MM-dd") & "/\d{16}\.jpg$", Capture().Single())
        OnUi(Sub()
                 Main.RadioButton2.Checked = True
                 Main.CheckBox定义文件夹.Checked = True
                 Main.TextBox定义文件夹.Text = "own"
             End Sub)
        Assert.Matches("^own/\d{16}\.jpg$", Capture().Single())
        OnUi(Sub() Main.RadioButton5.Checked = True)
        Assert.Matches("^own/" & Format(Now, "yyyy-MM-dd") & "/\d{16}\.jpg$", Capture().Single())
        Reset()
    End Sub

    <Fact>
    Public Sub QrCodeOfThePhotoIsShownAndLogged()
        Reset()
        Dim log = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Desktop), "Qrcode.txt")
        Dim before = If(File.Exists(log), File.ReadAllText(log).Length, 0)
        OnUi(Sub() Main.CheckBoxQR.Checked = True)
        Capture()
        Dim shown = OnUi(Function() Scan.My.MyProject.Forms.qr)
        Assert.Equal(Qr, OnUi(Function() shown.TextBox1.Text))
        Assert.Contains(Qr, File.ReadAllText(log).Substring(before))
        OnUi(Sub() shown.Hide())
        Reset()
    End Sub

    <Fact>
    Public Sub BarcodeIsReadFromACodeImage()
        ' Interleaved 2 of 5 of "12345670": start, digit pairs (bars from the first digit, spaces
        ' from the second), stop; n = 4 px, w = 12 px, on white.
        Dim pattern = {"nnwwn", "wnnnw", "nwnnw", "wwnnn", "nnwnw", "wnwnn", "nwwnn", "nnnww", "wnnwn", "nwnwn"}
        Dim seq = "nnnn"
        For i = 0 To 6 Step 2
            For k = 0 To 4
                seq &= pattern(Val("12345670"(i)))(k) & pattern(Val("12345670"(i + 1)))(k)
            Next
        Next
        seq &= "wnn"
        Dim w = 640, h = 200, x = 60
        Dim buf = Enumerable.Repeat(CByte(255), w * h * 3).ToArray()
        For e = 0 To seq.Length - 1
            Dim width = If(seq(e) = "w"c, 12, 4)
            For y = 40 To 160
                If e Mod 2 = 0 Then Array.Clear(buf, (y * w + x) * 3, width * 3)
            Next
            x += width
        Next
        Dim pin = Runtime.InteropServices.GCHandle.Alloc(buf, Runtime.InteropServices.GCHandleType.Pinned)
        Try
            Assert.Equal("12345670", Main.GetBarCode(pin.AddrOfPinnedObject(), w, h))
        Finally
            pin.Free()
        End Try
    End Sub

    <Fact>
    Public Sub PdfTypeWritesOnePagePdf()
        Reset()
        OnUi(Sub() Main.ComboBox文件类型.SelectedIndex = 3)
        Dim name = Capture().Single()
        Using doc = PdfSharp.Pdf.IO.PdfReader.Open(Saved(name), PdfSharp.Pdf.IO.PdfDocumentOpenMode.Import)
            Assert.Equal(1, doc.PageCount)
            Assert.Equal(2592 / 1944, doc.Pages(0).Width.Point / doc.Pages(0).Height.Point, 2)
        End Using
        Reset()
    End Sub
End Class
