' Handles the capture list's context-menu actions (delete, properties, rename) and merges two or
' four captured bitmaps held in oneBmp to fourBmp into one image, which is then named, saved and
' listed. Each ListView1 item keeps the file's full path in its Name, and its ImageIndex equals
' its own position, so it points at the thumbnail at the same index in ImageList1; delete,
' properties and rename all depend on this pairing. The merge method builds the canvas, applies
' the direction check and watermark, picks a file name, passes the image to multiPDFpPro, saves in
' the chosen format, adds the thumbnail and list entry, and disposes every bitmap. BarString and
' BarCount persist between merges to number repeated codes.
Imports System.Drawing.Imaging

Partial Public Class RalretraScan
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Deletes the file behind each selected item. An item and its thumbnail are removed together,
    ''' then the later items are renumbered so the list and image list stay paired.
    ''' </summary>
    Private Sub 删除ToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 删除ToolStripMenuItem.Click
        If ListView1.SelectedItems.Count < 1 Then Return
        Dim fileArray As New List(Of String)
        For Each lst As ListViewItem In ListView1.SelectedItems
            Dim tString As String = lst.Name
            ' Read before removal, because the thumbnail to drop sits at the item's own position.
            Dim tIndex As Integer = lst.Index
            fileArray.Add(tString)
            Try
                ' The item is removed from the list only once its file is deleted or gone.
                System.IO.File.Delete(tString)
            Catch ex As Exception
                ' If the delete fails but the file still exists, the error is shown and the item
                ' and its thumbnail stay.
                If System.IO.File.Exists(tString) Then MessageBox.Show(ex.Message) : Continue For
            End Try
            ImageList1.Images.RemoveAt(tIndex)
            ListView1.Items.Remove(lst)
            ' Removing an image shifts every later image down by one. With five items and index 2
            ' removed, the items now at 2 and 3 are set to images 2 and 3.
            For i As Integer = tIndex To ListView1.Items.Count - 1
                ListView1.Items(i).ImageIndex = i
            Next
        Next
    End Sub

    ''' <summary>
    ''' Only the last selected item's path is kept. With nothing selected, an empty path is passed.
    ''' </summary>
    Private Sub 属性ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 属性ToolStripMenuItem.Click
        Dim strPath As String = ""
        For Each lst As ListViewItem In ListView1.SelectedItems
            strPath = lst.Name
        Next
        FilePropertie.ShowPropertie(Me.Handle, strPath)
    End Sub

    Sub 数据复制(ByVal sender As System.Object, ByVal e As System.EventArgs)

        ' Sleeps five seconds per pass and never exits; neither argument is read.
        While True
            System.Threading.Thread.Sleep(5000)
        End While

    End Sub

    ''' <summary>
    ''' Merges the captured bitmaps, then names, saves and lists the result. mergeDire and
    ''' mergeCount choose the layout; a count other than 2 or 4 leaves bmp as Nothing.
    ''' </summary>
    Sub 图像合并函数()
        Dim bmp As Bitmap = Nothing
        Dim tmpName As String
        Dim suffix As String
        Dim img_path As String
        ' A nonzero mergeDire places the images side by side: the width is the sum of widths, the
        ' height is the tallest, and each image is centred vertically. With heights 400 and 300,
        ' the canvas is 400 high and the second image is drawn at y = 50.
        If mergeDire <> 0 Then
            Dim maxHeight As Integer = 0
            If mergeCount = 2 Then
                If oneBmp.Height > maxHeight Then maxHeight = oneBmp.Height
                If twoBmp.Height > maxHeight Then maxHeight = twoBmp.Height
                bmp = New Bitmap(oneBmp.Width + twoBmp.Width, maxHeight)
                Dim g As Graphics = Graphics.FromImage(bmp)
                g.Clear(Color.White)
                g.DrawImage(oneBmp, 0, (maxHeight - oneBmp.Height) \ 2)
                g.DrawImage(twoBmp, oneBmp.Width, (maxHeight - twoBmp.Height) \ 2)
                g.Dispose()
            ElseIf mergeCount = 4 Then
                If oneBmp.Height > maxHeight Then maxHeight = oneBmp.Height
                If twoBmp.Height > maxHeight Then maxHeight = twoBmp.Height
                If threeBmp.Height > maxHeight Then maxHeight = threeBmp.Height
                If fourBmp.Height > maxHeight Then maxHeight = fourBmp.Height
                bmp = New Bitmap(oneBmp.Width + twoBmp.Width + threeBmp.Width + fourBmp.Width, maxHeight)
                Dim g As Graphics = Graphics.FromImage(bmp)
                g.Clear(Color.White)
                g.DrawImage(oneBmp, 0, (maxHeight - oneBmp.Height) \ 2)
                g.DrawImage(twoBmp, oneBmp.Width, (maxHeight - twoBmp.Height) \ 2)
                g.DrawImage(threeBmp, oneBmp.Width + twoBmp.Width, (maxHeight - threeBmp.Height) \ 2)
                g.DrawImage(fourBmp, oneBmp.Width + twoBmp.Width + threeBmp.Width, (maxHeight - fourBmp.Height) \ 2)
                g.Dispose()
            End If
        Else
            ' A zero mergeDire stacks the images top to bottom: the width is the widest, the
            ' height is the sum of heights, and each image is centred horizontally.
            Dim maxWidth As Integer = 0
            If mergeCount = 2 Then
                If oneBmp.Width > maxWidth Then maxWidth = oneBmp.Width
                If twoBmp.Width > maxWidth Then maxWidth = twoBmp.Width
                If CheckBox身份证.Checked Then
                    ' Both canvas sides come from the first image's width, 2.4 and 3.4 times it,
                    ' each brought to a multiple of 4. Integer assignment rounds to nearest here
                    ' and does not truncate. A width of 1000 gives 2400 × 3400; 1001 gives 2402,
                    ' then 600.5 rounds to 600, so 2400.
                    Dim width As Integer = oneBmp.Width * 240 / 100
                    width = width / 4
                    width = width * 4

                    Dim height As Integer = oneBmp.Width * 340 / 100
                    height = height / 4
                    height = height * 4
                    ' The gap comes from the front capture's height, scaled by the box value in
                    ' tenths. A height of 600 with "1" gives 60 px. An empty or non-numeric box
                    ' counts as 0.
                    Dim space As Integer = oneBmp.Height * CInt(Val(TextBox身份证间距.Text)) / 10
                    bmp = New Bitmap(width, height)
                    Dim g As Graphics = Graphics.FromImage(bmp)
                    g.Clear(Color.White)
                    ' The first image ends space pixels above the canvas centre and the second
                    ' starts space pixels below it. With height 3400, first height 600 and space
                    ' 60, they are drawn at y = 1040 and y = 1760.
                    g.DrawImage(oneBmp, (width - oneBmp.Width) \ 2, height \ 2 - oneBmp.Height - space)
                    g.DrawImage(twoBmp, (width - twoBmp.Width) \ 2, height \ 2 + space)
                    g.Dispose()
                Else
                    bmp = New Bitmap(maxWidth, oneBmp.Height + twoBmp.Height)
                    Dim g As Graphics = Graphics.FromImage(bmp)
                    g.Clear(Color.White)
                    g.DrawImage(oneBmp, (maxWidth - oneBmp.Width) \ 2, 0)
                    g.DrawImage(twoBmp, (maxWidth - twoBmp.Width) \ 2, oneBmp.Height)
                    g.Dispose()
                End If
            ElseIf mergeCount = 4 Then
                If oneBmp.Width > maxWidth Then maxWidth = oneBmp.Width
                If twoBmp.Width > maxWidth Then maxWidth = twoBmp.Width
                If threeBmp.Width > maxWidth Then maxWidth = threeBmp.Width
                If fourBmp.Width > maxWidth Then maxWidth = fourBmp.Width
                bmp = New Bitmap(maxWidth, oneBmp.Height + twoBmp.Height + threeBmp.Height + fourBmp.Height)
                Dim g As Graphics = Graphics.FromImage(bmp)
                g.Clear(Color.White)
                g.DrawImage(oneBmp, (maxWidth - oneBmp.Width) \ 2, 0)
                g.DrawImage(twoBmp, (maxWidth - twoBmp.Width) \ 2, oneBmp.Height)
                g.DrawImage(threeBmp, (maxWidth - threeBmp.Width) \ 2, oneBmp.Height + twoBmp.Height)
                g.DrawImage(fourBmp, (maxWidth - fourBmp.Width) \ 2, oneBmp.Height + twoBmp.Height + threeBmp.Height)
                g.Dispose()

            End If
        End If
        ' Done before naming, so the QR naming mode and the saved file both see the checked and
        ' possibly watermarked image; ConfigWaterMark can replace bmp.
        If Config.isCheckDir = 1 Then CheckDirection(bmp)
        If myMainCam.isWaterMark Then bmp = ConfigWaterMark(bmp)

        suffix = GetSuffix()
        img_path = ""
        tmpName = ""
        ' Naming mode 1 uses the rule text plus "_" and the suffix, or just the suffix when the
        ' rule is empty. Modes 2 and later fall back to a timestamp down to hundredths of a
        ' second.
        If Config.命名方式 = 1 Then
            If Config.命名规则 <> "" Then
                tmpName = Config.命名规则 + "_" + suffix
            Else
                tmpName = suffix
            End If
        ElseIf Config.命名方式 = 2 Then
            tmpName = Format(Now, "yyyyMMddHHmmssff")
        ElseIf Config.命名方式 = 3 Then
            ' A repeat of the previous code gets a counter, so "A" three times in a row gives "A",
            ' "A_1", "A_2". A new code resets the counter to 0.
            tmpName = BarCodeStr
            If tmpName = "" Then
                tmpName = Format(Now, "yyyyMMddHHmmssff")
            Else
                If tmpName = BarString Then
                    BarCount += 1
                    suffix = BarCount
                    tmpName = tmpName + "_" + suffix
                Else
                    BarString = tmpName
                    BarCount = 0
                End If
            End If
            ' When FindChar accepts the name, the name is dropped for a timestamp.
            If FindChar(tmpName) Then
                tmpName = Format(Now, "yyyyMMddHHmmssff")
            End If
        ElseIf Config.命名方式 = 4 Then
            ' While WiseShoot or TimingShot is visible, no dialog opens and the last entered
            ' FileNameStr is reused, with the time added so each shot keeps its file.
            If Not WiseShoot.Visible And Not TimingShot.Visible Then
                InputFileName.ShowDialog()
            End If
            tmpName = InputFileName.FileNameStr
            If tmpName = "" Then
                tmpName = Format(Now, "yyyyMMddHHmmssff")
            ElseIf WiseShoot.Visible Or TimingShot.Visible Then
                tmpName = tmpName & "_" & Format(Now, "yyyyMMddHHmmssff")
            End If
        ElseIf Config.命名方式 = 5 Then
            ' Mode 5 saves into a subfolder named 当前日期 under the output folder, created on first
            ' use; the subfolder becomes part of tmpName.
            Dim preDir As String = TextBox文件目录.Text + "\" + 当前日期
            If Dir(preDir, FileAttribute.Directory) = "" Then MkDir(preDir)
            tmpName = 当前日期 + "\" + Format(Now, "yyyyMMddHHmmssff")
        ElseIf Config.命名方式 = 6 Then
            '二维码分类
            tmpName = GetQRString(bmp)
            If tmpName = "" Then
                tmpName = Format(Now, "yyyyMMddHHmmssff")
            Else
                If tmpName = BarString Then
                    BarCount += 1
                    suffix = BarCount
                    tmpName = tmpName + "_" + suffix
                Else
                    BarString = tmpName
                    BarCount = 0
                End If
            End If
            If FindChar(tmpName) Then
                tmpName = Format(Now, "yyyyMMddHHmmssff")
            End If
        End If
        Dim folder_path As String = ""
        ' An empty folder text leaves folder_path empty, so files go straight into TextBox文件目录. In
        ' mode 5 the date subfolder is also created under the custom folder, because tmpName
        ' already contains it.
        If CheckBox定义文件夹.Checked Then
            Dim dirName As String = TextBox定义文件夹.Text
            If dirName.Length > 0 Then
                folder_path = "\" + dirName
                Dim preDir As String = TextBox文件目录.Text + folder_path
                If Dir(preDir, FileAttribute.Directory) = "" Then MkDir(preDir)
                If Config.命名方式 = 5 AndAlso Dir(preDir + "\" + 当前日期, FileAttribute.Directory) = "" Then MkDir(preDir + "\" + 当前日期)
            End If
        End If
        If Not bmp Is Nothing Then
            bmp.SetResolution(Config.XDPI, Config.YDPI)
        End If
        ' multiPDFpPro gets the image before any file is written. If materials are not kept and
        ' multiPDFCombine is set, everything is disposed and the method returns with no file,
        ' thumbnail or list entry.
        multiPDFpPro(tmpName, bmp)

        If CheckBox保留素材.Checked = False And multiPDFCombine = True Then
            bmp.Dispose()
            If Not oneBmp Is Nothing Then oneBmp.Dispose()
            If Not twoBmp Is Nothing Then twoBmp.Dispose()
            If Not threeBmp Is Nothing Then threeBmp.Dispose()
            If Not fourBmp Is Nothing Then fourBmp.Dispose()
            Return
        End If
        ' Format indexes: 0 BMP, 1 JPEG, 2 TIFF, 3 PDF, 4 PNG, 5 GIF. For JPEG, Config.图像质量 sets
        ' the encoder quality, and the loop keeps the last encoder whose MIME type is image/jpeg.
        If ComboBox文件类型.SelectedIndex = 1 Then
            tmpName = tmpName + ".jpg"
            img_path = TextBox文件目录.Text + folder_path + "\" + tmpName
            Dim iep As EncoderParameters = New EncoderParameters()
            iep.Param(0) = New EncoderParameter(System.Drawing.Imaging.Encoder.Quality, Config.图像质量)
            Dim jgpEncoder As ImageCodecInfo = Nothing
            Dim arrayICI As ImageCodecInfo() = ImageCodecInfo.GetImageEncoders()
            For Each ie As ImageCodecInfo In arrayICI
                If ie.MimeType = "image/jpeg" Then

                    jgpEncoder = ie

                End If
            Next
            If img_path <> "" Or jgpEncoder IsNot Nothing Then
                bmp.SetResolution(Config.XDPI, Config.YDPI)
                bmp.Save(img_path, jgpEncoder, iep)
            End If
        ElseIf Me.ComboBox文件类型.SelectedIndex = 0 Then
            tmpName = tmpName + ".bmp"
            img_path = TextBox文件目录.Text + folder_path + "\" + tmpName
            bmp.SetResolution(Config.XDPI, Config.YDPI)
            bmp.Save(img_path, ImageFormat.Bmp)
        ElseIf Me.ComboBox文件类型.SelectedIndex = 2 Then
            tmpName = tmpName + ".tif"
            img_path = TextBox文件目录.Text + folder_path + "\" + tmpName
            bmp.SetResolution(Config.XDPI, Config.YDPI)
            bmp.Save(img_path, ImageFormat.Tiff)
        ElseIf Me.ComboBox文件类型.SelectedIndex = 3 Then
            ' The PDF is written first, and PdfEncrypt then works on that file's path.
            tmpName = tmpName + ".pdf"
            img_path = TextBox文件目录.Text + folder_path + "\" + tmpName
            导出PDF函数(img_path, bmp)
            PdfEncrypt(img_path)
        ElseIf Me.ComboBox文件类型.SelectedIndex = 4 Then
            tmpName = tmpName + ".png"
            img_path = TextBox文件目录.Text + folder_path + "\" + tmpName
            bmp.SetResolution(Config.XDPI, Config.YDPI)
            bmp.Save(img_path, ImageFormat.Png)
        ElseIf Me.ComboBox文件类型.SelectedIndex = 5 Then
            tmpName = tmpName + ".gif"
            img_path = TextBox文件目录.Text + folder_path + "\" + tmpName
            bmp.SetResolution(Config.XDPI, Config.YDPI)
            bmp.Save(img_path, ImageFormat.Gif)
        End If
        ' The QR text is read from the final image, after watermarking.
        If Me.CheckBoxQR.Checked Then
            qr.TextBox1.Text = GetQRString(bmp)
            qr.Show()
            qr.Focus()
        End If
        Try
            Dim thumbnail As Bitmap
            thumbnail = GenThumbnail(bmp)
            ' The thumbnail is added only when an item will also be added, so the new item's
            ' ImageIndex, the count before adding, points at this thumbnail.
            If Not isShotOcr Or Config.OCR是否保存图片 = 1 Then Me.ImageList1.Images.Add(thumbnail)
            ' In mode 5 the list shows the bare name, while the item's Name keeps the full path.
            If Config.命名方式 = 5 Then
                tmpName = Replace(tmpName, 当前日期 + "\", "")
            End If
            ' isShotOcr applies to one capture only. OCR reads the saved file whether or not it is
            ' listed.
            If isShotOcr Then
                isShotOcr = False
                If Config.OCR是否保存图片 = 1 Then
                    Me.ListView1.Items.Add(tmpName, ListView1.Items.Count)
                    Me.ListView1.Items(Me.ListView1.Items.Count - 1).Name = img_path
                    Me.ListView1.Items(Me.ListView1.Items.Count - 1).EnsureVisible()
                End If
                OcrYunMai(img_path, Config.文件格式OCRIndex)
            Else
                Me.ListView1.Items.Add(tmpName, ListView1.Items.Count)
                Me.ListView1.Items(Me.ListView1.Items.Count - 1).Name = img_path
                Me.ListView1.Items(Me.ListView1.Items.Count - 1).EnsureVisible()
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try

        ' Runs even after an error above was shown. UpdateSuffix moves the suffix on for the next
        ' capture.
        bmp.Dispose()
        If Not oneBmp Is Nothing Then oneBmp.Dispose()
        If Not twoBmp Is Nothing Then twoBmp.Dispose()
        If Not threeBmp Is Nothing Then threeBmp.Dispose()
        If Not fourBmp Is Nothing Then fourBmp.Dispose()
        UpdateSuffix()
    End Sub
    ''' <summary>
    ''' Runs 打开主摄像头 on the form's UI thread, and the calling thread waits until it finishes.
    ''' </summary>
    Sub 委托打开主摄像头()
        Me.Invoke(New EventHandler(AddressOf 打开主摄像头))
    End Sub
    Sub 纸张检测()

        ' 数据复制 never returns, so it runs on a background thread of its own, which ends
        ' with the program, and not on the UI thread.
        Dim detectThread As New System.Threading.Thread(Sub() 数据复制(Nothing, Nothing))
        detectThread.IsBackground = True
        detectThread.Start()

    End Sub

    ''' <summary>
    ''' Stores the first selected item's index, plus the text and folder of the last selected item,
    ''' then starts a label edit on the first.
    ''' </summary>
    Private Sub 重命名ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 重命名ToolStripMenuItem.Click
        If ListView1.SelectedItems.Count < 1 Then Return
        mIndex = ListView1.SelectedItems.Item(0).Index
        Dim len As Integer
        For Each lst As ListViewItem In ListView1.SelectedItems
            oldFilenName = lst.Text
            Dim path As String = lst.Name
            len = path.LastIndexOf("\")
            ' Keeps the path up to and including its last backslash, so "D:\scan\a.jpg" gives
            ' "D:\scan\". A path with no backslash gives an empty folder.
            renameFolder = Microsoft.VisualBasic.Left(path, len + 1)
        Next

        ListView1.SelectedItems.Item(0).BeginEdit()
    End Sub

End Class
