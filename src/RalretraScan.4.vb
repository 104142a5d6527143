Imports System.Net.Sockets
Imports System.IO
Imports System.IO.Directory
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text
Imports System.Text
Imports Microsoft.Win32

Partial Public Class RalretraScan
    Inherits System.Windows.Forms.Form

    Private Sub Button连拍_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button连拍.Click
        '拍照' 
        If (CheckNameRule() = False) Then
            If ComboBox语言.SelectedIndex = 0 Then
                MsgBox("自定义命名时,前缀或者后缀输入不能为空")
            ElseIf ComboBox语言.SelectedIndex = 1 Then
                MsgBox("自定義命名時,前綴或者後綴輸入不能為空")
            ElseIf ComboBox语言.SelectedIndex = 2 Then
                MsgBox("Prefix or suffix input can not be empty")
            End If
            Exit Sub
        End If

        ' ID-card shooting always runs with deskew on.
        If isSFZshoot = True Then
            Config.是否纠偏 = True
            If Me.CheckBox自动纠偏.Checked = False Then
                Me.CheckBox自动纠偏.Checked = True
            End If
        End If

        WiseShoot.Show()
        isWiseShoot = True

        ' The buffers hold 3 bytes per pixel. ReDim takes an upper bound, so a 1920x1080 image
        ' gives 6,220,801 elements.
        ReDim vsBuf(ImgHeight * ImgWidth * 3)
        ReDim transBuf(ImgWidth * ImgHeight * 3)

        control_disaenable()

    End Sub

    Private Sub Button浏览_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button浏览.Click
        '浏览'
        If FolderBrowserDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
            If Config.命名方式 = 1 Then
                ' In naming mode 1, a new folder resets the counter to 1, zero-padded to the
                ' current suffix length, e.g. "0042" becomes "0001". For lengths outside 1 to 7
                ' the stored suffix is written back unchanged.
                If TextBox后缀.Text.Length = 1 Then
                    Config.命名后缀 = "1"
                End If
                If TextBox后缀.Text.Length = 2 Then
                    Config.命名后缀 = "01"
                End If
                If TextBox后缀.Text.Length = 3 Then
                    Config.命名后缀 = "001"
                End If
                If TextBox后缀.Text.Length = 4 Then
                    Config.命名后缀 = "0001"
                End If
                If TextBox后缀.Text.Length = 5 Then
                    Config.命名后缀 = "00001"
                End If
                If TextBox后缀.Text.Length = 6 Then
                    Config.命名后缀 = "000001"
                End If

                If TextBox后缀.Text.Length = 7 Then
                    Config.命名后缀 = "0000001"
                End If

                Me.TextBox后缀.Text = Config.命名后缀   '' 后缀修改为1 ''
            End If
            Me.TextBox文件目录.Text = FolderBrowserDialog1.SelectedPath
            Me.SaveConfig()
            ' The thumbnail list is cleared because it showed the previous folder.
            ImageList1.Images.Clear()
            ListView1.Clear()
            FolderBrowserDialog1.Dispose()
        End If
    End Sub
    Private Sub Button默认_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button默认.Click
        '默认'
        If isOpenMainCam Then
            CAM_ProSetA(0, 亮度默认值, 2)
            Me.Label亮度.Text = 亮度默认值
            Me.TrackBar亮度.Value = 亮度默认值
            ' Restoring defaults also switches auto exposure back on through its checkbox.
            If Config.是否自动曝光 = False Then
                Me.CheckBox自动曝光.Checked = True
            End If

        End If
    End Sub

    Private Sub Button配水印_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button配水印.Click
        WaterMark.Show()
    End Sub

    Private Sub ColorModelChange(ByVal type As Integer)
        '设置颜色格式' 
    End Sub

    Private Sub 颜色格式拍照()
        '颜色格式拍照' 
        System.Threading.Thread.Sleep(1000)
        ' Gray is taken first, then colour. isGetBmp is a single flag, so each one-second wait
        ' lets the previous request be taken before it is set again.
        Config.颜色格式Index = 1
        isGetBmp = True
        System.Threading.Thread.Sleep(1000)
        Config.颜色格式Index = 0
        isGetBmp = True
    End Sub

    Private Sub Button主头拍照_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button主头拍照.Click
        '拍照''

        If Dir(Me.TextBox文件目录.Text, vbDirectory) = "" Then
            MkDir(Me.TextBox文件目录.Text)
        End If

        ' Only 2- or 3-character DPI text within 11 to 800 is accepted. Anything else restores the
        ' stored value in the box.
        If Me.TextBoxXDPI.TextLength = 3 Or Me.TextBoxXDPI.TextLength = 2 Then
            Dim tmpxdpi As Integer = Me.TextBoxXDPI.Text
            If ((tmpxdpi > 10) And (tmpxdpi < 801)) Then
                Config.XDPI = tmpxdpi
            Else
                Me.TextBoxXDPI.Text = Config.XDPI
            End If
        Else
            Me.TextBoxXDPI.Text = Config.XDPI
        End If

        If Me.TextBoxYDPI.TextLength = 3 Or Me.TextBoxYDPI.TextLength = 2 Then
            Dim tmpydpi As Integer = Me.TextBoxYDPI.Text
            If ((tmpydpi > 10) And (tmpydpi < 801)) Then
                Config.YDPI = tmpydpi
            Else
                Me.TextBoxYDPI.Text = Config.YDPI
            End If
        Else
            Me.TextBoxYDPI.Text = Config.YDPI
        End If

        ' A capture is refused while the naming rule fails. The folder above has already been
        ' created by then.
        If (CheckNameRule() = False) Then
            If ComboBox语言.SelectedIndex = 0 Then
                MsgBox("自定义命名时,前缀或者后缀输入不能为空")
            ElseIf ComboBox语言.SelectedIndex = 1 Then
                MsgBox("自定義命名時,前綴或者後綴輸入不能為空")
            ElseIf ComboBox语言.SelectedIndex = 2 Then
                MsgBox("Prefix or suffix input can not be empty")
            End If
            Exit Sub
        End If

        If JoinInMainCam <> 0 Then
            SuitableSize()
        End If

        ' In ID-card mode, an existing SFZ_out.jpg in the application folder blocks the shot.
        ' Deskew is forced on.
        If isSFZshoot Then

            Dim fexist As Boolean = System.IO.File.Exists(My.Application.Info.DirectoryPath & "\" & "SFZ_out.jpg")

            If fexist Then Exit Sub

            Config.是否纠偏 = True

            If Me.CheckBox自动纠偏.Checked = False Then
                Me.CheckBox自动纠偏.Checked = True
            End If
        End If
        ' Manual shots are ignored while burst shooting is active.
        If isWiseShoot = False Then

            ' A joined shot needs the second camera open as well as a join mode.
            If (JoinInMainCam <> 0 And isOpenSecCam) Then isJoinTakePhoto = True

            ' colorCatch is 30 for three modes and 20 for two. colorModel is 4 for all three, 3
            ' for colour+gray, 2 for colour+black and 1 for gray+black.
            If (Me.ColorCheckBox.Checked = True) And (Me.GrayCheckBox.Checked = True) And (Me.BlackCheckBox.Checked = True) Then
                colorCatch = 30
                colorModel = 4
                Config.颜色格式Index = 2
            ElseIf ((Me.ColorCheckBox.Checked = True) And (Me.GrayCheckBox.Checked = True)) = True Then
                colorCatch = 20
                colorModel = 3
                Config.颜色格式Index = 1
            ElseIf (Me.ColorCheckBox.Checked = True) And (Me.BlackCheckBox.Checked = True) Then
                colorCatch = 20
                colorModel = 2
                Config.颜色格式Index = 2
            ElseIf (Me.GrayCheckBox.Checked = True) And (Me.BlackCheckBox.Checked = True) Then
                colorCatch = 20
                colorModel = 1
                Config.颜色格式Index = 2
            Else

                If (Me.ColorCheckBox.Checked = True) Then
                    Config.颜色格式Index = 0
                ElseIf (Me.GrayCheckBox.Checked = True) Then
                    Config.颜色格式Index = 1
                ElseIf (Me.BlackCheckBox.Checked = True) Then
                    Config.颜色格式Index = 2
                Else
                    ' With no mode ticked, colour is forced so a capture is always made.
                    Me.ColorCheckBox.Checked = True
                    Config.颜色格式Index = 0
                End If


                colorCatch = 0
                colorModel = 0
            End If

            isGetBmp = True

        End If

    End Sub

    Private Sub Button主图像设置_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button主图像设置.Click
        '图像设置'
        If isOpenMainCam Then
            Call CAM_showDLGA()
        End If
    End Sub

    '键盘事件处理显示'

    Public Sub keyboardback_do(ByVal type As Integer, ByVal len As Integer)

        ' Key codes: 1 zooms in, 2 zooms out, 32 rotates left, 16 captures. Zoom works only when
        ' no join mode is active.
        If (type = 2) Then
            '-'
            If isOpenMainCam Then
                If JoinInMainCam = 0 Then
                    Me.ZoomOut()
                End If
            End If
        ElseIf (type = 1) Then
            '+'
            If isOpenMainCam Then
                If JoinInMainCam = 0 Then
                    Me.ZoomIn()
                End If
            End If
        ElseIf (type = 32) Then

            If isOpenMainCam Then
                ' Rotation is refused while recording. After a rotation the crop coordinates are
                ' reselected and the cut thread is refreshed.
                If isVideoWorking = False Then
                    RoatL()
                    Me.选择后裁边坐标(1)
                    RefrehCutThread()
                Else
                    MsgBox("正在录像中,请勿旋转画面!")
                End If
            End If
        ElseIf (type = 16) Then
            '拍照''
            If TextBoxXDPI.TextLength = 3 Or TextBoxXDPI.TextLength = 2 Then
                Dim tmpxdpi As Integer = TextBoxXDPI.Text
                If ((tmpxdpi > 10) And (tmpxdpi < 801)) Then
                    Config.XDPI = tmpxdpi
                Else
                    TextBoxXDPI.Text = Config.XDPI
                End If
            Else
                TextBoxXDPI.Text = Config.XDPI
            End If

            If TextBoxYDPI.TextLength = 3 Or TextBoxYDPI.TextLength = 2 Then
                Dim tmpydpi As Integer = TextBoxYDPI.Text
                If ((tmpydpi > 10) And (tmpydpi < 801)) Then
                    Config.YDPI = tmpydpi
                Else
                    TextBoxYDPI.Text = Config.YDPI
                End If
            Else
                TextBoxYDPI.Text = Config.YDPI
            End If

            If (CheckNameRule() = False) Then
                If ComboBox语言.SelectedIndex = 0 Then
                    MsgBox("自定义命名时,前缀或者后缀输入不能为空")
                ElseIf ComboBox语言.SelectedIndex = 1 Then
                    MsgBox("自定義命名時,前綴或者後綴輸入不能為空")
                ElseIf ComboBox语言.SelectedIndex = 2 Then
                    MsgBox("Prefix or suffix input can not be empty")
                End If
                Exit Sub
            End If

            If JoinInMainCam <> 0 Then
                SuitableSize()
            End If
            If isSFZshoot Then
                Dim fexist As Boolean = System.IO.File.Exists(My.Application.Info.DirectoryPath & "\" & "SFZ_out.jpg")
                If fexist Then Exit Sub
                Config.是否纠偏 = True
                If Me.CheckBox自动纠偏.Checked = False Then
                    Me.CheckBox自动纠偏.Checked = True
                End If
            End If
            If isWiseShoot = False Then
                ' When not joined, this key path also requests a second-camera frame whenever that
                ' camera is open.
                If (JoinInMainCam <> 0 And isOpenSecCam) Then
                    isJoinTakePhoto = True
                ElseIf isOpenSecCam Then
                    isGetSecBmp = True
                End If
                isGetBmp = True
            End If
        End If
    End Sub

    Public Sub callback_do(ByVal ptr As IntPtr, ByVal ww As Integer, ByVal hh As Integer)
        ' Whole frames are dropped while isWaitCatchImg is set, before goflag is even checked.
        If isWaitCatchImg Then
            Exit Sub
        End If
        If goflag Then

            ' Crop coordinates are held in unrotated frame terms and are remapped per angle below.
            ' Angles other than 0/90/180/270 leave bufo untouched but still post the display call.
            If 翻转角度 = 0 Then
                If Config.颜色格式Index = 0 Then ' 彩色处理 ''
                    If isCatchImg Then
                        ' For colour at 0 degrees the crop reads straight from the camera pointer,
                        ' so rora0 is skipped. Every other case converts into bufo first and then
                        ' crops bufo in place.
                        catchData(ptr, bufo, img_w_Catch, img_h_Catch, startx_Catch, starty_Catch, ww, hh)
                    Else
                        rora0(ptr, ww, hh, bufo)
                    End If
                ElseIf Config.颜色格式Index = 1 Then
                    rora0Gray(ptr, ww, hh, bufo)
                    If isCatchImg Then
                        catchData(bufo, bufo, img_w_Catch, img_h_Catch, startx_Catch, starty_Catch, ww, hh)
                    End If
                ElseIf Config.颜色格式Index = 2 Then
                    rora0Black(ptr, ww, hh, bufo)

                    If isCatchImg Then
                        catchData(bufo, bufo, img_w_Catch, img_h_Catch, startx_Catch, starty_Catch, ww, hh)
                    End If
                End If
            End If


            If 翻转角度 = 90 Then
                If Config.颜色格式Index = 0 Then
                    rora90(ptr, ww, hh, bufo)

                    If isCatchImg Then
                        ' At 90 degrees the crop box is remapped into the rotated frame: width and
                        ' height swap, x becomes hh - h - y and y becomes the old x. Example: a
                        ' 1000x800 frame with a 300x200 crop at (100,50) becomes a 200x300 crop at
                        ' (550,100) in an 800x1000 frame.
                        catchData(bufo, bufo, img_h_Catch, img_w_Catch, hh - img_h_Catch - starty_Catch, startx_Catch, hh, ww)
                    End If

                ElseIf Config.颜色格式Index = 1 Then

                    rora90Gray(ptr, ww, hh, bufo)

                    If isCatchImg Then
                        catchData(bufo, bufo, img_h_Catch, img_w_Catch, hh - img_h_Catch - starty_Catch, startx_Catch, hh, ww)

                    End If

                ElseIf Config.颜色格式Index = 2 Then
                    rora90Black(ptr, ww, hh, bufo)

                    If isCatchImg Then

                        catchData(bufo, bufo, img_h_Catch, img_w_Catch, hh - img_h_Catch - starty_Catch, startx_Catch, hh, ww)
                    End If

                End If
            End If

            If 翻转角度 = 180 Then
                If Config.颜色格式Index = 0 Then ' 彩色处理''
                    rora180(ptr, ww, hh, bufo)

                    If isCatchImg Then
                        ' At 180 degrees both offsets are mirrored. Example: a 1000x800 frame with
                        ' a 300x200 crop at (100,50) gives (600,550), with the size unchanged.
                        catchData(bufo, bufo, img_w_Catch, img_h_Catch, ww - img_w_Catch - startx_Catch, hh - img_h_Catch - starty_Catch, ww, hh)
                    End If

                ElseIf Config.颜色格式Index = 1 Then
                    rora180Gray(ptr, ww, hh, bufo)

                    If isCatchImg Then
                        catchData(bufo, bufo, img_w_Catch, img_h_Catch, ww - img_w_Catch - startx_Catch, hh - img_h_Catch - starty_Catch, ww, hh)

                    End If

                ElseIf Config.颜色格式Index = 2 Then
                    rora180Black(ptr, ww, hh, bufo)

                    If isCatchImg Then
                        catchData(bufo, bufo, img_w_Catch, img_h_Catch, ww - img_w_Catch - startx_Catch, hh - img_h_Catch - starty_Catch, ww, hh)

                    End If

                End If
            End If

            If 翻转角度 = 270 Then
                If Config.颜色格式Index = 0 Then ' 彩色处理 
                    rora270(ptr, ww, hh, bufo)

                    If isCatchImg Then
                        ' At 270 degrees the size swaps, x becomes the old y and y becomes ww - w
                        ' - x. Example: a 1000x800 frame with a 300x200 crop at (100,50) gives a
                        ' 200x300 crop at (50,600).
                        catchData(bufo, bufo, img_h_Catch, img_w_Catch, starty_Catch, ww - img_w_Catch - startx_Catch, hh, ww)
                    End If

                ElseIf Config.颜色格式Index = 1 Then
                    rora270Gray(ptr, ww, hh, bufo)

                    If isCatchImg Then
                        catchData(bufo, bufo, img_h_Catch, img_w_Catch, starty_Catch, ww - img_w_Catch - startx_Catch, hh, ww)

                    End If

                ElseIf Config.颜色格式Index = 2 Then
                    rora270Black(ptr, ww, hh, bufo)

                    If isCatchImg Then
                        catchData(bufo, bufo, img_h_Catch, img_w_Catch, starty_Catch, ww - img_w_Catch - startx_Catch, hh, ww)

                    End If

                End If
            End If

            ' BeginInvoke queues 主头数据处理 on the form's UI thread and returns at once, so this
            ' callback never waits for drawing.
            Me.BeginInvoke(New EventHandler(AddressOf Me.主头数据处理))
        End If
    End Sub


    Public Sub callback_do2(ByVal ptr2 As IntPtr, ByVal ww As Integer, ByVal hh As Integer)

        If goflag2 Then
            ' The second camera uses rora instead of 翻转角度, and has no colour mode or crop
            ' handling.
            If rora = 0 Then rora0(ptr2, ww, hh, bufo2)
            If rora = 90 Then rora90(ptr2, ww, hh, bufo2)
            If rora = 180 Then rora180(ptr2, ww, hh, bufo2)
            If rora = 270 Then rora270(ptr2, ww, hh, bufo2)
            Me.BeginInvoke(New EventHandler(AddressOf Me.副头数据处理))
        End If

    End Sub

    Private Sub CamControl_Load()
        '主图像窗口初始化''
        Me.放大倍数 = 10
        ' The back buffer is sized once from Panel11's size at this point.
        bm_All = New Bitmap(Panel11.Width, Panel11.Height)
        gr_All = Graphics.FromImage(bm_All)
        grDest = Graphics.FromHwnd(Me.Panel11.Handle)
        grSrc = Graphics.FromImage(bm_All)

    End Sub
    Public Sub changeSecCam()
        '更改副头'
        Dim i, widindex As Integer
        Dim scale As Integer = 1

        mySecCam.supportMode = GetCamFormat(mySecCam.id)

        Select Case mySecCam.supportMode
            ' Mode 0 leaves videoMode as it was and scale at 1.
            Case 0
                ''未知
            Case 1
                mySecCam.videoMode = 1
                scale = 1
            Case 2
                mySecCam.videoMode = 0
                scale = 2
            Case 3
                mySecCam.videoMode = 1
                scale = 1
            Case 4
                mySecCam.videoMode = 0
                scale = 4
            Case 5
                mySecCam.videoMode = 1
                scale = 1
            Case 6
                mySecCam.videoMode = 0
                scale = 2
            Case 7
                mySecCam.videoMode = 1
                scale = 1
        End Select


        sImgWidth = GetCamPixWidths(mySecCam.id, scale)
        sImgHeight = GetCamPixHeights(mySecCam.id, scale)

        ' Without a width list, the existing width, height and resolution list stay as they were.
        If sImgWidth Is Nothing Then Exit Sub

        mySecCam.width = sImgWidth(0)
        mySecCam.height = sImgHeight(0)
        Me.ComboBox副头分辨率.Items.Clear()
        For i = 0 To sImgWidth.Length - 1
            Me.ComboBox副头分辨率.Items.Add(sImgWidth(i) & "*" & sImgHeight(i))
        Next
        widindex = 0
        For i = 0 To sImgWidth.Length - 1
            ' Picks the first listed resolution of at most 307200 pixels (640x480). If none
            ' qualifies, index 0 is kept.
            If sImgWidth(i) * sImgHeight(i) <= 307200 Then
                widindex = i
                Exit For
            End If
        Next
        mySecCam.width = sImgWidth(widindex)
        mySecCam.height = sImgHeight(widindex)
        Me.ComboBox副头分辨率.SelectedIndex = widindex
    End Sub
    Public Sub CheckAndOpenSecCam()
        Me.ComboBox副摄像头.Items.Clear()
        Dim secCamCount As Integer = CAMAPI_CameraCount()
        Dim master As Integer
        Dim brg(7) As Byte
        Dim brg2(2048) As Byte
        Dim ctry As Integer
        Dim maxwid As Integer, widindex As Integer
        Dim Nam As String
        Dim i As Integer
        If (secCamCount <= 0) Then
            Me.CheckBox打开副摄像头.Enabled = False
            Exit Sub
        Else
            Me.CheckBox打开副摄像头.Enabled = True
        End If


        For i = 0 To secCamCount - 1
            CAMAPI_CameraName(i, brg2, 2048)
            Nam = ""
            Nam = System.Text.Encoding.GetEncoding("gb2312").GetString(brg2)
            Me.ComboBox副摄像头.Items.Add(Nam)
        Next

        ' Stays False while the lists are filled and selected. It is set True only after an open
        ' attempt, so it remains False when the PID check fails.
        Me.iscomboboxchang2 = False
        ' With several cameras, the default is whichever of index 0 or 1 is not the main camera.
        ' The loop below then prefers the first other camera that passes 只判断PID是否通过最初.
        If secCamCount > 1 Then
            If myMainCam.id <> 0 Then
                Me.ComboBox副摄像头.SelectedIndex = 0
                mySecCam.id = Me.ComboBox副摄像头.SelectedIndex
            Else
                Me.ComboBox副摄像头.SelectedIndex = 1
                mySecCam.id = Me.ComboBox副摄像头.SelectedIndex
            End If

            For master = 0 To secCamCount - 1

                If myMainCam.id <> master Then
                    Dim isfindcam As Boolean = 只判断PID是否通过最初(master, 0)

                    If isfindcam Then
                        Me.ComboBox副摄像头.SelectedIndex = master
                        mySecCam.id = Me.ComboBox副摄像头.SelectedIndex
                        Exit For
                    End If
                End If
            Next
        ElseIf secCamCount = 1 Then
            Me.ComboBox副摄像头.SelectedIndex = 0
            mySecCam.id = Me.ComboBox副摄像头.SelectedIndex
        End If
        ' Falls back to index 0 if no selection was made.
        If mySecCam.id < 0 Then
            mySecCam.id = 0
            Me.ComboBox副摄像头.SelectedIndex = 0
        End If
        mySecCam.supportMode = GetCamFormat(mySecCam.id)
        Dim scale As Integer = 1
        Select Case mySecCam.supportMode
            Case 0
                '未知
            Case 1
                mySecCam.videoMode = 1
                scale = 1
            Case 2
                mySecCam.videoMode = 0
                scale = 2
            Case 3
                mySecCam.videoMode = 1
                scale = 1
            Case 4
                mySecCam.videoMode = 0
                scale = 4
            Case 5
                mySecCam.videoMode = 1
                scale = 1
            Case 6
                mySecCam.videoMode = 0
                scale = 2
            Case 7
                mySecCam.videoMode = 1
                scale = 1
        End Select

        sImgWidth = GetCamPixWidths(mySecCam.id, scale)
        sImgHeight = GetCamPixHeights(mySecCam.id, scale)
        If sImgWidth Is Nothing Then Exit Sub
        Me.ComboBox副头分辨率.Items.Clear()
        Dim ctemp As Integer
        For ctemp = 0 To sImgWidth.Length - 1
            ' Unlike changeSecCam, opening selects the widest resolution.
            If maxwid < sImgWidth(ctemp) Then
                widindex = ctemp
                maxwid = sImgWidth(ctemp)
            End If
            Me.ComboBox副头分辨率.Items.Add(sImgWidth(ctemp) & "*" & sImgHeight(ctemp))
        Next
        mySecCam.width = sImgWidth(widindex)
        mySecCam.height = sImgHeight(widindex)
        Me.ComboBox副头分辨率.SelectedIndex = widindex
        Dim isPidPass As Boolean = 判断PID是否通过(mySecCam.id)
        ' The camera is opened only when the PID check passes. An exception from OpenCamera2 is
        ' swallowed, leaving isOpenSecCam unchanged.
        If isPidPass Then
            Try
                ctry = OpenCamera2(mySecCam.id, mySecCam.videoMode, mySecCam.width, mySecCam.height)

                If ctry <> 0 Then
                    iscomboboxchang2 = True
                    Me.CheckBox打开副摄像头.Checked = False
                    If Me.ComboBox语言.SelectedIndex = 0 Then
                        MsgBox("打开副头失败")
                    ElseIf Me.ComboBox语言.SelectedIndex = 1 Then
                        MsgBox("打開副頭失敗")
                    ElseIf Me.ComboBox语言.SelectedIndex = 2 Then
                        MsgBox("Open the sub camera and fail")
                    End If
                    Exit Sub
                Else
                    isOpenSecCam = True
                End If
            Catch ex As Exception

            End Try
            iscomboboxchang2 = True
        End If

    End Sub

    Private Sub CheckBoxDelBackCol_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub CheckBoxDir_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub CheckBoxFour_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxFour.CheckedChanged
        ' Two and four are kept opposite. The handler re-entered by setting the other box stops
        ' there, because that box already holds the written value.
        If Me.CheckBoxFour.Checked = False Then
            Me.mergeCount = 2
            Me.CheckBoxTwo.Checked = True
        Else
            Me.mergeCount = 4
            Me.CheckBoxTwo.Checked = False
        End If
    End Sub

    Private Sub CheckBoxPDF加密_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxPDF加密.CheckedChanged

        If (CheckBoxPDF加密.Checked = False) Then
            Config.PdfEncrypt = 0
        Else
            Config.PdfEncrypt = 1
        End If
    End Sub

    Private Sub CheckBoxQR_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxQR.CheckedChanged
        If Me.CheckBoxQR.Checked = False Then
            Config.isQrCheck = 0
        Else
            ' QR checking turns off image merging and ID-card mode.
            Me.CheckBox图像合并.Checked = False
            Me.CheckBox身份证.Checked = False
            Config.isQrCheck = 1
        End If
    End Sub

    Private Sub CheckBoxSound_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxSound.CheckedChanged

        If Me.CheckBoxSound.Checked = False Then
            Config.addSound = 0
        Else
            Config.addSound = 1
        End If

    End Sub

    Private Sub CheckBoxTwo_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxTwo.CheckedChanged

        If Me.CheckBoxTwo.Checked = False Then
            Me.mergeCount = 4
            Me.CheckBoxFour.Checked = True
        Else
            Me.mergeCount = 2
            Me.CheckBoxFour.Checked = False
        End If

    End Sub

    Private Sub CheckBox垂直_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox垂直.CheckedChanged

        ' mergeDire is 0 for vertical and 1 for horizontal. The two boxes are always set opposite.
        If Me.CheckBox垂直.Checked = False Then
            Me.CheckBox水平.Checked = True
            Me.mergeDire = 1
        Else
            Me.CheckBox水平.Checked = False
            Me.mergeDire = 0
        End If
    End Sub

    Private Sub CheckBox打开副摄像头_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox打开副摄像头.CheckedChanged
        Dim cCount As Integer
        Dim tmph As Double
        Dim tmpw As Double
        If Me.CheckBox打开副摄像头.Checked = False Then

            Me.ComboBox副摄像头.Items.Clear()
            Me.ComboBox副头分辨率.Items.Clear()
            If Me.isOpenSecCam Then
                Me.CloseCamera2()
            End If
            Me.isOpenSecCam = False
            Me.Panel10.Visible = False
        Else
            cCount = CAMAPI_CameraCount()
            ' A second camera needs at least two devices in total, so the box unchecks itself
            ' otherwise.
            If cCount <= 1 Then
                Me.CheckBox打开副摄像头.Checked = False
                Exit Sub
            End If
            Me.CheckAndOpenSecCam()

            ' The saved panel position is used only when both coordinates are non-zero.
            If (Config.secCamLeft = 0 Or Config.secCamTop = 0) Then
                Me.Panel10.Top = Me.Panel11.Top
                Me.Panel10.Left = Me.Panel11.Left
            Else
                Me.Panel10.Top = Config.secCamTop
                Me.Panel10.Left = Config.secCamLeft
            End If
            ' The larger of the two main-camera-to-panel ratios is used, so the second preview
            ' shares the main preview's scale. Example: a 3264x2448 main camera in an 800x600
            ' panel gives 4.08, so a 640x480 second image becomes 157x118.
            tmph = myMainCam.height / Me.Panel11.Height
            tmpw = myMainCam.width / Me.Panel11.Width
            If tmph < tmpw Then tmph = tmpw
            Me.Panel10.Width = mySecCam.width / tmph
            Me.Panel10.Height = mySecCam.height / tmph
            Me.Panel10.Visible = True
            Me.副头尺寸大小初始化()
        End If

    End Sub

    Private Sub CheckBox打水印_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox打水印.CheckedChanged
        '打水印''
        If Me.CheckBox打水印.Checked = False Then
            myMainCam.isWaterMark = False
            Config.isAddMark = 0
        Else
            myMainCam.isWaterMark = True
            Config.isAddMark = 1
        End If

    End Sub

    Private Sub CheckBox多页PDF_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox多页PDF.CheckedChanged
        Dim byteArr As Byte()
        Dim path As String
        If Not Me.CheckBox多页PDF.Checked Then
            ' Pages are written out only if at least one was added. The path goes to pdf_save as
            ' GB2312 bytes.
            If thePdfCount > 0 Then
                path = multiPDFpath
                byteArr = Encoding.GetEncoding("gb2312").GetBytes(path)
                pdf_save(byteArr)
            End If
            thePdfCount = 0
            multiPDFCombine = False
            If Me.ComboBox语言.SelectedIndex = 0 Then
                Me.CheckBox多页PDF.Text = "开始多页PDF"
            ElseIf Me.ComboBox语言.SelectedIndex = 1 Then
                Me.CheckBox多页PDF.Text = "開始多頁PDF"
            ElseIf Me.ComboBox语言.SelectedIndex = 2 Then
                Me.CheckBox多页PDF.Text = "Start"
            End If
            Me.Label12.Text = thePdfCount
            Me.Label12.Enabled = False
            Me.PdfEncrypt(multiPDFpath)

            If Not Me.CheckBox保留素材.Checked Then
                Me.UpdateSuffix()
            End If
        Else
            If CheckBoxPDFName.Checked Then
                pdfNameStr = ""
                ' During burst or timed shooting no dialog is shown, and the name left in
                ' InputFileName from before is reused.
                If Not WiseShoot.Visible And Not TimingShot.Visible Then
                    InputFileName.ShowDialog()
                End If
                pdfNameStr = InputFileName.FileNameStr
                If pdfNameStr = "" Then
                    ' An empty name cancels the start. Unchecking re-enters this handler and runs
                    ' the stop branch.
                    Me.CheckBox多页PDF.Checked = False
                    Exit Sub
                End If
            End If

            multiPDFCombine = True
            If Me.ComboBox语言.SelectedIndex = 0 Then
                Me.CheckBox多页PDF.Text = "停止多页PDF"
            ElseIf Me.ComboBox语言.SelectedIndex = 1 Then
                Me.CheckBox多页PDF.Text = "停止多頁PDF"
            ElseIf Me.ComboBox语言.SelectedIndex = 2 Then
                Me.CheckBox多页PDF.Text = "Stop"
            End If
            Me.Label12.Enabled = True
            ' Multi-page PDF and image merging exclude each other.
            If Me.CheckBox图像合并.Checked Then
                Me.CheckBox图像合并.Checked = False
            End If
        End If

    End Sub

    Private Sub CheckBox水平_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox水平.CheckedChanged
        If Me.CheckBox水平.Checked = False Then
            Me.CheckBox垂直.Checked = True
            Me.mergeDire = 0
        Else
            Me.CheckBox垂直.Checked = False
            Me.mergeDire = 1
        End If
    End Sub

End Class
