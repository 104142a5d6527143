' Handles several parts of the scanning form. The resolution button turns the main-camera combo
' text into a capture width and height for each sensor maximum width, then sets the edge-crop step
' and reinitializes the secondary-camera size. The Zhanping path builds output names from a naming
' rule and a zero-padded counter kept in Config.命名后缀. It then calls ZhanPingWork to write one or
' two images from a source file, deletes the source on success and adds list-view thumbnails. The
' checkbox handlers copy their state into the Config flags that ZhanPingWorkFun passes on.
' CheckA3OrA4 measures how much of the frame four corner points cover and, once that reading is
' stable, switches between an A3 and an A4 camera.
Imports System.Runtime.InteropServices
Imports System.Drawing.Imaging
Imports System.IO
Imports NPOI.SS.UserModel
Imports Spire.Pdf
Imports Spire.Pdf.Security
Imports System.Runtime.InteropServices.Marshal
Imports System.Drawing.Drawing2D

Partial Public Class Scan
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Picks the capture size from the selected resolution text, branching on the sensor's
    ''' maxWidth. In each branch, the listed "W*H" strings leave the camera at a fixed size
    ''' (maxWidth*maxHeight or a hard-coded pair). Any other text is split at its last "*" and
    ''' parsed. Example: "2592*1944" on a 3264-wide sensor is not in the list, so LastIndexOf gives
    ''' 4, strleft is "2592" and strright is "1944".
    ''' </summary>
    Private Sub Button1_Click_1(sender As System.Object, e As System.EventArgs) Handles Button1.Click
        pSelecteIndex = ComboBox主头分辨率.SelectedIndex
        Config.是否插值 = ComboBox主头分辨率.SelectedIndex
        RefrehIsCanVideoThread()
        Dim msgstr As String
        Dim msgstr0 As String
        Dim msgstr2 As String
        Dim msgstr3 As String
        Dim msgstr4 As String
        Dim msgstr5 As String
        Dim msgstr6 As String

        ' For a 3264-wide sensor, the six sizes built from the res and width12or13 variables count
        ' as listed sizes too. Any listed size sets capture to 3264*2448.
        If myMainCam.maxWidth = 3264 Then
            msgstr = width12or13 & "*" & heigh12or13
            msgstr0 = res1800W & "*" & res1800H
            msgstr2 = res2400W & "*" & res2400H
            msgstr3 = 4640 & "*" & 3452
            msgstr4 = 5800 & "*" & 4320
            msgstr5 = 5888 & "*" & 4416
            msgstr6 = 6328 & "*" & 4748

            If ComboBox主头分辨率.Text <> msgstr And ComboBox主头分辨率.Text <> "3672*2856" And ComboBox主头分辨率.Text <> msgstr3 And ComboBox主头分辨率.Text <> msgstr0 _
                And ComboBox主头分辨率.Text <> msgstr2 _
                And ComboBox主头分辨率.Text <> msgstr4 _
                And ComboBox主头分辨率.Text <> msgstr5 _
                And ComboBox主头分辨率.Text <> msgstr6 _
                And ComboBox主头分辨率.Text <> "4480*3360" _
                And ComboBox主头分辨率.Text <> "4760*3580" _
                And ComboBox主头分辨率.Text <> "5152*3888" _
                And ComboBox主头分辨率.Text <> "5248*3936" _
                And ComboBox主头分辨率.Text <> "5348*4120" Then
                Dim x As Integer
                ' The text must contain "*". Without it, x is -1 and Substring throws
                ' ArgumentOutOfRangeException. Val reads leading digits and stops at the first
                ' non-numeric character, so "1600x" still yields 1600.
                x = ComboBox主头分辨率.Text.LastIndexOf("*")
                Dim strleft As String
                Dim strright As String
                strleft = ComboBox主头分辨率.Text.Substring(0, x)
                strright = ComboBox主头分辨率.Text.Substring(x + 1, ComboBox主头分辨率.Text.Length - x - 1)
                myMainCam.width = Val(strleft)
                myMainCam.height = Val(strright)
            Else
                myMainCam.width = 3264
                myMainCam.height = 2448
            End If
        ElseIf myMainCam.maxWidth = 4208 Or myMainCam.maxWidth = 4160 Then
            If ComboBox主头分辨率.Text <> "4640*3452" And ComboBox主头分辨率.Text <> "4896*3672" And ComboBox主头分辨率.Text <> "5152*3888" _
                And ComboBox主头分辨率.Text <> "5348*4120" _
                Then
                Dim x As Integer
                x = ComboBox主头分辨率.Text.LastIndexOf("*")
                Dim strleft As String
                Dim strright As String
                strleft = ComboBox主头分辨率.Text.Substring(0, x)
                strright = ComboBox主头分辨率.Text.Substring(x + 1, ComboBox主头分辨率.Text.Length - x - 1)
                myMainCam.width = Val(strleft)
                myMainCam.height = Val(strright)
            Else
                myMainCam.width = myMainCam.maxWidth
                myMainCam.height = myMainCam.maxHeight
            End If
        ElseIf myMainCam.maxWidth = 4608 Or myMainCam.maxWidth = 4656 Then
            If ComboBox主头分辨率.Text <> "5280*3988" And ComboBox主头分辨率.Text <> "5152*3888" Then
                Dim x As Integer
                x = ComboBox主头分辨率.Text.LastIndexOf("*")
                Dim strleft As String
                Dim strright As String
                strleft = ComboBox主头分辨率.Text.Substring(0, x)
                strright = ComboBox主头分辨率.Text.Substring(x + 1, ComboBox主头分辨率.Text.Length - x - 1)
                myMainCam.width = Val(strleft)
                myMainCam.height = Val(strright)
            Else
                myMainCam.width = myMainCam.maxWidth
                myMainCam.height = myMainCam.maxHeight
            End If
        ElseIf myMainCam.maxWidth = 3840 Then
            If ComboBox主头分辨率.Text <> "4896*3672" And ComboBox主头分辨率.Text <> "4480*3360" _
                And ComboBox主头分辨率.Text <> "4000*3000" _
                And ComboBox主头分辨率.Text <> "4608*3456" _
                Then
                Dim x As Integer
                x = ComboBox主头分辨率.Text.LastIndexOf("*")
                Dim strleft As String
                Dim strright As String
                strleft = ComboBox主头分辨率.Text.Substring(0, x)
                strright = ComboBox主头分辨率.Text.Substring(x + 1, ComboBox主头分辨率.Text.Length - x - 1)
                myMainCam.width = Val(strleft)
                myMainCam.height = Val(strright)
            Else
                myMainCam.width = 3840
                myMainCam.height = 2880
            End If
        ElseIf myMainCam.maxWidth = 1600 Then
            If ComboBox主头分辨率.Text <> "2000*1600" And ComboBox主头分辨率.Text <> "2592*1944" Then
                Dim x As Integer
                x = ComboBox主头分辨率.Text.LastIndexOf("*")
                Dim strleft As String
                Dim strright As String
                strleft = ComboBox主头分辨率.Text.Substring(0, x)
                strright = ComboBox主头分辨率.Text.Substring(x + 1, ComboBox主头分辨率.Text.Length - x - 1)
                myMainCam.width = Val(strleft)
                myMainCam.height = Val(strright)
            Else
                myMainCam.width = 1600
                myMainCam.height = 1200
            End If
        ElseIf myMainCam.maxWidth <> 1600 Then
            If is500to800 Or is500to1000 Or is500to1200 Or is500to1300 Or is500to1400 Or is500to1600 Or is500to2000 Then
                If ComboBox主头分辨率.Text <> "3264*2448" And ComboBox主头分辨率.Text <> "3672*2856" And ComboBox主头分辨率.Text <> "4000*3000" _
                    And ComboBox主头分辨率.Text <> "4608*3456" _
                    And ComboBox主头分辨率.Text <> "4208*3156" _
                    And ComboBox主头分辨率.Text <> "4320*3240" _
                    And ComboBox主头分辨率.Text <> "5248*3936" Then
                    Dim x As Integer
                    x = ComboBox主头分辨率.Text.LastIndexOf("*")
                    Dim strleft As String
                    Dim strright As String
                    strleft = ComboBox主头分辨率.Text.Substring(0, x)
                    strright = ComboBox主头分辨率.Text.Substring(x + 1, ComboBox主头分辨率.Text.Length - x - 1)
                    myMainCam.width = Val(strleft)
                    myMainCam.height = Val(strright)
                Else
                    myMainCam.width = 2592
                    myMainCam.height = 1944
                End If
            Else
                myMainCam.width = mImgWidth(ComboBox主头分辨率.SelectedIndex)
                myMainCam.height = mImgHeight(ComboBox主头分辨率.SelectedIndex)
            End If
        ElseIf ComboBox主头分辨率.SelectedIndex <> 0 Then
            myMainCam.width = mImgWidth(ComboBox主头分辨率.SelectedIndex - 1)
            myMainCam.height = mImgHeight(ComboBox主头分辨率.SelectedIndex - 1)
        Else
            myMainCam.width = 1600
            myMainCam.height = 1200
        End If
        Config.ResolutionStr = ComboBox主头分辨率.Text

        ' The crop step depends on pixel count. Example: 3264*2448 = 7,990,272 is above 5,000,000,
        ' giving 4. 1600*1200 = 1,920,000 gives 2, and so does everything at or below 320,000.
        If myMainCam.width * myMainCam.height > 5000000 Then
            裁边间隔 = 4
        ElseIf myMainCam.width * myMainCam.height > 320000 Then
            裁边间隔 = 2
        Else
            裁边间隔 = 2
        End If
        ' Timer2切换 is started only when isComboboxchange1 is set.
        If isComboboxchange1 = True Then
            Timer2切换.Enabled = True
        End If
        ' goflag2 is False while 副头尺寸大小初始化 runs and becomes True only after it returns.
        goflag2 = False
        Dim widthVar As Double
        Dim heightVar As Double
        widthVar = myMainCam.height / Panel11.Height
        heightVar = myMainCam.width / Panel11.Width
        If widthVar < heightVar Then
            widthVar = heightVar
        End If
        副头尺寸大小初始化()
        goflag2 = True
        Panel2.Focus()

    End Sub

    Private Sub Button2_Click(sender As System.Object, e As System.EventArgs) Handles Button2.Click
        CloseCamera()

    End Sub

    Private Sub ComboBox1_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        ' Stores the selected index itself, so any later item order change changes the stored
        ' value.
        Config.isMjpg = ComboBox1.SelectedIndex
    End Sub

    ''' <summary>
    ''' Reads the image file, builds a thumbnail with GenThumbnail and closes the stream right
    ''' after, so the decoded Bitmap is used only inside that call. The new ListView item uses
    ''' Items.Count as its image index. That matches the image just added only while ImageList1 and
    ''' ListView1 stay the same length. The item's Name holds the full path, so items can be found
    ''' by path.
    ''' </summary>
    Private Sub AddImgThumbnail(ByVal pathAll As String, ByVal fileName As String)

        Dim fs As New FileStream(pathAll, FileMode.Open, FileAccess.Read)
        Dim img1 As Bitmap = GenThumbnail(System.Drawing.Bitmap.FromStream(fs, False))
        fs.Flush()
        fs.Close()

        ImageList1.Images.Add(img1)
        ListView1.Items.Add(fileName, ListView1.Items.Count)
        ListView1.Items.Item(ListView1.Items.Count - 1).Name = pathAll
    End Sub

#Region "---------------首页-----------------"
    ''' <summary>
    ''' Zero-pads the counter in Config.命名后缀 to the length of the text now in TextBox后缀, for lengths
    ''' 1 to 7. Example: the box shows "003" and the counter is 7, giving "007"; a counter of 45
    ''' gives "045". A counter of 0, a value already as long as the box, or a box longer than 7
    ''' characters returns the plain number, e.g. 0 with length 3 gives "0".
    ''' </summary>
    Public Function GetSuffixZhanping() As String
        '根据输入值设置序号位数
        Dim nameIndex As Integer
        Dim ret As String = ""
        ' Val returns 0 for text that does not start with a number, so a non-numeric suffix counts
        ' from 0.
        nameIndex = Val(Config.命名后缀)
        ret = nameIndex
        If (TextBox后缀.Text.Length = 1) Then
            ret = nameIndex
        End If

        If (TextBox后缀.Text.Length = 2 And nameIndex > 0 And nameIndex < 10) Then
            ret = "0" & nameIndex
        End If
        If (TextBox后缀.Text.Length = 3) Then
            If (nameIndex > 0 And nameIndex < 10) Then
                ret = "00" & nameIndex
            End If
            If (nameIndex >= 10 And nameIndex < 100) Then
                ret = "0" & nameIndex
            End If
        End If
        If (TextBox后缀.Text.Length = 4) Then
            If (nameIndex > 0 And nameIndex < 10) Then
                ret = "000" & nameIndex
            End If
            If (nameIndex >= 10 And nameIndex < 100) Then
                ret = "00" & nameIndex
            End If
            If (nameIndex >= 100 And nameIndex < 1000) Then
                ret = "0" & nameIndex
            End If
        End If
        If (TextBox后缀.Text.Length = 5) Then
            If (nameIndex > 0 And nameIndex < 10) Then
                ret = "0000" & nameIndex
            End If
            If (nameIndex >= 10 And nameIndex < 100) Then
                ret = "000" & nameIndex
            End If
            If (nameIndex >= 100 And nameIndex < 1000) Then
                ret = "00" & nameIndex
            End If
            If (nameIndex >= 1000 And nameIndex < 10000) Then
                ret = "0" & nameIndex
            End If
        End If
        If (TextBox后缀.Text.Length = 6) Then
            If (nameIndex > 0 And nameIndex < 10) Then
                ret = "00000" & nameIndex
            End If
            If (nameIndex >= 10 And nameIndex < 100) Then
                ret = "0000" & nameIndex
            End If
            If (nameIndex >= 100 And nameIndex < 1000) Then
                ret = "000" & nameIndex
            End If
            If (nameIndex >= 1000 And nameIndex < 10000) Then
                ret = "00" & nameIndex
            End If
            If (nameIndex >= 10000 And nameIndex < 100000) Then
                ret = "0" & nameIndex
            End If
        End If
        If (TextBox后缀.Text.Length = 7) Then
            If (nameIndex > 0 And nameIndex < 10) Then
                ret = "000000" & nameIndex
            End If
            If (nameIndex >= 10 And nameIndex < 100) Then
                ret = "00000" & nameIndex
            End If
            If (nameIndex >= 100 And nameIndex < 1000) Then
                ret = "0000" & nameIndex
            End If
            If (nameIndex >= 1000 And nameIndex < 10000) Then
                ret = "000" & nameIndex
            End If
            If (nameIndex >= 10000 And nameIndex < 100000) Then
                ret = "00" & nameIndex
            End If
            If (nameIndex >= 100000 And nameIndex < 1000000) Then
                ret = "0" & nameIndex
            End If
        End If
        Return ret
    End Function
    ''' <summary>
    ''' Advances the counter by one and re-pads it. The raw number is written to Config first
    ''' because GetSuffixZhanping reads Config.命名后缀. The padded text is then written back to both
    ''' Config and the box. Example: "009" becomes 10, then "010", keeping the width that the box
    ''' had before the update.
    ''' </summary>
    Public Sub UpdateSuffixZhanping()
        Dim nameIndex As Integer
        Dim nameIndexStr As String
        nameIndex = Val(Config.命名后缀)
        nameIndex = nameIndex + 1
        Config.命名后缀 = nameIndex
        nameIndexStr = GetSuffixZhanping()
        Config.命名后缀 = nameIndexStr
        TextBox后缀.Text = Config.命名后缀

    End Sub
    ''' <summary>
    ''' Builds "rule_counter" or just the counter when the rule is empty, then appends an extension
    ''' from the file-type index. Index 0 gives .bmp, index 4 gives .png, and every other index
    ''' gives .jpg. Example: rule "scan", counter "007", index 2 gives "scan_007.jpg".
    ''' </summary>
    Private Function GetFileName() As String
        Dim ret As String = ""
        Dim nameIndexStr As String

        nameIndexStr = GetSuffixZhanping()
        If Config.命名规则 <> "" Then
            ret = Config.命名规则 & "_" & nameIndexStr
        Else
            ret = nameIndexStr
        End If

        If ComboBox文件类型.SelectedIndex = 0 Then
            ret = ret & ".bmp"
        Else
            If ComboBox文件类型.SelectedIndex = 4 Then
                ret = ret & ".png"
            Else
                ret = ret & ".jpg"
            End If
        End If

        Return ret
    End Function
    ''' <summary>
    ''' Names the outputs, advances the counter and runs ZhanPingWork with the Config flags set by
    ''' the checkboxes below. A return of 0 means success: the source is deleted and thumbnails are
    ''' added. A return of -2 shows a not-activated message in the language picked by ComboBox语言.
    ''' Any other value is returned without a message. The counter advances before processing, so it
    ''' moves on even when ZhanPingWork fails.
    ''' </summary>
    Public Function ZhanPingWorkFun(ByVal srcImg As String) As Integer
        Dim ImageName As String = GetFileName()

        ' Double mode takes two consecutive names. Example with the counter at "001": the first
        ' name uses 001, the update moves to 002 for the second name, and unless 命名方式 is 1 another
        ' update leaves 003. With 命名方式 = 1 the counter stays at 002, so the next call's first name
        ' is 002.
        If Config.ZhanpingIsDouble <> 0 Then
            UpdateSuffixZhanping()
            Dim ImageName1 As String
            ImageName1 = GetFileName()
            If Config.命名方式 <> 1 Then
                UpdateSuffixZhanping()
            End If

            Dim destImgName1 As String
            Dim destImgName2 As String
            destImgName1 = TextBox文件目录.Text + "\" + ImageName
            destImgName2 = TextBox文件目录.Text + "\" + ImageName1
            Dim ret As Integer = ZhanPingWork(srcImg, destImgName1, destImgName2, Config.ZhanpingIsFinger, Config.ZhanpingIsQubian, Config.ZhanpingIsDouble, Config.ZhanpingFunType)
            If (ret = 0) Then
                ' Contains is a substring test, so the source is kept whenever its path includes
                ' the destination path, such as when the output was written over the source file.
                If srcImg.Contains(destImgName1) = False Then
                    File.Delete(srcImg)
                End If
                AddImgThumbnail(destImgName1, ImageName)
                AddImgThumbnail(destImgName2, ImageName1)
            Else
                If ret = -2 Then
                    If ComboBox语言.SelectedIndex = 0 Then
                        MsgBox("设备未激活")
                    Else
                        If ComboBox语言.SelectedIndex = 1 Then
                            MsgBox("設備未激活")
                        Else
                            MsgBox("Device not activated")

                        End If
                    End If
                End If

            End If
            Return ret
        Else
            ' In single mode, the counter moves past the name just taken unless 命名方式 is 1, in
            ' which case the same name is produced again next time.
            If Config.命名方式 <> 1 Then
                UpdateSuffixZhanping()
            End If
            Dim destImgName As String = TextBox文件目录.Text + "\" + ImageName
            Dim ret As Integer = ZhanPingWork(srcImg, destImgName, "", Config.ZhanpingIsFinger, Config.ZhanpingIsQubian, Config.ZhanpingIsDouble, Config.ZhanpingFunType)
            If (ret = 0) Then
                If srcImg.Contains(destImgName) = False Then
                    File.Delete(srcImg)
                End If
                AddImgThumbnail(destImgName, ImageName)
            Else
                If ret = -2 Then
                    If ComboBox语言.SelectedIndex = 0 Then
                        MsgBox("设备未激活")
                    Else
                        If ComboBox语言.SelectedIndex = 1 Then
                            MsgBox("設備未激活")
                        Else
                            MsgBox("Device not activated")

                        End If
                    End If
                End If

            End If
            Return ret
        End If


    End Function
    ''' <summary>
    ''' Turning the mode on unchecks automatic deskew and gray removal and moves file type 3 to file
    ''' type 1. It also leaves crop mode, replacing bm_缓存 with a quarter-size buffer (4000*3000
    ''' gives 1000*750). Of the color, gray and black options, it keeps only the highest-priority
    ''' checked one: color first, then gray, then black.
    ''' </summary>
    Private Sub CheckBox_ZhanpingStart_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CheckBox_ZhanpingStart.CheckedChanged
        If CheckBox_ZhanpingStart.Checked = True Then
            Config.ZhanpingIsStart = 1
            CheckBox自动纠偏.Checked = False
            CheckBox去灰.Checked = False
            If ComboBox文件类型.SelectedIndex = 3 Then
                ComboBox文件类型.SelectedIndex = 1
            End If
            If isCut = True Then
                isCut = False
                Me.Cursor = Cursors.Default
                If bm_缓存 IsNot Nothing Then
                    bm_缓存.Dispose()
                End If
                bm_缓存 = New Bitmap(CInt(图片宽度 / 4), CInt(图片高度 / 4))
            End If
            If ColorCheckBox.Checked Then
                If GrayCheckBox.Checked Then
                    GrayCheckBox.Checked = False
                End If
                If BlackCheckBox.Checked Then
                    BlackCheckBox.Checked = False
                End If
            Else
                If GrayCheckBox.Checked Then
                    If BlackCheckBox.Checked Then
                        BlackCheckBox.Checked = False
                    End If
                End If
            End If
        Else
            Config.ZhanpingIsStart = 0

        End If
    End Sub
    Private Sub Button_update_Click(sender As Object, e As EventArgs) Handles Button_update.Click
        ' Opens a web page through the shell's default handler; show command 1 is SW_SHOWNORMAL,
        ' and the returned value is not examined.
        Dim ii As Long = ShellExecute(0, Nothing, "https://www.vendor.example/Software-Download/", Nothing, Nothing, 1)
    End Sub
    ''' <summary>
    ''' The finger, edge and double checkboxes each map to a 0/1 Config flag that ZhanPingWorkFun
    ''' passes straight to ZhanPingWork.
    ''' </summary>
    Private Sub CheckBox_ZhanpingFinger_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CheckBox_ZhanpingFinger.CheckedChanged
        If CheckBox_ZhanpingFinger.Checked = True Then
            Config.ZhanpingIsFinger = 1
        Else
            Config.ZhanpingIsFinger = 0

        End If
    End Sub

    Private Sub CheckBox_ZhanpingQubian_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CheckBox_ZhanpingQubian.CheckedChanged
        If CheckBox_ZhanpingQubian.Checked = True Then
            Config.ZhanpingIsQubian = 1
        Else
            Config.ZhanpingIsQubian = 0

        End If
    End Sub

    ''' <summary>
    ''' ZhanpingIsDouble also chooses the two-output branch in ZhanPingWorkFun, which uses two
    ''' counter values per scan.
    ''' </summary>
    Private Sub CheckBox_FingerDouble_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CheckBox_FingerDouble.CheckedChanged
        If CheckBox_FingerDouble.Checked = True Then
            Config.ZhanpingIsDouble = 1
        Else
            Config.ZhanpingIsDouble = 0

        End If
    End Sub

    ''' <summary>
    ''' ZhanpingFunType is 1 for this box, 2 for the BW box and 0 when neither is checked. Checking
    ''' this box unchecks BW, and BW's handler then sees this box checked and leaves the type at 1.
    ''' </summary>
    Private Sub CheckBox_zhanpingQuD_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CheckBox_zhanpingQuD.CheckedChanged
        If CheckBox_zhanpingQuD.Checked = True Then
            Config.ZhanpingFunType = 1
            If CheckBox_zhanpingBW.Checked = True Then
                CheckBox_zhanpingBW.Checked = False
            End If
        Else
            If CheckBox_zhanpingBW.Checked = False Then
                Config.ZhanpingFunType = 0
            End If
        End If
    End Sub

    ''' <summary>
    ''' Mirrors the QuD handler. Unchecking while the other box is still checked keeps the other
    ''' box's type value.
    ''' </summary>
    Private Sub CheckBox_zhanpingBW_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CheckBox_zhanpingBW.CheckedChanged
        If CheckBox_zhanpingBW.Checked = True Then
            Config.ZhanpingFunType = 2
            If CheckBox_zhanpingQuD.Checked = True Then
                CheckBox_zhanpingQuD.Checked = False
            End If
        Else
            If CheckBox_zhanpingQuD.Checked = False Then
                Config.ZhanpingFunType = 0
            End If

        End If
    End Sub
    ''' <summary>
    ''' myCamVal holds four corner points as x,y pairs in indexes 0 to 7. The loops store the min
    ''' and max x from even indexes and y from odd indexes into x_min, x_max, y_min and y_max. Each
    ''' bound is always assigned, because the first comparison is against the value it starts from.
    ''' </summary>
    Private Function CheckA3OrA4() As Integer
        Dim rectWidth As Integer
        Dim rectHeigh As Integer
        Dim rectAngle As Double
        Dim rectSquare As Integer
        Dim rectAgrgeH As Integer
        Dim rectAgrgeW As Integer


        Dim temp As Integer
        Dim m As Integer
        Dim i As Integer

        rectHeigh = 0
        rectWidth = 0
        rectAngle = 0
        m = 0
        temp = myCamVal(0 + m)
        For i = 0 + m To 7 + m Step 2
            If temp >= myCamVal(i) Then
                temp = myCamVal(i)
                x_min = temp
            End If
        Next
        temp = myCamVal(0 + m)
        For i = 0 + m To 7 + m Step 2
            If temp <= myCamVal(i) Then
                temp = myCamVal(i)
                x_max = temp
            End If
        Next
        temp = myCamVal(1 + m)
        For i = 1 + m To 7 + m Step 2
            If (temp >= myCamVal(i)) Then
                temp = myCamVal(i)
                y_min = temp
            End If
        Next
        temp = myCamVal(1 + m)
        For i = 1 + m To 7 + m Step 2
            If (temp <= myCamVal(i)) Then
                temp = myCamVal(i)
                y_max = temp
            End If
        Next

        ' Takes the slope of the edge from point 0 to point 1 and converts it to degrees. Up to 45
        ' degrees, that edge is the height and the point 0 to point 3 edge is the width; above 45
        ' the roles swap. Either way the product of the two lengths is the same.
        rectAgrgeH = myCamVal(1 + m) - myCamVal(3 + m)
        rectAgrgeW = myCamVal(2 + m) - myCamVal(0 + m)
        rectAngle = Math.Atan(CDbl(rectAgrgeH) / CDbl(rectAgrgeW))
        rectAngle = rectAngle * 180 / 3.14
        If rectAngle <= 45 Then
            rectHeigh = Math.Sqrt((Math.Abs(myCamVal(3 + m) - myCamVal(1 + m)) ^ 2) + _
                                 (Math.Abs(myCamVal(2 + m) - myCamVal(0 + m))) ^ 2)
            rectWidth = Math.Sqrt((Math.Abs(myCamVal(7 + m) - myCamVal(1 + m)) ^ 2) + _
                               (Math.Abs(myCamVal(6 + m) - myCamVal(0 + m))) ^ 2)
        Else
            rectWidth = Math.Sqrt((Math.Abs(myCamVal(3 + m) - myCamVal(1 + m)) ^ 2) + _
                                (Math.Abs(myCamVal(2 + m) - myCamVal(0 + m))) ^ 2)
            rectHeigh = Math.Sqrt((Math.Abs(myCamVal(7 + m) - myCamVal(1 + m)) ^ 2) + _
                              (Math.Abs(myCamVal(6 + m) - myCamVal(0 + m))) ^ 2)


        End If
        ' Gives the covered area as a whole-number percentage of the capture frame. Example:
        ' 2000*1500 in a 3264*2448 frame gives 3,000,000*100/7,990,272 ≈ 37.5, stored as 38.
        rectSquare = CDbl(rectHeigh) * rectWidth * 100 / (myMainCam.width * myMainCam.height)

        If rectSquare > 0 Then

            ' A reading counts as stable when it differs from the previous call's reading by less
            ' than 3; any larger jump, or a non-positive area, resets the count. On the 11th
            ' stable reading in a row: in A3 mode, below 45 switches to A4, and in A4 mode, above
            ' 97 switches to A3. Readings between those bounds change nothing and the count keeps
            ' climbing.
            If Math.Abs(sizeA3OrA4 - rectSquare) < 3 Then
                indexA3OrA4 = indexA3OrA4 + 1
                If indexA3OrA4 > 10 Then
                    If isA3OrA4 = True Then
                        If rectSquare < 45 Then
                            isA3OrA4 = False
                            indexA3OrA4 = 0
                            Label4.Text = "A4"

                            Dim j As Integer
                            Dim nTmp As Integer
                            Dim myisTrue As Boolean
                            j = CAMAPI_CameraCount()
                            Dim selectIndex As Integer
                            selectIndex = -1
                            ' Selects the first camera index that 只判断PID是否通过最初 accepts for size
                            ' code 4. If none is accepted, the combo selection is left unchanged.
                            For nTmp = 0 To j - 1 Step 1
                                myisTrue = 只判断PID是否通过最初(nTmp, 4)
                                If (myisTrue = True) Then
                                    selectIndex = nTmp
                                    Exit For
                                End If
                            Next
                            If selectIndex >= 0 Then
                                ComboBox主摄像头.SelectedIndex = selectIndex
                            End If

                        End If

                    ElseIf rectSquare > 97 Then
                        isA3OrA4 = True
                        indexA3OrA4 = 0
                        Label4.Text = "A3"
                        Dim j As Integer
                        Dim nTmp As Integer
                        Dim myisTrue As Boolean
                        j = CAMAPI_CameraCount()
                        Dim selectIndex As Integer
                        selectIndex = -1
                        ' Same camera search as the A4 branch, using size code 3.
                        For nTmp = 0 To j - 1 Step 1
                            myisTrue = 只判断PID是否通过最初(nTmp, 3)
                            If (myisTrue = True) Then
                                selectIndex = nTmp
                                Exit For
                            End If
                        Next
                        If selectIndex >= 0 Then
                            ComboBox主摄像头.SelectedIndex = selectIndex
                        End If

                    End If

                End If


            Else
                indexA3OrA4 = 0

            End If

        Else
            indexA3OrA4 = 0
        End If
        ' Stored on every call, so the next call compares against this reading whatever branch
        ' ran. The function always returns 0.
        sizeA3OrA4 = rectSquare

        Return 0
    End Function

    Private Sub Checkbox镜像拍摄_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles Checkbox镜像拍摄.CheckedChanged
        If Checkbox镜像拍摄.Checked = False Then
            ' Stores the mirror setting as 0 or 1 rather than a Boolean.
            Config.isMirrorBitmap = 0
        Else
            Config.isMirrorBitmap = 1
        End If
    End Sub

#End Region

#Region "副摄像头"


#End Region

    Public Delegate Sub CamCallFunc(ByVal ptr As IntPtr, ByVal ww As Integer, ByVal hh As Integer)
    Private Delegate Sub CloseWave()
    Private Delegate Sub ColorModelThreadUivoid(ByVal [type] As Integer)
    Public Delegate Sub DelegateHandler()
    Public Delegate Sub DelegateHandler2()
    Public Delegate Sub KeyCallFunc(ByVal [type] As Integer, ByVal len As Integer)

    ''' <summary>
    ''' As a Structure, assigning a ListViewImageList copies both strings, so a copy can be changed
    ''' without affecting the original.
    ''' </summary>
    Public Structure ListViewImageList
        Public Name As String
        Public Text As String
    End Structure

    ''' <summary>
    ''' Holds all settings for one watermark as a value type. Passing or assigning it copies every
    ''' field, so changes made through a copy do not reach the stored settings.
    ''' </summary>
    Public Structure Mywatermark
        Public 水印内容 As String
        Public 字体Index As Integer
        Public color As System.Drawing.Color
        Public colorIndex As Integer
        Public offsetX As Integer
        Public offsetY As Integer
        Public isAddTime As Boolean
        Public fontsize As Integer
        Public alpa As Integer
        Public angle As Integer
        Public 全屏水印 As Integer
        Public watermarkrowspacing As Integer
    End Structure

    ''' <summary>
    ''' The two Integer arrays are reference types, so the callee can write into them even though
    ''' they are passed ByVal.
    ''' </summary>
    Private Delegate Function RecordWave(ByVal id As Integer, ByVal fsize As Integer, ByVal audioDatai As IntPtr, ByVal audioData_wri As Integer(), ByVal audioData_rdi As Integer()) As Integer
    Private Delegate Sub ThreadRCheckFingerModuel(ByVal ret As Integer)
    Private Delegate Sub ThreadUiRefrehButton录像(ByVal [type] As Integer)
    Private Delegate Sub ThreadUivoid(ByVal strDes As String, ByVal name As String)
    Private Delegate Sub audioWork()

End Class
