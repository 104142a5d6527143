Partial Public Class Scan
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Handles one main-camera frame on the UI thread. imgptr is bufo: 24bpp B,G,R, rows top-down,
    ''' stride 3 × width, with the sides swapped for RoateCount 1 and 3. The frame is kept where the
    ''' capture code reads it, a requested photo is taken, and the frame is drawn into Panel11 at the
    ''' current zoom and origin. goflag stays False meanwhile, so callback_do leaves bufo alone.
    ''' </summary>
    Private Sub 主头处理(ByVal imgptr As IntPtr, ByVal size As Integer)
        goflag = False
        Try
            If Timer2切换.Enabled = True Or imgptr = IntPtr.Zero Then Exit Sub
            If RoateCount = 1 Or RoateCount = 3 Then
                图片宽度 = ImgHeight
                图片高度 = ImgWidth
            Else
                图片宽度 = ImgWidth
                图片高度 = ImgHeight
            End If
            xxptr = imgptr

            ' mainBuf holds every frame: smart shooting compares it on each timer tick, and
            ' startWiseShoot tells the timer that a fresh one is there.
            Runtime.InteropServices.Marshal.Copy(imgptr, mainBuf, 0, 图片宽度 * 图片高度 * 3)
            If isWiseShoot Then startWiseShoot = False
            画主头预览()
            ' jiupian hands the page corners to pVal only while isGetBmp is still set.
            If Config.是否纠偏 Or isWiseShoot Then
                jiupian(imgptr, 图片宽度, 图片高度)
            End If

            ' A joined photo waits until 副头处理 has made secIMG and cleared isJoinTakePhoto.
            If isGetBmp And Not isJoinTakePhoto Then
                isGetBmp = False
                ' The date folder of naming mode 5 is the day of the shot, also past midnight.
                当前日期 = Format(Now, "yyyy-MM-dd")
                取主头图像(imgptr)
                If Config.命名方式 = 3 Then
                    BarCodeStr = GetBarCode(imgptr, 图片宽度, 图片高度)
                End If
                If isCut Then
                    AreaTakePhoto()
                Else
                    拍照()
                End If
            End If
        Finally
            goflag = True
        End Try
    End Sub

    ''' <summary>
    ''' Makes GetBmp and insertBuf for a photo. Without deskewing, a resolution entry larger than the
    ''' frame is interpolated: insertBuf gets the frame at the "W*H" size of ComboBox主头分辨率 (H*W
    ''' for RoateCount 1 and 3), and GetBmp is made from it.
    ''' </summary>
    Private Sub 取主头图像(ByVal imgptr As IntPtr)
        Dim index As Integer = ComboBox主头分辨率.Text.LastIndexOf("*")
        If Config.是否纠偏 = False And index > 0 And insertBuf IsNot Nothing Then
            Dim tw As Integer = Val(ComboBox主头分辨率.Text.Substring(0, index))
            Dim th As Integer = Val(ComboBox主头分辨率.Text.Substring(index + 1))
            If RoateCount = 1 Or RoateCount = 3 Then
                Dim t As Integer = tw
                tw = th
                th = t
            End If
            If tw > 0 And th > 0 And tw * th * 3 <= insertBuf.Length Then
                ImageInsert(imgptr, insertBuf, 图片宽度, 图片高度, tw, th)
                GetBmp = 帧位图(insertBuf, tw, th)
                Exit Sub
            End If
        End If
        GetBmp = 帧位图(mainBuf, 图片宽度, 图片高度)
    End Sub

    ''' <summary>
    ''' A 24bpp bitmap of its own holding a w × h frame of buf (stride 3 × w). libgdiplus draws a
    ''' bitmap made over outside memory in this format as blank, so the pixels are copied.
    ''' </summary>
    Private Function 帧位图(ByVal buf As Byte(), ByVal w As Integer, ByVal h As Integer) As Bitmap
        Dim bmp As New Bitmap(w, h, Imaging.PixelFormat.Format24bppRgb)
        Dim data As Imaging.BitmapData = bmp.LockBits(New Rectangle(0, 0, w, h), Imaging.ImageLockMode.WriteOnly, Imaging.PixelFormat.Format24bppRgb)
        For y As Integer = 0 To h - 1
            Runtime.InteropServices.Marshal.Copy(buf, y * w * 3, data.Scan0 + y * data.Stride, w * 3)
        Next
        bmp.UnlockBits(data)
        Return bmp
    End Function

    ''' <summary>
    ''' Draws the frame in mainBuf as 坐标变换 reads it back: a negative 图片起始X/Y is a margin in
    ''' panel pixels, a positive one the first image pixel shown; the scale is 放大倍数 percent. The
    ''' crop frame (bm_缓存, a quarter of the image size) and the zoom text are drawn over it.
    ''' </summary>
    Private Sub 画主头预览()
        If Panel11.Width <= 0 Or Panel11.Height <= 0 Then Exit Sub
        Dim z As Double = 放大倍数 / 100
        Dim x0 As Single = If(图片起始X < 0, -图片起始X, -图片起始X * z)
        Dim y0 As Single = If(图片起始Y < 0, -图片起始Y, -图片起始Y * z)
        Using target As Graphics = Panel11.CreateGraphics(), buffer As BufferedGraphics = BufferedGraphicsManager.Current.Allocate(target, Panel11.ClientRectangle)
            Dim g As Graphics = buffer.Graphics
            g.Clear(Panel11.BackColor)
            Using frame As Bitmap = 帧位图(mainBuf, 图片宽度, 图片高度)
                g.DrawImage(frame, x0, y0, CSng(图片宽度 * z), CSng(图片高度 * z))
            End Using
            If isCut And bm_缓存 IsNot Nothing Then
                g.DrawImage(bm_缓存, x0, y0, CSng(bm_缓存.Width * 4 * z), CSng(bm_缓存.Height * 4 * z))
            End If
            If 临时文字 <> "" And GetTickCount() - 临时文字时间 < 1000 Then
                g.DrawString(临时文字, Me.Font, Brushes.Red, 10, 10)
            End If
            buffer.Render()
        End Using
    End Sub

    ''' <summary>
    ''' Dragging on the preview. Outside crop mode it pans the view on each axis where the image
    ''' is larger than the panel. In crop mode it draws a new frame (dragResize 0), moves one of
    ''' the eight handles (1 to 8, clockwise from the top) or the whole frame (9), in quarter-scale
    ''' image pixels as Panel11_MouseDown works them out.
    ''' </summary>
    Private Sub 处理鼠标移动(ByVal e As MouseEventArgs)
        If Not isCut Then
            If 图片起始X >= 0 Then
                图片起始X = Math.Max(0, Math.Min(图片起始X - (e.X - 上次坐标.X) * 100 / 放大倍数, 图片宽度 - Panel11.Width * 100 / 放大倍数))
            End If
            If 图片起始Y >= 0 Then
                图片起始Y = Math.Max(0, Math.Min(图片起始Y - (e.Y - 上次坐标.Y) * 100 / 放大倍数, 图片高度 - Panel11.Height * 100 / 放大倍数))
            End If
            上次坐标 = e.Location
            Exit Sub
        End If

        Dim x As Integer = e.X
        Dim y As Integer = e.Y
        坐标变换(x, y, RoateCount)
        x = x / 4
        y = y / 4
        If dragResize = 0 Then
            Dim x1 As Integer = 上次坐标.X
            Dim y1 As Integer = 上次坐标.Y
            坐标变换(x1, y1, RoateCount)
            point1_rec = New Point(x1 / 4, y1 / 4)
            point2_rec = New Point(x, y)
            ' Kept with a top-left origin and positive size, as Panel11_MouseUp makes it, so a frame
            ' dragged up or left is drawn while it is dragged.
            RcDraw = New Rectangle(Math.Min(point1_rec.X, point2_rec.X), Math.Min(point1_rec.Y, point2_rec.Y), Math.Abs(point2_rec.X - point1_rec.X), Math.Abs(point2_rec.Y - point1_rec.Y))
        Else
            Dim dx As Integer = x - Drag_X
            Dim dy As Integer = y - Drag_Y
            If dragResize = 9 Then
                RcDraw.X += dx
                RcDraw.Y += dy
            End If
            If dragResize = 1 Or dragResize = 2 Or dragResize = 8 Then
                RcDraw.Y += dy
                RcDraw.Height -= dy
            End If
            If dragResize = 4 Or dragResize = 5 Or dragResize = 6 Then
                RcDraw.Height += dy
            End If
            If dragResize = 6 Or dragResize = 7 Or dragResize = 8 Then
                RcDraw.X += dx
                RcDraw.Width -= dx
            End If
            If dragResize = 2 Or dragResize = 3 Or dragResize = 4 Then
                RcDraw.Width += dx
            End If
            Drag_X = x
            Drag_Y = y
            RcDraw.X = Math.Max(0, Math.Min(RcDraw.X, 图片宽度 \ 4 - RcDraw.Width))
            RcDraw.Y = Math.Max(0, Math.Min(RcDraw.Y, 图片高度 \ 4 - RcDraw.Height))
            设置裁边手柄()
        End If
        画裁边框()
    End Sub

    Private Sub DoSecCamTakePhoto(ByVal sender As Object, ByVal e As EventArgs)
        副头拍照()
    End Sub

    Private Sub BeginCut(ByVal sender As Object, ByVal e As EventArgs)
        AreaTakePhoto()
    End Sub

    Private Sub 按扫描(ByVal sender As Object, ByVal e As EventArgs)
        Button主头拍照_Click(sender, e)
    End Sub
End Class
