' Post-capture handling for the scanner form: followUpPro takes the frame in the shared CAM1_img
' and may straighten and watermark it. It then builds a file name from the naming mode and picks
' and creates the target folder, sets the DPI and passes the frame to the multi-page PDF step.
' Finally it saves in the chosen format, lists a thumbnail or runs OCR or the other workflow, and
' advances the file counter. The naming state BarString and BarCount persists between captures,
' while isShotOcr and isCopy are one-shot flags that followUpPro clears after use. The remaining
' helpers read camera slider ranges, decode the native barcode buffer, walk the camera's format
' table of (format, width, height) triples and look up the TIFF encoder.
Imports System.Drawing.Imaging

Partial Public Class Scan
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' With naming by date, makes the day's folder inside folder ("\name" below the save folder,
    ''' or "" for the save folder itself) when it is missing.
    ''' </summary>
    Private Sub 建日期文件夹(ByVal folder As String)
        ' Dir returns "" when the folder is missing, so the folder is made only once per day and
        ' subfolder; other naming modes skip this entirely.
        If Config.命名方式 = 5 AndAlso Dir(TextBox文件目录.Text & folder & "\" & 当前日期, FileAttribute.Directory) = "" Then
            MkDir(TextBox文件目录.Text & folder & "\" & 当前日期)
        End If
    End Sub

    ''' <summary>
    ''' Runs once per captured frame held in CAM1_img; when image merging or ID-card mode is on, the
    ''' frame goes to 合并拍照 instead and none of the naming or saving below runs.
    ''' </summary>
    Private Sub followUpPro()
        If Config.isCheckDir = 1 Then
            ' Orientation is fixed before the watermark so the watermark is drawn on the final
            ' upright image.
            CAM1_img = CheckDirection(CAM1_img)
        End If
        If myMainCam.isWaterMark Then
            CAM1_img = ConfigWaterMark(CAM1_img)
        End If

        If CheckBox图像合并.Checked = False And CheckBox身份证.Checked = False Then
            Dim BarCountStr As String
            Dim fName As String

            ' The suffix is read now but only advanced by UpdateSuffix at the end, so an early
            ' exit (PDF combining, a failed save) reuses the same suffix next time.
            BarCountStr = GetSuffix()                   '获取条码文件计数
            fName = ""

            Dim FileName As String
            FileName = ""
            Dim subDir As String

            ' Mode 1: prefix rule plus suffix, e.g. rule "Doc" gives "Doc_" followed by the
            ' suffix; with an empty rule the suffix alone is the name.
            If Config.命名方式 = 1 Then
                If Config.命名规则 <> "" Then
                    FileName = Config.命名规则 + "_" + BarCountStr
                Else
                    FileName = BarCountStr
                End If

            ElseIf Config.命名方式 = 2 Then
                ' The timestamp carries hundredths of a second, 16 digits; it is also the fallback
                ' name in the other modes.
                FileName = Format(Now, "yyyyMMddHHmmssff")
            ElseIf Config.命名方式 = 3 Then
                ' Mode 3 de-duplicates repeated barcodes: BarString keeps the bare code and
                ' BarCount counts repeats, so "X", "X", "X", "Y" become "X", "X_1", "X_2", "Y",
                ' with BarCount reset to 0 on "Y".
                FileName = BarCodeStr
                If FileName = "" Then
                    FileName = Format(Now, "yyyyMMddHHmmssff")
                Else
                    If FileName = BarString Then
                        BarCount = BarCount + 1
                        BarCountStr = CStr(BarCount)
                        FileName = FileName + "_" + BarCountStr
                    Else
                        BarString = FileName
                        BarCount = 0
                    End If
                End If
                ' When FindChar reports a match in the name, the barcode-based name is dropped for
                ' a timestamp.
                If FindChar(FileName) Then
                    FileName = Format(Now, "yyyyMMddHHmmssff")
                End If

            ElseIf Config.命名方式 = 4 Then
                ' The dialog is not shown while WiseShoot or TimingShot is visible. The name
                ' already held in InputFileName.FileNameStr is then reused, with the time added so
                ' each shot keeps its file.
                If Not WiseShoot.Visible And Not TimingShot.Visible Then
                    ' The modal dialog blocks until the user closes it; its FileNameStr is read
                    ' afterwards even if left empty.
                    InputFileName.ShowDialog()
                End If
                FileName = InputFileName.FileNameStr
                If FileName = "" Then
                    FileName = Format(Now, "yyyyMMddHHmmssff")
                ElseIf WiseShoot.Visible Or TimingShot.Visible Then
                    ' In automatic shooting the typed name would repeat on every frame, so the
                    ' timestamp is appended to keep each file distinct.
                    FileName = FileName & "_" & Format(Now, "yyyyMMddHHmmssff")
                End If
            ElseIf Config.命名方式 = 5 Then
                Dim dirs As String
                ' The day folder is made under the save folder root here; the copy under a custom
                ' or ID subfolder is made later by 建日期文件夹(subDir), since FileName carries the date
                ' folder as a relative prefix.
                dirs = TextBox文件目录.Text + "\" + 当前日期
                If Dir(dirs, FileAttribute.Directory) = "" Then
                    MkDir(dirs)
                End If
                FileName = 当前日期 + "\" + Format(Now, "yyyyMMddHHmmssff")
            ElseIf Config.命名方式 = 6 Then
                ' Mode 6 names the file from a QR code read off the frame and shares BarString and
                ' BarCount with mode 3, so a QR text equal to the last barcode also gets a "_n"
                ' suffix.
                FileName = GetQRString(CAM1_img)
                If FileName = "" Then
                    FileName = Format(Now, "yyyyMMddHHmmssff")
                Else
                    If FileName = BarString Then
                        BarCount = BarCount + 1
                        BarCountStr = CStr(BarCount)
                        FileName = FileName + "_" + BarCountStr
                    Else
                        BarString = FileName
                        BarCount = 0
                    End If
                End If
                If FindChar(FileName) Then
                    FileName = Format(Now, "yyyyMMddHHmmssff")
                End If
            End If

            ' subDir is a "\name" fragment appended to the save folder; when both options apply,
            ' the ID-card folder replaces the custom folder, e.g. "\A" then "\123" leaves "\123".
            subDir = ""
            If CheckBox定义文件夹.Checked Then
                Dim str As String = TextBox定义文件夹.Text

                If str.Length > 0 Then
                    subDir = "\" + str
                    Dim dirs As String
                    dirs = TextBox文件目录.Text + subDir
                    If Dir(dirs, FileAttribute.Directory) = "" Then
                        MkDir(dirs)
                    End If
                End If
            End If
            ' Only a non-empty result from GetCardMessage(1) changes subDir; the date folder for
            ' mode 5 is then ensured under whichever subDir was chosen.
            If 身份证号码文件夹 Then
                Dim CardCode As String
                CardCode = 身份证.GetCardMessage(1)
                If CardCode.Length > 0 Then

                    subDir = "\" + CardCode
                    Dim dirs As String
                    dirs = TextBox文件目录.Text + subDir
                    If Dir(dirs, FileAttribute.Directory) = "" Then
                        MkDir(dirs)
                    End If
                End If
            End If
            建日期文件夹(subDir)

            If CAM1_img IsNot Nothing Then
                ' SetResolution changes only the DPI stored in the file, not the pixels; every
                ' branch uses Config.XDPI and Config.YDPI except a 1600-wide camera at resolution
                ' index 0, which gets 166 by 166.
                If myMainCam.maxWidth = 3264 Then
                    If ComboBox主头分辨率.SelectedIndex = 0 Then
                        CAM1_img.SetResolution(Config.XDPI, Config.YDPI)
                    Else
                        CAM1_img.SetResolution(Config.XDPI, Config.YDPI)
                    End If
                ElseIf myMainCam.maxWidth = 4208 Or myMainCam.maxWidth = 4160 Then
                    If ComboBox主头分辨率.SelectedIndex = 0 Then
                        CAM1_img.SetResolution(Config.XDPI, Config.YDPI)
                    Else
                        CAM1_img.SetResolution(Config.XDPI, Config.YDPI)
                    End If
                ElseIf myMainCam.maxWidth = 4608 Or myMainCam.maxWidth = 4656 Then
                    If ComboBox主头分辨率.SelectedIndex = 0 Then
                        CAM1_img.SetResolution(Config.XDPI, Config.YDPI)
                    Else
                        CAM1_img.SetResolution(Config.XDPI, Config.YDPI)
                    End If
                ElseIf myMainCam.maxWidth = 3840 Then
                    If ComboBox主头分辨率.SelectedIndex = 0 Then
                        CAM1_img.SetResolution(Config.XDPI, Config.YDPI)
                    Else
                        CAM1_img.SetResolution(Config.XDPI, Config.YDPI)
                    End If
                ElseIf myMainCam.maxWidth = 1600 Then
                    If ComboBox主头分辨率.SelectedIndex = 0 Then
                        CAM1_img.SetResolution(166, 166)
                    Else
                        CAM1_img.SetResolution(Config.XDPI, Config.YDPI)
                    End If
                Else
                    CAM1_img.SetResolution(Config.XDPI, Config.YDPI)
                End If
            End If

            '多页PDF
            multiPDFpPro(FileName, CAM1_img)

            ' With multi-page combining on and originals not kept, the frame lives only in the
            ' combined PDF: no single file, thumbnail or counter update follows.
            If CheckBox保留素材.Checked = False And multiPDFCombine = True Then
                CAM1_img.Dispose()
                Exit Sub
            End If

            ' Format index mapping: 0 bmp, 1 jpg, 2 tif, 3 pdf, 4 png, 5 gif; any other index
            ' saves nothing and leaves fName empty for the steps below.
            If ComboBox文件类型.SelectedIndex = 1 Then         '保存Jpg
                FileName = FileName + ".jpg"
                fName = TextBox文件目录.Text + subDir + "\" + FileName
                Dim myEncoderparams As New System.Drawing.Imaging.EncoderParameters()
                myEncoderparams.Param(0) = New System.Drawing.Imaging.EncoderParameter(System.Drawing.Imaging.Encoder.Quality, Config.图像质量)

                Dim myImageCodecInfo As ImageCodecInfo()
                myImageCodecInfo = ImageCodecInfo.GetImageEncoders()
                Dim jgEncoder As ImageCodecInfo = Nothing
                Dim myImageCodec As ImageCodecInfo
                ' The loop keeps the last encoder whose MIME type is JPEG; the quality parameter
                ' built above is applied through it.
                For Each myImageCodec In myImageCodecInfo
                    If myImageCodec.MimeType = "image/jpeg" Then
                        jgEncoder = myImageCodec
                    End If
                Next myImageCodec
                If fName <> "" Or jgEncoder IsNot Nothing Then
                    ' Mirroring replaces CAM1_img, so the thumbnail and QR read below also see the
                    ' mirrored image; the PDF branch does not mirror.
                    If Config.isMirrorBitmap = 1 Then
                        CAM1_img = BitmapMirror(CAM1_img)
                    End If
                    CAM1_img.Save(fName, jgEncoder, myEncoderparams)
                End If
            ElseIf ComboBox文件类型.SelectedIndex = 0 Then     '保存bmp
                FileName = FileName + ".bmp"
                fName = TextBox文件目录.Text + subDir + "\" + FileName
                Try
                    If Config.isMirrorBitmap = 1 Then
                        CAM1_img = BitmapMirror(CAM1_img)
                    End If
                    ' A failed save ends the capture here; no thumbnail, list entry or counter
                    ' update follows.
                    CAM1_img.Save(fName, ImageFormat.Bmp)
                Catch ex As Exception
                    MsgBox(ex.Message)
                    CAM1_img.Dispose()
                    Exit Sub
                End Try
            ElseIf ComboBox文件类型.SelectedIndex = 2 Then     '保存TIFF
                FileName = FileName + ".tif"
                fName = TextBox文件目录.Text + subDir + "\" + FileName
                Try
                    If Config.isMirrorBitmap = 1 Then
                        CAM1_img = BitmapMirror(CAM1_img)
                    End If
                    CAM1_img.Save(fName, ImageFormat.Tiff)
                Catch ex As Exception
                    MsgBox(ex.Message)
                    CAM1_img.Dispose()
                    Exit Sub
                End Try
            ElseIf ComboBox文件类型.SelectedIndex = 3 Then     '保存pdf
                ' The PDF is written by 導出 logic in 导出PDF函数 and then passed to PdfEncrypt by path;
                ' unlike the bitmap formats this branch has no Try, so its exceptions leave
                ' followUpPro.
                FileName = FileName + ".pdf"
                fName = TextBox文件目录.Text + subDir + "\" + FileName
                导出PDF函数(fName, CAM1_img)
                PdfEncrypt(fName)
            ElseIf ComboBox文件类型.SelectedIndex = 4 Then     '保存png
                FileName = FileName + ".png"
                fName = TextBox文件目录.Text + subDir + "\" + FileName
                Try
                    If Config.isMirrorBitmap = 1 Then
                        CAM1_img = BitmapMirror(CAM1_img)
                    End If
                    CAM1_img.Save(fName, ImageFormat.Png)
                Catch ex As Exception
                    MsgBox(ex.Message)
                    CAM1_img.Dispose()
                    Exit Sub
                End Try
            ElseIf ComboBox文件类型.SelectedIndex = 5 Then     '保存gif
                FileName = FileName + ".gif"
                fName = TextBox文件目录.Text + subDir + "\" + FileName
                Try
                    If Config.isMirrorBitmap = 1 Then
                        CAM1_img = BitmapMirror(CAM1_img)
                    End If
                    CAM1_img.Save(fName, ImageFormat.Gif)
                Catch ex As Exception
                    MsgBox(ex.Message)
                    CAM1_img.Dispose()
                    Exit Sub
                End Try
            End If

            ' The QR text is read from the image as saved, after any mirroring, and shown in the
            ' qr window.
            If CheckBoxQR.Checked Then
                qr.TextBox1.Text = GetQRString(CAM1_img)
                qr.Show()
                qr.Focus()
            End If

            '添加略缩图到ListView
            Try
                ' isShotOcr is a one-shot flag cleared here; OCR runs on the saved file whether or
                ' not a thumbnail is listed.
                If isShotOcr = True Then
                    Dim listImage As Bitmap
                    isShotOcr = False
                    If Config.OCR是否保存图片 = CheckState.Checked Then
                        listImage = GenThumbnail(CAM1_img)
                        ImageList1.Images.Add(CType(listImage, Image))
                        If Config.命名方式 = 5 Then
                            ' Mode 5 names start with the date folder; it is stripped for display,
                            ' while the item Name keeps the full path in fName for later lookups.
                            FileName = Replace(FileName, 当前日期 + "\", "")
                        End If
                        ' The image index equals the item count before adding, which matches the
                        ' thumbnail just added only while ImageList1 and ListView1 grow in step.
                        ListView1.Items.Add(FileName, ListView1.Items.Count)
                        ListView1.Items(ListView1.Items.Count - 1).Name = fName
                        ListView1.Items(ListView1.Items.Count - 1).EnsureVisible()
                    End If
                    OcrRisdu(fName, Config.文件格式OCRIndex)
                Else
                    ' With the Zhanping workflow on, the saved path goes there and no thumbnail is
                    ' listed.
                    If Config.ZhanpingIsStart = 1 Then
                        ZhanPingWorkFun(fName)
                    Else
                        Dim listImage As Bitmap
                        listImage = GenThumbnail(CAM1_img)
                        ImageList1.Images.Add(CType(listImage, Image))
                        If Config.命名方式 = 5 Then
                            FileName = Replace(FileName, 当前日期 + "\", "")
                        End If
                        ListView1.Items.Add(FileName, ListView1.Items.Count)
                        ListView1.Items(ListView1.Items.Count - 1).Name = fName
                        ListView1.Items(ListView1.Items.Count - 1).EnsureVisible()
                    End If
                End If
            Catch ex As Exception
                ' Listing errors are only reported; the frame is still disposed and the counter
                ' still advanced.
                MsgBox(ex.Message)
            End Try
            CAM1_img.Dispose()
            UpdateSuffix()                              '更新条码文件计数

            ' isCopy is one-shot: the saved file is sent to CopyToPrint once and the flag cleared.
            If isCopy Then
                printpath = fName
                CopyToPrint(fName)
                isCopy = False
            End If

        Else
            合并拍照(CAM1_img)
            CAM1_img.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Fits bmp into a 100 by 75 canvas keeping its aspect ratio, centred with transparent margins;
    ''' bmp is not disposed and the caller owns the returned bitmap.
    ''' </summary>
    Function GenThumbnail(ByVal bmp As Bitmap) As Bitmap
        Dim OriginalImage, ThumbnailImage As Bitmap
        Dim toDraw As Graphics

        OriginalImage = bmp
        Dim imageWidth As Integer = OriginalImage.Width
        Dim imageHeight As Integer = OriginalImage.Height

        Dim thumbWidth As Integer = 100
        Dim thumbHeight As Integer = 75

        Dim wGap As Integer = 0                             ' 缩略图边缘和方形间的空隙
        Dim hGap As Integer = 0                             ' 缩略图边缘和方形间的空隙

        '-------------计算缩略图尺寸-------------
        If (imageWidth < 100 And imageHeight < 75) Then
            thumbWidth = imageWidth
            thumbHeight = imageHeight
        Else
            ' "/" is floating division; 1.33333333333333 is the 100:75 canvas ratio, so wider
            ' images fill the width and taller ones fill the height.
            If imageWidth / imageHeight >= 1.33333333333333 Then
                thumbWidth = 100
                thumbHeight = CInt(100 * (imageHeight / imageWidth))
            Else
                thumbHeight = 75
                thumbWidth = CInt(75 * (imageWidth / imageHeight))
            End If
        End If

        ' CInt rounds halves to even: a 120 by 50 image gives 100 by 42, gap (75-42)/2 = 16.5, so
        ' hGap is 16; a 3000 by 4000 image gives 56 by 75 with wGap 22.
        hGap = CInt((75 - thumbHeight) / 2)
        wGap = CInt((100 - thumbWidth) / 2)

        ' Images under 100 wide and under 75 high are centred at their own size, never enlarged; a
        ' new Bitmap has an alpha channel, so the Transparent clear gives see-through margins.
        ThumbnailImage = New Bitmap(100, 75)
        toDraw = Graphics.FromImage(ThumbnailImage)

        toDraw.Clear(System.Drawing.Color.Transparent)
        toDraw.InterpolationMode = System.Drawing.Drawing2D.InterpolationMode.HighQualityBicubic
        toDraw.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.HighQuality

        Dim toRect As Rectangle = New Rectangle(wGap, hGap, thumbWidth, thumbHeight)
        Dim fromRect As Rectangle = New Rectangle(0, 0, imageWidth, imageHeight)

        toDraw.DrawImage(OriginalImage, toRect, fromRect, GraphicsUnit.Pixel)
        toDraw.Dispose()
        Return ThumbnailImage
    End Function
    '获取亮度 曝光值
    Private Sub Get_Set_Ctr()
        ' Reads the camera's brightness and exposure ranges into the sliders; the ranges must be
        ' set before Value, because a TrackBar throws when Value falls outside Minimum and
        ' Maximum.
        Dim defValue As Int32 = 0
        Dim curValue As Int32 = 0
        Dim max As Int32 = 0
        Dim min As Int32 = 0
        Dim stepValue As Int32 = 0

        '亮度,根据系统相机的亮度，还是自动设置自动曝光
        If Config.亮度值 <= 99 Then
            ' Config.亮度值 at or below 99 adopts the camera's current brightness when it lies in the
            ' reported range; otherwise the stored value is left as it was.
            Call CAM_ProGetA(0, min, max, stepValue, 亮度默认值, defValue, curValue)
            TrackBar亮度.Minimum = min
            TrackBar亮度.Maximum = max

            If curValue >= TrackBar亮度.Minimum And curValue <= TrackBar亮度.Maximum Then
                Config.亮度值 = curValue
                TrackBar亮度.Value = Config.亮度值
                Label亮度.Text = Config.亮度值
            End If
        Else
            defValue = 0
            curValue = 0
            Call CAM_ProGetA(0, min, max, stepValue, 亮度默认值, defValue, curValue)
            TrackBar亮度.Minimum = min
            TrackBar亮度.Maximum = max

            ' Above 99 the brightness is reset to the camera default, which is assigned to the
            ' slider without a range check.
            Config.亮度值 = 亮度默认值
            TrackBar亮度.Value = Config.亮度值
            Label亮度.Text = Config.亮度值
        End If

        '曝光
        defValue = 0
        curValue = 0
        ' The exposure query fills the shared 曝光最小值, 曝光最大值 and 曝光默认值 fields as well as the local
        ' values read below.
        Call CAM_CtlGetA(4, 曝光最小值, 曝光最大值, stepValue, 曝光默认值, defValue, curValue)
        TrackBar曝光.Minimum = 曝光最小值
        TrackBar曝光.Maximum = 曝光最大值

        '曝光是自动或者手动
        If curValue >= TrackBar曝光.Minimum And curValue <= TrackBar曝光.Maximum Then
            Config.曝光值 = curValue
            TrackBar曝光.Value = Config.曝光值
            Label曝光.Text = Config.曝光值
        End If

        ' A defValue of 1 from the exposure query turns on the auto-exposure box; any other value
        ' turns it off.
        If defValue = 1 Then
            CheckBox自动曝光.Checked = True
        Else
            CheckBox自动曝光.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' The native call fills bb with zero-terminated GB2312 bytes. The text up to the last colon is
    ''' returned, for example "ABC123:x" gives "ABC123"; a text without a colon is returned whole.
    ''' An empty first byte, or no zero in the first 1024 bytes, returns "".
    ''' </summary>
    Public Function GetBarCode(ByVal imgptr As IntPtr, ByVal ww As Integer, ByVal hh As Integer) As String
        Dim rv As Integer = 0
        Dim kk As Integer
        Dim bb As Byte()
        Dim myBarStr As String = ""

        ' New Byte(1024) holds 1025 bytes because the bound is the last index; the scan looks only
        ' at the first 1024.
        bb = New Byte(1024) {}
        For kk = 0 To 1023
            bb(kk) = 0
        Next kk
        skRecogBarcodeImage(imgptr, ww, hh, bb)
        For kk = 0 To 1023
            If bb(kk) <> 0 Then
                Continue For
            End If
            ' rv is the index of the first zero, i.e. the text length; it stays 0 when no zero is
            ' found, which the summary treats as no result.
            rv = kk
            Exit For
        Next kk
        If rv > 0 Then
            Dim tt As Byte()

            ' Copies exactly rv bytes, e.g. "AB:1" followed by a zero gives rv 4 and a 4-byte
            ' array.
            tt = New Byte(rv - 1) {}
            For kk = 0 To rv - 1
                tt(kk) = bb(kk)
            Next kk
            myBarStr = System.Text.Encoding.GetEncoding("gb2312").GetString(tt)
            If myBarStr.LastIndexOf(":") >= 0 Then myBarStr = myBarStr.Substring(0, myBarStr.LastIndexOf(":"))
        End If

        Return myBarStr
    End Function

    Private Function GetCamCount() As Int32
        ' Returns the device count straight from the native library.
        Return (CAM_GetDevCount())
    End Function

    ''' <summary>
    ''' CAM_EnumFormat returns a count of triples (format, width, height) laid out flat in the
    ''' array; at most 341 triples fit in the 1024-entry buffer.
    ''' </summary>
    Private Function GetCamFormat(ByVal id As Int32) As Int32
        Dim camcount As Int32
        Dim fmt As Byte()
        Dim i, num As Int32
        Dim bz As Int32

        fmt = New Byte(1023) {}
        Dim format As Int32() = New Int32(1023) {}
        camcount = CAM_EnumFormat(id, format, fmt)

        bz = 0
        num = 0
        ' Adds each format code that differs from the previous triple's code, so codes 1, 1, 2, 2
        ' give 1 + 2 = 3; a code that reappears after another is added again.
        For i = 0 To camcount * 3 - 1 Step 3
            If format(i) <> bz Then
                num = num + format(i)
                bz = format(i)
            End If
        Next
        Return num
    End Function

    ''' <summary>
    ''' Two passes: first counts the triples matching format, then fills the array with their
    ''' heights (third entry), in enumeration order.
    ''' </summary>
    Private Function GetCamPixHeights(ByVal id As Int32, ByVal format As Int32) As Integer()
        Dim camcount As Integer
        Dim fmt As Byte()
        Dim pixlist() As Integer
        Dim pix() As Integer
        Dim i, num, bz As Integer

        fmt = New Byte(1023) {}
        pixlist = New Int32(1023) {}
        camcount = CAM_EnumFormat(id, pixlist, fmt)
        bz = 0
        For i = 0 To camcount * 3 - 1 Step 3
            If pixlist(i) = format Then
                bz = bz + 1
            End If
        Next
        ' With no match bz is 0 and New Int32(-1) yields an empty array rather than Nothing.
        pix = New Int32(bz - 1) {}
        num = 0
        For i = 0 To camcount * 3 - 1 Step 3
            If pixlist(i) = format Then
                pix(num) = pixlist(i + 2)
                num = num + 1
            End If
        Next
        Return pix
    End Function

    ''' <summary>
    ''' Same two-pass scan as GetCamPixHeights but takes the width from the second entry of each
    ''' triple, so the two arrays line up index by index.
    ''' </summary>
    Private Function GetCamPixWidths(ByVal id As Int32, ByVal format As Int32) As Integer()
        Dim camcount As Integer
        Dim fmt As Byte()
        Dim pixlist() As Integer
        Dim pix() As Integer
        Dim i, num, bz As Integer

        fmt = New Byte(1023) {}
        pixlist = New Int32(1023) {}
        camcount = CAM_EnumFormat(id, pixlist, fmt)
        bz = 0
        For i = 0 To camcount * 3 - 1 Step 3
            If pixlist(i) = format Then
                bz = bz + 1
            End If
        Next
        pix = New Int32(bz - 1) {}
        num = 0
        For i = 0 To camcount * 3 - 1 Step 3
            If pixlist(i) = format Then
                pix(num) = pixlist(i + 1)
                num = num + 1
            End If
        Next
        Return pix
    End Function

    ''' <summary>
    ''' Returns the last installed encoder with the TIFF MIME type, or Nothing when none is found.
    ''' </summary>
    Public Function getCodecForstring() As System.Drawing.Imaging.ImageCodecInfo
        Dim myImageCodecInfo As ImageCodecInfo()
        myImageCodecInfo = ImageCodecInfo.GetImageEncoders()
        Dim tiffCodecinfo As ImageCodecInfo = Nothing
        Dim myImageCodec As ImageCodecInfo
        For Each myImageCodec In myImageCodecInfo
            If myImageCodec.MimeType = "image/tiff" Then
                tiffCodecinfo = myImageCodec
            End If
        Next myImageCodec
        Return tiffCodecinfo
    End Function

End Class
