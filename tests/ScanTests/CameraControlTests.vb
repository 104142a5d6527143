<Collection("App")>
Public Class CameraControlTests
    ''' <summary>Moves a slider as a user does: sets its value, then raises its Scroll event.</summary>
    Private Shared Sub Scroll(ByVal bar As TrackBar, ByVal value As Integer)
        bar.Value = value
        GetType(TrackBar).GetMethod("OnScroll", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(bar, {EventArgs.Empty})
    End Sub

    <Fact>
    Public Sub BrightnessSliderBrightensTheFrames()
        Start()
        Assert.True(WaitFor(Function() Main.xxptr <> IntPtr.Zero), "no frame")
        Dim corner = Function() CInt(Main.mainBuf(0))
        Dim dark As Integer = OnUi(corner)
        OnUi(Sub() Scroll(Main.TrackBar亮度, Main.TrackBar亮度.Maximum))
        Assert.True(WaitFor(Function() corner() > dark + 30, 5), "the camera did not brighten")
        OnUi(Sub() Scroll(Main.TrackBar亮度, 0))
        Assert.True(WaitFor(Function() corner() < dark + 10, 5), "the camera did not darken again")
    End Sub
End Class
