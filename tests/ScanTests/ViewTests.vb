''' <summary>
''' The preview as drawn on the screen: the camera's white sheet (1296 x 972 of the 2592 x 1944
''' frame, centred) is measured in Panel11 pixels.
''' </summary>
<Collection("App")>
Public Class ViewTests
    Private Const SheetWidth As Integer = 1296

    <Fact>
    Public Sub ZoomInStepsEnlargeThePreview()
        Ready()
        OnUi(Sub() Main.ToolStripButton适合大小.PerformClick())
        Dim before = Sheet()
        OnUi(Sub()
                 For i = 1 To 5
                     Main.ToolStripButton放大.PerformClick()
                 Next
             End Sub)
        Dim after = Sheet()
        OnUi(Sub() Main.ToolStripButton适合大小.PerformClick())
        ' Each step adds 2 % of the frame's scale: 5 steps widen the sheet by 10 % of 1296 pixels.
        Assert.InRange(after.Width - before.Width, 124, 135)
    End Sub

    <Fact>
    Public Sub DraggedCropFrameGivesAPhotoOfThatArea()
        Ready()
        Dim folder As String = OnUi(Function() Main.TextBox文件目录.Text).Replace("\", "/")
        Dim count As Integer = OnUi(Function() Main.ListView1.Items.Count)
        OnUi(Sub()
                 Main.ComboBox文件类型.SelectedIndex = 1
                 Main.ToolStripButton适合大小.PerformClick()
             End Sub)
        Dim s = Sheet()
        ' From the desk left of the sheet to inside it: half the sheet's width and height.
        Dim a As New Point(s.Left - s.Width \ 4, s.Top + s.Height \ 4)
        Dim b As New Point(s.Left + s.Width \ 4, s.Top + s.Height * 3 \ 4)
        OnUi(Sub()
                 Main.ToolStripButton裁剪.PerformClick()
                 Mouse("OnMouseDown", a)
                 Mouse("OnMouseMove", b)
                 Mouse("OnMouseUp", b)
                 Main.Button主头拍照.PerformClick()
             End Sub)
        Try
            Assert.True(WaitFor(Function() Main.ListView1.Items.Count > count), "no photo")
        Finally
            OnUi(Sub() Main.ToolStripButton裁剪.PerformClick())
        End Try
        Dim newest = New DirectoryInfo(folder).GetFiles("*.jpg").OrderBy(Function(f) f.LastWriteTime).Last()
        Using photo As New Bitmap(newest.FullName)
            Assert.InRange(photo.Width, SheetWidth \ 2 - 16, SheetWidth \ 2 + 16)
            Assert.InRange(photo.Height, 486 - 16, 486 + 16)
            Assert.True(photo.GetPixel(photo.Width \ 4, photo.Height \ 2).R < 100, "the left half is not the desk")
            Assert.True(photo.GetPixel(photo.Width * 3 \ 4, photo.Height \ 2).R > 200, "the right half is not the sheet")
        End Using
    End Sub

    ''' <summary>Waits until the camera runs at 2592 x 1944 (it may be opening again after a test).</summary>
    Private Shared Sub Ready()
        Start()
        Assert.True(WaitFor(Function() Not Main.Timer2切换.Enabled AndAlso Main.xxptr <> IntPtr.Zero AndAlso Main.mainBuf.Length = 2592 * 1944 * 3 + 1), "no full-size frame")
    End Sub

    ''' <summary>A left-button mouse event raised on Panel11 as a user's would be.</summary>
    Private Shared Sub Mouse(ByVal name As String, ByVal p As Point)
        GetType(Control).GetMethod(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Main.Panel11, {New MouseEventArgs(MouseButtons.Left, 1, p.X, p.Y, 0)})
    End Sub

    ''' <summary>The pure white sheet on the screen, along the middle row and column of Panel11.</summary>
    Private Shared Function Sheet() As Rectangle
        Threading.Thread.Sleep(500)
        Dim r As Rectangle = OnUi(Function() Main.Panel11.RectangleToScreen(Main.Panel11.ClientRectangle))
        Using shot As New Bitmap(r.Width, r.Height)
            Using g = Graphics.FromImage(shot)
                g.CopyFromScreen(r.Location, Point.Empty, r.Size)
            End Using
            Dim white = Function(x As Integer, y As Integer) shot.GetPixel(x, y).ToArgb() = Color.White.ToArgb()
            Dim xs = Enumerable.Range(0, r.Width).Where(Function(x) white(x, r.Height \ 2)).ToList()
            Dim ys = Enumerable.Range(0, r.Height).Where(Function(y) white(r.Width \ 2, y)).ToList()
            Assert.NotEmpty(xs)
            Return New Rectangle(xs.Min(), ys.Min(), xs.Max() - xs.Min() + 1, ys.Max() - ys.Min() + 1)
        End Using
    End Function
End Class
