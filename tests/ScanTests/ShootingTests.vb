''' <summary>Merge shooting, ID-card copy, timed and smart shooting.</summary>
<Collection("App")>
Public Class ShootingTests
    Private Shared ReadOnly Page As String = Path.Combine(Frames, "a.bmp")

    ''' <summary>
    ''' Puts a new page under the main camera: a white sheet with a black bar at x on a desk of
    ''' the given grey. The file is replaced at once, so the camera never reads half of it.
    ''' </summary>
    Private Shared Sub ShowPage(ByVal desk As Integer, ByVal x As Integer)
        Using bmp As New Bitmap(640, 480, Imaging.PixelFormat.Format24bppRgb), g = Graphics.FromImage(bmp)
            g.Clear(Color.FromArgb(desk, desk, desk))
            g.FillRectangle(Brushes.White, x, 120, 320, 240)
            g.FillRectangle(Brushes.Black, x + 40, 200, 240, 10)
            bmp.Save(Page & ".tmp", Imaging.ImageFormat.Bmp)
        End Using
        File.Replace(Page & ".tmp", Page, Nothing)
    End Sub

    Private Shared Sub PutBack(ByVal original As Byte())
        File.WriteAllBytes(Page & ".tmp", original)
        File.Replace(Page & ".tmp", Page, Nothing)
    End Sub

    Private Shared Function Saved() As Integer
        Return OnUi(Function() Main.ListView1.Items.Count)
    End Function

    <Fact>
    Public Sub MergeShootingJoinsTwoShotsSideBySide()
        Start()
        Assert.True(WaitFor(Function() Main.xxptr <> IntPtr.Zero), "no frame")
        Try
            OnUi(Sub()
                     Main.ComboBox文件类型.SelectedIndex = 1
                     Main.CheckBox图像合并.Checked = True
                     Main.CheckBoxFour.Checked = True
                     Main.CheckBox水平.Checked = True
                 End Sub)
            Dim take = Sub(shot As String)
                           OnUi(Sub() Main.Button主头拍照.PerformClick())
                           Assert.True(WaitFor(Function() Scan.My.MyProject.Forms.ImagesJoin.Label1.Text = shot), "shot " & shot & " not taken")
                       End Sub
            ' Two shots of four, then two pages chosen: the next shot starts a series of two.
            take("1")
            take("2")
            OnUi(Sub() Main.CheckBoxTwo.Checked = True)
            take("1")
            Using merged = SecondaryTests.Shoot(Main.Button主头拍照)
                Assert.Equal(New Size(2 * 2592, 1944), merged.Size)
            End Using
            ' The window still shows the last shot (a disposed one throws here).
            Assert.Equal(2592, OnUi(Function() Scan.My.MyProject.Forms.ImagesJoin.PictureBox1.BackgroundImage.Width))
        Finally
            OnUi(Sub()
                     Main.CheckBox垂直.Checked = True
                     Main.CheckBox图像合并.Checked = False
                 End Sub)
        End Try
    End Sub

    <Fact>
    Public Sub IdCardCopyPutsFrontAndBackOnOnePage()
        Start()
        Assert.True(WaitFor(Function() Main.xxptr <> IntPtr.Zero), "no frame")
        Dim original As Byte() = File.ReadAllBytes(Page)
        Try
            ShowPage(40, 160)
            Threading.Thread.Sleep(500)
            ' An emptied spacing box puts the two sides together.
            OnUi(Sub()
                     Main.ComboBox文件类型.SelectedIndex = 1
                     Main.CheckBox身份证.Checked = True
                     Main.TextBox身份证间距.Text = ""
                     Main.Button主头拍照.PerformClick()
                 End Sub)
            Assert.True(WaitFor(Function() Scan.My.MyProject.Forms.ShenFenZheng.PictureBox1.BackgroundImage IsNot Nothing), "front not taken")
            Using sheet = SecondaryTests.Shoot(Main.Button主头拍照)
                Assert.True(sheet.Height > sheet.Width, "not a portrait page")
                ' Down the middle of the page: the bar of the front, then the bar of the back.
                Dim bars As Integer = 0
                For y As Integer = 1 To sheet.Height - 1
                    If sheet.GetPixel(sheet.Width \ 2, y).R < 100 And sheet.GetPixel(sheet.Width \ 2, y - 1).R >= 100 Then bars += 1
                Next
                Assert.Equal(2, bars)
            End Using
        Finally
            OnUi(Sub()
                     Main.CheckBox身份证.Checked = False
                     Main.TextBox身份证间距.Text = "5"
                 End Sub)
            PutBack(original)
        End Try
    End Sub

    <Fact>
    Public Sub TimedShootingStopsAfterTheCount()
        Start()
        Assert.True(WaitFor(Function() Main.xxptr <> IntPtr.Zero), "no frame")
        Dim before As Integer = Saved()
        Try
            OnUi(Sub()
                     Main.ComboBox文件类型.SelectedIndex = 1
                     ' The typed name, which is not asked for again while shooting.
                     Main.RadioButton4.Checked = True
                     Scan.My.MyProject.Forms.InputFileName.FileNameStr = "page"
                     Main.Button定时连拍.PerformClick()
                     Dim form = Scan.My.MyProject.Forms.TimingShot
                     form.NumericUpDown间隔.Value = 1
                     form.NumericUpDown张数.Value = 2
                     form.Button开始.PerformClick()
                 End Sub)
            Assert.True(WaitFor(Function() Saved() = before + 2, 10), "two shots not taken")
            Threading.Thread.Sleep(2000)
            Assert.Equal(before + 2, Saved())
            Assert.Equal("2", OnUi(Function() Scan.My.MyProject.Forms.TimingShot.Label4.Text))
            ' Each shot keeps a file of its own.
            Dim files = OnUi(Function() Main.ListView1.Items.Cast(Of ListViewItem).Skip(before).Select(Function(i) i.Name).ToArray())
            Assert.Equal(2, files.Distinct().Count(Function(f) File.Exists(f) And Path.GetFileName(f.Replace("\", "/")).StartsWith("page_")))
        Finally
            OnUi(Sub()
                     Scan.My.MyProject.Forms.TimingShot.Close()
                     Main.RadioButton2.Checked = True
                 End Sub)
        End Try
        Assert.True(OnUi(Function() Main.Button主头拍照.Enabled), "controls not given back")
    End Sub

    <Fact>
    Public Sub SmartShootingTakesOnePhotoPerStillPage()
        Start()
        Assert.True(WaitFor(Function() Main.xxptr <> IntPtr.Zero), "no frame")
        Dim original As Byte() = File.ReadAllBytes(Page)
        Dim before As Integer = Saved()
        Try
            OnUi(Sub()
                     Main.ComboBox文件类型.SelectedIndex = 1
                     Main.Button连拍.PerformClick()
                     Scan.My.MyProject.Forms.WiseShoot.Button开始.PerformClick()
                 End Sub)
            Assert.True(WaitFor(Function() Saved() = before + 1, 15), "still page not taken")
            ' Pages moved about for 3 s: no photo. Any two of these 14 frames differ enough.
            For i As Integer = 0 To 29
                ShowPage(27 * (i Mod 7), If((i \ 7) Mod 2 = 0, 0, 320))
                Threading.Thread.Sleep(100)
            Next
            Assert.Equal(before + 1, Saved())
            ' A new page that lies still: one photo, and only one.
            ShowPage(40, 320)
            Assert.True(WaitFor(Function() Saved() = before + 2, 15), "new page not taken")
            Threading.Thread.Sleep(4000)
            Assert.Equal(before + 2, Saved())
            ' Paused: a new page is not taken.
            OnUi(Sub() Scan.My.MyProject.Forms.WiseShoot.Button暂停.PerformClick())
            ShowPage(40, 0)
            Threading.Thread.Sleep(4000)
            Assert.Equal(before + 2, Saved())
        Finally
            OnUi(Sub()
                     Scan.My.MyProject.Forms.WiseShoot.Button停止.PerformClick()
                     Scan.My.MyProject.Forms.WiseShoot.Close()
                 End Sub)
            PutBack(original)
        End Try
    End Sub
End Class
