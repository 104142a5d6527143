''' <summary>
''' Starts the app and checks that a frame reaches the preview, ComboBox主摄像头 lists two cameras and
''' 2592*1944 is offered.
''' </summary>
<Collection("App")>
Public Class StartTests
    <Fact>
    Public Sub StartFindsTheCamerasAndShowsFrames()
        Start()
        Assert.True(WaitFor(Function() Main.xxptr <> IntPtr.Zero), "no frame reached the preview")
        Assert.Equal(2, OnUi(Function() Main.ComboBox主摄像头.Items.Count))
        Assert.Contains("2592*1944", OnUi(Function() Main.ComboBox主头分辨率.Items.Cast(Of Object).Select(Function(i) CStr(i)).ToList()))
    End Sub
End Class
