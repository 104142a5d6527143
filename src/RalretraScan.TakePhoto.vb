Imports System.IO
Imports Microsoft.Win32
Imports System.Drawing.Imaging

Partial Public Class RalretraScan
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Takes one shot from the main camera. Config.颜色格式Index 1 builds an 8bpp image with
    ''' toGray8Bit, and 2 also thresholds it with otsu and toBlackWhite8Bit. Any other value keeps
    ''' colour and, with isDelBackCol, runs DelBackColor2. The result is stored in CAM1_img, then
    ''' handled by JoinInMainCam and 是否纠偏.
    ''' </summary>
    Private Sub 拍照()
        ' Without the main camera nothing happens, not even the sound.
        If Not isOpenMainCam Then Exit Sub

        ' i and k are used only for the second-camera overlay offsets.
        Dim i, k As Integer
        ' In the grey branch every size case follows one pattern. toGray8Bit first turns the
        ' chosen buffer into one byte per pixel, then a Bitmap is laid over that same buffer. The
        ' conversion has to come first, or the Bitmap would show bytes that have not been
        ' converted.
        If Config.颜色格式Index = 1 Then
            ' bmp is only a short-lived wrapper over a buffer. It gets the palette, is cloned into
            ' CAM1_img and is disposed, so nothing outside this branch keeps it.
            Dim bmp As Bitmap = Nothing
            ' With isCatchImg set, the size comes from the combo text instead of the maxWidth
            ' table below.
            If isCatchImg Then
                ' With 是否纠偏 on, the combo text is ignored and mainBuf is used at 图片宽度 × 图片高度,
                ' whatever RoateCount is.
                If Not Config.是否纠偏 Then
                    ' The resolution text must have the form "W*H". For "3264*2448", starPos is 4,
                    ' w is "3264" and g is "2448". Without a "*", LastIndexOf gives -1 and
                    ' Substring throws. The strings are converted to Integer where the Bitmap
                    ' constructor needs numbers, so non-numeric text throws as well.
                    Dim starPos As Integer = ComboBox主头分辨率.Text.LastIndexOf("*")
                    ' LastIndexOf splits at the last star. A text such as "1*2*3" therefore gives
                    ' w "1*2", which then fails the conversion to Integer.
                    Dim w As String = ComboBox主头分辨率.Text.Substring(0, starPos)
                    ' The length Length − starPos − 1 counts the characters after the star. For
                    ' "3264*2448" it is 9 − 4 − 1 = 4, which reads "2448".
                    Dim g As String = ComboBox主头分辨率.Text.Substring(starPos + 1, ComboBox主头分辨率.Text.Length - starPos - 1)
                    ' RoateCount 0 and 2 keep the text's width × height, while 1 and 3 swap them,
                    ' so a 3264*2448 choice becomes 2448 wide and 3264 high. Only 0 to 3 are
                    ' handled; any other value leaves bmp at Nothing.
                    If RoateCount = 0 Or RoateCount = 2 Then
                        ' The Bitmap below is laid over insertBuf as 8bpp, so toGray8Bit must
                        ' leave its grey result in insertBuf itself, packed as width × height
                        ' bytes.
                        toGray8Bit(insertBuf, w, g)
                        ' The Bitmap is built straight over the memory at getptr(insertBuf), one
                        ' byte per pixel, so the stride equals the width. GDI+ wants a stride that
                        ' is a multiple of 4, and every fixed width in this method meets that
                        ' (3672 = 4 × 918). The buffer must stay alive and unchanged while bmp is
                        ' in use.
                        bmp = New Bitmap(w, g, w, PixelFormat.Format8bppIndexed, getptr(insertBuf))
                    End If

                    ' This is a separate If, not an ElseIf. RoateCount cannot pass both tests, so
                    ' at most one of the two blocks runs.
                    If RoateCount = 1 Or RoateCount = 3 Then
                        ' For a quarter turn the text's height g is passed as the width, so the
                        ' buffer is read as the rotated frame.
                        toGray8Bit(insertBuf, g, w)
                        ' Stride g equals the rotated width. The 2448 from a 3264*2448 text is 4 ×
                        ' 612, so rows stay 4-byte aligned.
                        bmp = New Bitmap(g, w, g, PixelFormat.Format8bppIndexed, getptr(insertBuf))
                    End If
                Else
                    ' 图片宽度 and 图片高度 must already match the frame held in mainBuf. Nothing here
                    ' swaps them for rotation.
                    toGray8Bit(mainBuf, 图片宽度, 图片高度)
                    ' 图片宽度 serves as both width and stride, so mainBuf rows are read packed, with
                    ' no padding between them.
                    bmp = New Bitmap(图片宽度, 图片高度, 图片宽度, PixelFormat.Format8bppIndexed, getptr(mainBuf))
                End If
            Else
                ' Sizes larger than the camera's maxWidth are read from insertBuf, and only when
                ' 是否纠偏 is off. Examples are 3672*2856 here, 4896*3672 and 4640*3452 for 4208,
                ' 5152*3888 for 4608, 4480*3360 for 3840, 3264*2448 for 2592 and 2000*1600 for
                ' 1600. Everything else comes from mainBuf at 图片宽度 × 图片高度.
                If myMainCam.maxWidth = 3264 Then
                    ' kk is the "W*H" text for the width12or13 × heigh12or13 size, compared
                    ' against the combo text.
                    Dim kk As String = width12or13 & "*" & heigh12or13
                    ' And binds tighter than OrElse, so this reads (text = kk And not 是否纠偏) OrElse
                    ' (text = "3672*2856" And not 是否纠偏). With 是否纠偏 on, both texts go to mainBuf.
                    If ComboBox主头分辨率.Text = kk And (Not Config.是否纠偏) OrElse ComboBox主头分辨率.Text = "3672*2856" And (Not Config.是否纠偏) Then
                        ' Without is1200 or is1300, 3672*2856 is used whichever of the two texts
                        ' matched.
                        If is1200 Or is1300 Then
                            ' If kk happens to equal "3672*2856", this first test takes it, and
                            ' both branches would give the same size anyway.
                            If ComboBox主头分辨率.Text = "3672*2856" Then
                                ' An upright or half-turned shot keeps the frame 3672 wide. The
                                ' wrapper then spans 3672 × 2856 = 10,487,232 bytes of insertBuf.
                                If RoateCount = 0 Or RoateCount = 2 Then
                                    toGray8Bit(insertBuf, 3672, 2856)
                                    bmp = New Bitmap(3672, 2856, 3672, PixelFormat.Format8bppIndexed, getptr(insertBuf))
                                End If
                                ' A quarter turn makes the frame 2856 wide, and 2856 = 4 × 714
                                ' keeps the stride aligned.
                                If RoateCount = 1 Or RoateCount = 3 Then
                                    toGray8Bit(insertBuf, 2856, 3672)
                                    bmp = New Bitmap(2856, 3672, 2856, PixelFormat.Format8bppIndexed, getptr(insertBuf))
                                End If
                            Else
                                ' Here the matched text is kk, so the size comes from width12or13
                                ' and heigh12or13. This method uses those fields as width and
                                ' stride without checking them.
                                If RoateCount = 0 Or RoateCount = 2 Then
                                    toGray8Bit(insertBuf, width12or13, heigh12or13)
                                    bmp = New Bitmap(width12or13, heigh12or13, width12or13, PixelFormat.Format8bppIndexed, getptr(insertBuf))
                                End If
                                ' A quarter turn swaps the two fields, so heigh12or13 becomes the
                                ' row length in bytes.
                                If RoateCount = 1 Or RoateCount = 3 Then
                                    toGray8Bit(insertBuf, heigh12or13, width12or13)
                                    bmp = New Bitmap(heigh12or13, width12or13, heigh12or13, PixelFormat.Format8bppIndexed, getptr(insertBuf))
                                End If
                            End If


                        Else
                            ' With neither is1200 nor is1300 set, insertBuf is still read at 3672
                            ' × 2856. It must then hold at least that many bytes, even when the kk
                            ' text was chosen.
                            If RoateCount = 0 Or RoateCount = 2 Then
                                toGray8Bit(insertBuf, 3672, 2856)
                                bmp = New Bitmap(3672, 2856, 3672, PixelFormat.Format8bppIndexed, getptr(insertBuf))
                            End If
                            ' This is the rotated form of the same fixed 3672 × 2856 size: 2856
                            ' wide and 3672 high.
                            If RoateCount = 1 Or RoateCount = 3 Then
                                toGray8Bit(insertBuf, 2856, 3672)
                                bmp = New Bitmap(2856, 3672, 2856, PixelFormat.Format8bppIndexed, getptr(insertBuf))
                            End If
                        End If

                    Else
                        ' This is reached for any other text, and also for the kk and 3672*2856
                        ' texts once 是否纠偏 is on.
                        toGray8Bit(mainBuf, 图片宽度, 图片高度)
                        bmp = New Bitmap(图片宽度, 图片高度, 图片宽度, PixelFormat.Format8bppIndexed, getptr(mainBuf))
                    End If
                ElseIf myMainCam.maxWidth = 4208 Then
                    ' As in the 3264 case, each And pairs a text with Not 是否纠偏, and OrElse joins
                    ' the two pairs.
                    If ComboBox主头分辨率.Text = "4896*3672" And (Not Config.是否纠偏) OrElse ComboBox主头分辨率.Text = "4640*3452" And (Not Config.是否纠偏) Then
                        ' Only the two listed texts get this far, so the Else below is the
                        ' "4640*3452" choice.
                        If ComboBox主头分辨率.Text = "4896*3672" Then
                            If RoateCount = 0 Or RoateCount = 2 Then
                                ' 4896 × 3672 grey bytes come to 17,978,112, and the stride 4896 =
                                ' 4 × 1224.
                                toGray8Bit(insertBuf, 4896, 3672)
                                bmp = New Bitmap(4896, 3672, 4896, PixelFormat.Format8bppIndexed, getptr(insertBuf))
                            End If
                            If RoateCount = 1 Or RoateCount = 3 Then
                                ' When rotated, the row length 3672 is the unrotated height, and
                                ' 3672 = 4 × 918.
                                toGray8Bit(insertBuf, 3672, 4896)
                                bmp = New Bitmap(3672, 4896, 3672, PixelFormat.Format8bppIndexed, getptr(insertBuf))
                            End If
                        Else
                            If RoateCount = 0 Or RoateCount = 2 Then
                                ' 4640 × 3452 = 16,017,280 bytes of insertBuf, with stride 4640 =
                                ' 4 × 1160.
                                toGray8Bit(insertBuf, 4640, 3452)
                                bmp = New Bitmap(4640, 3452, 4640, PixelFormat.Format8bppIndexed, getptr(insertBuf))
                            End If
                            If RoateCount = 1 Or RoateCount = 3 Then
                                ' 3452 = 4 × 863, so the rotated stride stays aligned as well.
                                toGray8Bit(insertBuf, 3452, 4640)
                                bmp = New Bitmap(3452, 4640, 3452, PixelFormat.Format8bppIndexed, getptr(insertBuf))
                            End If
                        End If
                    Else
                        ' Any other text, or 是否纠偏 on, reads mainBuf at its own size.
                        toGray8Bit(mainBuf, 图片宽度, 图片高度)
                        bmp = New Bitmap(图片宽度, 图片高度, 图片宽度, PixelFormat.Format8bppIndexed, getptr(mainBuf))
                    End If
                ElseIf myMainCam.maxWidth = 4608 Then
                    ' SelectedIndex 0 is taken as the 5152*3888 entry. The list position, not its
                    ' text, decides that insertBuf is read, so reordering the entries changes the
                    ' result.
                    If Not (ComboBox主头分辨率.SelectedIndex = 0 And (Not Config.是否纠偏)) Then
                        ' The test is negated, so this mainBuf branch also takes SelectedIndex −1,
                        ' which is the value when nothing is selected.
                        toGray8Bit(mainBuf, 图片宽度, 图片高度)
                        bmp = New Bitmap(图片宽度, 图片高度, 图片宽度, PixelFormat.Format8bppIndexed, getptr(mainBuf))
                    Else
                        If RoateCount = 0 Or RoateCount = 2 Then
                            ' 5152 × 3888 = 20,030,976 bytes, the largest of the fixed sizes in
                            ' this method.
                            toGray8Bit(insertBuf, 5152, 3888)
                            bmp = New Bitmap(5152, 3888, 5152, PixelFormat.Format8bppIndexed, getptr(insertBuf))
                        End If
                        If RoateCount = 1 Or RoateCount = 3 Then
                            ' Quarter turn: 3888 wide, and 3888 = 4 × 972.
                            toGray8Bit(insertBuf, 3888, 5152)
                            bmp = New Bitmap(3888, 5152, 3888, PixelFormat.Format8bppIndexed, getptr(insertBuf))
                        End If
                    End If
                ElseIf myMainCam.maxWidth = 3840 Then
                    ' Index 0 gives 4480*3360 and index 1 gives width12or13 × heigh12or13, both
                    ' from insertBuf. Any other index, or 是否纠偏 on, uses mainBuf.
                    If Not ((ComboBox主头分辨率.SelectedIndex = 0 And (Not Config.是否纠偏)) Or (ComboBox主头分辨率.SelectedIndex = 1 And (Not Config.是否纠偏))) Then
                        ' mainBuf is used for index −1, for index 2 or above, and whenever 是否纠偏 is
                        ' on.
                        toGray8Bit(mainBuf, 图片宽度, 图片高度)
                        bmp = New Bitmap(图片宽度, 图片高度, 图片宽度, PixelFormat.Format8bppIndexed, getptr(mainBuf))
                    Else
                        If RoateCount = 0 Or RoateCount = 2 Then
                            ' The outer test lets only index 0 or 1 in, so the Else here always
                            ' means index 1.
                            If ComboBox主头分辨率.SelectedIndex = 0 Then
                                ' 4480 × 3360 = 15,052,800 bytes, with stride 4480 = 4 × 1120.
                                toGray8Bit(insertBuf, 4480, 3360)
                                bmp = New Bitmap(4480, 3360, 4480, PixelFormat.Format8bppIndexed, getptr(insertBuf))
                            Else
                                ' Index 1 uses the field-based size, the same one the 3264 camera
                                ' uses with is1200 or is1300.
                                toGray8Bit(insertBuf, width12or13, heigh12or13)
                                bmp = New Bitmap(width12or13, heigh12or13, width12or13, PixelFormat.Format8bppIndexed, getptr(insertBuf))
                            End If

                        End If
                        If RoateCount = 1 Or RoateCount = 3 Then
                            ' The quarter turn makes the same index choice with the two dimensions
                            ' swapped.
                            If ComboBox主头分辨率.SelectedIndex = 0 Then
                                toGray8Bit(insertBuf, 3360, 4480)
                                ' 3360 = 4 × 840, so the rotated row length stays aligned.
                                bmp = New Bitmap(3360, 4480, 3360, PixelFormat.Format8bppIndexed, getptr(insertBuf))
                            Else
                                ' Index 1 rotated: heigh12or13 is the row length.
                                toGray8Bit(insertBuf, heigh12or13, width12or13)
                                bmp = New Bitmap(heigh12or13, width12or13, heigh12or13, PixelFormat.Format8bppIndexed, getptr(insertBuf))
                            End If

                        End If
                    End If
                ElseIf myMainCam.maxWidth = 1600 Then
                    ' As in the 4608 case, a single list position, index 0, selects the insertBuf
                    ' size.
                    If Not (ComboBox主头分辨率.SelectedIndex = 0 And (Not Config.是否纠偏)) Then
                        toGray8Bit(mainBuf, 图片宽度, 图片高度)
                        bmp = New Bitmap(图片宽度, 图片高度, 图片宽度, PixelFormat.Format8bppIndexed, getptr(mainBuf))
                    Else
                        If RoateCount = 0 Or RoateCount = 2 Then
                            ' 2000 × 1600 = 3,200,000 bytes, with stride 2000 = 4 × 500.
                            toGray8Bit(insertBuf, 2000, 1600)
                            bmp = New Bitmap(2000, 1600, 2000, PixelFormat.Format8bppIndexed, getptr(insertBuf))
                        End If
                        If RoateCount = 1 Or RoateCount = 3 Then
                            ' A quarter turn gives 1600-byte rows, and 1600 = 4 × 400.
                            toGray8Bit(insertBuf, 1600, 2000)
                            bmp = New Bitmap(1600, 2000, 1600, PixelFormat.Format8bppIndexed, getptr(insertBuf))
                        End If
                    End If

                Else '500万像素 （这个地方根据采集卡的大图片宽度来判断，如果是1200、1300像素的大图片，那么则为2592）

                    ' Both tests need maxWidth 2592, so this means maxWidth 2592 with is500to800
                    ' or is500to1000 set. Any other maxWidth, including widths not listed above,
                    ' falls to mainBuf.
                    If (is500to800 And myMainCam.maxWidth = 2592) Or (is500to1000 And myMainCam.maxWidth = 2592) Then
                        ' The grouping is written out with brackets, and the whole test is
                        ' negated. mainBuf is read unless one of the two texts is chosen with 是否纠偏
                        ' off.
                        If Not ((ComboBox主头分辨率.Text = "3264*2448" And (Not Config.是否纠偏)) OrElse (ComboBox主头分辨率.Text = "3672*2856" And (Not Config.是否纠偏))) Then
                            toGray8Bit(mainBuf, 图片宽度, 图片高度)
                            bmp = New Bitmap(图片宽度, 图片高度, 图片宽度, PixelFormat.Format8bppIndexed, getptr(mainBuf))
                        Else
                            ' Of the two accepted texts, only "3264*2448" is left for the Else.
                            If ComboBox主头分辨率.Text = "3672*2856" Then
                                If RoateCount = 0 Or RoateCount = 2 Then
                                    ' This is the same 3672 × 2856 read from insertBuf as in the
                                    ' 3264 camera case.
                                    toGray8Bit(insertBuf, 3672, 2856)
                                    bmp = New Bitmap(3672, 2856, 3672, PixelFormat.Format8bppIndexed, getptr(insertBuf))
                                End If
                                If RoateCount = 1 Or RoateCount = 3 Then
                                    toGray8Bit(insertBuf, 2856, 3672)
                                    bmp = New Bitmap(2856, 3672, 2856, PixelFormat.Format8bppIndexed, getptr(insertBuf))
                                End If
                            Else
                                If RoateCount = 0 Or RoateCount = 2 Then
                                    ' 3264 × 2448 = 7,990,272 bytes, with stride 3264 = 4 × 816.
                                    toGray8Bit(insertBuf, 3264, 2448)
                                    bmp = New Bitmap(3264, 2448, 3264, PixelFormat.Format8bppIndexed, getptr(insertBuf))
                                End If
                                If RoateCount = 1 Or RoateCount = 3 Then
                                    ' Rotated: 2448 wide and 3264 high, with 2448 = 4 × 612.
                                    toGray8Bit(insertBuf, 2448, 3264)
                                    bmp = New Bitmap(2448, 3264, 2448, PixelFormat.Format8bppIndexed, getptr(insertBuf))
                                End If
                            End If
                        End If
                    Else
                        ' This covers maxWidth 2592 with neither flag set, and any width matched
                        ' by no case above.
                        toGray8Bit(mainBuf, 图片宽度, 图片高度)
                        bmp = New Bitmap(图片宽度, 图片高度, 图片宽度, PixelFormat.Format8bppIndexed, getptr(mainBuf))
                    End If
                End If

            End If

            ' The 8bpp bytes are palette indices, so the final shades come from GetPalette. The
            ' palette is set before cloning so the clone carries it.
            bmp.Palette = GetPalette()
            ' The clone, not the wrapper, becomes CAM1_img. The wrapper is dropped on the next
            ' line.
            CAM1_img = CType(bmp.Clone, Bitmap)
            ' Disposing bmp releases only the GDI+ object. insertBuf and mainBuf are form fields
            ' and stay for the next shot.
            bmp.Dispose()
            ' In the grey and black-and-white paths the result comes from the buffers, so GetBmp
            ' is disposed here. In the colour path without isDelBackCol, CAM1_img is GetBmp itself
            ' and is left alone.
            If Not GetBmp Is Nothing Then
                ' GetBmp is disposed but not set to Nothing, so the field still holds a reference
                ' afterwards.
                GetBmp.Dispose()
            End If
        ElseIf Config.颜色格式Index = 2 Then
            ' In the black-and-white path, every case adds otsu and toBlackWhite8Bit between
            ' toGray8Bit and the wrap, all on the same buffer and size.
            Dim bmp As Bitmap = Nothing
            ' As in the grey path, the size comes from the combo text when isCatchImg is set.
            If isCatchImg Then
                If Not Config.是否纠偏 Then
                    ' This is the same "W*H" split, with the same exception when the text has no
                    ' star.
                    Dim starPos As Integer = ComboBox主头分辨率.Text.LastIndexOf("*")
                    Dim w As String = ComboBox主头分辨率.Text.Substring(0, starPos)
                    Dim g As String = ComboBox主头分辨率.Text.Substring(starPos + 1, ComboBox主头分辨率.Text.Length - starPos - 1)
                    ' Upright or half turn: the text's width w is the row length for all three
                    ' calls.
                    If RoateCount = 0 Or RoateCount = 2 Then
                        toGray8Bit(insertBuf, w, g)
                        ' otsu reads the buffer after toGray8Bit has run on it. The region passed
                        ' starts at 0,0 and spans the full size, so th comes from the whole frame.
                        ' toBlackWhite8Bit then applies th to the same buffer before it is
                        ' wrapped.
                        Dim th As Integer = otsu(insertBuf, w, g, 0, 0, w, g)
                        ' The thresholded bytes are written back into insertBuf, and the Bitmap
                        ' then shows them through GetPalette's shades.
                        toBlackWhite8Bit(insertBuf, w, g, th)
                        bmp = New Bitmap(w, g, w, PixelFormat.Format8bppIndexed, getptr(insertBuf))
                    End If

                    ' For a quarter turn, g and w swap in every call, including the region passed
                    ' to otsu.
                    If RoateCount = 1 Or RoateCount = 3 Then
                        toGray8Bit(insertBuf, g, w)
                        ' The region 0, 0, g, w covers the whole rotated frame.
                        Dim th As Integer = otsu(insertBuf, g, w, 0, 0, g, w)
                        toBlackWhite8Bit(insertBuf, g, w, th)
                        bmp = New Bitmap(g, w, g, PixelFormat.Format8bppIndexed, getptr(insertBuf))
                    End If
                Else
                    ' With 是否纠偏 on, mainBuf at 图片宽度 × 图片高度 goes through the same three steps.
                    toGray8Bit(mainBuf, 图片宽度, 图片高度)
                    ' th is computed after greying, so it is based on grey levels, not on the raw
                    ' colour bytes.
                    Dim th As Integer = otsu(mainBuf, 图片宽度, 图片高度, 0, 0, 图片宽度, 图片高度)
                    toBlackWhite8Bit(mainBuf, 图片宽度, 图片高度, th)
                    bmp = New Bitmap(图片宽度, 图片高度, 图片宽度, PixelFormat.Format8bppIndexed, getptr(mainBuf))
                End If
            Else

                ' Same camera-width dispatch as the grey path, with the otsu threshold step added
                ' after each toGray8Bit.
                If myMainCam.maxWidth = 3264 Then
                    ' kk is rebuilt here, so it follows width12or13 and heigh12or13 as they are at
                    ' the moment of the shot.
                    Dim kk As String = width12or13 & "*" & heigh12or13
                    ' The precedence is the same as in the grey path: each And pair binds before
                    ' OrElse.
                    If ComboBox主头分辨率.Text = kk And (Not Config.是否纠偏) OrElse ComboBox主头分辨率.Text = "3672*2856" And (Not Config.是否纠偏) Then
                        ' With is1200 or is1300 set, the kk text keeps its own size. Otherwise
                        ' 3672 × 2856 is used.
                        If is1200 Or is1300 Then
                            If ComboBox主头分辨率.Text = "3672*2856" Then
                                If RoateCount = 0 Or RoateCount = 2 Then
                                    toGray8Bit(insertBuf, 3672, 2856)
                                    ' otsu spans the full 3672 × 2856 frame from 0, 0.
                                    Dim th As Integer = otsu(insertBuf, 3672, 2856, 0, 0, 3672, 2856)
                                    toBlackWhite8Bit(insertBuf, 3672, 2856, th)
                                    bmp = New Bitmap(3672, 2856, 3672, PixelFormat.Format8bppIndexed, getptr(insertBuf))
                                End If
                                If RoateCount = 1 Or RoateCount = 3 Then
                                    toGray8Bit(insertBuf, 2856, 3672)
                                    ' Both the region and the size use the rotated 2856 × 3672.
                                    Dim th As Integer = otsu(insertBuf, 2856, 3672, 0, 0, 2856, 3672)
                                    toBlackWhite8Bit(insertBuf, 2856, 3672, th)
                                    bmp = New Bitmap(2856, 3672, 2856, PixelFormat.Format8bppIndexed, getptr(insertBuf))
                                End If
                            Else
                                If RoateCount = 0 Or RoateCount = 2 Then
                                    toGray8Bit(insertBuf, width12or13, heigh12or13)
                                    ' The threshold region follows the width12or13 × heigh12or13
                                    ' size.
                                    Dim th As Integer = otsu(insertBuf, width12or13, heigh12or13, 0, 0, width12or13, heigh12or13)
                                    toBlackWhite8Bit(insertBuf, width12or13, heigh12or13, th)
                                    bmp = New Bitmap(width12or13, heigh12or13, width12or13, PixelFormat.Format8bppIndexed, getptr(insertBuf))
                                End If
                                If RoateCount = 1 Or RoateCount = 3 Then
                                    toGray8Bit(insertBuf, heigh12or13, width12or13)
                                    ' When rotated, heigh12or13 is the width in all three calls.
                                    Dim th As Integer = otsu(insertBuf, heigh12or13, width12or13, 0, 0, heigh12or13, width12or13)
                                    toBlackWhite8Bit(insertBuf, heigh12or13, width12or13, th)
                                    bmp = New Bitmap(heigh12or13, width12or13, heigh12or13, PixelFormat.Format8bppIndexed, getptr(insertBuf))
                                End If
                            End If
                        Else
                            ' This is the fallback with neither is1200 nor is1300 set, again at
                            ' the fixed 3672 × 2856.
                            If RoateCount = 0 Or RoateCount = 2 Then
                                toGray8Bit(insertBuf, 3672, 2856)
                                Dim th As Integer = otsu(insertBuf, 3672, 2856, 0, 0, 3672, 2856)
                                toBlackWhite8Bit(insertBuf, 3672, 2856, th)
                                bmp = New Bitmap(3672, 2856, 3672, PixelFormat.Format8bppIndexed, getptr(insertBuf))
                            End If
                            If RoateCount = 1 Or RoateCount = 3 Then
                                toGray8Bit(insertBuf, 2856, 3672)
                                Dim th As Integer = otsu(insertBuf, 2856, 3672, 0, 0, 2856, 3672)
                                toBlackWhite8Bit(insertBuf, 2856, 3672, th)
                                bmp = New Bitmap(2856, 3672, 2856, PixelFormat.Format8bppIndexed, getptr(insertBuf))
                            End If
                        End If
                    Else
                        ' Other texts, or 是否纠偏 on, threshold mainBuf instead.
                        toGray8Bit(mainBuf, 图片宽度, 图片高度)
                        Dim th As Integer = otsu(mainBuf, 图片宽度, 图片高度, 0, 0, 图片宽度, 图片高度)
                        toBlackWhite8Bit(mainBuf, 图片宽度, 图片高度, th)
                        bmp = New Bitmap(图片宽度, 图片高度, 图片宽度, PixelFormat.Format8bppIndexed, getptr(mainBuf))
                    End If

                ElseIf myMainCam.maxWidth = 4208 Then
                    ' This is the same 4208 text test as in the grey path.
                    If ComboBox主头分辨率.Text = "4896*3672" And (Not Config.是否纠偏) OrElse ComboBox主头分辨率.Text = "4640*3452" And (Not Config.是否纠偏) Then
                        If ComboBox主头分辨率.Text = "4896*3672" Then
                            If RoateCount = 0 Or RoateCount = 2 Then
                                toGray8Bit(insertBuf, 4896, 3672)
                                ' th comes from the full 4896 × 3672 frame.
                                Dim th As Integer = otsu(insertBuf, 4896, 3672, 0, 0, 4896, 3672)
                                toBlackWhite8Bit(insertBuf, 4896, 3672, th)
                                bmp = New Bitmap(4896, 3672, 4896, PixelFormat.Format8bppIndexed, getptr(insertBuf))
                            End If
                            If RoateCount = 1 Or RoateCount = 3 Then
                                toGray8Bit(insertBuf, 3672, 4896)
                                ' The region here is the rotated 3672 × 4896.
                                Dim th As Integer = otsu(insertBuf, 3672, 4896, 0, 0, 3672, 4896)
                                toBlackWhite8Bit(insertBuf, 3672, 4896, th)
                                bmp = New Bitmap(3672, 4896, 3672, PixelFormat.Format8bppIndexed, getptr(insertBuf))
                            End If
                        Else
                            If RoateCount = 0 Or RoateCount = 2 Then
                                toGray8Bit(insertBuf, 4640, 3452)
                                ' th comes from the whole 4640 × 3452 frame.
                                Dim th As Integer = otsu(insertBuf, 4640, 3452, 0, 0, 4640, 3452)
                                toBlackWhite8Bit(insertBuf, 4640, 3452, th)
                                bmp = New Bitmap(4640, 3452, 4640, PixelFormat.Format8bppIndexed, getptr(insertBuf))
                            End If
                            If RoateCount = 1 Or RoateCount = 3 Then
                                toGray8Bit(insertBuf, 3452, 4640)
                                ' The region here is the rotated 3452 × 4640.
                                Dim th As Integer = otsu(insertBuf, 3452, 4640, 0, 0, 3452, 4640)
                                toBlackWhite8Bit(insertBuf, 3452, 4640, th)
                                bmp = New Bitmap(3452, 4640, 3452, PixelFormat.Format8bppIndexed, getptr(insertBuf))
                            End If
                        End If
                    Else
                        ' Any other text, or 是否纠偏 on, uses mainBuf.
                        toGray8Bit(mainBuf, 图片宽度, 图片高度)
                        Dim th As Integer = otsu(mainBuf, 图片宽度, 图片高度, 0, 0, 图片宽度, 图片高度)
                        toBlackWhite8Bit(mainBuf, 图片宽度, 图片高度, th)
                        bmp = New Bitmap(图片宽度, 图片高度, 图片宽度, PixelFormat.Format8bppIndexed, getptr(mainBuf))
                    End If
                ElseIf myMainCam.maxWidth = 4608 Then
                    ' Index 0 with 是否纠偏 off reads insertBuf. Everything else, including index −1,
                    ' reads mainBuf.
                    If Not (ComboBox主头分辨率.SelectedIndex = 0 And (Not Config.是否纠偏)) Then
                        toGray8Bit(mainBuf, 图片宽度, 图片高度)
                        Dim th As Integer = otsu(mainBuf, 图片宽度, 图片高度, 0, 0, 图片宽度, 图片高度)
                        toBlackWhite8Bit(mainBuf, 图片宽度, 图片高度, th)
                        bmp = New Bitmap(图片宽度, 图片高度, 图片宽度, PixelFormat.Format8bppIndexed, getptr(mainBuf))
                    Else
                        If RoateCount = 0 Or RoateCount = 2 Then
                            toGray8Bit(insertBuf, 5152, 3888)
                            ' The threshold region is the full 5152 × 3888.
                            Dim th As Integer = otsu(insertBuf, 5152, 3888, 0, 0, 5152, 3888)
                            toBlackWhite8Bit(insertBuf, 5152, 3888, th)
                            bmp = New Bitmap(5152, 3888, 5152, PixelFormat.Format8bppIndexed, getptr(insertBuf))
                        End If
                        If RoateCount = 1 Or RoateCount = 3 Then
                            toGray8Bit(insertBuf, 3888, 5152)
                            ' The rotated region is 3888 × 5152.
                            Dim th As Integer = otsu(insertBuf, 3888, 5152, 0, 0, 3888, 5152)
                            toBlackWhite8Bit(insertBuf, 3888, 5152, th)
                            bmp = New Bitmap(3888, 5152, 3888, PixelFormat.Format8bppIndexed, getptr(insertBuf))
                        End If
                    End If
                ElseIf myMainCam.maxWidth = 3840 Then
                    ' Index 0 or 1 with 是否纠偏 off reads insertBuf. Any other case reads mainBuf.
                    If Not ((ComboBox主头分辨率.SelectedIndex = 0 And (Not Config.是否纠偏)) Or (ComboBox主头分辨率.SelectedIndex = 1 And (Not Config.是否纠偏))) Then
                        toGray8Bit(mainBuf, 图片宽度, 图片高度)
                        Dim th As Integer = otsu(mainBuf, 图片宽度, 图片高度, 0, 0, 图片宽度, 图片高度)
                        toBlackWhite8Bit(mainBuf, 图片宽度, 图片高度, th)
                        bmp = New Bitmap(图片宽度, 图片高度, 图片宽度, PixelFormat.Format8bppIndexed, getptr(mainBuf))
                    Else
                        If RoateCount = 0 Or RoateCount = 2 Then
                            ' Index 0 gives the fixed 4480 × 3360.
                            If ComboBox主头分辨率.SelectedIndex = 0 Then
                                toGray8Bit(insertBuf, 4480, 3360)
                                Dim th As Integer = otsu(insertBuf, 4480, 3360, 0, 0, 4480, 3360)
                                toBlackWhite8Bit(insertBuf, 4480, 3360, th)
                                bmp = New Bitmap(4480, 3360, 4480, PixelFormat.Format8bppIndexed, getptr(insertBuf))
                            Else
                                ' Index 1 gives the field-based size, and otsu covers that same
                                ' size.
                                toGray8Bit(insertBuf, width12or13, heigh12or13)
                                Dim th As Integer = otsu(insertBuf, width12or13, heigh12or13, 0, 0, width12or13, heigh12or13)
                                toBlackWhite8Bit(insertBuf, width12or13, heigh12or13, th)
                                bmp = New Bitmap(width12or13, heigh12or13, width12or13, PixelFormat.Format8bppIndexed, getptr(insertBuf))
                            End If

                        End If
                        If RoateCount = 1 Or RoateCount = 3 Then
                            ' The quarter turn keeps the same index choice with the dimensions
                            ' swapped.
                            If ComboBox主头分辨率.SelectedIndex = 0 Then
                                toGray8Bit(insertBuf, 3360, 4480)
                                Dim th As Integer = otsu(insertBuf, 3360, 4480, 0, 0, 3360, 4480)
                                toBlackWhite8Bit(insertBuf, 3360, 4480, th)
                                bmp = New Bitmap(3360, 4480, 3360, PixelFormat.Format8bppIndexed, getptr(insertBuf))
                            Else
                                toGray8Bit(insertBuf, heigh12or13, width12or13)
                                Dim th As Integer = otsu(insertBuf, heigh12or13, width12or13, 0, 0, heigh12or13, width12or13)
                                toBlackWhite8Bit(insertBuf, heigh12or13, width12or13, th)
                                bmp = New Bitmap(heigh12or13, width12or13, heigh12or13, PixelFormat.Format8bppIndexed, getptr(insertBuf))
                            End If

                        End If
                    End If
                ElseIf myMainCam.maxWidth = 1600 Then
                    ' This is the 1600 camera, where index 0 alone selects insertBuf.
                    If Not (ComboBox主头分辨率.SelectedIndex = 0 And (Not Config.是否纠偏)) Then
                        toGray8Bit(mainBuf, 图片宽度, 图片高度)
                        Dim th As Integer = otsu(mainBuf, 图片宽度, 图片高度, 0, 0, 图片宽度, 图片高度)
                        toBlackWhite8Bit(mainBuf, 图片宽度, 图片高度, th)
                        bmp = New Bitmap(图片宽度, 图片高度, 图片宽度, PixelFormat.Format8bppIndexed, getptr(mainBuf))
                    Else
                        If RoateCount = 0 Or RoateCount = 2 Then
                            ' th comes from the whole 2000 × 1600 frame.
                            toGray8Bit(insertBuf, 2000, 1600)
                            Dim th As Integer = otsu(insertBuf, 2000, 1600, 0, 0, 2000, 1600)
                            toBlackWhite8Bit(insertBuf, 2000, 1600, th)
                            bmp = New Bitmap(2000, 1600, 2000, PixelFormat.Format8bppIndexed, getptr(insertBuf))
                        End If
                        If RoateCount = 1 Or RoateCount = 3 Then
                            toGray8Bit(insertBuf, 1600, 2000)
                            Dim th As Integer = otsu(insertBuf, 1600, 2000, 0, 0, 1600, 2000)
                            toBlackWhite8Bit(insertBuf, 1600, 2000, th)
                            bmp = New Bitmap(1600, 2000, 1600, PixelFormat.Format8bppIndexed, getptr(insertBuf))
                        End If
                    End If

                Else '500万像素 （这个地方根据采集卡的大图片宽度来判断，如果是1200、1300像素的大图片，那么则为2592）

                    ' This is the same flag test as the grey path. Only maxWidth 2592 with one of
                    ' the two flags can reach insertBuf.
                    If (is500to800 And myMainCam.maxWidth = 2592) Or (is500to1000 And myMainCam.maxWidth = 2592) Then
                        ' The test is negated: any text other than the two, or 是否纠偏 on, goes to
                        ' mainBuf.
                        If Not ((ComboBox主头分辨率.Text = "3264*2448" And (Not Config.是否纠偏)) OrElse (ComboBox主头分辨率.Text = "3672*2856" And (Not Config.是否纠偏))) Then
                            toGray8Bit(mainBuf, 图片宽度, 图片高度)
                            Dim th As Integer = otsu(mainBuf, 图片宽度, 图片高度, 0, 0, 图片宽度, 图片高度)
                            toBlackWhite8Bit(mainBuf, 图片宽度, 图片高度, th)
                            bmp = New Bitmap(图片宽度, 图片高度, 图片宽度, PixelFormat.Format8bppIndexed, getptr(mainBuf))
                        Else
                            ' "3672*2856" reads the larger fixed size, and the Else is
                            ' "3264*2448".
                            If ComboBox主头分辨率.Text = "3672*2856" Then
                                If RoateCount = 0 Or RoateCount = 2 Then
                                    toGray8Bit(insertBuf, 3672, 2856)
                                    Dim th As Integer = otsu(insertBuf, 3672, 2856, 0, 0, 3672, 2856)
                                    toBlackWhite8Bit(insertBuf, 3672, 2856, th)
                                    bmp = New Bitmap(3672, 2856, 3672, PixelFormat.Format8bppIndexed, getptr(insertBuf))
                                End If
                                If RoateCount = 1 Or RoateCount = 3 Then
                                    toGray8Bit(insertBuf, 2856, 3672)
                                    Dim th As Integer = otsu(insertBuf, 2856, 3672, 0, 0, 2856, 3672)
                                    toBlackWhite8Bit(insertBuf, 2856, 3672, th)
                                    bmp = New Bitmap(2856, 3672, 2856, PixelFormat.Format8bppIndexed, getptr(insertBuf))
                                End If
                            Else
                                If RoateCount = 0 Or RoateCount = 2 Then
                                    toGray8Bit(insertBuf, 3264, 2448)
                                    ' The threshold region is the full 3264 × 2448.
                                    Dim th As Integer = otsu(insertBuf, 3264, 2448, 0, 0, 3264, 2448)
                                    toBlackWhite8Bit(insertBuf, 3264, 2448, th)
                                    bmp = New Bitmap(3264, 2448, 3264, PixelFormat.Format8bppIndexed, getptr(insertBuf))
                                End If
                                If RoateCount = 1 Or RoateCount = 3 Then
                                    toGray8Bit(insertBuf, 2448, 3264)
                                    Dim th As Integer = otsu(insertBuf, 2448, 3264, 0, 0, 2448, 3264)
                                    toBlackWhite8Bit(insertBuf, 2448, 3264, th)
                                    bmp = New Bitmap(2448, 3264, 2448, PixelFormat.Format8bppIndexed, getptr(insertBuf))
                                End If
                            End If
                        End If
                    Else
                        ' This is the mainBuf fallback for every width and flag combination not
                        ' matched above.
                        toGray8Bit(mainBuf, 图片宽度, 图片高度)
                        Dim th As Integer = otsu(mainBuf, 图片宽度, 图片高度, 0, 0, 图片宽度, 图片高度)
                        toBlackWhite8Bit(mainBuf, 图片宽度, 图片高度, th)
                        bmp = New Bitmap(图片宽度, 图片高度, 图片宽度, PixelFormat.Format8bppIndexed, getptr(mainBuf))
                    End If
                End If
            End If

            ' The palette is set before the clone so CAM1_img carries it.
            bmp.Palette = GetPalette()
            ' Only a bmp that was built replaces CAM1_img. Otherwise CAM1_img keeps its earlier
            ' value.
            If Not bmp Is Nothing Then
                CAM1_img = CType(bmp.Clone, Bitmap)
                bmp.Dispose()
            End If

            ' As in the grey path, a buffer and not GetBmp backs the result, so GetBmp is released
            ' here.
            If Not GetBmp Is Nothing Then
                GetBmp.Dispose()
            End If
        Else

            ' Colour path: without isDelBackCol, no buffer is read and GetBmp is taken as it is.
            If Not Config.isDelBackCol Then
                ' CAM1_img and GetBmp become the same object here, so GetBmp must not be disposed
                ' on this path.
                CAM1_img = GetBmp
            Else
                ' Every branch below runs DelBackColor2 on the buffer before wrapping it in a
                ' 24bpp Bitmap.
                If isCatchImg Then
                    ' With 是否纠偏 on, mainBuf at 图片宽度 × 图片高度 is used, whatever the combo text says.
                    If Not Config.是否纠偏 Then
                        Dim starPos As Integer = ComboBox主头分辨率.Text.LastIndexOf("*")
                        ' w and g stay Strings. The w * 3 below converts w to a number first, so
                        ' "3672" gives an 11016-byte stride.
                        Dim w As String = ComboBox主头分辨率.Text.Substring(0, starPos)
                        Dim g As String = ComboBox主头分辨率.Text.Substring(starPos + 1, ComboBox主头分辨率.Text.Length - starPos - 1)
                        If RoateCount = 0 Or RoateCount = 2 Then
                            ' DelBackColor2 must leave its result in insertBuf, since the 24bpp
                            ' Bitmap is laid over that buffer right after.
                            DelBackColor2(insertBuf, w, g)
                            ' 24bpp rows hold three bytes per pixel, so the stride is width × 3, e.g.
                            ' 3672 × 3 = 11016 bytes. A width that is a multiple of 4 keeps that
                            ' stride a multiple of 4.
                            CAM1_img = New Bitmap(w, g, w * 3, PixelFormat.Format24bppRgb, getptr(insertBuf))
                        End If

                        ' Quarter turn: rows are g × 3 bytes. For a 3672*2856 text that is 2856 ×
                        ' 3 = 8568.
                        If RoateCount = 1 Or RoateCount = 3 Then
                            DelBackColor2(insertBuf, g, w)
                            CAM1_img = New Bitmap(g, w, g * 3, PixelFormat.Format24bppRgb, getptr(insertBuf))
                        End If
                    Else
                        ' With 是否纠偏 on, mainBuf is read as 图片宽度 × 3 bytes per row.
                        DelBackColor2(mainBuf, 图片宽度, 图片高度)
                        CAM1_img = New Bitmap(图片宽度, 图片高度, 图片宽度 * 3, PixelFormat.Format24bppRgb, getptr(mainBuf))
                    End If


                Else
                    ' Same size table as the grey paths, but 2592 and 1600 are arranged
                    ' differently below.
                    If myMainCam.maxWidth = 3264 Then
                        Dim kk As String = width12or13 & "*" & heigh12or13
                        ' This is the same And/OrElse pairing as in the grey path for the kk and
                        ' 3672*2856 texts.
                        If ComboBox主头分辨率.Text = kk And (Not Config.是否纠偏) OrElse ComboBox主头分辨率.Text = "3672*2856" And (Not Config.是否纠偏) Then
                            If is1200 Or is1300 Then
                                If ComboBox主头分辨率.Text = "3672*2856" Then
                                    If RoateCount = 0 Or RoateCount = 2 Then
                                        ' The full colour frame is 3672 × 2856 × 3 = 31,461,696
                                        ' bytes of insertBuf.
                                        DelBackColor2(insertBuf, 3672, 2856)
                                        CAM1_img = New Bitmap(3672, 2856, 3672 * 3, PixelFormat.Format24bppRgb, getptr(insertBuf))
                                    End If
                                    If RoateCount = 1 Or RoateCount = 3 Then
                                        ' The rotated rows are 2856 × 3 = 8568 bytes.
                                        DelBackColor2(insertBuf, 2856, 3672)
                                        CAM1_img = New Bitmap(2856, 3672, 2856 * 3, PixelFormat.Format24bppRgb, getptr(insertBuf))
                                    End If
                                Else
                                    If RoateCount = 0 Or RoateCount = 2 Then
                                        ' The field-based size gives rows of width12or13 × 3
                                        ' bytes.
                                        DelBackColor2(insertBuf, width12or13, heigh12or13)
                                        CAM1_img = New Bitmap(width12or13, heigh12or13, width12or13 * 3, PixelFormat.Format24bppRgb, getptr(insertBuf))
                                    End If
                                    If RoateCount = 1 Or RoateCount = 3 Then
                                        ' When rotated, heigh12or13 × 3 is the row length.
                                        DelBackColor2(insertBuf, heigh12or13, width12or13)
                                        CAM1_img = New Bitmap(heigh12or13, width12or13, heigh12or13 * 3, PixelFormat.Format24bppRgb, getptr(insertBuf))
                                    End If
                                End If


                            Else
                                ' Without is1200 or is1300, the fixed 3672 × 2856 colour size is
                                ' used.
                                If RoateCount = 0 Or RoateCount = 2 Then
                                    DelBackColor2(insertBuf, 3672, 2856)
                                    CAM1_img = New Bitmap(3672, 2856, 3672 * 3, PixelFormat.Format24bppRgb, getptr(insertBuf))
                                End If
                                If RoateCount = 1 Or RoateCount = 3 Then
                                    DelBackColor2(insertBuf, 2856, 3672)
                                    CAM1_img = New Bitmap(2856, 3672, 2856 * 3, PixelFormat.Format24bppRgb, getptr(insertBuf))
                                End If
                            End If

                        Else
                            ' Any other text, or 是否纠偏 on, runs DelBackColor2 on mainBuf.
                            DelBackColor2(mainBuf, 图片宽度, 图片高度)
                            CAM1_img = New Bitmap(图片宽度, 图片高度, 图片宽度 * 3, PixelFormat.Format24bppRgb, getptr(mainBuf))
                        End If
                    ElseIf myMainCam.maxWidth = 4208 Then
                        ' This is the same two-text test as the 4208 grey case.
                        If ComboBox主头分辨率.Text = "4896*3672" And (Not Config.是否纠偏) OrElse ComboBox主头分辨率.Text = "4640*3452" And (Not Config.是否纠偏) Then
                            If ComboBox主头分辨率.Text = "4896*3672" Then
                                If RoateCount = 0 Or RoateCount = 2 Then
                                    ' Rows are 4896 × 3 = 14688 bytes.
                                    DelBackColor2(insertBuf, 4896, 3672)
                                    CAM1_img = New Bitmap(4896, 3672, 4896 * 3, PixelFormat.Format24bppRgb, getptr(insertBuf))
                                End If
                                If RoateCount = 1 Or RoateCount = 3 Then
                                    ' The rotated rows are 3672 × 3 = 11016 bytes.
                                    DelBackColor2(insertBuf, 3672, 4896)
                                    CAM1_img = New Bitmap(3672, 4896, 3672 * 3, PixelFormat.Format24bppRgb, getptr(insertBuf))
                                End If
                            Else
                                If RoateCount = 0 Or RoateCount = 2 Then
                                    ' Rows are 4640 × 3 = 13920 bytes.
                                    DelBackColor2(insertBuf, 4640, 3452)
                                    CAM1_img = New Bitmap(4640, 3452, 4640 * 3, PixelFormat.Format24bppRgb, getptr(insertBuf))
                                End If
                                If RoateCount = 1 Or RoateCount = 3 Then
                                    ' The rotated rows are 3452 × 3 = 10356 bytes.
                                    DelBackColor2(insertBuf, 3452, 4640)
                                    CAM1_img = New Bitmap(3452, 4640, 3452 * 3, PixelFormat.Format24bppRgb, getptr(insertBuf))
                                End If
                            End If
                        Else
                            ' Any other text, or 是否纠偏 on, reads mainBuf.
                            DelBackColor2(mainBuf, 图片宽度, 图片高度)
                            CAM1_img = New Bitmap(图片宽度, 图片高度, 图片宽度 * 3, PixelFormat.Format24bppRgb, getptr(mainBuf))
                        End If
                    ElseIf myMainCam.maxWidth = 4608 Then
                        ' Index 0 with 是否纠偏 off reads insertBuf. Any other case reads mainBuf.
                        If Not (ComboBox主头分辨率.SelectedIndex = 0 And (Not Config.是否纠偏)) Then
                            DelBackColor2(mainBuf, 图片宽度, 图片高度)
                            CAM1_img = New Bitmap(图片宽度, 图片高度, 图片宽度 * 3, PixelFormat.Format24bppRgb, getptr(mainBuf))
                        Else
                            If RoateCount = 0 Or RoateCount = 2 Then
                                ' Rows are 5152 × 3 = 15456 bytes, and the whole frame is
                                ' 60,092,928 bytes.
                                DelBackColor2(insertBuf, 5152, 3888)
                                CAM1_img = New Bitmap(5152, 3888, 5152 * 3, PixelFormat.Format24bppRgb, getptr(insertBuf))
                            End If
                            If RoateCount = 1 Or RoateCount = 3 Then
                                ' The rotated rows are 3888 × 3 = 11664 bytes.
                                DelBackColor2(insertBuf, 3888, 5152)
                                CAM1_img = New Bitmap(3888, 5152, 3888 * 3, PixelFormat.Format24bppRgb, getptr(insertBuf))
                            End If
                        End If
                    ElseIf myMainCam.maxWidth = 2592 Then
                        ' Unlike the grey and black-and-white paths, 2592 is matched here by width
                        ' alone. is500to800 and is500to1000 are not checked.
                        If Not ((ComboBox主头分辨率.Text = "3264*2448" And (Not Config.是否纠偏)) OrElse (ComboBox主头分辨率.Text = "3672*2856" And (Not Config.是否纠偏))) Then
                            DelBackColor2(mainBuf, 图片宽度, 图片高度)
                            CAM1_img = New Bitmap(图片宽度, 图片高度, 图片宽度 * 3, PixelFormat.Format24bppRgb, getptr(mainBuf))
                        Else
                            ' "3672*2856" takes the larger size, and the Else is "3264*2448".
                            If ComboBox主头分辨率.Text = "3672*2856" Then
                                If RoateCount = 0 Or RoateCount = 2 Then
                                    DelBackColor2(insertBuf, 3672, 2856)
                                    CAM1_img = New Bitmap(3672, 2856, 3672 * 3, PixelFormat.Format24bppRgb, getptr(insertBuf))
                                End If
                                If RoateCount = 1 Or RoateCount = 3 Then
                                    DelBackColor2(insertBuf, 2856, 3672)
                                    CAM1_img = New Bitmap(2856, 3672, 2856 * 3, PixelFormat.Format24bppRgb, getptr(insertBuf))
                                End If
                            Else
                                If RoateCount = 0 Or RoateCount = 2 Then
                                    ' Rows are 3264 × 3 = 9792 bytes.
                                    DelBackColor2(insertBuf, 3264, 2448)
                                    CAM1_img = New Bitmap(3264, 2448, 3264 * 3, PixelFormat.Format24bppRgb, getptr(insertBuf))
                                End If
                                If RoateCount = 1 Or RoateCount = 3 Then
                                    ' The rotated rows are 2448 × 3 = 7344 bytes.
                                    DelBackColor2(insertBuf, 2448, 3264)
                                    CAM1_img = New Bitmap(2448, 3264, 2448 * 3, PixelFormat.Format24bppRgb, getptr(insertBuf))
                                End If
                            End If
                        End If

                    ElseIf myMainCam.maxWidth = 3840 Then
                        ' Index 0 or 1 with 是否纠偏 off reads insertBuf.
                        If Not ((ComboBox主头分辨率.SelectedIndex = 0 And (Not Config.是否纠偏)) Or (ComboBox主头分辨率.SelectedIndex = 1 And (Not Config.是否纠偏))) Then
                            DelBackColor2(mainBuf, 图片宽度, 图片高度)
                            CAM1_img = New Bitmap(图片宽度, 图片高度, 图片宽度 * 3, PixelFormat.Format24bppRgb, getptr(mainBuf))
                        Else
                            If RoateCount = 0 Or RoateCount = 2 Then
                                If ComboBox主头分辨率.SelectedIndex = 0 Then
                                    ' Rows are 4480 × 3 = 13440 bytes.
                                    DelBackColor2(insertBuf, 4480, 3360)
                                    CAM1_img = New Bitmap(4480, 3360, 4480 * 3, PixelFormat.Format24bppRgb, getptr(insertBuf))
                                Else
                                    ' Index 1 uses the field-based size, with rows of width12or13
                                    ' × 3 bytes.
                                    DelBackColor2(insertBuf, width12or13, heigh12or13)
                                    CAM1_img = New Bitmap(width12or13, heigh12or13, width12or13 * 3, PixelFormat.Format24bppRgb, getptr(insertBuf))
                                End If

                            End If
                            If RoateCount = 1 Or RoateCount = 3 Then
                                If ComboBox主头分辨率.SelectedIndex = 0 Then
                                    ' The rotated rows are 3360 × 3 = 10080 bytes.
                                    DelBackColor2(insertBuf, 3360, 4480)
                                    CAM1_img = New Bitmap(3360, 4480, 3360 * 3, PixelFormat.Format24bppRgb, getptr(insertBuf))
                                Else
                                    ' Index 1 rotated gives rows of heigh12or13 × 3 bytes.
                                    DelBackColor2(insertBuf, heigh12or13, width12or13)
                                    CAM1_img = New Bitmap(heigh12or13, width12or13, heigh12or13 * 3, PixelFormat.Format24bppRgb, getptr(insertBuf))
                                End If

                            End If
                        End If
                    Else '500万像素 （这个地方根据采集卡的大图片宽度来判断，如果是1200、1300像素的大图片，那么则为2592）
                        ' In the colour path, 1600 is handled inside this fallback: index 0
                        ' without 是否纠偏 gives 2000*1600 from insertBuf. Every other width not
                        ' matched above uses mainBuf.
                        If myMainCam.maxWidth = 1600 And (Not Config.是否纠偏) Then
                            ' Index 0 selects 2000 × 1600. Other indices, including −1, fall to
                            ' mainBuf below.
                            If ComboBox主头分辨率.SelectedIndex = 0 Then
                                If RoateCount = 0 Or RoateCount = 2 Then
                                    ' Rows are 2000 × 3 = 6000 bytes.
                                    DelBackColor2(insertBuf, 2000, 1600)
                                    CAM1_img = New Bitmap(2000, 1600, 2000 * 3, PixelFormat.Format24bppRgb, getptr(insertBuf))
                                End If
                                If RoateCount = 1 Or RoateCount = 3 Then
                                    ' The rotated rows are 1600 × 3 = 4800 bytes.
                                    DelBackColor2(insertBuf, 1600, 2000)
                                    CAM1_img = New Bitmap(1600, 2000, 1600 * 3, PixelFormat.Format24bppRgb, getptr(insertBuf))
                                End If
                            Else
                                ' At maxWidth 1600, any index other than 0 reads mainBuf.
                                DelBackColor2(mainBuf, 图片宽度, 图片高度)
                                CAM1_img = New Bitmap(图片宽度, 图片高度, 图片宽度 * 3, PixelFormat.Format24bppRgb, getptr(mainBuf))
                            End If
                        Else
                            ' This covers 是否纠偏 on, and every width matched by no case above.
                            DelBackColor2(mainBuf, 图片宽度, 图片高度)
                            CAM1_img = New Bitmap(图片宽度, 图片高度, 图片宽度 * 3, PixelFormat.Format24bppRgb, getptr(mainBuf))
                        End If

                    End If
                End If

                ' Reached only with isDelBackCol on, where CAM1_img was built from a buffer rather
                ' than from GetBmp.
                If Not GetBmp Is Nothing Then
                    ' In the colour path GetBmp is disposed only here. The branch without
                    ' isDelBackCol skips this block entirely.
                    GetBmp.Dispose()
                End If
            End If
        End If

        '下面是拍完照之后的图像处理，如切边、拆分等等（声音在最后面执行）
        If JoinInMainCam = 0 Then '不拼接
            ' With 是否纠偏 on, 纠偏拍照 runs instead of followUpPro, not in addition to it.
            If Not Config.是否纠偏 Then
                ' An unjoined shot without 是否纠偏 goes straight to followUpPro.
                followUpPro()
            Else
                '如果是纠偏，单独处理
                纠偏拍照()
            End If

        ElseIf CheckBox打开副摄像头.Checked Then
            ' Joining runs only when the second camera checkbox is on; with it off, the branch
            ' below treats the shot as unjoined. A JoinInMainCam value other than 1, 2 or 3 runs
            ' neither followUpPro nor 纠偏拍照.
            If JoinInMainCam = 1 Then
                ' Panel coordinates are turned into image pixels with one factor for both axes,
                ' the larger of the two ratios. Example: a 3264 × 2448 camera in an 816 × 700
                ' panel gives xszb 4.0 and yszb about 3.5, so 4.0 is used.
                Dim yszb As Double = myMainCam.height / Panel11.Height

                ' xszb is the horizontal ratio. It replaces yszb when larger, so yszb ends up as
                ' the single scale for both axes.
                Dim xszb As Double = myMainCam.width / Panel11.Width

                If yszb < xszb Then
                    yszb = xszb
                End If
                ' imgsec is the same object as secIMG, not a copy. It is drawn here but not
                ' disposed.
                Dim imgsec As Bitmap = secIMG
                '将副摄像头图像覆盖到主图之上
                Dim newImg As Bitmap = New Bitmap(CAM1_img.Width, CAM1_img.Height)
                ' CAM1_img can be 8bpp indexed from the grey paths, and Graphics.FromImage does
                ' not accept indexed formats. So the overlay is drawn on a new Bitmap, which
                ' defaults to 32bpp ARGB, with the main image copied in first.
                Dim gr As Graphics = Graphics.FromImage(newImg)
                ' The main image is drawn first, so the second image, drawn next, lands on top of
                ' it.
                gr.DrawImage(CAM1_img, 0, 0)
                ' A negative 图片起始X is added back through i, and a negative 图片起始Y through k. Zero
                ' or positive start values add nothing.
                If 图片起始X >= 0 Then
                    ' A start of zero or more needs no offset.
                    i = 0
                Else
                    ' A negative start is negated, so 图片起始X −20 gives i = 20.
                    i = -图片起始X
                End If
                If 图片起始Y >= 0 Then
                    ' A start of zero or more needs no vertical offset.
                    k = 0
                Else
                    ' The vertical offset k is built in the same way, from 图片起始Y.
                    k = -图片起始Y
                End If
                ' Example: secCamLeft 500, Panel11.Left 100, i 20 and yszb 4 place the second
                ' image at x = (500 − 100 − 20) × 4 = 1520.
                gr.DrawImage(imgsec, CInt(Math.Round((Config.secCamLeft - Panel11.Left - i) * yszb)), CInt(Math.Round((Config.secCamTop - Panel11.Top - k) * yszb)))
                ' gr is released before the old CAM1_img is disposed, and all drawing into newImg
                ' is finished by then.
                gr.Dispose()
                ' The old CAM1_img is disposed only after it has been drawn into newImg, which
                ' takes its place.
                CAM1_img.Dispose()
                ' CAM1_img now holds the new 32bpp image, whatever format the colour setting
                ' produced.
                CAM1_img = newImg
                ' Overlay mode always ends in followUpPro, even with 是否纠偏 on.
                followUpPro()
            ElseIf JoinInMainCam = 2 Then
                主副图像合并函数(1)
            ElseIf JoinInMainCam = 3 Then
                主副图像合并函数(2)
            End If
        Else
            ' With the second camera off, 是否纠偏 decides between followUpPro and 纠偏拍照, as in the
            ' unjoined case.
            If Not Config.是否纠偏 Then
                followUpPro()
            Else
                '如果是纠偏，单独处理
                纠偏拍照()
            End If
        End If

        ' Runs on every path past the first check, after all image handling. Play defaults to
        ' background mode and returns at once; without snap.wav there is simply no sound.
        If Config.addSound = 1 Then
            ' The path is built from the program's own folder, not from the working directory.
            If File.Exists(My.Application.Info.DirectoryPath + "\snap.wav") Then
                My.Computer.Audio.Play(My.Application.Info.DirectoryPath + "\snap.wav")
            End If
        End If



    End Sub
End Class
