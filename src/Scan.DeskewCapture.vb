' Crops one region, or five when multi-crop is on, out of the camera frame CAM1_img and
' straightens each by rotating it through 角度 degrees. Each straightened region is cut to last_w by
' last_h and then saved, handed to the merge routine, or dropped. Region bounds are read from
' x_min, x_max, y_min and y_max after getCutParameter(pVal, j) runs for that region. A saved
' region gets its name from one of six modes in Config.命名方式 and may pass through direction,
' border, watermark and mirror steps. It is then written in the format picked in ComboBox文件类型 and
' listed as a thumbnail in ListView1. At the end pVal is zeroed and CAM1_img disposed, so each
' call uses up one frame.
Imports System.Drawing.Imaging

Partial Public Class Scan
    Inherits System.Windows.Forms.Form

#Region "摄像头参数"

    '新增对图像的额外处理

#End Region

    ''' <summary>
    ''' Expects CAM1_img to hold the current frame, 角度 the rotation in degrees, last_w and last_h
    ''' the size of the straightened crop, and pVal the region data.
    ''' </summary>
    Private Sub 纠偏拍照()
        ' These DPI values only reach the output through SetResolution before saving; no pixel
        ' size in this method depends on them.
        Dim cam1resolutionX As Integer = Config.XDPI '分辨率
        Dim cam1resolutionY As Integer = Config.YDPI

        ' j runs from 1 up to this count.
        Dim 多图裁剪i As Integer
        If Config.是否多图裁剪 Then
            多图裁剪i = 5
        Else
            多图裁剪i = 1
        End If
        ' Counts only regions rejected by the first size test; regions rejected later by the
        ' last_w/last_h test are not counted here.
        Dim i As Integer = 0
        For j As Integer = 1 To 多图裁剪i
            getCutParameter(pVal, j)
            ' A region is kept only when both spans exceed 100 pixels; for example a region 80
            ' wide and 500 high is skipped and counted in i.
            If Not ((x_max - x_min > 100) And (y_max - y_min > 100)) Then
                i += 1
                Continue For
            Else
                Dim image As Bitmap
                Dim g As Graphics
                Dim w As Integer = Math.Abs(x_max - x_min)
                Dim h As Integer = Math.Abs(y_max - y_min)
                ' Rounds each side to a multiple of 4; Math.Round on a Double rounds halves to
                ' even, so w = 202 gives 50.5, then 50, then 200, while w = 206 gives 51.5, then
                ' 52, then 208.
                w = Math.Round(w / 4)
                w = w * 4
                h = Math.Round(h / 4)
                h = h * 4
                If w = 0 Then
                    w = w + 32
                End If
                If h = 0 Then
                    h = h + 32
                End If
                ' Because w and h are rounded, the copied rectangle can be up to 2 pixels wider or
                ' narrower than the detected span on each axis.
                image = New Bitmap(w, h, PixelFormat.Format24bppRgb)
                g = Graphics.FromImage(image)

                Dim DestRect As New Rectangle(x_min, y_min, w, h)
                ' Copies the frame rectangle (x_min, y_min, w, h) to the new bitmap's origin at
                ' 1:1 pixel scale.
                g.DrawImage(CAM1_img, 0, 0, DestRect, GraphicsUnit.Pixel)
                g.Dispose()

                Dim L As Single
                ' L is the diagonal of the crop, so a square of side L holds the crop at any angle
                ' without clipping its corners; a 300 by 400 crop gives L = 500.
                L = CType(Math.Sqrt(Math.Pow(image.Width, 2) + Math.Pow(image.Height, 2)), Single)
                ' Offsets that centre a last_w by last_h window in the L by L canvas, taken before
                ' the /4 and *4 steps below; L = 500 and last_w = 350 give xx = 75.
                Dim xx As Integer = Math.Round((L - last_w) / 2)
                Dim yy As Integer = Math.Round((L - last_h) / 2)
                Dim bmp_rotate As New Bitmap(CType(Math.Round(L), Integer), CType(Math.Round(L), Integer), PixelFormat.Format24bppRgb)
                Dim g_rotate As Graphics = Graphics.FromImage(bmp_rotate)
                ' Top-left point that centres the crop in the canvas; a 300 by 400 crop in L = 500
                ' lands at (100, 50).
                Dim P As New PointF(CType(((L - image.Width) / 2), Single), CType(((L - image.Height) / 2), Single))
                g_rotate.TranslateTransform((L / 2), (L / 2)) '平移坐标系,根据中心点
                g_rotate.RotateTransform(角度) '旋转
                g_rotate.TranslateTransform(-(L / 2), -(L / 2)) '平移回来
                ' Clear ignores the transform and fills the whole canvas, so the corners the
                ' rotated crop leaves uncovered stay black.
                g_rotate.Clear(Color.Black) '背景黑色
                g_rotate.DrawImage(image, P.X, P.Y) '新位置重新画图
                g_rotate.Dispose()
                last_w = last_w / 4
                last_w = last_w * 4
                last_h = last_h / 4
                last_h = last_h * 4
                ' Only crops larger than 100 in both sides after straightening go on; otherwise
                ' the else branch just frees both bitmaps and the region adds nothing, not even to
                ' i.
                If (last_w > 100) And (last_h > 100) Then
                    image.Dispose()
                    image = New Bitmap(last_w, last_h, PixelFormat.Format24bppRgb)
                    Dim g1 As Graphics
                    g1 = Graphics.FromImage(image)

                    ' Copying the window (xx, yy, last_w, last_h) of the rotated canvas trims the
                    ' black margin that the rotation added.
                    Dim DestRect1 As New Rectangle(xx, yy, last_w, last_h)
                    g1.DrawImage(bmp_rotate, 0, 0, DestRect1, GraphicsUnit.Pixel)
                    g1.Dispose()

                    ' Per-shot processing and saving happen only when neither merge nor ID-card
                    ' mode is checked; in those modes the region goes to the merge branch instead.
                    If (((Not (CheckBox图像合并.Checked)) And (Not (CheckBox身份证.Checked)))) Then
                        If Config.isCheckDir = 1 Then
                            ' Each optional step returns a replacement bitmap, which is kept in
                            ' image for the following steps.
                            image = CheckDirection(image)
                        End If
                        If Config.是否黑边补白 = 1 Then
                            image = 纠边黑边补白(image)
                        End If
                        If myMainCam.isWaterMark Then
                            image = ConfigWaterMark(image)
                        End If
                        Dim str, 后缀, 文件夹, 纸张文件夹 As String
                        后缀 = GetSuffix()
                        str = ""
                        文件夹 = ""
                        ' Any 命名方式 value outside 1 to 6 leaves 文件夹 empty, so the file name becomes
                        ' just the extension.
                        If Config.命名方式 = 1 Then  '自定义文件夹
                            If Config.命名规则 <> "" Then
                                文件夹 = Config.命名规则 & "_" & 后缀
                            Else
                                文件夹 = 后缀
                            End If
                        ElseIf Config.命名方式 = 2 Then '序列号 
                            文件夹 = Format(Now(), "yyyyMMddHHmmssff")
                        ElseIf Config.命名方式 = 3 Then '二维码 
                            '二维码
                            文件夹 = BarCodeStr
                            ' An empty code falls back to a timestamp of sixteen digits ending in
                            ' hundredths of a second; a repeat of the last code gets a counter, so
                            ' three shots of one code give code, code_1, code_2, and a new code
                            ' resets the counter.
                            If 文件夹 = "" Then
                                文件夹 = Format(Now(), "yyyyMMddHHmmssff")
                            ElseIf 文件夹 = BarString Then
                                BarCount += 1
                                后缀 = BarCount
                                文件夹 = 文件夹 & "_" & 后缀
                            Else
                                BarString = 文件夹
                                BarCount = 0
                            End If
                            ' When FindChar returns True for the name, a timestamp is used in its
                            ' place.
                            If FindChar(文件夹) Then
                                文件夹 = Format(Now(), "yyyyMMddHHmmssff")
                            End If
                        ElseIf Config.命名方式 = 4 Then '输入框
                            ' While WiseShoot or TimingShot is showing, no dialog opens and the
                            ' last FileNameStr is reused, with the time added so each shot keeps
                            ' its file.
                            If (My.Forms.WiseShoot.Visible = False And My.Forms.TimingShot.Visible = False) Then
                                ' ShowDialog blocks until the input form closes, and FileNameStr
                                ' is read right after it.
                                InputFileName.ShowDialog()
                            End If
                            文件夹 = InputFileName.FileNameStr
                            If 文件夹 = "" Then
                                文件夹 = Format(Now(), "yyyyMMddHHmmssff")
                            ElseIf WiseShoot.Visible Or TimingShot.Visible Then
                                文件夹 = 文件夹 & "_" & Format(Now(), "yyyyMMddHHmmssff")
                            End If
                        ElseIf Config.命名方式 = 5 Then '按照日期 


                            Dim tPath As String
                            ' Dir returns an empty string when the date folder does not exist yet,
                            ' so it is created on the first shot of that date and reused
                            ' afterwards.
                            tPath = TextBox文件目录.Text & "\" & 当前日期

                            If Dir(tPath, FileAttribute.Directory) = "" Then
                                MkDir(tPath)
                            End If
                            文件夹 = 当前日期 & "\" & Format(Now(), "yyyyMMddHHmmssff")
                        ElseIf Config.命名方式 = 6 Then
                            文件夹 = GetQRString(image)
                            ' Reads the code from the processed image itself, then applies the
                            ' same counter and FindChar rules as mode 3, sharing BarString and
                            ' BarCount with it.
                            If 文件夹 = "" Then
                                文件夹 = Format(Now(), "yyyyMMddHHmmssff")
                            ElseIf 文件夹 = BarString Then
                                BarCount += 1
                                后缀 = BarCount
                                文件夹 = 文件夹 & "_" & 后缀
                            Else
                                BarString = 文件夹
                                BarCount = 0
                            End If
                            If FindChar(文件夹) Then
                                文件夹 = Format(Now(), "yyyyMMddHHmmssff")
                            End If
                        End If
                        纸张文件夹 = ""
                        ' An empty text box adds no subfolder, so files go straight into the
                        ' output directory.
                        If CheckBox定义文件夹.Checked Then
                            Dim PaperFile As String
                            PaperFile = TextBox定义文件夹.Text
                            If PaperFile.Length > 0 Then
                                纸张文件夹 = "\" & PaperFile
                                Dim FilePath As String
                                FilePath = TextBox文件目录.Text & 纸张文件夹
                                If Dir(FilePath, FileAttribute.Directory) = "" Then
                                    MkDir(FilePath)
                                End If
                            End If
                        End If

                        ' When a card number comes back, its folder replaces any subfolder chosen
                        ' above, because 纸张文件夹 is overwritten.
                        If 身份证号码文件夹 Then
                            Dim IdNumber As String
                            IdNumber = 身份证.GetCardMessage(1)
                            If IdNumber.Length > 0 Then
                                纸张文件夹 = "\" & IdNumber
                                Dim FilePath As String
                                FilePath = TextBox文件目录.Text & 纸张文件夹
                                If Dir(FilePath, FileAttribute.Directory) = "" Then
                                    MkDir(FilePath)
                                End If
                            End If
                        End If
                        建日期文件夹(纸张文件夹)
                        If image IsNot Nothing Then
                            image.SetResolution(cam1resolutionX, cam1resolutionY)
                        End If
                        ' Runs before the format-specific save, so it gets the image before any
                        ' mirroring.
                        multiPDFpPro(文件夹, image)
                        ' The remaining regions still go on; UpdateSuffix is skipped.
                        If (Not CheckBox保留素材.Checked And multiPDFCombine) Then
                            ' In combined multi-PDF mode without keeping source images, no
                            ' separate file, thumbnail or copy is made for this region.
                            image.Dispose()
                            bmp_rotate.Dispose()
                            Continue For
                        End If

                        ' The selected index picks the format: 0 BMP, 1 JPEG, 2 TIFF, 3 PDF, 4
                        ' PNG, 5 GIF; any other index saves nothing but still lists the thumbnail.
                        If ComboBox文件类型.SelectedIndex = 1 Then
                            文件夹 += ".jpg"
                            str = TextBox文件目录.Text & 纸张文件夹 & "\" & 文件夹
                            '2013年12月23日，jpg格式新的保存格式 
                            Dim saveencoderparam As New EncoderParameters()
                            ' JPEG quality comes from Config.图像质量, passed as a Long encoder
                            ' parameter.
                            saveencoderparam.Param(0) = New EncoderParameter(Encoder.Quality, CLng(Config.图像质量)) 'jpg质量 100 70 90
                            Dim encoders() As ImageCodecInfo = ImageCodecInfo.GetImageEncoders()
                            Dim ImageSaveCodeInfoJPG As ImageCodecInfo = Nothing
                            Dim codecInfo As ImageCodecInfo
                            ' If several encoders report image/jpeg, the last one found is used.
                            For Each codecInfo In encoders
                                If codecInfo.MimeType = "image/jpeg" Then
                                    ImageSaveCodeInfoJPG = codecInfo
                                End If
                            Next
                            If (str <> "") Or (ImageSaveCodeInfoJPG IsNot Nothing) Then
                                If Config.isMirrorBitmap = 1 Then
                                    ' The mirrored bitmap replaces image, so the QR, thumbnail and
                                    ' copy steps below also see the mirrored version.
                                    image = BitmapMirror(image)
                                End If
                                image.Save(str, ImageSaveCodeInfoJPG, saveencoderparam)
                            End If
                        ElseIf (ComboBox文件类型.SelectedIndex = 0) Then
                            文件夹 += ".bmp"
                            str = TextBox文件目录.Text & 纸张文件夹 & "\" & 文件夹
                            ' A failed save is shown, and nothing is listed for it.
                            Try
                                If Config.isMirrorBitmap = 1 Then
                                    image = BitmapMirror(image)
                                End If
                                image.Save(str, ImageFormat.Bmp)
                            Catch ex As Exception
                                MsgBox(ex.Message)
                                image.Dispose()
                                bmp_rotate.Dispose()
                                Continue For
                            End Try

                        ElseIf ComboBox文件类型.SelectedIndex = 2 Then
                            文件夹 += ".tif"
                            str = TextBox文件目录.Text & 纸张文件夹 & "\" & 文件夹
                            Try
                                If Config.isMirrorBitmap = 1 Then
                                    image = BitmapMirror(image)
                                End If
                                image.Save(str, ImageFormat.Tiff)
                            Catch ex As Exception
                                MsgBox(ex.Message)
                                image.Dispose()
                                bmp_rotate.Dispose()
                                Continue For
                            End Try
                        ElseIf ComboBox文件类型.SelectedIndex = 3 Then
                            文件夹 += ".pdf"
                            str = TextBox文件目录.Text & 纸张文件夹 & "\" & 文件夹
                            导出PDF函数(str, image)
                            PdfEncrypt(str)
                        ElseIf ComboBox文件类型.SelectedIndex = 4 Then
                            文件夹 += ".png"
                            str = TextBox文件目录.Text & 纸张文件夹 & "\" & 文件夹
                            Try
                                If Config.isMirrorBitmap = 1 Then
                                    image = BitmapMirror(image)
                                End If
                                image.Save(str, ImageFormat.Png)
                            Catch ex As Exception
                                MsgBox(ex.Message)
                                image.Dispose()
                                bmp_rotate.Dispose()
                                Continue For
                            End Try
                        ElseIf ComboBox文件类型.SelectedIndex = 5 Then
                            文件夹 += ".gif"
                            str = TextBox文件目录.Text & 纸张文件夹 & "\" & 文件夹
                            Try
                                If Config.isMirrorBitmap = 1 Then
                                    image = BitmapMirror(image)
                                End If
                                image.Save(str, ImageFormat.Gif)
                            Catch ex As Exception
                                MsgBox(ex.Message)
                                image.Dispose()
                                bmp_rotate.Dispose()
                                Continue For
                            End Try
                        End If

                        ' Decodes from the image as saved, so a mirrored image is decoded in its
                        ' mirrored form.
                        If CheckBoxQR.Checked Then
                            My.Forms.qr.TextBox1.Text = GetQRString(image)
                            My.Forms.qr.Show()
                            My.Forms.qr.Focus()
                        End If
                        Try
                            If isShotOcr Then
                                '拍照OCR   
                                isShotOcr = False
                                ' In OCR mode the thumbnail is listed only when this setting is 1,
                                ' while OCR runs on the saved file path either way.
                                If Config.OCR是否保存图片 = 1 Then
                                    Dim bmp_tX As Bitmap
                                    bmp_tX = GenThumbnail(image)
                                    ImageList1.Images.Add(bmp_tX)
                                    ' For date naming the shown name drops the date-folder prefix;
                                    ' the full path is still kept in the item's Name.
                                    If Config.命名方式 = 5 Then
                                        文件夹 = Replace(文件夹, 当前日期 & "\", "")
                                    End If
                                    ' Using ListView1.Items.Count as the image index points at the
                                    ' thumbnail just added only while ImageList1 and ListView1
                                    ' have grown in step.
                                    ListView1.Items.Add(文件夹, ListView1.Items.Count)

                                    ListView1.Items(ListView1.Items.Count - 1).Name = str '把完整文件名赋值到ITEM的NAME属性,用于获取文件名称
                                    ListView1.Items(ListView1.Items.Count - 1).EnsureVisible()
                                End If
                                OcrRisdu(str, Config.文件格式OCRIndex)
                            Else
                                Dim bmp_tX As Bitmap
                                bmp_tX = GenThumbnail(image)
                                ImageList1.Images.Add(bmp_tX)
                                If Config.命名方式 = 5 Then
                                    文件夹 = Replace(文件夹, 当前日期 & "\", "")
                                End If
                                ListView1.Items.Add(文件夹, ListView1.Items.Count)

                                ListView1.Items(ListView1.Items.Count - 1).Name = str '把完整文件名赋值到ITEM的NAME属性,用于获取文件名称
                                ListView1.Items(ListView1.Items.Count - 1).EnsureVisible()

                            End If

                        Catch ex As Exception
                            ' A failure while listing or running OCR is shown, and the copy step
                            ' below still runs.
                            MsgBox(ex.Message)
                        End Try

                        If isCopy Then
                            '保存照片后  直接复印
                            printpath = str
                            ' The saved file is sent to print once; clearing isCopy keeps later
                            ' shots from being printed too.
                            CopyToPrint(str)
                            isCopy = False
                        End If
                    ElseIf (j < 2) Then
                        '图像合并再处理
                        合并拍照(image)
                        ' In merge or ID-card mode only region 1 is passed to 合并拍照; later regions
                        ' fall into the empty branch and are only freed.
                        image.Dispose() '2个图片都要释放掉
                    Else
                        '合并文件 啥也不干
                    End If
                    ' Reached only by regions that passed both size tests and were not skipped by
                    ' Continue For, so UpdateSuffix advances once for each such region.
                    image.Dispose()
                    bmp_rotate.Dispose()
                    UpdateSuffix()
                Else
                    image.Dispose()
                    bmp_rotate.Dispose()
                End If
            End If
        Next
        ' When every region tried (one, or five with multi-crop) was skipped, the whole frame is saved.
        If i = 多图裁剪i Then '没有待处理内容时,才建立跟着我拍文件夹
            ' i equals the count only when no region passed the first size test.
            followUpPro()
        End If
        ' Zeroes the 40 entries of pVal that are passed to getCutParameter, so the next call does
        ' not reuse this frame's region data.
        For k As Integer = 0 To 39
            pVal(k) = 0
        Next
        ' The frame is used up here; CAM1_img needs a new bitmap before this method runs again.
        CAM1_img.Dispose()
    End Sub
End Class
