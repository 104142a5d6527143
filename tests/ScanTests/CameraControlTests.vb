''' <summary>
''' Drives the running app's camera controls as a user would and checks the frames and photos that
''' result. Each test calls Start and waits for Main.xxptr to be set before touching anything, and
''' every control change goes through OnUi. The brightness test reads the first byte of Main.mainBuf
''' before and after moving the slider, while the resolution test changes the combo boxes, takes a
''' photo and reads the saved BMP's size.
''' </summary>
<Collection("App")>
Public Class CameraControlTests
    ''' <summary>Moves a slider as a user does: sets its value, then raises its Scroll event.</summary>
    Private Shared Sub Scroll(ByVal bar As TrackBar, ByVal value As Integer)
        bar.Value = value
        ' Setting Value alone does not raise Scroll, and OnScroll is protected, so reflection
        ' calls it to run the app's Scroll handler.
        GetType(TrackBar).GetMethod("OnScroll", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(bar, {EventArgs.Empty})
    End Sub

    <Fact>
    Public Sub BrightnessSliderBrightensTheFrames()
        Start()
        Assert.True(WaitFor(Function() Main.xxptr <> IntPtr.Zero), "no frame")
        ' A lambda, so each WaitFor poll rereads the byte from the newest frame.
        Dim corner = Function() CInt(Main.mainBuf(0))
        Dim dark As Integer = OnUi(corner)
        OnUi(Sub() Scroll(Main.TrackBar亮度, Main.TrackBar亮度.Maximum))
        ' Needs a rise of more than 30 within 5 seconds: with dark = 40 the corner must pass 70.
        Assert.True(WaitFor(Function() corner() > dark + 30, 5), "the camera did not brighten")
        OnUi(Sub() Scroll(Main.TrackBar亮度, 0))
        ' Returning to 0 must bring the corner back to within 10 of where it started.
        Assert.True(WaitFor(Function() corner() < dark + 10, 5), "the camera did not darken again")
    End Sub

    <Fact>
    Public Sub ResolutionSwitchReopensTheCameraAtThatSize()
        Start()
        Assert.True(WaitFor(Function() Main.xxptr <> IntPtr.Zero), "no frame")
        Dim folder As String = OnUi(Function() Main.TextBox文件目录.Text).Replace("\", "/")
        OnUi(Sub()
                 ' Index 0 is the BMP type that the *.bmp search below relies on.
                 Main.ComboBox文件类型.SelectedIndex = 0
                 Main.ComboBox主头分辨率.SelectedItem = "1280*960"
             End Sub)
        ' Gives the camera time to reopen at the new size before the shot.
        Threading.Thread.Sleep(3000)
        OnUi(Sub() Main.Button主头拍照.PerformClick())
        Assert.True(WaitFor(Function() Directory.GetFiles(folder, "*.bmp").Length > 0), "no photo")
        Threading.Thread.Sleep(500)
        Using img = Image.FromFile(Directory.GetFiles(folder, "*.bmp")(0))
            Assert.Equal(New Size(1280, 960), img.Size)
        End Using
        ' Restores type 1 and the full 2592*1944 size so later tests in the collection start from
        ' them.
        OnUi(Sub()
                 Main.ComboBox文件类型.SelectedIndex = 1
                 Main.ComboBox主头分辨率.SelectedItem = "2592*1944"
             End Sub)
        Threading.Thread.Sleep(3000)
    End Sub
End Class
