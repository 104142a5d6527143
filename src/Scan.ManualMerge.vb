' Builds one image from two, three or four image files, stacking them top to bottom when direction
' is 1 or left to right when direction is 2. It puts space pixels between neighbours and centres
' each smaller image against the largest one on a white canvas. Each branch, chosen by numCheck,
' follows the same path: load the files, size and draw the canvas, optionally pass it through
' CheckDirection and ConfigWaterMark, build a name from Config.命名方式, save in the format picked in
' ComboBox文件类型, then add a thumbnail to ImageList1 and ListView1. Every branch reads GetSuffix
' before saving and calls UpdateSuffix after, and relies on ImageList1 and ListView1 growing
' together so item indexes match thumbnail indexes. The result is True once a branch has finished
' its save path, and False when a file is missing or numCheck is not 2, 3 or 4.
Imports System.IO
Imports System.Drawing.Imaging
Partial Public Class Scan
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Paths are used by position: listPaths(0) is drawn first (top or left), listPaths(1) next,
    ''' and so on, so listPaths must hold at least numCheck entries. space is added once between
    ''' each pair of neighbours, so n images take space*(n-1) extra pixels along the stacking axis.
    ''' </summary>
    Private Function 手动合并图片垂直(ByVal numCheck As Int32, ByVal listPaths As List(Of String), ByVal space As Int32, ByVal direction As Int32) As Boolean
        If numCheck = 2 Then
            ' And does not short-circuit in VB, so both File.Exists calls always run; if either
            ' file is missing the function returns False before anything is loaded, written or
            ' added to the list.
            If File.Exists(listPaths(0)) And File.Exists(listPaths(1)) Then
                Dim fs As FileStream
                Dim bitmap1, bitmapMerge, bitmap4, bitmapThumb As Bitmap

                ' Each file is opened read-only and decoded with useEmbeddedColorManagement set to
                ' False. The stream is closed before the next file is opened, so at most one file
                ' handle is held at a time.
                fs = New FileStream(listPaths(0), FileMode.Open, FileAccess.Read)
                bitmap1 = Image.FromStream(fs, False)
                fs.Flush()
                fs.Close()
                fs = New FileStream(listPaths(1), FileMode.Open, FileAccess.Read)
                bitmap4 = Image.FromStream(fs, False)
                fs.Flush()
                fs.Close()

                Dim g As Graphics
                Dim width, height As Int32
                Dim sufStr, filePath, fileName, dirName As String

                ' Vertical layout: the canvas is as wide as the wider image and as tall as both
                ' heights plus one gap. Example: 800x600 then 600x400 with space 10 gives width
                ' 800 and height 600+400+10 = 1010.
                width = bitmap1.Width
                If bitmap1.Width < bitmap4.Width Then
                    width = bitmap4.Width
                End If
                height = bitmap1.Height + bitmap4.Height + space
                ' The horizontal layout swaps the axes: both widths plus one gap across, and the
                ' taller height down. With the same two images this gives width 800+600+10 = 1410
                ' and height 600, overwriting the vertical sizes computed just above.
                If direction = 2 Then
                    width = bitmap1.Width + bitmap4.Width + space
                    height = bitmap1.Height
                    If bitmap1.Height < bitmap4.Height Then
                        height = bitmap4.Height
                    End If
                End If

                ' A new Bitmap starts fully transparent. Clear paints it white, so the gaps and
                ' the margins beside smaller images come out white in every output format,
                ' including those without alpha.
                bitmapMerge = New Drawing.Bitmap(width, height)
                g = Graphics.FromImage(bitmapMerge)
                g.Clear(Color.White)
                If direction = 1 Then
                    ' The wider image is drawn at x = 0 and the narrower one is shifted by half
                    ' the width difference. CInt rounds halves to the even neighbour: 800 against
                    ' 600 gives x = 100, while 300 against 201 gives 99/2 = 49.5, which becomes
                    ' 50. The second image always starts at bitmap1.Height + space, which is 610
                    ' in the 800x600 example.
                    If bitmap1.Width < bitmap4.Width Then
                        g.DrawImage(bitmap1, CInt((bitmap4.Width - bitmap1.Width) / 2), 0, bitmap1.Width, bitmap1.Height)
                        g.DrawImage(bitmap4, 0, bitmap1.Height + space, bitmap4.Width, bitmap4.Height)
                    Else
                        ' Equal widths land here because the test is a strict less-than, and the
                        ' centring offset for bitmap4 is then 0. Every offset stays at zero or
                        ' above because it is measured from the wider image.
                        g.DrawImage(bitmap1, 0, 0, bitmap1.Width, bitmap1.Height)
                        g.DrawImage(bitmap4, CInt((bitmap1.Width - bitmap4.Width) / 2), bitmap1.Height + space, bitmap4.Width, bitmap4.Height)
                    End If
                ElseIf direction = 2 Then
                    ' Horizontal mirror of the vertical case: the taller image sits at y = 0, the
                    ' shorter one is centred vertically, and bitmap4 always starts at
                    ' bitmap1.Width + space. With 800x600 then 600x400 and space 10, bitmap4 lands
                    ' at (810, 100).
                    If bitmap1.Height < bitmap4.Height Then
                        g.DrawImage(bitmap1, 0, CInt((bitmap4.Height - bitmap1.Height) / 2), bitmap1.Width, bitmap1.Height)
                        g.DrawImage(bitmap4, bitmap1.Width + space, 0, bitmap4.Width, bitmap4.Height)
                    Else
                        g.DrawImage(bitmap1, 0, 0, bitmap1.Width, bitmap1.Height)
                        g.DrawImage(bitmap4, bitmap1.Width + space, CInt((bitmap1.Height - bitmap4.Height) / 2), bitmap4.Width, bitmap4.Height)
                    End If
                End If
                ' All drawing is finished at this point. The Graphics object is released before
                ' bitmapMerge is handed to the later steps or saved.
                g.Dispose()

                ' Runs after drawing and before the watermark step. Its return value replaces
                ' bitmapMerge, so the watermark, the resolution, the saved file and the thumbnail
                ' all use the bitmap it returns rather than the one drawn above.
                If Config.isCheckDir = 1 Then
                    bitmapMerge = CheckDirection(bitmapMerge)
                End If

                ' The watermark step receives the output of the direction step, not the raw merge,
                ' and its result again replaces bitmapMerge.
                If myMainCam.isWaterMark = True Then
                    bitmapMerge = ConfigWaterMark(bitmapMerge) '水印
                End If

                ' GetSuffix is read here whatever naming mode is active, even though only modes 1,
                ' 3 and 6 use it. UpdateSuffix runs only at the very end, after the file and list
                ' entry exist, so an exception while saving skips it.
                sufStr = GetSuffix()
                filePath = ""
                fileName = ""

                ' Modes 1, 3 and 6 produce the same name: Config.命名规则 and sufStr joined by an
                ' underscore, or sufStr alone when the rule text is empty. A mode outside 1 to 6
                ' leaves fileName empty, so the saved name is just the extension.
                If Config.命名方式 = 1 Or Config.命名方式 = 3 Or Config.命名方式 = 6 Then
                    If Config.命名规则 <> "" Then
                        fileName = Config.命名规则 & "_" & sufStr
                    Else
                        fileName = sufStr
                    End If

                ElseIf Config.命名方式 = 2 Then
                    ' The pattern yields 16 digits: four for the year, two each for month, day,
                    ' hour, minute and second, and two for hundredths of a second. Two saves
                    ' within the same hundredth therefore get the same name.
                    fileName = Format(Now, "yyyyMMddHHmmssff")

                ElseIf Config.命名方式 = 4 Then
                    ' The dialog opens only when neither WiseShoot nor TimingShot is visible.
                    ' While either is visible, the name is whatever InputFileName.FileNameStr
                    ' already holds. An empty name in either case falls back to the 16-digit
                    ' timestamp.
                    If WiseShoot.Visible = False And TimingShot.Visible = False Then
                        InputFileName.ShowDialog()
                    End If
                    fileName = InputFileName.FileNameStr

                    If fileName = "" Then
                        fileName = Format(Now, "yyyyMMddHHmmssff")
                    End If
                ElseIf Config.命名方式 = 5 Then

                    ' Mode 5 creates a subfolder named 当前日期 under TextBox文件目录 when Dir reports it
                    ' missing. The subfolder and a backslash become part of fileName itself, so
                    ' the ListView label later shows the subfolder as well.
                    Dim filedir = TextBox文件目录.Text & "\" & 当前日期

                    If Dir(filedir, vbDirectory) = "" Then
                        MkDir(filedir)
                    End If
                    fileName = 当前日期 & "\" & Format(Now, "yyyyMMddHHmmssff")
                End If

                dirName = ""
                ' When the box is checked and its text is not empty, dirName gets a leading
                ' backslash so it slots straight between TextBox文件目录.Text and the
                ' backslash-plus-fileName part, and the folder is created if missing. Otherwise
                ' dirName stays empty and files go directly into TextBox文件目录.
                If CheckBox定义文件夹.Checked = True Then
                    Dim defineDirName As String = TextBox定义文件夹.Text
                    If defineDirName.Length > 0 Then
                        dirName = "\" & defineDirName
                        Dim strDir As String = TextBox文件目录.Text & dirName
                        If Dir(strDir, vbDirectory) = "" Then
                            MkDir(strDir)
                        End If
                    End If
                End If
                建日期文件夹(dirName)
                ' SetResolution only changes the DPI stored with the image, from Config.XDPI and
                ' Config.YDPI; the pixel dimensions computed above stay the same.
                If bitmapMerge IsNot Nothing Then
                    bitmapMerge.SetResolution(Config.XDPI, Config.YDPI)
                End If
                ' ComboBox文件类型 indexes map to formats as 0 BMP, 1 JPEG, 2 TIFF, 3 PDF, 4 PNG and 5
                ' GIF. Any other index writes no file, yet still adds a list entry and returns
                ' True.
                If ComboBox文件类型.SelectedIndex = 1 Then
                    fileName = (fileName & ".jpg")

                    filePath = TextBox文件目录.Text & dirName & "\" & fileName

                    ' The parameterless EncoderParameters constructor holds exactly one parameter,
                    ' slot 0, which carries the JPEG quality taken from Config.图像质量.
                    Dim paras As New EncoderParameters
                    paras.Param(0) = New EncoderParameter(System.Drawing.Imaging.Encoder.Quality, Config.图像质量)
                    Dim jpgEncoder As ImageCodecInfo = Nothing
                    Dim encoders() As ImageCodecInfo = ImageCodecInfo.GetImageEncoders()

                    ' The loop checks every installed encoder and keeps the last one whose MIME
                    ' type is image/jpeg.
                    For Each icf As ImageCodecInfo In encoders
                        If icf.MimeType = "image/jpeg" Then
                            jpgEncoder = icf
                        End If
                    Next

                    If filePath <> "" Or jpgEncoder IsNot Nothing Then
                        bitmapMerge.SetResolution(Config.XDPI, Config.YDPI)
                        bitmapMerge.Save(filePath, jpgEncoder, paras)
                    End If

                ElseIf ComboBox文件类型.SelectedIndex = 0 Then

                    fileName = (fileName & ".bmp")
                    filePath = TextBox文件目录.Text & dirName & "\" & fileName
                    bitmapMerge.SetResolution(Config.XDPI, Config.YDPI)
                    bitmapMerge.Save(filePath, ImageFormat.Bmp)

                ElseIf ComboBox文件类型.SelectedIndex = 2 Then

                    fileName = (fileName & ".tif")
                    filePath = TextBox文件目录.Text & dirName & "\" & fileName
                    bitmapMerge.SetResolution(Config.XDPI, Config.YDPI)
                    bitmapMerge.Save(filePath, ImageFormat.Tiff)

                ElseIf ComboBox文件类型.SelectedIndex = 3 Then

                    ' PDF output goes through 导出PDF函数 rather than Bitmap.Save. PdfEncrypt is then
                    ' given the same filePath, so both calls must keep using one path.
                    fileName = (fileName & ".pdf")
                    filePath = TextBox文件目录.Text & dirName & "\" & fileName
                    'PDF操作
                    导出PDF函数(filePath, bitmapMerge)
                    PdfEncrypt(filePath)

                ElseIf ComboBox文件类型.SelectedIndex = 4 Then

                    fileName = (fileName & ".png")
                    filePath = TextBox文件目录.Text & dirName & "\" & fileName
                    bitmapMerge.SetResolution(Config.XDPI, Config.YDPI)
                    bitmapMerge.Save(filePath, ImageFormat.Png)
                ElseIf ComboBox文件类型.SelectedIndex = 5 Then

                    fileName = (fileName & ".gif")
                    filePath = TextBox文件目录.Text & dirName & "\" & fileName
                    bitmapMerge.SetResolution(Config.XDPI, Config.YDPI)
                    bitmapMerge.Save(filePath, ImageFormat.Gif)
                End If

                'save thumbnail
                bitmapThumb = GenThumbnail(bitmapMerge)
                ' The new item's image index is the item count before the add. That index points
                ' at the thumbnail just added only while ImageList1 and ListView1 hold the same
                ' number of entries.
                ImageList1.Images.Add(bitmapThumb)
                ListView1.Items.Add(fileName, ListView1.Items.Count)
                ' The item text shows only fileName, while its Name keeps the full saved path
                ' built from the folder, dirName and fileName.
                ListView1.Items(ListView1.Items.Count - 1).Name = filePath
                ListView1.Items(ListView1.Items.Count - 1).EnsureVisible()
                'release resource
                bitmap1.Dispose()
                ' The sources and the merged bitmap are released only after GenThumbnail has read
                ' bitmapMerge; releasing them earlier would pass it a disposed image.
                bitmap4.Dispose()
                bitmapMerge.Dispose()
                UpdateSuffix()
                Return True

            Else
                Return False
            End If
            'If numCheck = 2 Then
        ElseIf numCheck = 3 Then
            ' Three-image branch: the same pipeline as the two-image branch, with listPaths(2)
            ' loaded into bitmap5 as the third, bottom or rightmost image.
            If File.Exists(listPaths(0)) And File.Exists(listPaths(1)) And File.Exists(listPaths(2)) Then
                Dim fs As FileStream
                Dim bitmap1, bitmapMerge, bitmap4, bitmap5, bitmapThumb As Bitmap

                fs = New FileStream(listPaths(0), FileMode.Open, FileAccess.Read)
                bitmap1 = Image.FromStream(fs, False)
                fs.Flush()
                fs.Close()
                fs = New FileStream(listPaths(1), FileMode.Open, FileAccess.Read)
                bitmap4 = Image.FromStream(fs, False)
                fs.Flush()
                fs.Close()
                fs = New FileStream(listPaths(2), FileMode.Open, FileAccess.Read)
                bitmap5 = Image.FromStream(fs, False)
                fs.Flush()
                fs.Close()

                Dim g As Graphics
                Dim width, height, whichOneBig As Int32
                Dim sufStr, filePath, fileName, dirName As String

                ' whichOneBig records which image sets the canvas size. It takes 0, 1 or 2 for the
                ' widest image when stacking vertically, and 3, 4 or 5 for the tallest when
                ' placing side by side. The comparisons are strict, so the earlier image wins a
                ' tie: widths 500, 700 and 700 give 1.
                width = bitmap1.Width
                whichOneBig = 0
                If bitmap1.Width < bitmap4.Width Then
                    width = bitmap4.Width
                    whichOneBig = 1
                End If
                ' Comparing with the running width, not with bitmap4, means bitmap5 takes the role
                ' only when it is wider than both earlier images. Widths 900, 700 and 800 leave
                ' whichOneBig at 0.
                If width < bitmap5.Width Then
                    whichOneBig = 2
                    width = bitmap5.Width
                End If

                ' Three images need two gaps. Heights 300, 200 and 100 with space 5 give a height
                ' of 610.
                height = bitmap1.Height + bitmap4.Height + bitmap5.Height + space * 2
                If direction = 2 Then
                    ' whichOneBig is reset to 3 before the height tests, so a value left from the
                    ' width tests never reaches the horizontal drawing code.
                    whichOneBig = 3
                    width = bitmap1.Width + bitmap4.Width + bitmap5.Width + space * 2
                    height = bitmap1.Height
                    If bitmap1.Height < bitmap4.Height Then
                        whichOneBig = 4
                        height = bitmap4.Height
                    End If
                    If height < bitmap5.Height Then
                        whichOneBig = 5
                        height = bitmap5.Height
                    End If
                End If

                bitmapMerge = New Drawing.Bitmap(width, height)
                g = Graphics.FromImage(bitmapMerge)
                g.Clear(Color.White)
                If direction = 1 Then
                    ' Each case draws its reference image at x = 0 and centres the other two
                    ' against that width. The y positions add up the heights above plus one space
                    ' per gap, so heights 300, 200 and 100 with space 5 put the images at 0, 305
                    ' and 510.
                    If whichOneBig = 0 Then
                        g.DrawImage(bitmap1, 0, 0, bitmap1.Width, bitmap1.Height)
                        g.DrawImage(bitmap4, CInt((bitmap1.Width - bitmap4.Width) / 2), bitmap1.Height + space, bitmap4.Width, bitmap4.Height)
                        g.DrawImage(bitmap5, CInt((bitmap1.Width - bitmap5.Width) / 2), bitmap1.Height + bitmap4.Height + space * 2, bitmap5.Width, bitmap5.Height)
                    ElseIf whichOneBig = 1 Then
                        g.DrawImage(bitmap1, CInt((bitmap4.Width - bitmap1.Width) / 2), 0, bitmap1.Width, bitmap1.Height)
                        g.DrawImage(bitmap4, 0, bitmap1.Height + space, bitmap4.Width, bitmap4.Height)
                        g.DrawImage(bitmap5, CInt((bitmap4.Width - bitmap5.Width) / 2), bitmap1.Height + bitmap4.Height + space * 2, bitmap5.Width, bitmap5.Height)
                    Else
                        ' The Else covers whichOneBig 2, where bitmap5 is the widest and is drawn
                        ' flush left.
                        g.DrawImage(bitmap1, CInt((bitmap5.Width - bitmap1.Width) / 2), 0, bitmap1.Width, bitmap1.Height)
                        g.DrawImage(bitmap4, CInt((bitmap5.Width - bitmap4.Width) / 2), bitmap1.Height + space, bitmap4.Width, bitmap4.Height)
                        g.DrawImage(bitmap5, 0, bitmap1.Height + bitmap4.Height + space * 2, bitmap5.Width, bitmap5.Height)
                    End If
                ElseIf direction = 2 Then
                    ' In horizontal mode the x positions are running sums of widths and gaps, and
                    ' only the y offsets depend on whichOneBig. Widths 400, 300 and 200 with space
                    ' 10 give x = 0, 410 and 720; the Else handles 5, where bitmap5 is tallest.
                    If whichOneBig = 4 Then
                        g.DrawImage(bitmap1, 0, CInt((bitmap4.Height - bitmap1.Height) / 2), bitmap1.Width, bitmap1.Height)
                        g.DrawImage(bitmap4, bitmap1.Width + space, 0, bitmap4.Width, bitmap4.Height)
                        g.DrawImage(bitmap5, bitmap1.Width + bitmap4.Width + space * 2, CInt((bitmap4.Height - bitmap5.Height) / 2), bitmap5.Width, bitmap5.Height)
                    ElseIf whichOneBig = 3 Then
                        g.DrawImage(bitmap1, 0, 0, bitmap1.Width, bitmap1.Height)
                        g.DrawImage(bitmap4, bitmap1.Width + space, CInt((bitmap1.Height - bitmap4.Height) / 2), bitmap4.Width, bitmap4.Height)
                        g.DrawImage(bitmap5, bitmap1.Width + bitmap4.Width + space * 2, CInt((bitmap1.Height - bitmap5.Height) / 2), bitmap5.Width, bitmap5.Height)
                    Else
                        g.DrawImage(bitmap1, 0, CInt((bitmap5.Height - bitmap1.Height) / 2), bitmap1.Width, bitmap1.Height)
                        g.DrawImage(bitmap4, bitmap1.Width + space, CInt((bitmap5.Height - bitmap4.Height) / 2), bitmap4.Width, bitmap4.Height)
                        g.DrawImage(bitmap5, bitmap1.Width + bitmap4.Width + space * 2, 0, bitmap5.Width, bitmap5.Height)
                    End If
                End If
                g.Dispose()

                ' As in the two-image branch, the direction step and then the watermark step each
                ' replace bitmapMerge before naming starts.
                If Config.isCheckDir = 1 Then
                    bitmapMerge = CheckDirection(bitmapMerge)
                End If

                If myMainCam.isWaterMark = True Then
                    bitmapMerge = ConfigWaterMark(bitmapMerge) '水印
                End If

                sufStr = GetSuffix()
                filePath = ""
                fileName = ""

                ' These naming and folder rules are copied in all three branches. Changing one
                ' copy alone gives different file names depending on how many images were merged.
                If Config.命名方式 = 1 Or Config.命名方式 = 3 Or Config.命名方式 = 6 Then
                    If Config.命名规则 <> "" Then
                        fileName = Config.命名规则 & "_" & sufStr
                    Else
                        fileName = sufStr
                    End If

                ElseIf Config.命名方式 = 2 Then
                    fileName = Format(Now, "yyyyMMddHHmmssff")

                ElseIf Config.命名方式 = 4 Then
                    If WiseShoot.Visible = False And TimingShot.Visible = False Then
                        InputFileName.ShowDialog()
                    End If
                    fileName = InputFileName.FileNameStr

                    If fileName = "" Then
                        fileName = Format(Now, "yyyyMMddHHmmssff")
                    End If
                ElseIf Config.命名方式 = 5 Then

                    Dim filedir = TextBox文件目录.Text & "\" & 当前日期

                    If Dir(filedir, vbDirectory) = "" Then
                        MkDir(filedir)
                    End If
                    fileName = 当前日期 & "\" & Format(Now, "yyyyMMddHHmmssff")
                End If

                dirName = ""
                If CheckBox定义文件夹.Checked = True Then
                    Dim defineDirName As String = TextBox定义文件夹.Text
                    If defineDirName.Length > 0 Then
                        dirName = "\" & defineDirName
                        Dim strDir As String = TextBox文件目录.Text & dirName
                        If Dir(strDir, vbDirectory) = "" Then
                            MkDir(strDir)
                        End If
                    End If
                End If
                建日期文件夹(dirName)
                If bitmapMerge IsNot Nothing Then
                    bitmapMerge.SetResolution(Config.XDPI, Config.YDPI)
                End If
                ' Format selection and encoding are identical to the two-image branch; only the
                ' merged bitmap differs.
                If ComboBox文件类型.SelectedIndex = 1 Then
                    fileName = (fileName & ".jpg")

                    filePath = TextBox文件目录.Text & dirName & "\" & fileName

                    Dim paras As New EncoderParameters
                    paras.Param(0) = New EncoderParameter(System.Drawing.Imaging.Encoder.Quality, Config.图像质量)
                    Dim jpgEncoder As ImageCodecInfo = Nothing
                    Dim encoders() As ImageCodecInfo = ImageCodecInfo.GetImageEncoders()

                    For Each icf As ImageCodecInfo In encoders
                        If icf.MimeType = "image/jpeg" Then
                            jpgEncoder = icf
                        End If
                    Next

                    ' The same JPEG encoder found by the loop above is used, together with the
                    ' quality parameter in slot 0.
                    If filePath <> "" Or jpgEncoder IsNot Nothing Then
                        bitmapMerge.SetResolution(Config.XDPI, Config.YDPI)
                        bitmapMerge.Save(filePath, jpgEncoder, paras)
                    End If

                ElseIf ComboBox文件类型.SelectedIndex = 0 Then

                    fileName = (fileName & ".bmp")
                    filePath = TextBox文件目录.Text & dirName & "\" & fileName
                    bitmapMerge.SetResolution(Config.XDPI, Config.YDPI)
                    bitmapMerge.Save(filePath, ImageFormat.Bmp)

                ElseIf ComboBox文件类型.SelectedIndex = 2 Then

                    fileName = (fileName & ".tif")
                    filePath = TextBox文件目录.Text & dirName & "\" & fileName
                    bitmapMerge.SetResolution(Config.XDPI, Config.YDPI)
                    bitmapMerge.Save(filePath, ImageFormat.Tiff)

                ElseIf ComboBox文件类型.SelectedIndex = 3 Then

                    fileName = (fileName & ".pdf")
                    filePath = TextBox文件目录.Text & dirName & "\" & fileName
                    'PDF操作
                    导出PDF函数(filePath, bitmapMerge)
                    PdfEncrypt(filePath)

                ElseIf ComboBox文件类型.SelectedIndex = 4 Then

                    fileName = (fileName & ".png")
                    filePath = TextBox文件目录.Text & dirName & "\" & fileName
                    bitmapMerge.SetResolution(Config.XDPI, Config.YDPI)
                    bitmapMerge.Save(filePath, ImageFormat.Png)
                ElseIf ComboBox文件类型.SelectedIndex = 5 Then

                    fileName = (fileName & ".gif")
                    filePath = TextBox文件目录.Text & dirName & "\" & fileName
                    bitmapMerge.SetResolution(Config.XDPI, Config.YDPI)
                    bitmapMerge.Save(filePath, ImageFormat.Gif)
                End If

                'save thumbnail
                bitmapThumb = GenThumbnail(bitmapMerge)
                ' Thumbnail and list entry follow the same index pairing as the two-image branch.
                ImageList1.Images.Add(bitmapThumb)
                ListView1.Items.Add(fileName, ListView1.Items.Count)
                ListView1.Items(ListView1.Items.Count - 1).Name = filePath
                ListView1.Items(ListView1.Items.Count - 1).EnsureVisible()
                'release resource
                bitmap1.Dispose()
                bitmap4.Dispose()
                ' bitmap5 is an extra source that has to be released here, after the thumbnail has
                ' been made.
                bitmap5.Dispose()
                bitmapMerge.Dispose()
                UpdateSuffix()
                Return True

            Else
                ' A missing file returns False with nothing drawn, saved or listed.
                Return False
            End If
            'If numCheck = 3 Then
        ElseIf numCheck = 4 Then
            ' Four-image branch: listPaths(3) is loaded into bitmap6 as the last image, and all
            ' four files must exist before any loading starts.
            If File.Exists(listPaths(0)) And File.Exists(listPaths(1)) And File.Exists(listPaths(2)) And File.Exists(listPaths(3)) Then
                Dim fs As FileStream
                Dim bitmap1, bitmapMerge, bitmap4, bitmap5, bitmap6, bitmapThumb As Bitmap

                fs = New FileStream(listPaths(0), FileMode.Open, FileAccess.Read)
                bitmap1 = Image.FromStream(fs, False)
                fs.Flush()
                fs.Close()
                fs = New FileStream(listPaths(1), FileMode.Open, FileAccess.Read)
                bitmap4 = Image.FromStream(fs, False)
                fs.Flush()
                fs.Close()
                fs = New FileStream(listPaths(2), FileMode.Open, FileAccess.Read)
                bitmap5 = Image.FromStream(fs, False)
                fs.Flush()
                fs.Close()
                fs = New FileStream(listPaths(3), FileMode.Open, FileAccess.Read)
                bitmap6 = Image.FromStream(fs, False)
                fs.Flush()
                fs.Close()

                Dim g As Graphics
                Dim width, height, whichOneBig As Int32
                Dim sufStr, filePath, fileName, dirName As String

                ' whichOneBig takes 0 to 3 for the widest of four images in vertical mode and 4 to
                ' 7 for the tallest in horizontal mode. Each later test compares against the
                ' running maximum, so the first image with the largest size keeps the role.
                whichOneBig = 0
                width = bitmap1.Width
                If bitmap1.Width < bitmap4.Width Then
                    width = bitmap4.Width
                    whichOneBig = 1
                End If
                If width < bitmap5.Width Then
                    width = bitmap5.Width
                    whichOneBig = 2
                End If
                If width < bitmap6.Width Then
                    width = bitmap6.Width
                    whichOneBig = 3
                End If

                ' Four images mean three gaps. Four 100-pixel-high images with space 10 give 430.
                height = bitmap1.Height + bitmap4.Height + bitmap5.Height + bitmap6.Height + space * 3

                If direction = 2 Then
                    ' As in the three-image branch, whichOneBig is reset, this time to 4, before
                    ' the height tests, so the horizontal drawing code only ever sees 4 to 7.
                    whichOneBig = 4
                    width = bitmap1.Width + bitmap4.Width + bitmap5.Width + bitmap6.Width + space * 3
                    height = bitmap1.Height
                    If bitmap1.Height < bitmap4.Height Then
                        whichOneBig = 5
                        height = bitmap4.Height
                    End If
                    If height < bitmap5.Height Then
                        whichOneBig = 6
                        height = bitmap5.Height
                    End If
                    If height < bitmap6.Height Then
                        whichOneBig = 7
                        height = bitmap6.Height
                    End If
                End If

                bitmapMerge = New Drawing.Bitmap(width, height)
                g = Graphics.FromImage(bitmapMerge)
                g.Clear(Color.White)
                If direction = 1 Then
                    ' bitmap6 starts below the three images above it plus three gaps. With four
                    ' 100-pixel images and space 10 the tops are 0, 110, 220 and 330, ending
                    ' exactly at the 430 canvas height.
                    If whichOneBig = 0 Then
                        g.DrawImage(bitmap1, 0, 0, bitmap1.Width, bitmap1.Height)
                        g.DrawImage(bitmap4, CInt((bitmap1.Width - bitmap4.Width) / 2), bitmap1.Height + space, bitmap4.Width, bitmap4.Height)
                        g.DrawImage(bitmap5, CInt((bitmap1.Width - bitmap5.Width) / 2), bitmap1.Height + bitmap4.Height + space * 2, bitmap5.Width, bitmap5.Height)
                        g.DrawImage(bitmap6, CInt((bitmap1.Width - bitmap6.Width) / 2), (bitmap1.Height + bitmap4.Height + bitmap5.Height) + space * 3, bitmap6.Width, bitmap6.Height)
                    ElseIf whichOneBig = 1 Then
                        g.DrawImage(bitmap1, CInt((bitmap4.Width - bitmap1.Width) / 2), 0, bitmap1.Width, bitmap1.Height)
                        g.DrawImage(bitmap4, 0, bitmap1.Height + space, bitmap4.Width, bitmap4.Height)
                        g.DrawImage(bitmap5, CInt((bitmap4.Width - bitmap5.Width) / 2), bitmap1.Height + bitmap4.Height + space * 2, bitmap5.Width, bitmap5.Height)
                        g.DrawImage(bitmap6, CInt((bitmap4.Width - bitmap6.Width) / 2), (bitmap1.Height + bitmap4.Height + bitmap5.Height) + space * 3, bitmap6.Width, bitmap6.Height)
                    ElseIf whichOneBig = 2 Then
                        g.DrawImage(bitmap1, CInt((bitmap5.Width - bitmap1.Width) / 2), 0, bitmap1.Width, bitmap1.Height)
                        g.DrawImage(bitmap4, CInt((bitmap5.Width - bitmap4.Width) / 2), bitmap1.Height + space, bitmap4.Width, bitmap4.Height)
                        g.DrawImage(bitmap5, 0, bitmap1.Height + bitmap4.Height + space * 2, bitmap5.Width, bitmap5.Height)
                        g.DrawImage(bitmap6, CInt((bitmap5.Width - bitmap6.Width) / 2), (bitmap1.Height + bitmap4.Height + bitmap5.Height) + space * 3, bitmap6.Width, bitmap6.Height)
                    Else
                        g.DrawImage(bitmap1, CInt((bitmap6.Width - bitmap1.Width) / 2), 0, bitmap1.Width, bitmap1.Height)
                        g.DrawImage(bitmap4, CInt((bitmap6.Width - bitmap4.Width) / 2), bitmap1.Height + space, bitmap4.Width, bitmap4.Height)
                        g.DrawImage(bitmap5, CInt((bitmap6.Width - bitmap5.Width) / 2), bitmap1.Height + bitmap4.Height + space * 2, bitmap5.Width, bitmap5.Height)
                        g.DrawImage(bitmap6, 0, (bitmap1.Height + bitmap4.Height + bitmap5.Height) + space * 3, bitmap6.Width, bitmap6.Height)
                    End If
                ElseIf direction = 2 Then
                    ' Four 200-pixel-wide images with space 10 get x = 0, 210, 420 and 630 for a
                    ' total width of 830. Only the y offset changes between cases, measured from
                    ' whichever image whichOneBig names.
                    If whichOneBig = 5 Then
                        g.DrawImage(bitmap1, 0, CInt((bitmap4.Height - bitmap1.Height) / 2), bitmap1.Width, bitmap1.Height)
                        g.DrawImage(bitmap4, bitmap1.Width + space, 0, bitmap4.Width, bitmap4.Height)
                        g.DrawImage(bitmap5, bitmap1.Width + bitmap4.Width + space * 2, CInt((bitmap4.Height - bitmap5.Height) / 2), bitmap5.Width, bitmap5.Height)
                        g.DrawImage(bitmap6, bitmap1.Width + bitmap4.Width + bitmap5.Width + space * 3, CInt((bitmap4.Height - bitmap6.Height) / 2), bitmap6.Width, bitmap6.Height)
                    ElseIf whichOneBig = 4 Then
                        g.DrawImage(bitmap1, 0, 0, bitmap1.Width, bitmap1.Height)
                        g.DrawImage(bitmap4, bitmap1.Width + space, CInt((bitmap1.Height - bitmap4.Height) / 2), bitmap4.Width, bitmap4.Height)
                        g.DrawImage(bitmap5, bitmap1.Width + bitmap4.Width + space * 2, CInt((bitmap1.Height - bitmap5.Height) / 2), bitmap5.Width, bitmap5.Height)
                        g.DrawImage(bitmap6, bitmap1.Width + bitmap4.Width + bitmap5.Width + space * 3, CInt((bitmap1.Height - bitmap6.Height) / 2), bitmap6.Width, bitmap6.Height)
                    ElseIf whichOneBig = 6 Then
                        g.DrawImage(bitmap1, 0, CInt((bitmap5.Height - bitmap1.Height) / 2), bitmap1.Width, bitmap1.Height)
                        g.DrawImage(bitmap4, bitmap1.Width + space, CInt((bitmap5.Height - bitmap4.Height) / 2), bitmap4.Width, bitmap4.Height)
                        g.DrawImage(bitmap5, bitmap1.Width + bitmap4.Width + space * 2, 0, bitmap5.Width, bitmap5.Height)
                        g.DrawImage(bitmap6, bitmap1.Width + bitmap4.Width + bitmap5.Width + space * 3, CInt((bitmap5.Height - bitmap6.Height) / 2), bitmap6.Width, bitmap6.Height)
                    Else
                        g.DrawImage(bitmap1, 0, CInt((bitmap6.Height - bitmap1.Height) / 2), bitmap1.Width, bitmap1.Height)
                        g.DrawImage(bitmap4, bitmap1.Width + space, CInt((bitmap6.Height - bitmap4.Height) / 2), bitmap4.Width, bitmap4.Height)
                        g.DrawImage(bitmap5, bitmap1.Width + bitmap4.Width + space * 2, CInt((bitmap6.Height - bitmap5.Height) / 2), bitmap5.Width, bitmap5.Height)
                        g.DrawImage(bitmap6, bitmap1.Width + bitmap4.Width + bitmap5.Width + space * 3, 0, bitmap6.Width, bitmap6.Height)
                    End If
                End If
                ' Drawing ends here; the Graphics is released before the bitmap is replaced by the
                ' following steps.
                g.Dispose()

                ' The same two optional replacement steps as in the other branches, in the same
                ' order.
                If Config.isCheckDir = 1 Then
                    bitmapMerge = CheckDirection(bitmapMerge)
                End If

                If myMainCam.isWaterMark = True Then
                    bitmapMerge = ConfigWaterMark(bitmapMerge) '水印
                End If

                sufStr = GetSuffix()
                filePath = ""
                fileName = ""

                ' The naming block again matches the two-image branch word for word.
                ' InputFileName.ShowDialog under mode 4 blocks until the dialog closes, so nothing
                ' is saved until a name is given or left empty.
                If Config.命名方式 = 1 Or Config.命名方式 = 3 Or Config.命名方式 = 6 Then
                    If Config.命名规则 <> "" Then
                        fileName = Config.命名规则 & "_" & sufStr
                    Else
                        fileName = sufStr
                    End If

                ElseIf Config.命名方式 = 2 Then
                    fileName = Format(Now, "yyyyMMddHHmmssff")

                ElseIf Config.命名方式 = 4 Then
                    If WiseShoot.Visible = False And TimingShot.Visible = False Then
                        InputFileName.ShowDialog()
                    End If
                    fileName = InputFileName.FileNameStr

                    If fileName = "" Then
                        fileName = Format(Now, "yyyyMMddHHmmssff")
                    End If
                ElseIf Config.命名方式 = 5 Then

                    Dim filedir = TextBox文件目录.Text & "\" & 当前日期

                    If Dir(filedir, vbDirectory) = "" Then
                        MkDir(filedir)
                    End If
                    fileName = 当前日期 & "\" & Format(Now, "yyyyMMddHHmmssff")
                End If

                dirName = ""
                If CheckBox定义文件夹.Checked = True Then
                    Dim defineDirName As String = TextBox定义文件夹.Text
                    If defineDirName.Length > 0 Then
                        dirName = "\" & defineDirName
                        Dim strDir As String = TextBox文件目录.Text & dirName
                        If Dir(strDir, vbDirectory) = "" Then
                            MkDir(strDir)
                        End If
                    End If
                End If
                建日期文件夹(dirName)
                If bitmapMerge IsNot Nothing Then
                    bitmapMerge.SetResolution(Config.XDPI, Config.YDPI)
                End If
                ' The extension added here and the format written always come from the same index
                ' test, so the file name and its content format match for the five Bitmap.Save
                ' cases.
                If ComboBox文件类型.SelectedIndex = 1 Then
                    fileName = (fileName & ".jpg")

                    filePath = TextBox文件目录.Text & dirName & "\" & fileName

                    Dim paras As New EncoderParameters
                    paras.Param(0) = New EncoderParameter(System.Drawing.Imaging.Encoder.Quality, Config.图像质量)
                    Dim jpgEncoder As ImageCodecInfo = Nothing
                    Dim encoders() As ImageCodecInfo = ImageCodecInfo.GetImageEncoders()

                    For Each icf As ImageCodecInfo In encoders
                        If icf.MimeType = "image/jpeg" Then
                            jpgEncoder = icf
                        End If
                    Next

                    If filePath <> "" Or jpgEncoder IsNot Nothing Then
                        bitmapMerge.SetResolution(Config.XDPI, Config.YDPI)
                        bitmapMerge.Save(filePath, jpgEncoder, paras)
                    End If

                ElseIf ComboBox文件类型.SelectedIndex = 0 Then

                    fileName = (fileName & ".bmp")
                    filePath = TextBox文件目录.Text & dirName & "\" & fileName
                    bitmapMerge.SetResolution(Config.XDPI, Config.YDPI)
                    bitmapMerge.Save(filePath, ImageFormat.Bmp)

                ElseIf ComboBox文件类型.SelectedIndex = 2 Then

                    fileName = (fileName & ".tif")
                    filePath = TextBox文件目录.Text & dirName & "\" & fileName
                    bitmapMerge.SetResolution(Config.XDPI, Config.YDPI)
                    bitmapMerge.Save(filePath, ImageFormat.Tiff)

                ElseIf ComboBox文件类型.SelectedIndex = 3 Then

                    fileName = (fileName & ".pdf")
                    filePath = TextBox文件目录.Text & dirName & "\" & fileName
                    'PDF操作
                    导出PDF函数(filePath, bitmapMerge)
                    ' PdfEncrypt runs on the path only after 导出PDF函数 has been called with it.
                    PdfEncrypt(filePath)

                ElseIf ComboBox文件类型.SelectedIndex = 4 Then

                    fileName = (fileName & ".png")
                    filePath = TextBox文件目录.Text & dirName & "\" & fileName
                    bitmapMerge.SetResolution(Config.XDPI, Config.YDPI)
                    bitmapMerge.Save(filePath, ImageFormat.Png)
                ElseIf ComboBox文件类型.SelectedIndex = 5 Then

                    fileName = (fileName & ".gif")
                    filePath = TextBox文件目录.Text & dirName & "\" & fileName
                    bitmapMerge.SetResolution(Config.XDPI, Config.YDPI)
                    bitmapMerge.Save(filePath, ImageFormat.Gif)
                End If

                'save thumbnail
                bitmapThumb = GenThumbnail(bitmapMerge)
                ' A thumbnail is added for every index, including a PDF, because it is generated
                ' from bitmapMerge rather than from the saved file.
                ImageList1.Images.Add(bitmapThumb)
                ListView1.Items.Add(fileName, ListView1.Items.Count)
                ListView1.Items(ListView1.Items.Count - 1).Name = filePath
                ListView1.Items(ListView1.Items.Count - 1).EnsureVisible()
                'release resource
                bitmap1.Dispose()
                ' bitmap6 is released along with the other sources only after the thumbnail
                ' exists.
                bitmap4.Dispose()
                bitmap5.Dispose()
                bitmap6.Dispose()
                bitmapMerge.Dispose()
                ' The suffix advances only after a branch has completed without an exception.
                UpdateSuffix()
                Return True

            Else
                ' A missing file among the four returns False before anything is loaded.
                Return False
            End If
            'If numCheck = 4 Then
        End If

        ' Reached only when numCheck is not 2, 3 or 4, since each of those branches returns on
        ' both its paths.
        Return False


    End Function

End Class
