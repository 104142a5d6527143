' Enumerates cameras through the CAMAPI calls, picks a main camera, fills its resolution list and
' opens it, keeping the form's shared camera state (myMainCam, mySecCam, mImgWidth/mImgHeight and
' the isComboboxchange1 and iscomboboxchang2 guards) in step with the combo boxes. The resolution
' list and the resolution handler share a layout: fixed extra entries come before the native
' sizes, and the handler turns a selected index back into a capture size by that layout, so a
' change to one must be matched in the other. Opening depends on the resolution handler firing
' while the list is selected, because that handler writes the width and height that OpenCamera
' then uses. The remaining members apply a text watermark, reload an image after background
' removal, check names for reserved characters, print, and disable controls.
Imports System.Drawing.Imaging
Imports System.Threading
Imports System.Text
Imports System.IO
Imports Spire.Pdf
Partial Public Class RalretraScan
    Inherits System.Windows.Forms.Form


#Region "声明API模块和对象，以及变量"


    ''' <summary>
    ''' Does nothing when CAMAPI_CameraCount reports no camera. Otherwise it rebuilds the main
    ''' camera list, chooses a camera, derives its resolution list, restores the saved resolution
    ''' and opens the device. isComboboxchange1 stays False from the first programmatic selection
    ''' until the open finishes, so the camera box handler ignores these selections.
    ''' </summary>
    Public Sub CheckPix_OpenMainCam()


        Dim camCount As Integer
        camCount = CAMAPI_CameraCount()
        Dim foundPid As Boolean
        Dim foundCamPositiveId As Boolean
        If camCount > 0 Then

            Me.ComboBox主摄像头.Items.Clear()
            Me.ComboBox副摄像头.Items.Clear()

            Dim camName() As Byte
            Dim camName1() As Byte
            ReDim camName1(7)
            ReDim camName(2048)

            Dim i As Integer
            Dim s As String

            For i = 0 To camCount - 1
                ' Clearing the 2049-byte buffer on each pass stops a shorter name from keeping
                ' trailing bytes of the previous one; the TrimEnd after GB2312 decoding then drops
                ' the zero padding.
                Array.Clear(camName, 0, camName.Length)
                CAMAPI_CameraName(i, camName, 2048)
                s = ""

                s = System.Text.Encoding.GetEncoding("gb2312").GetString(camName).TrimEnd(Chr(0))

                Me.ComboBox主摄像头.Items.Add(s)


            Next

            ' With the guard False, the SelectedIndexChanged raised here skips
            ' RefrehIsCanVideoThread and CheckPix_ChangeMainCam.
            isComboboxchange1 = False
            Me.ComboBox主摄像头.SelectedIndex = 0
            ' With several cameras, the first index that passes 只判断PID是否通过最初 with 1 wins. Only if
            ' none passes is the check repeated with 0, and if that also fails, index 0 stays
            ' selected.
            If camCount > 1 Then

                foundCamPositiveId = False
                For i = 0 To camCount - 1
                    foundCamPositiveId = 只判断PID是否通过最初(i, 1)
                    If foundCamPositiveId Then
                        Me.ComboBox主摄像头.SelectedIndex = i

                        Exit For
                    End If


                Next

                If Not foundCamPositiveId Then

                    For i = 0 To camCount - 1
                        foundCamPositiveId = 只判断PID是否通过最初(i, 0)

                        If foundCamPositiveId Then
                            Me.ComboBox主摄像头.SelectedIndex = i
                            Exit For
                        End If
                    Next


                End If

            End If

            myMainCam.id = Me.ComboBox主摄像头.SelectedIndex

            myMainCam.supportMode = GetCamFormat(myMainCam.id)

            ' supportMode values 1 to 7 choose the mode passed to the resolution queries. Any
            ' other value ends the method before the device is opened, with isComboboxchange1
            ' still False.
            Dim offsetMode As Integer
            offsetMode = 1

            Select Case myMainCam.supportMode
                Case 1
                    offsetMode = 1
                Case 2
                    offsetMode = 2
                Case 3
                    offsetMode = 1
                Case 4
                    offsetMode = 4
                Case 5
                    offsetMode = 1
                Case 6
                    offsetMode = 2
                Case 7
                    offsetMode = 1
                Case Else
                    Exit Sub
            End Select

            mImgWidth = GetCamPixWidths(myMainCam.id, offsetMode)
            mImgHeight = GetCamPixHeights(myMainCam.id, offsetMode)
            Dim length As Integer
            Dim i2 As Integer
            Dim i1 As Integer
            Dim length1 As Integer
            ' Picks the index of the widest entry; the strict comparison keeps the first one on
            ' ties, so widths {640, 1600, 1600} give index 1. Height is read at the same index, so
            ' the two arrays must be parallel. If the width query returns Nothing, the method
            ' stops here.
            If Not (mImgWidth Is Nothing) Then
                i1 = mImgWidth(0)
                length1 = 0
                length = mImgWidth.Length - 1
                For i2 = 0 To length
                    If i1 < mImgWidth(i2) Then
                        i1 = mImgWidth(i2)
                        length1 = i2
                    End If
                Next
                myMainCam.maxWidth = mImgWidth(length1)
                myMainCam.maxHeight = mImgHeight(length1)

                ' These start values are replaced when the resolution selection below raises
                ' ComboBox主头分辨率_SelectedIndexChanged.
                myMainCam.width = myMainCam.maxWidth
                myMainCam.height = myMainCam.maxHeight

            Else
                Exit Sub
            End If

            Me.ComboBox主头分辨率.Items.Clear()

            ' Set1200or1300 runs after is1200 and is1300 are assigned and before width12or13 and
            ' heigh12or13 are read in the 3264 branch.
            is1200 = 只判PID功能(myMainCam.id, 1)
            is1300 = 只判PID功能(myMainCam.id, 3)
            Set1200or1300()
            is500to800 = 只判PID功能(myMainCam.id, 2)
            is500to1000 = 只判PID功能(myMainCam.id, 5)
            isCatchImg = 只判PID功能(myMainCam.id, 4)

            ' Each branch lists its fixed extra sizes first and then every native size.
            ' ComboBox主头分辨率_SelectedIndexChanged relies on the number of leading extras (two for
            ' 4208 and 3840, one for 4608 and 1600) to turn an index back into a native size.
            If myMainCam.maxWidth = 3264 Then
                If is1200 Or is1300 Then

                    Me.ComboBox主头分辨率.Items.Add(width12or13 & "*" & heigh12or13)


                    Me.ComboBox主头分辨率.Items.Add(3672 & "*" & 2856)
                    For i = 0 To mImgWidth.Length - 1

                        Me.ComboBox主头分辨率.Items.Add(mImgWidth(i) & "*" & mImgHeight(i))
                    Next
                Else


                    Me.ComboBox主头分辨率.Items.Add(3672 & "*" & 2856)

                    For i = 0 To mImgWidth.Length - 1

                        Me.ComboBox主头分辨率.Items.Add(mImgWidth(i) & "*" & mImgHeight(i))
                    Next


                End If

            ElseIf myMainCam.maxWidth = 4208 Then

                Me.ComboBox主头分辨率.Items.Add(4640 & "*" & 3452)
                Me.ComboBox主头分辨率.Items.Add(4896 & "*" & 3672)

                For i = 0 To mImgWidth.Length - 1

                    Me.ComboBox主头分辨率.Items.Add(mImgWidth(i) & "*" & mImgHeight(i))
                Next


            ElseIf myMainCam.maxWidth = 4608 Then

                Me.ComboBox主头分辨率.Items.Add(5152 & "*" & 3888)

                For i = 0 To mImgWidth.Length - 1

                    Me.ComboBox主头分辨率.Items.Add(mImgWidth(i) & "*" & mImgHeight(i))
                Next

            ElseIf myMainCam.maxWidth = 3840 Then
                Me.ComboBox主头分辨率.Items.Add(4480 & "*" & 3360)
                Me.ComboBox主头分辨率.Items.Add(4000 & "*" & 3000)

                For i = 0 To mImgWidth.Length - 1

                    Me.ComboBox主头分辨率.Items.Add(mImgWidth(i) & "*" & mImgHeight(i))
                Next


            ElseIf myMainCam.maxWidth = 1600 Then
                Me.ComboBox主头分辨率.Items.Add(2000 & "*" & 1600)

                For i = 0 To mImgWidth.Length - 1

                    Me.ComboBox主头分辨率.Items.Add(mImgWidth(i) & "*" & mImgHeight(i))
                Next

            Else
                ' For a 2592-wide camera with either flag, 3264*2448 is always listed and
                ' 3672*2856 only with is500to1000. Because the number of leading extras varies,
                ' the handler compares text rather than index.
                If (is500to800 And myMainCam.maxWidth = 2592) Or (is500to1000 And myMainCam.maxWidth = 2592) Then

                    Me.ComboBox主头分辨率.Items.Add(3264 & "*" & 2448)

                    If is500to1000 Then

                        Me.ComboBox主头分辨率.Items.Add(3672 & "*" & 2856)

                    End If


                    For i = 0 To mImgWidth.Length - 1

                        Me.ComboBox主头分辨率.Items.Add(mImgWidth(i) & "*" & mImgHeight(i))
                    Next

                Else

                    For i = 0 To mImgWidth.Length - 1

                        Me.ComboBox主头分辨率.Items.Add(mImgWidth(i) & "*" & mImgHeight(i))
                    Next

                End If

            End If

            i2 = 0
            foundPid = False
            ' Each entry is split at its last "*" and compared numerically with the saved
            ' Config.ResolutionStr; for example, "3264*2448" gives 3264 and 2448. The first match
            ' is selected, or index 0 if none matches. Either selection raises the resolution
            ' handler, which sets myMainCam.width and height for OpenCamera.
            For i2 = 0 To Me.ComboBox主头分辨率.Items.Count - 1
                Dim str1 As String
                str1 = CStr(Me.ComboBox主头分辨率.Items(i2))
                Dim xr As Integer
                Dim xr2 As Integer
                Dim strl1 As String
                Dim strw1 As String
                Dim strl As String
                Dim strw As String
                xr = Me.Config.ResolutionStr.LastIndexOf("*")
                strl1 = Me.Config.ResolutionStr.Substring(0, xr)

                strw1 = Me.Config.ResolutionStr.Substring(xr + 1, Me.Config.ResolutionStr.Length - xr - 1)

                xr2 = str1.LastIndexOf("*")
                strl = str1.Substring(0, xr2)

                strw = str1.Substring(xr2 + 1, str1.Length - xr2 - 1)
                If Val(strl1) = Val(strl) And Val(strw1) = Val(strw) Then

                    Me.ComboBox主头分辨率.SelectedIndex = i2
                    foundPid = True
                    Exit For
                End If
            Next

            If foundPid = False Then
                Me.ComboBox主头分辨率.SelectedIndex = 0
            End If

            Dim isOpenCam As Boolean
            isOpenCam = 判断PID是否通过(myMainCam.id)
            If isOpenCam Then
                ' A nonzero return from OpenCamera is treated as failure: the guard is turned back
                ' on, but isOpenMainCam and FilePropertie.isOpen keep their previous values.
                If OpenCamera(myMainCam.id, myMainCam.videoMode, myMainCam.width, myMainCam.height) <> 0 Then
                    isComboboxchange1 = True
                    Exit Sub

                End If
                isOpenMainCam = True
                FilePropertie.isOpen = True
                SuitableSize()
                Get_Set_Ctr()
                isComboboxchange1 = True

            End If
        End If

    End Sub

    Private Sub CloseCamera()
        CloseDeviceA()

    End Sub

    Private Sub CloseCamera2()
        CloseDeviceB()
    End Sub

#End Region

#Region "初始化设置"

    ''' <summary>
    ''' The default folder is Documents\MyIMG. It is shown in the text box before ReadRegistry2
    ''' receives it, and getConfigParameter runs afterwards.
    ''' </summary>
    Public Sub ConfigInit()
        Dim myPath As String = System.Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) & "\" & "MyIMG"
        Me.TextBox文件目录.Text = myPath
        ReadRegistry2(myPath)

        getConfigParameter()

    End Sub


    ''' <summary>
    ''' 加载配置水印
    ''' </summary>
    Public Function ConfigWaterMark(ByVal mbmp As System.Drawing.Bitmap) As System.Drawing.Bitmap
        ' In full-screen mode the angle's quadrant overwrites the offsets inside mWaterMark, so
        ' they persist for later calls; the same quadrant also picks the DrawString origin further
        ' down.
        If mWaterMark.全屏水印 <> 0 Then
            If mWaterMark.angle <= 90 Then
                mWaterMark.offsetX = 100
                mWaterMark.offsetY = 100
            ElseIf mWaterMark.angle <= 180 Then
                mWaterMark.offsetX = 0
                mWaterMark.offsetY = 0


            ElseIf mWaterMark.angle <= 270 Then
                mWaterMark.offsetX = 100
                mWaterMark.offsetY = 0
            Else
                mWaterMark.offsetX = 0
                mWaterMark.offsetY = 100
            End If
        End If

        Dim imgOutput As Bitmap
        Dim myFont As Font
        Dim fengerFont As Font
        '创建一个绘图区域  
        Dim g As Graphics
        Dim width As Integer
        Dim height As Integer
        Dim textPoint As New System.Drawing.Point

        Dim bmp As Bitmap

        Dim fontcolor As System.Drawing.Color


        Dim rect1 As System.Drawing.Size


        Dim solidbrush1 As System.Drawing.SolidBrush
        '创建一个笔刷
        Dim textStr As String
        Dim fengerStr As String
        Dim fengerPoint As New System.Drawing.Point


        bmp = mbmp

        textStr = "宋体"

        fontcolor = System.Drawing.Color.Red


        Select Case mWaterMark.字体Index
            Case 0
                textStr = "宋体"
            Case 1
                textStr = "黑体"
            Case 2
                textStr = "幼圆"
            Case 3
                textStr = "楷体"
            Case 4
                textStr = "新宋体"
        End Select

        Select Case mWaterMark.colorIndex
            Case 0

                fontcolor = System.Drawing.Color.FromArgb(mWaterMark.alpa, System.Drawing.Color.White)
            Case 1
                fontcolor = System.Drawing.Color.FromArgb(mWaterMark.alpa, System.Drawing.Color.Black)

            Case 2
                fontcolor = System.Drawing.Color.FromArgb(mWaterMark.alpa, System.Drawing.Color.Red)

            Case 3
                fontcolor = System.Drawing.Color.FromArgb(mWaterMark.alpa, System.Drawing.Color.Blue)
            Case 4
                fontcolor = System.Drawing.Color.FromArgb(mWaterMark.alpa, System.Drawing.Color.Green)
            Case 5
                fontcolor = System.Drawing.Color.FromArgb(mWaterMark.alpa, System.Drawing.Color.Yellow)
        End Select

        solidbrush1 = New SolidBrush(fontcolor)

        ' A size of zero or less is replaced by 20 in mWaterMark itself, not only for this call.
        If mWaterMark.fontsize <= 0 Then

            mWaterMark.fontsize = 20

        End If

        myFont = New Font(textStr, CSng(mWaterMark.fontsize))

        rect1 = TextRenderer.MeasureText(mWaterMark.水印内容, myFont)
        width = rect1.Width
        rect1 = TextRenderer.MeasureText(mWaterMark.水印内容, myFont)
        height = rect1.Height

        ' offsetX and offsetY are percentages of the free space, measured back from the
        ' bottom-right corner with a 5-pixel margin. For example, a 1000-pixel-wide image and
        ' 200-pixel-wide text leave 795: offsetX 0 gives X 795 and offsetX 100 gives X 0.
        textPoint.X = bmp.Width - width - 5 - CInt(Math.Round((bmp.Width - width - 5) / 100 * mWaterMark.offsetX))
        textPoint.Y = bmp.Height - height - 5 - CInt(Math.Round((bmp.Height - height - 5) / 100 * mWaterMark.offsetY))


        fengerStr = ""
        fengerFont = New Font(textStr, mWaterMark.fontsize)

        Dim fWidth As Integer = 0
        Dim fHeight As Integer = 0
        ' When a time stamp is added under non-empty text, the text is raised by the stamp height
        ' plus 2 and the stamp is placed fHeight + 2 below the text's top. With empty text, the
        ' stamp alone uses the bottom-right formula. Without a stamp, fengerStr stays empty, so
        ' drawing it at (0,0) shows nothing.
        If mWaterMark.isAddTime Then


            '创建显示的字符串  
            fengerStr = Format(Now, "yyyy-M-d H:mm:ss")
            rect1 = TextRenderer.MeasureText(fengerStr, fengerFont)
            fWidth = rect1.Width
            rect1 = TextRenderer.MeasureText(fengerStr, fengerFont)
            fHeight = rect1.Height


            fengerPoint.X = bmp.Width - fWidth - 5 - CInt(Math.Round((bmp.Width - fWidth - 5) / 100 * mWaterMark.offsetX))
            If mWaterMark.水印内容.Length <= 0 Then
                fengerPoint.Y = bmp.Height - fHeight - 5 - CInt(Math.Round((bmp.Height - fHeight - 5) / 100 * mWaterMark.offsetY))
            Else
                textPoint.Y = bmp.Height - height - fHeight - 2 - 5 - CInt(Math.Round((bmp.Height - height - fHeight - 2 - 5) / 100 * mWaterMark.offsetY))

                fengerPoint.Y = textPoint.Y + fHeight + 2
            End If
        End If


        'creat a new picture bitmap  
        imgOutput = New Bitmap(bmp.Width, bmp.Height, PixelFormat.Format24bppRgb)


        '创建一个绘图区域  
        g = Graphics.FromImage(imgOutput)


        ' The input is drawn into a new 24-bit RGB bitmap, so any alpha channel it had is not
        ' carried over.
        g.DrawImage(bmp, 0, 0)

        ' Each string is drawn at (0,0) after translating to its point and rotating by angle, so
        ' rotation pivots on the string's own top-left corner.
        If mWaterMark.全屏水印 = 0 Then
            g.ResetTransform()
            g.TranslateTransform(textPoint.X, textPoint.Y)
            g.RotateTransform(mWaterMark.angle)

            g.DrawString(mWaterMark.水印内容, myFont, solidbrush1, 0, 0)
            g.ResetTransform()
            g.TranslateTransform(fengerPoint.X, fengerPoint.Y)
            g.RotateTransform(mWaterMark.angle)

            g.DrawString(fengerStr, fengerFont, solidbrush1, 0, 0)

        Else

            Dim contentStr As String
            contentStr = mWaterMark.水印内容
            Dim tip As Integer
            Dim tip1 As Integer

            ' The tiled string holds one copy plus 81 rows of 81 copies, each row ending in
            ' watermarkrowspacing + 1 line breaks. It is drawn once as a single block.
            For tip = 0 To 80
                For tip1 = 0 To 80
                    contentStr = contentStr & mWaterMark.水印内容

                Next


                For tip3 As Integer = 0 To mWaterMark.watermarkrowspacing
                    contentStr = contentStr & vbNewLine
                Next
            Next


            g.ResetTransform()
            g.TranslateTransform(textPoint.X, textPoint.Y)
            g.RotateTransform(mWaterMark.angle)

            ' Per quadrant, the origin moves the rotated block up or left by one and a half or two
            ' image heights or widths.
            If mWaterMark.angle <= 90 Then
                g.DrawString(contentStr, myFont, solidbrush1, 0, -bmp.Height * 3 / 2)

            ElseIf mWaterMark.angle <= 180 Then
                g.DrawString(contentStr, myFont, solidbrush1, -bmp.Width * 3 / 2, -bmp.Height * 2)


            ElseIf mWaterMark.angle <= 270 Then
                g.DrawString(contentStr, myFont, solidbrush1, -bmp.Width * 3 / 2, 0)
            Else
                g.DrawString(contentStr, myFont, solidbrush1, 0, 0)

            End If
        End If
        ' The input bitmap is disposed here, so callers must use only the returned bitmap
        ' afterwards, and they own that returned bitmap.
        g.Dispose()
        solidbrush1.Dispose()
        myFont.Dispose()
        fengerFont.Dispose()


        bmp.Dispose()


        bmp = imgOutput

        Return bmp


    End Function


#End Region

#Region "样式设置"
    ''' <summary>
    ''' Acts only once isComboboxchange1 is True. With the second camera open, choosing its index
    ''' reverts the box to myMainCam.id; the event raised by that revert stops at the equal-id
    ''' check, so CheckPix_ChangeMainCam is not called. Both early exits skip the focus and
    ''' autofocus-button steps at the end.
    ''' </summary>
    Private Sub ComboBox主摄像头_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox主摄像头.SelectedIndexChanged
        If isComboboxchange1 = True Then
            RefrehIsCanVideoThread()


            If isOpenSecCam = False Then
                CheckPix_ChangeMainCam()

            Else
                If ComboBox主摄像头.SelectedIndex = Me.ComboBox副摄像头.SelectedIndex Then
                    Me.ComboBox主摄像头.SelectedIndex = myMainCam.id
                    Exit Sub
                Else

                    If ComboBox主摄像头.SelectedIndex <> myMainCam.id Then
                        CheckPix_ChangeMainCam()


                    Else
                        Exit Sub
                    End If

                End If

            End If

        End If


        Me.Panel2.Focus()
        显示自动对焦按键()

    End Sub

    ''' <summary>
    ''' Both branches do the same thing. An index equal to the main camera's is reverted to
    ''' mySecCam.id, which raises this handler again. Otherwise mySecCam.id is updated and
    ''' changeSecCam runs before 副头尺寸大小初始化.
    ''' </summary>
    Private Sub ComboBox副摄像头_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox副摄像头.SelectedIndexChanged
        If iscomboboxchang2 = True Then

            If Not CheckBox打开副摄像头.Checked Then


                If Me.ComboBox副摄像头.SelectedIndex = Me.ComboBox主摄像头.SelectedIndex Then
                    Me.ComboBox副摄像头.SelectedIndex = mySecCam.id
                    Exit Sub
                Else
                    mySecCam.id = Me.ComboBox副摄像头.SelectedIndex

                    changeSecCam()

                End If
            Else

                If Me.ComboBox副摄像头.SelectedIndex = Me.ComboBox主摄像头.SelectedIndex Then
                    Me.ComboBox副摄像头.SelectedIndex = mySecCam.id
                    Exit Sub
                Else
                    mySecCam.id = Me.ComboBox副摄像头.SelectedIndex
                    changeSecCam()

                End If

            End If
            副头尺寸大小初始化()
        End If
    End Sub



    ''' <summary>
    ''' The selected index reads sImgWidth and sImgHeight directly, so the second camera's list must
    ''' hold only native sizes in the same order. Timer3切换 is enabled before the new size is stored.
    ''' </summary>
    Private Sub ComboBox副头分辨率_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox副头分辨率.SelectedIndexChanged
        If iscomboboxchang2 = True Then
            If CheckBox打开副摄像头.Checked = True Then

                Timer3切换.Enabled = True

                mySecCam.height = sImgHeight(Me.ComboBox副头分辨率.SelectedIndex)
                mySecCam.width = sImgWidth(Me.ComboBox副头分辨率.SelectedIndex)

                副头尺寸大小初始化()

            End If
        End If

    End Sub

    ''' <summary>
    ''' Stores the chosen format index in Config, then returns focus to Panel2.
    ''' </summary>
    Private Sub ComboBox文件类型_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox文件类型.SelectedIndexChanged
        Me.Config.文件格式Index = Me.ComboBox文件类型.SelectedIndex
        Me.Panel2.Focus()

    End Sub


    ''' <summary>
    ''' The index is kept in pSelecteIndex and Config.是否插值, and the text in Config.ResolutionStr,
    ''' which CheckPix_OpenMainCam matches on its next run. The capture size is derived from the
    ''' same branch layout that filled the list.
    ''' </summary>
    Private Sub ComboBox主头分辨率_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox主头分辨率.SelectedIndexChanged
        pSelecteIndex = Me.ComboBox主头分辨率.SelectedIndex

        Me.Config.是否插值 = Me.ComboBox主头分辨率.SelectedIndex
        RefrehIsCanVideoThread()

        ' For 3264, the two leading extras capture at 3264*2448; any other entry is parsed from
        ' its text, so "1600*1200" gives 1600 by 1200.
        If myMainCam.maxWidth = 3264 Then
            Dim str1 As String
            str1 = width12or13 & "*" & heigh12or13

            If Not Me.ComboBox主头分辨率.Text = str1 And Not Me.ComboBox主头分辨率.Text = "3672*2856" Then
                Dim xr As Integer
                Dim strl As String
                Dim strw As String
                xr = Me.ComboBox主头分辨率.Text.LastIndexOf("*")
                strl = Me.ComboBox主头分辨率.Text.Substring(0, xr)

                strw = Me.ComboBox主头分辨率.Text.Substring(xr + 1, Me.ComboBox主头分辨率.Text.Length - xr - 1)

                myMainCam.width = Val(strl)
                myMainCam.height = Val(strw)
            Else
                myMainCam.width = 3264
                myMainCam.height = 2448
            End If

        ElseIf myMainCam.maxWidth = 4208 Then
            ' Indices 0 and 1 are the two extras and capture at 4208*3120. Index 2 onward maps to
            ' native entry index - 2, so index 3 reads mImgWidth(1).
            If Me.ComboBox主头分辨率.SelectedIndex <= 1 Then
                myMainCam.width = 4208
                myMainCam.height = 3120
            Else

                myMainCam.width = mImgWidth(Me.ComboBox主头分辨率.SelectedIndex - 2)
                myMainCam.height = mImgHeight(Me.ComboBox主头分辨率.SelectedIndex - 2)
            End If

        ElseIf myMainCam.maxWidth = 4608 Then
            ' Index 0 is the single extra and captures at 4608*3456; index n maps to native entry
            ' n - 1.
            If Me.ComboBox主头分辨率.SelectedIndex = 0 Then
                myMainCam.width = 4608
                myMainCam.height = 3456

            Else

                myMainCam.width = mImgWidth(Me.ComboBox主头分辨率.SelectedIndex - 1)
                myMainCam.height = mImgHeight(Me.ComboBox主头分辨率.SelectedIndex - 1)
            End If
        ElseIf myMainCam.maxWidth = 3840 Then
            ' Same layout as the 4208 case, with the two extras capturing at 3840*2880.
            If Me.ComboBox主头分辨率.SelectedIndex <> 0 And Me.ComboBox主头分辨率.SelectedIndex <> 1 Then

                myMainCam.width = mImgWidth(Me.ComboBox主头分辨率.SelectedIndex - 2)
                myMainCam.height = mImgHeight(Me.ComboBox主头分辨率.SelectedIndex - 2)

            Else

                myMainCam.width = 3840
                myMainCam.height = 2880

            End If

        ElseIf myMainCam.maxWidth = 1600 Then
            ' Same layout as the 4608 case, with one extra capturing at 1600*1200.
            If Me.ComboBox主头分辨率.SelectedIndex = 0 Then
                myMainCam.width = 1600
                myMainCam.height = 1200
            Else
                myMainCam.width = mImgWidth(Me.ComboBox主头分辨率.SelectedIndex - 1)
                myMainCam.height = mImgHeight(Me.ComboBox主头分辨率.SelectedIndex - 1)
            End If

        Else
            ' With either flag, the list may start with one or two extras, so entries are told
            ' apart by text. The extras capture at 2592*1944 and the others are parsed. Without
            ' the flags, the list holds native sizes only and the index maps directly.
            If is500to800 Or is500to1000 Then


                If Not Me.ComboBox主头分辨率.Text = "3264*2448" And Not Me.ComboBox主头分辨率.Text = "3672*2856" Then


                    Dim xr As Integer
                    Dim strl As String
                    Dim strw As String
                    xr = Me.ComboBox主头分辨率.Text.LastIndexOf("*")
                    strl = Me.ComboBox主头分辨率.Text.Substring(0, xr)

                    strw = Me.ComboBox主头分辨率.Text.Substring(xr + 1, Me.ComboBox主头分辨率.Text.Length - xr - 1)

                    myMainCam.width = Val(strl)
                    myMainCam.height = Val(strw)

                Else
                    myMainCam.width = 2592
                    myMainCam.height = 1944

                End If
            Else
                myMainCam.width = mImgWidth(Me.ComboBox主头分辨率.SelectedIndex)
                myMainCam.height = mImgHeight(Me.ComboBox主头分辨率.SelectedIndex)
            End If

        End If

        Config.ResolutionStr = Me.ComboBox主头分辨率.Text


        ' The edge-cutting step depends on pixel count: above 5,000,000 it is 4, otherwise 2. For
        ' example, 3264*2448 = 7,990,272 gives 4 and 1600*1200 = 1,920,000 gives 2.
        If myMainCam.width * myMainCam.height > 5000000 Then
            裁边间隔 = 4
        Else
            If myMainCam.width * myMainCam.height > 320000 Then
                裁边间隔 = 2
            Else
                裁边间隔 = 2

            End If
        End If

        ' Timer2切换 is started only for user changes; during CheckPix_OpenMainCam the guard is
        ' False and the camera is opened directly instead.
        If isComboboxchange1 = True Then
            Me.Timer2切换.Enabled = True
        End If

        ' goflag2 stays False while the sizes are recomputed and is set back to True after
        ' 副头尺寸大小初始化 has run.
        goflag2 = False
        Dim scaleifh As Double
        scaleifh = myMainCam.height / Panel11.Height

        Dim scaleifw As Double
        scaleifw = myMainCam.width / Panel11.Width

        If scaleifh < scaleifw Then
            scaleifh = scaleifw
        End If

        副头尺寸大小初始化()

        goflag2 = True
        Me.Panel2.Focus()
    End Sub

#End Region

#Region "pdfConversion"

    Public Sub CutBitmap()
        ' BeginInvoke queues cutHandler on the form's UI thread and returns at once, so a worker
        ' thread can call this without waiting for the cut.
        Me.BeginInvoke(New EventHandler(AddressOf cutHandler))
    End Sub

#End Region
#Region "printPDF"
    ''' <summary>
    ''' imgpath only becomes the document name. StandardPrintController prints without the default
    ''' progress dialog, and Print starts the job at once without showing PrintDialog1.
    ''' </summary>
    Public Sub CopyToPrint(ByVal imgpath As String)

        PrintDocument1.DocumentName = imgpath
        PrintDialog1.Document = PrintDocument1

        Dim standardPrintController As New Drawing.Printing.StandardPrintController
        PrintDocument1.PrintController = standardPrintController

        PrintDocument1.Print()

    End Sub

#End Region

    ''' <summary>
    ''' Runs only when Config.isDelBackCol is set: the path is passed to DelBackColor as GB2312
    ''' bytes, and the file at that path is then read back. Copying it into a new Bitmap inside
    ''' Using lets the stream be closed, since an image loaded from a stream needs that stream for
    ''' its lifetime. Otherwise tbmp is returned unchanged.
    ''' </summary>
    Public Function Delete_BackColor(ByVal path As String, ByVal tbmp As System.Drawing.Bitmap) As System.Drawing.Bitmap
        Dim pathInt() As Byte
        If Config.isDelBackCol Then
            pathInt = System.Text.Encoding.GetEncoding("gb2312").GetBytes(path)
            DelBackColor(pathInt)
            Dim afterDeleteImages As FileStream = New FileStream(path, FileMode.Open, FileAccess.Read)

            Using loadedImage As Image = Bitmap.FromStream(afterDeleteImages, False)
                tbmp = New Bitmap(loadedImage)
            End Using
            afterDeleteImages.Flush()
            afterDeleteImages.Close()
        End If

        Return tbmp
    End Function

    ''' <summary>
    ''' Returns True if str contains any of \ / : * ? " &lt; &gt; | ! or &amp;; an empty string
    ''' returns False.
    ''' </summary>
    Public Function FindChar(ByVal str As String) As Boolean

        Dim l As Boolean
        l = False
        If str.IndexOf("\") >= 0 Or str.IndexOf("/") >= 0 Or str.IndexOf(":") >= 0 Or str.IndexOf("*") >= 0 Or str.IndexOf("?") >= 0 Or str.IndexOf(Chr(34)) >= 0 Or str.IndexOf("<") >= 0 Or str.IndexOf(">") >= 0 _
         Or str.IndexOf("|") >= 0 Or str.IndexOf("!") >= 0 Or str.IndexOf("&") >= 0 Then
            l = True

        End If
        Return l


    End Function

    ''' <summary>
    ''' Disables the main camera, resolution, file type, watermark, capture and folder controls;
    ''' nothing here turns them back on.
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

End Class
