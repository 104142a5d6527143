' Handles the scan form's checkboxes for image merging, main-camera merge modes, deskew and auto
' exposure. It also holds helpers that match attached cameras against a fixed list of product IDs,
' turn a bitmap upright by a detected text direction, save naming settings, start a focus once the
' preview stops changing, and fill the resolution list for the selected main camera. The handlers
' share form-level state with the rest of Scan: JoinInMainCam, mergeDire, mergeCount,
' takePhotoCount, the buffered merge bitmaps, Config and myMainCam. The three merge-mode
' checkboxes act as a group where at most one is checked, and each one sets JoinInMainCam to its
' own code.
Imports System.IO
Imports System.Drawing.Imaging
Partial Public Class Scan
    Inherits System.Windows.Forms.Form


    Private Sub CheckBox图像合并_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CheckBox图像合并.CheckedChanged
        ' Turning merging off closes the ImagesJoin window, locks the count and direction groups,
        ' puts back the plain snap caption for language index 0, 1 or 2, and disposes whichever of
        ' the four buffered bitmaps exist. Any other language index leaves the caption unchanged.
        If CheckBox图像合并.Checked = False Then
            ImagesJoin.Close()
            Me.GroupBoxPCount.Enabled = False
            Me.GroupBoxDir.Enabled = False
            If ComboBox语言.SelectedIndex = 0 Then
                Me.Button主头拍照.Text = "拍照"
            ElseIf ComboBox语言.SelectedIndex = 1 Then
                Me.Button主头拍照.Text = "拍照"
            ElseIf ComboBox语言.SelectedIndex = 2 Then
                Me.Button主头拍照.Text = "Snap"
            End If
            If Not oneBmp Is Nothing Then oneBmp.Dispose()
            If Not twoBmp Is Nothing Then twoBmp.Dispose()
            If Not threeBmp Is Nothing Then threeBmp.Dispose()
            If Not fourBmp Is Nothing Then fourBmp.Dispose()
        Else
            ' Merging cannot be combined with the ID-card or QR modes, so both are cleared before
            ' the merge caption is set.
            CheckBox身份证.Checked = False
            CheckBoxQR.Checked = False
            If ComboBox语言.SelectedIndex = 0 Then
                Me.Button主头拍照.Text = "合并拍照"
            ElseIf ComboBox语言.SelectedIndex = 1 Then
                Me.Button主头拍照.Text = "合併拍照"
            ElseIf ComboBox语言.SelectedIndex = 2 Then
                Me.Button主头拍照.Text = "Snap"
            End If
            Me.GroupBoxPCount.Enabled = True
            Me.GroupBoxDir.Enabled = True
            ' The direction and count boxes are restored from the saved settings: mergeDire 0
            ' means vertical and any other value horizontal; mergeCount 2 selects two images and
            ' any other value selects four.
            If mergeDire = 0 Then
                CheckBox垂直.Checked = True
                CheckBox水平.Checked = False
            Else
                CheckBox垂直.Checked = False
                CheckBox水平.Checked = True
            End If
            If mergeCount = 2 Then
                CheckBoxTwo.Checked = True
                Me.CheckBoxFour.Checked = False
            Else
                CheckBoxTwo.Checked = False
                Me.CheckBoxFour.Checked = True
            End If
            ImagesJoin.Show()
            ' Each new merge session starts counting captured photos from zero.
            takePhotoCount = 0
            ' When the form and ImagesJoin fit side by side in the primary working area, the pair
            ' is centred. For example, with a working width of 1920, ImagesJoin 400 wide and the
            ' form 1000 wide, the form's Left is (1920-400-1000)/2 = 260 and ImagesJoin's Left is
            ' 260+1000+1 = 1261. Otherwise ImagesJoin is placed over the form, measured from the
            ' form's width and ImagesJoin's height.
            If Me.Width <= Screen.PrimaryScreen.WorkingArea.Width - ImagesJoin.Width Then
                Me.Left = (Screen.PrimaryScreen.WorkingArea.Width - ImagesJoin.Width - Me.Width) / 2
                Me.Top = (Screen.PrimaryScreen.WorkingArea.Height - Me.Height) / 2
                ImagesJoin.Top = Me.Top + 25
                ImagesJoin.Left = Me.Left + Me.Width + 1
                ImagesJoin.TopMost = True
            Else
                ImagesJoin.Top = Me.Top + ImagesJoin.Height + 50
                ImagesJoin.Left = Me.Width - ImagesJoin.Width - 25
                ImagesJoin.TopMost = True
            End If
        End If
    End Sub


    Private Sub CheckBox与主画合并_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CheckBox与主画合并.CheckedChanged
        ' A box being cleared resets JoinInMainCam to 0 only when all three merge modes are off.
        ' The checked box clears the other two itself, and their handlers then see it still
        ' checked, so the code it just set survives.
        If CheckBox与主画合并.Checked = False Then
            If CheckBox与主画合并.Checked = False And CheckBox上下合并.Checked = False And CheckBox左右合并.Checked = False Then
                JoinInMainCam = 0
            End If
        Else  '与主画面合并
            ' Mode 1 overlays onto the main picture; Panel10 is then kept inside Panel11. The
            ' offsets are read only after SuitableSize has run, when the main camera is open.
            JoinInMainCam = 1
            CheckBox上下合并.Checked = False
            CheckBox左右合并.Checked = False
            If isOpenMainCam Then SuitableSize()
            Dim XX As Integer = 图片起始X
            Dim YY As Integer = 图片起始Y
            Dim X As Integer
            Dim Y As Integer
            ' A negative start offset becomes a positive margin. For example, 图片起始X = -30 gives X
            ' = 30, and a start of 0 or more gives 0.
            If XX >= 0 Then X = 0 Else X = -XX
            If YY >= 0 Then Y = 0 Else Y = -YY
            ' The clamps run in a fixed order, and a later one overrides an earlier one. For
            ' example, with Panel11.Top 0 and Height 600 and Panel10 200 high at Top 500, the
            ' bottom edge of 700 is past 600, so Top becomes 400.
            If Panel10.Top + Panel10.Height < Panel11.Top + Y Then
                Panel10.Top = Panel11.Top + Y
            End If
            If Panel10.Top < Panel11.Top Then
                Panel10.Top = Panel11.Top
            End If
            If Panel10.Top + Panel10.Height > Panel11.Top + Panel11.Height Then
                Panel10.Top = Panel11.Top + Panel11.Height - Panel10.Height
            End If
            If Panel10.Left + Panel10.Width < Panel11.Left + X Then
                Panel10.Left = Panel11.Left + X
            End If
            If Panel10.Left < Panel11.Left Then
                Panel10.Left = Panel11.Left
            End If
            If Panel10.Left + Panel10.Width > Panel11.Left + Panel11.Width Then
                Panel10.Left = Panel11.Left + Panel11.Width - Panel10.Width
            End If
        End If
    End Sub

    Private Sub CheckBox上下合并_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CheckBox上下合并.CheckedChanged
        If CheckBox上下合并.Checked = False Then
            If CheckBox与主画合并.Checked = False And CheckBox上下合并.Checked = False And CheckBox左右合并.Checked = False Then
                JoinInMainCam = 0
            End If
        Else
            ' Mode 2 is set before the other two boxes are cleared, so their handlers find this
            ' box checked and leave the code alone.
            JoinInMainCam = 2
            CheckBox与主画合并.Checked = False
            CheckBox左右合并.Checked = False
            If isOpenMainCam Then SuitableSize()
        End If
    End Sub

    Private Sub CheckBox左右合并_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CheckBox左右合并.CheckedChanged
        If CheckBox左右合并.Checked = False Then
            If CheckBox与主画合并.Checked = False And CheckBox上下合并.Checked = False And CheckBox左右合并.Checked = False Then
                JoinInMainCam = 0
            End If

        Else
            ' Mode 3 follows the same pattern as the other two merge modes: set the code, clear
            ' the siblings, then resize if the main camera is open.
            JoinInMainCam = 3
            CheckBox与主画合并.Checked = False
            CheckBox上下合并.Checked = False
            If isOpenMainCam Then SuitableSize()
        End If
    End Sub

    Private Sub CheckBox自动纠偏_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CheckBox自动纠偏.CheckedChanged
        ' The checkbox state is copied into both myMainCam.isJiuPian and Config.是否纠偏. The
        ' single/multi radio buttons and the border-fill option can be used only while this box is
        ' checked.
        If CheckBox自动纠偏.Checked = False Then
            myMainCam.isJiuPian = False
            Config.是否纠偏 = False
            RadioButton单图.Enabled = False
            RadioButton多图.Enabled = False
            CheckBox黑边补白.Enabled = False
        Else
            myMainCam.isJiuPian = True
            Config.是否纠偏 = True
            RadioButton单图.Enabled = True
            RadioButton多图.Enabled = True
            CheckBox黑边补白.Enabled = True
        End If
    End Sub

    Private Sub CheckBox自动曝光_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CheckBox自动曝光.CheckedChanged
        ' Turning auto exposure off unlocks the manual slider and sends control 4 with 曝光默认值 and a
        ' trailing 0. Turning it on sends control 4 with the current slider value and a trailing
        ' 1, but only while the main camera is open. Config is updated in both cases.
        If CheckBox自动曝光.Checked = False Then
            TrackBar曝光.Enabled = True
            Config.是否自动曝光 = False
            CAM_CtlSetA(4, 曝光默认值, 0)
        Else
            TrackBar曝光.Enabled = False
            If isOpenMainCam Then CAM_CtlSetA(4, TrackBar曝光.Value, 1)
            Config.是否自动曝光 = True
        End If
    End Sub

    ''' <summary>
    ''' Returns True as soon as any enumerated camera's 8-byte PID equals one of the accepted byte
    ''' patterns, compared as ASCII characters. With no cameras, n is -1, the loop body never runs,
    ''' and the result is False.
    ''' </summary>
    Public Function CheckDevice() As Boolean
        Dim num1, index, n As Integer
        Dim name(7) As Byte
        num1 = CAMAPI_CameraCount() '查找有几个相机
        index = 0
        n = num1 - 1
        For index = 0 To n
            ' The same 8-byte buffer is filled again for each device index before it is compared.
            CAM_GetDevPID(index, name)
            If (name(0) = Asc("0") And name(1) = Asc("c") And name(2) = Asc("4") And name(3) = Asc("5") And name(4) = Asc("6") And name(5) = Asc("3") And name(6) = Asc("6") And name(7) = Asc("6")) Or
                (name(0) = Asc("0") And name(1) = Asc("1") And name(2) = Asc("4") And name(3) = Asc("5") And name(4) = Asc("6") And name(5) = Asc("3") And name(6) = Asc("6") And name(7) = Asc("6")) Or
                (name(0) = Asc("0") And name(1) = Asc("c") And name(2) = Asc("4") And name(3) = Asc("5") And name(4) = Asc("6") And name(5) = Asc("3") And name(6) = Asc("4") And name(7) = Asc("0")) Or
                (name(0) = Asc("0") And name(1) = Asc("a") And name(2) = Asc("c") And name(3) = Asc("8") And name(4) = Asc("3") And name(5) = Asc("3") And name(6) = Asc("7") And name(7) = Asc("0")) Or
                (name(0) = Asc("0") And name(1) = Asc("a") And name(2) = Asc("c") And name(3) = Asc("8") And name(4) = Asc("3") And name(5) = Asc("4") And name(6) = Asc("2") And name(7) = Asc("0")) Or
                (name(0) = Asc("1") And name(1) = Asc("b") And name(2) = Asc("1") And name(3) = Asc("7") And name(4) = Asc("0") And name(5) = Asc("5") And name(6) = Asc("1") And name(7) = Asc("2")) Or
                (name(0) = Asc("1") And name(1) = Asc("b") And name(2) = Asc("1") And name(3) = Asc("7") And name(4) = Asc("0") And name(5) = Asc("2") And name(6) = Asc("0") And name(7) = Asc("9")) Or
                (name(0) = Asc("1") And name(1) = Asc("b") And name(2) = Asc("1") And name(3) = Asc("7") And name(4) = Asc("6") And name(5) = Asc("6") And name(6) = Asc("8") And name(7) = Asc("4")) Or
                (name(0) = Asc("0") And name(1) = Asc("e") And name(2) = Asc("d") And name(3) = Asc("c") And name(4) = Asc("3") And name(5) = Asc("0") And name(6) = Asc("8") And name(7) = Asc("0")) Or
                (name(0) = Asc("0") And name(1) = Asc("0") And name(2) = Asc("c") And name(3) = Asc("c") And name(4) = Asc("0") And name(5) = Asc("0") And name(6) = Asc("b") And name(7) = Asc("b")) Or
                (name(0) = Asc("0") And name(1) = Asc("9") And name(2) = Asc("0") And name(3) = Asc("c") And name(4) = Asc("5") And name(5) = Asc("6") And name(6) = Asc("4") And name(7) = Asc("0")) Or
                (name(0) = Asc("f") And name(1) = Asc("1") And name(2) = Asc("b") And name(3) = Asc("6") And name(4) = Asc("a") And name(5) = Asc("4") And name(6) = Asc("0") And name(7) = Asc("1")) Or
                (name(0) = Asc("f") And name(1) = Asc("1") And name(2) = Asc("b") And name(3) = Asc("6") And name(4) = Asc("a") And name(5) = Asc("4") And name(6) = Asc("0") And name(7) = Asc("2")) Or
                (name(0) = Asc("f") And name(1) = Asc("1") And name(2) = Asc("b") And name(3) = Asc("6") And name(4) = Asc("a") And name(5) = Asc("4") And name(6) = Asc("0") And name(7) = Asc("a")) Or
                (name(0) = Asc("f") And name(1) = Asc("1") And name(2) = Asc("b") And name(3) = Asc("6") And name(4) = Asc("a") And name(5) = Asc("4") And name(6) = Asc("0") And name(7) = Asc("b")) Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' 检测文件图片方向,适应横版文字图片
    ''' </summary>
    ''' <param name="inputImage">Bitmap:图片</param>
    Private Function CheckDirection(ByVal inputImage As Bitmap)
        Dim dir As Integer
        ' Images below 5038848 pixels are analysed at full size. Larger ones are first drawn into
        ' a copy at half width and half height. For example, 2048x1536 (3,145,728 pixels) is used
        ' as is, while 3264x2448 is reduced to 1632x1224. The result is only used to pick a
        ' direction, so scaling does not change the output size.
        If inputImage.Width * inputImage.Height < 5038848 Then
            Dim bytBuff() As Byte = New Byte(0) {}
            Dim rms As New MemoryStream()
            ' GetDirectionFromBMP takes the complete BMP file bytes, headers included, so the
            ' bitmap is serialised through a MemoryStream rather than passed as raw pixels.
            inputImage.Save(rms, ImageFormat.Bmp)
            bytBuff = rms.ToArray()
            rms.Close()
            rms.Dispose()
            dir = GetDirectionFromBMP(bytBuff)
            bytBuff = New Byte(0) {}
        Else
            Dim baseImg As New Bitmap(CInt(inputImage.Width / 2), CInt(inputImage.Height / 2))
            Dim g As Graphics = Graphics.FromImage(baseImg)
            g.DrawImage(inputImage, 0, 0, baseImg.Width, baseImg.Height)
            g.Dispose()

            Dim bytBuff() As Byte = New Byte(0) {}
            Dim rms As New MemoryStream()

            baseImg.Save(rms, ImageFormat.Bmp)
            bytBuff = rms.ToArray()
            rms.Close()
            rms.Dispose()

            dir = GetDirectionFromBMP(bytBuff)
            baseImg.Dispose()
            bytBuff = New Byte(0) {}
        End If

        ' Direction codes map to turns: 1 is rotated 270 degrees, 2 is rotated 180 and 3 is
        ' rotated 90. Code 0, or any other code, returns the very same bitmap the caller passed
        ' in, so the caller must not assume it received a new object.
        If dir <> 0 Then
            If dir = 1 Then
                ' The image is drawn into afterImage (32bpp ARGB), which is turned: libgdiplus
                ' crashes turning a 24bpp bitmap. The caller's bitmap stays as it was, so callers
                ' take the returned image, a separate clone of afterImage.
                Dim afterImage As New Bitmap(inputImage.Width, inputImage.Height)
                Dim g As Graphics = Graphics.FromImage(afterImage)
                g.DrawImage(inputImage, 0, 0)
                g.Dispose()
                afterImage.RotateFlip(RotateFlipType.Rotate270FlipNone)
                inputImage = afterImage.Clone
                afterImage.Dispose()
            ElseIf dir = 2 Then
                Dim afterImage As New Bitmap(inputImage.Width, inputImage.Height)
                Dim g As Graphics = Graphics.FromImage(afterImage)
                g.DrawImage(inputImage, 0, 0)
                g.Dispose()
                afterImage.RotateFlip(RotateFlipType.Rotate180FlipNone)
                inputImage = afterImage.Clone
                afterImage.Dispose()
            ElseIf dir = 3 Then
                Dim afterImage As New Bitmap(inputImage.Width, inputImage.Height)
                Dim g As Graphics = Graphics.FromImage(afterImage)
                g.DrawImage(inputImage, 0, 0)
                g.Dispose()
                afterImage.RotateFlip(RotateFlipType.Rotate90FlipNone)
                inputImage = afterImage.Clone
                afterImage.Dispose()
            End If
        End If
        Return inputImage
    End Function


    Public Function CheckNameRule() As Boolean
        ' An empty suffix fails without touching the config in the custom naming mode (1), the
        ' only one that uses it; an empty naming rule is still accepted.
        If TextBox后缀.Text = "" And Config.命名方式 = 1 Then Return False
        Config.命名后缀 = TextBox后缀.Text
        Config.命名规则 = TextBox命名.Text
        Return True
    End Function

    Public Sub CheckPaperAndFocus()
        ' Only runs when CheckPaper returns 0. The frame is then compared with the previous buffer
        ' using a tolerance of 80. A non-negative result counts as a steady frame; a negative one
        ' marks the picture as moving.
        If CheckPaper(CMP_SRC, ImgWidth, ImgHeight) = 0 Then
            RangeValue = 80
            If CompareBuf2(CMP_SRC, CMP_BUF, ImgWidth, ImgHeight, xcValue, RangeValue) >= 0 Then
                SteadyCount2 += 1
                ' ManualFocus fires once per steady period: on the second counted steady frame
                ' while isSteady2 is false, after which the count resets. No further focus happens
                ' until a changed frame clears isSteady2. SteadyCount2 is not cleared on a changed
                ' frame, so a count built up earlier can let the next steady frame trigger focus
                ' at once.
                If SteadyCount2 > 1 Then
                    If isSteady2 = False Then
                        isSteady2 = True
                        SteadyCount2 = 0
                        ManualFocus() '自动聚焦
                    End If
                End If
            Else
                isSteady2 = False
            End If
        End If
    End Sub
    Public Sub CheckPix_ChangeMainCam() '选择不同的摄像头列出摄像头能采集图像的大小
        Dim maxNum As Integer
        If CAMAPI_CameraCount() > 0 Then
            ' The combo index is used directly as the camera id for every camera API call below.
            myMainCam.id = ComboBox主摄像头.SelectedIndex
            myMainCam.supportMode = GetCamFormat(myMainCam.id)
            Dim resolution As Integer = 1
            ' supportMode picks which resolution table to read: 4 uses table 4, 2 and 6 use table
            ' 2, and 1, 3, 5, 7 and any unlisted mode use table 1.
            Select Case myMainCam.supportMode
                Case 1
                    resolution = 1
                Case 2
                    resolution = 2
                Case 3
                    resolution = 1
                Case 4
                    resolution = 4
                Case 5
                    resolution = 1
                Case 6
                    resolution = 2
                Case 7
                    resolution = 1
            End Select
            mImgWidth = GetCamPixWidths(myMainCam.id, resolution)
            mImgHeight = GetCamPixHeights(myMainCam.id, resolution)
            ' A camera that reports no width list leaves the combo and myMainCam's sizes
            ' untouched.
            If mImgWidth Is Nothing Then Return
            Dim val As Integer = mImgWidth(0)
            Dim index As Integer = 0
            maxNum = mImgWidth.Length - 1
            ' Finds the largest reported width. The strict comparison keeps the first position on
            ' ties, and the height at the same position is taken with it.
            For i As Integer = 0 To maxNum
                If val < mImgWidth(i) Then
                    val = mImgWidth(i)
                    index = i
                End If
            Next
            myMainCam.maxWidth = mImgWidth(index)
            myMainCam.maxHeight = mImgHeight(index)

            myMainCam.width = myMainCam.maxWidth
            myMainCam.height = myMainCam.maxHeight
            ComboBox主头分辨率.Items.Clear()
            ' Set1200or1300 runs after is1200 and is1300 are assigned and before width12or13 and
            ' heigh12or13 are read below.
            is1200 = 只判PID功能(myMainCam.id, 1)
            is1300 = 只判PID功能(myMainCam.id, 3)
            Set1200or1300()
            is500to800 = 只判PID功能(myMainCam.id, 2)
            is500to1000 = 只判PID功能(myMainCam.id, 5)
            isCatchImg = 只判PID功能(myMainCam.id, 4)
            ' For some native maximum widths, extra larger sizes are added ahead of the camera's
            ' own list, which shifts every native entry down. Selecting index + 1 then depends on
            ' how many were added. For example, at 4208 with the largest width first (index 0),
            ' the items begin "4640*3452", "4896*3672", so index 1 preselects "4896*3672". At
            ' 4608, one entry is added and index + 1 lands on the native maximum.
            If myMainCam.maxWidth = 3264 Then
                If is1200 Or is1300 Then
                    ComboBox主头分辨率.Items.Add(width12or13 & "*" & heigh12or13)
                    ComboBox主头分辨率.Items.Add(3672 & "*" & 2856)
                    For i As Integer = 0 To mImgWidth.Length - 1
                        ComboBox主头分辨率.Items.Add(mImgWidth(i) & "*" & mImgHeight(i))
                    Next
                    ComboBox主头分辨率.SelectedIndex = index + 1
                Else
                    ComboBox主头分辨率.Items.Add(3672 & "*" & 2856)
                    For i As Integer = 0 To mImgWidth.Length - 1
                        ComboBox主头分辨率.Items.Add(mImgWidth(i) & "*" & mImgHeight(i))
                    Next
                    ComboBox主头分辨率.SelectedIndex = index + 1
                End If

            ElseIf myMainCam.maxWidth = 4208 Then
                ComboBox主头分辨率.Items.Add(4640 & "*" & 3452)
                ComboBox主头分辨率.Items.Add(4896 & "*" & 3672)
                For i As Integer = 0 To mImgWidth.Length - 1
                    ComboBox主头分辨率.Items.Add(mImgWidth(i) & "*" & mImgHeight(i))
                Next
                ComboBox主头分辨率.SelectedIndex = index + 1
            ElseIf myMainCam.maxWidth = 4608 Then
                ComboBox主头分辨率.Items.Add(5152 & "*" & 3888)
                For i As Integer = 0 To mImgWidth.Length - 1
                    ComboBox主头分辨率.Items.Add(mImgWidth(i) & "*" & mImgHeight(i))
                Next
                ComboBox主头分辨率.SelectedIndex = index + 1
            ElseIf myMainCam.maxWidth = 3840 Then
                ComboBox主头分辨率.Items.Add(4480 & "*" & 3360)
                ComboBox主头分辨率.Items.Add(4000 & "*" & 3000)
                For i As Integer = 0 To mImgWidth.Length - 1
                    ComboBox主头分辨率.Items.Add(mImgWidth(i) & "*" & mImgHeight(i))
                Next
                ComboBox主头分辨率.SelectedIndex = index + 1
            ElseIf myMainCam.maxWidth = 1600 Then
                ComboBox主头分辨率.Items.Add(2000 & "*" & 1600)
                For i As Integer = 0 To mImgWidth.Length - 1
                    ComboBox主头分辨率.Items.Add(mImgWidth(i) & "*" & mImgHeight(i))
                Next
                ' For a 1600-wide camera the preselection is always the added 2000*1600 entry,
                ' whatever the native index.
                ComboBox主头分辨率.SelectedIndex = 0
            Else
                ' 2592-wide cameras get 3264*2448 added in front, plus 3672*2856 when is500to1000
                ' is set, so index + 1 points at the native maximum only when a single entry was
                ' added.
                If (is500to800 And myMainCam.maxWidth = 2592) Or (is500to1000 And myMainCam.maxWidth = 2592) Then
                    ComboBox主头分辨率.Items.Add(3264 & "*" & 2448)
                    If is500to1000 Then
                        ComboBox主头分辨率.Items.Add(3672 & "*" & 2856)
                    End If
                    For i As Integer = 0 To mImgWidth.Length - 1
                        ComboBox主头分辨率.Items.Add(mImgWidth(i) & "*" & mImgHeight(i))
                    Next
                    ComboBox主头分辨率.SelectedIndex = index + 1
                Else
                    For i As Integer = 0 To mImgWidth.Length - 1
                        ComboBox主头分辨率.Items.Add(mImgWidth(i) & "*" & mImgHeight(i))
                    Next
                    ' No sizes were added here, so the native index selects the largest resolution
                    ' directly.
                    ComboBox主头分辨率.SelectedIndex = index
                End If
            End If
        End If

    End Sub
End Class
