' Runs after each camera capture: followUpPro takes the frame in the shared CAM1_img and may
' correct its direction and add a watermark. It then builds a file name from the configured naming
' mode, sets the DPI, passes the image to the multi-PDF step and saves it in the selected format.
' Finally it adds a thumbnail and a list entry and disposes CAM1_img, so callers must not use that
' bitmap afterwards. The other members read brightness and exposure ranges from KHCAPDLLscan.dll
' into the track bars, list capture formats as (format, width, height) triples, and read barcodes
' through BarcodeDll.dll into a zero-terminated gb2312 buffer.
Option Strict Off
Imports System.Runtime.InteropServices
Imports System.Drawing
Imports System

Imports System.Drawing.Drawing2D
Imports System.IO
Imports System.Drawing.Printing
Imports BarcodeLib.Barcode
Imports System.Drawing.Imaging
Imports ZXing
Imports Spire.Pdf
Imports NPOI.HPSF
Imports Newtonsoft.Json.Linq
Imports Newtonsoft.Json
Imports System.Web.HttpUtility

Partial Public Class RalretraScan
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills min, max, step, default, flag and current value for control id. Get_Set_Ctr passes
    ''' Val2 in the flag slot and mode2 in the value slot, so there Val2 is the auto flag and mode2
    ''' the current exposure.
    ''' </summary>
    Declare Function CAM_CtlGetA Lib "KHCAPDLLscan.dll" (ByVal id As Integer, ByRef min As Integer, ByRef max As Integer, ByRef ste As Integer, ByRef def As Integer, ByRef flag As Integer, ByRef val As Integer) As Integer
    ''' <summary>
    ''' Same out-parameter layout as CAM_CtlGetA; Get_Set_Ctr queries id 0 for brightness.
    ''' </summary>
    Declare Function CAM_ProGetA Lib "KHCAPDLLscan.dll" (ByVal id As Integer, ByRef min As Integer, ByRef max As Integer, ByRef ste As Integer, ByRef def As Integer, ByRef flag As Integer, ByRef val As Integer) As Integer

    ''' <summary>
    ''' Each early Return below disposes CAM1_img first, except the exception-free JPEG save path,
    ''' which falls through to the common dispose at the end.
    ''' </summary>
    Private Sub followUpPro()
        If Config.isCheckDir = 1 Then
            CheckDirection(CAM1_img)
        End If
        If myMainCam.isWaterMark Then
            CAM1_img = ConfigWaterMark(CAM1_img)
        End If
        ' Merge or ID-card capture skips naming and saving entirely and goes to 合并拍照 instead.
        If CheckBox图像合并.Checked = False And CheckBox身份证.Checked = False Then

            Dim suffix As String = GetSuffix()
            Dim s_path As String = ""

            Dim s_title As String = ""
            ' Mode 1 joins the naming rule and the running suffix, for example rule "scan" and
            ' suffix 3 give "scan_3"; an empty rule leaves just the suffix.
            If Config.命名方式 = 1 Then
                If Config.命名规则 <> "" Then
                    s_title = Config.命名规则 + "_" + suffix

                Else
                    s_title = suffix

                End If
            ElseIf Config.命名方式 = 2 Then
                ' Timestamp to hundredths of a second, 16 digits, the fallback name for every
                ' mode.
                s_title = Format(Now, "yyyyMMddHHmmssff")
            ElseIf Config.命名方式 = 3 Then
                ' Mode 3 names by barcode text. BarString and BarCount number repeats: the first
                ' "A1" stays "A1", the next two become "A1_1" and "A1_2", and a new code resets
                ' the count.
                s_title = BarCodeStr
                If s_title = "" Then
                    s_title = Format(Now, "yyyyMMddHHmmssff")
                Else

                    If s_title = BarString Then
                        BarCount += 1
                        suffix = BarCount
                        s_title &= "_" & suffix
                    Else
                        BarString = s_title
                        BarCount = 0
                    End If
                End If
                ' When FindChar reports a match in the title, the barcode name is dropped for a
                ' timestamp.
                If FindChar(s_title) Then
                    s_title = Format(Now, "yyyyMMddHHmmssff")
                End If
            ElseIf Config.命名方式 = 4 Then
                ' The dialog is shown only for manual shots. During smart or timed shooting the
                ' last FileNameStr is reused, with the time added so each shot keeps its file.
                If WiseShoot.Visible = False And TimingShot.Visible = False Then
                    InputFileName.ShowDialog()
                End If
                s_title = InputFileName.FileNameStr
                If s_title = "" Then
                    s_title = Format(Now, "yyyyMMddHHmmssff")
                ElseIf WiseShoot.Visible Or TimingShot.Visible Then
                    s_title = s_title & "_" & Format(Now, "yyyyMMddHHmmssff")
                End If
            ElseIf Config.命名方式 = 5 Then

                ' Mode 5 puts files in a per-date subfolder created here. The folder is part of
                ' s_title and is stripped again before the title is listed.
                Dim dirname As String = TextBox文件目录.Text & "\" + 当前日期
                If Dir(dirname, vbDirectory) = vbNullString Then MkDir(dirname)
                s_title = 当前日期 + "\" + Format(Now, "yyyyMMddHHmmssff")
            ElseIf Config.命名方式 = 6 Then
                ' Mode 6 reads the code from the captured image itself, with the same repeat
                ' numbering as mode 3.
                s_title = GetQRString(CAM1_img)

                If s_title = "" Then
                    s_title = Format(Now, "yyyyMMddHHmmssff")
                Else

                    If s_title = BarString Then
                        BarCount += 1
                        suffix = BarCount
                        s_title &= "_" & suffix
                    Else
                        BarString = s_title
                        BarCount = 0
                    End If
                End If
                If FindChar(s_title) Then
                    s_title = Format(Now, "yyyyMMddHHmmssff")
                End If
            End If
            Dim sdir1 = ""
            ' The custom folder sits between the output directory and the title. In mode 5 the
            ' date folder must also exist inside it, because s_title starts with 当前日期\.
            If CheckBox定义文件夹.Checked Then
                Dim sdir As String = TextBox定义文件夹.Text
                If sdir.Length > 0 Then
                    sdir1 = "\" + sdir
                    Dim dirname As String = TextBox文件目录.Text & sdir1
                    If Dir(dirname, vbDirectory) = vbNullString Then MkDir(dirname)
                    If Config.命名方式 = 5 AndAlso Dir(dirname & "\" & 当前日期, vbDirectory) = vbNullString Then MkDir(dirname & "\" & 当前日期)
                End If
            End If

            ' Every branch applies Config.XDPI/YDPI except a 1600-wide camera at resolution index
            ' 0, which is stamped 166×166 DPI.
            If CAM1_img IsNot Nothing Then
                If myMainCam.maxWidth = 3264 Then
                    If ComboBox主头分辨率.SelectedIndex <> 0 Then
                        CAM1_img.SetResolution(Config.XDPI, Config.YDPI)
                    Else
                        CAM1_img.SetResolution(Config.XDPI, Config.YDPI)
                    End If
                ElseIf myMainCam.maxWidth = 4208 Then  '4208
                    If ComboBox主头分辨率.SelectedIndex <> 0 Then
                        CAM1_img.SetResolution(Config.XDPI, Config.YDPI)
                    Else

                        CAM1_img.SetResolution(Config.XDPI, Config.YDPI)
                    End If
                ElseIf myMainCam.maxWidth = 4608 Then
                    If ComboBox主头分辨率.SelectedIndex <> 0 Then
                        CAM1_img.SetResolution(Config.XDPI, Config.YDPI)
                    Else

                        CAM1_img.SetResolution(Config.XDPI, Config.YDPI)
                    End If
                ElseIf myMainCam.maxWidth = 3840 Then
                    If ComboBox主头分辨率.SelectedIndex <> 0 Then
                        CAM1_img.SetResolution(Config.XDPI, Config.YDPI)
                    Else
                        CAM1_img.SetResolution(Config.XDPI, Config.YDPI)
                    End If

                ElseIf myMainCam.maxWidth = 1600 Then
                    If ComboBox主头分辨率.SelectedIndex <> 0 Then
                        CAM1_img.SetResolution(Config.XDPI, Config.YDPI)
                    Else
                        CAM1_img.SetResolution(166, 166)
                    End If
                Else
                    CAM1_img.SetResolution(Config.XDPI, Config.YDPI)
                End If
            End If
            ' Runs before the individual save. When combining into a multi-page PDF without
            ' keeping source images, no separate file is written and nothing is thumbnailed or
            ' listed.
            multiPDFpPro(s_title, CAM1_img)
            If CheckBox保留素材.Checked = False And multiPDFCombine = True Then
                CAM1_img.Dispose()
                Return
            End If
            ' File type index: 0 bmp, 1 jpg, 2 tif, 3 pdf, 4 png, 5 gif.
            If ComboBox文件类型.SelectedIndex = 1 Then
                s_title &= ".jpg"
                s_path = TextBox文件目录.Text & sdir1 & "\" & s_title
                Dim jgpEncoder As ImageCodecInfo
                Dim ps As New System.Drawing.Imaging.EncoderParameters()
                ' Config.图像质量 is passed as the JPEG quality encoder parameter.
                ps.Param(0) = New System.Drawing.Imaging.EncoderParameter(Encoder.Quality, Config.图像质量)
                '图象质量
                Dim Codecs As ImageCodecInfo() = ImageCodecInfo.GetImageEncoders
                jgpEncoder = Nothing
                ' If several encoders report image/jpeg, the last one wins.
                For Each codec As ImageCodecInfo In Codecs
                    If codec.MimeType = "image/jpeg" Then
                        jgpEncoder = codec
                    End If
                Next
                If s_path <> "" Or jgpEncoder IsNot Nothing Then
                    ' Existing files are never overwritten. The message follows the language
                    ' index: 0 Simplified Chinese, 1 Traditional Chinese, 2 English; any other
                    ' index returns silently.
                    Dim FileExists As Boolean = CheckFileExists(s_path)
                    If FileExists = True Then
                        CAM1_img.Dispose()
                        If ComboBox语言.SelectedIndex = 0 Then
                            MsgBox("拍照失败,图片已存在!")
                            Return
                        ElseIf ComboBox语言.SelectedIndex = 1 Then
                            MsgBox("拍照失敗,圖片已存在!")
                            Return
                        ElseIf ComboBox语言.SelectedIndex = 2 Then
                            MsgBox("Failed to take a picture, the picture already exists!")
                            Return
                        End If
                        Return
                    Else

                        ' This save is not inside a Try, so a write error propagates out of
                        ' followUpPro without the dispose or listing below.
                        CAM1_img.Save(s_path, jgpEncoder, ps)

                    End If
                End If
            ElseIf ComboBox文件类型.SelectedIndex = 0 Then
                s_title &= ".bmp"
                s_path = TextBox文件目录.Text & sdir1 & "\" & s_title
                Dim FileExists As Boolean = CheckFileExists(s_path)
                If FileExists = True Then
                    CAM1_img.Dispose()
                    If ComboBox语言.SelectedIndex = 0 Then
                        MsgBox("拍照失败,图片已存在!")
                        Return
                    ElseIf ComboBox语言.SelectedIndex = 1 Then
                        MsgBox("拍照失敗,圖片已存在!")
                        Return
                    ElseIf ComboBox语言.SelectedIndex = 2 Then
                        MsgBox("Failed to take a picture, the picture already exists!")
                        Return
                    End If
                    Return
                Else

                    ' A failed save is reported, and the capture is not thumbnailed or listed.
                    Try
                        CAM1_img.Save(s_path, System.Drawing.Imaging.ImageFormat.Bmp)

                    Catch ex As Exception
                        MsgBox(ex.Message)
                        CAM1_img.Dispose()
                        Return
                    End Try
                End If
            ElseIf ComboBox文件类型.SelectedIndex = 2 Then
                s_title &= ".tif"
                s_path = TextBox文件目录.Text & sdir1 & "\" & s_title
                Dim FileExists As Boolean = CheckFileExists(s_path)
                If FileExists = True Then
                    CAM1_img.Dispose()
                    If ComboBox语言.SelectedIndex = 0 Then
                        MsgBox("拍照失败,图片已存在!")
                        Return
                    ElseIf ComboBox语言.SelectedIndex = 1 Then
                        MsgBox("拍照失敗,圖片已存在!")
                        Return
                    ElseIf ComboBox语言.SelectedIndex = 2 Then
                        MsgBox("Failed to take a picture, the picture already exists!")
                        Return
                    End If
                    Return
                Else

                    Try
                        CAM1_img.Save(s_path, System.Drawing.Imaging.ImageFormat.Tiff)

                    Catch ex As Exception
                        MsgBox(ex.Message)
                        CAM1_img.Dispose()
                        Return
                    End Try
                End If
            ElseIf ComboBox文件类型.SelectedIndex = 3 Then
                ' The PDF branch has no existence check; the file is written and then encrypted in
                ' place at the same path.
                s_title &= ".pdf"
                s_path = TextBox文件目录.Text & sdir1 & "\" & s_title
                导出PDF函数(s_path, CAM1_img)
                PdfEncrypt(s_path)
            ElseIf ComboBox文件类型.SelectedIndex = 4 Then
                s_title &= ".png"
                s_path = TextBox文件目录.Text & sdir1 & "\" & s_title
                Dim FileExists As Boolean = CheckFileExists(s_path)
                If FileExists = True Then
                    CAM1_img.Dispose()
                    If ComboBox语言.SelectedIndex = 0 Then
                        MsgBox("拍照失败,图片已存在!")
                        Return
                    ElseIf ComboBox语言.SelectedIndex = 1 Then
                        MsgBox("拍照失敗,圖片已存在!")
                        Return
                    ElseIf ComboBox语言.SelectedIndex = 2 Then
                        MsgBox("Failed to take a picture, the picture already exists!")
                        Return
                    End If
                    Return
                Else

                    Try
                        CAM1_img.Save(s_path, System.Drawing.Imaging.ImageFormat.Png)

                    Catch ex As Exception
                        MsgBox(ex.Message)
                        CAM1_img.Dispose()
                        Return
                    End Try
                End If
            ElseIf ComboBox文件类型.SelectedIndex = 5 Then
                s_title &= ".gif"
                s_path = TextBox文件目录.Text & sdir1 & "\" & s_title
                Dim FileExists As Boolean = CheckFileExists(s_path)
                If FileExists = True Then
                    CAM1_img.Dispose()
                    If ComboBox语言.SelectedIndex = 0 Then
                        MsgBox("拍照失败,图片已存在!")
                        Return
                    ElseIf ComboBox语言.SelectedIndex = 1 Then
                        MsgBox("拍照失敗,圖片已存在!")
                        Return
                    ElseIf ComboBox语言.SelectedIndex = 2 Then
                        MsgBox("Failed to take a picture, the picture already exists!")
                        Return
                    End If
                    Return
                Else

                    Try
                        CAM1_img.Save(s_path, ImageFormat.Gif)
                    Catch ex As Exception
                        MsgBox(ex.Message)
                        CAM1_img.Dispose()
                        Return
                    End Try
                End If
            End If

            ' When the QR option is on, the decoded text of the capture is shown in the qr window.
            If CheckBoxQR.Checked Then
                qr.TextBox1.Text = GetQRString(CAM1_img)
                qr.Show()
                qr.Focus()
            End If
            Try

                ' Thumbnail and list entry share an index: the item's image index is Items.Count
                ' before the add, which matches the ImageList slot just appended. Any exception
                ' here is swallowed.
                Dim img As Bitmap = GenThumbnail(CAM1_img)
                ImageList1.Images.Add(img)
                ' Removes the date folder prefix added in mode 5 so only the file name is shown.
                If Config.命名方式 = 5 Then
                    s_title = Replace(s_title, 当前日期 + "\", "")
                End If
                ' isShotOcr is a one-shot flag, cleared here. An OCR shot is listed only when
                ' Config.OCR是否保存图片 is 1, but OCR always runs on the saved path.
                If isShotOcr Then
                    isShotOcr = False
                    If Config.OCR是否保存图片 = 1 Then

                        ListView1.Items.Add(s_title, ListView1.Items.Count)
                        ' The item's Name holds the full path while its text holds the display
                        ' title.
                        ListView1.Items.Item(ListView1.Items.Count - 1).Name = s_path
                        ' listview滚动到当前位置
                        ListView1.Items.Item(ListView1.Items.Count - 1).EnsureVisible()
                    End If
                    OcrYunMai(s_path, Config.文件格式OCRIndex)

                Else
                    ListView1.Items.Add(s_title, ListView1.Items.Count)
                    ListView1.Items.Item(ListView1.Items.Count - 1).Name = s_path
                    ' listview滚动到当前位置
                    ListView1.Items.Item(ListView1.Items.Count - 1).EnsureVisible()
                End If

            Catch ex As Exception
            End Try
            CAM1_img.Dispose()
            ' Advances the running suffix only after a save that reached this point, so a failed
            ' or duplicate shot does not consume a number.
            UpdateSuffix()
            ' isCopy is also one-shot: the saved path becomes printpath and is sent to
            ' CopyToPrint, then the flag is cleared.
            If isCopy Then
                printpath = s_path
                CopyToPrint(s_path)

                isCopy = False
            End If
        Else
            合并拍照(CAM1_img)
            CAM1_img.Dispose()
        End If

    End Sub

    ''' <summary>
    ''' Fits the image into a 100×75 transparent canvas, keeping its aspect ratio and centring it.
    ''' 3000×4000 gives 56×75 at x offset 22, and 120×50 gives 100×42 at y offset 16, because
    ''' Math.Round rounds 16.5 to even. The input bitmap is not disposed; the caller owns both
    ''' bitmaps.
    ''' </summary>
    Public Function GenThumbnail(bmp As Bitmap) As Bitmap
        Dim img As Bitmap
        img = bmp
        Dim objBit As Bitmap
        Dim objGraphic As Graphics
        Dim mWidth As Integer
        Dim mHeight As Integer
        Dim mImgWidth As Integer = 100  '放缩图宽度
        Dim mImgHeight As Integer = 75   '放缩图高度
        Dim Mx As Integer = 0
        Dim My As Integer = 0
        mWidth = img.Width
        mHeight = img.Height
        ' Only images under both limits keep their native size; 120×50 is still scaled because the
        ' check uses And.
        If mWidth < 100 And mHeight < 75 Then
            mImgWidth = mWidth
            mImgHeight = mHeight
        Else
            ' A wider-than-4:3 source is limited by width, a taller one by height.
            If (mWidth / mHeight) >= (mImgWidth / mImgHeight) Then
                mImgWidth = 100
                mImgHeight = Math.Round(100 * (mHeight / mWidth))

            Else
                mImgHeight = 75
                mImgWidth = Math.Round(75 * (mWidth / mHeight))
            End If

        End If
        My = Math.Round((75 - mImgHeight) / 2)
        Mx = Math.Round((100 - mImgWidth) / 2)
        objBit = New Bitmap(100, 75)
        objGraphic = Graphics.FromImage(objBit)
        With objGraphic
            .Clear(Color.Transparent)
            .InterpolationMode = System.Drawing.Drawing2D.InterpolationMode.HighQualityBicubic
            .SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.HighQuality
        End With

        Dim rect1 As New Rectangle(Mx, My, mImgWidth, mImgHeight)
        Dim rect2 As New Rectangle(0, 0, mWidth, mHeight)
        objGraphic.DrawImage(img, rect1, rect2, System.Drawing.GraphicsUnit.Pixel)
        objGraphic.Dispose()
        Return objBit
    End Function
    ''' <summary>
    ''' Loads brightness and exposure limits from the device into the track bars. Minimum and
    ''' Maximum are set before Value, because a TrackBar rejects a Value outside its range.
    ''' </summary>
    Private Sub Get_Set_Ctr()
        Dim mode As Integer, Val4 As Integer
        Dim E3Min As Integer, E3Max As Integer, E3Ste As Integer


        Dim mode2 As Integer, Val2 As Integer


        ' A stored brightness of 99 or less is replaced by the device's current value when that
        ' value lies in range. A higher stored value is reset to the device default.
        If Config.亮度值 <= 99 Then
            CAM_ProGetA(0, E3Min, E3Max, E3Ste, 亮度默认值, mode, Val4)
            Me.TrackBar亮度.Minimum = E3Min
            Me.TrackBar亮度.Maximum = E3Max
            If Val4 >= TrackBar亮度.Minimum And Val4 <= TrackBar亮度.Maximum Then
                Config.亮度值 = Val4
                TrackBar亮度.Value = CInt(Config.亮度值)
                Label亮度.Text = Config.亮度值
            End If
        Else
            mode2 = 0
            Val2 = 0

            CAM_ProGetA(0, E3Min, E3Max, E3Ste, 亮度默认值, mode2, Val2)
            Me.TrackBar亮度.Minimum = E3Min
            Me.TrackBar亮度.Maximum = E3Max
            Config.亮度值 = 亮度默认值
            TrackBar亮度.Value = CInt(Config.亮度值)
            Label亮度.Text = Config.亮度值
        End If
        Val2 = 0
        mode2 = 0
        ' Argument order matters: Val2 receives the auto flag and mode2 the current exposure,
        ' which is why mode2 is range-checked and Val2 is compared with 1.
        CAM_CtlGetA(4, 曝光最小值, 曝光最大值, E3Ste, 曝光默认值, Val2, mode2)  '曝光
        Me.TrackBar曝光.Minimum = 曝光最小值
        Me.TrackBar曝光.Maximum = 曝光最大值
        If mode2 >= TrackBar曝光.Minimum And mode2 <= TrackBar曝光.Maximum Then
            Config.曝光值 = mode2
            TrackBar曝光.Value = Config.曝光值
            Label曝光.Text = Config.曝光值
        End If

        If Val2 = 1 Then  ' 自动曝光
            CheckBox自动曝光.Checked = True
        Else
            CheckBox自动曝光.Checked = False
        End If
    End Sub
    ''' <summary>
    ''' Clears a buffer, lets the native reader write zero-terminated text into it and decodes the
    ''' bytes before the first zero as gb2312. The text is cut before its last colon, so "ABC123:QR"
    ''' yields "ABC123".
    ''' </summary>
    Function GetBarCode(imgptr As IntPtr, ww As Integer, hh As Integer) As String
        Dim i As Integer = 0
        Dim sZone As String = ""
        Dim buff(1024) As Byte
        For k As Integer = 0 To 1023
            buff(k) = 0
        Next k

        skRecogBarcodeImage(imgptr, ww, hh, buff)

        Dim ii As Integer = 0
        For ii = 0 To 1023
            If buff(ii) = 0 Then
                i = ii
                Exit For
            End If
        Next

        ' i stays 0 when the first byte is zero or no zero occurs in bytes 0 to 1023; either case
        ' returns an empty string.
        If (i > 0) Then
            Dim a(i - 1) As Byte
            For ii = 0 To i - 1
                a(ii) = buff(ii)
            Next ii
            sZone = System.Text.Encoding.GetEncoding("gb2312").GetString(a)
            sZone = sZone.Substring(0, sZone.LastIndexOf(":"))
        End If
        Return sZone
    End Function
    Declare Function CAM_GetDevCount Lib "KHCAPDLLscan.dll" () As Integer
    Private Function GetCamCount() As Integer
        Dim din As Integer = 0
        din = CAM_GetDevCount()
        Return din
    End Function
    Declare Function CAM_EnumFormat Lib "KHCAPDLLscan.dll" (ByVal id As Integer, ByVal format() As Integer, ByVal path As Byte()) As Integer
    ''' <summary>
    ''' The format buffer holds (format, width, height) triples, and "all" counts triples. The sum
    ''' adds each format code that differs from the one before it: codes 1,1,2,2 give 3, while 1,2,1
    ''' give 4 because only neighbouring repeats are skipped.
    ''' </summary>
    Private Function GetCamFormat(ByVal id As Integer) As Integer
        Dim path(1023) As Byte
        Dim format(1023) As Integer
        Dim all As Integer
        Dim pre As Integer
        Dim total As Integer
        Dim i As Integer

        all = CAM_EnumFormat(id, format, path)
        pre = 0
        total = 0
        For i = 0 To 3 * all - 1 Step 3
            If format(i) <> pre Then
                total += format(i)
                pre = format(i)
            End If
        Next i
        Return total
    End Function
    ''' <summary>
    ''' Two passes: the first counts triples with the requested format, the second copies their
    ''' heights from slot i+2. No match gives ReDim ph(-1), an empty array.
    ''' </summary>
    Private Function GetCamPixHeights(ByVal id As Integer, ByVal format As Integer) As Integer()
        Dim path(1023) As Byte
        Dim fm(1023) As Integer
        Dim all As Integer
        Dim i As Integer
        Dim ct As Integer
        Dim k As Integer
        Dim ph() As Integer
        all = CAM_EnumFormat(id, fm, path)
        ct = 0
        For i = 0 To 3 * all - 1 Step 3
            If fm(i) = format Then ct += 1
        Next i
        ReDim ph(ct - 1)
        k = 0
        For i = 0 To 3 * all - 1 Step 3
            If fm(i) = format Then
                ph(k) = fm(i + 2)
                k = k + 1
            End If
        Next i
        Return ph
    End Function
    ''' <summary>
    ''' Same as GetCamPixHeights but copies widths from slot i+1, so both arrays list the same modes
    ''' in the same order.
    ''' </summary>
    Private Function GetCamPixWidths(ByVal id As Integer, ByVal format As Integer) As Integer()
        Dim path(1023) As Byte
        Dim fm(1023) As Integer
        Dim all As Integer
        Dim i As Integer
        Dim ct As Integer
        Dim k As Integer
        Dim ph() As Integer
        all = CAM_EnumFormat(id, fm, path)
        ct = 0
        For i = 0 To 3 * all - 1 Step 3
            If fm(i) = format Then ct += 1
        Next i
        ReDim ph(ct - 1)
        k = 0
        For i = 0 To 3 * all - 1 Step 3
            If fm(i) = format Then
                ph(k) = fm(i + 1)
                k = k + 1
            End If
        Next i
        Return ph
    End Function
    ''' <summary>
    ''' Used by GetBarCode, which provides the output buffer.
    ''' </summary>
    Declare Function skRecogBarcodeImage Lib "BarcodeDll.dll" (ByVal imgptr As IntPtr, ByVal ww As Integer, ByVal hh As Integer, ByVal data() As Byte) As Integer


    ''' <summary>
    ''' Returns the last encoder reporting image/tiff, or Nothing when there is none.
    ''' </summary>
    Public Function getCodecForstring() As ImageCodecInfo
        Dim encs() As ImageCodecInfo = ImageCodecInfo.GetImageEncoders()
        Dim codec As ImageCodecInfo = Nothing
        For Each enc As ImageCodecInfo In encs

            If enc.MimeType = "image/tiff" Then codec = enc

        Next
        Return codec
    End Function

End Class
