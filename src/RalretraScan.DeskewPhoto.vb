' Turns the current camera frame CAM1_img into one image, or up to five, and saves each. For each
' region, getCutParameter is called with pVal, and the box is copied out of the frame. The box is
' rotated by 角度 on a square canvas as wide as its diagonal, and a centred last_w by last_h window
' is cut back out. That crop goes either to the merge path or through direction check, black-edge
' fill, watermark, naming, PDF handling, saving, listing, OCR and copy-to-print. BarString,
' BarCount, isShotOcr, isCopy and the suffix carry over between shots, and pVal and CAM1_img are
' cleared at the end.
Imports System
Imports System.IO
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports NPOI.SS.UserModel
Imports NPOI.HSSF.UserModel
Imports System.Linq
Imports Spire.Pdf
Imports System.Windows.Forms
Imports Spire.Pdf.Widget
Imports Spire.Pdf.Annotations
Imports Spire.Pdf.Fields
Imports Spire.Pdf.Graphics
Imports System.Drawing
Imports System.Drawing.Printing
Imports Microsoft.VisualBasic
Imports Microsoft.VisualBasic.FileIO
Imports System.Text
Partial Public Class RalretraScan
    Inherits System.Windows.Forms.Form

#Region "纠偏拍照 图像保存"
    Private Sub 纠偏拍照()
        Dim x_dpi As Integer = Config.XDPI
        Dim y_dpi As Integer = Config.YDPI
        ' Both conditions are checked, since And does not short-circuit. Only when the camera's
        ' maxWidth is 3264 and the first main-camera resolution is selected is the configured DPI
        ' replaced by fixed values. The value is 254 when Config.isE1000 is 1 and 270 otherwise.
        ' These DPI values are written into every saved bitmap through SetResolution below.
        If myMainCam.maxWidth = 3264 And ComboBox主头分辨率.SelectedIndex = 0 Then
            If Config.isE1000 = 1 Then
                x_dpi = 254
                y_dpi = 254
            Else
                x_dpi = 270
                y_dpi = 270
            End If
        End If
        ' Despite the name, the counter goes up for each region whose box is 100 pixels or less in
        ' width or height, meaning a region that was skipped.
        Dim 取消回退计数 As Integer = 0   '计数成功获取最大化矩形文件数
        Dim ii_max As Integer
        ' Multi-image cropping tries regions 1 to 5; otherwise only region 1 is processed.
        If Config.是否多图裁剪 = True Then
            ii_max = 5
        Else
            ii_max = 1
        End If
        For ii As Integer = 1 To ii_max
            ' The code reads x_min, x_max, y_min, y_max, last_w, last_h and 角度 right after this
            ' call, so those values must belong to region ii by the time it returns.
            Call getCutParameter(pVal, ii)
            ' A region is processed only if its box is more than 100 pixels in both directions.
            ' Anything smaller is counted and skipped.
            If (x_max - x_min > 100) And (y_max - y_min > 100) Then
                Dim intW As Integer = Math.Abs(x_max - x_min)   '获得拍照绘制图片的大小为多大2020.06.16
                Dim intH As Integer = Math.Abs(y_max - y_min)   '获得拍照绘制图片的大小为多大2020.06.16
                ' The size is rounded to a multiple of 4 using Math.Round, which rounds to even.
                ' For example, 1003 becomes 250.75, then 251, then 1004, while 1002 becomes 250.5,
                ' then 250, then 1000. The source rectangle can therefore reach a pixel or two
                ' past x_max or y_max.
                intW = Math.Round(intW / 4)
                intW = intW * 4
                intH = Math.Round(intH / 4)
                intH = intH * 4
                If intW = 0 Then
                    intW = intW + 32
                End If
                If intH = 0 Then
                    intH = intH + 32
                End If
                ' The first bitmap holds the unrotated crop of the camera frame, starting at
                ' (x_min, y_min).
                Dim rotate_map As Bitmap = New Bitmap(intW, intH, Imaging.PixelFormat.Format24bppRgb)   '第一张只对原始图像进行截取
                Dim g As Graphics = Graphics.FromImage(rotate_map)
                Dim srcrect As New Rectangle(x_min, y_min, intW, intH)          '源图像
                g.DrawImage(CAM1_img, 0, 0, srcrect, GraphicsUnit.Pixel)
                g.Dispose()
                ' The side of the square canvas is the diagonal of the crop, so the crop fits at
                ' any rotation angle. For example, a 300 by 400 crop gives 500.
                Dim new_w As Single = Math.Sqrt(rotate_map.Width ^ 2 + rotate_map.Height ^ 2)
                Dim new_w1, new_h1 As Integer    '这是为了满足，2再生大小时的一个值
                ' These are the offsets that centre a last_w by last_h window in the square. For
                ' example, with new_w of 500 and last_w of 360, new_w1 is (500 - 360) / 2 = 70.
                ' Assigning to Integer rounds the result.
                new_w1 = (new_w - last_w) / 2
                new_h1 = (new_w - last_h) / 2
                Dim extra_map As Bitmap = New Bitmap(new_w, new_w, Imaging.PixelFormat.Format24bppRgb)
                Dim g1 As Graphics = Graphics.FromImage(extra_map)
                ' This is the top-left position that centres the crop on the square. For 300 by
                ' 400 inside 500, it is (100, 50).
                Dim rePt As PointF = New PointF((new_w - rotate_map.Width) / 2, (new_w - rotate_map.Height) / 2)
                g1.TranslateTransform(new_w / 2, new_w / 2)   '把画板的原点改为旋转中心
                g1.RotateTransform(角度)   '图像平面画板旋转
                g1.TranslateTransform(-new_w / 2, -new_w / 2)     '把画板的原点还原
                ' Clear ignores the transform and fills the whole square with black. Corners not
                ' covered by the rotated crop therefore stay black.
                g1.Clear(Color.Black)
                g1.DrawImage(rotate_map, rePt.X, rePt.Y)
                g1.Dispose()
                ' Dividing and then multiplying by 4 keeps the final size near a multiple of 4, in
                ' the same way as intW and intH. If the fields are integers, 362 becomes 90.5,
                ' then 90, then 360.
                last_w = last_w / 4
                last_w = last_w * 4     '完成后的图片巡行调整
                last_h = last_h / 4
                last_h = last_h * 4

                ' The final window is cut only if it is more than 100 pixels each way. Otherwise
                ' both bitmaps are disposed and nothing is saved or listed for this region.
                If last_w > 100 And last_h > 100 Then
                    rotate_map.Dispose()
                    rotate_map = New Bitmap(last_w, last_h, Imaging.PixelFormat.Format24bppRgb)
                    g = Graphics.FromImage(rotate_map)
                    ' The window is taken from the centre of the rotated square, at the offsets
                    ' computed before the rotation.
                    srcrect = New Rectangle(new_w1, new_h1, last_w, last_h)
                    g.DrawImage(extra_map, 0, 0, srcrect, GraphicsUnit.Pixel)
                    g.Dispose()

                    '判断是否是正确的方向,不正确的话，自动纠正为正确的方向
                    If CheckBox图像合并.Checked = False And CheckBox身份证.Checked = False Then
                        ' The direction check may replace or rotate rotate_map in place. It runs
                        ' before fill and watermark, so those steps work on the corrected
                        ' orientation.
                        If Config.isCheckDir = 1 Then  '身份证的时候不进行检测方向
                            Call CheckDirection(rotate_map)
                        End If

                        '进行黑边补白 2020.10.10
                        If Config.是否黑边补白 = 1 Then
                            ' Both the fill step and the watermark step return a bitmap that
                            ' replaces rotate_map. Every later step uses the returned image.
                            rotate_map = 纠边黑边补白(rotate_map)
                        End If

                        '添加水印
                        If myMainCam.isWaterMark = True Then
                            rotate_map = ConfigWaterMark(rotate_map)
                        End If

                        '命名方式
                        Dim fname As String
                        Dim fpath As String
                        ' The suffix is taken once here and is used by naming mode 1. UpdateSuffix
                        ' advances it only after a region has finished.
                        Dim suffix As String = GetSuffix()
                        fpath = ""
                        fname = ""
                        Dim fname1 As String
                        ' In mode 1 the name is the naming rule plus the suffix, or the suffix
                        ' alone. In mode 2 it is a timestamp with hundredths of a second.
                        If Config.命名方式 = 1 Then
                            If Config.命名规则 <> "" Then
                                fname = Config.命名规则 & "_" & suffix
                            Else
                                fname = suffix
                            End If
                        ElseIf Config.命名方式 = 2 Then
                            fname = Format(Now, "yyyyMMddHHmmssff")
                        ElseIf Config.命名方式 = 3 Then
                            ' Mode 3 uses the scanned barcode text. Repeats of the same code get a
                            ' running number: "A1" read three times gives "A1", "A1_1", "A1_2".
                            ' Mode 6 shares BarString and BarCount with this mode, so a matching
                            ' code read in either mode continues the same count.
                            fname = BarCodeStr
                            If fname = "" Then
                                fname = Format(Now, "yyyyMMddHHmmssff")
                            Else
                                If fname = BarString Then
                                    BarCount = BarCount + 1
                                    suffix = BarCount
                                    fname = fname & "_" & suffix
                                Else
                                    BarString = fname
                                    BarCount = 0
                                End If
                            End If

                            '如果扫描到的是中文，则用时间命名
                            If FindChar(fname) Then
                                fname = Format(Now, "yyyyMMddHHmmssff")
                            End If
                        ElseIf Config.命名方式 = 4 Then
                            ' During WiseShoot or TimingShot the dialog is skipped and the last
                            ' FileNameStr is used again, with the time added so each shot keeps
                            ' its file.
                            If WiseShoot.Visible = False And TimingShot.Visible = False Then
                                InputFileName.ShowDialog()
                            End If
                            fname = InputFileName.FileNameStr
                            If fname = "" Then
                                fname = Format(Now, "yyyyMMddHHmmssff")
                            ElseIf WiseShoot.Visible Or TimingShot.Visible Then
                                fname = fname & "_" & Format(Now, "yyyyMMddHHmmssff")
                            End If
                        ElseIf Config.命名方式 = 5 Then
                            ' The date folder under the output directory is created on first use.
                            ' The name then carries that folder as a prefix, so fpath lands inside
                            ' it.
                            Dim dirPath As String = TextBox文件目录.Text & "\" & 当前日期
                            If Dir(dirPath, FileAttribute.Directory) = "" Then
                                MkDir(dirPath)
                            End If
                            fname = 当前日期 & "\" & Format(Now, "yyyyMMddHHmmssff")
                        ElseIf Config.命名方式 = 6 Then
                            ' The name comes from a QR code decoded from the final image. It
                            ' follows the same empty, repeat and FindChar rules as mode 3.
                            fname = GetQRString(rotate_map)
                            If fname = "" Then
                                fname = Format(Now, "yyyyMMddHHmmssff")
                            Else
                                If fname = BarString Then
                                    BarCount = BarCount + 1
                                    suffix = BarCount
                                    fname = fname & "_" & suffix
                                Else
                                    BarString = fname
                                    BarCount = 0
                                End If
                            End If

                            If FindChar(fname) Then
                                fname = Format(Now, "yyyyMMddHHmmssff")
                            End If
                        End If

                        fname1 = ""
                        '定义文件夹
                        If CheckBox定义文件夹.Checked = True Then
                            Dim mydir1 As String = TextBox定义文件夹.Text
                            If mydir1.Length > 0 Then
                                fname1 = "\" & mydir1
                                Dim dirPath As String = TextBox文件目录.Text & fname1
                                If Dir(dirPath, FileAttribute.Directory) = "" Then
                                    MkDir(dirPath)
                                End If
                            End If
                        End If
                        If rotate_map IsNot Nothing Then
                            ' The resolution is set before multiPDFpPro and before any save, so
                            ' every output carries x_dpi and y_dpi.
                            rotate_map.SetResolution(x_dpi, y_dpi)     '2020.05.14
                        End If
                        ' This runs for every saved region, whatever file type is selected.
                        multiPDFpPro(fname, rotate_map)      '处理普通PDF,2019.01.26
                        ' Combined-PDF mode without keeping the source ends this region here.
                        ' Nothing is listed, the suffix stays and the next region follows.
                        If CheckBox保留素材.Checked = False And multiPDFCombine Then
                            rotate_map.Dispose()
                            extra_map.Dispose()
                            Continue For
                        End If

                        '进行其他格式的保存,用户自己定义的图片命名

                        ''''''''''1'''''''''''''''''''''''''''''''''
                        If ComboBox文件类型.SelectedIndex = 1 Then
                            fname = fname + ".jpg"
                            fpath = TextBox文件目录.Text & fname1 & "\" & fname

                            Dim myEncoderParameters As New EncoderParameters()
                            ' The JPEG quality comes from Config.图像质量. The encoder search below
                            ' keeps the last codec whose MIME type is image/jpeg.
                            myEncoderParameters.Param(0) = New EncoderParameter(Imaging.Encoder.Quality, Config.图像质量)
                            Dim jgpEncoder As Imaging.ImageCodecInfo
                            Dim myImageCodecInfo As Imaging.ImageCodecInfo()

                            myImageCodecInfo = Imaging.ImageCodecInfo.GetImageEncoders()
                            jgpEncoder = Nothing
                            Dim myImageCodecInfo1 As Imaging.ImageCodecInfo
                            For Each myImageCodecInfo1 In myImageCodecInfo
                                If myImageCodecInfo1.MimeType = "image/jpeg" Then
                                    jgpEncoder = myImageCodecInfo1
                                End If
                            Next myImageCodecInfo1

                            If fpath <> "" Or jgpEncoder IsNot Nothing Then
                                ' In every format except PDF, an existing file ends the whole
                                ' capture. The message is shown in the selected language, CAM1_img
                                ' is disposed and the Sub exits, so later regions are skipped and
                                ' pVal is not reset.
                                Dim isExist As Boolean = CheckFileExists(fpath)

                                If isExist = True Then
                                    If ComboBox语言.SelectedIndex = 0 Then
                                        MsgBox("拍照失败,图片已存在!")
                                    ElseIf ComboBox语言.SelectedIndex = 1 Then
                                        MsgBox("拍照失敗,圖片已存在!")
                                    ElseIf ComboBox语言.SelectedIndex = 2 Then
                                        MsgBox("Failed to take a picture, the picture already exists!")
                                    End If
                                    rotate_map.Dispose()
                                    extra_map.Dispose()
                                    CAM1_img.Dispose()
                                    Exit Sub
                                Else
                                    rotate_map.Save(fpath, jgpEncoder, myEncoderParameters)
                                End If
                            End If
                            ''''''''''''2''''''''''''''''''''''''''''''''
                        ElseIf ComboBox文件类型.SelectedIndex = 0 Then
                            fname = fname + ".bmp"
                            fpath = TextBox文件目录.Text & fname1 & "\" & fname

                            Dim isExist As Boolean = CheckFileExists(fpath)

                            If isExist = True Then
                                If ComboBox语言.SelectedIndex = 0 Then
                                    MsgBox("拍照失败,图片已存在!")
                                ElseIf ComboBox语言.SelectedIndex = 1 Then
                                    MsgBox("拍照失敗,圖片已存在!")
                                ElseIf ComboBox语言.SelectedIndex = 2 Then
                                    MsgBox("Failed to take a picture, the picture already exists!")
                                End If
                                rotate_map.Dispose()
                                extra_map.Dispose()
                                CAM1_img.Dispose()
                                Exit Sub
                            Else

                                ' A failed save is reported and this region is skipped without
                                ' being listed.
                                Try
                                    ' Failures of bmp, tif, png and gif saves are caught here. PDF
                                    ' output and JPEG saves have no catch of their own.
                                    rotate_map.Save(fpath, Imaging.ImageFormat.Bmp)
                                Catch ex As Exception
                                    MsgBox(ex.Message)
                                    rotate_map.Dispose()
                                    extra_map.Dispose()
                                    Continue For
                                End Try
                            End If
                            '''''''''''3'''''''''''''''''''''''''''
                        ElseIf ComboBox文件类型.SelectedIndex = 2 Then
                            fname = fname + ".tif"
                            fpath = TextBox文件目录.Text & fname1 & "\" & fname
                            Dim isExist As Boolean = CheckFileExists(fpath)

                            If isExist = True Then
                                If ComboBox语言.SelectedIndex = 0 Then
                                    MsgBox("拍照失败,图片已存在!")
                                ElseIf ComboBox语言.SelectedIndex = 1 Then
                                    MsgBox("拍照失敗,圖片已存在!")
                                ElseIf ComboBox语言.SelectedIndex = 2 Then
                                    MsgBox("Failed to take a picture, the picture already exists!")
                                End If
                                rotate_map.Dispose()
                                extra_map.Dispose()
                                CAM1_img.Dispose()
                                Exit Sub
                            Else

                                Try
                                    rotate_map.Save(fpath, Imaging.ImageFormat.Tiff)
                                Catch ex As Exception
                                    MsgBox(ex.Message)
                                    rotate_map.Dispose()
                                    extra_map.Dispose()
                                    Continue For
                                End Try
                            End If
                            '''''''''''4'''''''''''''''''''''''''''
                        ElseIf ComboBox文件类型.SelectedIndex = 3 Then
                            fname = fname + ".pdf"
                            fpath = TextBox文件目录.Text & fname1 & "\" & fname
                            '创建doc文档，将bitmap转化成PDF格式
                            导出PDF函数(fpath, rotate_map)
                            ' The PDF branch writes with no existence check and then runs
                            ' PdfEncrypt on the same path.
                            PdfEncrypt(fpath)
                            '''''''''''5'''''''''''''''''''''''''''
                        ElseIf ComboBox文件类型.SelectedIndex = 4 Then
                            fname = fname + ".png"
                            fpath = TextBox文件目录.Text & fname1 & "\" & fname
                            Dim isExist As Boolean = CheckFileExists(fpath)

                            If isExist = True Then
                                If ComboBox语言.SelectedIndex = 0 Then
                                    MsgBox("拍照失败,图片已存在!")
                                ElseIf ComboBox语言.SelectedIndex = 1 Then
                                    MsgBox("拍照失敗,圖片已存在!")
                                ElseIf ComboBox语言.SelectedIndex = 2 Then
                                    MsgBox("Failed to take a picture, the picture already exists!")
                                End If
                                rotate_map.Dispose()
                                extra_map.Dispose()
                                CAM1_img.Dispose()
                                Exit Sub
                            Else

                                Try
                                    rotate_map.Save(fpath, Imaging.ImageFormat.Png)
                                Catch ex As Exception
                                    MsgBox(ex.Message)
                                    rotate_map.Dispose()
                                    extra_map.Dispose()
                                    Continue For
                                End Try
                            End If
                            '''''''''''6'''''''''''''''''''''''''''
                        ElseIf ComboBox文件类型.SelectedIndex = 5 Then
                            fname = fname + ".gif"
                            fpath = TextBox文件目录.Text & fname1 & "\" & fname
                            Dim isExist As Boolean = CheckFileExists(fpath)

                            If isExist = True Then
                                If ComboBox语言.SelectedIndex = 0 Then
                                    MsgBox("拍照失败,图片已存在!")
                                ElseIf ComboBox语言.SelectedIndex = 1 Then
                                    MsgBox("拍照失敗,圖片已存在!")
                                ElseIf ComboBox语言.SelectedIndex = 2 Then
                                    MsgBox("Failed to take a picture, the picture already exists!")
                                End If
                                rotate_map.Dispose()
                                extra_map.Dispose()
                                CAM1_img.Dispose()
                                Exit Sub
                            Else

                                Try
                                    rotate_map.Save(fpath, Imaging.ImageFormat.Gif)
                                Catch ex As Exception
                                    MsgBox(ex.Message)
                                    rotate_map.Dispose()
                                    extra_map.Dispose()
                                    Continue For
                                End Try
                            End If

                        End If

                        '是否是QR的条码
                        If CheckBoxQR.Checked = True Then
                            ' The QR text decoded from the saved image is shown in the qr window,
                            ' which is then brought forward.
                            qr.TextBox1.Text = GetQRString(rotate_map)
                            qr.Show()
                            qr.Focus()
                        End If

                        Try
                            Dim img As Bitmap = GenThumbnail(rotate_map)
                            ' The ListView item below uses the current item count as its image
                            ' index. This pairs it with the thumbnail just added, as long as
                            ' ImageList1 and ListView1 grow in step.
                            ImageList1.Images.Add(img)           '缩略图
                            If Config.命名方式 = 5 Then
                                ' In mode 5 only the date-folder prefix is removed from the
                                ' display text. fpath, stored as the item Name, still points
                                ' inside the folder.
                                fname = Replace(fname, 当前日期 & "\", "")
                            End If
                            ' isShotOcr is a one-shot flag and is cleared on first use. The item
                            ' is listed only when OCR images are kept, but OcrYunMai runs on fpath
                            ' either way.
                            If isShotOcr = True Then
                                isShotOcr = False
                                If Config.OCR是否保存图片 = 1 Then
                                    ListView1.Items.Add(fname, ListView1.Items.Count)
                                    ListView1.Items(ListView1.Items.Count - 1).Name = fpath
                                    ListView1.Items(ListView1.Items.Count - 1).EnsureVisible()
                                End If
                                OcrYunMai(fpath, Config.文件格式OCRIndex)
                            Else
                                ListView1.Items.Add(fname, ListView1.Items.Count)
                                ListView1.Items(ListView1.Items.Count - 1).Name = fpath
                                ListView1.Items(ListView1.Items.Count - 1).EnsureVisible()
                            End If

                        Catch ex As Exception
                        End Try

                        '是否拷贝到其他软件进行打印
                        If isCopy = True Then
                            ' printpath records the path before CopyToPrint. isCopy is cleared
                            ' afterwards, so only the first saved region of a capture is copied.
                            printpath = fpath
                            CopyToPrint(fpath)
                            '不允许复制
                            isCopy = False
                        End If

                        '2020.10.30
                    ElseIf ii < 2 Then
                        合并拍照(rotate_map)

                        rotate_map.Dispose()
                    End If
                    rotate_map.Dispose()
                    extra_map.Dispose()
                    ' The suffix advances once for each region that reaches the final crop,
                    ' whether it was saved or merged. Regions that end through Continue For skip
                    ' this.
                    UpdateSuffix()

                Else
                    rotate_map.Dispose()
                    extra_map.Dispose()
                End If

            Else
                取消回退计数 = 取消回退计数 + 1
            End If

        Next

        ' The count reaches 5 only when multi-image cropping is on and all five regions were too
        ' small. Only then is followUpPro called.
        If 取消回退计数 = 5 Then
            Call followUpPro()
        End If

        ' The 40 cut parameters in pVal are zeroed so the next capture does not reuse this frame's
        ' values.
        For i As Integer = 0 To 39
            pVal(i) = 0
        Next
        ' This method owns the frame. After it runs, CAM1_img is disposed on every path that
        ' reaches the end, as well as on the existing-file exits.
        CAM1_img.Dispose()
    End Sub
#End Region
End Class
