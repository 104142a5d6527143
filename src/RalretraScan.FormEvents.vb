' Handles the scanner window's lifecycle and input. On load it restores settings into the
' controls, starts device checks and centres the window; on close it defers shutdown through
' TimerClose, then saves settings and releases devices. A polling timer tracks how many cameras
' are attached, rebuilds the camera lists and picks a main camera when that count changes, and
' tears camera state down when all cameras are gone. Key presses set capture flags, the mouse
' wheel zooms, and SuitableSize computes the zoom percent and offsets that fit the image into
' Panel11. SaveMultipage writes a list of image files as one multi-frame file, and
' setConfigParameter persists Config to an INI file in My Documents.
Imports System.Runtime.InteropServices
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D
Imports System.IO
Imports NPOI.HSSF.UserModel
Imports NPOI.HPSF
Imports NPOI.HSSF
Imports NPOI.XSSF
Imports NPOI.OpenXmlFormats
Imports NPOI.OpenXmlFormats.Spreadsheet
Imports NPOI.SS.UserModel
Partial Public Class RalretraScan
    Inherits Form

    ''' <summary>
    ''' Writes every file in pathList as one frame of a single output at location, with LZW
    ''' compression. Returns True on success and False on any exception, which can leave a partly
    ''' written file. An empty list matches neither branch, so nothing is written and True is still
    ''' returned.
    ''' </summary>
    Public Function SaveMultipage(ByVal pathList As List(Of String), ByVal location As String) As Boolean
        Dim lp As Integer = 0
        Try
            ' Both branches share this codec, and the codec decides the output format.
            Dim Info As System.Drawing.Imaging.ImageCodecInfo = getCodecForstring()
            ' With a single path this is a plain one-frame save that passes only the compression
            ' parameter and no save flag.
            If pathList.Count() = 1 Then

                Using bitmap0 As Bitmap = Image.FromFile(CType(pathList(0), String))
                    Dim blen As EncoderParameters = New EncoderParameters(1)
                    blen.Param(0) = New EncoderParameter(Encoder.Compression, CType(EncoderValue.CompressionLZW, Int64))
                    bitmap0.Save(location, Info, blen)
                End Using

            Else
                If pathList.Count() > 1 Then

                    ' GDI+ multi-frame saving needs a fixed order. Save with MultiFrame opens the
                    ' output and writes frame 1, SaveAdd with FrameDimensionPage appends each
                    ' later frame, and a final SaveAdd with Flush closes the file. Without the
                    ' flush the file is incomplete.
                    Dim parameters As EncoderParameters = New EncoderParameters(2)
                    parameters.Param(0) = New EncoderParameter(Encoder.SaveFlag, CType(EncoderValue.MultiFrame, Int64))
                    parameters.Param(1) = New EncoderParameter(Encoder.Compression, CType(EncoderValue.CompressionLZW, Int64))
                    Dim pages As Integer

                    ' Every SaveAdd goes through bitmap0, so it must stay alive for the whole
                    ' loop; that is why the Using encloses both the loop and the flush.
                    Using bitmap0 As Bitmap = Image.FromFile(CType(pathList(0), String))
                        bitmap0.Save(location, Info, parameters)
                        ' Example: three paths give pages = 2, so lp runs 1 then 2, appending
                        ' pathList(1) and pathList(2) as frames 2 and 3.
                        pages = pathList.Count() - 1
                        lp = 1
                        While lp <= pages
                            parameters.Param(0) = New EncoderParameter(Encoder.SaveFlag, CType(EncoderValue.FrameDimensionPage, Int64))
                            parameters.Param(1) = New EncoderParameter(Encoder.Compression, CType(EncoderValue.CompressionLZW, Int64))
                            ' Each source bitmap is disposed right after it is appended. At most
                            ' two images are open at once, and each source file is freed from the
                            ' lock Image.FromFile holds.
                            Using bitmapN As Bitmap = Image.FromFile(CType(pathList(lp), String))
                                bitmap0.SaveAdd(bitmapN, parameters)
                            End Using
                            lp = lp + 1
                        End While
                        ' Only the save flag changes for the flush; Param(1) still holds the
                        ' compression entry.
                        parameters.Param(0) = New EncoderParameter(Encoder.SaveFlag, CType(EncoderValue.Flush, Int64))
                        bitmap0.SaveAdd(parameters)
                    End Using

                End If
            End If
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Runs after the form has closed. It clears the video flag, persists settings, calls
    ''' UninitBankCard, then closes ImagesJoin if it is still showing.
    ''' </summary>
    Private Sub Scan_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        isVideoWorking = False
        SaveConfig()
        UninitBankCard()
        FilePropertie.isOpen = False     '11.28
        If ImagesJoin.Visible = True Then
            ImagesJoin.Close()
        End If
    End Sub


    Private Sub Scan_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' The temporary SFZ_out.jpg in the application folder is removed on every close attempt,
        ' so the check for it in Scan_KeyDown starts clear next time.
        If File.Exists(My.Application.Info.DirectoryPath & "\SFZ_out.jpg") Then
            File.Delete(My.Application.Info.DirectoryPath & "\SFZ_out.jpg")
        End If
        If isAutoFocusThrRun = True Then
            isAutoFocusThrRun = False
        End If

        ' Closing is deferred. The first attempt is cancelled and TimerClose is started; an
        ' attempt made while TimerClose is already enabled goes through. The OCR teardown below
        ' runs on any attempt while isInitOcr is True.
        If TimerClose.Enabled = False Then
            e.Cancel = True
            TimerClose.Enabled = True
        End If
        If (isInitOcr) Then
            deInitOcr()
        End If
    End Sub
    Private Sub Scan_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Key codes 123 (F12) and 13 (Enter) both trigger a capture.
        If (e.KeyValue = 123 Or e.KeyValue = 13) Then

            If (JoinInMainCam = 1) Then
                SuitableSize()
            End If
            ' In SFZ shooting mode, an existing SFZ_out.jpg makes the key do nothing. Otherwise
            ' deskewing is forced on in both Config and its checkbox before capturing.
            If isSFZshoot = True Then
                If File.Exists(My.Application.Info.DirectoryPath & "\SFZ_out.jpg") Then
                    Return
                End If
                Config.是否纠偏 = True
                If CheckBox自动纠偏.Checked = False Then
                    CheckBox自动纠偏.Checked = True
                End If
            End If
            ' A capture is requested by raising isGetBmp. When the second camera is joined into
            ' the main view, isJoinTakePhoto is raised as well. With isWiseShoot set, neither flag
            ' changes.
            If isWiseShoot = False Then
                If JoinInMainCam = 1 And isOpenSecCam = True Then

                    isJoinTakePhoto = True

                End If
                isGetBmp = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Startup order matters. ConfigInit loads settings before any control is filled from Config,
    ''' and SaveConfig near the end writes back the values fixed here.
    ''' </summary>
    Private Sub Scan_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        maxWidthConnet = 0
        maxHeighConnet = 0

        RefrehIsCanVideoThread()
        ' If the form is as large as the working area in either dimension, it is shrunk to exactly
        ' the working area before being centred below.
        If Screen.PrimaryScreen.WorkingArea.Height <= Me.Height Or Screen.PrimaryScreen.WorkingArea.Width <= Me.Width Then
            Me.Height = Screen.PrimaryScreen.WorkingArea.Height
            Me.Width = Screen.PrimaryScreen.WorkingArea.Width
        End If

        Dim ScanOpenNum As Integer = 0
        ' Counts running processes that carry the scan process name and asks two other named
        ' processes to close their main windows. When more than one scan instance is counted, the
        ' first one enumerated is killed.
        For Each a In Process.GetProcesses
            If a.ProcessName = "SyvolioScan_Window_2010" Then
                ScanOpenNum += 1
            End If
            If a.ProcessName = "SyvolioView_2012" Then
                a.CloseMainWindow()
            End If
            If a.ProcessName = "SyvolioShow" Then
                a.CloseMainWindow()
            End If
        Next

        If ScanOpenNum > 1 Then
            For Each a In Process.GetProcesses

                If (a.ProcessName = "SyvolioScan_Window_2010") Then
                    a.Kill()
                    Exit For
                End If

            Next
        End If

        ConfigInit()

        当前日期 = Format(Now, "yyyy-MM-dd")

        ' The naming rule round-trips through TextBox命名, so Config.命名规则 afterwards holds exactly
        ' what the text box shows.
        TextBox命名.Text = Config.命名规则
        TextBox后缀.Text = Config.命名后缀
        Config.命名规则 = TextBox命名.Text

        ' These two values are reset at every startup, overriding whatever ConfigInit loaded.
        Config.身份证间距 = 5
        Config.手动合并间隔 = 0

        上一次纠边 = Config.是否纠偏

        lastCamNum = 0

        isFaceSDK = 0
        isFaceSDKOpen = 0
        bitmapFace = Nothing
        isFaceCheck = 0

        InitKeyBoard()
        isInitOcr = False
        isOCRworking = False

        GroupBox19.Visible = True
        GroupBox19.Visible = False
        条码命名 = ""

        TextBox身份证间距.Text = CStr(Config.身份证间距)
        TextBox手动合并间隔.Text = CStr(Config.手动合并间隔)

        ' 命名方式 values 1 to 5 select RadioButton1 to RadioButton5, and 6 selects RadioButton8. Any
        ' other value leaves the radio buttons as the designer set them.
        If Config.命名方式 = 1 Then
            RadioButton1.Checked = True
            RadioButton2.Checked = False
            RadioButton3.Checked = False
            RadioButton4.Checked = False
            RadioButton5.Checked = False
            RadioButton8.Checked = False
        ElseIf Config.命名方式 = 2 Then
            RadioButton1.Checked = False
            RadioButton2.Checked = True
            RadioButton3.Checked = False
            RadioButton4.Checked = False
            RadioButton5.Checked = False
            RadioButton8.Checked = False
        ElseIf Config.命名方式 = 3 Then
            RadioButton1.Checked = False
            RadioButton2.Checked = False
            RadioButton3.Checked = True
            RadioButton4.Checked = False
            RadioButton5.Checked = False
            RadioButton8.Checked = False
        ElseIf Config.命名方式 = 4 Then
            RadioButton1.Checked = False
            RadioButton2.Checked = False
            RadioButton3.Checked = False
            RadioButton4.Checked = True
            RadioButton5.Checked = False
            RadioButton8.Checked = False
        ElseIf Config.命名方式 = 5 Then
            RadioButton1.Checked = False
            RadioButton2.Checked = False
            RadioButton3.Checked = False
            RadioButton4.Checked = False
            RadioButton5.Checked = True
            RadioButton8.Checked = False
        ElseIf Config.命名方式 = 6 Then
            RadioButton1.Checked = False
            RadioButton2.Checked = False
            RadioButton3.Checked = False
            RadioButton4.Checked = False
            RadioButton5.Checked = False
            RadioButton8.Checked = True
        End If

        TextBoxXDPI.Text = CStr(Config.XDPI)
        TextBoxYDPI.Text = CStr(Config.YDPI)
        Timer_CheckDev.Enabled = True
        CamControl_Load()

        '设置窗口显示位置
        Me.Top = CInt(((Screen.PrimaryScreen.WorkingArea.Height - Me.Height) / 2))
        ' Each side gets half the spare space. For example, a working width of 1920 and a form
        ' width of 1280 give Left = 320.
        Me.Left = CInt(((Screen.PrimaryScreen.WorkingArea.Width - Me.Width) / 2))

        SaveConfig()
        FilePropertie.isOpen = False '11.28
        bm_缓存 = New Bitmap(240, 320)

        PrintDocument1 = New Printing.PrintDocument
        initdll()

        显示自动对焦按键()

        If CheckICModuel() = True Then
            ToolStripButton身份证.Visible = True
        Else
            ToolStripButton身份证.Visible = False
        End If

        ' CheckFingerModuel runs on its own thread, so the load does not wait for it.
        Dim Thread身份检测 As New Threading.Thread(AddressOf CheckFingerModuel)
        Thread身份检测.Start()
        ToolStrip1.Left = CInt((GroupBox15.Width - ToolStrip1.Width) / 2)

        ' Config.颜色格式Index follows the first checked box in the order colour, gray, black. If none
        ' is checked, the colour box is checked and index 0 is used.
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

    End Sub

    Private Sub Scan_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseWheel

        ' The sign of the scaled delta picks the direction, and zooming happens only when
        ' JoinInMainCam is 0. Delta 120 with 3 scroll lines gives 360/150 = 2.4, CInt 2, so
        ' ZoomOut. Delta -120 gives -2, so ZoomIn. A small delta such as 20 gives 0.4, which
        ' rounds to 0 and also goes to ZoomIn.
        If CInt(e.Delta * SystemInformation.MouseWheelScrollLines / 150) > 0 Then
            If JoinInMainCam = 0 Then
                ZoomOut()
            End If
        Else
            If JoinInMainCam = 0 Then
                ZoomIn()
            End If
        End If
    End Sub
    Private Sub Scan_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize

        ' Keeps ToolStrip1 horizontally centred in GroupBox15, and refits the image while the main
        ' camera is open.
        ToolStrip1.Left = CInt((GroupBox15.Width - ToolStrip1.Width) / 2)
        If isOpenMainCam Then
            SuitableSize()
        End If

        ' Minimizing unchecks CheckBox图像合并 and CheckBox身份证.
        If Me.WindowState = FormWindowState.Minimized Then
            CheckBox图像合并.Checked = False
            CheckBox身份证.Checked = False
        End If

    End Sub
    '副头拍照
    Public Sub SecCamTakePhoto()
        ' Invoke runs DoSecCamTakePhoto on the UI thread and blocks the caller until it finishes.
        ' TakePhoto below instead queues with BeginInvoke and returns at once.
        Me.Invoke(New EventHandler(AddressOf DoSecCamTakePhoto))
    End Sub
    '修改为.ini存储方式
    Public Sub setConfigParameter() ''11.30
        Dim filePath As String
        ' All settings go to section SET of an INI file in My Documents through
        ' WritePrivateProfileString. The watermark text goes to its own file, which is overwritten
        ' each time because append is False.
        filePath = Environment.GetFolderPath(System.Environment.SpecialFolder.MyDocuments) + "\RalretraOFFICESET.ini"

        WritePrivateProfileString("SET", "ImgIndex", Config.图像序号, filePath)
        WritePrivateProfileString("SET", "FileIndex", Config.文件格式Index, filePath)
        WritePrivateProfileString("SET", "ColorIndex", Config.颜色格式Index, filePath)

        Dim filePath1 = Environment.GetFolderPath(System.Environment.SpecialFolder.MyDocuments) + "\watermark.txt"
        My.Computer.FileSystem.WriteAllText(filePath1, Config.水印内容, False)
        WritePrivateProfileString("SET", "FontIndex", Config.字体Index, filePath)
        WritePrivateProfileString("SET", "WaterColor", Config.水印颜色选择Index, filePath)
        WritePrivateProfileString("SET", "OffSetX", Config.水印偏移X, filePath)
        WritePrivateProfileString("SET", "OffSetY", Config.水印偏移Y, filePath)
        WritePrivateProfileString("SET", "angle", Config.angle, filePath)
        WritePrivateProfileString("SET", "quanshuiyin", Config.全屏水印, filePath)
        WritePrivateProfileString("SET", "watermarkrowspacing", Config.watermarkrowspacing, filePath)
        WritePrivateProfileString("SET", "FontSize", Config.fontsize, filePath)
        WritePrivateProfileString("SET", "Alpa", Config.alpa, filePath)
        '  11.25
        WritePrivateProfileString("SET", "ResolutionStr", Config.ResolutionStr, filePath)

        ' The current rotation is copied into Config before it is written, so the INI holds the
        ' rotation actually in use.
        Config.RotateDir = RoateCount
        WritePrivateProfileString("SET", "RotateDir", Config.RotateDir, filePath)
        WritePrivateProfileString("SET", "isQrCheck", Config.isQrCheck, filePath)
        WritePrivateProfileString("SET", "PrintType", Config.PrintType, filePath)
        WritePrivateProfileString("SET", "isAddMark", Config.isAddMark, filePath)

        WritePrivateProfileString("SET", "isCheckDir", Config.isCheckDir, filePath)
        WritePrivateProfileString("SET", "PdfEncrypt", Config.PdfEncrypt, filePath)
        WritePrivateProfileString("SET", "addSound", Config.addSound, filePath)
        WritePrivateProfileString("SET", "IsAddTime", Config.是否添加时间, filePath)
        WritePrivateProfileString("SET", "secCamTop", Config.secCamTop, filePath)
        WritePrivateProfileString("SET", "secCamLeft", Config.secCamLeft, filePath)
        WritePrivateProfileString("SET", "brightness", Config.亮度值, filePath)
        WritePrivateProfileString("SET", "exposure", Config.曝光值, filePath)
        WritePrivateProfileString("SET", "AutoExposure", Config.是否自动曝光, filePath)
        WritePrivateProfileString("SET", "NameType", Config.命名方式, filePath)
        If Config.命名规则 = "" Then
            Config.命名规则 = "NULL"
        End If
        ' Whatever 命名规则 held before, the saved NameRule is the current text of TextBox命名. An empty
        ' suffix is stored as "0001".
        Config.命名规则 = TextBox命名.Text
        WritePrivateProfileString("SET", "NameRule", Config.命名规则, filePath)
        If Config.命名后缀 = "" Then
            Config.命名后缀 = "0001"
        End If
        WritePrivateProfileString("SET", "NameSuffix", Config.命名后缀, filePath)

        WritePrivateProfileString("SET", "iscorrect", Config.是否纠偏, filePath)
        WritePrivateProfileString("SET", "ismorecut", Config.是否多图裁剪, filePath)

        WritePrivateProfileString("SET", "DelBackCol", Config.isDelBackCol, filePath)
        WritePrivateProfileString("SET", "ImgQuality", Config.图像质量, filePath)
        WritePrivateProfileString("SET", "XDPI", Config.XDPI, filePath)
        WritePrivateProfileString("SET", "YDPI", Config.YDPI, filePath)
        WritePrivateProfileString("SET", "blackToWhite", Config.是否黑边补白, filePath)
        WritePrivateProfileString("SET", "quhui", Config.是否去灰, filePath)
        WritePrivateProfileString("SET", "language", Config.语言选择, filePath)
        WritePrivateProfileString("SET", "ocrsave", Config.OCR是否保存图片, filePath)
        WritePrivateProfileString("SET", "ocrtype", Config.文件格式OCRIndex, filePath)
        WritePrivateProfileString("SET", "isPDFName", Config.isPDFName, filePath)

        WritePrivateProfileString("SET", "ischazhi", Config.是否插值, filePath)
        WritePrivateProfileString("SET", "isE1000", Config.isE1000, filePath)
        ' Checkbox states are written as 1 or 0 rather than as Boolean text.
        WritePrivateProfileString("SET", "colorcheck", IIf(ColorCheckBox.Checked, 1, 0), filePath)
        WritePrivateProfileString("SET", "graycheck", IIf(GrayCheckBox.Checked, 1, 0), filePath)
        WritePrivateProfileString("SET", "blackcheck", IIf(BlackCheckBox.Checked, 1, 0), filePath)

    End Sub
    '缩放到合适大小
    Private Sub SuitableSize()

        ' Computes 放大倍数 as a percent, plus start offsets that centre the image in Panel11.
        ' RoateCount 1 and 3 swap width and height because the image is turned a quarter. Any
        ' other RoateCount leaves the previous zoom and offsets but still refreshes 临时文字.
        If RoateCount = 0 Or RoateCount = 2 Then
            ' A 400x300 image in an 800x600 panel is smaller both ways, so zoom is 100 with
            ' offsets -200 and -150; negative offsets place the image inside the panel. A
            ' 2000x1500 image has aspect 1.333, not below the panel's, so it fits to width: zoom
            ' 800*100/2000 = 40, X 0, Y -(600-600)/2 = 0.
            If ImgWidth < Panel11.Width And ImgHeight < Panel11.Height Then
                放大倍数 = 100
                图片起始X = -CInt((Panel11.Width - ImgWidth) / 2)
                图片起始Y = -CInt((Panel11.Height - ImgHeight) / 2)
            ElseIf (ImgWidth) / (ImgHeight) >= Panel11.Width / Panel11.Height Then
                放大倍数 = CInt(Panel11.Width * 100 / ImgWidth)
                图片起始X = 0
                图片起始Y = -CInt((Panel11.Height - Panel11.Width * (ImgHeight / ImgWidth)) / 2)
            Else
                放大倍数 = CInt(Panel11.Height * 100 / ImgHeight)
                图片起始X = -CInt((Panel11.Width - Panel11.Height * (ImgWidth / ImgHeight)) / 2)
                图片起始Y = 0
            End If
        ElseIf RoateCount = 1 Or RoateCount = 3 Then
            Dim heigh As Integer, width As Integer
            heigh = ImgHeight
            width = ImgWidth
            ' Uses the same three cases as above, with heigh as the displayed width and width as
            ' the displayed height.
            If heigh < Panel11.Width And width < Panel11.Height Then
                放大倍数 = 100
                图片起始X = -CInt((Panel11.Width - heigh) / 2)
                图片起始Y = -CInt((Panel11.Height - width) / 2)
            ElseIf (heigh) / (width) >= Panel11.Width / Panel11.Height Then
                放大倍数 = CInt(Panel11.Width * 100 / heigh)
                图片起始X = 0
                图片起始Y = -CInt((Panel11.Height - Panel11.Width * (width / heigh)) / 2)
            Else
                放大倍数 = CInt(Panel11.Height * 100 / width)
                图片起始X = -CInt((Panel11.Width - Panel11.Height * (heigh / width)) / 2)
                图片起始Y = 0
            End If
        End If

        临时文字 = CStr(放大倍数) + "%"
        临时文字时间 = GetTickCount
    End Sub

    Public Sub TakePhoto()
        ' Queues DoTakePhoto on the UI thread and returns immediately, so callers on other threads
        ' do not wait.
        Me.BeginInvoke(New EventHandler(AddressOf DoTakePhoto))
    End Sub
    Private Sub TextBox身份证间距_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox身份证间距.KeyPress

        ' Only digits and Backspace get through; setting Handled to True discards any other typed
        ' key. The next four handlers apply the same filter to their boxes.
        If Not (Char.IsDigit(e.KeyChar) Or e.KeyChar = ChrW(Keys.Back)) Then
            e.Handled = True
        Else
            e.Handled = False
        End If

    End Sub
    Private Sub TextBox手动合并间隔_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox手动合并间隔.KeyPress

        If Not (Char.IsDigit(e.KeyChar) Or e.KeyChar = ChrW(Keys.Back)) Then
            e.Handled = True
        Else
            e.Handled = False
        End If
    End Sub

    Private Sub TextBoxXDPI_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBoxXDPI.KeyPress

        If Not (Char.IsDigit(e.KeyChar) Or e.KeyChar = ChrW(Keys.Back)) Then
            e.Handled = True
        Else
            e.Handled = False
        End If
    End Sub
    Private Sub TextBoxYDPI_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBoxYDPI.KeyPress

        If Not (Char.IsDigit(e.KeyChar) Or e.KeyChar = ChrW(Keys.Back)) Then
            e.Handled = True
        Else
            e.Handled = False
        End If
    End Sub

    Private Sub TextBox后缀_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox后缀.KeyPress

        ' The suffix accepts only digits, in line with the numeric default 0001 used by
        ' setConfigParameter.
        If Not (Char.IsDigit(e.KeyChar) Or e.KeyChar = ChrW(Keys.Back)) Then
            e.Handled = True
        Else
            e.Handled = False
        End If
    End Sub
    Private Sub TextBox命名_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox命名.KeyPress
        ' Rejects eleven characters, most of which Windows forbids in file names; every other key
        ' is accepted.
        If Not (e.KeyChar = "!"c Or e.KeyChar = """"c Or e.KeyChar = "&"c Or e.KeyChar = "*"c Or e.KeyChar = "/"c Or e.KeyChar = ":"c Or e.KeyChar = "<"c Or e.KeyChar = ">"c Or e.KeyChar = "?"c Or e.KeyChar = "\"c Or e.KeyChar = "|"c) Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Polls the camera count on each tick. lastCamNum holds the previous tick's count, and
    ''' allCamCount holds the count last used to build the camera lists.
    ''' </summary>
    Private Sub Timer_CheckDev_Tick(sender As Object, e As EventArgs) Handles Timer_CheckDev.Tick
        Dim realCamAllCnt As Integer
        realCamAllCnt = CAMAPI_CameraCount()
        If realCamAllCnt > 0 Then
            isExistCam = True
            If isOpenMainCam = False Then
                allCamCount = realCamAllCnt
                ' The timer is stopped while the main camera is being opened and restarted
                ' afterwards, so no further tick runs during this work.
                Timer_CheckDev.Enabled = False

                ' A change in camera count since the last tick refreshes the record button
                ' (argument 2 when CheckICModuel is True, 3 otherwise) and calls
                ' CheckPix_OpenMainCam. An unchanged count only sets isComboboxchange1.
                If (realCamAllCnt <> lastCamNum) Then '相机数目不一样了才去检测
                    If (CheckICModuel()) Then
                        Invoke(New ThreadUiRefrehButton录像(AddressOf RefrehButton录像), 2)
                    Else
                        Invoke(New ThreadUiRefrehButton录像(AddressOf RefrehButton录像), 3)
                    End If
                    CheckPix_OpenMainCam()
                Else '不用检测相机索引改变了
                    isComboboxchange1 = True
                End If
                Timer_CheckDev.Enabled = True
            End If

            ' Also reached in the same tick right after the main camera opens. At that point
            ' allCamCount already equals the count, so the lists are rebuilt only when cameras are
            ' added or removed while open.
            If (True = isOpenMainCam) Then

                If (realCamAllCnt <> allCamCount) Then
                    If (CheckICModuel()) Then
                        Invoke(New ThreadUiRefrehButton录像(AddressOf RefrehButton录像), 2)
                    Else
                        Invoke(New ThreadUiRefrehButton录像(AddressOf RefrehButton录像), 3)
                    End If
                    Dim i As Integer
                    Dim cameraNameStr As String = ""
                    ComboBox主摄像头.Items.Clear()
                    ComboBox副摄像头.Items.Clear()
                    ' basebuffer has 2049 bytes because VB array bounds are inclusive. It is
                    ' cleared before each call so a shorter name keeps no bytes from the previous
                    ' one, and the GB2312 text is trimmed of trailing NULs.
                    Dim camIdBytes(7) As Byte
                    Dim basebuffer(2048) As Byte
                    For i = 0 To realCamAllCnt - 1
                        Array.Clear(basebuffer, 0, basebuffer.Length)
                        CAMAPI_CameraName(i, basebuffer, 2048)

                        cameraNameStr = ""
                        cameraNameStr = System.Text.Encoding.GetEncoding("gb2312").GetString(basebuffer).TrimEnd(ChrW(0))


                        ComboBox主摄像头.Items.Add(cameraNameStr)
                        ComboBox副摄像头.Items.Add(cameraNameStr)
                    Next
                    allCamCount = realCamAllCnt
                    ' Index 0 is the default. With more than one camera, the first camera that
                    ' passes 只判断PID是否通过最初 with argument 1 becomes the main camera. Failing that,
                    ' the first one passing with 0 is selected in ComboBox主摄像头 only, and
                    ' myMainCam.id stays 0.
                    myMainCam.id = 0
                    ComboBox主摄像头.SelectedIndex = myMainCam.id
                    '从这里再次查找PID
                    If realCamAllCnt > 1 Then
                        Dim isPassPix As Boolean = False

                        Dim camid As Long
                        For camid = 0 To realCamAllCnt - 1
                            isPassPix = 只判断PID是否通过最初(camid, 1)
                            If isPassPix = True Then
                                myMainCam.id = camid
                                ComboBox主摄像头.SelectedIndex = camid
                                Exit For
                            End If
                        Next

                        If isPassPix = False Then
                            For camid = 0 To realCamAllCnt - 1
                                isPassPix = 只判断PID是否通过最初(camid, 0)
                                If isPassPix = True Then

                                    ComboBox主摄像头.SelectedIndex = camid
                                    Exit For
                                End If
                            Next
                        End If

                    End If
                    ' CheckPix_ChangeMainCam runs after the lists are rebuilt, whichever index was
                    ' chosen.
                    CheckPix_ChangeMainCam()

                End If
            End If


        Else

            ' isExistCam makes the teardown run once when the last camera disappears, rather than
            ' on every tick with no cameras.
            If isExistCam = True Then
                isExistCam = False
                CloseCamera()
                isOpenMainCam = False
                FilePropertie.isOpen = False    '11.28
                ComboBox主摄像头.Items.Clear()
                ComboBox副摄像头.Items.Clear()
                ComboBox副头分辨率.Items.Clear()
                ComboBox主头分辨率.Items.Clear()
                CheckBox打开副摄像头.Checked = False
                Panel10.Hide()
            End If
        End If
        ' Updated on every tick, including ticks with no cameras, so a later reconnection is seen
        ' as a count change.
        lastCamNum = realCamAllCnt
    End Sub


End Class
