Partial Public Class Scan
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' This method takes the current main-camera frame and builds CAM1_img in the format chosen by
    ''' Config.颜色格式Index: 1 is grey, 2 is black and white, and anything else is colour with optional
    ''' background removal. It then pastes, merges, deskews or passes the frame on, and may finally
    ''' play a shutter sound.
    ''' </summary>
    Private Sub 拍照()
        ' With the main camera closed, nothing happens at all, not even the sound.
        If (isOpenMainCam) Then

            ' x1 and y1 are used only by the JoinInMainCam = 1 paste further down.
            Dim x1, y1 As Integer

            ' Every colour mode repeats the same source choice. It is either mainBuf at 图片宽度 ×
            ' 图片高度, or insertBuf at the size parsed from ComboBox主头分辨率 for the resolutions listed
            ' per maxWidth.
            If Config.颜色格式Index = 1 Then
                Dim bitmap8 As System.Drawing.Bitmap = Nothing
                ' isCatchImg is checked before any maxWidth test. In the grey and black-and-white
                ' paths, deskewing switches it back to mainBuf.
                If isCatchImg Then
                    If Config.是否纠偏 = True Then
                        toGray8Bit(mainBuf, 图片宽度, 图片高度) '图片灰度处理,很耗时',图片宽度,图片高度都是Integer
                        ' The Bitmap constructor that takes a scan0 pointer wraps that memory and
                        ' does not copy it. So mainBuf must hold the converted pixels, and stay
                        ' alive and unchanged, for as long as this bitmap is used. Stride equals
                        ' width because toGray8Bit leaves one byte per pixel, packed row after
                        ' row. GDI+ also requires the stride to be a multiple of 4.
                        bitmap8 = New Bitmap(图片宽度, 图片高度, 图片宽度, Imaging.PixelFormat.Format8bppIndexed, getptr(mainBuf))
                        '需要坐标转换加速函数:In Bitmap.Format8bppIndexed, the stride must be greater than or equal to the width (in pixels)，所以属性添加
                    Else
                        ' Worked example: "3672*2856" gives index 4, st1 = "3672" and st2 =
                        ' Substring(5, 9 - 4 - 1) = "2856". Text without a "*" gives index -1, and
                        ' Substring(0, -1) throws. Here st1 and st2 go straight into CInt, whereas
                        ' the other branches pass them through Val first.
                        Dim index As Integer = ComboBox主头分辨率.Text.LastIndexOf("*")
                        Dim st1, st2 As String
                        st1 = ComboBox主头分辨率.Text.Substring(0, index)
                        st2 = ComboBox主头分辨率.Text.Substring(index + 1, ComboBox主头分辨率.Text.Length - index - 1)

                        ' RoateCount 0 and 2 use the resolution as written; 1 and 3 swap the
                        ' sides. For example, 3672*2856 becomes a bitmap 2856 wide and 3672 high,
                        ' with stride 2856. Any RoateCount outside 0 to 3 matches neither test, so
                        ' no bitmap is built here.
                        If RoateCount = 0 Or RoateCount = 2 Then
                            toGray8Bit(insertBuf, CInt(st1), CInt(st2)) '图片灰度处理,很耗时',图片宽度,图片高度都是Integer
                            ' Both sides of every listed resolution are multiples of 4 (e.g. 2856
                            ' = 4 × 714, 4748 = 4 × 1187). That lets either side serve as the 8bpp
                            ' stride after the sides swap. Any resolution added to these lists has
                            ' to keep both sides divisible by 4.
                            bitmap8 = New Bitmap(CInt(st1), CInt(st2), CInt(st1), Imaging.PixelFormat.Format8bppIndexed, getptr(insertBuf))
                            '需要坐标转换加速函数:In Bitmap.Format8bppIndexed, the stride must be greater than or equal to the width (in pixels)，所以属性添加
                        End If
                        ' This is a separate If rather than an Else. At most one of the two tests
                        ' can be true for the same RoateCount.
                        If RoateCount = 1 Or RoateCount = 3 Then
                            toGray8Bit(insertBuf, CInt(st2), CInt(st1)) '图片灰度处理,很耗时',图片宽度,图片高度都是Integer
                            bitmap8 = New Bitmap(CInt(st2), CInt(st1), CInt(st2), Imaging.PixelFormat.Format8bppIndexed, getptr(insertBuf))
                            '需要坐标转换加速函数:In Bitmap.Format8bppIndexed, the stride must be greater than or equal to the width (in pixels)，所以属性添加
                        End If
                    End If

                ElseIf myMainCam.maxWidth = 3264 Then
                    Dim res12or13 As String = width12or13 & "*" & heigh12or13
                    Dim res1800 As String = res1800W & "*" & res1800H
                    Dim res2400 As String = res2400W & "*" & res2400H
                    Dim res3856 As String = 4640 & "*" & 3452
                    Dim res4200 As String = 5800 & "*" & 4320
                    Dim res4250 As String = 5888 & "*" & 4416
                    Dim res4500 As String = 6328 & "*" & 4748
                    ' And binds tighter than OrElse, so each "Text = X And 是否纠偏 = False" forms one
                    ' pair. Because of the Not, mainBuf is the default. Only the listed
                    ' resolutions, with deskewing off, read from insertBuf at the size written in
                    ' the combo text. The match is exact text, so "4640*3452" and "4640 * 3452"
                    ' differ.
                    If Not ((ComboBox主头分辨率.Text = "3672*2856" And Config.是否纠偏 = False) OrElse ComboBox主头分辨率.Text = res12or13 And Config.是否纠偏 = False OrElse ComboBox主头分辨率.Text = res3856 And Config.是否纠偏 = False OrElse ComboBox主头分辨率.Text = res1800 And Config.是否纠偏 = False OrElse ComboBox主头分辨率.Text = res2400 And Config.是否纠偏 = False OrElse ComboBox主头分辨率.Text = res4200 And Config.是否纠偏 = False OrElse ComboBox主头分辨率.Text = res4250 And Config.是否纠偏 = False OrElse ComboBox主头分辨率.Text = res4500 And Config.是否纠偏 = False OrElse
                        ComboBox主头分辨率.Text = "4480*3360" And Config.是否纠偏 = False OrElse ComboBox主头分辨率.Text = "4760*3580" And Config.是否纠偏 = False OrElse ComboBox主头分辨率.Text = "5152*3888" And Config.是否纠偏 = False OrElse ComboBox主头分辨率.Text = "5248*3936" And Config.是否纠偏 = False OrElse ComboBox主头分辨率.Text = "5348*4120" And Config.是否纠偏 = False) Then
                        toGray8Bit(mainBuf, 图片宽度, 图片高度) '图片灰度处理,很耗时',图片宽度,图片高度都是Integer
                        bitmap8 = New Bitmap(图片宽度, 图片高度, 图片宽度, Imaging.PixelFormat.Format8bppIndexed, getptr(mainBuf))
                        '需要坐标转换加速函数:In Bitmap.Format8bppIndexed, the stride must be greater than or equal to the width (in pixels)，所以属性添加
                    Else
                        Dim index As Integer = ComboBox主头分辨率.Text.LastIndexOf("*")
                        Dim st1, st2 As String
                        ' Val parses the leading number and returns a Double, which is stored back
                        ' into a String (Val("3672") gives 3672, kept as "3672"). CInt then turns
                        ' it into the Integer size.
                        st1 = Val(ComboBox主头分辨率.Text.Substring(0, index))
                        st2 = Val(ComboBox主头分辨率.Text.Substring(index + 1, ComboBox主头分辨率.Text.Length - index - 1))

                        If RoateCount = 0 Or RoateCount = 2 Then
                            toGray8Bit(insertBuf, CInt(st1), CInt(st2)) '图片灰度处理,很耗时',图片宽度,图片高度都是Integer
                            bitmap8 = New Bitmap(CInt(st1), CInt(st2), CInt(st1), Imaging.PixelFormat.Format8bppIndexed, getptr(insertBuf))
                            '需要坐标转换加速函数:In Bitmap.Format8bppIndexed, the stride must be greater than or equal to the width (in pixels)，所以属性添加
                        End If
                        If RoateCount = 1 Or RoateCount = 3 Then
                            toGray8Bit(insertBuf, CInt(st2), CInt(st1)) '图片灰度处理,很耗时',图片宽度,图片高度都是Integer
                            bitmap8 = New Bitmap(CInt(st2), CInt(st1), CInt(st2), Imaging.PixelFormat.Format8bppIndexed, getptr(insertBuf))
                            '需要坐标转换加速函数:In Bitmap.Format8bppIndexed, the stride must be greater than or equal to the width (in pixels)，所以属性添加
                        End If
                    End If
                ElseIf myMainCam.maxWidth = 4208 Or myMainCam.maxWidth = 4160 Then
                    If Not ((ComboBox主头分辨率.Text = "4896*3672" And Config.是否纠偏 = False) OrElse ComboBox主头分辨率.Text = "4640*3452" And Config.是否纠偏 = False OrElse ComboBox主头分辨率.Text = "5152*3888" And Config.是否纠偏 = False OrElse ComboBox主头分辨率.Text = "5348*4120" And Config.是否纠偏 = False) Then
                        toGray8Bit(mainBuf, 图片宽度, 图片高度) '图片灰度处理,很耗时',图片宽度,图片高度都是Integer
                        bitmap8 = New Bitmap(图片宽度, 图片高度, 图片宽度, Imaging.PixelFormat.Format8bppIndexed, getptr(mainBuf))
                        '需要坐标转换加速函数:In Bitmap.Format8bppIndexed, the stride must be greater than or equal to the width (in pixels)，所以属性添加
                    Else
                        Dim index As Integer = ComboBox主头分辨率.Text.LastIndexOf("*")
                        Dim st1, st2 As String
                        st1 = Val(ComboBox主头分辨率.Text.Substring(0, index))
                        st2 = Val(ComboBox主头分辨率.Text.Substring(index + 1, ComboBox主头分辨率.Text.Length - index - 1))

                        If RoateCount = 0 Or RoateCount = 2 Then
                            toGray8Bit(insertBuf, CInt(st1), CInt(st2)) '图片灰度处理,很耗时',图片宽度,图片高度都是Integer
                            bitmap8 = New Bitmap(CInt(st1), CInt(st2), CInt(st1), Imaging.PixelFormat.Format8bppIndexed, getptr(insertBuf))
                            '需要坐标转换加速函数:In Bitmap.Format8bppIndexed, the stride must be greater than or equal to the width (in pixels)，所以属性添加
                        End If
                        If RoateCount = 1 Or RoateCount = 3 Then
                            toGray8Bit(insertBuf, CInt(st2), CInt(st1)) '图片灰度处理,很耗时',图片宽度,图片高度都是Integer
                            bitmap8 = New Bitmap(CInt(st2), CInt(st1), CInt(st2), Imaging.PixelFormat.Format8bppIndexed, getptr(insertBuf))
                            '需要坐标转换加速函数:In Bitmap.Format8bppIndexed, the stride must be greater than or equal to the width (in pixels)，所以属性添加
                        End If
                    End If
                ElseIf myMainCam.maxWidth = 4608 Or myMainCam.maxWidth = 4656 Then
                    If Not (ComboBox主头分辨率.Text = "5152*3888" And Config.是否纠偏 = False OrElse ComboBox主头分辨率.Text = "5280*3988" And Config.是否纠偏 = False) Then
                        toGray8Bit(mainBuf, 图片宽度, 图片高度) '图片灰度处理,很耗时',图片宽度,图片高度都是Integer
                        bitmap8 = New Bitmap(图片宽度, 图片高度, 图片宽度, Imaging.PixelFormat.Format8bppIndexed, getptr(mainBuf))
                        '需要坐标转换加速函数:In Bitmap.Format8bppIndexed, the stride must be greater than or equal to the width (in pixels)，所以属性添加
                    Else
                        Dim index As Integer = ComboBox主头分辨率.Text.LastIndexOf("*")
                        Dim st1, st2 As String
                        st1 = Val(ComboBox主头分辨率.Text.Substring(0, index))
                        st2 = Val(ComboBox主头分辨率.Text.Substring(index + 1, ComboBox主头分辨率.Text.Length - index - 1))

                        If RoateCount = 0 Or RoateCount = 2 Then
                            toGray8Bit(insertBuf, CInt(st1), CInt(st2)) '图片灰度处理,很耗时',图片宽度,图片高度都是Integer
                            bitmap8 = New Bitmap(CInt(st1), CInt(st2), CInt(st1), Imaging.PixelFormat.Format8bppIndexed, getptr(insertBuf))
                            '需要坐标转换加速函数:In Bitmap.Format8bppIndexed, the stride must be greater than or equal to the width (in pixels)，所以属性添加
                        End If
                        If RoateCount = 1 Or RoateCount = 3 Then
                            toGray8Bit(insertBuf, CInt(st2), CInt(st1)) '图片灰度处理,很耗时',图片宽度,图片高度都是Integer
                            bitmap8 = New Bitmap(CInt(st2), CInt(st1), CInt(st2), Imaging.PixelFormat.Format8bppIndexed, getptr(insertBuf))
                            '需要坐标转换加速函数:In Bitmap.Format8bppIndexed, the stride must be greater than or equal to the width (in pixels)，所以属性添加
                        End If
                    End If
                ElseIf myMainCam.maxWidth = 3840 Then
                    If Not ((ComboBox主头分辨率.Text = "4896*3672" And Config.是否纠偏 = False) OrElse ComboBox主头分辨率.Text = "4480*3360" And Config.是否纠偏 = False OrElse ComboBox主头分辨率.Text = "4000*3000" And Config.是否纠偏 = False OrElse ComboBox主头分辨率.Text = "4608*3456" And Config.是否纠偏 = False) Then
                        toGray8Bit(mainBuf, 图片宽度, 图片高度) '图片灰度处理,很耗时',图片宽度,图片高度都是Integer
                        bitmap8 = New Bitmap(图片宽度, 图片高度, 图片宽度, Imaging.PixelFormat.Format8bppIndexed, getptr(mainBuf))
                        '需要坐标转换加速函数:In Bitmap.Format8bppIndexed, the stride must be greater than or equal to the width (in pixels)，所以属性添加
                    Else
                        Dim index As Integer = ComboBox主头分辨率.Text.LastIndexOf("*")
                        Dim st1, st2 As String
                        st1 = Val(ComboBox主头分辨率.Text.Substring(0, index))
                        st2 = Val(ComboBox主头分辨率.Text.Substring(index + 1, ComboBox主头分辨率.Text.Length - index - 1))

                        If RoateCount = 0 Or RoateCount = 2 Then
                            toGray8Bit(insertBuf, CInt(st1), CInt(st2)) '图片灰度处理,很耗时',图片宽度,图片高度都是Integer
                            bitmap8 = New Bitmap(CInt(st1), CInt(st2), CInt(st1), Imaging.PixelFormat.Format8bppIndexed, getptr(insertBuf))
                            '需要坐标转换加速函数:In Bitmap.Format8bppIndexed, the stride must be greater than or equal to the width (in pixels)，所以属性添加
                        End If
                        If RoateCount = 1 Or RoateCount = 3 Then
                            toGray8Bit(insertBuf, CInt(st2), CInt(st1)) '图片灰度处理,很耗时',图片宽度,图片高度都是Integer
                            bitmap8 = New Bitmap(CInt(st2), CInt(st1), CInt(st2), Imaging.PixelFormat.Format8bppIndexed, getptr(insertBuf))
                            '需要坐标转换加速函数:In Bitmap.Format8bppIndexed, the stride must be greater than or equal to the width (in pixels)，所以属性添加
                        End If
                    End If
                ElseIf myMainCam.maxWidth = 1600 Then
                    ' For a 1600-wide camera, the grey path parses the size from the combo text.
                    ' The fixed 2000*1600 block further down is not used for this.
                    If Not ((ComboBox主头分辨率.Text = "2000*1600" And Config.是否纠偏 = False) OrElse ComboBox主头分辨率.Text = "2592*1944" And Config.是否纠偏 = False) Then
                        toGray8Bit(mainBuf, 图片宽度, 图片高度) '图片灰度处理,很耗时',图片宽度,图片高度都是Integer
                        bitmap8 = New Bitmap(图片宽度, 图片高度, 图片宽度, Imaging.PixelFormat.Format8bppIndexed, getptr(mainBuf))
                        '需要坐标转换加速函数:In Bitmap.Format8bppIndexed, the stride must be greater than or equal to the width (in pixels)，所以属性添加
                    Else
                        Dim index As Integer = ComboBox主头分辨率.Text.LastIndexOf("*")
                        Dim st1, st2 As String
                        st1 = Val(ComboBox主头分辨率.Text.Substring(0, index))
                        st2 = Val(ComboBox主头分辨率.Text.Substring(index + 1, ComboBox主头分辨率.Text.Length - index - 1))

                        If RoateCount = 0 Or RoateCount = 2 Then
                            toGray8Bit(insertBuf, CInt(st1), CInt(st2)) '图片灰度处理,很耗时',图片宽度,图片高度都是Integer
                            bitmap8 = New Bitmap(CInt(st1), CInt(st2), CInt(st1), Imaging.PixelFormat.Format8bppIndexed, getptr(insertBuf))
                            '需要坐标转换加速函数:In Bitmap.Format8bppIndexed, the stride must be greater than or equal to the width (in pixels)，所以属性添加
                        End If
                        If RoateCount = 1 Or RoateCount = 3 Then
                            toGray8Bit(insertBuf, CInt(st2), CInt(st1)) '图片灰度处理,很耗时',图片宽度,图片高度都是Integer
                            bitmap8 = New Bitmap(CInt(st2), CInt(st1), CInt(st2), Imaging.PixelFormat.Format8bppIndexed, getptr(insertBuf))
                            '需要坐标转换加速函数:In Bitmap.Format8bppIndexed, the stride must be greater than or equal to the width (in pixels)，所以属性添加
                        End If
                    End If
                ElseIf myMainCam.maxWidth <> 1600 Then
                    ' And binds tighter than Or, so this means maxWidth = 2592 together with any
                    ' one of the is500to flags. Or evaluates every term; it does not stop at the
                    ' first true one.
                    If is500to800 And myMainCam.maxWidth = 2592 Or is500to1000 And myMainCam.maxWidth = 2592 Or is500to1200 And myMainCam.maxWidth = 2592 Or is500to1300 And myMainCam.maxWidth = 2592 Or is500to1400 And myMainCam.maxWidth = 2592 Or is500to1600 And myMainCam.maxWidth = 2592 Or is500to2000 And myMainCam.maxWidth = 2592 Then
                        If Not ((ComboBox主头分辨率.Text = "3672*2856" And Config.是否纠偏 = False) OrElse ComboBox主头分辨率.Text = "3264*2448" And Config.是否纠偏 = False OrElse ComboBox主头分辨率.Text = "4000*3000" And Config.是否纠偏 = False OrElse ComboBox主头分辨率.Text = "4608*3456" And Config.是否纠偏 = False OrElse ComboBox主头分辨率.Text = "4208*3156" And Config.是否纠偏 = False OrElse ComboBox主头分辨率.Text = "4320*3240" And Config.是否纠偏 = False OrElse ComboBox主头分辨率.Text = "5248*3936" And Config.是否纠偏 = False) Then
                            toGray8Bit(mainBuf, 图片宽度, 图片高度) '图片灰度处理,很耗时',图片宽度,图片高度都是Integer
                            bitmap8 = New Bitmap(图片宽度, 图片高度, 图片宽度, Imaging.PixelFormat.Format8bppIndexed, getptr(mainBuf))
                            '需要坐标转换加速函数:In Bitmap.Format8bppIndexed, the stride must be greater than or equal to the width (in pixels)，所以属性添加
                        Else
                            Dim index As Integer = ComboBox主头分辨率.Text.LastIndexOf("*")
                            Dim st1, st2 As String
                            st1 = Val(ComboBox主头分辨率.Text.Substring(0, index))
                            st2 = Val(ComboBox主头分辨率.Text.Substring(index + 1, ComboBox主头分辨率.Text.Length - index - 1))

                            If RoateCount = 0 Or RoateCount = 2 Then
                                toGray8Bit(insertBuf, CInt(st1), CInt(st2)) '图片灰度处理,很耗时',图片宽度,图片高度都是Integer
                                bitmap8 = New Bitmap(CInt(st1), CInt(st2), CInt(st1), Imaging.PixelFormat.Format8bppIndexed, getptr(insertBuf))
                                '需要坐标转换加速函数:In Bitmap.Format8bppIndexed, the stride must be greater than or equal to the width (in pixels)，所以属性添加
                            End If
                            If RoateCount = 1 Or RoateCount = 3 Then
                                toGray8Bit(insertBuf, CInt(st2), CInt(st1)) '图片灰度处理,很耗时',图片宽度,图片高度都是Integer
                                bitmap8 = New Bitmap(CInt(st2), CInt(st1), CInt(st2), Imaging.PixelFormat.Format8bppIndexed, getptr(insertBuf))
                                '需要坐标转换加速函数:In Bitmap.Format8bppIndexed, the stride must be greater than or equal to the width (in pixels)，所以属性添加
                            End If
                        End If
                    Else
                        toGray8Bit(mainBuf, 图片宽度, 图片高度) '图片灰度处理,很耗时',图片宽度,图片高度都是Integer
                        bitmap8 = New Bitmap(图片宽度, 图片高度, 图片宽度, Imaging.PixelFormat.Format8bppIndexed, getptr(mainBuf))
                        '需要坐标转换加速函数:In Bitmap.Format8bppIndexed, the stride must be greater than or equal to the width (in pixels)，所以属性添加
                    End If
                Else
                    If ComboBox主头分辨率.SelectedIndex <> 0 Or Config.是否纠偏 = True Then
                        toGray8Bit(mainBuf, 图片宽度, 图片高度) '图片灰度处理,很耗时',图片宽度,图片高度都是Integer
                        bitmap8 = New Bitmap(图片宽度, 图片高度, 图片宽度, Imaging.PixelFormat.Format8bppIndexed, getptr(mainBuf))
                        '需要坐标转换加速函数:In Bitmap.Format8bppIndexed, the stride must be greater than or equal to the width (in pixels)，所以属性添加
                    Else

                        If RoateCount = 0 Or RoateCount = 2 Then
                            ' Here the size comes from fixed numbers, not from the combo text:
                            ' 2000*1600, or 1600*2000 after an odd RoateCount. insertBuf must hold
                            ' at least 2000 × 1600 = 3,200,000 grey bytes.
                            toGray8Bit(insertBuf, 2000, 1600) '图片灰度处理,很耗时',图片宽度,图片高度都是Integer
                            bitmap8 = New Bitmap(2000, 1600, 2000, Imaging.PixelFormat.Format8bppIndexed, getptr(insertBuf))
                            '需要坐标转换加速函数:In Bitmap.Format8bppIndexed, the stride must be greater than or equal to the width (in pixels)，所以属性添加
                        End If
                        If RoateCount = 1 Or RoateCount = 3 Then
                            toGray8Bit(insertBuf, 1600, 2000) '图片灰度处理,很耗时',图片宽度,图片高度都是Integer
                            bitmap8 = New Bitmap(1600, 2000, 1600, Imaging.PixelFormat.Format8bppIndexed, getptr(insertBuf))
                            '需要坐标转换加速函数:In Bitmap.Format8bppIndexed, the stride must be greater than or equal to the width (in pixels)，所以属性添加
                        End If
                    End If

                End If

                ' The buffer bytes are palette indices, so the palette from GetPalette decides
                ' which shade each value shows. Every path above must have assigned bitmap8 before
                ' this line, or setting Palette fails on Nothing.
                bitmap8.Palette = GetPalette()

                ' CAM1_img is the image handed on to followUpPro, 纠偏拍照 or the merge steps below.
                CAM1_img = bitmap8.Clone
                bitmap8.Dispose()

                ' The grey path does not use GetBmp after this point, so it is released here.
                If GetBmp IsNot Nothing Then
                    GetBmp.Dispose()
                End If
            ElseIf Config.颜色格式Index = 2 Then '一起转
                Dim bitmapb As System.Drawing.Bitmap = Nothing
                If isCatchImg Then
                    If Config.是否纠偏 = True Then
                        toGray8Bit(mainBuf, 图片宽度, 图片高度) '图片灰度处理,很耗时',图片宽度,图片高度都是Integer
                        ' The order matters. otsu must see the grey bytes written by toGray8Bit,
                        ' and toBlackWhite8Bit then overwrites the same buffer using th. The
                        ' region 0,0 to width,height makes the threshold come from the whole
                        ' frame.
                        Dim th As Integer = otsu(mainBuf, 图片宽度, 图片高度, 0, 0, 图片宽度, 图片高度)
                        toBlackWhite8Bit(mainBuf, 图片宽度, 图片高度, th)

                        bitmapb = New Bitmap(图片宽度, 图片高度, 图片宽度, Imaging.PixelFormat.Format8bppIndexed, getptr(mainBuf))
                        '需要坐标转换加速函数:In Bitmap.Format8bppIndexed, the stride must be greater than or equal to the width (in pixels)，所以属性添加
                    Else
                        Dim index As Integer = ComboBox主头分辨率.Text.LastIndexOf("*")
                        Dim st1 As String = ComboBox主头分辨率.Text.Substring(0, index)
                        Dim st2 As String = ComboBox主头分辨率.Text.Substring(index + 1, ComboBox主头分辨率.Text.Length - index - 1)
                        If RoateCount = 0 Or RoateCount = 2 Then
                            toGray8Bit(insertBuf, CInt(st1), CInt(st2)) '图片灰度处理,很耗时',图片宽度,图片高度都是Integer
                            ' After an odd RoateCount the swapped sides are passed to all three
                            ' calls and to the bitmap alike. Mixing the orders between them would
                            ' read rows with the wrong length.
                            Dim th As Integer = otsu(insertBuf, CInt(st1), CInt(st2), 0, 0, CInt(st1), CInt(st2))
                            toBlackWhite8Bit(insertBuf, CInt(st1), CInt(st2), th)

                            bitmapb = New Bitmap(CInt(st1), CInt(st2), CInt(st1), Imaging.PixelFormat.Format8bppIndexed, getptr(insertBuf))
                            '需要坐标转换加速函数:In Bitmap.Format8bppIndexed, the stride must be greater than or equal to the width (in pixels)，所以属性添加
                        End If
                        If RoateCount = 1 Or RoateCount = 3 Then
                            toGray8Bit(insertBuf, CInt(st2), CInt(st1)) '图片灰度处理,很耗时',图片宽度,图片高度都是Integer
                            Dim th As Integer = otsu(insertBuf, CInt(st2), CInt(st1), 0, 0, CInt(st2), CInt(st1))
                            toBlackWhite8Bit(insertBuf, CInt(st2), CInt(st1), th)

                            bitmapb = New Bitmap(CInt(st2), CInt(st1), CInt(st2), Imaging.PixelFormat.Format8bppIndexed, getptr(insertBuf))
                            '需要坐标转换加速函数:In Bitmap.Format8bppIndexed, the stride must be greater than or equal to the width (in pixels)，所以属性添加
                        End If
                    End If
                ElseIf myMainCam.maxWidth = 3264 Then
                    Dim res12or13 As String = width12or13 & "*" & heigh12or13
                    Dim res1800 As String = res1800W & "*" & res1800H
                    Dim res2400 As String = res2400W & "*" & res2400H
                    Dim res3856 As String = 4640 & "*" & 3452
                    Dim res4200 As String = 5800 & "*" & 4320
                    Dim res4250 As String = 5888 & "*" & 4416
                    Dim res4500 As String = 6328 & "*" & 4748
                    ' This set matches the grey path's list for the same camera. A resolution
                    ' added to one colour mode's list but not the others would read a different
                    ' buffer depending on 颜色格式Index.
                    If Not (ComboBox主头分辨率.Text = "3672*2856" And Config.是否纠偏 = False OrElse ComboBox主头分辨率.Text = res12or13 And Config.是否纠偏 = False OrElse ComboBox主头分辨率.Text = res3856 And Config.是否纠偏 = False OrElse ComboBox主头分辨率.Text = res1800 And Config.是否纠偏 = False OrElse ComboBox主头分辨率.Text = res2400 And Config.是否纠偏 = False OrElse ComboBox主头分辨率.Text = res4200 And Config.是否纠偏 = False OrElse ComboBox主头分辨率.Text = res4250 And Config.是否纠偏 = False OrElse ComboBox主头分辨率.Text = res4500 And Config.是否纠偏 = False OrElse
                        ComboBox主头分辨率.Text = "4480*3360" And Config.是否纠偏 = False OrElse ComboBox主头分辨率.Text = "4760*3580" And Config.是否纠偏 = False OrElse ComboBox主头分辨率.Text = "5152*3888" And Config.是否纠偏 = False OrElse ComboBox主头分辨率.Text = "5348*4120" And Config.是否纠偏 = False) Then
                        toGray8Bit(mainBuf, 图片宽度, 图片高度) '图片灰度处理,很耗时',图片宽度,图片高度都是Integer
                        Dim th As Integer = otsu(mainBuf, 图片宽度, 图片高度, 0, 0, 图片宽度, 图片高度)
                        toBlackWhite8Bit(mainBuf, 图片宽度, 图片高度, th)

                        bitmapb = New Bitmap(图片宽度, 图片高度, 图片宽度, Imaging.PixelFormat.Format8bppIndexed, getptr(mainBuf))
                        '需要坐标转换加速函数:In Bitmap.Format8bppIndexed, the stride must be greater than or equal to the width (in pixels)，所以属性添加
                    Else
                        Dim index As Integer = ComboBox主头分辨率.Text.LastIndexOf("*")
                        Dim st1, st2 As String
                        st1 = Val(ComboBox主头分辨率.Text.Substring(0, index))
                        st2 = Val(ComboBox主头分辨率.Text.Substring(index + 1, ComboBox主头分辨率.Text.Length - index - 1))

                        If RoateCount = 0 Or RoateCount = 2 Then
                            toGray8Bit(insertBuf, CInt(st1), CInt(st2)) '图片灰度处理,很耗时',图片宽度,图片高度都是Integer
                            Dim th As Integer = otsu(insertBuf, CInt(st1), CInt(st2), 0, 0, CInt(st1), CInt(st2))
                            toBlackWhite8Bit(insertBuf, CInt(st1), CInt(st2), th)

                            bitmapb = New Bitmap(CInt(st1), CInt(st2), CInt(st1), Imaging.PixelFormat.Format8bppIndexed, getptr(insertBuf))
                            '需要坐标转换加速函数:In Bitmap.Format8bppIndexed, the stride must be greater than or equal to the width (in pixels)，所以属性添加
                        End If
                        If RoateCount = 1 Or RoateCount = 3 Then
                            toGray8Bit(insertBuf, CInt(st2), CInt(st1)) '图片灰度处理,很耗时',图片宽度,图片高度都是Integer
                            Dim th As Integer = otsu(insertBuf, CInt(st2), CInt(st1), 0, 0, CInt(st2), CInt(st1))
                            toBlackWhite8Bit(insertBuf, CInt(st2), CInt(st1), th)

                            bitmapb = New Bitmap(CInt(st2), CInt(st1), CInt(st2), Imaging.PixelFormat.Format8bppIndexed, getptr(insertBuf))
                            '需要坐标转换加速函数:In Bitmap.Format8bppIndexed, the stride must be greater than or equal to the width (in pixels)，所以属性添加
                        End If
                    End If
                ElseIf myMainCam.maxWidth = 4208 Or myMainCam.maxWidth = 4160 Then
                    If Not ((ComboBox主头分辨率.Text = "4896*3672" And Config.是否纠偏 = False) OrElse ComboBox主头分辨率.Text = "4640*3452" And Config.是否纠偏 = False OrElse ComboBox主头分辨率.Text = "5152*3888" And Config.是否纠偏 = False OrElse ComboBox主头分辨率.Text = "5348*4120" And Config.是否纠偏 = False) Then
                        toGray8Bit(mainBuf, 图片宽度, 图片高度) '图片灰度处理,很耗时',图片宽度,图片高度都是Integer
                        Dim th As Integer = otsu(mainBuf, 图片宽度, 图片高度, 0, 0, 图片宽度, 图片高度)
                        toBlackWhite8Bit(mainBuf, 图片宽度, 图片高度, th)

                        bitmapb = New Bitmap(图片宽度, 图片高度, 图片宽度, Imaging.PixelFormat.Format8bppIndexed, getptr(mainBuf))
                        '需要坐标转换加速函数:In Bitmap.Format8bppIndexed, the stride must be greater than or equal to the width (in pixels)，所以属性添加
                    Else
                        Dim index As Integer = ComboBox主头分辨率.Text.LastIndexOf("*")
                        Dim st1, st2 As String
                        st1 = Val(ComboBox主头分辨率.Text.Substring(0, index))
                        st2 = Val(ComboBox主头分辨率.Text.Substring(index + 1, ComboBox主头分辨率.Text.Length - index - 1))

                        If RoateCount = 0 Or RoateCount = 2 Then
                            toGray8Bit(insertBuf, CInt(st1), CInt(st2)) '图片灰度处理,很耗时',图片宽度,图片高度都是Integer
                            Dim th As Integer = otsu(insertBuf, CInt(st1), CInt(st2), 0, 0, CInt(st1), CInt(st2))
                            toBlackWhite8Bit(insertBuf, CInt(st1), CInt(st2), th)

                            bitmapb = New Bitmap(CInt(st1), CInt(st2), CInt(st1), Imaging.PixelFormat.Format8bppIndexed, getptr(insertBuf))
                            '需要坐标转换加速函数:In Bitmap.Format8bppIndexed, the stride must be greater than or equal to the width (in pixels)，所以属性添加
                        End If
                        If RoateCount = 1 Or RoateCount = 3 Then
                            toGray8Bit(insertBuf, CInt(st2), CInt(st1)) '图片灰度处理,很耗时',图片宽度,图片高度都是Integer
                            Dim th As Integer = otsu(insertBuf, CInt(st2), CInt(st1), 0, 0, CInt(st2), CInt(st1))
                            toBlackWhite8Bit(insertBuf, CInt(st2), CInt(st1), th)

                            bitmapb = New Bitmap(CInt(st2), CInt(st1), CInt(st2), Imaging.PixelFormat.Format8bppIndexed, getptr(insertBuf))
                            '需要坐标转换加速函数:In Bitmap.Format8bppIndexed, the stride must be greater than or equal to the width (in pixels)，所以属性添加
                        End If
                    End If
                ElseIf myMainCam.maxWidth = 4608 Or myMainCam.maxWidth = 4656 Then
                    If Not (ComboBox主头分辨率.Text = "5280*3988" And Config.是否纠偏 = False OrElse ComboBox主头分辨率.Text = "5152*3888" And Config.是否纠偏 = False) Then
                        toGray8Bit(mainBuf, 图片宽度, 图片高度) '图片灰度处理,很耗时',图片宽度,图片高度都是Integer
                        Dim th As Integer = otsu(mainBuf, 图片宽度, 图片高度, 0, 0, 图片宽度, 图片高度)
                        toBlackWhite8Bit(mainBuf, 图片宽度, 图片高度, th)

                        bitmapb = New Bitmap(图片宽度, 图片高度, 图片宽度, Imaging.PixelFormat.Format8bppIndexed, getptr(mainBuf))
                        '需要坐标转换加速函数:In Bitmap.Format8bppIndexed, the stride must be greater than or equal to the width (in pixels)，所以属性添加
                    Else
                        Dim index As Integer = ComboBox主头分辨率.Text.LastIndexOf("*")
                        Dim st1, st2 As String
                        st1 = Val(ComboBox主头分辨率.Text.Substring(0, index))
                        st2 = Val(ComboBox主头分辨率.Text.Substring(index + 1, ComboBox主头分辨率.Text.Length - index - 1))

                        If RoateCount = 0 Or RoateCount = 2 Then
                            toGray8Bit(insertBuf, CInt(st1), CInt(st2)) '图片灰度处理,很耗时',图片宽度,图片高度都是Integer
                            Dim th As Integer = otsu(insertBuf, CInt(st1), CInt(st2), 0, 0, CInt(st1), CInt(st2))
                            toBlackWhite8Bit(insertBuf, CInt(st1), CInt(st2), th)

                            bitmapb = New Bitmap(CInt(st1), CInt(st2), CInt(st1), Imaging.PixelFormat.Format8bppIndexed, getptr(insertBuf))
                            '需要坐标转换加速函数:In Bitmap.Format8bppIndexed, the stride must be greater than or equal to the width (in pixels)，所以属性添加
                        End If
                        If RoateCount = 1 Or RoateCount = 3 Then
                            toGray8Bit(insertBuf, CInt(st2), CInt(st1)) '图片灰度处理,很耗时',图片宽度,图片高度都是Integer
                            Dim th As Integer = otsu(insertBuf, CInt(st2), CInt(st1), 0, 0, CInt(st2), CInt(st1))
                            toBlackWhite8Bit(insertBuf, CInt(st2), CInt(st1), th)

                            bitmapb = New Bitmap(CInt(st2), CInt(st1), CInt(st2), Imaging.PixelFormat.Format8bppIndexed, getptr(insertBuf))
                            '需要坐标转换加速函数:In Bitmap.Format8bppIndexed, the stride must be greater than or equal to the width (in pixels)，所以属性添加
                        End If
                    End If
                ElseIf myMainCam.maxWidth = 3840 Then
                    If Not ((ComboBox主头分辨率.Text = "4896*3672" And Config.是否纠偏 = False) OrElse ComboBox主头分辨率.Text = "4480*3360" And Config.是否纠偏 = False OrElse ComboBox主头分辨率.Text = "4000*3000" And Config.是否纠偏 = False OrElse ComboBox主头分辨率.Text = "4608*3456" And Config.是否纠偏 = False) Then
                        toGray8Bit(mainBuf, 图片宽度, 图片高度) '图片灰度处理,很耗时',图片宽度,图片高度都是Integer
                        Dim th As Integer = otsu(mainBuf, 图片宽度, 图片高度, 0, 0, 图片宽度, 图片高度)
                        toBlackWhite8Bit(mainBuf, 图片宽度, 图片高度, th)

                        bitmapb = New Bitmap(图片宽度, 图片高度, 图片宽度, Imaging.PixelFormat.Format8bppIndexed, getptr(mainBuf))
                        '需要坐标转换加速函数:In Bitmap.Format8bppIndexed, the stride must be greater than or equal to the width (in pixels)，所以属性添加
                    Else
                        Dim index As Integer = ComboBox主头分辨率.Text.LastIndexOf("*")
                        Dim st1, st2 As String
                        st1 = Val(ComboBox主头分辨率.Text.Substring(0, index))
                        st2 = Val(ComboBox主头分辨率.Text.Substring(index + 1, ComboBox主头分辨率.Text.Length - index - 1))

                        If RoateCount = 0 Or RoateCount = 2 Then
                            toGray8Bit(insertBuf, CInt(st1), CInt(st2)) '图片灰度处理,很耗时',图片宽度,图片高度都是Integer
                            Dim th As Integer = otsu(insertBuf, CInt(st1), CInt(st2), 0, 0, CInt(st1), CInt(st2))
                            toBlackWhite8Bit(insertBuf, CInt(st1), CInt(st2), th)

                            bitmapb = New Bitmap(CInt(st1), CInt(st2), CInt(st1), Imaging.PixelFormat.Format8bppIndexed, getptr(insertBuf))
                            '需要坐标转换加速函数:In Bitmap.Format8bppIndexed, the stride must be greater than or equal to the width (in pixels)，所以属性添加
                        End If
                        If RoateCount = 1 Or RoateCount = 3 Then
                            toGray8Bit(insertBuf, CInt(st2), CInt(st1)) '图片灰度处理,很耗时',图片宽度,图片高度都是Integer
                            Dim th As Integer = otsu(insertBuf, CInt(st2), CInt(st1), 0, 0, CInt(st2), CInt(st1))
                            toBlackWhite8Bit(insertBuf, CInt(st2), CInt(st1), th)

                            bitmapb = New Bitmap(CInt(st2), CInt(st1), CInt(st2), Imaging.PixelFormat.Format8bppIndexed, getptr(insertBuf))
                            '需要坐标转换加速函数:In Bitmap.Format8bppIndexed, the stride must be greater than or equal to the width (in pixels)，所以属性添加
                        End If
                    End If
                ElseIf myMainCam.maxWidth = 1600 Then
                    If Not (ComboBox主头分辨率.Text = "2000*1600" And Config.是否纠偏 = False OrElse ComboBox主头分辨率.Text = "2592*1944" And Config.是否纠偏 = False) Then
                        toGray8Bit(mainBuf, 图片宽度, 图片高度) '图片灰度处理,很耗时',图片宽度,图片高度都是Integer
                        Dim th As Integer = otsu(mainBuf, 图片宽度, 图片高度, 0, 0, 图片宽度, 图片高度)
                        toBlackWhite8Bit(mainBuf, 图片宽度, 图片高度, th)

                        bitmapb = New Bitmap(图片宽度, 图片高度, 图片宽度, Imaging.PixelFormat.Format8bppIndexed, getptr(mainBuf))
                        '需要坐标转换加速函数:In Bitmap.Format8bppIndexed, the stride must be greater than or equal to the width (in pixels)，所以属性添加
                    Else
                        Dim index As Integer = ComboBox主头分辨率.Text.LastIndexOf("*")
                        Dim st1, st2 As String
                        st1 = Val(ComboBox主头分辨率.Text.Substring(0, index))
                        st2 = Val(ComboBox主头分辨率.Text.Substring(index + 1, ComboBox主头分辨率.Text.Length - index - 1))

                        If RoateCount = 0 Or RoateCount = 2 Then
                            toGray8Bit(insertBuf, CInt(st1), CInt(st2)) '图片灰度处理,很耗时',图片宽度,图片高度都是Integer
                            Dim th As Integer = otsu(insertBuf, CInt(st1), CInt(st2), 0, 0, CInt(st1), CInt(st2))
                            toBlackWhite8Bit(insertBuf, CInt(st1), CInt(st2), th)

                            bitmapb = New Bitmap(CInt(st1), CInt(st2), CInt(st1), Imaging.PixelFormat.Format8bppIndexed, getptr(insertBuf))
                            '需要坐标转换加速函数:In Bitmap.Format8bppIndexed, the stride must be greater than or equal to the width (in pixels)，所以属性添加
                        End If
                        If RoateCount = 1 Or RoateCount = 3 Then
                            toGray8Bit(insertBuf, CInt(st2), CInt(st1)) '图片灰度处理,很耗时',图片宽度,图片高度都是Integer
                            Dim th As Integer = otsu(insertBuf, CInt(st2), CInt(st1), 0, 0, CInt(st2), CInt(st1))
                            toBlackWhite8Bit(insertBuf, CInt(st2), CInt(st1), th)

                            bitmapb = New Bitmap(CInt(st2), CInt(st1), CInt(st2), Imaging.PixelFormat.Format8bppIndexed, getptr(insertBuf))
                            '需要坐标转换加速函数:In Bitmap.Format8bppIndexed, the stride must be greater than or equal to the width (in pixels)，所以属性添加
                        End If
                    End If
                ElseIf myMainCam.maxWidth <> 1600 Then
                    If is500to800 And myMainCam.maxWidth = 2592 Or is500to1000 And myMainCam.maxWidth = 2592 Or is500to1200 And myMainCam.maxWidth = 2592 Or is500to1300 And myMainCam.maxWidth = 2592 Or is500to1400 And myMainCam.maxWidth = 2592 Or is500to1600 And myMainCam.maxWidth = 2592 Or is500to2000 And myMainCam.maxWidth = 2592 Then
                        If Not ((ComboBox主头分辨率.Text = "3672*2856" And Config.是否纠偏 = False) OrElse ComboBox主头分辨率.Text = "3264*2448" And Config.是否纠偏 = False OrElse ComboBox主头分辨率.Text = "4000*3000" And Config.是否纠偏 = False OrElse ComboBox主头分辨率.Text = "4608*3456" And Config.是否纠偏 = False OrElse ComboBox主头分辨率.Text = "4208*3156" And Config.是否纠偏 = False OrElse ComboBox主头分辨率.Text = "4320*3240" And Config.是否纠偏 = False OrElse ComboBox主头分辨率.Text = "5248*3936" And Config.是否纠偏 = False) Then
                            toGray8Bit(mainBuf, 图片宽度, 图片高度) '图片灰度处理,很耗时',图片宽度,图片高度都是Integer
                            Dim th As Integer = otsu(mainBuf, 图片宽度, 图片高度, 0, 0, 图片宽度, 图片高度)
                            toBlackWhite8Bit(mainBuf, 图片宽度, 图片高度, th)

                            bitmapb = New Bitmap(图片宽度, 图片高度, 图片宽度, Imaging.PixelFormat.Format8bppIndexed, getptr(mainBuf))
                            '需要坐标转换加速函数:In Bitmap.Format8bppIndexed, the stride must be greater than or equal to the width (in pixels)，所以属性添加
                        Else
                            Dim index As Integer = ComboBox主头分辨率.Text.LastIndexOf("*")
                            Dim st1, st2 As String
                            st1 = Val(ComboBox主头分辨率.Text.Substring(0, index))
                            st2 = Val(ComboBox主头分辨率.Text.Substring(index + 1, ComboBox主头分辨率.Text.Length - index - 1))

                            If RoateCount = 0 Or RoateCount = 2 Then
                                toGray8Bit(insertBuf, CInt(st1), CInt(st2)) '图片灰度处理,很耗时',图片宽度,图片高度都是Integer
                                Dim th As Integer = otsu(insertBuf, CInt(st1), CInt(st2), 0, 0, CInt(st1), CInt(st2))
                                toBlackWhite8Bit(insertBuf, CInt(st1), CInt(st2), th)

                                bitmapb = New Bitmap(CInt(st1), CInt(st2), CInt(st1), Imaging.PixelFormat.Format8bppIndexed, getptr(insertBuf))
                                '需要坐标转换加速函数:In Bitmap.Format8bppIndexed, the stride must be greater than or equal to the width (in pixels)，所以属性添加
                            End If
                            If RoateCount = 1 Or RoateCount = 3 Then
                                toGray8Bit(insertBuf, CInt(st2), CInt(st1)) '图片灰度处理,很耗时',图片宽度,图片高度都是Integer
                                Dim th As Integer = otsu(insertBuf, CInt(st2), CInt(st1), 0, 0, CInt(st2), CInt(st1))
                                toBlackWhite8Bit(insertBuf, CInt(st2), CInt(st1), th)

                                bitmapb = New Bitmap(CInt(st2), CInt(st1), CInt(st2), Imaging.PixelFormat.Format8bppIndexed, getptr(insertBuf))
                                '需要坐标转换加速函数:In Bitmap.Format8bppIndexed, the stride must be greater than or equal to the width (in pixels)，所以属性添加
                            End If
                        End If
                    Else
                        toGray8Bit(mainBuf, 图片宽度, 图片高度) '图片灰度处理,很耗时',图片宽度,图片高度都是Integer
                        Dim th As Integer = otsu(mainBuf, 图片宽度, 图片高度, 0, 0, 图片宽度, 图片高度)
                        toBlackWhite8Bit(mainBuf, 图片宽度, 图片高度, th)

                        bitmapb = New Bitmap(图片宽度, 图片高度, 图片宽度, Imaging.PixelFormat.Format8bppIndexed, getptr(mainBuf))
                        '需要坐标转换加速函数:In Bitmap.Format8bppIndexed, the stride must be greater than or equal to the width (in pixels)，所以属性添加
                    End If
                Else
                    If ComboBox主头分辨率.SelectedIndex <> 0 Or Config.是否纠偏 = True Then
                        toGray8Bit(mainBuf, 图片宽度, 图片高度) '图片灰度处理,很耗时',图片宽度,图片高度都是Integer
                        Dim th As Integer = otsu(mainBuf, 图片宽度, 图片高度, 0, 0, 图片宽度, 图片高度)
                        toBlackWhite8Bit(mainBuf, 图片宽度, 图片高度, th)

                        bitmapb = New Bitmap(图片宽度, 图片高度, 图片宽度, Imaging.PixelFormat.Format8bppIndexed, getptr(mainBuf))
                        '需要坐标转换加速函数:In Bitmap.Format8bppIndexed, the stride must be greater than or equal to the width (in pixels)，所以属性添加
                    Else
                        If RoateCount = 0 Or RoateCount = 2 Then
                            toGray8Bit(insertBuf, 2000, 1600) '图片灰度处理,很耗时',图片宽度,图片高度都是Integer
                            Dim th As Integer = otsu(insertBuf, 2000, 1600, 0, 0, 2000, 1600)
                            toBlackWhite8Bit(insertBuf, 2000, 1600, th)
                            bitmapb = New Bitmap(2000, 1600, 2000, Imaging.PixelFormat.Format8bppIndexed, getptr(insertBuf))
                            '需要坐标转换加速函数:In Bitmap.Format8bppIndexed, the stride must be greater than or equal to the width (in pixels)，所以属性添加
                        End If
                        If RoateCount = 1 Or RoateCount = 3 Then
                            toGray8Bit(insertBuf, 1600, 2000) '图片灰度处理,很耗时',图片宽度,图片高度都是Integer
                            Dim th As Integer = otsu(insertBuf, 1600, 2000, 0, 0, 1600, 2000)
                            toBlackWhite8Bit(insertBuf, 1600, 2000, th)
                            bitmapb = New Bitmap(1600, 2000, 1600, Imaging.PixelFormat.Format8bppIndexed, getptr(insertBuf))
                            '需要坐标转换加速函数:In Bitmap.Format8bppIndexed, the stride must be greater than or equal to the width (in pixels)，所以属性添加
                        End If
                    End If

                End If

                ' The black-and-white bytes are palette indices as well, so the same GetPalette
                ' palette is applied as in the grey path.
                bitmapb.Palette = GetPalette()
                If bitmapb IsNot Nothing Then
                    CAM1_img = bitmapb.Clone
                    bitmapb.Dispose()
                End If
                If GetBmp IsNot Nothing Then
                    GetBmp.Dispose()
                End If
            Else
                ' Without background removal, GetBmp itself becomes CAM1_img, so both names refer
                ' to the same object. That is why GetBmp is not disposed on this path.
                If Config.isDelBackCol = False Then
                    CAM1_img = GetBmp
                Else
                    ' As in the grey and black-and-white paths, deskewing reads mainBuf. With
                    ' isCatchImg set and no deskewing, insertBuf is read at the combo-box size.
                    ' 帧位图 copies the whitened buffer into a bitmap of its own: libgdiplus
                    ' draws and JPEG-encodes a 24bpp bitmap made over outside memory wrongly.
                    If isCatchImg And Config.是否纠偏 = False Then
                        Dim index As Integer = ComboBox主头分辨率.Text.LastIndexOf("*")
                        Dim st1 As String = ComboBox主头分辨率.Text.Substring(0, index)
                        Dim st2 As String = ComboBox主头分辨率.Text.Substring(index + 1, ComboBox主头分辨率.Text.Length - index - 1)
                        If RoateCount = 0 Or RoateCount = 2 Then
                            DelBackColor2(insertBuf, CInt(st1), CInt(st2))
                            ' 24bpp rows take three bytes per pixel, so the stride is width × 3.
                            CAM1_img = 帧位图(insertBuf, CInt(st1), CInt(st2))
                        End If
                        If RoateCount = 1 Or RoateCount = 3 Then
                            DelBackColor2(insertBuf, CInt(st2), CInt(st1))
                            CAM1_img = 帧位图(insertBuf, CInt(st2), CInt(st1))
                        End If
                    ElseIf myMainCam.maxWidth = 3264 Then
                        Dim res12or13 As String = width12or13 & "*" & heigh12or13
                        Dim res1800 As String = res1800W & "*" & res1800H
                        Dim res2400 As String = res2400W & "*" & res2400H
                        Dim res3856 As String = 4640 & "*" & 3452
                        Dim res4200 As String = 5800 & "*" & 4320
                        Dim res4250 As String = 5888 & "*" & 4416
                        Dim res4500 As String = 6328 & "*" & 4748
                        If Not ((ComboBox主头分辨率.Text = "3672*2856" And Config.是否纠偏 = False) OrElse ComboBox主头分辨率.Text = res12or13 And Config.是否纠偏 = False OrElse ComboBox主头分辨率.Text = res3856 And Config.是否纠偏 = False OrElse ComboBox主头分辨率.Text = res1800 And Config.是否纠偏 = False OrElse ComboBox主头分辨率.Text = res2400 And Config.是否纠偏 = False OrElse ComboBox主头分辨率.Text = res4200 And Config.是否纠偏 = False OrElse ComboBox主头分辨率.Text = res4250 And Config.是否纠偏 = False OrElse ComboBox主头分辨率.Text = res4500 And Config.是否纠偏 = False OrElse
                            ComboBox主头分辨率.Text = "4480*3360" And Config.是否纠偏 = False OrElse ComboBox主头分辨率.Text = "4760*3580" And Config.是否纠偏 = False OrElse ComboBox主头分辨率.Text = "5152*3888" And Config.是否纠偏 = False OrElse ComboBox主头分辨率.Text = "5348*4120" And Config.是否纠偏 = False) Then
                            DelBackColor2(mainBuf, 图片宽度, 图片高度)
                            ' After DelBackColor2 the buffer holds three bytes per pixel. The
                            ' stride is therefore 图片宽度 × 3 bytes.
                            CAM1_img = 帧位图(mainBuf, 图片宽度, 图片高度)
                        Else
                            Dim index As Integer = ComboBox主头分辨率.Text.LastIndexOf("*")
                            Dim st1 As String = Val(ComboBox主头分辨率.Text.Substring(0, index))
                            Dim st2 As String = Val(ComboBox主头分辨率.Text.Substring(index + 1, ComboBox主头分辨率.Text.Length - index - 1))

                            If RoateCount = 0 Or RoateCount = 2 Then
                                DelBackColor2(insertBuf, CInt(st1), CInt(st2))
                                CAM1_img = 帧位图(insertBuf, CInt(st1), CInt(st2))
                            End If
                            If RoateCount = 1 Or RoateCount = 3 Then
                                DelBackColor2(insertBuf, CInt(st2), CInt(st1))
                                CAM1_img = 帧位图(insertBuf, CInt(st2), CInt(st1))
                            End If


                        End If
                    ElseIf myMainCam.maxWidth = 4208 Or myMainCam.maxWidth = 4160 Then
                        If Not ((ComboBox主头分辨率.Text = "4896*3672" And Config.是否纠偏 = False) OrElse ComboBox主头分辨率.Text = "4640*3452" And Config.是否纠偏 = False OrElse ComboBox主头分辨率.Text = "5152*3888" And Config.是否纠偏 = False OrElse ComboBox主头分辨率.Text = "5348*4120" And Config.是否纠偏 = False) Then
                            DelBackColor2(mainBuf, 图片宽度, 图片高度)
                            CAM1_img = 帧位图(mainBuf, 图片宽度, 图片高度)
                        Else
                            Dim index As Integer = ComboBox主头分辨率.Text.LastIndexOf("*")
                            Dim st1 As String = Val(ComboBox主头分辨率.Text.Substring(0, index))
                            Dim st2 As String = Val(ComboBox主头分辨率.Text.Substring(index + 1, ComboBox主头分辨率.Text.Length - index - 1))

                            If RoateCount = 0 Or RoateCount = 2 Then
                                DelBackColor2(insertBuf, CInt(st1), CInt(st2))
                                CAM1_img = 帧位图(insertBuf, CInt(st1), CInt(st2))
                            End If
                            If RoateCount = 1 Or RoateCount = 3 Then
                                DelBackColor2(insertBuf, CInt(st2), CInt(st1))
                                CAM1_img = 帧位图(insertBuf, CInt(st2), CInt(st1))
                            End If

                        End If
                    ElseIf myMainCam.maxWidth = 4608 Or myMainCam.maxWidth = 4656 Then
                        If Not (ComboBox主头分辨率.Text = "5280*3988" And Config.是否纠偏 = False OrElse ComboBox主头分辨率.Text = "5152*3888" And Config.是否纠偏 = False) Then
                            DelBackColor2(mainBuf, 图片宽度, 图片高度)
                            CAM1_img = 帧位图(mainBuf, 图片宽度, 图片高度)
                        Else
                            Dim index As Integer = ComboBox主头分辨率.Text.LastIndexOf("*")
                            Dim st1 As String = Val(ComboBox主头分辨率.Text.Substring(0, index))
                            Dim st2 As String = Val(ComboBox主头分辨率.Text.Substring(index + 1, ComboBox主头分辨率.Text.Length - index - 1))

                            If RoateCount = 0 Or RoateCount = 2 Then
                                DelBackColor2(insertBuf, CInt(st1), CInt(st2))
                                CAM1_img = 帧位图(insertBuf, CInt(st1), CInt(st2))
                            End If
                            If RoateCount = 1 Or RoateCount = 3 Then
                                DelBackColor2(insertBuf, CInt(st2), CInt(st1))
                                CAM1_img = 帧位图(insertBuf, CInt(st2), CInt(st1))
                            End If
                        End If
                    ElseIf myMainCam.maxWidth = 1600 Then
                        ' For a 1600-wide main camera, as in the grey and black-and-white paths,
                        ' only 2000*1600 and 2592*1944 with deskewing off read from insertBuf.
                        If Not ((ComboBox主头分辨率.Text = "2000*1600" And Config.是否纠偏 = False) OrElse ComboBox主头分辨率.Text = "2592*1944" And Config.是否纠偏 = False) Then
                            DelBackColor2(mainBuf, 图片宽度, 图片高度)
                            CAM1_img = 帧位图(mainBuf, 图片宽度, 图片高度)
                        Else
                            Dim index As Integer = ComboBox主头分辨率.Text.LastIndexOf("*")
                            Dim st1 As String = Val(ComboBox主头分辨率.Text.Substring(0, index))
                            Dim st2 As String = Val(ComboBox主头分辨率.Text.Substring(index + 1, ComboBox主头分辨率.Text.Length - index - 1))

                            If RoateCount = 0 Or RoateCount = 2 Then
                                DelBackColor2(insertBuf, CInt(st1), CInt(st2))
                                CAM1_img = 帧位图(insertBuf, CInt(st1), CInt(st2))
                            End If
                            If RoateCount = 1 Or RoateCount = 3 Then
                                DelBackColor2(insertBuf, CInt(st2), CInt(st1))
                                CAM1_img = 帧位图(insertBuf, CInt(st2), CInt(st1))
                            End If
                        End If
                    ElseIf myMainCam.maxWidth = 2592 Then
                        If Not (ComboBox主头分辨率.Text = "3264*2448" And Config.是否纠偏 = False OrElse ComboBox主头分辨率.Text = "3672*2856" And Config.是否纠偏 = False OrElse ComboBox主头分辨率.Text = "4000*3000" And Config.是否纠偏 = False) Then
                            DelBackColor2(mainBuf, 图片宽度, 图片高度)
                            CAM1_img = 帧位图(mainBuf, 图片宽度, 图片高度)
                        Else
                            Dim index As Integer = ComboBox主头分辨率.Text.LastIndexOf("*")
                            Dim st1 As String = Val(ComboBox主头分辨率.Text.Substring(0, index))
                            Dim st2 As String = Val(ComboBox主头分辨率.Text.Substring(index + 1, ComboBox主头分辨率.Text.Length - index - 1))

                            If RoateCount = 0 Or RoateCount = 2 Then
                                DelBackColor2(insertBuf, CInt(st1), CInt(st2))
                                CAM1_img = 帧位图(insertBuf, CInt(st1), CInt(st2))
                            End If
                            If RoateCount = 1 Or RoateCount = 3 Then
                                DelBackColor2(insertBuf, CInt(st2), CInt(st1))
                                CAM1_img = 帧位图(insertBuf, CInt(st2), CInt(st1))
                            End If
                        End If
                    ElseIf myMainCam.maxWidth = 3840 Then
                        If Not ((ComboBox主头分辨率.Text = "4896*3672" And Config.是否纠偏 = False) OrElse ComboBox主头分辨率.Text = "4480*3360" And Config.是否纠偏 = False OrElse ComboBox主头分辨率.Text = "4000*3000" And Config.是否纠偏 = False OrElse ComboBox主头分辨率.Text = "4608*3456" And Config.是否纠偏 = False) Then
                            DelBackColor2(mainBuf, 图片宽度, 图片高度)
                            CAM1_img = 帧位图(mainBuf, 图片宽度, 图片高度)
                        Else
                            Dim index As Integer = ComboBox主头分辨率.Text.LastIndexOf("*")
                            Dim st1 As String = Val(ComboBox主头分辨率.Text.Substring(0, index))
                            Dim st2 As String = Val(ComboBox主头分辨率.Text.Substring(index + 1, ComboBox主头分辨率.Text.Length - index - 1))

                            If RoateCount = 0 Or RoateCount = 2 Then
                                DelBackColor2(insertBuf, CInt(st1), CInt(st2))
                                CAM1_img = 帧位图(insertBuf, CInt(st1), CInt(st2))
                            End If
                            If RoateCount = 1 Or RoateCount = 3 Then
                                DelBackColor2(insertBuf, CInt(st2), CInt(st1))
                                CAM1_img = 帧位图(insertBuf, CInt(st2), CInt(st1))
                            End If
                        End If
                    Else
                        ' This is reached for any maxWidth not matched above, which uses mainBuf.
                        ' A 1600-wide camera is handled above, so its test here never holds.
                        If (myMainCam.maxWidth = 1600 And Config.是否纠偏 = False) Then
                            If ComboBox主头分辨率.SelectedIndex <> 0 Then
                                DelBackColor2(mainBuf, 图片宽度, 图片高度)
                                CAM1_img = 帧位图(mainBuf, 图片宽度, 图片高度)
                            Else
                                If RoateCount = 0 Or RoateCount = 2 Then
                                    DelBackColor2(insertBuf, 2000, 1600)
                                    ' Worked size: stride 2000 × 3 = 6000 bytes, so insertBuf must
                                    ' hold at least 6000 × 1600 = 9,600,000 bytes. The rotated
                                    ' case below needs the same total with a 4800-byte stride.
                                    CAM1_img = 帧位图(insertBuf, 2000, 1600)
                                End If
                                If RoateCount = 1 Or RoateCount = 3 Then
                                    DelBackColor2(insertBuf, 1600, 2000)
                                    CAM1_img = 帧位图(insertBuf, 1600, 2000)
                                End If
                            End If
                        Else
                            DelBackColor2(mainBuf, 图片宽度, 图片高度)
                            CAM1_img = 帧位图(mainBuf, 图片宽度, 图片高度)
                        End If
                    End If

                    ' In every background-removal path, CAM1_img was built from a buffer rather
                    ' than from GetBmp, so GetBmp is no longer needed and is released.
                    If GetBmp IsNot Nothing Then
                        GetBmp.Dispose()
                    End If
                End If
            End If
            ' JoinInMainCam 0 means no merge. The frame goes to followUpPro unless deskewing is
            ' on, in which case 纠偏拍照 takes it. When the second camera is not open, the same
            ' choice is made whatever JoinInMainCam holds.
            If JoinInMainCam = 0 Then
                If Config.是否纠偏 = False Then
                    followUpPro() '筛选废片等后续流程
                Else
                    纠偏拍照()
                End If
            ElseIf isOpenSecCam Then
                ' With the second camera on, 1 pastes its frame onto the main one, while 2 and 3
                ' hand off to 主副图像合并函数 with 1 or 2. Any other value runs no follow-up step at all.
                If JoinInMainCam = 1 Then '只保存副头的图片
                    Dim bitmap1, bitmap2 As Bitmap
                    Dim g As Graphics
                    Dim convertRate1 As Double
                    ' The preview is scaled to fit Panel11, so the larger of the two ratios is the
                    ' real factor from panel pixels to image pixels. Example: a 3264 × 2448
                    ' image in an 800 × 500 panel gives 2448 / 500 = 4.896 and 3264 / 800 = 4.08,
                    ' so 4.896 is used.
                    convertRate1 = CAM1_img.Height / Panel11.Height
                    Dim convertRate2 As Double
                    convertRate2 = CAM1_img.Width / Panel11.Width
                    If convertRate1 < convertRate2 Then '因为按比例缩小为适应panel，所以<=
                        convertRate1 = convertRate2
                    End If
                    bitmap1 = secIMG
                    ' Graphics.FromImage cannot draw on an indexed bitmap, and CAM1_img is 8bpp
                    ' indexed in the grey and black-and-white modes. So the main frame is first
                    ' drawn onto this new non-indexed bitmap of the same size.
                    bitmap2 = New Bitmap(CAM1_img.Width, CAM1_img.Height)
                    g = Graphics.FromImage(bitmap2)
                    g.DrawImage(CAM1_img, 0, 0) 'bmp是底片 (0, 0)画布起始向右向下偏移量

                    '图片起始XY坐标小于0时才赋值
                    x1 = If(图片起始X >= 0, 0, 0 - 图片起始X)
                    ' Example: 图片起始X = -20 gives x1 = 20, while 图片起始X = 15 gives x1 = 0. y1 works
                    ' the same way from 图片起始Y.
                    y1 = If(图片起始Y >= 0, 0, 0 - 图片起始Y)

                    ' The second frame's panel position and size, less the panel origin and the x1/y1
                    ' shift, are scaled into image pixels and rounded. Example: Panel10.Left 300,
                    ' Panel11.Left 100 and x1 20 at rate 4.896 give Round(180 × 4.896) =
                    ' Round(881.28) = 881.
                    g.DrawImage(bitmap1, CInt(Math.Round((Panel10.Left - Panel11.Left - x1) * convertRate1)), CInt(Math.Round((Panel10.Top - Panel11.Top - y1) * convertRate1)), CInt(Panel10.Width * convertRate1), CInt(Panel10.Height * convertRate1))
                    '因为有偏移量如果小于0时则，会出现内存错误情况（CreateDIBSection failed.）
                    g.Dispose()
                    ' The main frame has already been drawn into bitmap2, so the old CAM1_img can
                    ' be disposed before bitmap2 replaces it. secIMG is only referenced through
                    ' bitmap1 and is not disposed here.
                    CAM1_img.Dispose()

                    CAM1_img = bitmap2
                    ' This path always goes on to followUpPro, whatever 是否纠偏 is set to.
                    followUpPro()
                ElseIf JoinInMainCam = 2 Then
                    主副图像合并函数(1)
                ElseIf JoinInMainCam = 3 Then
                    主副图像合并函数(2)
                End If
            Else
                If Config.是否纠偏 = False Then
                    followUpPro() '筛选废片等后续流程
                Else
                    纠偏拍照()
                End If
            End If

            '拍照音效
            If Config.addSound = 1 AndAlso System.IO.File.Exists(My.Application.Info.DirectoryPath() & "\snap.wav") Then
                ' My.Computer.Audio.Play plays in the background by default, so this method does
                ' not wait for the sound. The sound starts only after the follow-up step above has
                ' returned. A missing snap.wav skips it without error.
                My.Computer.Audio.Play(My.Application.Info.DirectoryPath() & "\snap.wav")
            End If

        End If


    End Sub

End Class
