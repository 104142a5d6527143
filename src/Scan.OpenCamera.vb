' Opens the main and secondary camera previews for the Scan form, picks the scan DPI for the
' chosen main-camera resolution, and handles mouse work on two panels: dragging the secondary
' preview panel, and drawing, moving and resizing a crop rectangle. OpenCamera first derives h_dpi
' and v_dpi from the frame's pixel count, then refines them from device flags and the resolution
' combo box, sizes the shared frame buffers and starts the preview with a callback. The crop
' handlers share RcDraw, the eight handle rectangles, dragResize and isDragRcDraw. MouseDown picks
' a handle, MouseUp normalizes a freshly drawn box and calls 设置裁边手柄 to place the handles, and
' MouseMove picks the hover cursor once handles exist. PdfEncrypt password-protects a saved PDF
' after a dialog.
Imports System.IO
Imports System.Drawing.Imaging
Imports Spire.Pdf
Imports Spire.Pdf.Security
Partial Public Class Scan
    Inherits Form

#Region "打开第一个摄像头 "
    ''' <summary>
    ''' Stores the requested size in ImgWidth and ImgHeight, settles the DPI, grows buffers when
    ''' needed, and returns previewDeviceA's result unchanged. When catch mode is on, ImgWidth and
    ''' ImgHeight leave this method holding the catch region size rather than w and h.
    ''' </summary>
    Private Function OpenCamera(ByVal id As Integer, ByVal format As Integer, ByVal w As Integer, ByVal h As Integer) As Integer
        ImgWidth = w
        ImgHeight = h
        ' The DPI is first chosen by the exact pixel count w*h. With Config.isE1000 = 1 the paired
        ' cases use a slightly lower value, and any count not listed falls to 215.
        If ImgWidth * ImgHeight = 7990272 Then
            If Config.isE1000 = 1 Then
                h_dpi = 254
                v_dpi = 254
            Else
                h_dpi = 270
                v_dpi = 270
            End If
            ' Only the first of these three strings found in the combo list is tested against the
            ' selection. The later ElseIf branches run only when the earlier strings are absent
            ' from the list.
            If ComboBox主头分辨率.Items.Contains("3672*2856") Then
                If ComboBox主头分辨率.SelectedItem.ToString() = "3672*2856" Then
                    h_dpi = 270
                    v_dpi = 270
                End If
            ElseIf ComboBox主头分辨率.Items.Contains("4000*3000") Then
                If ComboBox主头分辨率.SelectedItem.ToString() = "4000*3000" Then
                    h_dpi = 270
                    v_dpi = 270
                End If
            ElseIf ComboBox主头分辨率.Items.Contains("4208*3156") Then
                If ComboBox主头分辨率.SelectedItem.ToString() = "4208*3156" Then
                    h_dpi = 270
                    v_dpi = 270
                End If
            End If
        ElseIf ImgWidth * ImgHeight = 5038848 Then
            If Config.isE1000 = 1 Then
                h_dpi = 206
                v_dpi = 206
            Else
                h_dpi = 215
                v_dpi = 215
            End If
        ElseIf ImgWidth * ImgHeight = 3145728 Then
            If Config.isE1000 = 1 Then
                h_dpi = 161
                v_dpi = 161
            Else
                h_dpi = 170
                v_dpi = 170
            End If
        ElseIf ImgWidth * ImgHeight = 2073600 Then
            h_dpi = 159
            v_dpi = 159
        ElseIf ImgWidth * ImgHeight = 1920000 Then
            If Config.isE1000 = 1 Then
                h_dpi = 128
                v_dpi = 128
            Else
                h_dpi = 133
                v_dpi = 133
            End If
        ElseIf ImgWidth * ImgHeight = 1228800 Then
            If Config.isE1000 = 1 Then
                h_dpi = 102
                v_dpi = 102
            Else
                h_dpi = 106
                v_dpi = 106
            End If
        ElseIf ImgWidth * ImgHeight = 921600 Then
            h_dpi = 106
            v_dpi = 106
        ElseIf ImgWidth * ImgHeight = 786432 Then
            If Config.isE1000 = 1 Then
                h_dpi = 82
                v_dpi = 82
            Else
                h_dpi = 85
                v_dpi = 85
            End If
        ElseIf ImgWidth * ImgHeight = 480000 Then
            h_dpi = 67
            v_dpi = 67
        ElseIf ImgWidth * ImgHeight = 307200 Then
            h_dpi = 53
            v_dpi = 53
        ElseIf ImgWidth * ImgHeight = 13128960 Then
            h_dpi = 346
            v_dpi = 346
        ElseIf ImgWidth * ImgHeight = 15925248 Then
            h_dpi = 350
            v_dpi = 350
        ElseIf ImgWidth * ImgHeight = 16277376 Then
            h_dpi = 350
            v_dpi = 350
        Else
            h_dpi = 215
            v_dpi = 215
        End If

        ' is1200, is1300 and is2400 are queried with the id argument, while the flags below use
        ' myMainCam.id, and is200to500 uses mySecCam.id.
        is1200 = 只判PID功能(id, 1)
        is1300 = 只判PID功能(id, 3)
        is2400 = 只判PID功能(id, 6)
        ' Set1200or1300 runs once is1200, is1300 and is2400 are set; the insertBuf sizing further
        ' down also branches on these flags.
        Set1200or1300()
        is500to800 = 只判PID功能(myMainCam.id, 2)
        is500to1000 = 只判PID功能(myMainCam.id, 5)
        is1300to2000 = 只判PID功能(myMainCam.id, 7)
        is1300to2200 = 只判PID功能(myMainCam.id, 9)
        is800to1800 = 只判PID功能(myMainCam.id, 8)
        is800to2000 = 只判PID功能(myMainCam.id, 18)
        is800to2500 = 只判PID功能(myMainCam.id, 10)
        is800to2600 = 只判PID功能(myMainCam.id, 19)
        is800to2200 = 只判PID功能(myMainCam.id, 21)
        is800to3000 = 只判PID功能(myMainCam.id, 23)
        is500to1200 = 只判PID功能(myMainCam.id, 11)
        is500to1300 = 只判PID功能(myMainCam.id, 12)
        is500to1400 = 只判PID功能(myMainCam.id, 20)
        is500to1600 = 只判PID功能(myMainCam.id, 17)
        is500to2000 = 只判PID功能(myMainCam.id, 22)
        is800to1500 = 只判PID功能(myMainCam.id, 13)
        is800to1700 = 只判PID功能(myMainCam.id, 14)
        is200to500 = 只判PID功能(mySecCam.id, 16)

        ' The blocks from here on override the pixel-count result, and a later block overrides an
        ' earlier one.
        If myMainCam.maxWidth = 3264 AndAlso ComboBox主头分辨率.SelectedIndex = 0 Then
            ' For a 3264-wide main camera at the first resolution entry, E1000 mode wins over the
            ' PID flags, then is1200, then is1300, else 305.
            If Config.isE1000 = 1 Then
                h_dpi = 295
                v_dpi = 295
            ElseIf is1200 Then
                h_dpi = 315
                v_dpi = 315
            ElseIf is1300 Then
                h_dpi = 325
                v_dpi = 325
            Else
                h_dpi = 305
                v_dpi = 305
            End If
        End If

        ' Both 4208 and 4160 maximum widths get 350 at the first entry.
        If (myMainCam.maxWidth = 4208 Or myMainCam.maxWidth = 4160) AndAlso ComboBox主头分辨率.SelectedIndex = 0 Then
            h_dpi = 350
            v_dpi = 350
        End If

        If myMainCam.maxWidth = 2592 Then
            If ComboBox主头分辨率.SelectedIndex = 0 And is500to800 Then
                h_dpi = 305
                v_dpi = 305
            End If
            ' This test also matches index 0, so with is500to1000 set the value is 305 at either
            ' of the first two entries, whatever the test above did.
            If ComboBox主头分辨率.SelectedIndex < 2 And is500to1000 Then
                h_dpi = 305
                v_dpi = 305
            End If
        End If

        ' 4608 and 4656 both get 360 at either of the first two entries.
        If myMainCam.maxWidth = 4608 AndAlso (ComboBox主头分辨率.SelectedIndex = 0 Or ComboBox主头分辨率.SelectedIndex = 1) Then
            h_dpi = 360
            v_dpi = 360
        End If

        If myMainCam.maxWidth = 4656 AndAlso (ComboBox主头分辨率.SelectedIndex = 0 Or ComboBox主头分辨率.SelectedIndex = 1) Then
            h_dpi = 360
            v_dpi = 360
        End If

        ' Only indexes 0 to 2 change the value here (350, 330, 320); any other index keeps what
        ' the blocks above set.
        If myMainCam.maxWidth = 3840 Then
            If ComboBox主头分辨率.SelectedIndex = 0 Then
                h_dpi = 350
                v_dpi = 350
            ElseIf ComboBox主头分辨率.SelectedIndex = 1 Then
                h_dpi = 330
                v_dpi = 330
            ElseIf ComboBox主头分辨率.SelectedIndex = 2 Then
                h_dpi = 320
                v_dpi = 320
            End If
        End If

        ' Published only after every override, so Config and the two text boxes agree with the
        ' final h_dpi and v_dpi.
        Config.XDPI = h_dpi
        Config.YDPI = v_dpi
        TextBoxXDPI.Text = CStr(h_dpi)
        TextBoxYDPI.Text = CStr(v_dpi)

        Dim t As Integer
        ' Buffers only grow: they are rebuilt when the new frame area exceeds the largest area
        ' seen so far. Switching to a smaller resolution therefore reuses the larger arrays and
        ' the larger GetBmp. ReDim x(n) gives n+1 elements.
        If maxWidthConnet * maxHeighConnet < ImgWidth * ImgHeight Then
            maxWidthConnet = ImgWidth
            maxHeighConnet = ImgHeight
            ReDim CMP_SRC(ImgHeight * ImgWidth)
            ReDim CMP_BUF(ImgHeight * ImgWidth)
            ' insertBuf is sized first by frame area and then by PID flag. Within each area the
            ' first flag that is set wins, in the order written, and any area not listed gets
            ' three bytes per pixel.
            If ImgHeight * ImgWidth = 7990272 Then
                If is800to3000 Then
                    ReDim insertBuf(90136032)
                ElseIf is800to2600 Then
                    ReDim insertBuf(78004224)
                ElseIf is800to2500 Then
                    ReDim insertBuf(75168000)
                ElseIf is2400 Then
                    ReDim insertBuf(res2400W * res2400H * 3)
                ElseIf is800to2200 Then
                    ReDim insertBuf(66101280)
                ElseIf is800to2000 Then
                    ReDim insertBuf(61968384)
                ElseIf is800to1800 Then
                    ReDim insertBuf(60092928)
                ElseIf is800to1500 Then
                    ReDim insertBuf(45158400)
                ElseIf is800to1700 Then
                    ReDim insertBuf(51122400)
                ElseIf is1200 Or is1300 Then
                    ReDim insertBuf(width12or13 * heigh12or13 * 3)
                Else
                    ReDim insertBuf(31461696)
                End If
            ElseIf ImgHeight * ImgWidth = 5038848 Then
                If is500to2000 Then
                    ReDim insertBuf(61968384)
                ElseIf is500to1600 Then
                    ReDim insertBuf(47775744)
                ElseIf is500to800 Then
                    ReDim insertBuf(23970816)
                ElseIf is500to1000 Then
                    ReDim insertBuf(36000000)
                ElseIf is500to1200 Then
                    ReDim insertBuf(36000000)
                ElseIf is500to1300 Then
                    ReDim insertBuf(39841344)
                ElseIf is500to1400 Then
                    ReDim insertBuf(41990400)
                Else
                    ReDim insertBuf(15116544)
                End If
            ElseIf ImgHeight * ImgWidth = 13280448 Then
                ReDim insertBuf(66101280)
            ElseIf ImgHeight * ImgWidth = 12979200 Then
                ReDim insertBuf(66101280)
            ElseIf ImgHeight * ImgWidth = 15925248 Then
                ReDim insertBuf(63169920)
            ElseIf ImgHeight * ImgWidth = 16277376 Then
                ReDim insertBuf(63169920)
            ElseIf ImgHeight * ImgWidth = 11059200 Then
                ReDim insertBuf(53934336)
            ElseIf ImgHeight * ImgWidth = 1920000 Then
                ReDim insertBuf(15116544)
            ElseIf ImgHeight * ImgWidth <> 1920000 Then
                ReDim insertBuf(ImgWidth * ImgHeight * 3)
            End If
            ReDim jiupian_buf_tmp(ImgHeight * ImgWidth)
            GetBmp = New Bitmap(ImgWidth, ImgHeight, PixelFormat.Format24bppRgb)
            ' mainBuf and quiseBuf hold three bytes per pixel, matching the 24-bit GetBmp.
            ReDim mainBuf(ImgHeight * ImgWidth * 3)
            ReDim quiseBuf(ImgHeight * ImgWidth * 3)
            ' The callback delegate is created once and kept in the field, so the same instance is
            ' handed to previewDeviceA on every open.
            If Not isSetCallback Then
                isSetCallback = True
                callback = New CamCallFunc(AddressOf callback_do)
            End If
            bufo = getbuf(ImgWidth * ImgHeight * 3 - 1)
        End If

        ' isCatchImg here still holds the value from the previous open, since it is recomputed
        ' only after the preview starts. isWaitCatchImg is cleared again below once the catch
        ' region is set.
        If isCatchImg Then
            isWaitCatchImg = True
        End If

        t = previewDeviceA(id, 1, ImgWidth, ImgHeight, callback, 19910508)

        ' InitKeyBoard runs only while keycallbak is Nothing.
        If keycallbak Is Nothing Then
            InitKeyBoard()
        End If

        ' Recomputed from myMainCam.id after the preview has started; the next call's check at the
        ' top of this block sees this value.
        isCatchImg = 只判PID功能(myMainCam.id, 4)

        If isCatchImg Then
            SetCatchImgParameter()
            ' Each catch value scales its dimension by 倍数/200, with a divide by 4 and a multiply
            ' back by 4 around the scaling. For example, ImgWidth 2000 with img_w_Catch倍数 100
            ' gives 50000, then 250, then 1000.
            img_w_Catch = ImgWidth * img_w_Catch倍数 / 4
            img_w_Catch = img_w_Catch / 200
            img_w_Catch = img_w_Catch * 4
            img_h_Catch = ImgHeight * img_h_Catch倍数 / 4
            img_h_Catch = img_h_Catch / 200
            img_h_Catch = img_h_Catch * 4
            startx_Catch = ImgWidth * startx_Catch倍数 / 4
            startx_Catch = startx_Catch / 200
            startx_Catch = startx_Catch * 4
            starty_Catch = ImgHeight * starty_Catch倍数 / 4
            starty_Catch = starty_Catch / 200
            starty_Catch = starty_Catch * 4
            ' From here on, ImgWidth and ImgHeight describe the catch region, not the camera
            ' frame.
            ImgWidth = img_w_Catch
            ImgHeight = img_h_Catch
            isWaitCatchImg = False
        End If
        Return t
    End Function
#End Region

#Region "打开副摄像头 "
    ''' <summary>
    ''' On every call, builds a new callback2 delegate and secondary buffers of three bytes per
    ''' pixel for w by h. It then starts the preview with mySecCam.id and mySecCam.videoMode and
    ''' returns the device result.
    ''' </summary>
    Private Function OpenCamera2(ByVal id As Integer, ByVal format As Integer, ByVal w As Integer, ByVal h As Integer) As Integer
        Dim t As Integer
        callback2 = New CamCallFunc(AddressOf callback_do2)
        bufo2 = getbuf2(w * h * 3)
        ReDim secBuf(w * h * 3)
        t = previewDeviceB(mySecCam.id, mySecCam.videoMode, w, h, callback2, 19910508)
        Return t
    End Function
#End Region

#Region "拖动副摄像头窗体"
    ''' <summary>
    ''' Records the grab point inside Panel10; the move handler uses it as the offset so the panel
    ''' follows the cursor.
    ''' </summary>
    Private Sub Panel10_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Panel10.MouseDown
        If e.Button = MouseButtons.Left Then
            pIsDown = True
            Lx = e.X
            Ly = e.Y
        End If
    End Sub
    Private Sub Panel10_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Panel10.MouseMove
        If e.Button = MouseButtons.Left And pIsDown Then
            ' Moves by the cursor's offset from the grab point recorded on MouseDown.
            Panel10.Top = Panel10.Top + e.Y - Ly
            Panel10.Left = Panel10.Left + e.X - Lx
            Config.secCamTop = Panel10.Top
            Config.secCamLeft = Panel10.Left


            Dim t_Width As Integer
            Dim t_Height As Integer


            ' t_Width and t_Height are how far 图片起始X and 图片起始Y lie below zero, or 0 when they are
            ' not negative.
            If 图片起始X >= 0 Then
                t_Width = 0
            Else
                t_Width = -图片起始X
            End If
            If 图片起始Y >= 0 Then
                t_Height = 0
            Else
                t_Height = -图片起始Y
            End If


            ' The clamps run in order and a later one wins. First the panel's bottom edge may not
            ' rise above Panel11.Top + t_Height, then the panel is kept inside Panel11. For
            ' example, with Panel11 at Top 0 and Height 500, a 100-high Panel10 dragged to Top 450
            ' ends at 400.
            If Panel10.Top + Panel10.Height < Panel11.Top + t_Height Then
                Panel10.Top = Panel11.Top + t_Height
            End If

            If Panel10.Top < Panel11.Top Then
                Panel10.Top = Panel11.Top
            End If

            If Panel10.Top + Panel10.Height > Panel11.Top + Panel11.Height Then
                Panel10.Top = Panel11.Top + Panel11.Height - Panel10.Height
            End If

            ' Same order for the horizontal axis, using t_Width.
            If Panel10.Left + Panel10.Width < Panel11.Left + t_Width Then
                Panel10.Left = Panel11.Left + t_Width
            End If

            If Panel10.Left < Panel11.Left Then
                Panel10.Left = Panel11.Left
            End If

            If Panel10.Left + Panel10.Width > Panel11.Left + Panel11.Width Then
                Panel10.Left = Panel11.Left + Panel11.Width - Panel10.Width
            End If
        End If
    End Sub

    Private Sub Panel10_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Panel10.MouseUp
        If e.Button = MouseButtons.Left Then
            pIsDown = False
        End If
    End Sub
#End Region

    '拖动剪切

    Private Sub Panel11_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Panel11.MouseDown

        ' Panel11 takes focus on every press, in crop mode or not.
        Panel11.Focus()

        If e.Button = Windows.Forms.MouseButtons.Left Then
            上次坐标 = e.Location

            左键按下 = True

            ' A press in crop mode decides what the drag will do. dragResize 1 to 8 names a
            ' handle, clockwise from the top middle; 9 means moving the whole box, and 0 means
            ' starting a new box.
            If isCut Then

                Dim ReX, ReY As Integer
                ReX = e.X
                ReY = e.Y

                坐标变换(ReX, ReY, RoateCount)

                ' Scales the rotated panel point down by 4 into the space that RcDraw and the
                ' handles use. The Double quotient is rounded back to Integer, so 10 becomes 2.5
                ' and then 2.
                ReX = (ReX / 4)
                ReY = (ReY / 4)


                ' Hit tests use strict comparisons, so only points strictly inside a 4-by-4 handle
                ' count. The first handle in this order that matches wins.
                If ReX > top_rec.X And ReX < top_rec.X + 4 And ReY > top_rec.Y And ReY < top_rec.Y + 4 Then
                    dragResize = 1
                    isDragRcDraw = True

                    Drag_X = ReX
                    Drag_Y = ReY

                ElseIf ReX > TopRight_rec.X And ReX < TopRight_rec.X + 4 And ReY > TopRight_rec.Y And ReY < TopRight_rec.Y + 4 Then
                    dragResize = 2
                    isDragRcDraw = True

                    Drag_X = ReX
                    Drag_Y = ReY

                ElseIf ReX > Right_rec.X And ReX < Right_rec.X + 4 And ReY > Right_rec.Y And ReY < Right_rec.Y + 4 Then
                    dragResize = 3
                    isDragRcDraw = True

                    Drag_X = ReX
                    Drag_Y = ReY

                ElseIf ReX > BottomRight_rec.X And ReX < BottomRight_rec.X + 4 And ReY > BottomRight_rec.Y And ReY < BottomRight_rec.Y + 4 Then
                    dragResize = 4
                    isDragRcDraw = True

                    Drag_X = ReX
                    Drag_Y = ReY

                ElseIf ReX > Bottom_rec.X And ReX < Bottom_rec.X + 4 And ReY > Bottom_rec.Y And ReY < Bottom_rec.Y + 4 Then
                    dragResize = 5
                    isDragRcDraw = True

                    Drag_X = ReX
                    Drag_Y = ReY

                ElseIf ReX > BottomLeft_rec.X And ReX < BottomLeft_rec.X + 4 And ReY > BottomLeft_rec.Y And ReY < BottomLeft_rec.Y + 4 Then
                    dragResize = 6
                    isDragRcDraw = True

                    Drag_X = ReX
                    Drag_Y = ReY

                ElseIf ReX > Left_rec.X And ReX < Left_rec.X + 4 And ReY > Left_rec.Y And ReY < Left_rec.Y + 4 Then
                    dragResize = 7
                    isDragRcDraw = True

                    Drag_X = ReX
                    Drag_Y = ReY

                ElseIf ReX > TopLeft_rec.X And ReX < TopLeft_rec.X + 4 And ReY > TopLeft_rec.Y And ReY < TopLeft_rec.Y + 4 Then

                    dragResize = 8
                    isDragRcDraw = True

                    Drag_X = ReX
                    Drag_Y = ReY

                ElseIf (ReX > RcDraw.X And ReX < RcDraw.X + RcDraw.Width And ReY > RcDraw.Y And ReY < RcDraw.Y + RcDraw.Height) = False Then
                    '如果不在 十字方框内，而是外面，关闭十字方框拖动功能，重新拉框
                    isDragRcDraw = False
                    dragResize = 0

                Else
                    ' Inside RcDraw but on no handle: drag the whole box.
                    dragResize = 9
                    isDragRcDraw = True

                    Drag_X = ReX
                    Drag_Y = ReY

                End If


                ' Opposite handles share a cursor file. A box move (9) or a new box (0) leaves the
                ' cursor as it was.
                If dragResize = 1 Or dragResize = 5 Then
                    myCursor = GetCutCursor("size4_il.cur")
                    Me.Cursor = myCursor

                ElseIf dragResize = 2 Or dragResize = 6 Then
                    myCursor = GetCutCursor("size1_il.cur")
                    Me.Cursor = myCursor

                ElseIf dragResize = 3 Or dragResize = 7 Then
                    myCursor = GetCutCursor("size3_il.cur")
                    Me.Cursor = myCursor

                ElseIf dragResize = 4 Or dragResize = 8 Then
                    myCursor = GetCutCursor("size2_il.cur")
                    Me.Cursor = myCursor


                End If


            End If
        End If
    End Sub

    Private Sub Panel11_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Panel11.MouseEnter
        If isCut Then
            ' Restores the last cursor chosen by the crop handlers.
            Me.Cursor = myCursor
        End If
    End Sub

    Private Sub Panel11_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Panel11.MouseLeave
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Cursors loaded from disk, keyed by file name, so each file is read once per form.
    ''' </summary>
    Private cutCursorCache As New Dictionary(Of String, Cursor)

    Private Function GetCutCursor(ByVal fileName As String) As Cursor
        Dim c As Cursor = Nothing
        If Not cutCursorCache.TryGetValue(fileName, c) Then
            ' Loads from the Cursors folder beside the program. If the constructor throws, nothing
            ' is cached and the next call tries the file again.
            c = New Cursor(My.Application.Info.DirectoryPath & "\Cursors\" & fileName)
            cutCursorCache(fileName) = c
        End If
        Return c
    End Function

    Private Sub Panel11_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Panel11.MouseMove
        If e.Button = Windows.Forms.MouseButtons.Left And 左键按下 Then
            处理鼠标移动(e)

        End If


        ' Hover cursors are chosen only when no button drag is active and all eight handles have a
        ' width, which holds once 设置裁边手柄 has run.
        If isCut And 左键按下 = False And top_rec.Width > 0 And TopRight_rec.Width > 0 And Right_rec.Width > 0 And BottomRight_rec.Width > 0 And Bottom_rec.Width > 0 And BottomLeft_rec.Width > 0 And Left_rec.Width > 0 And TopLeft_rec.Width > 0 Then

            Dim ReX, ReY As Integer

            ReX = e.X
            ReY = e.Y
            坐标变换(ReX, ReY, RoateCount)

            ' Same scaling and rounding as in MouseDown, so hover and press agree on which handle
            ' is hit.
            ReX = (ReX / 4)
            ReY = (ReY / 4)


            ' Each handle's cursor file matches the one MouseDown sets for the same handle.
            If ReX > top_rec.X And ReX < top_rec.X + 4 And ReY > top_rec.Y And ReY < top_rec.Y + 4 Then
                myCursor = GetCutCursor("size4_il.cur")
                Me.Cursor = myCursor

            ElseIf ReX > TopRight_rec.X And ReX < TopRight_rec.X + 4 And ReY > TopRight_rec.Y And ReY < TopRight_rec.Y + 4 Then
                myCursor = GetCutCursor("size1_il.cur")
                Me.Cursor = myCursor

            ElseIf ReX > Right_rec.X And ReX < Right_rec.X + 4 And ReY > Right_rec.Y And ReY < Right_rec.Y + 4 Then
                myCursor = GetCutCursor("size3_il.cur")
                Me.Cursor = myCursor

            ElseIf ReX > BottomRight_rec.X And ReX < BottomRight_rec.X + 4 And ReY > BottomRight_rec.Y And ReY < BottomRight_rec.Y + 4 Then
                myCursor = GetCutCursor("size2_il.cur")
                Me.Cursor = myCursor

            ElseIf ReX > Bottom_rec.X And ReX < Bottom_rec.X + 4 And ReY > Bottom_rec.Y And ReY < Bottom_rec.Y + 4 Then
                myCursor = GetCutCursor("size4_il.cur")
                Me.Cursor = myCursor

            ElseIf ReX > BottomLeft_rec.X And ReX < BottomLeft_rec.X + 4 And ReY > BottomLeft_rec.Y And ReY < BottomLeft_rec.Y + 4 Then
                myCursor = GetCutCursor("size1_il.cur")
                Me.Cursor = myCursor


            ElseIf ReX > Left_rec.X And ReX < Left_rec.X + 4 And ReY > Left_rec.Y And ReY < Left_rec.Y + 4 Then
                myCursor = GetCutCursor("size3_il.cur")
                Me.Cursor = myCursor


            ElseIf ReX > TopLeft_rec.X And ReX < TopLeft_rec.X + 4 And ReY > TopLeft_rec.Y And ReY < TopLeft_rec.Y + 4 Then
                myCursor = GetCutCursor("size2_il.cur")
                Me.Cursor = myCursor

            ElseIf (ReX > RcDraw.X And ReX < RcDraw.X + RcDraw.Width And ReY > RcDraw.Y And ReY < RcDraw.Y + RcDraw.Height) Then
                myCursor = Cursors.SizeAll
                Me.Cursor = myCursor
            Else

                myCursor = GetCutCursor("cross_il.cur")
                Me.Cursor = myCursor


            End If
        End If
    End Sub

    Private Sub Panel11_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Panel11.MouseUp
        With e
            If e.Button = Windows.Forms.MouseButtons.Left Then
                左键按下 = False
            End If
        End With

        ' Only a freshly drawn box is normalized here. After a move or resize, isDragRcDraw stays
        ' True and the box and handles are left as they are.
        If isCut And isDragRcDraw = False Then
            myCursor = GetCutCursor("cross_il.cur")
            Me.Cursor = myCursor

            ' point1_rec and point2_rec are the two drag corners. Each case puts the smaller X and
            ' Y into RcDraw's origin and makes the size positive; for example, point1 (50,80) and
            ' point2 (20,30) give origin (20,30). When point1 is above and left of point2, no case
            ' applies and RcDraw is kept.
            If point1_rec.X < point2_rec.X And point1_rec.Y > point2_rec.Y Then
                RcDraw.X = point1_rec.X
                RcDraw.Y = point2_rec.Y

                RcDraw.Width = Math.Abs(RcDraw.Width)
                RcDraw.Height = Math.Abs(RcDraw.Height)
            End If

            If point1_rec.X > point2_rec.X And point1_rec.Y < point2_rec.Y Then
                RcDraw.X = point2_rec.X
                RcDraw.Y = point1_rec.Y

                RcDraw.Width = Math.Abs(RcDraw.Width)
                RcDraw.Height = Math.Abs(RcDraw.Height)
            End If

            If point1_rec.X > point2_rec.X And point1_rec.Y > point2_rec.Y Then
                RcDraw.X = point2_rec.X
                RcDraw.Y = point2_rec.Y

                RcDraw.Width = Math.Abs(RcDraw.Width)
                RcDraw.Height = Math.Abs(RcDraw.Height)
            End If

            设置裁边手柄()
        End If
    End Sub

    ''' <summary>
    ''' Places eight 4-by-4 handles around RcDraw. Left and top handles start 4 units before the
    ''' edge, right and bottom ones start on it, and middle handles are centred with round(size/2) -
    ''' 2. For example, RcDraw (100,50,40,20) puts top_rec at (118,46), Right_rec at (140,58) and
    ''' BottomLeft_rec at (96,70).
    ''' </summary>
    Private Sub 设置裁边手柄()
        top_rec.X = CInt(Math.Round(RcDraw.Width / 2)) - 2 + RcDraw.X
        top_rec.Y = RcDraw.Y - 4
        top_rec.Width = 4
        top_rec.Height = 4

        TopRight_rec.X = RcDraw.X + RcDraw.Width
        TopRight_rec.Y = RcDraw.Y - 4
        TopRight_rec.Width = 4
        TopRight_rec.Height = 4

        Right_rec.X = RcDraw.X + RcDraw.Width
        Right_rec.Y = RcDraw.Y + CInt(Math.Round(RcDraw.Height / 2)) - 2
        Right_rec.Width = 4
        Right_rec.Height = 4

        BottomRight_rec.X = RcDraw.X + RcDraw.Width
        BottomRight_rec.Y = RcDraw.Y + RcDraw.Height
        BottomRight_rec.Width = 4
        BottomRight_rec.Height = 4

        Bottom_rec.X = CInt(Math.Round(RcDraw.Width / 2)) - 2 + RcDraw.X
        Bottom_rec.Y = RcDraw.Y + RcDraw.Height
        Bottom_rec.Width = 4
        Bottom_rec.Height = 4

        BottomLeft_rec.X = RcDraw.X - 4
        BottomLeft_rec.Y = RcDraw.Y + RcDraw.Height
        BottomLeft_rec.Width = 4
        BottomLeft_rec.Height = 4

        Left_rec.X = RcDraw.X - 4
        Left_rec.Y = RcDraw.Y + CInt(Math.Round(RcDraw.Height / 2)) - 2
        Left_rec.Width = 4
        Left_rec.Height = 4

        TopLeft_rec.X = RcDraw.X - 4
        TopLeft_rec.Y = RcDraw.Y - 4
        TopLeft_rec.Width = 4
        TopLeft_rec.Height = 4
    End Sub

#Region "输入密码加密PDF"
    ''' <summary>
    ''' Encrypts the PDF at path in place with the password typed into InputPassword. This happens
    ''' only when Config.PdfEncrypt is 1 and neither WiseShoot nor TimingShot is visible.
    ''' </summary>
    Public Sub PdfEncrypt(ByVal path As String)

        If Config.PdfEncrypt = 1 AndAlso Not WiseShoot.Visible And Not TimingShot.Visible Then
            ' The dialog is shown before the path check, so a Nothing path still prompts but
            ' writes no file. A cancelled dialog leaves the file as it is.
            If InputPassword.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then Exit Sub
            Using doc As New PdfDocument
                If path IsNot Nothing Then
                    doc.LoadFromFile(path)
                    ' The document is saved with a 256-bit key, and the permissions set below
                    ' allow printing and copying content.
                    doc.Security.KeySize = PdfEncryptionKeySize.Key256Bit
                    ' A random owner password, kept nowhere, so no one can lift the restrictions.
                    Dim ownerKey(15) As Byte
                    Using rng As New System.Security.Cryptography.RNGCryptoServiceProvider
                        rng.GetBytes(ownerKey)
                    End Using
                    doc.Security.OwnerPassword = Convert.ToBase64String(ownerKey)
                    doc.Security.UserPassword = InputPassword.PasswordStr
                    doc.Security.Permissions = PdfPermissionsFlags.Print Or PdfPermissionsFlags.CopyContent
                    ' Overwrites the source file; Using disposes doc whether or not saving
                    ' succeeds.
                    doc.SaveToFile(path, FileFormat.PDF)
                End If
            End Using
        End If
    End Sub
#End Region

End Class
