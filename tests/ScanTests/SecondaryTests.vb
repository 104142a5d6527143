''' <summary>The secondary camera: its photo and its merge into the main photo.</summary>
<Collection("App")>
Public Class SecondaryTests
    ''' <summary>Opens the secondary camera on a plain blue frame, as ticking its box does.</summary>
    Private Shared Sub OpenSecondary()
        Start()
        Assert.True(WaitFor(Function() Main.xxptr <> IntPtr.Zero), "no frame")
        ' The blue frame gets its own folder, and SCAN_CAMERA2_DIR is set before the box is
        ' ticked, since the tick is what opens the secondary camera that reads it.
        Dim dir As String = Path.Combine(Path.GetTempPath(), "scan-frames2")
        Directory.CreateDirectory(dir)
        Using blue As New Bitmap(640, 480, Imaging.PixelFormat.Format24bppRgb), g = Graphics.FromImage(blue)
            g.Clear(Color.Blue)
            blue.Save(Path.Combine(dir, "a.bmp"), Imaging.ImageFormat.Bmp)
        End Using
        Environment.SetEnvironmentVariable("SCAN_CAMERA2_DIR", dir)
        OnUi(Sub()
                 Main.ComboBox文件类型.SelectedIndex = 1
                 ' The tab is chosen through its parent TabControl; each Finally block sets that
                 ' control back to index 0.
                 CType(Main.TabPage3.Parent, TabControl).SelectedTab = Main.TabPage3
                 Main.CheckBox打开副摄像头.Checked = True
             End Sub)
    End Sub

    ''' <summary>Clicks the button, waits for the list entry it adds and loads that file.</summary>
    Friend Shared Function Shoot(ByVal button As Button) As Bitmap
        Dim before As Integer = OnUi(Function() Main.ListView1.Items.Count)
        OnUi(Sub() button.PerformClick())
        Assert.True(WaitFor(Function() Main.ListView1.Items.Count > before), "nothing saved")
        ' The newest list item's Name holds the saved file's path, with backslashes turned into
        ' slashes before loading; callers dispose the Bitmap, which also releases the file.
        Return New Bitmap(OnUi(Function() Main.ListView1.Items(Main.ListView1.Items.Count - 1).Name).Replace("\", "/"))
    End Function

    Private Shared Function IsBlue(ByVal c As Color) As Boolean
        ' Loose bounds allow slight colour shifts in the saved photo, while red or green at 60 or
        ' more rules a pixel out.
        Return c.B > 200 And c.R < 60 And c.G < 60
    End Function

    <Fact>
    Public Sub SecondaryPhotoButtonSavesTheSecondaryFrameAtTheChosenSize()
        OpenSecondary()
        Try
            ' The camera reopens at the chosen size and its frames keep coming.
            OnUi(Sub() Main.ComboBox副头分辨率.SelectedItem = "640*480")
            ' Shooting waits until Timer3切换 is off, which this test takes as the end of the switch
            ' to 640*480.
            Assert.True(WaitFor(Function() Not Main.Timer3切换.Enabled), "not reopened")
            Using photo = Shoot(Main.Button副头拍照)
                Assert.Equal(New Size(640, 480), photo.Size)
                Assert.True(IsBlue(photo.GetPixel(320, 240)), "not the secondary frame")
            End Using
        Finally
            OnUi(Sub()
                     Main.CheckBox打开副摄像头.Checked = False
                     CType(Main.TabPage3.Parent, TabControl).SelectedIndex = 0
                 End Sub)
        End Try
    End Sub

    <Fact>
    Public Sub MergedPhotoHoldsBothFramesWhereTheModePutsThem()
        OpenSecondary()
        Try
            ' Picture in picture: the secondary frame lands where its panel lies on the preview.
            OnUi(Sub()
                     Main.CheckBox与主画合并.Checked = True
                     ' Centres Panel10 on Panel11 by integer division: a 400-wide Panel11 at Left
                     ' 100 and a 100-wide Panel10 give Left 100 + 150 = 250.
                     Main.Panel10.Left = Main.Panel11.Left + (Main.Panel11.Width - Main.Panel10.Width) \ 2
                     Main.Panel10.Top = Main.Panel11.Top + (Main.Panel11.Height - Main.Panel10.Height) \ 2
                 End Sub)
            Using photo = Shoot(Main.Button主头拍照)
                Assert.Equal(New Size(2592, 1944), photo.Size)
                ' Pixel 1296, 972 is the exact centre of the 2592*1944 photo, under the centred
                ' panel; 10, 10 lies outside it.
                Assert.True(IsBlue(photo.GetPixel(1296, 972)), "no secondary frame in the middle")
                Assert.False(IsBlue(photo.GetPixel(10, 10)), "secondary frame over the corner")
            End Using
            ' Side by side (the box captioned "left-right"), then stacked.
            OnUi(Sub() Main.CheckBox上下合并.Checked = True)
            Using photo = Shoot(Main.Button主头拍照)
                ' Two 2592-wide frames side by side: x 10 falls in the main half, x 5170 in the
                ' last 14 columns, which belong to the secondary frame.
                Assert.Equal(New Size(5184, 1944), photo.Size)
                Assert.False(IsBlue(photo.GetPixel(10, 972)))
                Assert.True(IsBlue(photo.GetPixel(5170, 972)))
            End Using
            OnUi(Sub() Main.CheckBox左右合并.Checked = True)
            Using photo = Shoot(Main.Button主头拍照)
                ' Stacked, the height doubles to 3888; y 3870 falls in the lower, secondary half
                ' and y 10 in the main one.
                Assert.Equal(New Size(2592, 3888), photo.Size)
                Assert.False(IsBlue(photo.GetPixel(1296, 10)))
                Assert.True(IsBlue(photo.GetPixel(1296, 3870)))
            End Using
        Finally
            OnUi(Sub()
                     ' Clearing the last mode box, the camera and the tab keeps later tests from
                     ' starting with the secondary camera open.
                     Main.CheckBox左右合并.Checked = False
                     Main.CheckBox打开副摄像头.Checked = False
                     CType(Main.TabPage3.Parent, TabControl).SelectedIndex = 0
                 End Sub)
        End Try
    End Sub
End Class
