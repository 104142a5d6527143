' Crops a marked region out of the latest camera frame and saves it, and handles the form's
' buttons for capture, loading, multi-page PDF and TIFF export, copy-printing and timed shooting.
' AreaTakePhoto builds the full frame in CAM1_img according to the colour mode and copies the
' region into a new 24bpp bitmap. It then either names and saves that bitmap in the chosen format
' and lists its thumbnail, or passes it to 合并拍照 when merging or ID-card capture is on. The button
' handlers mostly set shared flags such as isGetBmp, isCopy and isCopytoprint rather than
' capturing anything themselves. ListView1 and ImageList1 are filled in step, and each list item's
' Name holds the full file path that the PDF and TIFF exports read back.
Imports System.Drawing
Imports Spire.Pdf
Imports Spire.Pdf.Exporting.XPS.Schema
Imports Spire.Pdf.Graphics
Imports System.IO
Imports System.IO.Ports
Imports System.Text
Imports System.Runtime.InteropServices
Imports NPOI.HSSF.UserModel
Imports NPOI.SS.UserModel
Imports NPOI.HPSF
Imports NPOI.POIFS
Imports NPOI.Util
Imports System.Runtime.InteropServices.Marshal
Imports System.Drawing.Printing
Imports System.Math

Partial Public Class Scan
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reads the region from re and the frame from mainBuf or GetBmp, and updates
    ''' BarString/BarCount. It writes CAM1_img, the saved file and the list entry, and plays the
    ''' shutter sound.
    ''' </summary>
    Private Sub AreaTakePhoto()
        Dim bm_new As Bitmap
        Dim g As Graphics
        Dim X_START, Y_START, X_END, Y_END As Integer
        Dim X_WIDTH, Y_HEIGHT As Integer
        Dim rect_dest As Rectangle

        ' These DPI values are stamped on the result before every save and before the multi-PDF
        ' step.
        Dim myXDPI As Integer = Config.XDPI
        Dim myYDPI As Integer = Config.YDPI

        ' The configured DPI is replaced only when this camera width and the first resolution
        ' entry occur together; in every other case Config.XDPI/YDPI stay as they are.
        If myMainCam.maxWidth = 3264 And ComboBox主头分辨率.SelectedIndex = 0 Then
            '如果是4800万相素 ，又是最大分辨率 3264，否則不设置
            If Config.isE1000 = 1 Then
                myXDPI = 254
                myYDPI = 254
            Else
                myXDPI = 270
                myYDPI = 270
            End If
        End If


        ' re holds two corners in source-pixel coordinates, in either order, because the swaps
        ' below sort them.
        X_START = re(0)
        Y_START = re(1)
        X_END = re(2)
        Y_END = re(3)

        Dim X_TEMP1, Y_TEMP1, X_TEMP2, Y_TEMP2 As Integer

        ' The swap makes start ≤ end; equal coordinates are widened by 32 pixels so the region is
        ' never empty.
        If X_END < X_START Then
            X_TEMP1 = X_START
            X_TEMP2 = X_END
            X_END = X_TEMP1
            X_START = X_TEMP2
        ElseIf X_START = X_END Then
            X_END = X_START + 32
        End If

        If Y_END < Y_START Then
            Y_TEMP1 = Y_START
            Y_TEMP2 = Y_END
            Y_END = Y_TEMP1
            Y_START = Y_TEMP2
        ElseIf Y_START = Y_END Then
            Y_END = Y_START + 32
        End If
        ' Sizes are rounded to a multiple of 4 with Math.Round, which rounds halves to even.
        ' Example: re = (100,50,30,50) gives X 30..100 and Y 50..82; the width 70/4 = 17.5 rounds
        ' to 18, giving 72; the height 32 stays 32.
        X_WIDTH = X_END - X_START
        Y_HEIGHT = Y_END - Y_START
        X_WIDTH = Math.Round(X_WIDTH / 4)
        X_WIDTH = X_WIDTH * 4
        Y_HEIGHT = Math.Round(Y_HEIGHT / 4)
        Y_HEIGHT = Y_HEIGHT * 4
        ' A raw width of 1 or 2 rounds to 0 (Round(0.5) = 0) and becomes 64, so a tiny selection
        ' grows past the marked area.
        If X_WIDTH = 0 Then
            X_WIDTH = 64
        End If
        If Y_HEIGHT = 0 Then
            Y_HEIGHT = 64
        End If


        ' 颜色格式Index 1 gives gray, 2 gives black-and-white, and any other value keeps colour.
        If Config.颜色格式Index = 1 Then
            toGray8Bit(mainBuf, 图片宽度, 图片高度)
            ' After toGray8Bit, mainBuf is read as one byte per pixel, so the stride equals the
            ' width; GetPalette supplies the index-to-colour table. CAM1_img takes the clone, and
            ' the wrapper is disposed right after.
            Dim bmpObj As New Bitmap(图片宽度, 图片高度, 图片宽度, Imaging.PixelFormat.Format8bppIndexed, getptr(mainBuf))

            bmpObj.Palette = GetPalette()
            CAM1_img = bmpObj.Clone
            bmpObj.Dispose()
        ElseIf Config.颜色格式Index = 2 Then
            toGray8Bit(mainBuf, 图片宽度, 图片高度)
            Dim blackTh As Integer
            ' otsu picks one threshold over the whole frame, and toBlackWhite8Bit then applies it
            ' to mainBuf in place.
            blackTh = otsu(mainBuf, 图片宽度, 图片高度, 0, 0, 图片宽度, 图片高度)
            toBlackWhite8Bit(mainBuf, 图片宽度, 图片高度, blackTh)
            Dim bmpObj As New Bitmap(图片宽度, 图片高度, 图片宽度, Imaging.PixelFormat.Format8bppIndexed, getptr(mainBuf))
            bmpObj.Palette = GetPalette()
            CAM1_img = bmpObj.Clone
            bmpObj.Dispose()
        Else
            ' Without background removal, CAM1_img is the GetBmp object itself, so the
            ' CAM1_img.Dispose calls further down also dispose GetBmp.
            If Config.isDelBackCol Then
                DelBackColor2(mainBuf, 图片宽度, 图片高度)


                ' mainBuf is read as three bytes per pixel here, so the stride is width * 3. It is
                ' copied: libgdiplus draws a 24bpp bitmap made over outside memory as blank.
                CAM1_img = 帧位图(mainBuf, 图片宽度, 图片高度)
                If GetBmp IsNot Nothing Then
                    GetBmp.Dispose()  '这个有所区别,直接赋值的话，相关联系就切不断了
                End If

            Else
                CAM1_img = GetBmp
            End If

        End If

        ' DrawImage in pixel units copies the source rectangle 1:1 into the top-left of the new
        ' bitmap; any part of the rectangle outside the frame leaves the new bitmap's initial
        ' pixels.
        bm_new = New Bitmap(X_WIDTH, Y_HEIGHT, Imaging.PixelFormat.Format24bppRgb)
        g = Graphics.FromImage(bm_new)

        rect_dest = New Rectangle(X_START, Y_START, X_WIDTH, Y_HEIGHT) '源图区域
        g.DrawImage(CAM1_img, 0, 0, rect_dest, GraphicsUnit.Pixel)  '画图到新建的bitmap
        g.Dispose()


        ' CheckDirection and ConfigWaterMark each return a bitmap that replaces bm_new, so later
        ' steps use the turned and marked image.
        If Config.isCheckDir = 1 Then
            bm_new = CheckDirection(bm_new)
        End If

        If myMainCam.isWaterMark Then
            bm_new = ConfigWaterMark(bm_new)
        End If

        ' Normal saving runs only when both merging and ID-card capture are off; otherwise the
        ' crop goes to 合并拍照.
        If CheckBox图像合并.Checked = False And CheckBox身份证.Checked = False Then
            Dim filepath As String = ""
            Dim suffix As String
            Dim filename As String = ""
            suffix = GetSuffix()

            ' 命名方式 selects the naming mode, 1 to 6; any other value leaves filename empty.
            If Config.命名方式 = 1 Then

                If Config.命名规则 <> "" Then
                    ' Example: a rule of "ABC" with suffix "12" gives "ABC_12".
                    filename = Config.命名规则 & "_" & suffix
                Else
                    filename = suffix

                End If

            ElseIf Config.命名方式 = 2 Then

                ' The timestamp runs down to hundredths of a second, 16 digits.
                filename = Format(Now, "yyyyMMddHHmmssff")

            ElseIf Config.命名方式 = 3 Then

                ' A repeated barcode gets a counter. The first "ABC" stays "ABC" with BarCount 0,
                ' the next is "ABC_1", then "ABC_2"; a different code resets the count.
                filename = BarCodeStr
                If filename = "" Then
                    filename = Format(Now, "yyyyMMddHHmmssff")
                Else

                    If filename = BarString Then
                        BarCount += 1
                        suffix = BarCount
                        filename = filename & "_" & suffix
                    Else
                        BarString = filename
                        BarCount = 0
                    End If
                End If
                ' If FindChar is true for the name, the name is dropped in favour of the
                ' timestamp.
                If FindChar(filename) Then
                    filename = Format(Now, "yyyyMMddHHmmssff")
                End If
            ElseIf Config.命名方式 = 4 Then
                ' During smart or timed shooting the dialog is not shown, so the previous
                ' FileNameStr is reused, with the time added so each shot keeps its file.
                If Not WiseShoot.Visible And Not TimingShot.Visible Then

                InputFileName.ShowDialog()
                End If

                ' FileNameStr keeps its last value across calls, which is what lets the shots
                ' without a dialog reuse it.
                filename = InputFileName.FileNameStr
                If filename = "" Then
                    filename = Format(Now, "yyyyMMddHHmmssff")
                ElseIf WiseShoot.Visible Or TimingShot.Visible Then
                    filename = filename & "_" & Format(Now, "yyyyMMddHHmmssff")
                End If

            ElseIf Config.命名方式 = 5 Then
                Dim dirpath As String
                ' Mode 5 creates a folder for the current date under the output directory and puts
                ' that folder in front of the name; the display step below strips it off again.
                dirpath = Me.TextBox文件目录.Text + "\" & 当前日期
                If Dir(dirpath, FileAttribute.Directory) = "" Then
                    MkDir(dirpath)
                End If
                filename = 当前日期 & "\" & Format(Now, "yyyyMMddHHmmssff")

            ElseIf Config.命名方式 = 6 Then
                ' The name comes from a QR code read in the cropped image. The duplicate rules
                ' match mode 3 and share BarString/BarCount with it.
                filename = GetQRString(bm_new)
                If filename = "" Then
                    filename = Format(Now, "yyyyMMddHHmmssff")
                Else
                    If filename = BarString Then
                        BarCount += 1
                        suffix = BarCount
                        filename = filename & "_" & suffix
                    Else
                        BarString = filename
                        BarCount = 0
                    End If
                End If
                If FindChar(filename) Then
                    filename = Format(Now, "yyyyMMddHHmmssff")
                End If

            End If

            Dim foldername As String
            Dim foldernamePath As String
            foldername = ""

            ' Dir returns "" for a missing directory, so MkDir runs only when the folder does not
            ' exist yet.
            If Me.CheckBox定义文件夹.Checked Then
                Dim texttext As String

                texttext = Me.TextBox定义文件夹.Text
                If texttext.Length > 0 Then

                    foldername = "\" & texttext

                    Dim dirpath As String
                    dirpath = TextBox文件目录.Text + foldername

                    If Dir(dirpath, FileAttribute.Directory) = "" Then

                        MkDir(dirpath)
                    End If


                End If
            End If

            ' This check runs after the custom folder, so a non-empty card ID replaces foldername.
            If 身份证号码文件夹 Then
                Dim CardID As String
                CardID = 身份证.GetCardMessage(1)
                If CardID.Length > 0 Then

                    foldername = "\" & CardID
                    Dim dirpath As String
                    dirpath = TextBox文件目录.Text + foldername

                    If Dir(dirpath, FileAttribute.Directory) = "" Then

                        MkDir(dirpath)
                    End If
                End If
            End If

            建日期文件夹(foldername)
            If bm_new IsNot Nothing Then
                ' The resolution is set here so that multiPDFpPro receives the bitmap with its DPI
                ' already set.
                bm_new.SetResolution(myXDPI, myYDPI)  '必须要设置一下
            End If

            multiPDFpPro(filename, bm_new)

            ' This returns early, so there is no saved file, list entry, suffix update, copy-print
            ' or sound for this shot.
            If CheckBox保留素材.Checked = False And multiPDFCombine Then
                bm_new.Dispose()
                CAM1_img.Dispose()
                Exit Sub
            End If

            ' 文件类型 indexes map as follows: 0 bmp, 1 jpg, 2 tif, 3 pdf, 4 png, 5 gif.
            If ComboBox文件类型.SelectedIndex = 1 Then

                filename = filename + ".jpg"
                filepath = Me.TextBox文件目录.Text + foldername + "\" + filename
                Dim myEncoderParameters As New Imaging.EncoderParameters()

                '1为通过Long参数设置品质.

                myEncoderParameters.Param(0) = New Imaging.EncoderParameter(System.Drawing.Imaging.Encoder.Quality, Config.图像质量)


                ' The loop keeps the last encoder whose MIME type is image/jpeg; the quality
                ' passed to it is Config.图像质量.
                Dim arrayICI As System.Drawing.Imaging.ImageCodecInfo() = System.Drawing.Imaging.ImageCodecInfo.GetImageEncoders()
                Dim ImageCodec As System.Drawing.Imaging.ImageCodecInfo = Nothing


                For Each ImageCodecDetect As System.Drawing.Imaging.ImageCodecInfo In arrayICI
                    If ImageCodecDetect.MimeType = "image/jpeg" Then
                        ImageCodec = ImageCodecDetect
                    End If
                Next ImageCodecDetect
                If filepath <> "" Or Not ImageCodec Is Nothing Then

                    ' Mirroring replaces bm_new, so the QR read and the thumbnail later also see
                    ' the mirrored image. The PDF branch never mirrors.
                    If Config.isMirrorBitmap = 1 Then
                        bm_new = BitmapMirror(bm_new)
                    End If

                    ' The resolution is set again because bm_new may now be the bitmap that
                    ' BitmapMirror returned.
                    bm_new.SetResolution(myXDPI, myYDPI)  '必须要设置一下
                    bm_new.Save(filepath, ImageCodec, myEncoderParameters)


                End If




            ElseIf ComboBox文件类型.SelectedIndex = 0 Then
                filename = filename + ".bmp"
                filepath = Me.TextBox文件目录.Text + foldername + "\" + filename
                If Config.isMirrorBitmap = 1 Then
                    bm_new = BitmapMirror(bm_new)
                End If
                bm_new.SetResolution(myXDPI, myYDPI)  '必须要设置一下
                bm_new.Save(filepath, System.Drawing.Imaging.ImageFormat.Bmp)


            ElseIf ComboBox文件类型.SelectedIndex = 2 Then
                filename = filename + ".tif"
                filepath = Me.TextBox文件目录.Text + foldername + "\" + filename
                If Config.isMirrorBitmap = 1 Then
                    bm_new = BitmapMirror(bm_new)
                End If
                bm_new.SetResolution(myXDPI, myYDPI)  '必须要设置一下
                bm_new.Save(filepath, System.Drawing.Imaging.ImageFormat.Tiff)
            ElseIf ComboBox文件类型.SelectedIndex = 3 Then
                filename = filename + ".pdf"
                filepath = Me.TextBox文件目录.Text + foldername + "\" + filename
                导出PDF函数(filepath, bm_new)
                PdfEncrypt(filepath)
            ElseIf ComboBox文件类型.SelectedIndex = 4 Then
                filename = filename + ".png"
                filepath = Me.TextBox文件目录.Text + foldername + "\" + filename
                If Config.isMirrorBitmap = 1 Then
                    bm_new = BitmapMirror(bm_new)
                End If
                bm_new.SetResolution(myXDPI, myYDPI)  '必须要设置一下
                bm_new.Save(filepath, System.Drawing.Imaging.ImageFormat.Png)

            ElseIf ComboBox文件类型.SelectedIndex = 5 Then
                filename = filename + ".gif"
                filepath = Me.TextBox文件目录.Text + foldername + "\" + filename
                If Config.isMirrorBitmap = 1 Then
                    bm_new = BitmapMirror(bm_new)
                End If
                bm_new.SetResolution(myXDPI, myYDPI)  '必须要设置一下
                bm_new.Save(filepath, System.Drawing.Imaging.ImageFormat.Gif)
            End If
            If CheckBoxQR.Checked Then

                ' The QR text comes from the final bm_new, after any mirroring.
                qr.TextBox1.Text = GetQRString(bm_new)
                qr.Show()
                qr.Focus()
            End If

            Try
                If isShotOcr Then
                    ' The OCR flag is cleared before any work, so it stays cleared even if a later
                    ' step throws.
                    isShotOcr = False
                    If Config.OCR是否保存图片 = 1 Then
                        Dim ImageThumbnail As Bitmap = GenThumbnail(bm_new)
                        ImageList1.Images.Add(ImageThumbnail)
                        If Config.命名方式 = 5 Then
                            ' In mode 5 the date-folder prefix is removed, so the list shows only
                            ' the file name.
                            filename = Replace(filename, 当前日期 + "\", "")
                        End If
                        ' The image index is Items.Count before the Add. It matches the image just
                        ' added only while ImageList1 and ListView1 keep equal counts, which every
                        ' add in this file preserves by pairing them.
                        Me.ListView1.Items.Add(filename, ListView1.Items.Count)
                        ' The item's Name holds the full path, which ButtonPDF and ButtonTIF read
                        ' back; the Text holds only the file name with its extension.
                        ListView1.Items(ListView1.Items.Count - 1).Name = filepath
                        ListView1.Items(ListView1.Items.Count - 1).EnsureVisible()
                    End If
                    OcrRisdu(filepath, Config.文件格式OCRIndex)
                Else

                    Dim ImageThumbnail As Bitmap = GenThumbnail(bm_new)
                    ImageList1.Images.Add(ImageThumbnail)
                    If Config.命名方式 = 5 Then
                        filename = Replace(filename, 当前日期 + "\", "")
                    End If
                    Me.ListView1.Items.Add(filename, ListView1.Items.Count)
                    ListView1.Items(ListView1.Items.Count - 1).Name = filepath
                    ListView1.Items(ListView1.Items.Count - 1).EnsureVisible()
                End If
            Catch ex As Exception
                ' A failure only shows the message and clears isOCRworking; the rest of the
                ' capture still runs.
                MsgBox(ex.Message)
                isOCRworking = False
            End Try
            bm_new.Dispose()

            ' isCopy is set by Button打印 and used for exactly one capture: the saved path becomes
            ' printpath, and the flag is then cleared.
            If isCopy = True Then

                printpath = filepath '赋值打印的路径
                CopyToPrint(filepath)
                isCopy = False

            End If

            If isOpenMainCam Then
                Me.Cursor = System.Windows.Forms.Cursors.Default
            End If

        Else

            合并拍照(bm_new)
            ' 合并拍照 receives the cropped bitmap, and both bitmaps are disposed afterwards.
            CAM1_img.Dispose()
            bm_new.Dispose()

        End If

        CAM1_img.Dispose()


        ' Both branches reach this point; only the multi-PDF early return skips it.
        UpdateSuffix()

        If Config.addSound = 1 Then
            ' The sound plays only if snap.wav sits beside the executable; My.Computer.Audio.Play
            ' plays it in the background.
            If System.IO.File.Exists(My.Application.Info.DirectoryPath & "\" & "snap.wav") Then
                My.Computer.Audio.Play(My.Application.Info.DirectoryPath & "\" & "snap.wav") '快门音效
            End If
        End If

    End Sub

    ''' <summary>
    ''' Sets flags only; the capture itself happens wherever isGetBmp is acted on.
    ''' </summary>
    Private Sub Button12_Click(sender As System.Object, e As System.EventArgs) Handles Button12.Click

        If isSFZshoot Then

            ' ID-card shooting forces deskewing on, both in Config and on its checkbox.
            Config.是否纠偏 = True
            If Me.CheckBox自动纠偏.Checked = False Then
                Me.CheckBox自动纠偏.Checked = True
            End If

        End If

        ' During wise shooting, only the deskew setting above changes. The join flag is set only
        ' when JoinInMainCam is nonzero and the second camera is open.
        If isWiseShoot = False Then
            If JoinInMainCam <> 0 And isOpenSecCam Then
                isJoinTakePhoto = True
            End If

            isGetBmp = True
        End If


    End Sub

    Private Sub ButtonLoad_Click(sender As System.Object, e As System.EventArgs) Handles ButtonLoad.Click

        OpenFileDialog1.FileName = ""
        OpenFileDialog1.Filter = "所有图片(*.*)|*.*|bmp(*.bmp)|*.bmp|jpg(*.jpg)|*.jpg|png(*.png)|*.png|tif(*.tif)|*.tif|gif(*.gif)|*.gif"
        OpenFileDialog1.Multiselect = True
        If (OpenFileDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK) Then
            Dim FileName As String = OpenFileDialog1.FileName
            If (FileName <> "") Then
                Dim strPath(OpenFileDialog1.SafeFileNames.Length) As String
                strPath = OpenFileDialog1.FileNames
                Dim strName() As String = OpenFileDialog1.SafeFileNames
                Dim i As Integer
                Dim fileExt As String

                For i = 0 To strPath.Length - 1
                    ' The extension is taken after the last ".", lowercased.
                    fileExt = Mid(strPath(i), InStrRev(strPath(i), ".") + 1)
                    fileExt = fileExt.ToLower()

                    ' Only these six extensions are accepted, so "jpeg" is skipped without a
                    ' message. A path with no "." makes InStrRev return 0, so Mid returns the
                    ' whole path, which never matches.
                    If fileExt = "jpg" Or fileExt = "bmp" Or fileExt = "png" Or fileExt = "tif" Or fileExt = "tiff" Or fileExt = "gif" Then

                        Dim b As Bitmap
                        ' The image is read from the stream with data validation off. The stream
                        ' and the image are both closed once the thumbnail exists, so only the
                        ' thumbnail is kept.
                        Using fs As New FileStream(strPath(i), FileMode.Open, FileAccess.Read), img As Image = Image.FromStream(fs, False)
                            b = GenThumbnail(img)
                        End Using

                        ImageList1.Images.Add(b)
                        ' Each item is paired with its thumbnail as in AreaTakePhoto, and its Name
                        ' keeps the full path.
                        ListView1.Items.Add(strName(i), ListView1.Items.Count)
                        ListView1.Items(ListView1.Items.Count - 1).Name = strPath(i)

                    End If
                Next
                CheckBox保留素材.Checked = True
            End If
        End If
    End Sub

    Private Sub ButtonPDF_Click(sender As System.Object, e As System.EventArgs) Handles ButtonPDF.Click
        Dim item As ListViewItem
        pdfPathList.Clear()
        Dim fileExt As String = ""

        For Each item In ListView1.SelectedItems
            ' 文件后缀
            fileExt = Mid(item.Text, InStrRev(item.Text, ".") + 1)
            fileExt = fileExt.ToLower()

            ' GIF is excluded here, although ButtonTIF accepts it; items saved as .pdf are also
            ' skipped.
            If (fileExt = "bmp" Or fileExt = "jpg" Or fileExt = "png" Or fileExt = "tif" Or fileExt = "tiff") Then

            Else
                Continue For
            End If
            ' 把选择的图片都加入到集合中
            pdfPathList.Add(item.Name)
        Next

        If pdfPathList.Count > 0 Then

            ' With a custom name, an empty FileNameStr exports nothing and shows no message.
            If CheckBoxPDFName.Checked Then
                Dim filename As String = ""

                If Not WiseShoot.Visible And Not TimingShot.Visible Then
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

            ' A message appears only for language indexes 0 to 7; any other index stays silent.
            If ComboBox语言.SelectedIndex = 0 Then
                MsgBox("没有选择图片")
            ElseIf ComboBox语言.SelectedIndex = 1 Then
                MsgBox("沒有選擇圖片")
            ElseIf ComboBox语言.SelectedIndex = 2 Then
                MsgBox("No choice of pictures")
            ElseIf ComboBox语言.SelectedIndex = 3 Then
                MsgBox("画像が選択されていません")
            ElseIf ComboBox语言.SelectedIndex = 4 Then
                MsgBox("Aucune image sélectionnée")
            ElseIf ComboBox语言.SelectedIndex = 5 Then
                MsgBox("Kein Bild ausgewählt") '一张也没有被选择
            ElseIf ComboBox语言.SelectedIndex = 6 Then
                MsgBox("Nessuna scelta di immagini")
            ElseIf ComboBox语言.SelectedIndex = 7 Then
                MsgBox("No hay fotos para elegir")
            End If

        End If
        ' The selection is cleared whether or not anything was exported.
        Me.ListView1.SelectedItems.Clear()
    End Sub

    Private Sub ButtonTIF_Click(sender As System.Object, e As System.EventArgs) Handles ButtonTIF.Click
        Dim filepath As String
        Dim item As ListViewItem
        ' The TIFF always goes to the root output directory, without the custom, ID-card or date
        ' folders.
        filepath = Me.TextBox文件目录.Text + "\"
        tifPathList.Clear()
        Dim fileExt As String = ""
        For Each item In ListView1.SelectedItems

            fileExt = Mid(item.Text, InStrRev(item.Text, ".") + 1)
            fileExt = fileExt.ToLower()

            If (fileExt = "bmp" Or fileExt = "jpg" Or fileExt = "png" Or fileExt = "tif" Or fileExt = "tiff" Or fileExt = "gif") Then

            Else
                Continue For
            End If

            tifPathList.Add(item.Name)

        Next

        If tifPathList.Count > 0 Then
            Dim filename As String
            ' The name is a timestamp down to hundredths of a second, with the extension .tiff.
            filename = Format(Now, "yyyyMMddHHmmssff")
            filepath = filepath + filename + ".tiff"
            SaveMultipage(tifPathList, filepath)

        Else

            If ComboBox语言.SelectedIndex = 0 Then
                MsgBox("没有选择图片")
            ElseIf ComboBox语言.SelectedIndex = 1 Then
                MsgBox("沒有選擇圖片")
            ElseIf ComboBox语言.SelectedIndex = 2 Then
                MsgBox("No choice of pictures")
            ElseIf ComboBox语言.SelectedIndex = 3 Then
                MsgBox("画像が選択されていません")
            ElseIf ComboBox语言.SelectedIndex = 4 Then
                MsgBox("Aucune image sélectionnée")
            ElseIf ComboBox语言.SelectedIndex = 5 Then
                MsgBox("Kein Bild ausgewählt") '一张也没有被选择
            ElseIf ComboBox语言.SelectedIndex = 6 Then
                MsgBox("Nessuna scelta di immagini")
            ElseIf ComboBox语言.SelectedIndex = 7 Then
                MsgBox("No hay fotos para elegir")
            End If

        End If
        Me.ListView1.SelectedItems.Clear()
    End Sub

    Private Sub Button打印_Click(sender As System.Object, e As System.EventArgs) Handles Button打印.Click
        ' In 1:1 mode, h_dpi and v_dpi overwrite both the text boxes and Config.
        If RadioButton1比1.Checked Or RadioButton1比1B.Checked Then
            TextBoxXDPI.Text = h_dpi
            Config.XDPI = h_dpi
            TextBoxYDPI.Text = v_dpi
            Config.YDPI = v_dpi
        Else
            ' Accepted values are 2 or 3 characters, numeric, from 11 to 800. "300" is stored;
            ' "10", "5" or "1000" restore the box from Config.
            If (TextBoxXDPI.TextLength = 3 Or TextBoxXDPI.TextLength = 2) AndAlso IsNumeric(TextBoxXDPI.Text) Then
                Dim vdpi As Integer
                vdpi = TextBoxXDPI.Text
                If vdpi > 10 And vdpi < 801 Then
                    Config.XDPI = vdpi
                Else
                    TextBoxXDPI.Text = Config.XDPI
                End If
            Else
                TextBoxXDPI.Text = Config.XDPI
            End If
            If (TextBoxYDPI.TextLength = 3 Or TextBoxYDPI.TextLength = 2) AndAlso IsNumeric(TextBoxYDPI.Text) Then
                Dim vdpi As Integer
                vdpi = TextBoxYDPI.Text
                If vdpi > 10 And vdpi < 801 Then
                    Config.YDPI = vdpi
                Else
                    TextBoxYDPI.Text = Config.YDPI
                End If
            Else
                TextBoxYDPI.Text = Config.YDPI
            End If
        End If

        ' When PDF is the file type, the message is shown and nothing is captured; for a language
        ' index outside 0 to 7 the sub just falls through.
        If ComboBox文件类型.SelectedIndex = 3 Then
            If ComboBox语言.SelectedIndex = 0 Then
                MsgBox("暂不支持PDF文件复印")
                Exit Sub
            ElseIf ComboBox语言.SelectedIndex = 1 Then
                MsgBox("暫不支持PDF文件複印")
                Exit Sub
            ElseIf ComboBox语言.SelectedIndex = 2 Then
                MsgBox("No copy of PDF file Photocopying")
                Exit Sub
            ElseIf ComboBox语言.SelectedIndex = 3 Then
                MsgBox("PDFファイルのコピーはまだサポートされていません。")
                Exit Sub
            ElseIf ComboBox语言.SelectedIndex = 4 Then
                MsgBox("La copie PDF n'est pas prise en charge pour le moment")
                Exit Sub
            ElseIf ComboBox语言.SelectedIndex = 5 Then
                MsgBox("Pdf-Kopie wird derzeit nicht unterstützt")
                Exit Sub
            ElseIf ComboBox语言.SelectedIndex = 6 Then
                MsgBox("Nessuna copia del file PDF")
                Exit Sub
            ElseIf ComboBox语言.SelectedIndex = 7 Then
                MsgBox("No hay copia del documento pdf")
                Exit Sub
            End If
        Else


            ' Turning multi-PDF off comes before the flags are raised; AreaTakePhoto then prints
            ' the saved file through isCopy.
            If CheckBox多页PDF.Checked Then '必须去掉复选框
                CheckBox多页PDF.Checked = False
            End If

            isCopy = True '为了找到拍照后的图片路径是复印要赋值文件路径
            isCopytoprint = True
            isGetBmp = True
        End If

    End Sub

    Private Sub Button定时连拍_Click(sender As System.Object, e As System.EventArgs) Handles Button定时连拍.Click
        ' If the naming rule fails, only the message is shown; for a language index outside 0 to 7
        ' nothing happens at all.
        If CheckNameRule() = False Then
            If ComboBox语言.SelectedIndex = 0 Then
                MsgBox("自定义命名时,前缀或者后缀输入不能为空")
                Exit Sub
            ElseIf ComboBox语言.SelectedIndex = 1 Then
                MsgBox("自定義命名時,前綴或者後綴輸入不能為空")
                Exit Sub
            ElseIf ComboBox语言.SelectedIndex = 2 Then
                MsgBox("Prefix or suffix input can not be empty") '前缀或者后缀输入不能为空 
                Exit Sub
            ElseIf ComboBox语言.SelectedIndex = 3 Then
                MsgBox("カスタム名前の場合、プレフィックスまたは拡張子入力は空にできません。")
                Exit Sub
            ElseIf ComboBox语言.SelectedIndex = 4 Then
                MsgBox("L'entrée du préfixe ou du suffixe ne peut pas être vide lors de la personnalisation du nom")
                Exit Sub
            ElseIf ComboBox语言.SelectedIndex = 5 Then
                MsgBox("Beim Anpassen eines Namens kann der Präfix- oder Suffix-Eingang nicht leer sein")
                Exit Sub
            ElseIf ComboBox语言.SelectedIndex = 6 Then
                MsgBox("Prefisso o suffisso non può essere vuoto")
                Exit Sub
            ElseIf ComboBox语言.SelectedIndex = 7 Then
                MsgBox("La entrada de prefijo o sufijo no puede estar vacía")
                Exit Sub
            End If
        Else
            ' While wise shooting is active, the timed-shot window is not opened.
            If isWiseShoot = False Then
                TimingShot.Show()
                control_disaenable()

            End If
        End If
    End Sub

End Class
