' Converts the main-camera resolution chosen in ComboBox主头分辨率 into myMainCam.width/height and the
' 裁边间隔 step, and stamps text and time watermarks onto captured bitmaps. It also disables the
' capture controls, prints through PrintDocument1, queues cropping on the UI thread, optionally
' strips the background of a saved file, and screens file names for forbidden characters.
' ConfigWaterMark reads its settings from mWaterMark, may rewrite some of them, and disposes the
' bitmap it receives, so callers must keep only the returned bitmap.
Imports System.Drawing.Printing
Imports System.IO
Imports System.Text

Partial Public Class Scan
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Chooses a branch by myMainCam.maxWidth. In each branch, the hard-coded entries map to a
    ''' fixed capture size. Any other entry is parsed as "W*H" text, except in the 'not 500to'
    ''' branch, where SelectedIndex indexes mImgWidth/mImgHeight.
    ''' </summary>
    Private Sub ComboBox主头分辨率_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox主头分辨率.SelectedIndexChanged
        ' The raw SelectedIndex is stored in both pSelecteIndex and Config.是否插值 before any size is
        ' worked out.
        pSelecteIndex = ComboBox主头分辨率.SelectedIndex
        Config.是否插值 = ComboBox主头分辨率.SelectedIndex
        RefrehIsCanVideoThread()
        If myMainCam.maxWidth = 3264 Then

            Dim r12 As String = width12or13 & "*" & heigh12or13
            Dim r131 As String
            Dim r132 As String
            Dim r18 As String = res1800W & "*" & res1800H
            Dim r24 As String = res2400W & "*" & res2400H
            r131 = 4640 & "*" & 3452
            r132 = 5800 & "*" & 4320
            Dim r16 As String = 5888 & "*" & 4416
            Dim r20 As String = 6328 & "*" & 4748
            If ComboBox主头分辨率.Text <> r12 And _
        ComboBox主头分辨率.Text <> "3672*2856" And _
        ComboBox主头分辨率.Text <> "4480*3360" And _
        ComboBox主头分辨率.Text <> "4760*3580" And _
        ComboBox主头分辨率.Text <> r18 And _
        ComboBox主头分辨率.Text <> r24 And _
        ComboBox主头分辨率.Text <> r131 And _
        ComboBox主头分辨率.Text <> r132 And _
        ComboBox主头分辨率.Text <> r16 And _
        ComboBox主头分辨率.Text <> r20 And _
         ComboBox主头分辨率.Text <> "5152*3888" And ComboBox主头分辨率.Text <> "5248*3936" And ComboBox主头分辨率.Text <> "5348*4120" Then

                ' Example: "2592*1944" gives aaa = 4, bbb = "2592" and ccc = "1944", and Val turns
                ' these into 2592 and 1944. The text must contain "*": without it aaa is -1 and
                ' Substring throws.
                Dim aaa As Integer = ComboBox主头分辨率.Text.LastIndexOf("*")
                Dim bbb As String = ComboBox主头分辨率.Text.Substring(0, aaa)
                Dim ccc As String = ComboBox主头分辨率.Text.Substring(aaa + 1, ComboBox主头分辨率.Text.Length - aaa - 1)

                myMainCam.width = Val(bbb)
                myMainCam.height = Val(ccc)

            Else
                ' The listed entries in this family all fall back to the sensor size 3264*2448.
                myMainCam.width = 3264
                myMainCam.height = 2448
            End If
        ElseIf myMainCam.maxWidth = 4208 Or myMainCam.maxWidth = 4160 Then
            If ComboBox主头分辨率.Text <> "4640*3452" And _
        ComboBox主头分辨率.Text <> "4896*3672" And _
        ComboBox主头分辨率.Text <> "5152*3888" And ComboBox主头分辨率.Text <> "5348*4120" Then

                Dim aaa As Integer = ComboBox主头分辨率.Text.LastIndexOf("*")
                Dim bbb As String = ComboBox主头分辨率.Text.Substring(0, aaa)
                Dim ccc As String = ComboBox主头分辨率.Text.Substring(aaa + 1, ComboBox主头分辨率.Text.Length - aaa - 1)

                myMainCam.width = Val(bbb)
                myMainCam.height = Val(ccc)

            Else
                ' Listed entries capture at the sensor's own maximum, read from maxWidth/maxHeight
                ' rather than hard-coded.
                myMainCam.width = myMainCam.maxWidth
                myMainCam.height = myMainCam.maxHeight
            End If

        ElseIf myMainCam.maxWidth = 4608 Or myMainCam.maxWidth = 4656 Then

            If ComboBox主头分辨率.Text <> "5280*3988" And _
            ComboBox主头分辨率.Text <> "5152*3888" Then

                Dim aaa As Integer = ComboBox主头分辨率.Text.LastIndexOf("*")
                Dim bbb As String = ComboBox主头分辨率.Text.Substring(0, aaa)
                Dim ccc As String = ComboBox主头分辨率.Text.Substring(aaa + 1, ComboBox主头分辨率.Text.Length - aaa - 1)

                myMainCam.width = Val(bbb)
                myMainCam.height = Val(ccc)

            Else
                myMainCam.width = myMainCam.maxWidth
                myMainCam.height = myMainCam.maxHeight
            End If
        ElseIf myMainCam.maxWidth = 3840 Then
            If ComboBox主头分辨率.Text <> "4896*3672" And _
            ComboBox主头分辨率.Text <> "4608*3456" And _
            ComboBox主头分辨率.Text <> "4480*3360" And _
            ComboBox主头分辨率.Text <> "4000*3000" Then

                Dim aaa As Integer = ComboBox主头分辨率.Text.LastIndexOf("*")
                Dim bbb As String = ComboBox主头分辨率.Text.Substring(0, aaa)
                Dim ccc As String = ComboBox主头分辨率.Text.Substring(aaa + 1, ComboBox主头分辨率.Text.Length - aaa - 1)

                myMainCam.width = Val(bbb)
                myMainCam.height = Val(ccc)

            Else
                myMainCam.width = 3840
                myMainCam.height = 2880
            End If
        ElseIf myMainCam.maxWidth = 1600 Then
            If ComboBox主头分辨率.Text <> "2000*1600" And _
            ComboBox主头分辨率.Text <> "2592*1944" Then

                Dim aaa As Integer = ComboBox主头分辨率.Text.LastIndexOf("*")
                Dim bbb As String = ComboBox主头分辨率.Text.Substring(0, aaa)
                Dim ccc As String = ComboBox主头分辨率.Text.Substring(aaa + 1, ComboBox主头分辨率.Text.Length - aaa - 1)

                myMainCam.width = Val(bbb)
                myMainCam.height = Val(ccc)

            Else
                myMainCam.width = 1600
                myMainCam.height = 1200
            End If
        ElseIf Not myMainCam.maxWidth = 1600 Then
            ' The is500to flags pick the parsed-text path. Without them, the combo position
            ' indexes the size arrays directly, so mImgWidth/mImgHeight must stay in the same
            ' order as the combo items.
            If is500to800 Or is500to1000 Or is500to1200 Or is500to1300 Or is500to1400 Or is500to1600 Or is500to2000 Then
                '是否支持200W 400W已做过处理
                If ComboBox主头分辨率.Text <> "3264*2448" And _
                ComboBox主头分辨率.Text <> "3672*2856" And _
                ComboBox主头分辨率.Text <> "4000*3000" And _
                ComboBox主头分辨率.Text <> "4208*3156" And _
                ComboBox主头分辨率.Text <> "4320*3240" And _
                ComboBox主头分辨率.Text <> "4608*3456" And _
                ComboBox主头分辨率.Text <> "5248*3936" Then
                    Dim aaa As Integer = ComboBox主头分辨率.Text.LastIndexOf("*")
                    Dim bbb As String = ComboBox主头分辨率.Text.Substring(0, aaa)
                    Dim ccc As String = ComboBox主头分辨率.Text.Substring(aaa + 1, ComboBox主头分辨率.Text.Length - aaa - 1)

                    myMainCam.width = Val(bbb)
                    myMainCam.height = Val(ccc)
                Else
                    ' Listed entries fall back to 2592*1944.
                    myMainCam.width = 2592
                    myMainCam.height = 1944
                End If
            Else
                myMainCam.width = mImgWidth(ComboBox主头分辨率.SelectedIndex)
                myMainCam.height = mImgHeight(ComboBox主头分辨率.SelectedIndex)
            End If
        Else
            ' Here item 0 is a fixed 1600*1200 entry, so the arrays are read one position lower
            ' than the combo index.
            If ComboBox主头分辨率.SelectedIndex <> 0 Then
                myMainCam.width = mImgWidth(ComboBox主头分辨率.SelectedIndex - 1)
                myMainCam.height = mImgHeight(ComboBox主头分辨率.SelectedIndex - 1)
            Else
                myMainCam.width = 1600
                myMainCam.height = 1200
            End If

        End If
        ' The text is stored as shown, not the parsed numbers.
        Config.ResolutionStr = ComboBox主头分辨率.Text
        ' Example: 2592*1944 = 5,038,848 pixels, which is above 5,000,000, so the step is 4. At
        ' 1600*1200 = 1,920,000 the step is 2.
        If myMainCam.width * myMainCam.height > 5000000 Then
            裁边间隔 = 4
        ElseIf myMainCam.width * myMainCam.height > 320000 Then
            裁边间隔 = 2
        Else
            裁边间隔 = 2
        End If
        ' The switch timer starts only when isComboboxchange1 is set.
        If isComboboxchange1 = True Then
            Timer2切换.Enabled = True
        End If
        ' goflag2 is cleared while 副头尺寸大小初始化 runs and set again afterwards.
        Me.goflag2 = False
        Dim hightPictureBox As Double = myMainCam.height / Panel11.Height
        Dim widthPictureBox As Double = myMainCam.width / Panel11.Width
        If (hightPictureBox < widthPictureBox) Then
            hightPictureBox = widthPictureBox
        End If

        副头尺寸大小初始化()
        Me.goflag2 = True
        Panel2.Focus()
    End Sub

    Public Sub ConfigInit()
        ' The default folder is MyIMG under the user's Documents. It is shown in the text box and
        ' passed to ReadRegistry2 before getConfigParameter runs.
        Dim Directory11 As String = Environment.GetFolderPath(System.Environment.SpecialFolder.MyDocuments) & "\" & "MyIMG"
        Me.TextBox文件目录.Text = Directory11
        ReadRegistry2(Directory11)
        getConfigParameter()
    End Sub

    ''' <summary>
    ''' Returns a new 24bpp copy of mbmp with the watermark drawn on it. mbmp is disposed, so the
    ''' caller must not use it afterwards. Text alpha comes from mWaterMark.alpa.
    ''' </summary>
    Public Function ConfigWaterMark(mbmp As Bitmap) As Bitmap
        ' In full-screen mode the stored offsets are overwritten according to the quadrant of the
        ' angle. The tiled draw below relies on these values.
        If Me.mWaterMark.全屏水印 Then

            If Me.mWaterMark.angle <= 90 Then
                Me.mWaterMark.offsetX = 100
                Me.mWaterMark.offsetY = 100
            ElseIf Me.mWaterMark.angle <= 180 Then
                Me.mWaterMark.offsetX = 0
                Me.mWaterMark.offsetY = 0
            ElseIf Me.mWaterMark.angle <= 270 Then
                Me.mWaterMark.offsetX = 100
                Me.mWaterMark.offsetY = 0
            Else
                Me.mWaterMark.offsetX = 0
                Me.mWaterMark.offsetY = 100
            End If
        End If
        Dim bmp1 As Bitmap
        Dim bmp2 As Bitmap
        Dim myfont As Font
        Dim myfont2 As Font
        Dim g As Graphics
        Dim hwater As Integer
        Dim h2 As Integer
        Dim wWater As Integer
        Dim waterp As Point = New Point
        Dim waterfontcolor As Color
        Dim sizeWater As System.Drawing.Size
        Dim mybruse As SolidBrush
        Dim strFangshi As String
        Dim timestr As String
        Dim timep As Point = New Point
        bmp1 = mbmp '原图片
        strFangshi = "宋体"
        waterfontcolor = Color.Red
        ' An index outside the cases keeps 宋体. An unknown colorIndex keeps fully opaque red.
        Select Case Me.mWaterMark.字体Index
            Case 0
                strFangshi = "宋体"
            Case 1
                strFangshi = "黑体"
            Case 2
                strFangshi = "幼圆"
            Case 3
                strFangshi = "楷体"
            Case 4
                strFangshi = "新宋体"
        End Select
        Select Case Me.mWaterMark.colorIndex
            Case 0
                waterfontcolor = Color.FromArgb(Me.mWaterMark.alpa, Color.White)
            Case 1
                waterfontcolor = Color.FromArgb(Me.mWaterMark.alpa, Color.Black)
            Case 2
                waterfontcolor = Color.FromArgb(Me.mWaterMark.alpa, Color.Red)
            Case 3
                waterfontcolor = Color.FromArgb(Me.mWaterMark.alpa, Color.Blue)
            Case 4
                waterfontcolor = Color.FromArgb(Me.mWaterMark.alpa, Color.Green)
            Case 5
                waterfontcolor = Color.FromArgb(Me.mWaterMark.alpa, Color.Yellow)
        End Select
        mybruse = New SolidBrush(waterfontcolor)
        ' A non-positive size is replaced by 20 inside mWaterMark itself, so the change persists.
        If Me.mWaterMark.fontsize <= 0 Then
            Me.mWaterMark.fontsize = 20
        End If
        myfont = New Font(strFangshi, Me.mWaterMark.fontsize)
        sizeWater = TextRenderer.MeasureText(Me.mWaterMark.水印内容, myfont)
        wWater = sizeWater.Width
        sizeWater = TextRenderer.MeasureText(Me.mWaterMark.水印内容, myfont)
        hwater = sizeWater.Height
        ' The offset is a percentage of the free width (image width − text width − 5). Example:
        ' width 1000 and text 200 give free = 795. Offset 0 puts the text at x = 795 (right edge
        ' with a 5 px margin), 100 gives 0, and 50 gives 795 − 398 = 397.
        waterp.X = (bmp1.Width - wWater - 5) - CInt(Math.Round((bmp1.Width - wWater - 5) / 100 * Me.mWaterMark.offsetX))
        waterp.Y = (bmp1.Height - hwater - 5) - CInt(Math.Round((bmp1.Height - hwater - 5) / 100 * Me.mWaterMark.offsetY))
        timestr = ""
        myfont2 = New Font(strFangshi, Me.mWaterMark.fontsize)


        Dim wtime As Integer = 0
        h2 = 0
        '日期和时间写在图片上
        If Me.mWaterMark.isAddTime Then
            ' Month, day and hour are not zero-padded, so the measured width varies with the
            ' current time.
            timestr = Format(Now, "yyyy-M-d H:mm:ss")
            sizeWater = TextRenderer.MeasureText(timestr, myfont2)
            wtime = sizeWater.Width
            sizeWater = TextRenderer.MeasureText(timestr, myfont2)
            h2 = sizeWater.Height
            timep.X = (bmp1.Width - wtime - 5) - CInt(Math.Round((bmp1.Width - wtime - 5) / 100 * Me.mWaterMark.offsetX))

            '时间写在水印字符串上面
            If Me.mWaterMark.水印内容.Length <= 0 Then
                ' With no watermark text, the time line alone is placed with the same percentage
                ' rule on Y.
                timep.Y = (bmp1.Height - h2 - 5) - CInt(Math.Round((bmp1.Height - h2 - 5) / 100 * Me.mWaterMark.offsetY))
            Else
                ' With both lines present, the space for both texts plus a 2 px gap is kept clear
                ' of the edge. The time line starts hwater + 2 below the top of the watermark text.
                waterp.Y = (bmp1.Height - hwater - h2 - 2 - 5) - CInt(Math.Round((bmp1.Height - hwater - h2 - 2 - 5) / 100 * Me.mWaterMark.offsetY))
                timep.Y = waterp.Y + hwater + 2
            End If
        End If

        ' A new 24bpp bitmap is used, so any alpha channel in the source is flattened onto it.
        bmp2 = New Bitmap(bmp1.Width, bmp1.Height, System.Drawing.Imaging.PixelFormat.Format24bppRgb) '新图片

        g = Graphics.FromImage(bmp2)
        g.DrawImage(bmp1, 0, 0)
        ' Each string is rotated about its own anchor: translate to the point, then rotate.
        ' Without a time line, timestr is empty and timep stays (0,0), so the second DrawString
        ' draws nothing.
        If Me.mWaterMark.全屏水印 = 0 Then
            g.ResetTransform()
            g.TranslateTransform(waterp.X, waterp.Y)
            g.RotateTransform(Me.mWaterMark.angle)
            g.DrawString(Me.mWaterMark.水印内容, myfont, mybruse, 0, 0)
            g.ResetTransform()
            g.TranslateTransform(timep.X, timep.Y)
            g.RotateTransform(Me.mWaterMark.angle)
            g.DrawString(timestr, myfont2, mybruse, 0, 0)
        Else
            '全屏水印
            Dim i As Integer
            Dim row As Integer
            Dim j As Integer
            Dim s1 As String = Me.mWaterMark.水印内容
            '生成全屏水印内容
            i = 0
            j = 0
            j = 0

            ' Builds one large block of 81 rows. Each row appends the text 81 times, so the first
            ' row holds 82 copies because s1 starts with one. Each row ends with
            ' watermarkrowspacing + 1 line breaks.
            While (j <= 80)
                i = 0
                While (i <= 80)
                    s1 = s1 + Me.mWaterMark.水印内容
                    i = i + 1
                End While
                For row = 0 To Me.mWaterMark.watermarkrowspacing
                    s1 = s1 + vbCrLf
                Next
                j = j + 1
            End While
            g.ResetTransform()
            g.TranslateTransform(waterp.X, waterp.Y)
            g.RotateTransform(Me.mWaterMark.angle)
            '是否倾斜角大于90度
            If Me.mWaterMark.angle <= 90 Then
                g.DrawString(s1, myfont, mybruse, 0, -bmp1.Height * 3 / 2)
            ElseIf Me.mWaterMark.angle <= 180 Then
                g.DrawString(s1, myfont, mybruse, -bmp1.Width * 3 / 2, -bmp1.Height * 2)
            ElseIf Me.mWaterMark.angle <= 270 Then
                g.DrawString(s1, myfont, mybruse, -bmp1.Width * 3 / 2, 0)
            Else
                g.DrawString(s1, myfont, mybruse, 0, 0)
            End If
        End If
        ' Releases the drawing resources and the caller's original bitmap. Only bmp2 survives and
        ' is returned.
        g.Dispose()
        myfont.Dispose()
        myfont2.Dispose()
        mybruse.Dispose()
        bmp1.Dispose()
        bmp1 = bmp2

        Return bmp1
    End Function
    ''' <summary>
    ''' Greys out the camera, resolution, file-type, watermark and capture buttons together.
    ''' </summary>
    Public Sub control_disaenable()
        ComboBox主摄像头.Enabled = False
        ComboBox主头分辨率.Enabled = False
        ComboBox文件类型.Enabled = False
        Button主图像设置.Enabled = False
        CheckBox打水印.Enabled = False
        Button配水印.Enabled = False
        Button定时连拍.Enabled = False
        Button主头拍照.Enabled = False
        Button连拍.Enabled = False
        Button浏览.Enabled = False
        Button默认.Enabled = False
    End Sub
    ''' <summary>
    ''' StandardPrintController prints without the progress dialog. The page content comes from
    ''' PrintDocument1's PrintPage handler, and imgpath serves only as the document name here.
    ''' </summary>
    Public Sub CopyToPrint(imgpath As String)
        Me.PrintDocument1.DocumentName = imgpath
        PrintDialog1.Document = Me.PrintDocument1
        Dim pc As PrintController = New StandardPrintController()
        Me.PrintDocument1.PrintController = pc
        Me.PrintDocument1.Print()
    End Sub

    ''' <summary>
    ''' BeginInvoke queues BeginCut on the form's UI thread and returns at once, so this can be
    ''' called from a worker thread.
    ''' </summary>
    Public Sub CutBitmap()
        Me.BeginInvoke(New EventHandler(AddressOf BeginCut))
    End Sub

    ''' <summary>
    ''' When Config.isDelBackCol is set, the path is passed to DelBackColor as GB2312 bytes and the
    ''' resulting file is read back. Otherwise tbmp is returned unchanged.
    ''' </summary>
    Public Function Delete_BackColor(path As String, tbmp As Bitmap) As Bitmap
        If Config.isDelBackCol = True Then
            Dim str As Byte() = System.Text.Encoding.GetEncoding("gb2312").GetBytes(path)
            DelBackColor(str)
            Dim fs As New FileStream(path, FileMode.Open, FileAccess.Read)
            ' New Bitmap(src) copies the pixels, so the image can be disposed at the end of the
            ' Using block while the copy stays valid.
            Using src As System.Drawing.Image = System.Drawing.Image.FromStream(fs, False)
                tbmp = New Bitmap(src)
            End Using
            fs.Flush()
            fs.Close()
        End If
        Return tbmp
    End Function

    '判断是否带非法字符
    Function FindChar(ByVal str As String) As Boolean
        ' Returns True if the name contains \ / : * ? " < > | ! or &. An empty string returns
        ' False.
        Dim have As Boolean = False
        If str.IndexOf("\") >= 0 Or str.IndexOf("/") >= 0 Or str.IndexOf(":") >= 0 Or str.IndexOf("*") >= 0 Or str.IndexOf("?") >= 0 Or str.IndexOf(Chr(34)) >= 0 Or str.IndexOf("<") >= 0 Or str.IndexOf(">") >= 0 Or str.IndexOf("|") >= 0 _
         Or str.IndexOf("!") >= 0 Or str.IndexOf("&") >= 0 Then
            have = True
        End If
        Return have
    End Function


End Class
