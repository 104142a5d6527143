' This partial form class turns camera frames into saved files and answers device checks. It maps
' points between the scaled, scrolled preview and image pixels. It merges the main frame with a
' secondary frame and saves the result under one of several naming schemes. It paints dark borders
' of a 24-bit bitmap white, and it matches a device PID against configured lists. The coordinate
' routines all read the shared fields 图片起始X, 图片起始Y, 放大倍数, ImgWidth and ImgHeight, so those must
' describe the current preview when they are called. The merge routine takes CAM1_img and secIMG,
' sends the composite to multiPDFpPro, then may write a file, add a thumbnail and a ListView
' entry, and advance the suffix.
Imports System.Threading.Thread
Imports System.IO.Ports
Imports System.Drawing.Imaging
Imports System.ComponentModel
Imports System.Runtime.InteropServices.Marshal
Imports System.Text
Imports NPOI.XSSF.UserModel
Imports NPOI.SS.UserModel

Imports System.Runtime.InteropServices
Imports System.Security.Cryptography
Imports System.Math
Imports Spire.Pdf


Partial Public Class RalretraScan
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Passes the shared buffer bufo and 0 to 主头处理; its (sender, e) signature lets it be attached
    ''' to an event.
    ''' </summary>
    Public Sub 主头数据处理(sender As Object, e As EventArgs)
        主头处理(bufo, 0)
    End Sub

    ''' <summary>
    ''' Maps a preview point to a source-image pixel in place through ByRef. 方向 0 or 2 uses ImgWidth
    ''' by ImgHeight, 1 or 3 swaps them as for a quarter-turned view, and any other value leaves x
    ''' and y unchanged. The result is clamped to the image bounds.
    ''' </summary>
    Private Sub 坐标变换(ByRef x As Integer, ByRef y As Integer, ByVal 方向 As Integer)

        Dim X1 As Integer
        Dim Y1 As Integer

        ' X1 and Y1 give the image origin in preview space. A non-negative start is scaled by 放大倍数
        ' (percent) and negated, while a negative start is only negated. Example: 图片起始X = 40 at
        ' 200 gives X1 = -80, and 图片起始X = -30 gives X1 = 30.
        If (方向 = 0 Or 方向 = 2) Then
            If (图片起始X >= 0) Then
                X1 = CInt(0 - 图片起始X * 放大倍数 / 100)
            Else
                X1 = 0 - 图片起始X
            End If
            If (图片起始Y >= 0) Then
                Y1 = CInt(0 - 图片起始Y * 放大倍数 / 100)
            Else
                Y1 = 0 - 图片起始Y
            End If

            Dim orgX As Integer
            Dim orgY As Integer
            Dim nwOnePicWidth As Integer
            Dim nwOnePicHeight As Integer

            ' This is the displayed image size at the current zoom; for example 1000 px at 150
            ' gives 1500.
            nwOnePicWidth = CInt(ImgWidth * 放大倍数 / 100)
            nwOnePicHeight = CInt(ImgHeight * 放大倍数 / 100)

            ' Removes the offset, then undoes the zoom by the ratio of original to displayed size.
            ' Example: x = 800, X1 = -80, ImgWidth = 1000, nwOnePicWidth = 1500 gives 880 * 1000 /
            ' 1500 = 586.67, which CInt rounds to 587.
            orgX = CInt((x - X1) * ImgWidth / nwOnePicWidth)
            orgY = CInt((y - Y1) * ImgHeight / nwOnePicHeight)

            ' Clamping puts clicks outside the picture on the nearest edge pixel, so callers
            ' always get a valid index.
            If (orgX < 0) Then
                orgX = 0
            End If
            If (orgX > ImgWidth - 1) Then
                orgX = ImgWidth - 1
            End If
            If (orgY < 0) Then
                orgY = 0
            End If
            If (orgY > ImgHeight - 1) Then
                orgY = ImgHeight - 1
            End If
            x = orgX
            y = orgY
        ElseIf (方向 = 1 Or 方向 = 3) Then
            If (图片起始X >= 0) Then
                X1 = CInt(0 - 图片起始X * 放大倍数 / 100)
            Else
                X1 = 0 - 图片起始X
            End If
            If (图片起始Y >= 0) Then
                Y1 = CInt(0 - 图片起始Y * 放大倍数 / 100)
            Else
                Y1 = 0 - 图片起始Y
            End If

            Dim orgX As Integer
            Dim orgY As Integer
            Dim nwOnePicWidth As Integer
            Dim nwOnePicHeight As Integer
            ' In the rotated case the displayed width comes from ImgHeight, and the clamps below
            ' use the swapped limits too.
            nwOnePicWidth = CInt(ImgHeight * 放大倍数 / 100)
            nwOnePicHeight = CInt(ImgWidth * 放大倍数 / 100)
            orgX = CInt((x - X1) * ImgHeight / nwOnePicWidth)
            orgY = CInt((y - Y1) * ImgWidth / nwOnePicHeight)
            If (orgX < 0) Then
                orgX = 0
            End If
            If (orgX > ImgHeight - 1) Then
                orgX = ImgHeight - 1
            End If
            If (orgY < 0) Then
                orgY = 0
            End If
            If (orgY > ImgWidth - 1) Then
                orgY = ImgWidth - 1
            End If
            x = orgX
            y = orgY
        End If

    End Sub

    ''' <summary>
    ''' Does the reverse of 坐标变换 for 方向 0 only: it scales an image point by 放大倍数 and adds the origin
    ''' offset, with no clamping. Example: x = 100, zoom 150, 图片起始X = 40 gives X1 = -60 and A = 150,
    ''' so x becomes 90. Other directions return the input unchanged.
    ''' </summary>
    Private Sub 坐标变换2(ByRef x As Integer, ByRef y As Integer, ByVal 方向 As Integer)

        Dim X1 As Integer
        Dim Y1 As Integer

        If (方向 = 0) Then

            If (图片起始X >= 0) Then
                X1 = CInt(0 - 图片起始X * 放大倍数 / 100)
            Else
                X1 = 0 - 图片起始X
            End If
            If (图片起始Y >= 0) Then
                Y1 = CInt(0 - 图片起始Y * 放大倍数 / 100)
            Else
                Y1 = 0 - 图片起始Y
            End If

            Dim A As Integer
            Dim B As Integer
            Dim orgX As Integer
            Dim orgY As Integer

            A = CInt(x * 放大倍数 / 100)
            B = CInt(y * 放大倍数 / 100)

            orgX = X1 + A
            orgY = Y1 + B

            x = orgX
            y = orgY

        End If

    End Sub

    ''' <summary>
    ''' Unchecking closes ShenFenZheng, restores the button text and 自动纠偏 from 上一次纠边, and disposes
    ''' the four part bitmaps. Checking sets up two-part vertical merging and docks ShenFenZheng
    ''' beside the form.
    ''' </summary>
    Private Sub CheckBox身份证_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CheckBox身份证.CheckedChanged
        If Not CheckBox身份证.Checked Then
            ShenFenZheng.Close()
            If (ComboBox语言.SelectedIndex = 0) Then
                Button主头拍照.Text = "拍照"
            ElseIf (ComboBox语言.SelectedIndex = 1) Then
                Button主头拍照.Text = "拍照"
            ElseIf (ComboBox语言.SelectedIndex = 2) Then
                Button主头拍照.Text = "Snap"
            End If
            Label身份证间隔.Enabled = False
            TextBox身份证间距.Enabled = False
            Label身份证厘米.Enabled = False
            ' 上一次纠边 holds the 自动纠偏 state saved when the box was checked, so the user's own choice
            ' comes back here.
            If 上一次纠边 Then
                CheckBox自动纠偏.Checked = True
            Else
                CheckBox自动纠偏.Checked = False
            End If

            ' The bitmaps are disposed but the fields keep their references; they are not set to
            ' Nothing.
            If Not oneBmp Is Nothing Then
                oneBmp.Dispose()
            End If
            If Not twoBmp Is Nothing Then
                twoBmp.Dispose()
            End If
            If Not threeBmp Is Nothing Then
                threeBmp.Dispose()
            End If
            If Not fourBmp Is Nothing Then
                fourBmp.Dispose()
            End If
        Else
            ' The merge and QR options are switched off because this mode fixes its own layout,
            ' vertical and two-image, as set below.
            CheckBox图像合并.Checked = False
            CheckBoxQR.Checked = False
            Label身份证间隔.Enabled = True
            TextBox身份证间距.Enabled = True
            Label身份证厘米.Enabled = True
            If (ComboBox语言.SelectedIndex = 0) Then
                Button主头拍照.Text = "合并拍照"
            ElseIf (ComboBox语言.SelectedIndex = 1) Then
                Button主头拍照.Text = "合併拍照"
            ElseIf (ComboBox语言.SelectedIndex = 2) Then
                Button主头拍照.Text = "Snap"
            End If
            CheckBox垂直.Checked = True
            CheckBox水平.Checked = False
            CheckBoxTwo.Checked = True
            CheckBoxFour.Checked = False
            上一次纠边 = CheckBox自动纠偏.Checked
            ' 上一次纠边 was taken from this box on the line above before it is forced on; swapping
            ' those two lines would lose the user's setting.
            CheckBox自动纠偏.Checked = True
            ShenFenZheng.Show()
            ' Restarts the count of shots taken for the merged capture.
            takePhotoCount = 0
            ' If the form and ShenFenZheng fit side by side in the primary working area, the pair
            ' is centred and ShenFenZheng sits 1 px to the right, 25 px lower. Example: area 1920
            ' wide, ShenFenZheng 400, form 1200: 1200 <= 1520, so Left = 160 and ShenFenZheng.Left
            ' = 1361.
            If Me.Width <= Screen.PrimaryScreen.WorkingArea.Width - ShenFenZheng.Width Then
                Me.Left = CInt((Screen.PrimaryScreen.WorkingArea.Width - ShenFenZheng.Width - Me.Width) / 2)
                Me.Top = CInt((Screen.PrimaryScreen.WorkingArea.Height - Me.Height) / 2)
                ShenFenZheng.Top = Me.Top + 25
                ShenFenZheng.Left = Me.Left + Me.Width + 1
                ShenFenZheng.TopMost = True
            Else
                ShenFenZheng.Top = Me.Top + 50
                ' In the fallback case the left edge comes from the form's width alone, not from
                ' Me.Left, so ShenFenZheng overlaps the form's right side.
                ShenFenZheng.Left = Me.Width - ShenFenZheng.Width - 25
                ShenFenZheng.TopMost = True
            End If
        End If
    End Sub

    Private Sub 显示自动对焦按键()
        ToolStripButtonFocus.Visible = True
    End Sub

    ''' <summary>
    ''' Builds the composite on a white canvas. Type 1 places the images side by side: the width is
    ''' the sum and the height is CAM1_img's. Any other type stacks them. The secondary image is
    ''' centred on the other axis. Example: 2000x1500 with 640x480, type 1, gives 2640x1500 with the
    ''' second image at (2000, 510).
    ''' </summary>
    Public Sub 主副图像合并函数(type As Integer)
        Dim fullPath As String = ""
        Dim irmCombines As Bitmap
        ' mCombineImg is the same object as secIMG and is disposed at the end of both branches, so
        ' secIMG's bitmap cannot be drawn after this call.
        Dim mCombineImg As Bitmap = secIMG
        If (type = 1) Then
            irmCombines = New Bitmap((CAM1_img.Width + mCombineImg.Width), CAM1_img.Height)
        Else
            irmCombines = New Bitmap(CAM1_img.Width, (CAM1_img.Height + mCombineImg.Height))
        End If
        Dim irmComgic As Graphics
        irmComgic = Graphics.FromImage(irmCombines)
        irmComgic.Clear(Color.White)
        irmComgic.DrawImage(CAM1_img, 0, 0)
        If (type = 1) Then
            ' A secondary image taller than CAM1_img gets a negative offset here, and its top and
            ' bottom are cut off by the canvas.
            irmComgic.DrawImage(mCombineImg, CAM1_img.Width, CInt((CAM1_img.Height - mCombineImg.Height) / 2))
        Else
            irmComgic.DrawImage(mCombineImg, CInt((CAM1_img.Width - mCombineImg.Width) / 2), CAM1_img.Height)
        End If
        irmComgic.Dispose()
        ' The direction check and the watermark run before naming, because naming mode 6 reads the
        ' QR text from the finished composite. The watermark call may return a different bitmap,
        ' which replaces irmCombines.
        If Config.isCheckDir = 1 Then
            CheckDirection(irmCombines)
        End If
        If myMainCam.isWaterMark Then
            irmCombines = ConfigWaterMark(irmCombines)
        End If
        ' fileNum feeds naming mode 1. UpdateSuffix advances it only on the path that keeps files.
        Dim fileNum As String = GetSuffix()
        Dim mydir As String = ""
        fullPath = ""
        If Config.命名方式 = 1 Then
            mydir = If(Config.命名规则 <> "", Config.命名规则 & "_" & fileNum, fileNum)
        ElseIf Config.命名方式 = 2 Then
            ' Timestamps go down to hundredths of a second, so two saves within the same hundredth
            ' get the same name.
            mydir = Format(Now, "yyyyMMddHHmmssff")
        ElseIf Config.命名方式 = 3 Then
            ' In barcode mode an empty code falls back to a timestamp. A repeat of the last code
            ' gets a running counter: "X", then "X_1", then "X_2". A new code is remembered and
            ' resets the counter. Codes that FindChar flags also fall back to a timestamp.
            mydir = BarCodeStr
            If mydir = "" Then
                mydir = Format(Now, "yyyyMMddHHmmssff")
            ElseIf (mydir = BarString) Then
                BarCount = BarCount + 1
                fileNum = BarCount
                mydir = mydir + "_" + fileNum
            Else
                BarString = mydir
                BarCount = 0
            End If
            If FindChar(mydir) Then
                mydir = Format(Now, "yyyyMMddHHmmssff")
            End If
        ElseIf Config.命名方式 = 4 Then
            ' While WiseShoot or TimingShot is visible, the dialog is skipped and the last entered
            ' name is reused, with the time added so each shot keeps its file.
            If Not WiseShoot.Visible And Not TimingShot.Visible Then
                InputFileName.ShowDialog()
            End If
            mydir = InputFileName.FileNameStr
            If mydir = "" Then
                mydir = Format(Now, "yyyyMMddHHmmssff")
            ElseIf WiseShoot.Visible Or TimingShot.Visible Then
                mydir = mydir & "_" & Format(Now, "yyyyMMddHHmmssff")
            End If
        ElseIf Config.命名方式 = 5 Then
            ' Mode 5 makes sure the 当前日期 folder exists under the output directory, and the name
            ' carries that folder as a prefix. The same folder under a custom folder is created
            ' further down.
            Dim mdir As String = TextBox文件目录.Text & "\" & "" & 当前日期
            If Dir(mdir, vbDirectory) = "" Then
                MkDir(mdir)
            End If
            mydir = 当前日期 & "\" & Format(Now, "yyyyMMddHHmmssff")
        ElseIf Config.命名方式 = 6 Then
            ' Mode 6 follows the barcode rules above but takes its text from the QR code in the
            ' composite.
            mydir = GetQRString(irmCombines)
            If mydir = "" Then
                mydir = Format(Now, "yyyyMMddHHmmssff")
            ElseIf (mydir = BarString) Then
                BarCount = BarCount + 1
                fileNum = BarCount
                mydir = mydir + "_" + fileNum
            Else
                BarString = mydir
                BarCount = 0
            End If
            If FindChar(mydir) Then
                mydir = Format(Now, "yyyyMMddHHmmssff")
            End If
        End If
        Dim mydir0 As String = ""
        ' mydir0 is either empty or a leading backslash plus the custom folder name, so paths read
        ' directory + mydir0 + "\" + name.
        If CheckBox定义文件夹.Checked Then
            Dim btnDir0 As String = TextBox定义文件夹.Text
            If btnDir0.Length > 0 Then
                mydir0 = "\" & btnDir0
                Dim mmydir0 As String = TextBox文件目录.Text + mydir0
                If Dir(mmydir0, vbDirectory) = "" Then
                    MkDir(mmydir0)
                End If
                If Config.命名方式 = 5 AndAlso Dir(mmydir0 & "\" & 当前日期, vbDirectory) = "" Then
                    MkDir(mmydir0 & "\" & 当前日期)
                End If
            End If
        End If
        ' The DPI from Config is stamped before multiPDFpPro gets the image, so the PDF path sees
        ' the same resolution as the saved files.
        If (irmCombines IsNot Nothing) Then
            irmCombines.SetResolution(CType(Config.XDPI, Single), CType(Config.YDPI, Single))
        End If
        multiPDFpPro(mydir, irmCombines)
        ' Files are written only when 保留素材 is checked or multiPDFCombine is off. Otherwise the
        ' composite goes only to multiPDFpPro, both bitmaps are disposed and the suffix is not
        ' advanced.
        If CheckBox保留素材.Checked Or Not multiPDFCombine Then
            ' The file-type index maps 0 to bmp, 1 to jpg, 2 to tif, 3 to pdf, 4 to png and 5 to
            ' gif. Any other index writes nothing and leaves fullPath empty for the list entry.
            If ComboBox文件类型.SelectedIndex = 1 Then
                mydir = mydir + ".jpg"
                fullPath = TextBox文件目录.Text + mydir0 & "\" & mydir
                Dim myEncoderParameters As New EncoderParameters
                ' Config.图像质量 is passed as the JPEG quality parameter of the encoder.
                myEncoderParameters.Param(0) = New EncoderParameter(Drawing.Imaging.Encoder.Quality, CType(Config.图像质量, Int64))
                Dim myImageCodeIn As ImageCodecInfo = Nothing
                Dim arr As ImageCodecInfo() = ImageCodecInfo.GetImageEncoders()
                myImageCodeIn = Nothing
                ' The loop scans every installed encoder and keeps the last one whose MIME type is
                ' image/jpeg.
                For Each ICI As ImageCodecInfo In arr
                    If ICI.MimeType = "image/jpeg" Then
                        myImageCodeIn = ICI
                    End If
                Next
                If fullPath <> "" Or myImageCodeIn IsNot Nothing Then
                    irmCombines.SetResolution(CType(Config.XDPI, Single), CType(Config.YDPI, Single))
                    irmCombines.Save(fullPath, myImageCodeIn, myEncoderParameters)
                End If
            ElseIf ComboBox文件类型.SelectedIndex = 0 Then
                mydir = mydir + ".bmp"
                fullPath = TextBox文件目录.Text + mydir0 & "\" & mydir
                irmCombines.SetResolution(CType(Config.XDPI, Single), CType(Config.YDPI, Single))
                irmCombines.Save(fullPath, Drawing.Imaging.ImageFormat.Bmp)
            ElseIf ComboBox文件类型.SelectedIndex = 2 Then
                mydir = mydir + ".tif"
                fullPath = TextBox文件目录.Text + mydir0 & "\" & mydir
                irmCombines.SetResolution(CType(Config.XDPI, Single), CType(Config.YDPI, Single))
                irmCombines.Save(fullPath, Drawing.Imaging.ImageFormat.Tiff)
            ElseIf ComboBox文件类型.SelectedIndex = 3 Then
                mydir = mydir + ".pdf"
                fullPath = TextBox文件目录.Text + mydir0 & "\" & mydir
                导出PDF函数(fullPath, irmCombines)
                ' The PDF is first written by 导出PDF函数, and PdfEncrypt then works on that same file
                ' path.
                PdfEncrypt(fullPath)
            ElseIf ComboBox文件类型.SelectedIndex = 4 Then
                mydir = mydir + ".png"
                fullPath = TextBox文件目录.Text + mydir0 & "\" & mydir
                irmCombines.SetResolution(CType(Config.XDPI, Single), CType(Config.YDPI, Single))
                irmCombines.Save(fullPath, Drawing.Imaging.ImageFormat.Png)
            ElseIf ComboBox文件类型.SelectedIndex = 5 Then
                mydir = mydir + ".gif"
                fullPath = TextBox文件目录.Text + mydir0 & "\" & mydir
                irmCombines.SetResolution(CType(Config.XDPI, Single), CType(Config.YDPI, Single))
                irmCombines.Save(fullPath, Drawing.Imaging.ImageFormat.Gif)
            End If
            If CheckBoxQR.Checked Then
                ' The QR window gets the code text read from the composite, whatever naming mode
                ' was used.
                qr.TextBox1.Text = GetQRString(irmCombines)
                qr.Show()
                qr.Focus()
            End If
            ' Errors while adding the thumbnail or list entry are swallowed, so the bitmaps are
            ' still disposed and UpdateSuffix still runs.
            Try
                Dim thumb As Bitmap = GenThumbnail(irmCombines)
                '使用图片做缩略图   
                ImageList1.Images.Add(thumb)
                '将预览缩略图添加到缩图控件中
                If Config.命名方式 = 5 Then
                    ' For the date-folder mode the visible item text drops the date prefix, while
                    ' the item Name keeps the full path.
                    mydir = Replace(mydir, 当前日期 & "\", "")
                End If
                ' isShotOcr is a one-shot flag cleared here. The list entry is added only when
                ' OCR是否保存图片 is 1, but OcrYunMai runs on fullPath either way.
                If (isShotOcr = True) Then
                    isShotOcr = False
                    If (Config.OCR是否保存图片 = 1) Then
                        ListView1.Items.Add(mydir, ListView1.Items.Count)
                        ' The item Name stores the full file path and its Text stores the file
                        ' name, so lookups by path go through Name.
                        ListView1.Items(ListView1.Items.Count - 1).Name = fullPath
                        ListView1.Items(ListView1.Items.Count - 1).EnsureVisible()
                    End If
                    OcrYunMai(fullPath, Config.文件格式OCRIndex)
                Else
                    ListView1.Items.Add(mydir, ListView1.Items.Count)
                    ListView1.Items(ListView1.Items.Count - 1).Name = fullPath
                    ListView1.Items(ListView1.Items.Count - 1).EnsureVisible()
                End If
            Catch ex As Exception

            End Try

            irmCombines.Dispose()
            If mCombineImg IsNot Nothing Then
                mCombineImg.Dispose()
            End If
            If irmCombines IsNot Nothing Then
                irmCombines.Dispose()
            End If
            UpdateSuffix()
        Else
            irmCombines.Dispose()
            If mCombineImg IsNot Nothing Then
                mCombineImg.Dispose()
            End If
            If irmCombines IsNot Nothing Then
                irmCombines.Dispose()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Whitens dark margins in place. The bitmap is locked as 24bpp and its bytes are copied into
    ''' the shared quiseBuf. Every column and row is scanned inward from all four edges, and each
    ''' scan stops once more than jj pixels have passed brightness TH. Each stop is stored as a
    ''' (stop, line, side) triple in buff. Everything between the edge and the stop is painted
    ''' white, and the bytes are copied back. The same bitmap is returned.
    ''' </summary>
    Public Function 纠边黑边补白(ByVal mbmp As Bitmap) As Bitmap

        Dim w As Integer = mbmp.Width
        Dim h As Integer = mbmp.Height

        Dim TH As Integer = 60
        Dim jj As Integer = 5

        Dim m As Integer

        ' buff has 48001 slots and takes 3 entries for every column and row on each of the four
        ' passes, so width plus height must stay at or below 8000.
        Dim buff(48000) As Integer
        Dim buf_num As Integer = 0

        Dim temp As Integer
        Dim temp_y As Integer
        Dim Red As Integer
        Dim Green As Integer
        Dim Blue As Integer
        Dim j As Long
        Dim i As Long

        Dim start_y As Integer
        Dim start_x As Integer

        Dim k As Integer

        Dim stride As Integer = 0
        Dim Scan0 As IntPtr = Nothing
        Dim m1 As Integer = Nothing
        Dim value As Integer
        Dim value1 As Integer
        Dim value2 As Integer
        Dim m2 As Integer = Nothing

        Dim bm As Bitmap = mbmp
        Dim rect As New Rectangle(0, 0, mbmp.Width, mbmp.Height)
        Dim bmData As BitmapData
        bmData = bm.LockBits(rect, ImageLockMode.ReadWrite, PixelFormat.Format24bppRgb)

        stride = bmData.Stride
        Scan0 = bmData.Scan0

        ' quiseBuf must hold at least stride times height bytes. Because it is shared, two calls
        ' must not run at once.
        m1 = stride * mbmp.Height - 1
        Copy(Scan0, quiseBuf, 0, m1)

        ' Here the loop variable y runs over columns and x over rows, and the byte offset is x *
        ' stride + y * 3. This is the top-edge pass, side code 0.
        For y As Long = 0 To w - 1

            m = 0

            For x As Long = 0 To h - 1

                value = quiseBuf(x * stride + y * 3 + 0)
                value1 = quiseBuf(x * stride + y * 3 + 1)
                value2 = quiseBuf(x * stride + y * 3 + 2)

                ' The brightness is 3/6/1 tenths of bytes 0/1/2. m counts bright pixels
                ' cumulatively and is not reset by a dark one. Example: bright rows 10 to 15 give
                ' m = 6 at row 15, a stop of 15 - 3 = 12, and rows 0 to 11 whitened.
                temp_y = (value * 3 + value1 * 6 + value2) / 10

                ' A column that never triggers still records a stop at h - 4, so almost the whole
                ' column is whitened.
                If (x = h - 1) Then
                    buff(buf_num) = x - jj + 2
                    buf_num = buf_num + 1
                    buff(buf_num) = y
                    buf_num = buf_num + 1
                    buff(buf_num) = 0
                    buf_num = buf_num + 1
                    Exit For
                End If

                If temp_y > TH Then
                    m = m + 1
                    If (m > jj) Then
                        buff(buf_num) = x - jj + 2
                        buf_num = buf_num + 1
                        buff(buf_num) = y
                        buf_num = buf_num + 1
                        buff(buf_num) = 0
                        buf_num = buf_num + 1
                        Exit For
                    End If
                End If

            Next

        Next

        ' This is the left-edge pass along each row, side code 1, with the same stop rule of
        ' position minus 3.
        For i = 0 To h - 1

            m = 0

            For j = 0 To w - 1

                Red = quiseBuf(i * stride + j * 3 + 0)
                Green = quiseBuf(i * stride + j * 3 + 1)
                Blue = quiseBuf(i * stride + j * 3 + 2)

                temp = (Red * 3 + Green * 6 + Blue) / 10

                If (j = w - 1) Then
                    buff(buf_num) = j - jj + 2
                    buf_num = buf_num + 1
                    buff(buf_num) = i
                    buf_num = buf_num + 1
                    buff(buf_num) = 1
                    buf_num = buf_num + 1
                    Exit For
                End If

                If (temp > TH) Then
                    m = m + 1
                    If (m > jj) Then
                        buff(buf_num) = j - jj + 2
                        buf_num = buf_num + 1
                        buff(buf_num) = i
                        buf_num = buf_num + 1
                        buff(buf_num) = 1
                        buf_num = buf_num + 1
                        Exit For
                    End If
                End If

            Next

        Next

        ' This is the bottom-edge pass, moving up each column. The stop is i + 3 because it counts
        ' back toward the edge, and the side code is 2.
        For j = 0 To w - 1

            m = 0

            i = h - 1
            Do While i >= 0

                Red = quiseBuf(i * stride + j * 3 + 0)
                Green = quiseBuf(i * stride + j * 3 + 1)
                Blue = quiseBuf(i * stride + j * 3 + 2)
                temp = (Red * 3 + Green * 6 + Blue) / 10

                If (i = 0) Then
                    buff(buf_num) = i + jj - 2
                    buf_num = buf_num + 1
                    buff(buf_num) = j
                    buf_num = buf_num + 1
                    buff(buf_num) = 2
                    buf_num = buf_num + 1
                    Exit Do
                End If

                If (temp > TH) Then
                    m = m + 1
                    If (m > jj) Then
                        buff(buf_num) = i + jj - 2
                        buf_num = buf_num + 1
                        buff(buf_num) = j
                        buf_num = buf_num + 1
                        buff(buf_num) = 2
                        buf_num = buf_num + 1
                        Exit Do
                    End If
                End If

                i = i - 1
            Loop

        Next

        ' This is the right-edge pass, moving left along each row, with stop j + 3 and side code
        ' 3.
        For i = 0 To h - 1

            m = 0

            j = w - 1
            Do While j >= 0

                Red = quiseBuf(i * stride + j * 3 + 0)
                Green = quiseBuf(i * stride + j * 3 + 1)
                Blue = quiseBuf(i * stride + j * 3 + 2)

                temp = (Red * 3 + Green * 6 + Blue) / 10

                If (j = 0) Then
                    buff(buf_num) = j + jj - 2
                    buf_num = buf_num + 1
                    buff(buf_num) = i
                    buf_num = buf_num + 1
                    buff(buf_num) = 3
                    buf_num = buf_num + 1
                    Exit Do
                End If

                If (temp > TH) Then
                    m = m + 1
                    If (m > jj) Then
                        buff(buf_num) = j + jj - 2
                        buf_num = buf_num + 1
                        buff(buf_num) = i
                        buf_num = buf_num + 1
                        buff(buf_num) = 3
                        buf_num = buf_num + 1
                        Exit Do
                    End If
                End If

                j = j - 1
            Loop

        Next

        ' buf_num is always a multiple of 3, so this visits each stored triple exactly once.
        For k = 0 To buf_num / 3 - 1

            start_x = buff(k * 3)
            start_y = buff(k * 3 + 1)
            m2 = buff(k * 3 + 2)

            ' For sides 0 and 1 a stop of 0 or less paints nothing. For sides 2 and 3 a stop past
            ' the last index paints nothing either.
            If (m2 = 0) Then
                For i = 0 To start_x - 1

                    quiseBuf(i * stride + start_y * 3 + 0) = 255

                    quiseBuf(i * stride + start_y * 3 + 1) = 255
                    quiseBuf(i * stride + start_y * 3 + 2) = 255

                Next

            ElseIf (m2 = 1) Then
                For j = 0 To start_x - 1

                    quiseBuf(start_y * stride + j * 3 + 0) = 255
                    quiseBuf(start_y * stride + j * 3 + 1) = 255
                    quiseBuf(start_y * stride + j * 3 + 2) = 255

                Next
            ElseIf (m2 = 2) Then
                For i = h - 1 To start_x Step -1
                    quiseBuf(i * stride + start_y * 3 + 0) = 255
                    quiseBuf(i * stride + start_y * 3 + 1) = 255
                    quiseBuf(i * stride + start_y * 3 + 2) = 255

                Next
            ElseIf (m2 = 3) Then
                For j = w - 1 To start_x Step -1
                    quiseBuf(start_y * stride + j * 3 + 0) = 255
                    quiseBuf(start_y * stride + j * 3 + 1) = 255
                    quiseBuf(start_y * stride + j * 3 + 2) = 255

                Next
            End If

        Next

        ' The painted bytes are written back before UnlockBits; without this copy the bitmap would
        ' keep its dark borders.
        Copy(quiseBuf, 0, Scan0, m1)
        mbmp.UnlockBits(bmData)

        Return mbmp
    End Function

    ''' <summary>
    ''' Config.是否黑边补白 mirrors the box as 1 or 0.
    ''' </summary>
    Private Sub CheckBox黑边补白_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CheckBox黑边补白.CheckedChanged
        If CheckBox黑边补白.Checked = False Then
            Config.是否黑边补白 = 0
        Else
            Config.是否黑边补白 = 1
        End If
    End Sub

    ''' <summary>
    ''' There is no Handles clause, so this runs only if wired elsewhere. It resets the secondary
    ''' preview size.
    ''' </summary>
    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs)
        副头尺寸大小初始化()
    End Sub

    ''' <summary>
    ''' Works only while the secondary camera is open. It resets the track bar to 30 and sizes
    ''' Panel10 at 6 px per step, keeping the camera's aspect ratio. Example: 1280x720 gives a
    ''' height of 180 and a width of 320.
    ''' </summary>
    Private Sub 副头尺寸大小初始化()
        If isOpenSecCam Then
            副头宽高比 = (CDbl(mySecCam.width)) / CDbl(mySecCam.height)
            TrackBar副头尺寸.Value = 30
            Panel10.Height = 6 * TrackBar副头尺寸.Value
            Panel10.Width = 6 * TrackBar副头尺寸.Value * 副头宽高比
        End If
    End Sub

    ''' <summary>
    ''' Same sizing as the initialiser, but it keeps the slider's current value.
    ''' </summary>
    Private Sub TrackBar副头尺寸_Scroll(sender As System.Object, e As System.EventArgs) Handles TrackBar副头尺寸.Scroll
        If isOpenSecCam Then
            副头宽高比 = (CDbl(mySecCam.width)) / CDbl(mySecCam.height)
            Panel10.Height = 6 * TrackBar副头尺寸.Value
            Panel10.Width = 6 * TrackBar副头尺寸.Value * 副头宽高比
        End If
    End Sub

    ''' <summary>
    ''' Config.是否去灰 mirrors the box as 1 or 0.
    ''' </summary>
    Private Sub CheckBox去灰_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CheckBox去灰.CheckedChanged
        If CheckBox去灰.Checked = False Then
            Config.是否去灰 = 0
        Else
            Config.是否去灰 = 1
        End If
    End Sub

    ''' <summary>
    ''' Builds the PID text from bytes up to the first zero. If 检测加密 fails, it shows the localized
    ''' message and returns False before the PID is looked at. A PID shorter than 3 characters fails
    ''' silently. A PID found anywhere inside 所有PID passes; InStr matches substrings, so a fragment
    ''' of a listed entry also passes. Otherwise the result depends on PID不加密, with a message on
    ''' failure.
    ''' </summary>
    Private Function 判断PID是否通过(ByVal idCheck As Integer) As Boolean
        Dim PIDINFO(100) As Byte
        Dim PIDString As String = ""
        Dim m0 As Integer

        CAM_GetDevPID(idCheck, PIDINFO)
        m0 = 0
        Do While PIDINFO(m0) <> 0
            PIDString = PIDString & Chr(PIDINFO(m0))
            m0 = m0 + 1
        Loop

        If Not 检测加密() Then
            If (ComboBox语言.SelectedIndex = 0) Then
                MsgBox("试用期已结束!")
            ElseIf (ComboBox语言.SelectedIndex = 1) Then
                MsgBox("試用期已結束!")
            ElseIf (ComboBox语言.SelectedIndex = 2) Then
                MsgBox("The probation period is over!")
            End If
            Return False
        End If

        If PIDString.Length < 3 Then
            Return False
        End If

        If InStr(所有PID, PIDString) > 0 Then
            Return True
        End If

        If (PID不加密 = True) Then
            Return True
        Else
            If (ComboBox语言.SelectedIndex = 0) Then
                MsgBox("请使用本公司的设备!")
            ElseIf (ComboBox语言.SelectedIndex = 1) Then
                MsgBox("請使用本公司的設備!")
            ElseIf (ComboBox语言.SelectedIndex = 2) Then
                MsgBox("Please use the equipment of our company!")
            End If
            Return False
        End If
    End Function

    ''' <summary>
    ''' Same check as 判断PID是否通过, but the list depends on type and a mismatch returns False with no
    ''' message. Only the 检测加密 failure shows one.
    ''' </summary>
    Private Function 只判断PID是否通过最初(ByVal idCheck As Integer, ByVal type As Integer) As Boolean
        Dim PIDINFO(100) As Byte
        Dim PIDString As String = ""
        Dim m0 As Integer
        CAM_GetDevPID(idCheck, PIDINFO)

        m0 = 0
        Do While PIDINFO(m0) <> 0
            PIDString = PIDString & Chr(PIDINFO(m0))
            m0 = m0 + 1
        Loop

        If Not 检测加密() Then
            If (ComboBox语言.SelectedIndex = 0) Then
                MsgBox("试用期已结束!")
            ElseIf (ComboBox语言.SelectedIndex = 1) Then
                MsgBox("試用期已結束!")
            ElseIf (ComboBox语言.SelectedIndex = 2) Then
                MsgBox("The probation period is over!")
            End If
            Return False
        End If
        '区分主头还是副头
        Dim allPID As String = 所有PID
        ' Type 1 checks against 主头所有PID and type 2 against 人脸副头PID. Any other type keeps 所有PID.
        If type = 1 Then
            allPID = 主头所有PID
        ElseIf type = 2 Then
            allPID = 人脸副头PID
        End If
        If PIDString.Length < 3 Then
            Return False
        End If

        If InStr(allPID, PIDString) > 0 Then
            Return True
        End If

        If (PID不加密 = True) Then
            Return True
        Else
            Return False
        End If
    End Function


End Class
