' Cuts the rectangle held in re out of the latest main-camera frame, converts it to the configured
' color format, names it by one of six naming modes and saves it in the chosen file type. It then
' adds a thumbnail to the list, and the remaining handlers run capture, loading, multi-page PDF
' and TIFF export, copy-to-print, timed shooting and the secondary camera. Most buttons don't
' capture an image themselves; they set flags such as isGetBmp, isCopy or isGetSecBmp.
' AreaTakePhoto later reads isCopy and passes the saved path to CopyToPrint. Each ListView1 item
' shows the file name as its text and keeps the full path in Name, and its image index points at
' the thumbnail just added to ImageList1. The PDF and TIFF exports read those paths back from the
' selected items.
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.IO
Imports Microsoft.Win32
Imports System.Security.Cryptography
Imports System.Text.Encoding
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports Spire.Pdf
Imports Spire.Pdf.Annotations
Imports Spire.Pdf.Graphics
Imports NPOI.SS.UserModel
Imports NPOI.HSSF.UserModel


Partial Public Class RalretraScan
    Inherits System.Windows.Forms.Form

    Private Sub AreaTakePhoto()
        Dim P_img, A_img As Bitmap
        Dim gc As Graphics
        Dim X, Y, X1, Y1, K, H As Integer
        Dim JCurRect As Rectangle
        Dim X_dpi As Integer
        Dim Y_dpi As Integer

        ' These DPI values only reach the image through SetResolution just before saving. They
        ' change the stored resolution metadata, not the pixel size of the crop.
        X_dpi = Config.XDPI
        Y_dpi = Config.YDPI

        If myMainCam.maxWidth = 3264 Then
            If ComboBox主头分辨率.SelectedIndex = 0 Then
                If Config.isE1000 = 1 Then
                    X_dpi = 254
                    Y_dpi = 254
                Else
                    X_dpi = 270
                    Y_dpi = 270
                End If
            End If
        End If
        X = re(0)
        Y = re(1)
        X1 = re(2)
        Y1 = re(3)
        Dim m As Integer
        Dim n As Integer
        Dim tmp As Integer

        ' The two corners may come in either order. Swapping makes X the left edge, so for X=500,
        ' X1=200 the crop starts at 200 and K becomes 300. Equal edges get a fixed width of 32.
        If X1 < X Then
            tmp = X
            m = X1
            X1 = tmp
            X = m
        ElseIf X1 = X Then
            X1 = X + 32
        End If

        If Y1 < Y Then
            tmp = Y
            n = Y1
            Y1 = tmp
            Y = n
        ElseIf Y1 = Y Then
            Y1 = Y + 32
        End If


        K = X1 - X
        H = Y1 - Y


        ' K / 4 is a floating division that is rounded back to Integer with banker's rounding.
        ' Multiplying by 4 then snaps the size to a multiple of 4. For example, 30 gives 7.5,
        ' which rounds to 8, so K is 32, while 10 gives 2.5, which rounds to 2, so K is 8.
        K = K / 4
        K = K * 4

        H = H / 4
        H = H * 4

        ' A size of 1 gives 0.25, which rounds to 0. Such a zero size is replaced by 64, so the
        ' bitmap below never gets a zero dimension.
        If K = 0 Then
            K = 64
        End If

        If H = 0 Then
            H = 64
        End If

        Dim g_otsu As Integer
        ' With format 1, mainBuf is passed through toGray8Bit and then wrapped in place as an 8bpp
        ' indexed bitmap whose stride equals 图片宽度. This relies on that width meeting the GDI+ rule
        ' that a stride is a multiple of 4. The wrapper doesn't own mainBuf, so it is cloned into
        ' CAM1_img before it is disposed.
        If Config.颜色格式Index = 1 Then
            toGray8Bit(mainBuf, 图片宽度, 图片高度)
            Dim bmp_grayScale As New Bitmap(图片宽度, 图片高度, 图片宽度, PixelFormat.Format8bppIndexed, getptr(mainBuf))
            bmp_grayScale.Palette = GetPalette()
            P_img = bmp_grayScale
            CAM1_img = P_img.Clone()
            bmp_grayScale.Dispose()
        ElseIf Config.颜色格式Index = 2 Then
            toGray8Bit(mainBuf, 图片宽度, 图片高度)
            ' Format 2 takes the value otsu returns for the whole frame and passes it to
            ' toBlackWhite8Bit as its last argument. The 8bpp wrapping and cloning then follow the
            ' same path as format 1.
            g_otsu = otsu(mainBuf, 图片宽度, 图片高度, 0, 0, 图片宽度, 图片高度)
            toBlackWhite8Bit(mainBuf, 图片宽度, 图片高度, g_otsu)
            Dim bmp_grayScale As New Bitmap(图片宽度, 图片高度, 图片宽度, PixelFormat.Format8bppIndexed, getptr(mainBuf))
            bmp_grayScale.Palette = GetPalette()
            P_img = bmp_grayScale
            CAM1_img = P_img.Clone()
            bmp_grayScale.Dispose()
        Else
            ' For 24-bit output, CAM1_img either wraps mainBuf directly, with a stride of three
            ' bytes per pixel and no clone, after DelBackColor2 has run and GetBmp has been
            ' released, or it is the same object as GetBmp. In the second case, every later
            ' CAM1_img.Dispose also disposes GetBmp.
            If Config.isDelBackCol Then
                DelBackColor2(mainBuf, 图片宽度, 图片高度)
                CAM1_img = New Bitmap(图片宽度, 图片高度, 图片宽度 * 3, System.Drawing.Imaging.PixelFormat.Format24bppRgb, getptr(mainBuf))
                If GetBmp IsNot Nothing Then
                    GetBmp.Dispose()
                End If
            Else
                CAM1_img = GetBmp
            End If
        End If
        ' The crop is drawn from the source rectangle at (X, Y) with size K×H into a new 24bpp
        ' bitmap. Because the unit is pixels, no scaling happens.
        A_img = New Bitmap(K, H, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
        gc = Graphics.FromImage(A_img)
        JCurRect = New Rectangle(X, Y, K, H)
        gc.DrawImage(CAM1_img, 0, 0, JCurRect, GraphicsUnit.Pixel)
        gc.Dispose()

        If Config.isCheckDir = 1 Then
            CheckDirection(A_img)
        End If

        If myMainCam.isWaterMark Then
            ' ConfigWaterMark returns the image that replaces A_img, and every later step,
            ' including saving and the thumbnail, uses that result.
            A_img = ConfigWaterMark(A_img)
        End If

        ' Naming and saving only run when neither merge nor ID-card mode is checked. Otherwise the
        ' crop is handed to 合并拍照 in the Else branch and nothing is written here.
        If CheckBox图像合并.Checked = False And CheckBox身份证.Checked = False Then

            Dim stuffix As String = GetSuffix()

            Dim filename, filenameIO As String

            filenameIO = ""
            filename = ""

            ' Mode 1 joins 命名规则 and the value from GetSuffix with an underscore, or uses the
            ' suffix alone when the rule is empty. Mode 2 uses the timestamp format, which gives
            ' year down to hundredths of a second.
            If Config.命名方式 = 1 Then
                If Config.命名规则 <> "" Then
                    filename = Config.命名规则 & "_" & stuffix
                Else
                    filename = stuffix
                End If
            ElseIf Config.命名方式 = 2 Then
                filename = Format(Now, "yyyyMMddHHmmssff")
            ElseIf Config.命名方式 = 3 Then
                filename = BarCodeStr
                If filename = "" Then
                    filename = Format(Now, "yyyyMMddHHmmssff")
                Else
                    ' Repeated codes get a counter. Scanning the code "A" three times in a row
                    ' yields "A", "A_1" and "A_2". A different code resets BarCount and keeps its
                    ' plain name.
                    If filename = BarString Then
                        BarCount += 1
                        stuffix = BarCount
                        filename = filename & "_" & stuffix
                    Else
                        BarString = filename
                        BarCount = 0
                    End If
                End If
                ' Whenever FindChar reports true for the chosen name, the name is discarded for a
                ' timestamp.
                If FindChar(filename) Then
                    filename = Format(Now, "yyyyMMddHHmmssff")
                End If
            ElseIf Config.命名方式 = 4 Then
                ' While the smart-shoot or timed-shot window is open, no dialog is shown, and the
                ' last FileNameStr entered is reused, with the time added so each shot keeps its
                ' file.
                If (WiseShoot.Visible = False And TimingShot.Visible = False) Then
                    InputFileName.ShowDialog()
                End If

                filename = InputFileName.FileNameStr
                If filename = "" Then
                    filename = Format(Now, "yyyyMMddHHmmssff")
                ElseIf WiseShoot.Visible Or TimingShot.Visible Then
                    filename = filename & "_" & Format(Now, "yyyyMMddHHmmssff")
                End If
            ElseIf Config.命名方式 = 5 Then
                Dim bases As String
                ' The date folder is created under the main directory, or under the custom
                ' subfolder when one is used. The name carries the folder prefix, which is
                ' removed again before the name is listed.
                bases = TextBox文件目录.Text & "\" & 当前日期
                If CheckBox定义文件夹.Checked And TextBox定义文件夹.Text.Length > 0 Then
                    bases = TextBox文件目录.Text & "\" & TextBox定义文件夹.Text & "\" & 当前日期
                End If
                If Dir(bases, vbDirectory) = "" Then
                    Directory.CreateDirectory(bases)
                End If
                ' The name keeps the relative date folder, so the save path built below lands
                ' inside the folder that was just created. That only holds as long as rstr follows
                ' the same custom-folder rule used above.
                filename = 当前日期 & "\" & Format(Now, "yyyyMMddHHmmssff")
            ElseIf Config.命名方式 = 6 Then
                ' Mode 6 reads the name from the cropped image through GetQRString and then
                ' applies the same repeat counter and FindChar fallback as mode 3, sharing
                ' BarString and BarCount with it.
                filename = GetQRString(A_img)
                If filename = "" Then
                    filename = Format(Now, "yyyyMMddHHmmssff")
                Else
                    If filename = BarString Then
                        BarCount += 1
                        stuffix = BarCount
                        filename = filename & "_" & stuffix
                    Else
                        BarString = filename
                        BarCount = 0
                    End If
                End If
                If FindChar(filename) Then
                    filename = Format(Now, "yyyyMMddHHmmssff")
                End If
            End If

            Dim rstr As String

            rstr = ""
            ' rstr is the custom subfolder with a leading backslash, or empty. Every save path
            ' below is built as directory & rstr & "\" & name, and the folder is created here when
            ' it is missing.
            If CheckBox定义文件夹.Checked Then

                Dim str As String

                str = TextBox定义文件夹.Text
                If str.Length > 0 Then
                    rstr = "\" & str

                    Dim fullmaindir As String '主目标文件夹
                    fullmaindir = TextBox文件目录.Text & rstr
                    If Dir(fullmaindir, vbDirectory) = "" Then
                        MkDir(fullmaindir)
                    End If

                End If
            End If

            If A_img IsNot Nothing Then
                A_img.SetResolution(X_dpi, Y_dpi)
            End If

            ' The crop is always offered to multiPDFpPro first. When the images are combined and
            ' 保留素材 is unchecked, the method returns here. This skips the file save, the thumbnail,
            ' UpdateSuffix and the sound.
            multiPDFpPro(filename, A_img)
            If (Not CheckBox保留素材.Checked) And multiPDFCombine Then '如果多页pdf合并时不保留图片
                A_img.Dispose()
                CAM1_img.Dispose()

                Exit Sub
            End If


            If ComboBox文件类型.SelectedIndex = 1 Then
                filename = filename & ".jpg"
                filenameIO = TextBox文件目录.Text & rstr & "\" & filename
                Dim encoderPars As New EncoderParameters()
                encoderPars.Param(0) = New EncoderParameter(Imaging.Encoder.Quality, Config.图像质量)
                Dim jpgEncoder As ImageCodecInfo = Nothing
                Dim encoders() As ImageCodecInfo

                ' The loop keeps the last encoder whose MIME type is image/jpeg. The quality
                ' parameter comes from Config.图像质量.
                encoders = ImageCodecInfo.GetImageEncoders()
                For Each encoder As ImageCodecInfo In encoders
                    If encoder.MimeType = "image/jpeg" Then
                        jpgEncoder = encoder
                    End If
                Next

                If filenameIO <> "" Or jpgEncoder IsNot Nothing Then

                    Dim isExists As Boolean
                    ' The existence check refuses to overwrite an existing file. It shows the
                    ' message in the selected language, frees both images and returns before
                    ' UpdateSuffix, so the suffix counter doesn't advance for a refused shot.
                    isExists = CheckFileExists(filenameIO)
                    If isExists Then
                        If ComboBox语言.SelectedIndex = 0 Then
                            MsgBox("拍照失败,图片已存在!")
                        ElseIf ComboBox语言.SelectedIndex = 1 Then
                            MsgBox("拍照失敗,圖片已存在!")
                        ElseIf ComboBox语言.SelectedIndex = 2 Then
                            MsgBox("Failed to take a picture, the picture already exists!")
                        End If
                        A_img.Dispose()
                        CAM1_img.Dispose()
                        Exit Sub
                    End If

                    A_img.SetResolution(X_dpi, Y_dpi)
                    A_img.Save(filenameIO, jpgEncoder, encoderPars)
                End If
            ElseIf ComboBox文件类型.SelectedIndex = 0 Then
                filename = filename & ".bmp"
                filenameIO = TextBox文件目录.Text & rstr & "\" & filename
                Dim isExists As Boolean
                isExists = CheckFileExists(filenameIO)
                If isExists Then
                    If ComboBox语言.SelectedIndex = 0 Then
                        MsgBox("拍照失败,图片已存在!")
                    ElseIf ComboBox语言.SelectedIndex = 1 Then
                        MsgBox("拍照失敗,圖片已存在!")
                    ElseIf ComboBox语言.SelectedIndex = 2 Then
                        MsgBox("Failed to take a picture, the picture already exists!")
                    End If
                    A_img.Dispose()
                    CAM1_img.Dispose()
                    Exit Sub
                End If
                A_img.SetResolution(X_dpi, Y_dpi)
                A_img.Save(filenameIO, ImageFormat.Bmp)
            ElseIf ComboBox文件类型.SelectedIndex = 2 Then
                filename = filename & ".tif"
                filenameIO = TextBox文件目录.Text & rstr & "\" & filename
                Dim isExists As Boolean
                isExists = CheckFileExists(filenameIO)
                If isExists Then
                    If ComboBox语言.SelectedIndex = 0 Then
                        MsgBox("拍照失败,图片已存在!")
                    ElseIf ComboBox语言.SelectedIndex = 1 Then
                        MsgBox("拍照失敗,圖片已存在!")
                    ElseIf ComboBox语言.SelectedIndex = 2 Then
                        MsgBox("Failed to take a picture, the picture already exists!")
                    End If
                    A_img.Dispose()
                    CAM1_img.Dispose()
                    Exit Sub
                End If
                A_img.SetResolution(X_dpi, Y_dpi)
                A_img.Save(filenameIO, ImageFormat.Tiff)
            ElseIf ComboBox文件类型.SelectedIndex = 3 Then
                ' The PDF branch hands the path and the image to 导出PDF函数 and then runs PdfEncrypt
                ' on the same path. It has no existence check.
                filename = filename & ".pdf"
                filenameIO = TextBox文件目录.Text & rstr & "\" & filename
                导出PDF函数(filenameIO, A_img)
                PdfEncrypt(filenameIO)
            ElseIf ComboBox文件类型.SelectedIndex = 4 Then
                filename = filename & ".png"
                filenameIO = TextBox文件目录.Text & rstr & "\" & filename
                Dim isExists As Boolean
                isExists = CheckFileExists(filenameIO)
                If isExists Then
                    If ComboBox语言.SelectedIndex = 0 Then
                        MsgBox("拍照失败,图片已存在!")
                    ElseIf ComboBox语言.SelectedIndex = 1 Then
                        MsgBox("拍照失敗,圖片已存在!")
                    ElseIf ComboBox语言.SelectedIndex = 2 Then
                        MsgBox("Failed to take a picture, the picture already exists!")
                    End If
                    A_img.Dispose()
                    CAM1_img.Dispose()
                    Exit Sub
                End If
                A_img.SetResolution(X_dpi, Y_dpi)
                A_img.Save(filenameIO, ImageFormat.Png)
            ElseIf ComboBox文件类型.SelectedIndex = 5 Then
                filename = filename & ".gif"
                filenameIO = TextBox文件目录.Text & rstr & "\" & filename
                Dim isExists As Boolean
                isExists = CheckFileExists(filenameIO)
                If isExists Then
                    If ComboBox语言.SelectedIndex = 0 Then
                        MsgBox("拍照失败,图片已存在!")
                    ElseIf ComboBox语言.SelectedIndex = 1 Then
                        MsgBox("拍照失敗,圖片已存在!")
                    ElseIf ComboBox语言.SelectedIndex = 2 Then
                        MsgBox("Failed to take a picture, the picture already exists!")
                    End If
                    A_img.Dispose()
                    CAM1_img.Dispose()
                    Exit Sub
                End If
                A_img.SetResolution(X_dpi, Y_dpi)
                A_img.Save(filenameIO, ImageFormat.Gif)
            End If

            ' With the QR option on, the text read from the crop is shown in the qr window after
            ' saving.
            If CheckBoxQR.Checked Then
                qr.TextBox1.Text = GetQRString(A_img)
                qr.Show()
                qr.Focus()
            End If

            ' Any exception from building the thumbnail, listing the file or running OCR ends up
            ' here. It clears isOCRworking and hides GroupBox19, and the image is still disposed
            ' afterwards.
            Try
                Dim imgShot As Bitmap
                imgShot = GenThumbnail(A_img)

                ImageList1.Images.Add(imgShot)

                ' The list shows the bare file name without the date-folder prefix, while the
                ' item's Name keeps the full path.
                If Config.命名方式 = 5 Then
                    filename = Replace(filename, 当前日期 & "\", "")
                End If

                ' isShotOcr is a one-shot flag that is cleared on use. After an OCR shot, the file
                ' appears in the list only when Config.OCR是否保存图片 is 1, but OcrYunMai always
                ' receives the saved path.
                If isShotOcr Then
                    isShotOcr = False
                    If Config.OCR是否保存图片 = 1 Then
                        ListView1.Items.Add(filename, ListView1.Items.Count)
                        ListView1.Items(ListView1.Items.Count - 1).Name = filenameIO
                        ListView1.Items(ListView1.Items.Count - 1).EnsureVisible()
                    End If
                    OcrYunMai(filenameIO, Config.文件格式OCRIndex)
                Else
                    ListView1.Items.Add(filename, ListView1.Items.Count)
                    ListView1.Items(ListView1.Items.Count - 1).Name = filenameIO '记录文件名路径
                    ListView1.Items(ListView1.Items.Count - 1).EnsureVisible()
                End If
            Catch ex As Exception
                isOCRworking = False
                GroupBox19.Visible = False
            End Try
            A_img.Dispose()
            ' isCopy is set by Button打印. The saved file's path is passed to CopyToPrint and kept
            ' in printpath, and the flag is reset so that only this one shot is copied.
            If isCopy Then
                printpath = filenameIO
                CopyToPrint(filenameIO)
                isCopy = False
            End If


            If isOpenMainCam Then
                Me.Cursor = Cursors.Default
            End If
        Else
            '合并拍照
            合并拍照(A_img)
            CAM1_img.Dispose()
            A_img.Dispose()
        End If
        CAM1_img.Dispose()
        ' UpdateSuffix runs after the normal save and after a merge, but not after any of the
        ' early returns above.
        UpdateSuffix()
        ' The shutter sound plays only when the setting is 1 and snap.wav exists in the
        ' application folder.
        If Config.addSound = 1 Then
            If File.Exists(My.Application.Info.DirectoryPath & "\snap.wav") Then
                My.Computer.Audio.Play(My.Application.Info.DirectoryPath & "\snap.wav")
            End If
        End If
    End Sub

    ''''''''控制拍照''''''''''''''''''
    Private Sub Button12_Click(sender As Object, e As EventArgs) Handles Button12.Click
        ' ID-card shooting forces deskew on, both in Config and on the checkbox, before the
        ' capture flag is raised.
        If isSFZshoot Then '身份证正反面拍照
            '强制开
            Config.是否纠偏 = True
            If CheckBox自动纠偏.Checked = False Then
                CheckBox自动纠偏.Checked = True
            End If
        End If
        ' The handler only sets flags and takes no image itself. While isWiseShoot is true, no
        ' capture is requested. A joint capture is also flagged when JoinInMainCam is nonzero and
        ' the secondary camera is open.
        If Not isWiseShoot Then
            If JoinInMainCam <> 0 And isOpenSecCam Then
                isJoinTakePhoto = True
            End If
            isGetBmp = True
        End If
    End Sub

    Private Sub ButtonLoad_Click(sender As Object, e As EventArgs) Handles ButtonLoad.Click
        OpenFileDialog1.FileName = ""
        OpenFileDialog1.Filter = "所有图片(*.*)|*.*|bmp(*.bmp)|*.bmp|jpg(*.jpg)|*.jpg|png(*.png)|*.png|tif(*.tif)|*.tif|gif(*.gif)|*.gif"
        OpenFileDialog1.Multiselect = True
        If OpenFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            If OpenFileDialog1.FileName <> "" Then
                ' The array is only a placeholder, because the next line replaces it with
                ' FileNames. SafeFileNames supplies the names shown in the list at the same index.
                Dim pathlist(OpenFileDialog1.SafeFileNames.Length + 1 - 1) As String
                pathlist = OpenFileDialog1.FileNames
                Dim i As Integer
                Dim filenamelist() As String = OpenFileDialog1.SafeFileNames
                Dim suffix As String
                For i = 0 To pathlist.Length - 1
                    ' The type is judged by the last three characters. "tiff" needs its own
                    ' four-character test because it ends in "iff".
                    suffix = Strings.Right(pathlist(i), 3)
                    suffix = suffix.ToLower
                    If suffix = "jpg" Or suffix = "bmp" Or suffix = "png" Or suffix = "tif" Or LCase(Strings.Right(pathlist(i), 4)) = "tiff" Or suffix = "gif" Then
                        Dim shotimg As Bitmap
                        ' The image is read through a read-only stream that the Using blocks
                        ' close, so the picked file isn't held open once its thumbnail is made.
                        Using fs As New FileStream(pathlist(i), FileMode.Open, FileAccess.Read)
                            Using srcImg As Image = Image.FromStream(fs, False)
                                shotimg = GenThumbnail(srcImg)
                            End Using
                            fs.Flush()
                            fs.Close()
                        End Using
                        ' The thumbnail is added first, so ListView1.Items.Count equals its index
                        ' in ImageList1, as long as both lists have stayed the same length.
                        ImageList1.Images.Add(shotimg)
                        ListView1.Items.Add(filenamelist(i), ListView1.Items.Count)
                        ListView1.Items(ListView1.Items.Count - 1).Name = pathlist(i) '记录文件名路径
                    End If
                Next
                ' Checking 保留素材 stops a later combined multi-page PDF step from taking the early
                ' return that skips saving.
                CheckBox保留素材.Checked = True
            End If
        End If
    End Sub

    Private Sub ButtonPDF_Click(sender As Object, e As EventArgs) Handles ButtonPDF.Click
        Dim c As ListViewItem
        Dim suffix As String
        pdfPathList.Clear()
        suffix = ""
        For Each c In ListView1.SelectedItems

            suffix = Strings.Right(c.Text, 3)
            suffix = suffix.ToLower
            ' Only bmp, jpg, png and tif items become PDF pages, judged by the item text. The path
            ' that is passed on is the full path stored in Name.
            If suffix = "bmp" Or suffix = "jpg" Or suffix = "png" Or suffix = "tif" Then

                pdfPathList.Add(c.Name) '把每一页的文件路径加入
            End If
        Next
        If pdfPathList.Count > 0 Then
            If CheckBoxPDFName.Checked Then

                Dim filename As String

                filename = ""

                ' As in naming mode 4, the dialog is skipped while WiseShoot or TimingShot is
                ' visible, so the previous FileNameStr is reused. An empty name exports nothing.
                If (WiseShoot.Visible = False And TimingShot.Visible = False) Then
                    InputFileName.ShowDialog()
                End If

                filename = InputFileName.FileNameStr
                If filename <> "" Then
                    导出多页PDF函数Name(pdfPathList, filename)
                End If
            Else
                导出多页PDF函数(pdfPathList)
            End If
        Else
            If ComboBox语言.SelectedIndex = 0 Then
                MsgBox("没有选择图片")
            ElseIf ComboBox语言.SelectedIndex = 1 Then
                MsgBox("沒有選擇圖片")
            ElseIf ComboBox语言.SelectedIndex = 2 Then
                MsgBox("No choice of pictures")
            End If
        End If
        ' The selection is cleared on both paths, so the next export starts from a fresh choice.
        ListView1.SelectedItems.Clear()
    End Sub
    Private Sub ButtonTIF_Click(sender As Object, e As EventArgs) Handles ButtonTIF.Click
        Dim c As ListViewItem
        Dim ss As String
        Dim suffix As String
        Dim filename As String

        filename = TextBox文件目录.Text & "\"
        tifPathList.Clear()
        suffix = ""
        For Each c In ListView1.SelectedItems

            suffix = Strings.Right(c.Text, 3)
            suffix = suffix.ToLower
            ' Unlike the PDF export, TIFF pages also accept .tiff and .gif items.
            If suffix = "bmp" Or suffix = "jpg" Or suffix = "png" Or suffix = "tif" Or LCase(Strings.Right(c.Text, 4)) = "tiff" Or suffix = "gif" Then

                tifPathList.Add(c.Name) '把每一页的文件路径加入
            End If
        Next
        If tifPathList.Count > 0 Then
            ' The multi-page file is always written to the main directory, ignoring the custom
            ' subfolder, under a timestamp name.
            ss = Format(Now, "yyyyMMddHHmmssff")
            filename = filename & ss & ".tiff"
            SaveMultipage(tifPathList, filename)
            '打开
            Dim ss1, ss2, ss3 As String
            ss1 = Nothing
            ss2 = Nothing
            ss3 = Nothing
            ' Passing Nothing as the verb lets ShellExecute open the new file with its default
            ' handler.
            ShellExecute(0, ss1, filename, ss2, ss3, 4)
        Else
            If ComboBox语言.SelectedIndex = 0 Then
                MsgBox("没有选择图片")
            ElseIf ComboBox语言.SelectedIndex = 1 Then
                MsgBox("沒有選擇圖片")
            ElseIf ComboBox语言.SelectedIndex = 2 Then
                MsgBox("No choice of pictures")
            End If
        End If
        ListView1.SelectedItems.Clear()
    End Sub

    Private Sub Button打印_Click(sender As Object, e As EventArgs) Handles Button打印.Click

        '复印
        If RadioButton1比1.Checked = True Or RadioButton1比1B.Checked Then
            ' The 1:1 copy modes take h_dpi and v_dpi, which overrides any typed value.
            TextBoxXDPI.Text = h_dpi
            Config.XDPI = h_dpi
            TextBoxYDPI.Text = v_dpi
            Config.YDPI = v_dpi
        Else
            ' A typed DPI must be a number of 2 or 3 characters, from 11 to 800. Anything else
            ' puts the stored value back in the box.
            If (TextBoxXDPI.TextLength = 3 Or TextBoxXDPI.TextLength = 2) AndAlso IsNumeric(TextBoxXDPI.Text) Then
                Dim value As Integer
                value = TextBoxXDPI.Text
                If value > 10 And value < 801 Then
                    Config.XDPI = value
                Else
                    TextBoxXDPI.Text = Config.XDPI
                End If
            Else
                TextBoxXDPI.Text = Config.XDPI
            End If

            If (TextBoxYDPI.TextLength = 3 Or TextBoxYDPI.TextLength = 2) AndAlso IsNumeric(TextBoxYDPI.Text) Then
                Dim value As Integer
                value = TextBoxYDPI.Text
                If value > 10 And value < 801 Then
                    Config.YDPI = value
                Else
                    TextBoxYDPI.Text = Config.YDPI
                End If
            Else
                TextBoxYDPI.Text = Config.YDPI
            End If
        End If

        ' Copying is refused while PDF is the file type. Otherwise multi-page PDF is switched off
        ' and the copy flags are set together with isGetBmp, so the next captured crop is saved
        ' and then passed on by AreaTakePhoto to CopyToPrint.
        If ComboBox文件类型.SelectedIndex = 3 Then
            If ComboBox语言.SelectedIndex = 0 Then
                MsgBox("暂不支持PDF文件复印")
            ElseIf ComboBox语言.SelectedIndex = 1 Then
                MsgBox("暫不支持PDF文件複印")
            ElseIf ComboBox语言.SelectedIndex = 2 Then
                MsgBox("No copy of PDF file Photocopying")
            End If
        Else
            If CheckBox多页PDF.Checked = True Then
                CheckBox多页PDF.Checked = False
            End If

            isCopy = True
            isCopytoprint = True

            isGetBmp = True

        End If
    End Sub

    Private Sub Button定时连拍_Click(sender As Object, e As EventArgs) Handles Button定时连拍.Click
        ' Both capture buttons first run CheckNameRule, which must pass before custom naming is
        ' used.
        If CheckNameRule() = False Then
            If ComboBox语言.SelectedIndex = 0 Then
                MsgBox("自定义命名时,前缀或者后缀输入不能为空")
            ElseIf ComboBox语言.SelectedIndex = 1 Then
                MsgBox("自定義命名時,前綴或者後綴輸入不能為空")
            ElseIf ComboBox语言.SelectedIndex = 2 Then
                MsgBox("Prefix or suffix input can not be empty")
            End If
        Else
            ' Timed shooting only opens while smart shooting is off. Opening TimingShot is also
            ' what makes naming mode 4 reuse the last name instead of asking for one.
            If isWiseShoot = False Then
                TimingShot.Show()
                control_disaenable()
            End If
        End If
    End Sub

    Private Sub Button副头拍照_Click(sender As Object, e As EventArgs) Handles Button副头拍照.Click
        If CheckNameRule() = False Then
            If ComboBox语言.SelectedIndex = 0 Then
                MsgBox("自定义命名时,前缀或者后缀输入不能为空")
            ElseIf ComboBox语言.SelectedIndex = 1 Then
                MsgBox("自定義命名時,前綴或者後綴輸入不能為空")
            ElseIf ComboBox语言.SelectedIndex = 2 Then
                MsgBox("Prefix or suffix input can not be empty")
            End If
        Else
            ' The secondary camera only receives a capture request while it is open.
            If isOpenSecCam Then isGetSecBmp = True
        End If
    End Sub

    Private Sub Button副头设置_Click(sender As Object, e As EventArgs) Handles Button副头设置.Click
        ' The secondary camera's settings dialog opens only while that camera is open.
        If isOpenSecCam Then CAM_showDLGB()
    End Sub

End Class
