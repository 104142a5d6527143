''' <summary>
''' Clicks Button主头拍照 with ComboBox文件类型 at index 1 and non-numeric XDPI text, then checks that a
''' thumbnail is added, Config.XDPI shows again and the folder holds a 2592-pixel-wide JPG.
''' </summary>
<Collection("App")>
Public Class PhotoTests
    <Fact>
    Public Sub PhotoButtonSavesTheFrameAsJpg()
        Start()
        Assert.True(WaitFor(Function() Main.xxptr <> IntPtr.Zero), "no frame")
        Dim folder As String = OnUi(Function() Main.TextBox文件目录.Text)
        Dim before As Integer = OnUi(Function() Main.ListView1.Items.Count)
        Dim dpi As Integer = OnUi(Function() Main.Config.XDPI)
        ' Text pasted into the DPI box that is no number gives the box its DPI back.
        OnUi(Sub()
                 Main.ComboBox文件类型.SelectedIndex = 1
                 Main.TextBoxXDPI.Text = "ab"
                 Main.Button主头拍照.PerformClick()
             End Sub)
        ' The growing thumbnail list is the sign the photo is done, so the folder is searched only
        ' after it.
        Assert.True(WaitFor(Function() Main.ListView1.Items.Count > before), "no thumbnail added")
        Assert.Equal(CStr(dpi), OnUi(Function() Main.TextBoxXDPI.Text))
        Dim saved = Directory.GetFiles(folder.Replace("\", "/"), "*.jpg")
        Assert.NotEmpty(saved)
        Using img = Image.FromFile(saved(0))
            Assert.Equal(2592, img.Width)
        End Using
    End Sub
End Class
