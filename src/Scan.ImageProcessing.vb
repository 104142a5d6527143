' Handles image work for the scanning form: mapping points between the zoomed, panned preview and
' image pixels; switching ID-card mode; merging the main and secondary camera frames into one
' saved file; mirroring; and whitening dark borders. 主副图像合并函数 composes the two frames, then runs
' optional direction check and watermark, builds a file name from Config, writes the file, and
' adds a thumbnail to ImageList1 and ListView1. The coordinate helpers share 图片起始X, 图片起始Y, 放大倍数,
' ImgWidth and ImgHeight with the rest of the form. 纠边黑边补白 works on the shared byte buffer
' quiseBuf, which must be large enough for the locked image.
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D
Imports System.Runtime.InteropServices
Imports System.Text

Partial Public Class Scan
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Has no Handles clause, so it runs only where it is attached elsewhere; it passes bufo and 0
    ''' on to 主头处理.
    ''' </summary>
    Public Sub 主头数据处理(ByVal sender As System.Object, ByVal e As System.EventArgs)

        主头处理(bufo, 0)

    End Sub

    ''' <summary>
    ''' Turns a point on the preview into image pixel coordinates, in place. Directions 0 and 2 use
    ''' the image as is; 1 and 3 swap width and height for a picture turned a quarter turn. Any
    ''' other direction leaves x and y unchanged.
    ''' </summary>
    Private Sub 坐标变换(ByRef x As Integer, ByRef y As Integer, ByVal 方向 As Integer)
        If 方向 = 0 Or 方向 = 2 Then
            Dim left As Integer
            Dim top As Integer
            ' left and top are where the image origin sits on the preview: a non-negative start is
            ' scaled by zoom and negated, while a negative start is only negated, without scaling.
            If 图片起始X >= 0 Then
                left = CInt(0 - 图片起始X * 放大倍数 / 100)
            Else
                left = 0 - 图片起始X
            End If
            If 图片起始Y >= 0 Then
                top = CInt(0 - 图片起始Y * 放大倍数 / 100)
            Else
                top = 0 - 图片起始Y
            End If

            Dim x1 As Integer
            Dim y1 As Integer
            Dim cx As Integer
            Dim cy As Integer

            ' cx and cy are the displayed size. Example: ImgWidth 2000, zoom 50 and 图片起始X 100 give
            ' left -50 and cx 1000, so preview x 450 maps to (500 * 2000) / 1000 = 1000. CInt
            ' rounds halves to even.
            cx = CInt(ImgWidth * 放大倍数 / 100)
            cy = CInt(ImgHeight * 放大倍数 / 100)
            x1 = CInt(((x - left) * ImgWidth) / cx)
            y1 = CInt(((y - top) * ImgHeight) / cy)

            ' Clamping keeps the result inside 0..ImgWidth-1 and 0..ImgHeight-1, so clicks outside
            ' the picture land on its nearest edge.
            If x1 < 0 Then
                x1 = 0
            End If

            If x1 > (ImgWidth - 1) Then
                x1 = ImgWidth - 1
            End If

            If y1 < 0 Then
                y1 = 0
            End If

            If y1 > (ImgHeight - 1) Then
                y1 = ImgHeight - 1
            End If

            x = x1
            y = y1
        ElseIf 方向 = 1 Or 方向 = 3 Then
            Dim left As Integer
            Dim top As Integer
            If 图片起始X >= 0 Then
                left = CInt(0 - 图片起始X * 放大倍数 / 100)
            Else
                left = 0 - 图片起始X
            End If
            If 图片起始Y >= 0 Then
                top = CInt(0 - 图片起始Y * 放大倍数 / 100)
            Else
                top = 0 - 图片起始Y
            End If
            Dim x1 As Integer
            Dim y1 As Integer
            Dim cx As Integer
            Dim cy As Integer

            ' For a turned picture the displayed width comes from ImgHeight and the height from
            ' ImgWidth, and the clamps below swap the same way.
            cx = CInt(ImgHeight * 放大倍数 / 100)
            cy = CInt(ImgWidth * 放大倍数 / 100)
            x1 = CInt(((x - left) * ImgHeight) / cx)
            y1 = CInt(((y - top) * ImgWidth) / cy)

            If x1 < 0 Then
                x1 = 0
            End If

            If x1 > (ImgHeight - 1) Then
                x1 = ImgHeight - 1
            End If

            If y1 < 0 Then
                y1 = 0
            End If

            If y1 > (ImgWidth - 1) Then
                y1 = ImgWidth - 1
            End If
            x = x1
            y = y1
        End If

    End Sub

    ''' <summary>
    ''' Goes the other way, from image pixels to preview position, and only for direction 0; other
    ''' directions leave x and y unchanged, and nothing is clamped.
    ''' </summary>
    Private Sub 坐标变换2(ByRef x As Integer, ByRef y As Integer, ByVal 方向 As Integer)

        If 方向 = 0 Then
            Dim left As Integer
            Dim top As Integer
            If 图片起始X >= 0 Then
                left = CInt(0 - 图片起始X * 放大倍数 / 100)
            Else
                left = 0 - 图片起始X
            End If
            If 图片起始Y >= 0 Then
                top = CInt(0 - 图片起始Y * 放大倍数 / 100)
            Else
                top = 0 - 图片起始Y
            End If
            Dim x1 As Integer
            Dim y1 As Integer
            Dim cx As Integer
            Dim cy As Integer

            ' With the figures above, image x 1000 gives -50 + 500 = 450, the same preview point
            ' that 坐标变换 maps back to 1000.
            cx = CInt(x * 放大倍数 / 100)
            cy = CInt(y * 放大倍数 / 100)
            x1 = left + cx
            y1 = top + cy

            x = x1
            y = y1

        End If
    End Sub

    ''' <summary>
    ''' Toggles ID-card mode, which captures two pictures stacked vertically and shows the
    ''' ShenFenZheng window beside this form.
    ''' </summary>
    Private Sub CheckBox身份证_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox身份证.CheckedChanged
        If CheckBox身份证.Checked = False Then
            ShenFenZheng.Close()
            ' The caption depends on the language list index 0 to 7; any other index leaves the
            ' caption as it was.
            If ComboBox语言.SelectedIndex = 0 Then
                Button主头拍照.Text = "拍照"
            ElseIf ComboBox语言.SelectedIndex = 1 Then
                Button主头拍照.Text = "拍照"
            ElseIf ComboBox语言.SelectedIndex = 2 Then
                Button主头拍照.Text = "Snap"
            ElseIf ComboBox语言.SelectedIndex = 3 Then
                Button主头拍照.Text = "撮る"
            ElseIf ComboBox语言.SelectedIndex = 4 Then
                Button主头拍照.Text = "photos"
            ElseIf ComboBox语言.SelectedIndex = 5 Then
                Button主头拍照.Text = "Foto"
            ElseIf ComboBox语言.SelectedIndex = 6 Then
                Button主头拍照.Text = "Snap"
            ElseIf ComboBox语言.SelectedIndex = 7 Then
                Button主头拍照.Text = "Snap"
            End If


            Label身份证间隔.Enabled = False
            TextBox身份证间距.Enabled = False
            Label身份证厘米.Enabled = False
            ' Puts auto-deskew back to the state saved in 上一次纠边 when the mode was switched on.
            If 上一次纠边 = True Then
                CheckBox自动纠偏.Checked = True
            Else
                CheckBox自动纠偏.Checked = False
            End If
            ' The four part images belong to ID-card mode and are released when the mode ends.
            If oneBmp IsNot Nothing Then
                oneBmp.Dispose()
            End If
            If twoBmp IsNot Nothing Then
                twoBmp.Dispose()
            End If
            If threeBmp IsNot Nothing Then
                threeBmp.Dispose()
            End If
            If fourBmp IsNot Nothing Then
                fourBmp.Dispose()
            End If
        Else
            ' Merge and QR modes are cleared first, and the layout is forced to vertical with two
            ' parts.
            CheckBox图像合并.Checked = False
            CheckBoxQR.Checked = False
            Label身份证间隔.Enabled = True
            TextBox身份证间距.Enabled = True
            Label身份证厘米.Enabled = True
            If ComboBox语言.SelectedIndex = 0 Then
                Button主头拍照.Text = "合并拍照"
            ElseIf ComboBox语言.SelectedIndex = 1 Then
                Button主头拍照.Text = "合併拍照"
            ElseIf ComboBox语言.SelectedIndex = 2 Then
                Button主头拍照.Text = "Snap"
            ElseIf ComboBox语言.SelectedIndex = 3 Then
                Button主头拍照.Text = "撮る"
            ElseIf ComboBox语言.SelectedIndex = 4 Then
                Button主头拍照.Text = "photos"
            ElseIf ComboBox语言.SelectedIndex = 5 Then
                Button主头拍照.Text = "Foto"
            ElseIf ComboBox语言.SelectedIndex = 6 Then
                Button主头拍照.Text = "Snap"
            ElseIf ComboBox语言.SelectedIndex = 7 Then
                Button主头拍照.Text = "Snap"
            End If

            CheckBox垂直.Checked = True
            CheckBox水平.Checked = False

            CheckBoxTwo.Checked = True
            CheckBoxFour.Checked = False

            上一次纠边 = CheckBox自动纠偏.Checked
            ' The user's own deskew setting was saved on the line before, because the mode forces
            ' deskew on; saving it after this line would always record True.
            CheckBox自动纠偏.Checked = True

            ShenFenZheng.Show()
            takePhotoCount = 0

            ' When the screen is wide enough for both windows, this form is centred in the space
            ' left of ShenFenZheng and that window sits just to its right. Otherwise ShenFenZheng
            ' is placed near the right edge of this form, on top.
            If Me.Width <= Screen.PrimaryScreen.WorkingArea.Width - ShenFenZheng.Width Then
                Me.Left = CInt((Screen.PrimaryScreen.WorkingArea.Width - ShenFenZheng.Width - Me.Width) / 2)
                Me.Top = CInt((Screen.PrimaryScreen.WorkingArea.Height - Me.Height) / 2)
                ShenFenZheng.Top = Me.Top + 25
                ShenFenZheng.Left = Me.Left + Me.Width + 1
                ShenFenZheng.TopMost = True
            Else
                ShenFenZheng.Top = Me.Top + 50
                ShenFenZheng.Left = Me.Width - ShenFenZheng.Width - 25
                ShenFenZheng.TopMost = True
            End If
        End If
    End Sub

    Private Sub 显示自动对焦按键()
        ToolStripButtonFocus.Visible = True
    End Sub

    ''' <summary>
    ''' Draws CAM1_img and secIMG onto one white canvas, then names, stores and lists the result.
    ''' secBmp is the secIMG object itself, not a copy.
    ''' </summary>
    Public Sub 主副图像合并函数(ByVal type As Integer)
        '1就是指水平
        '0就是指垂直
        Dim secBmp As Bitmap = secIMG
        Dim bm As Bitmap
        If type = 1 Then
            ' Horizontal example: a 2000x1500 main frame and a 640x480 second frame give a
            ' 2640x1500 canvas. Vertically they give 2000x1980.
            bm = New Bitmap(CAM1_img.Width + secBmp.Width, CAM1_img.Height)

        Else
            bm = New Bitmap(CAM1_img.Width, CAM1_img.Height + secBmp.Height)
        End If

        Dim g As Graphics = Graphics.FromImage(bm)

        g.Clear(Color.White)
        g.DrawImage(CAM1_img, 0, 0)
        If type = 1 Then
            ' The second frame is centred on the shared axis: at (2000, 510) in the horizontal
            ' example, or (680, 1500) vertically. A larger second frame gets a negative offset and
            ' is cut off.
            g.DrawImage(secBmp, CAM1_img.Width, CInt((CAM1_img.Height - secBmp.Height) / 2))
        Else
            g.DrawImage(secBmp, CInt((CAM1_img.Width - secBmp.Width) / 2), CAM1_img.Height)
        End If

        g.Dispose()

        '判断方向
        If Config.isCheckDir = 1 Then
            bm = CheckDirection(bm)
        End If

        If myMainCam.isWaterMark Then
            bm = ConfigWaterMark(bm)
        End If
        Dim BmpIndex As String = GetSuffix()
        Dim filename As String = ""
        Dim Fname As String = ""
        ' Config.命名方式 chooses the name: 1 prefix plus sequence suffix, 2 timestamp, 3 bar code, 4
        ' name typed in a dialog, 5 timestamp inside a date folder, 6 QR text. An empty code or
        ' name falls back to the timestamp.
        If Config.命名方式 = 1 Then
            If Config.命名规则 <> "" Then
                Fname = Config.命名规则 + "_" + BmpIndex
            Else
                Fname = BmpIndex
            End If
        ElseIf Config.命名方式 = 2 Then
            Fname = Format(Now(), "yyyyMMddHHmmssff")
        ElseIf Config.命名方式 = 3 Then
            Fname = BarCodeStr
            If Fname = "" Then
                Fname = Format(Now(), "yyyyMMddHHmmssff")
            Else
                ' When the same code repeats, a counter is added: "ABC", then "ABC_1", then
                ' "ABC_2". A different code resets the counter to 0 with no suffix. When FindChar
                ' returns True for the name, the timestamp is used instead.
                If Fname = BarString Then
                    BarCount += 1
                    BmpIndex = BarCount
                    Fname = Fname + "_" + BmpIndex
                Else
                    BarString = Fname
                    BarCount = 0
                End If
            End If

            If FindChar(Fname) = True Then
                Fname = Format(Now(), "yyyyMMddHHmmssff")
            End If
        ElseIf Config.命名方式 = 4 Then
            ' While WiseShoot or TimingShot is visible, no dialog is shown and the last name in
            ' InputFileName is reused, with the time added so each shot keeps its file.
            If (WiseShoot.Visible = False And TimingShot.Visible = False) Then
                InputFileName.ShowDialog()
            End If
            Fname = InputFileName.FileNameStr
            If Fname = "" Then
                Fname = Format(Now(), "yyyyMMddHHmmssff")
            ElseIf WiseShoot.Visible Or TimingShot.Visible Then
                Fname = Fname & "_" & Format(Now(), "yyyyMMddHHmmssff")
            End If
        ElseIf Config.命名方式 = 5 Then
            ' The date folder is created under the output directory and kept in Fname, so the
            ' saved path includes it. It is removed again only for the list caption.
            Dim tempdic As String = TextBox文件目录.Text & "\" & 当前日期
            If Dir(tempdic, vbDirectory) = "" Then
                MkDir(tempdic)
            End If

            Fname = 当前日期 & "\" & Format(Now(), "yyyyMMddHHmmssff")
        ElseIf Config.命名方式 = 6 Then
            '识别到的二维码字符串
            Fname = GetQRString(bm)
            If Fname = "" Then
                Fname = Format(Now(), "yyyyMMddHHmmssff")
            Else
                '两次保存二维码相同，在后面追加流水号，如_2
                If Fname = BarString Then
                    BarCount += 1
                    BmpIndex = BarCount
                    Fname = Fname + "_" + BmpIndex
                Else
                    BarString = Fname
                    BarCount = 0
                End If
            End If

            If FindChar(Fname) = True Then
                Fname = Format(Now(), "yyyyMMddHHmmssff")
            End If
        End If

        Dim dirstr As String = ""
        ' When both the custom folder and the ID-number folder apply, the ID-number folder wins
        ' because it is assigned later. An empty text leaves dirstr empty, so files go to the
        ' output directory.
        If CheckBox定义文件夹.Checked Then
            Dim a As String = TextBox定义文件夹.Text
            If a.Length > 0 Then
                dirstr = "\" & a
                Dim da As String = TextBox文件目录.Text & dirstr
                If Dir(da, vbDirectory) = "" Then
                    MkDir(da)
                End If
            End If
        End If

        If 身份证号码文件夹 = True Then
            Dim a As String = 身份证.GetCardMessage(1)
            If a.Length > 0 Then
                dirstr = "\" & a
                Dim da As String = TextBox文件目录.Text & dirstr
                If Dir(da, vbDirectory) = "" Then
                    MkDir(da)
                End If
            End If
        End If
        建日期文件夹(dirstr)
        ' The DPI is set before multiPDFpPro receives the bitmap, so that step sees the configured
        ' resolution too.
        If bm IsNot Nothing Then
            bm.SetResolution(Config.XDPI, Config.YDPI)
        End If
        multiPDFpPro(Fname, bm)


        ' A file is written only when sources are kept or PDF combining is off. The type index
        ' maps 0 bmp, 1 jpg, 2 tif, 3 pdf, 4 png, 5 gif; any other index writes nothing, but still
        ' adds a thumbnail.
        If CheckBox保留素材.Checked Or (multiPDFCombine = False) Then
            '保存图片
            If ComboBox文件类型.SelectedIndex = 1 Then
                Fname = Fname + ".jpg"
                filename = TextBox文件目录.Text + dirstr + "\" + Fname
                Dim ep As New EncoderParameters
                ep.Param(0) = New EncoderParameter(Imaging.Encoder.Quality, CLng(Config.图像质量))
                Dim ici As ImageCodecInfo = Nothing
                '取得系统的表格式编码信息
                Dim ImageEncoders() As ImageCodecInfo = ImageCodecInfo.GetImageEncoders()
                ' Picks the JPEG codec by its MIME type so the quality value from Config can be
                ' passed in the encoder parameters.
                For Each x As ImageCodecInfo In ImageEncoders
                    '检测出得到当前文件格式参数
                    If (x.MimeType = "image/jpeg") Then
                        ici = x
                    End If
                Next

                If filename <> "" Or ici IsNot Nothing Then
                    bm.SetResolution(Config.XDPI, Config.YDPI)
                    bm.Save(filename, ici, ep)
                End If

            ElseIf ComboBox文件类型.SelectedIndex = 0 Then
                Fname = Fname + ".bmp"
                filename = TextBox文件目录.Text + dirstr + "\" + Fname
                bm.SetResolution(Config.XDPI, Config.YDPI)
                bm.Save(filename, Imaging.ImageFormat.Bmp)
            ElseIf ComboBox文件类型.SelectedIndex = 2 Then
                Fname = Fname + ".tif"
                filename = TextBox文件目录.Text + dirstr + "\" + Fname
                bm.SetResolution(Config.XDPI, Config.YDPI)
                bm.Save(filename, Imaging.ImageFormat.Tiff)
            ElseIf ComboBox文件类型.SelectedIndex = 3 Then
                Fname = Fname + ".pdf"
                filename = TextBox文件目录.Text + dirstr + "\" + Fname
                '导出pdf
                导出PDF函数(filename, bm)
                PdfEncrypt(filename)

            ElseIf ComboBox文件类型.SelectedIndex = 4 Then
                Fname = Fname + ".png"
                filename = TextBox文件目录.Text + dirstr + "\" + Fname
                bm.SetResolution(Config.XDPI, Config.YDPI)
                bm.Save(filename, Imaging.ImageFormat.Png)
            ElseIf ComboBox文件类型.SelectedIndex = 5 Then
                Fname = Fname + ".gif"
                filename = TextBox文件目录.Text + dirstr + "\" + Fname
                bm.SetResolution(Config.XDPI, Config.YDPI)
                bm.Save(filename, Imaging.ImageFormat.Gif)
            End If

            ' The QR text is read from the merged bitmap, before the bitmap is disposed below.
            If CheckBoxQR.Checked Then
                qr.TextBox1.Text = GetQRString(bm)
                qr.Show()
                qr.Focus()
            End If
            ' Any exception in the thumbnail or OCR step is shown and caught, so the bitmaps below are
            ' still disposed.
            Try

                '增加缩略图
                If isShotOcr Then
                    ' isShotOcr is cleared at once, so it applies to one capture only. Under OCR
                    ' the thumbnail is added only when Config says to keep the picture, but OCR
                    ' runs on the file in either case.
                    isShotOcr = False
                    If Config.OCR是否保存图片 = 1 Then
                        Dim img As Bitmap = GenThumbnail(bm)
                        ImageList1.Images.Add(img)
                        If Config.命名方式 = 5 Then
                            Fname = Replace(Fname, 当前日期 & "\", "")
                        End If
                        ' The item's image index is the item count before adding, which matches
                        ' the image just added only while ImageList1 and ListView1 stay in step.
                        ' Name holds the full path, and the text shows the file name.
                        ListView1.Items.Add(Fname, ListView1.Items.Count)
                        ListView1.Items(ListView1.Items.Count - 1).Name = filename
                        ListView1.Items(ListView1.Items.Count - 1).EnsureVisible()
                    End If
                    OcrRisdu(filename, Config.文件格式OCRIndex)

                Else
                    Dim img As Bitmap = GenThumbnail(bm)
                    ImageList1.Images.Add(img)
                    If Config.命名方式 = 5 Then
                        Fname = Replace(Fname, 当前日期 & "\", "")
                    End If
                    ListView1.Items.Add(Fname, ListView1.Items.Count)
                    ListView1.Items(ListView1.Items.Count - 1).Name = filename
                    ListView1.Items(ListView1.Items.Count - 1).EnsureVisible()
                End If
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try

            ' Disposing secBmp disposes the shared secIMG, so a fresh secondary frame must be set
            ' before the next merge.
            bm.Dispose()
            If secBmp IsNot Nothing Then
                secBmp.Dispose()
            End If
            If bm IsNot Nothing Then
                bm.Dispose()
            End If
            ' The sequence suffix advances only in the branch where a file may be written.
            UpdateSuffix()
        Else
            bm.Dispose()
            If secBmp IsNot Nothing Then
                secBmp.Dispose()
            End If
            If bm IsNot Nothing Then
                bm.Dispose()
            End If
        End If


    End Sub


    ''' <summary>
    ''' Mirrors the picture in place and returns the bitmap it worked on.
    ''' </summary>
    Public Function BitmapMirror(ByVal mbmp As Bitmap) As Bitmap

        '简化了对图像的处理过程。

        Dim bmData As BitmapData
        Dim Stride As Integer

        '图片宽度
        Dim Width As Integer = mbmp.Width

        '图片高度
        Dim Height As Integer = mbmp.Height

        Dim Scan0 As IntPtr
        'LockBits方法锁定此 Bitmap 对象的像素数据，并将指定的图片锁定在内存中。三个参数 rec 是 Rectangle 结构，它指定要锁定的矩形区域；
        'flags 是 ImageLockMode 枚举的成员，它指定如何访问该像素数据；format 是 PixelFormat 枚举的成员，
        '它指定该像素数据的格式。
        ' ReadWrite: the rows are mirrored in place, and writes through a ReadOnly lock may be dropped.
        ' libgdiplus cannot lock an 8bpp (grey or black-and-white) photo as 24bpp, so such a photo
        ' is mirrored in a 32bpp copy.
        If mbmp.PixelFormat = PixelFormat.Format8bppIndexed Then mbmp = New Bitmap(mbmp)
        bmData = mbmp.LockBits(New Rectangle(0, 0, mbmp.Width, mbmp.Height), ImageLockMode.ReadWrite, PixelFormat.Format24bppRgb)

        'PixelFormat枚举为每个颜色数据指定格式。Format24bppRgb表明一个颜色数据用24位表示：其中red, green,
        'blue各用8位。

        Stride = bmData.Stride
        'Scan0获取或设置数组第一行第一个元素的地址。

        Scan0 = bmData.Scan0

        Dim cNum As Integer

        cNum = mbmp.Height * Stride - 1

        ' BitmapMirrorData gets the raw 24-bit buffer through Scan0 with the image size. The lock
        ' must stay in place until it returns, because UnlockBits writes the buffer back.
        BitmapMirrorData(Scan0, Width, Height, 1)


        'Release the resources.
        mbmp.UnlockBits(bmData)

        ' Returns the same instance it was given (the copy for an 8bpp one).
        Return mbmp
    End Function

    ''' <summary>
    ''' Whitens dark borders. For each column from top and bottom, and each row from left and right,
    ''' it finds where the picture starts, records a limit, and then paints everything outside that
    ''' limit white.
    ''' </summary>
    Public Function 纠边黑边补白(ByVal mbmp As Bitmap) As Bitmap

        '图片宽度
        Dim Width As Integer = mbmp.Width

        '图片高度
        Dim Height As Integer = mbmp.Height

        Dim bmData As BitmapData
        Dim Stride As Integer

        'Scan0 := BitmapData.Scan0
        Dim Scan0 As IntPtr

        Dim cNum As Integer

        ' 黑边的范围阀值
        Dim 阀值 As Integer = 80
        '黑边占用的范围（也可以采用百分比表示）
        Dim hbwidth As Integer = 5
        ' Each recorded edge takes three entries (limit, row or column index, side 0 top, 1 left,
        ' 2 bottom, 3 right). Every row and column gets one record per side, so 6 * (Width +
        ' Height) entries are written.
        Dim hb(6 * (Width + Height)) As Integer
        ' hb_NUM is the next free slot in hb and grows by three per record, so it is always a
        ' multiple of three.
        Dim hb_NUM As Integer
        hb_NUM = 0

        Dim i As Long
        Dim j As Long
        Dim k As Long
        Dim l As Long
        Dim m As Long
        Dim n As Long
        Dim RR As Integer
        Dim GG As Integer
        Dim BB As Integer
        Dim D As Integer

        Dim ss As Integer

        ' Locking as Format24bppRgb gives three bytes per pixel, which all offsets below assume.
        ' ReadWrite, as the whitened copy is written back through this lock.
        bmData = mbmp.LockBits(New Rectangle(0, 0, mbmp.Width, mbmp.Height), ImageLockMode.ReadWrite, PixelFormat.Format24bppRgb)
        Stride = bmData.Stride
        Scan0 = bmData.Scan0
        cNum = mbmp.Height * Stride - 1

        ' The pixels are copied into the shared quiseBuf, which must hold at least Height * Stride
        ' - 1 bytes, or Marshal.Copy fails.
        System.Runtime.InteropServices.Marshal.Copy(Scan0, quiseBuf, 0, cNum)

        '上
        For i = 0 To Width - 1
            ' ss counts bright pixels met so far in this column and is never reset, so the bright
            ' pixels need not be next to each other.
            ss = 0
            For j = 0 To Height - 1
                BB = quiseBuf(j * Stride + i * 3 + 0)
                GG = quiseBuf(j * Stride + i * 3 + 1)
                RR = quiseBuf(j * Stride + i * 3 + 2)
                ' Both channel orders weigh the first byte by 3, the second by 6 and the third by
                ' 1. Bytes 100, 90, 80 give (300 + 540 + 80) / 10 = 92, above the threshold of 80.
                D = (BB * 3 + GG * 6 + RR) / 10
                ' A column that reaches its last row without six bright pixels gets the limit
                ' Height - 4, so all but its last four rows are whitened.
                If j = Height - 1 Then
                    hb(hb_NUM) = j - hbwidth + 2
                    hb_NUM = hb_NUM + 1
                    hb(hb_NUM) = i
                    hb_NUM = hb_NUM + 1
                    hb(hb_NUM) = 0
                    hb_NUM = hb_NUM + 1
                    Exit For
                End If

                If D > 阀值 Then

                    ss = ss + 1
                    If ss > hbwidth Then
                        ' The sixth bright pixel ends the scan. If rows 0 to 9 are dark and row 10
                        ' onward is bright, that pixel is at row 15 and the limit is 12, so rows 0
                        ' to 11 are whitened.
                        hb(hb_NUM) = j - hbwidth + 2
                        hb_NUM = hb_NUM + 1
                        hb(hb_NUM) = i
                        hb_NUM = hb_NUM + 1
                        hb(hb_NUM) = 0
                        hb_NUM = hb_NUM + 1
                        Exit For

                    End If
                End If
            Next j
        Next i

        '左
        For i = 0 To Height - 1
            ss = 0
            ' The same scan along each row from the left, recording column limits with side 1.
            For j = 0 To Width - 1
                RR = quiseBuf(i * Stride + j * 3 + 0)
                GG = quiseBuf(i * Stride + j * 3 + 1)
                BB = quiseBuf(i * Stride + j * 3 + 2)
                D = (RR * 3 + GG * 6 + BB) / 10

                If j = Width - 1 Then
                    hb(hb_NUM) = j - hbwidth + 2
                    hb_NUM = hb_NUM + 1
                    hb(hb_NUM) = i
                    hb_NUM = hb_NUM + 1
                    hb(hb_NUM) = 1

                    hb_NUM = hb_NUM + 1
                    Exit For
                End If

                If D > 阀值 Then
                    ss = ss + 1

                    If ss > hbwidth Then


                        hb(hb_NUM) = j - hbwidth + 2
                        hb_NUM = hb_NUM + 1
                        hb(hb_NUM) = i
                        hb_NUM = hb_NUM + 1
                        hb(hb_NUM) = 1

                        hb_NUM = hb_NUM + 1
                        Exit For

                    End If
                End If
            Next j
        Next i

        '下

        For i = 0 To Width - 1
            ss = 0
            ' Scans each column upward from the bottom; the limit is j + 3, and rows from the last
            ' one down to that limit are whitened.
            For j = Height - 1 To 0 Step -1

                BB = quiseBuf(j * Stride + i * 3 + 0)
                GG = quiseBuf(j * Stride + i * 3 + 1)
                RR = quiseBuf(j * Stride + i * 3 + 2)
                D = (BB * 3 + GG * 6 + RR) / 10
                If j = 0 Then

                    ' A column with too few bright pixels from below gets the limit 3, so every
                    ' row from 3 downward is whitened.
                    hb(hb_NUM) = j + hbwidth - 2
                    hb_NUM = hb_NUM + 1
                    hb(hb_NUM) = i
                    hb_NUM = hb_NUM + 1
                    hb(hb_NUM) = 2

                    hb_NUM = hb_NUM + 1
                    Exit For
                End If

                If D > 阀值 Then

                    ss = ss + 1
                    If ss > hbwidth Then

                        hb(hb_NUM) = j + hbwidth - 2
                        hb_NUM = hb_NUM + 1
                        hb(hb_NUM) = i
                        hb_NUM = hb_NUM + 1
                        hb(hb_NUM) = 2

                        hb_NUM = hb_NUM + 1
                        Exit For

                    End If


                End If
            Next j
        Next i

        ' 右
        For i = 0 To Height - 1
            ss = 0
            ' The same upward-style scan along each row from the right, with side 3 and limit j +
            ' 3.
            For j = Width - 1 To 0 Step -1

                RR = quiseBuf(i * Stride + j * 3 + 0)
                GG = quiseBuf(i * Stride + j * 3 + 1)
                BB = quiseBuf(i * Stride + j * 3 + 2)
                D = (RR * 3 + GG * 6 + BB) / 10

                If j = 0 Then

                    hb(hb_NUM) = j + hbwidth - 2
                    hb_NUM = hb_NUM + 1
                    hb(hb_NUM) = i
                    hb_NUM = hb_NUM + 1
                    hb(hb_NUM) = 3

                    hb_NUM = hb_NUM + 1
                    Exit For

                End If
                If D > 阀值 Then
                    ss = ss + 1
                    If ss > hbwidth Then

                        hb(hb_NUM) = j + hbwidth - 2
                        hb_NUM = hb_NUM + 1
                        hb(hb_NUM) = i
                        hb_NUM = hb_NUM + 1
                        hb(hb_NUM) = 3

                        hb_NUM = hb_NUM + 1
                        Exit For
                    End If
                End If
            Next j
        Next i

        ' Painting starts only after all four scans, so no scan sees white written for another
        ' side. BB, GG and RR are reused here as limit, line index and side.
        For m = 0 To hb_NUM / 3 - 1
            BB = hb((m * 3))
            GG = hb((m * 3) + 1)
            RR = hb((m * 3) + 2)
            If (RR = 0) Then

                ' The limit is exclusive: a top limit of 12 whitens rows 0 to 11 of column GG.
                For i = 0 To BB - 1
                    quiseBuf(i * Stride + GG * 3) = 255
                    quiseBuf(i * Stride + GG * 3 + 1) = 255
                    quiseBuf(i * Stride + GG * 3 + 2) = 255
                Next i
            ElseIf (RR = 1) Then
                For j = 0 To BB - 1
                    quiseBuf(GG * Stride + j * 3) = 255
                    quiseBuf(GG * Stride + j * 3 + 1) = 255
                    quiseBuf(GG * Stride + j * 3 + 2) = 255
                Next j
            ElseIf (RR = 2) Then
                ' Bottom and right limits are inclusive: a bottom limit of 3 whitens rows Height-1
                ' down to 3.
                For i = Height - 1 To BB Step -1
                    quiseBuf(i * Stride + GG * 3) = 255
                    quiseBuf(i * Stride + GG * 3 + 1) = 255
                    quiseBuf(i * Stride + GG * 3 + 2) = 255
                Next i
            ElseIf (RR = 3) Then
                For j = Width - 1 To BB Step -1
                    quiseBuf(GG * Stride + j * 3) = 255
                    quiseBuf(GG * Stride + j * 3 + 1) = 255
                    quiseBuf(GG * Stride + j * 3 + 2) = 255
                Next j
            End If
        Next m

        ' Writes the whitened buffer back through the ReadWrite lock before unlocking. The same
        ' bitmap instance is returned.
        System.Runtime.InteropServices.Marshal.Copy(quiseBuf, 0, Scan0, cNum)
        mbmp.UnlockBits(bmData)

        Return mbmp


    End Function

    Private Sub CheckBox黑边补白_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox黑边补白.CheckedChanged
        ' The setting is stored as 0 or 1 in Config.
        If CheckBox黑边补白.Checked = False Then
            Config.是否黑边补白 = 0
        Else
            Config.是否黑边补白 = 1
        End If
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        副头尺寸大小初始化()
    End Sub
    ''' <summary>
    ''' Acts only when the secondary camera is open. It resets the slider to 30 and sizes the
    ''' preview panel to the camera's aspect ratio.
    ''' </summary>
    Private Sub 副头尺寸大小初始化()
        '先判断摄像头是否已打开
        If isOpenSecCam = True Then
            副头宽高比 = CDbl(mySecCam.width / mySecCam.height)
            TrackBar副头尺寸.Value = 30
            ' Height is 6 times the slider value: 30 gives 180. A 640x480 camera gives width 180 *
            ' 1.333 = 240, rounded when the Double is assigned.
            Panel10.Height = 6 * TrackBar副头尺寸.Value
            Panel10.Width = 6 * TrackBar副头尺寸.Value * 副头宽高比
        End If
    End Sub

    Private Sub TrackBar副头尺寸_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TrackBar副头尺寸.Scroll
        ' Same sizing as 副头尺寸大小初始化, but it keeps the slider value chosen by the user.
        If isOpenSecCam = True Then
            副头宽高比 = CDbl(mySecCam.width / mySecCam.height)
            Panel10.Height = 6 * TrackBar副头尺寸.Value
            Panel10.Width = 6 * TrackBar副头尺寸.Value * 副头宽高比
        End If

    End Sub

    Private Sub CheckBox去灰_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox去灰.CheckedChanged
        ' The setting is stored as 0 or 1 in Config.
        If CheckBox去灰.Checked = False Then
            Config.是否去灰 = 0
        Else
            Config.是否去灰 = 1
        End If
    End Sub

End Class
