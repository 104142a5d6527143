' Saves the scanner settings, fits the preview image inside Panel11, filters keystrokes in several
' text boxes and runs the form's timers. The timers drive most of the camera lifecycle.
' Timer_CheckDev polls the camera count and opens or rebuilds the camera lists when it changes.
' Timer2切换 and Timer3切换 switch the main and secondary cameras in steps: close on one tick, reopen
' on the next, stop on the third. TimerClose shuts both cameras down one tick at a time before the
' application exits, and Timer连拍 raises a capture request on each tick of a timed burst. All of
' them share form fields such as RoateCount, myMainCam, isOpenMainCam and the step counters, so
' the order of ticks matters.
Imports System.IO
Imports System.Text
Imports NPOI.HPSF
Imports NPOI.POIFS
Imports NPOI.HSSF
Imports NPOI.SS
Imports NPOI.HSSF.UserModel
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices.Marshal
Imports System.Runtime

Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports Microsoft.Win32
Imports System.Threading
Imports System.Media

Imports System.Net.Sockets
Imports Spire.Pdf
Imports Spire.Pdf.General



Partial Public Class Scan
    Inherits System.Windows.Forms.Form

#Region "配置文件的保存和读取"
    ''' <summary>
    ''' Writes each setting as a key in the [SET] section of an INI file in My Documents. The
    ''' watermark text goes to its own file instead. A few Config fields are refreshed from the form
    ''' first (RotateDir, PrintType, NameRule), so the file matches what the user currently sees
    ''' rather than older Config values.
    ''' </summary>
    Sub setConfigParameter()
        Dim strIniFile As String
        strIniFile = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) & "\GPYScanOFFICESET.ini"

        WritePrivateProfileString("SET", "ImgIndex", Config.图像序号, strIniFile)

        WritePrivateProfileString("SET", "FileIndex", Config.文件格式Index, strIniFile)

        WritePrivateProfileString("SET", "ColorIndex", Config.颜色格式Index, strIniFile)

        ' q is reused below to hold 1 or 0 for each checkbox state before it is written.
        Dim q As Integer

        Dim strFile As String
        strFile = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) & "\watermark.txt"
        ' Passing False overwrites the watermark file, so it holds only the latest text.
        My.Computer.FileSystem.WriteAllText(strFile, Config.水印内容, False)

        WritePrivateProfileString("SET", "FontIndex", Config.字体Index, strIniFile)

        WritePrivateProfileString("SET", "WaterColor", Config.水印颜色选择Index, strIniFile)

        WritePrivateProfileString("SET", "OffSetX", Config.水印偏移X, strIniFile)

        WritePrivateProfileString("SET", "OffSetY", Config.水印偏移Y, strIniFile)

        WritePrivateProfileString("SET", "angle", Config.angle, strIniFile)


        WritePrivateProfileString("SET", "quanshuiyin", Config.全屏水印, strIniFile)
        WritePrivateProfileString("SET", "watermarkrowspacing", Config.watermarkrowspacing, strIniFile)
        WritePrivateProfileString("SET", "FontSize", Config.fontsize, strIniFile)


        WritePrivateProfileString("SET", "Alpa", Config.alpa, strIniFile)

        WritePrivateProfileString("SET", "ResolutionStr", Config.ResolutionStr, strIniFile)

        ' Copies the live rotation count into Config before saving, so the saved direction matches
        ' the preview.
        Config.RotateDir = RoateCount
        WritePrivateProfileString("SET", "RotateDir", Config.RotateDir, strIniFile)

        WritePrivateProfileString("SET", "isQrCheck", Config.isQrCheck, strIniFile)

        Config.PrintType = print_type
        WritePrivateProfileString("SET", "PrintType", Config.PrintType, strIniFile)

        WritePrivateProfileString("SET", "isAddMark", Config.isAddMark, strIniFile)

        WritePrivateProfileString("SET", "isCheckDir", Config.isCheckDir, strIniFile)

        WritePrivateProfileString("SET", "PdfEncrypt", Config.PdfEncrypt, strIniFile)

        WritePrivateProfileString("SET", "addSound", Config.addSound, strIniFile)

        WritePrivateProfileString("SET", "IsAddTime", Config.是否添加时间, strIniFile)

        WritePrivateProfileString("SET", "secCamTop", Config.secCamTop, strIniFile)

        WritePrivateProfileString("SET", "secCamLeft", Config.secCamLeft, strIniFile)

        WritePrivateProfileString("SET", "brightness", Config.亮度值, strIniFile)

        WritePrivateProfileString("SET", "exposure", Config.曝光值, strIniFile)

        WritePrivateProfileString("SET", "AutoExposure", Config.是否自动曝光, strIniFile)
        WritePrivateProfileString("SET", "NameType", Config.命名方式, strIniFile)


        Config.命名规则 = TextBox命名.Text
        ' An empty naming rule is saved as the literal text "NULL". Config.命名规则 itself is also
        ' changed, not just the saved value.
        If Config.命名规则 = "" Then Config.命名规则 = "NULL"
        WritePrivateProfileString("SET", "NameRule", Config.命名规则, strIniFile)


        ' An empty suffix falls back to "0001", and this default also replaces the value held in
        ' Config.
        If Config.命名后缀 = "" Then Config.命名后缀 = "0001"
        WritePrivateProfileString("SET", "NameSuffix", Config.命名后缀, strIniFile)


        WritePrivateProfileString("SET", "iscorrect", Config.是否纠偏, strIniFile)

        WritePrivateProfileString("SET", "ismorecut", Config.是否多图裁剪, strIniFile)
        WritePrivateProfileString("SET", "DelBackCol", Config.isDelBackCol, strIniFile)

        WritePrivateProfileString("SET", "ImgQuality", Config.图像质量, strIniFile)
        WritePrivateProfileString("SET", "XDPI", Config.XDPI, strIniFile)
        WritePrivateProfileString("SET", "YDPI", Config.YDPI, strIniFile)


        WritePrivateProfileString("SET", "blackToWhite", Config.是否黑边补白, strIniFile)

        WritePrivateProfileString("SET", "quhui", Config.是否去灰, strIniFile)
        WritePrivateProfileString("SET", "language", Config.语言选择, strIniFile)


        WritePrivateProfileString("SET", "isMjpg", Config.isMjpg, strIniFile)
        WritePrivateProfileString("SET", "isSaveICzpbmp", Config.isSaveICzpbmp, strIniFile)

        WritePrivateProfileString("SET", "isMirrorBitmap", Config.isMirrorBitmap, strIniFile)


        WritePrivateProfileString("SET", "ocrsave", Config.OCR是否保存图片, strIniFile)
        WritePrivateProfileString("SET", "ocrtype", Config.文件格式OCRIndex, strIniFile)

        WritePrivateProfileString("SET", "isPDFName", Config.isPDFName, strIniFile)
        WritePrivateProfileString("SET", "ischazhi", Config.是否插值, strIniFile)
        WritePrivateProfileString("SET", "isE1000", Config.isE1000, strIniFile)

        ' Each colour-mode checkbox is stored as 1 when checked and 0 otherwise.
        If ColorCheckBox.Checked Then
            q = 1
        Else
            q = 0
        End If
        WritePrivateProfileString("SET", "colorcheck", q, strIniFile)

        If GrayCheckBox.Checked Then
            q = 1
        Else
            q = 0
        End If
        WritePrivateProfileString("SET", "graycheck", q, strIniFile)

        If BlackCheckBox.Checked Then
            q = 1
        Else
            q = 0
        End If
        WritePrivateProfileString("SET", "blackcheck", q, strIniFile)

        ' The OCR-related keys are written only when isUseOcrFun is True. Otherwise the INI keeps
        ' whatever values it had, and only the in-memory ZhanpingIsStart is reset to 0.
        If isUseOcrFun = True Then
            If Me.CheckBox_ZhanpingStart.Checked = True Then
                q = 1
            Else
                q = 0
            End If
            WritePrivateProfileString("SET", "ZhanpingIsStart", q, strIniFile)

            If Me.CheckBox_ZhanpingFinger.Checked = True Then
                q = 1
            Else
                q = 0
            End If
            WritePrivateProfileString("SET", "ZhanpingIsFinger", q, strIniFile)

            If Me.CheckBox_ZhanpingQubian.Checked = True Then
                q = 1
            Else
                q = 0
            End If
            WritePrivateProfileString("SET", "ZhanpingIsQubian", q, strIniFile)



            If Me.CheckBox_FingerDouble.Checked = True Then
                q = 1
            Else
                q = 0
            End If
            WritePrivateProfileString("SET", "ZhanpingIsDouble", q, strIniFile)



            ' ZhanpingFunType encodes the mode as 1 for QuD, 2 for BW and 0 for neither. If both
            ' boxes are checked, QuD wins and the value is 1.
            If Me.CheckBox_zhanpingQuD.Checked = True Then
                q = 1
            ElseIf Me.CheckBox_zhanpingBW.Checked = True Then
                q = 2
            Else
                q = 0
            End If
            WritePrivateProfileString("SET", "ZhanpingFunType", q, strIniFile)
        Else
            Config.ZhanpingIsStart = 0
        End If
    End Sub
#End Region


    ''' <summary>
    ''' Computes the zoom percentage 放大倍数 and the start offsets so the image fits inside Panel11 and
    ''' is centred. Negative offsets shift the image inward. For example, with an 800x600 panel and
    ''' a 400x300 image, the image fits, so the zoom is 100 and the offsets are -200 and -150. A
    ''' 2000x1000 image has aspect 2, which is at least 800/600, so it is width-bound: zoom is 40
    ''' and Y is -((600-400)/2) = -100. The zoom text and the tick time are stored at the end for
    ''' the overlay.
    ''' </summary>
    Private Sub SuitableSize()
        Dim tempwidth As Integer
        Dim tempheight As Integer
        ' Rotation states 0 and 2 keep the image's own width and height. Any RoateCount other than
        ' 0 to 3 leaves the zoom and offsets unchanged.
        If RoateCount = 0 Or RoateCount = 2 Then
            If ImgWidth < Me.Panel11.Width And ImgHeight < Me.Panel11.Height Then
                放大倍数 = 100
                图片起始X = -((Me.Panel11.Width - ImgWidth) / 2)
                图片起始Y = -((Me.Panel11.Height - ImgHeight) / 2)
            Else
                ' A wider aspect than the panel means width is the limit, so X starts at 0 and the
                ' slack is split vertically. Otherwise height limits, Y is 0 and the slack goes to
                ' X.
                If ImgWidth / ImgHeight >= Me.Panel11.Width / Me.Panel11.Height Then
                    放大倍数 = (Me.Panel11.Width * 100) / ImgWidth
                    图片起始X = 0
                    图片起始Y = -((Me.Panel11.Height - (Me.Panel11.Width * (ImgHeight / ImgWidth))) / 2)
                Else
                    放大倍数 = (Me.Panel11.Height * 100) / ImgHeight
                    图片起始X = -((Me.Panel11.Width - (Me.Panel11.Height * (ImgWidth / ImgHeight))) / 2)
                    图片起始Y = 0
                End If
            End If
        ElseIf RoateCount = 1 Or RoateCount = 3 Then
            ' For rotation states 1 and 3 the displayed width and height are swapped before the
            ' same fitting rules apply.
            tempwidth = ImgHeight
            tempheight = ImgWidth
            If tempwidth < Me.Panel11.Width And tempheight < Me.Panel11.Height Then
                放大倍数 = 100
                图片起始X = -((Me.Panel11.Width - tempwidth) / 2)
                图片起始Y = -((Me.Panel11.Height - tempheight) / 2)
            Else
                If tempwidth / tempheight >= Me.Panel11.Width / Me.Panel11.Height Then
                    放大倍数 = (Me.Panel11.Width * 100) / tempwidth
                    图片起始X = 0
                    图片起始Y = -((Me.Panel11.Height - (Me.Panel11.Width * (tempheight / tempwidth))) / 2)
                Else
                    放大倍数 = (Me.Panel11.Height * 100) / tempheight
                    图片起始X = -((Me.Panel11.Width - (Me.Panel11.Height * (tempwidth / tempheight))) / 2)
                    图片起始Y = 0
                End If
            End If
        End If
        临时文字 = 放大倍数 & "%"
        临时文字时间 = GetTickCount()
    End Sub

    ''' <summary>
    ''' BeginInvoke queues 按扫描 on the form's thread and returns at once. Callers on another thread
    ''' therefore do not wait for the scan to finish.
    ''' </summary>
    Sub TakePhoto()
        Me.BeginInvoke(New System.EventHandler(AddressOf 按扫描))
    End Sub


    ''' <summary>
    ''' Only digits and Backspace get through. Char.IsDigit also accepts other Unicode decimal
    ''' digits, and pasted text does not pass through KeyPress at all.
    ''' </summary>
    Private Sub TextBox身份证间距_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox身份证间距.KeyPress
        If Char.IsDigit(e.KeyChar) Or e.KeyChar = ControlChars.Back Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub


    Private Sub TextBox手动合并间隔_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox手动合并间隔.KeyPress
        If Char.IsDigit(e.KeyChar) Or e.KeyChar = ControlChars.Back Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub

    Private Sub TextBoxXDPI_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBoxXDPI.KeyPress
        If Char.IsDigit(e.KeyChar) Or e.KeyChar = ControlChars.Back Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub
    Private Sub TextBoxYDPI_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBoxYDPI.KeyPress
        If Char.IsDigit(e.KeyChar) Or e.KeyChar = ControlChars.Back Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox后缀_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox后缀.KeyPress
        If Char.IsDigit(e.KeyChar) Or e.KeyChar = ControlChars.Back Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Rejects the characters Windows forbids in file names, plus "!" and "&amp;". Every other key,
    ''' including control keys, passes through.
    ''' </summary>
    Private Sub TextBox命名_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox命名.KeyPress
        Select Case e.KeyChar
            Case "!"
                e.Handled = True
            Case """"
                e.Handled = True
            Case "&"
                e.Handled = True
            Case "*"
                e.Handled = True
            Case "/"
                e.Handled = True
            Case ":"
                e.Handled = True

            Case "<"
                e.Handled = True
            Case ">"
                e.Handled = True
            Case "?"
                e.Handled = True
            Case "\"
                e.Handled = True
            Case "|"
                e.Handled = True
            Case Else
                e.Handled = False
        End Select
    End Sub

    ''' <summary>
    ''' Polls the number of cameras on each tick. While the main camera is closed, it reopens one
    ''' only when the count differs from the previous tick. While the main camera is open, it
    ''' rebuilds the camera lists when the count differs from allCamCount. When the count drops to
    ''' zero, everything is closed and cleared.
    ''' </summary>
    Private Sub Timer_CheckDev_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer_CheckDev.Tick

        Dim camCount As Integer = CAMAPI_CameraCount()
        If camCount > 0 Then
            isExistCam = True
            If isOpenMainCam = False Then
                allCamCount = camCount
                Timer_CheckDev.Enabled = False
                ' lastCamNum holds the previous tick's count, so an open is attempted only on a
                ' change. For example, going from 0 to 1 camera triggers it, while a steady 1 just
                ' sets isComboboxchange1.
                If camCount <> lastCamNum Then


                    ' The recording button is refreshed with state 2 when CheckICModuel reports
                    ' the module and state 3 otherwise, through Invoke on the form's thread.
                    Dim mkFlag1 As Boolean = CheckICModuel()
                    If mkFlag1 Then  '有
                        Invoke(New ThreadUiRefrehButton录像(AddressOf RefrehButton录像), 2)
                    Else
                        Invoke(New ThreadUiRefrehButton录像(AddressOf RefrehButton录像), 3)
                    End If

                    CheckPix_OpenMainCam()
                Else
                    isComboboxchange1 = True
                End If
                Timer_CheckDev.Enabled = True
            End If
            If isOpenMainCam = True Then
                ' allCamCount is set when the camera is opened and after each rebuild. A later
                ' plug or unplug makes the count differ and rebuilds both lists.
                If camCount <> allCamCount Then
                    Dim mkFlag1 As Boolean = CheckICModuel()
                    If mkFlag1 Then  '有
                        Invoke(New ThreadUiRefrehButton录像(AddressOf RefrehButton录像), 2)
                    Else
                        Invoke(New ThreadUiRefrehButton录像(AddressOf RefrehButton录像), 3)
                    End If
                    Me.ComboBox主摄像头.Items.Clear()
                    Me.ComboBox副摄像头.Items.Clear()
                    Dim zarray() As Byte = New Byte(7) {}
                    Dim znamearray() As Byte = New Byte(2048) {}
                    ' Both combo boxes get the same names in device order, so a combo index equals
                    ' the camera index. Each name is decoded as GB2312 without its trailing zero bytes.
                    For i As Integer = 0 To camCount - 1 Step 1
                        System.Array.Clear(znamearray, 0, znamearray.Length)
                        CAMAPI_CameraName(i, znamearray, 2048)
                        Dim StrName As String = ""
                        StrName = System.Text.Encoding.GetEncoding("gb2312").GetString(znamearray).TrimEnd(ChrW(0))
                        Me.ComboBox主摄像头.Items.Add(StrName)
                        Me.ComboBox副摄像头.Items.Add(StrName)
                    Next
                    allCamCount = camCount
                    myMainCam.id = 0
                    Me.ComboBox主摄像头.SelectedIndex = myMainCam.id
                    ' With several cameras, the first pass takes the first index passing the PID
                    ' check with argument 1 as the main camera. If none passes, the second pass
                    ' with argument 0 only moves the combo selection. With one camera, index 0
                    ' stays.
                    If camCount > 1 Then  '有两个摄像头，那么检测第一个匹配到PID的为主摄像头
                        Dim isFindPID As Boolean = False
                        For i As Long = 0 To camCount - 1 Step 1
                            isFindPID = 只判断PID是否通过最初(CInt(i), 1)
                            If isFindPID = True Then
                                myMainCam.id = CInt(i)
                                Me.ComboBox主摄像头.SelectedIndex = CInt(i)
                                Exit For
                            End If
                        Next
                        If isFindPID = False Then
                            For i As Long = 0 To camCount - 1 Step 1
                                isFindPID = 只判断PID是否通过最初(CInt(i), 0)
                                If isFindPID = True Then
                                    Me.ComboBox主摄像头.SelectedIndex = CInt(i)
                                    Exit For
                                End If
                            Next
                        End If
                    End If
                    ' Runs after the lists and selection are rebuilt, so the main-camera change
                    ' sees the new indexes.
                    CheckPix_ChangeMainCam()
                End If
            End If
        Else
            ' The isExistCam flag makes this cleanup run once, on the change from some cameras to
            ' none, rather than on every empty tick.
            If isExistCam = True Then
                isExistCam = False
                CloseCamera()
                isOpenMainCam = False
                FilePropertie.isOpen = False
                Me.ComboBox主摄像头.Items.Clear()
                Me.ComboBox副摄像头.Items.Clear()
                Me.ComboBox副头分辨率.Items.Clear()
                Me.ComboBox主头分辨率.Items.Clear()
                Me.CheckBox打开副摄像头.Checked = False
                Me.Panel10.Hide()
            End If
        End If
        lastCamNum = camCount
    End Sub

    ''' <summary>
    ''' Hides Panel8 once the cursor has stayed still for more than 25 consecutive ticks. Any
    ''' movement shows it again and restarts the count, so the 26th still tick is the first to hide
    ''' it.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Dim Cursor As New System.Drawing.Point
        Cursor = System.Windows.Forms.Control.MousePosition
        If Math.Abs(Cursor.X - CursorX) = 0 And Math.Abs(Cursor.Y - CursorY) = 0 Then
            CurCount = CurCount + 1
        End If
        If Math.Abs(Control.MousePosition.X - CursorX) > 0 Or Math.Abs(Control.MousePosition.Y - CursorY) > 0 Then
            Me.Panel8.Visible = True
            CurCount = 0
        End If
        If CurCount > 25 Then
            Me.Panel8.Visible = False
        End If

        ' Stores the position for comparison on the next tick.
        CursorX = Control.MousePosition.X
        CursorY = Control.MousePosition.Y
    End Sub

    ''' <summary>
    ''' Switches the main camera in three ticks. The first closes it, the second reopens it with
    ''' myMainCam's id, mode and size if the PID check passes, and the third stops the timer and
    ''' resets changcount. This leaves one timer interval between closing and reopening.
    ''' </summary>
    Private Sub Timer2切换_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer2切换.Tick
        changcount = changcount + 1
        If changcount = 1 Then
            CloseCamera()


        ElseIf changcount = 2 Then
            Dim Ispass As Boolean = 判断PID是否通过(myMainCam.id)
            If Ispass = True Then
                Dim flag As Integer
                Try
                    flag = OpenCamera(myMainCam.id, myMainCam.videoMode, myMainCam.width, myMainCam.height)
                    ' A nonzero result means the open failed, so the change flags are cleared.
                    ' changcount keeps counting, so the third tick still stops the timer.
                    If flag <> 0 Then
                        isChangeMainCam = False
                        isChangePix = False
                        isChangeMainCam = False
                        Exit Sub
                    Else
                        isOpenMainCam = True
                        FilePropertie.isOpen = True
                        ' Refits the preview, since the reopened camera may deliver a different
                        ' frame size.
                        SuitableSize()
                    End If
                Catch ex As Exception
                End Try

            End If

        ElseIf changcount = 3 Then
            Timer2切换.Enabled = False
            changcount = 0
        End If
    End Sub

    ''' <summary>
    ''' Runs the same close, reopen and stop sequence for the secondary camera, and repaints Panel10
    ''' on every tick.
    ''' </summary>
    Private Sub Timer3切换_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer3切换.Tick
        changcount2 = changcount2 + 1
        If changcount2 = 1 Then


            CloseCamera2()


        ElseIf changcount2 = 2 Then
            Dim Ispass As Boolean = 判断PID是否通过(mySecCam.id)
            If Ispass = True Then

                Dim flag As Integer


                Try
                    flag = OpenCamera2(mySecCam.id, mySecCam.videoMode, mySecCam.width, mySecCam.height)
                    ' On failure, picks the first listed resolution of at most 640*480 = 307200
                    ' pixels and retries with it. For example, from 1920x1080, 1280x720 and
                    ' 640x480 it picks index 2. If none qualifies, pt stays 0.
                    If flag <> 0 Then
                        '没有可用的分辨率了
                        Dim pt As Integer = 0
                        For i As Integer = 0 To sImgWidth.Length - 1
                            If sImgWidth(i) * sImgHeight(i) <= 640 * 480 Then
                                pt = i
                                Exit For
                            End If
                        Next
                        mySecCam.width = sImgWidth(pt)
                        mySecCam.height = sImgHeight(pt)
                        ' The retry passes the main camera's video mode and ignores the result.
                        ' The combo then shows the chosen index.
                        flag = OpenCamera2(mySecCam.id, myMainCam.videoMode, mySecCam.width, mySecCam.height)
                        Me.ComboBox副头分辨率.SelectedIndex = pt
                        Exit Sub
                    Else
                        isOpenSecCam = True
                        Dim ftempx As Double = myMainCam.height / Panel11.Height
                        Dim ftempy As Double = myMainCam.width / Panel11.Width
                        If ftempx < ftempy Then
                            ftempx = ftempy
                        End If
                        副头尺寸大小初始化()


                    End If

                Catch ex As Exception
                End Try

            End If
        ElseIf changcount2 = 3 Then
            Timer3切换.Enabled = False
            changcount2 = 0
        End If
        Me.Panel10.Invalidate()
    End Sub

    ''' <summary>
    ''' Shuts down over several ticks. Tick 1 does nothing, tick 2 closes the main camera, tick 3
    ''' the secondary and tick 4 closes the form and exits. Errors from closing are swallowed so the
    ''' sequence always reaches tick 4.
    ''' </summary>
    Private Sub TimerClose_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerClose.Tick
        close_state = close_state + 1
        If close_state = 2 Then

            If isOpenMainCam Then


                Try
                    CloseCamera()
                Catch ex As Exception

                End Try

            End If
        End If
        If close_state = 3 Then
            If isOpenSecCam Then

                Try
                    CloseCamera2()
                Catch ex As Exception

                End Try

            End If
        End If
        If close_state = 4 Then
            Me.Close()
            System.Windows.Forms.Application.Exit()
        End If
    End Sub

    ''' <summary>
    ''' While the main camera is open, CheckPaperAndFocus runs on every tick until FocuCount*400
    ''' reaches 600000, which is 1500 ticks. After that it runs only while CcFocuCount is below 3.
    ''' On the tick where FocuCount goes from 1499 to 1500, both branches call it. Neither counter
    ''' is reset here.
    ''' </summary>
    Private Sub TimerFocus_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerFocus.Tick


        If isOpenMainCam Then
            If FocuCount * 400 < 600000 Then
                CheckPaperAndFocus()
            End If
            FocuCount = FocuCount + 1
            If FocuCount * 400 >= 600000 Then
                If CcFocuCount < 3 Then
                    CheckPaperAndFocus()
                End If
                CcFocuCount = CcFocuCount + 1
            End If
        End If
    End Sub

    ''' <summary>
    ''' Resets the burst counter and its label, so Timer连拍 counts a new burst from zero against
    ''' TimingShot.AllCount.
    ''' </summary>
    Sub SetShotCount()
        shotCount = 0
        TimingShot.Label4.Text = shotCount
    End Sub
    ''' <summary>
    ''' Each tick raises one capture request until shotCount reaches TimingShot.AllCount, then
    ''' disables itself. For example, with AllCount 3, the third counted tick stops the timer.
    ''' </summary>
    Private Sub Timer连拍_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer连拍.Tick

        If shotCount < TimingShot.AllCount Then

            If isSFZshoot = True Then

                ' In ID-card mode the tick is skipped, without counting, while SFZ_out.jpg exists
                ' in the application folder. The burst therefore waits for that file to go away.
                Dim oldDir As String = My.Application.Info.DirectoryPath & "\" & "SFZ_out.jpg"
                If File.Exists(oldDir) Then
                    Exit Sub
                End If
                '没图片
                Config.是否纠偏 = True

                ' Keeps the deskew checkbox in step with Config.是否纠偏, which was just forced on.
                If Me.CheckBox自动纠偏.Checked = False Then
                    Me.CheckBox自动纠偏.Checked = True

                End If

            End If

            ' A join waits for the secondary frame, so it is asked for only while that camera is open.
            If Not isOpenSecCam Then
                isJoinTakePhoto = False
            ElseIf CheckBox与主画合并.Checked = True Then
                isJoinTakePhoto = True
            ElseIf CheckBox上下合并.Checked = True Then
                isJoinTakePhoto = True
            ElseIf CheckBox左右合并.Checked = True Then
                isJoinTakePhoto = True
            Else
                isJoinTakePhoto = False
            End If
            ' Blocks the form's thread for 100 ms before the capture flag is raised.
            Threading.Thread.Sleep(100)
            isGetBmp = True
            ' The count goes up when the request is raised, not when an image is saved.
            shotCount = shotCount + 1
            TimingShot.Label4.Text = shotCount
            If TimingShot.Label4.Visible = False Then
                TimingShot.Label4.Visible = True
            End If
            If shotCount >= TimingShot.AllCount Then
                Timer连拍.Enabled = False
            End If
        End If
    End Sub

End Class
