' Handles the scanner form's capture buttons, keyboard codes and per-frame camera callbacks.
' Buttons and keyboard codes do not save images themselves. They check naming and DPI input and
' then raise flags such as isGetBmp, isGetSecBmp and isJoinTakePhoto, which the frame-processing
' code of the class acts on. callback_do and callback_do2 copy each incoming frame into bufo or
' bufo2, rotated by the current angle and optionally cropped, then queue 主头数据处理 or 副头数据处理 on the
' UI thread with BeginInvoke. changeSecCam chooses the secondary camera's video mode and a default
' resolution.
Imports System.Threading
Imports System.IO

Partial Public Class Scan
    Inherits Form

#Region "界面消息处理函数"
    ''' <summary>
    ''' Secondary camera capture only raises isGetSecBmp, and only while that camera is open. The
    ''' image itself is taken by whatever handles the next secondary frame.
    ''' </summary>
    Private Sub Button副头拍照_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button副头拍照.Click
        If Not CheckNameRule() Then
            ' The message is picked by ComboBox语言 index 0 to 7. For any other index nothing is
            ' shown, but the handler still returns.
            If ComboBox语言.SelectedIndex = 0 Then MsgBox("自定义命名时,前缀或者后缀输入不能为空")
            If ComboBox语言.SelectedIndex = 1 Then MsgBox("自定義命名時,前綴或者後綴輸入不能為空")
            If ComboBox语言.SelectedIndex = 2 Then MsgBox("Prefix or suffix input can not be empty")
            If ComboBox语言.SelectedIndex = 3 Then MsgBox("カスタム名前の場合、プレフィックスまたは拡張子入力は空にできません。")
            If ComboBox语言.SelectedIndex = 4 Then MsgBox("L'entrée du préfixe ou du suffixe ne peut pas être vide lors de la personnalisation du nom")
            If ComboBox语言.SelectedIndex = 5 Then MsgBox("Beim Anpassen eines Namens kann der Präfix- oder Suffix-Eingang nicht leer sein")
            If ComboBox语言.SelectedIndex = 6 Then MsgBox("Prefisso o suffisso non può essere vuoto ")
            If ComboBox语言.SelectedIndex = 7 Then MsgBox("La entrada de prefijo o sufijo no puede estar vacía")
            Return
        End If

        If isOpenSecCam Then
            isGetSecBmp = True
        End If
    End Sub

    ''' <summary>
    ''' Opens the secondary camera's settings dialog, and only when that camera is open.
    ''' </summary>
    Private Sub Button副头设置_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button副头设置.Click
        If isOpenSecCam = False Then
            Return
        End If

        Call CAM_showDLGB()
    End Sub

    ''' <summary>
    ''' Starts continuous shooting. While isWiseShoot is set, the main capture button and keyboard
    ''' code 17 both return without requesting a frame.
    ''' </summary>
    Private Sub Button连拍_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button连拍.Click
        If Not CheckNameRule() Then
            If ComboBox语言.SelectedIndex = 0 Then MsgBox("自定义命名时,前缀或者后缀输入不能为空")
            If ComboBox语言.SelectedIndex = 1 Then MsgBox("自定義命名時,前綴或者後綴輸入不能為空")
            If ComboBox语言.SelectedIndex = 2 Then MsgBox("Prefix or suffix input can not be empty")
            If ComboBox语言.SelectedIndex = 3 Then MsgBox("カスタム名前の場合、プレフィックスまたは拡張子入力は空にできません。")
            If ComboBox语言.SelectedIndex = 4 Then MsgBox("L'entrée du préfixe ou du suffixe ne peut pas être vide lors de la personnalisation du nom")
            If ComboBox语言.SelectedIndex = 5 Then MsgBox("Beim Anpassen eines Namens kann der Präfix- oder Suffix-Eingang nicht leer sein")
            If ComboBox语言.SelectedIndex = 6 Then MsgBox("Prefisso o suffisso non può essere vuoto")
            If ComboBox语言.SelectedIndex = 7 Then MsgBox("La entrada de prefijo o sufijo no puede estar vacía")
            Return
        End If


        ' In ID-card mode, deskewing is forced on in both Config and the checkbox before
        ' continuous shooting starts.
        If isSFZshoot Then
            Config.是否纠偏 = True
            If Not CheckBox自动纠偏.Checked Then
                CheckBox自动纠偏.Checked = True
            End If
        End If

        WiseShoot.Show()
        isWiseShoot = True
        ' Both buffers hold three bytes per pixel of the main camera's current size. VB's ReDim
        ' takes an upper bound, so 640x480 gives 921,601 elements.
        ReDim vsBuf(ImgHeight * ImgWidth * 3)
        ReDim transBuf(ImgWidth * ImgHeight * 3)
        control_disaenable()
    End Sub

    ''' <summary>
    ''' The chosen folder is written to config immediately, and the thumbnail list and view are
    ''' emptied. Cancelling the dialog changes nothing.
    ''' </summary>
    Private Sub Button浏览_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button浏览.Click
        If (FolderBrowserDialog1.ShowDialog() = DialogResult.OK) Then
            TextBox文件目录.Text = FolderBrowserDialog1.SelectedPath
            SaveConfig()
            ImageList1.Images.Clear()

            ListView1.Clear()
            FolderBrowserDialog1.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Restores the main camera's brightness to 亮度默认值 through CAM_ProSetA, then updates the label
    ''' and trackbar to match. The checkbox is ticked only when Config says auto exposure is off.
    ''' </summary>
    Private Sub Button默认_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button默认.Click
        If isOpenMainCam Then
            CAM_ProSetA(0, 亮度默认值, 2)
            Label亮度.Text = 亮度默认值
            TrackBar亮度.Value = 亮度默认值
            If Not Config.是否自动曝光 Then
                CheckBox自动曝光.Checked = True
            End If
        End If
    End Sub

    Private Sub Button配水印_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button配水印.Click
        WaterMark.Show()
    End Sub

    Private Sub ColorModelChange(ByVal type As Integer)

    End Sub

    ''' <summary>
    ''' Requests a gray frame and then, one second later, a color frame by setting Config.颜色格式Index
    ''' and isGetBmp. It blocks its calling thread for about two seconds. The first request is only
    ''' taken if the frame handler consumes isGetBmp before the second overwrites the format.
    ''' </summary>
    Private Sub 颜色格式拍照()
        Thread.Sleep(1000)

        Config.颜色格式Index = 1
        isGetBmp = True

        Thread.Sleep(1000)
        Config.颜色格式Index = 0
        isGetBmp = True
    End Sub

    ''' <summary>
    ''' Main camera capture runs in this order: ensure the folder exists, check for an overwrite in
    ''' naming mode 1, validate DPI, check the naming rule, handle stitching and ID-card conditions,
    ''' choose the color format, and finally raise isGetBmp.
    ''' </summary>
    Private Sub Button主头拍照_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button主头拍照.Click

        '如果文件夹不存在，就创建
        If Dir(TextBox文件目录.Text, FileAttribute.Directory) = "" Then
            MkDir(TextBox文件目录.Text)
        End If

        ' In naming mode 1 the name is built here only to detect a collision. For example, rule
        ' "doc" and serial "0005" give "doc_0005", and an empty rule gives just "0005".
        If Config.命名方式 = 1 Then
            Config.命名后缀 = TextBox后缀.Text '设置图片命名后缀
            Config.命名规则 = TextBox命名.Text
            Dim img_name As String
            Dim serial As String = GetSuffix()
            If Config.命名规则 = "" Then
                img_name = serial
            Else
                img_name = Config.命名规则 & "_" & serial
            End If
            Dim fileSavePath As String = TextBox文件目录.Text & "\\" & img_name
            ' The extension follows ComboBox文件类型: 0 bmp, 1 jpg, 2 tif, 3 pdf, 4 png, 5 gif. Any
            ' other index leaves the path without an extension.
            If ComboBox文件类型.SelectedIndex = 1 Then
                fileSavePath = fileSavePath & ".jpg"
            ElseIf ComboBox文件类型.SelectedIndex = 0 Then
                fileSavePath = fileSavePath & ".bmp"
            ElseIf ComboBox文件类型.SelectedIndex = 2 Then
                fileSavePath = fileSavePath & ".tif"
            ElseIf ComboBox文件类型.SelectedIndex = 3 Then
                fileSavePath = fileSavePath & ".pdf"
            ElseIf ComboBox文件类型.SelectedIndex = 4 Then
                fileSavePath = fileSavePath & ".png"
            ElseIf ComboBox文件类型.SelectedIndex = 5 Then
                fileSavePath = fileSavePath & ".gif"
            End If

            If File.Exists(fileSavePath) Then
                Dim w As DialogResult
                Dim str As String = "文件已存在,是否覆盖?"
                Dim title As String = "提示"
                ' Only languages 0 and 1 get Chinese text. Every other language index gets the
                ' English prompt.
                If ComboBox语言.SelectedIndex = 0 Then
                    str = "文件已存在,是否覆盖?"
                    title = "提示"
                ElseIf ComboBox语言.SelectedIndex = 1 Then
                    str = "檔案已存在，是否覆蓋？"
                    title = "提示"
                Else
                    str = "The file already exists, do you want to overwrite it?"
                    title = "Tips"
                End If

                w = MessageBox.Show(str, title, MessageBoxButtons.OKCancel, MessageBoxIcon.Question)
                ' Cancelling aborts the capture. By this point Config.命名后缀 and Config.命名规则 have
                ' already been updated from the text boxes.
                If Not (w = DialogResult.OK) Then Return
            End If
        ElseIf Config.命名方式 = 4 Then


        End If

        ' A DPI value is accepted only when the text is 2 or 3 characters long, numeric and
        ' between 11 and 800. Otherwise the box is reset to the stored value. "300" is stored,
        ' "10" and "900" are reset, and "5" and "1200" fail the length test.
        If (TextBoxXDPI.TextLength = 3 Or TextBoxXDPI.TextLength = 2) AndAlso IsNumeric(TextBoxXDPI.Text) Then
            Dim dpi As Integer = CInt(TextBoxXDPI.Text)
            If dpi > 10 And dpi < 801 Then
                Config.XDPI = dpi
            Else
                TextBoxXDPI.Text = Config.XDPI
            End If
        Else
            TextBoxXDPI.Text = Config.XDPI
        End If

        If (TextBoxYDPI.TextLength = 3 Or TextBoxYDPI.TextLength = 2) AndAlso IsNumeric(TextBoxYDPI.Text) Then
            Dim dpi As Integer = CInt(TextBoxYDPI.Text)
            If dpi > 10 And dpi < 801 Then
                Config.YDPI = dpi
            Else
                TextBoxYDPI.Text = Config.YDPI
            End If
        Else
            TextBoxYDPI.Text = Config.YDPI
        End If

        ' This check comes after DPI validation, so valid DPI values are saved even when the
        ' capture is refused here.
        If Not CheckNameRule() Then
            If ComboBox语言.SelectedIndex = 0 Then MsgBox("自定义命名时,前缀或者后缀输入不能为空")
            If ComboBox语言.SelectedIndex = 1 Then MsgBox("自定義命名時,前綴或者後綴輸入不能為空")
            If ComboBox语言.SelectedIndex = 2 Then MsgBox("Prefix or suffix input can not be empty")
            If ComboBox语言.SelectedIndex = 3 Then MsgBox("カスタム名前の場合、プレフィックスまたは拡張子入力は空にできません。")
            If ComboBox语言.SelectedIndex = 4 Then MsgBox("L'entrée du préfixe ou du suffixe ne peut pas être vide lors de la personnalisation du nom")
            If ComboBox语言.SelectedIndex = 5 Then MsgBox("Beim Anpassen eines Namens kann der Präfix- oder Suffix-Eingang nicht leer sein")
            If ComboBox语言.SelectedIndex = 6 Then MsgBox("Prefisso o suffisso non può essere vuoto")
            If ComboBox语言.SelectedIndex = 7 Then MsgBox("La entrada de prefijo o sufijo no puede estar vacía")
            Return
        End If

        If JoinInMainCam <> 0 Then
            SuitableSize()
        End If

        ' In ID-card mode the capture is silently ignored while SFZ_out.jpg exists in the
        ' application folder. Otherwise deskewing is forced on.
        If isSFZshoot Then
            If File.Exists(My.Application.Info.DirectoryPath & "\SFZ_out.jpg") Then
                Return
            End If

            Config.是否纠偏 = True
            If Not CheckBox自动纠偏.Checked Then
                CheckBox自动纠偏.Checked = True
            End If
        End If

        If isWiseShoot Then
            Return
        End If

        ' When the secondary camera is open but stitching is off, this path requests no secondary
        ' frame. Keyboard code 17 does request one in that case.
        If JoinInMainCam <> 0 And isOpenSecCam Then
            isJoinTakePhoto = True
        ElseIf isOpenSecCam Then

        End If

        ' Ticking several formats sets colorCatch to 20, or 30 for all three, and colorModel to 1
        ' through 4. For example, color plus gray gives 20, 3 and format index 1. A single tick
        ' sets only the format index (0 color, 1 gray, 2 black). No tick re-checks color and uses
        ' index 0.
        If ColorCheckBox.Checked And GrayCheckBox.Checked And BlackCheckBox.Checked Then
            colorCatch = 30
            colorModel = 4
            Config.颜色格式Index = 2
        ElseIf ColorCheckBox.Checked And GrayCheckBox.Checked Then
            colorCatch = 20
            colorModel = 3
            Config.颜色格式Index = 1
        ElseIf ColorCheckBox.Checked And BlackCheckBox.Checked Then
            colorCatch = 20
            colorModel = 2
            Config.颜色格式Index = 2
        ElseIf GrayCheckBox.Checked And BlackCheckBox.Checked Then
            colorCatch = 20
            colorModel = 1
            Config.颜色格式Index = 2
        Else
            If ColorCheckBox.Checked Then
                Config.颜色格式Index = 0
            ElseIf GrayCheckBox.Checked Then
                Config.颜色格式Index = 1
            ElseIf BlackCheckBox.Checked Then
                Config.颜色格式Index = 2
            Else
                ColorCheckBox.Checked = True
                Config.颜色格式Index = 0
            End If
            colorCatch = 0
            colorModel = 0
        End If

        ' The request flag is raised last, so the frame handler sees the final format and color
        ' settings.
        isGetBmp = True
    End Sub

    ''' <summary>
    ''' Opens the main camera's settings dialog, and only when that camera is open.
    ''' </summary>
    Private Sub Button主图像设置_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button主图像设置.Click
        If isOpenMainCam = False Then
            Return
        End If

        Call CAM_showDLGA()
    End Sub

#End Region

#Region "键盘键"
    ''' <summary>
    ''' Acts on a key code only when len is positive. Code 85 zooms out and 68 zooms in, both only
    ''' with the main camera open and stitching off. Code 34 rotates left. Code 17 captures. Any
    ''' other code is ignored.
    ''' </summary>
    Public Sub keyboardback_do(ByVal type As Integer, ByVal len As Integer)
        If len > 0 Then
            If type = 85 Then
                If isOpenMainCam = True Then
                    If JoinInMainCam = 0 Then '没拼接时，只能单摄像头使用放大缩小功能
                        ZoomOut()
                    End If
                End If
            ElseIf type = 68 Then
                If isOpenMainCam = True Then
                    If JoinInMainCam = 0 Then
                        ZoomIn()
                    End If
                End If
            ElseIf type = 34 Then
                If isOpenMainCam = True Then
                    ' Rotation is refused while recording. After rotating, the crop coordinates
                    ' are recomputed for the new orientation and the crop thread is refreshed, in
                    ' that order.
                    If isVideoWorking = False Then
                        RoatL()
                        Call 选择后裁边坐标(1)
                        RefrehCutThread()
                    Else
                        ' This message is shown in Chinese regardless of the language setting.
                        MsgBox("正在录像中,请勿旋转画面!")
                    End If
                End If
            ElseIf type = 17 Then
                ' Keyboard capture follows the main button's checks from the naming rule onward.
                ' It skips folder creation, the overwrite prompt, DPI validation and color
                ' selection, but also requests a secondary frame when that camera is open without
                ' stitching.
                If Not CheckNameRule() Then
                    If ComboBox语言.SelectedIndex = 0 Then MsgBox("自定义命名时,前缀或者后缀输入不能为空")
                    If ComboBox语言.SelectedIndex = 1 Then MsgBox("自定義命名時,前綴或者後綴輸入不能為空")
                    If ComboBox语言.SelectedIndex = 2 Then MsgBox("Prefix or suffix input can not be empty")
                    If ComboBox语言.SelectedIndex = 3 Then MsgBox("カスタム名前の場合、プレフィックスまたは拡張子入力は空にできません。")
                    If ComboBox语言.SelectedIndex = 4 Then MsgBox("L'entrée du préfixe ou du suffixe ne peut pas être vide lors de la personnalisation du nom")
                    If ComboBox语言.SelectedIndex = 5 Then MsgBox("Beim Anpassen eines Namens kann der Präfix- oder Suffix-Eingang nicht leer sein")
                    If ComboBox语言.SelectedIndex = 6 Then MsgBox("Prefisso o suffisso non può essere vuoto")
                    If ComboBox语言.SelectedIndex = 7 Then MsgBox("La entrada de prefijo o sufijo no puede estar vacía")
                    Return
                End If

                If JoinInMainCam <> 0 Then
                    SuitableSize()
                End If

                If isSFZshoot Then
                    If File.Exists(My.Application.Info.DirectoryPath & "\SFZ_out.jpg") Then
                        Return
                    End If

                    Config.是否纠偏 = True
                    If Not CheckBox自动纠偏.Checked Then
                        CheckBox自动纠偏.Checked = True
                    End If
                End If

                If isWiseShoot Then
                    Return
                End If

                If JoinInMainCam <> 0 And isOpenSecCam Then
                    isJoinTakePhoto = True
                ElseIf isOpenSecCam Then
                    isGetSecBmp = True
                End If

                isGetBmp = True
            End If
        End If
    End Sub

#End Region

#Region "视频回调"
    ''' <summary>
    ''' Called with a pointer to a ww by hh frame. The frame is written into bufo in the orientation
    ''' 翻转角度 and the format Config.颜色格式Index select, and then cropped when isCatchImg is set.
    ''' </summary>
    Public Sub callback_do(ByVal ptr As IntPtr, ByVal ww As Integer, ByVal hh As Integer)
        ' While isWaitCatchImg is set, frames are dropped entirely and no processing is queued.
        If isWaitCatchImg Then
            Return
        End If

        If goflag = True Then
            ' An angle other than 0, 90, 180 or 270 copies nothing into bufo, but the processing
            ' step is still queued.
            If 翻转角度 = 0 Then
                If Config.颜色格式Index = 0 Then
                    ' In color mode the crop reads straight from the camera pointer and skips the
                    ' copy. The gray and black modes convert into bufo first and then crop bufo in
                    ' place.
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

            ' After a 90° turn the image is hh wide and ww tall, so the crop size and image size
            ' are passed swapped. For example, hh=1080 with a 400-high crop at y=100 gives a crop
            ' x of 1080-(400+100)=580, while the crop y becomes startx_Catch.
            If 翻转角度 = 90 Then
                If Config.颜色格式Index = 0 Then
                    rora90(ptr, ww, hh, bufo)

                    If isCatchImg Then
                        Dim st_x, st_y As Integer
                        st_y = hh - (img_h_Catch + starty_Catch)
                        st_x = startx_Catch
                        catchData(bufo, bufo, img_h_Catch, img_w_Catch, st_y, st_x, hh, ww)
                    End If
                ElseIf Config.颜色格式Index = 1 Then
                    rora90Gray(ptr, ww, hh, bufo)

                    If isCatchImg Then
                        Dim st_x, st_y As Integer
                        st_y = hh - (img_h_Catch + starty_Catch)
                        st_x = startx_Catch
                        catchData(bufo, bufo, img_h_Catch, img_w_Catch, st_y, st_x, hh, ww)
                    End If
                ElseIf Config.颜色格式Index = 2 Then
                    rora90Black(ptr, ww, hh, bufo)

                    If isCatchImg Then
                        Dim st_x, st_y As Integer
                        st_y = hh - (img_h_Catch + starty_Catch)
                        st_x = startx_Catch
                        catchData(bufo, bufo, img_h_Catch, img_w_Catch, st_y, st_x, hh, ww)
                    End If
                End If
            End If

            ' At 180° both origins are mirrored. For example, ww=1920 with an 800-wide crop at
            ' x=200 gives 1920-(800+200)=920.
            If 翻转角度 = 180 Then
                If Config.颜色格式Index = 0 Then
                    rora180(ptr, ww, hh, bufo)

                    If isCatchImg Then
                        Dim st_x, st_y As Integer
                        st_y = hh - (img_h_Catch + starty_Catch)
                        st_x = ww - (img_w_Catch + startx_Catch)
                        catchData(bufo, bufo, img_w_Catch, img_h_Catch, st_x, st_y, ww, hh)
                    End If
                ElseIf Config.颜色格式Index = 1 Then
                    rora180Gray(ptr, ww, hh, bufo)

                    If isCatchImg Then
                        Dim st_x, st_y As Integer
                        st_y = hh - (img_h_Catch + starty_Catch)
                        st_x = ww - (img_w_Catch + startx_Catch)
                        catchData(bufo, bufo, img_w_Catch, img_h_Catch, st_x, st_y, ww, hh)
                    End If
                ElseIf Config.颜色格式Index = 2 Then
                    rora180Black(ptr, ww, hh, bufo)

                    If isCatchImg Then
                        Dim st_x, st_y As Integer
                        st_y = hh - (img_h_Catch + starty_Catch)
                        st_x = ww - (img_w_Catch + startx_Catch)
                        catchData(bufo, bufo, img_w_Catch, img_h_Catch, st_x, st_y, ww, hh)
                    End If
                End If
            End If

            ' At 270° the crop x is starty_Catch and the crop y is ww-(img_w_Catch+startx_Catch).
            ' Sizes are swapped as in the 90° case.
            If 翻转角度 = 270 Then
                If Config.颜色格式Index = 0 Then
                    rora270(ptr, ww, hh, bufo)

                    If isCatchImg Then
                        Dim st_x, st_y As Integer
                        st_y = starty_Catch
                        st_x = ww - (img_w_Catch + startx_Catch)
                        catchData(bufo, bufo, img_h_Catch, img_w_Catch, st_y, st_x, hh, ww)
                    End If
                ElseIf Config.颜色格式Index = 1 Then
                    rora270Gray(ptr, ww, hh, bufo)

                    If isCatchImg Then
                        Dim st_x, st_y As Integer
                        st_y = starty_Catch
                        st_x = ww - (img_w_Catch + startx_Catch)
                        catchData(bufo, bufo, img_h_Catch, img_w_Catch, st_y, st_x, hh, ww)
                    End If
                ElseIf Config.颜色格式Index = 2 Then
                    rora270Black(ptr, ww, hh, bufo)

                    If isCatchImg Then
                        Dim st_x, st_y As Integer
                        st_y = starty_Catch
                        st_x = ww - (img_w_Catch + startx_Catch)
                        catchData(bufo, bufo, img_h_Catch, img_w_Catch, st_y, st_x, hh, ww)
                    End If
                End If
            End If

            ' BeginInvoke queues 主头数据处理 on the form's thread and returns without waiting for it.
            BeginInvoke(New EventHandler(AddressOf 主头数据处理))
        End If
    End Sub

    ''' <summary>
    ''' The secondary camera has no crop or color-format handling. Its rotation comes from rora
    ''' rather than 翻转角度.
    ''' </summary>
    Public Sub callback_do2(ByVal ptr2 As IntPtr, ByVal ww As Integer, ByVal hh As Integer)
        If goflag2 = True Then
            If rora = 0 Then
                rora0(ptr2, ww, hh, bufo2)
            End If
            If rora = 90 Then
                rora90(ptr2, ww, hh, bufo2)
            End If
            If rora = 180 Then
                rora180(ptr2, ww, hh, bufo2)
            End If
            If rora = 270 Then
                rora270(ptr2, ww, hh, bufo2)
            End If

            BeginInvoke(New EventHandler(AddressOf 副头数据处理))
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Sets 放大倍数 to 10 and creates an off-screen bitmap at Panel11's current size. gr_All and grSrc
    ''' both draw on that bitmap, and grDest draws directly onto the panel. Later resizing of the
    ''' panel does not resize the bitmap.
    ''' </summary>
    Private Sub CamControl_Load()
        放大倍数 = 10
        bm_All = New Bitmap(Me.Panel11.Width, Me.Panel11.Height)
        gr_All = Graphics.FromImage(bm_All)
        grDest = Graphics.FromHwnd(Me.Panel11.Handle)

        grSrc = Graphics.FromImage(bm_All)
    End Sub

    Public Sub changeSecCam()
        Dim index As Integer

        ' Modes 1, 3, 5 and 7 use video mode 1 with format index 1. Modes 2 and 6 use video mode 0
        ' with index 2, and mode 4 uses video mode 0 with index 4. Any other value keeps the
        ' current video mode and uses index 1.
        mySecCam.supportMode = GetCamFormat(mySecCam.id)

        If mySecCam.supportMode = 1 Then
            mySecCam.videoMode = 1
            index = 1
        ElseIf mySecCam.supportMode = 2 Then
            mySecCam.videoMode = 0
            index = 2
        ElseIf mySecCam.supportMode = 3 Then
            mySecCam.videoMode = 1
            index = 1
        ElseIf mySecCam.supportMode = 4 Then
            mySecCam.videoMode = 0
            index = 4
        ElseIf mySecCam.supportMode = 5 Then
            mySecCam.videoMode = 1
            index = 1
        ElseIf mySecCam.supportMode = 6 Then
            mySecCam.videoMode = 0
            index = 2
        ElseIf mySecCam.supportMode = 7 Then
            mySecCam.videoMode = 1
            index = 1
        Else
            index = 1
        End If

        sImgWidth = GetCamPixWidths(mySecCam.id, index)
        sImgHeight = GetCamPixHeights(mySecCam.id, index)
        ' When no widths come back, the method returns before the combo box or the camera size is
        ' touched.
        If sImgWidth Is Nothing Then
            Exit Sub
        End If

        mySecCam.width = sImgWidth(0)
        mySecCam.height = sImgHeight(0)

        ComboBox副头分辨率.Items.Clear()
        For i = 0 To sImgWidth.Length - 1
            ComboBox副头分辨率.Items.Add(sImgWidth(i) & "*" & sImgHeight(i))
        Next

        ' The default is the first listed resolution of at most 307,200 pixels (640x480). For the
        ' list 1920x1080, 1280x720, 640x480 it picks index 2. If none qualifies, the first entry
        ' is used.
        Dim index2 As Integer = 0
        For i = 0 To sImgWidth.Length - 1
            If sImgWidth(i) * sImgHeight(i) <= 307200 Then
                index2 = i
                Exit For
            End If
        Next

        mySecCam.width = sImgWidth(index2)
        mySecCam.height = sImgHeight(index2)
        ' Setting SelectedIndex raises the combo box's SelectedIndexChanged event whenever the
        ' index actually changes.
        ComboBox副头分辨率.SelectedIndex = index2
    End Sub

End Class
