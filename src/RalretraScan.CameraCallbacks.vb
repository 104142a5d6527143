' Handles the main window's camera controls and the per-frame callbacks for the main and secondary
' cameras. The capture buttons and the keyboard handler check the naming rule and the DPI text,
' set the colour format, and then raise request flags such as isGetBmp, isGetSecBmp and
' isJoinTakePhoto instead of saving anything themselves. callback_do converts each main-camera
' frame into bufo according to 翻转角度 and Config.颜色格式Index, crops it when isCatchImg is set, and
' then posts 主头数据处理 to the UI thread. callback_do2 does the same for the secondary camera into
' bufo2. changeSecCam fills the secondary resolution list and picks a default from it.
Imports System.Net.Sockets
Imports System.IO
Imports System.IO.Directory
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text
Imports System.Text
Imports Microsoft.Win32

Partial Public Class RalretraScan
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Starts smart shooting. Once isWiseShoot is True, the main capture button and key code 16
    ''' stop raising isGetBmp, so single shots are blocked until the flag is cleared.
    ''' </summary>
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

        ' In ID-card mode, deskewing is forced on in both Config and the checkbox.
        If isSFZshoot = True Then
            Config.是否纠偏 = True
            If Me.CheckBox自动纠偏.Checked = False Then
                Me.CheckBox自动纠偏.Checked = True
            End If
        End If

        WiseShoot.Show()
        isWiseShoot = True

        ' ReDim takes an upper bound, so each buffer gets W*H*3+1 bytes, enough for one 24-bit
        ' frame. For example, 640x480 gives 921601 elements.
        ReDim vsBuf(ImgHeight * ImgWidth * 3)
        ReDim transBuf(ImgWidth * ImgHeight * 3)

        control_disaenable()

    End Sub

    Private Sub Button浏览_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button浏览.Click
        '浏览'
        If FolderBrowserDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
            If Config.命名方式 = 1 Then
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
            ' After the path is stored and saved, the thumbnail images and the list view are
            ' cleared so they no longer show files from the previous folder.
            Me.TextBox文件目录.Text = FolderBrowserDialog1.SelectedPath
            Me.SaveConfig()
            ImageList1.Images.Clear()
            ListView1.Clear()
            FolderBrowserDialog1.Dispose()
        End If
    End Sub
    ''' <summary>
    ''' Restores the default brightness, but only with the main camera open. The label and the
    ''' trackbar are updated to match. The auto-exposure box is ticked when the stored setting is
    ''' off.
    ''' </summary>
    Private Sub Button默认_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button默认.Click
        '默认'
        If isOpenMainCam Then
            CAM_ProSetA(0, 亮度默认值, 2)
            Me.Label亮度.Text = 亮度默认值
            Me.TrackBar亮度.Value = 亮度默认值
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

    ''' <summary>
    ''' Requests two captures about one second apart: first with format index 1, then with index 0.
    ''' The calling thread is blocked for roughly two seconds.
    ''' </summary>
    Private Sub 颜色格式拍照()
        '颜色格式拍照' 
        System.Threading.Thread.Sleep(1000)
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

        ' Only 2- or 3-character numeric DPI text within 11 to 800 is accepted. Anything else
        ' restores the stored value in the box.
        If (Me.TextBoxXDPI.TextLength = 3 Or Me.TextBoxXDPI.TextLength = 2) AndAlso IsNumeric(Me.TextBoxXDPI.Text) Then
            ' IsNumeric guarantees the text converts to Integer. For example, "300" is stored,
            ' "900" and "-50" fail the 11 to 800 range and are replaced, and "1.5" rounds to 2 and
            ' is replaced.
            Dim tmpxdpi As Integer = Me.TextBoxXDPI.Text
            If ((tmpxdpi > 10) And (tmpxdpi < 801)) Then
                Config.XDPI = tmpxdpi
            Else
                Me.TextBoxXDPI.Text = Config.XDPI
            End If
        Else
            Me.TextBoxXDPI.Text = Config.XDPI
        End If

        If (Me.TextBoxYDPI.TextLength = 3 Or Me.TextBoxYDPI.TextLength = 2) AndAlso IsNumeric(Me.TextBoxYDPI.Text) Then
            Dim tmpydpi As Integer = Me.TextBoxYDPI.Text
            If ((tmpydpi > 10) And (tmpydpi < 801)) Then
                Config.YDPI = tmpydpi
            Else
                Me.TextBoxYDPI.Text = Config.YDPI
            End If
        Else
            Me.TextBoxYDPI.Text = Config.YDPI
        End If

        ' The naming check runs after the DPI fields, so valid DPI values are kept in Config even
        ' when the capture is refused.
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

            ' In ID-card mode, an existing SFZ_out.jpg in the application folder stops the capture
            ' entirely.
            Dim fexist As Boolean = System.IO.File.Exists(My.Application.Info.DirectoryPath & "\" & "SFZ_out.jpg")

            If fexist Then Exit Sub

            Config.是否纠偏 = True

            If Me.CheckBox自动纠偏.Checked = False Then
                Me.CheckBox自动纠偏.Checked = True
            End If
        End If
        ' In smart-shoot mode, the click only updates DPI and ID-card settings and requests no
        ' frame.
        If isWiseShoot = False Then

            ' A joined capture is requested only when JoinInMainCam is nonzero and the secondary
            ' camera is open.
            If (JoinInMainCam <> 0 And isOpenSecCam) Then isJoinTakePhoto = True

            ' Maps the checkbox combination to colorCatch, colorModel and the format index. All
            ' three boxes give 30/4/2, colour+gray gives 20/3/1, colour+black gives 20/2/2, and
            ' gray+black gives 20/1/2. Because the all-three test comes first, it takes precedence
            ' over the pairs.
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

                ' A single ticked box selects index 0, 1 or 2 with colorCatch and colorModel at 0.
                If (Me.ColorCheckBox.Checked = True) Then
                    Config.颜色格式Index = 0
                ElseIf (Me.GrayCheckBox.Checked = True) Then
                    Config.颜色格式Index = 1
                ElseIf (Me.BlackCheckBox.Checked = True) Then
                    Config.颜色格式Index = 2
                Else
                    ' With no box ticked, colour is selected and its box is ticked so the UI
                    ' matches the index.
                    Me.ColorCheckBox.Checked = True
                    Config.颜色格式Index = 0
                End If


                colorCatch = 0
                colorModel = 0
            End If

            ' The request flag is raised only after the colour fields are final.
            isGetBmp = True

        End If

    End Sub

    ''' <summary>
    ''' Opens the camera's settings dialog, but only when the main camera is open.
    ''' </summary>
    Private Sub Button主图像设置_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button主图像设置.Click
        '图像设置'
        If isOpenMainCam Then
            Call CAM_showDLGA()
        End If
    End Sub

    '键盘事件处理显示'

    Public Sub keyboardback_do(ByVal type As Integer, ByVal len As Integer)

        ' Dispatches on type: 2 zooms out, 1 zooms in, 32 rotates and 16 captures. The len
        ' argument is not used, and other codes do nothing. Zooming works only when JoinInMainCam
        ' is 0.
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
                ' Rotation is refused while isVideoWorking is set. The refusal message is in
                ' Chinese only, whatever ComboBox语言 says.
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
            If (TextBoxXDPI.TextLength = 3 Or TextBoxXDPI.TextLength = 2) AndAlso IsNumeric(TextBoxXDPI.Text) Then
                Dim tmpxdpi As Integer = TextBoxXDPI.Text
                If ((tmpxdpi > 10) And (tmpxdpi < 801)) Then
                    Config.XDPI = tmpxdpi
                Else
                    TextBoxXDPI.Text = Config.XDPI
                End If
            Else
                TextBoxXDPI.Text = Config.XDPI
            End If

            If (TextBoxYDPI.TextLength = 3 Or TextBoxYDPI.TextLength = 2) AndAlso IsNumeric(TextBoxYDPI.Text) Then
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
                ' Unlike the button, an open secondary camera that is not joined also gets a
                ' capture request through isGetSecBmp.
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
        ' While isWaitCatchImg is set, frames are dropped before any buffer is touched. Without
        ' goflag, nothing is written and no handler is posted.
        If isWaitCatchImg Then
            Exit Sub
        End If
        If goflag Then

            ' At 0 degrees in colour, catchData crops straight from the camera pointer. The gray
            ' and black paths convert into bufo first and then crop bufo in place.
            If 翻转角度 = 0 Then
                If Config.颜色格式Index = 0 Then ' 彩色处理 ''
                    If isCatchImg Then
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


            ' After a 90-degree rotation the frame is hh wide and ww tall, so the crop size is
            ' swapped and the origin becomes (hh-h-starty, startx). For example, with a 640x480
            ' frame and a 100x50 crop at (20,30), the result is a 50x100 crop at (400,20).
            If 翻转角度 = 90 Then
                If Config.颜色格式Index = 0 Then
                    rora90(ptr, ww, hh, bufo)

                    If isCatchImg Then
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

            ' At 180 degrees the size is unchanged and the origin is mirrored on both axes to
            ' (ww-w-startx, hh-h-starty). With the same example, that is (520,400).
            If 翻转角度 = 180 Then
                If Config.颜色格式Index = 0 Then ' 彩色处理''
                    rora180(ptr, ww, hh, bufo)

                    If isCatchImg Then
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

            ' At 270 degrees the frame is hh by ww and the origin becomes (starty, ww-w-startx).
            ' With the same example, that is (30,520) for a 50x100 crop.
            If 翻转角度 = 270 Then
                If Config.颜色格式Index = 0 Then ' 彩色处理 
                    rora270(ptr, ww, hh, bufo)

                    If isCatchImg Then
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

            ' BeginInvoke queues the handler on the UI thread and returns at once. An angle other
            ' than 0, 90, 180 or 270 leaves bufo as it was but still posts the handler.
            Me.BeginInvoke(New EventHandler(AddressOf Me.主头数据处理))
        End If
    End Sub


    Public Sub callback_do2(ByVal ptr2 As IntPtr, ByVal ww As Integer, ByVal hh As Integer)

        ' The secondary frame is only rotated in colour into bufo2, with no format choice and no
        ' cropping. Other rora values leave bufo2 unchanged.
        If goflag2 Then
            If rora = 0 Then rora0(ptr2, ww, hh, bufo2)
            If rora = 90 Then rora90(ptr2, ww, hh, bufo2)
            If rora = 180 Then rora180(ptr2, ww, hh, bufo2)
            If rora = 270 Then rora270(ptr2, ww, hh, bufo2)
            Me.BeginInvoke(New EventHandler(AddressOf Me.副头数据处理))
        End If

    End Sub

    ''' <summary>
    ''' Builds an off-screen bitmap sized to Panel11 at call time. gr_All and grSrc both draw into
    ''' it, and grDest draws onto the panel's window.
    ''' </summary>
    Private Sub CamControl_Load()
        '主图像窗口初始化''
        Me.放大倍数 = 10
        bm_All = New Bitmap(Panel11.Width, Panel11.Height)
        gr_All = Graphics.FromImage(bm_All)
        grDest = Graphics.FromHwnd(Me.Panel11.Handle)
        grSrc = Graphics.FromImage(bm_All)

    End Sub
    Public Sub changeSecCam()
        '更改副头'
        Dim i, widindex As Integer
        Dim scale As Integer = 1

        ' Odd modes 1, 3, 5 and 7 select videoMode 1 with scale 1. Modes 2 and 6 select videoMode
        ' 0 with scale 2, and mode 4 selects scale 4. Mode 0 and unknown values keep the previous
        ' videoMode and scale 1.
        mySecCam.supportMode = GetCamFormat(mySecCam.id)

        Select Case mySecCam.supportMode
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

        ' Only the width array is checked. When it is Nothing, the combo keeps its previous items.
        If sImgWidth Is Nothing Then Exit Sub

        mySecCam.width = sImgWidth(0)
        mySecCam.height = sImgHeight(0)
        Me.ComboBox副头分辨率.Items.Clear()
        For i = 0 To sImgWidth.Length - 1
            Me.ComboBox副头分辨率.Items.Add(sImgWidth(i) & "*" & sImgHeight(i))
        Next
        widindex = 0
        ' Picks the first resolution of at most 307200 pixels (640x480). For example, the list
        ' 1280x720, 640x480 selects index 1. If nothing fits, index 0 is kept.
        For i = 0 To sImgWidth.Length - 1
            If sImgWidth(i) * sImgHeight(i) <= 307200 Then
                widindex = i
                Exit For
            End If
        Next
        mySecCam.width = sImgWidth(widindex)
        mySecCam.height = sImgHeight(widindex)
        ' Setting SelectedIndex can raise the combo's SelectedIndexChanged event.
        Me.ComboBox副头分辨率.SelectedIndex = widindex
    End Sub

End Class
