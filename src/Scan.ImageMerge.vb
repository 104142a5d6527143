' Handles the Scan form's thumbnail list and merges two or four captured shots into one saved
' image. ListView1 items and ImageList1 images are kept index-aligned: item i shows image i, and
' its Name holds the file's full path. 图像合并函数 reads shared form state: the shots oneBmp to
' fourBmp, mergeCount, mergeDire, the naming settings, and BarString/BarCount across calls. It
' builds a name and folder, saves in the format picked in ComboBox文件类型, then appends a thumbnail
' item that keeps that alignment. The delete handler rebuilds both lists from the survivors, and
' the rename handler fills mIndex, oldFilenName and renameFolder before starting a label edit.
' 纸张检测 starts a background thread that runs 数据复制.
Imports System.IO
Imports System.Threading
Imports System.Drawing.Imaging

Partial Public Class Scan
    Inherits System.Windows.Forms.Form

#Region "删除"
    ''' <summary>
    ''' Deletes the file behind every selected item, then rebuilds both lists without those items.
    ''' selIndex collects the indices to drop. If File.Delete throws but the file is gone
    ''' afterwards, the item is still dropped, and no message is shown.
    ''' </summary>
    Private Sub 删除ToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 删除ToolStripMenuItem.Click
        Dim selIndex As New List(Of Integer)
        selIndex.Clear()
        Dim SI As IEnumerator = Nothing
        If ListView1.SelectedItems.Count < 1 Then
            Return
        End If
        Try
            ' The enumerator is walked by hand and disposed in Finally if it supports IDisposable.
            SI = ListView1.SelectedItems.GetEnumerator()
            While (SI.MoveNext())
                Dim SLI As ListViewItem = SI.Current
                selIndex.Add(SLI.Index)
                Try
                    ' A file that cannot be deleted is reported and its item stays in the list.
                    System.IO.File.Delete(SLI.Name)
                Catch ex As Exception
                    If System.IO.File.Exists(SLI.Name) Then
                        MsgBox(ex.Message)
                        ' List.Remove removes by value, not by position. The indices are unique,
                        ' so only this item's entry goes.
                        selIndex.Remove(SLI.Index)
                    End If
                End Try
            End While
        Finally
            If TypeOf SI Is IDisposable Then
                TryCast(SI, IDisposable).Dispose()
            End If
        End Try
        Dim itemLen As Integer = 1
        ' tmpViewList and tmpImgList are shared fields, cleared and refilled here with the kept
        ' entries in their original order. Example: items 0 to 4 with 1 and 3 deleted keeps items
        ' 0, 2 and 4, together with images 0, 2 and 4.
        tmpViewList.Clear()
        tmpImgList.Clear()
        Dim i, j As Integer
        Dim SaveIndex As Boolean
        For i = 0 To ListView1.Items.Count - 1
            SaveIndex = True
            ' Each list index is checked against every deleted index. A match means the item is
            ' not carried over.
            For j = 0 To selIndex.Count - 1
                If i = selIndex(j) Then
                    SaveIndex = False
                    Exit For
                End If
            Next
            If SaveIndex Then
                Dim ttemp As ListViewItem = ListView1.Items(i)
                Dim LI As New ListViewImageList
                LI.Name = ttemp.Name
                LI.Text = ttemp.Text
                tmpViewList.Add(LI)
                ' Taking image i for item i relies on the index alignment that every add in this
                ' code keeps.
                tmpImgList.Add(ImageList1.Images(i))
            End If
        Next

        ' Both lists are emptied and refilled from the kept copies. Before each add,
        ' ListView1.Items.Count equals k, so each item's image index points at the image added in
        ' the same pass.
        ListView1.Clear()
        ImageList1.Images.Clear()
        Dim k As Integer
        For k = 0 To tmpViewList.Count - 1
            ListView1.Items.Add(tmpViewList(k).Text, ListView1.Items.Count)
            ' The full path goes back into Name, which the delete, properties and rename handlers
            ' read.
            ListView1.Items(ListView1.Items.Count - 1).Name = tmpViewList(k).Name
            ImageList1.Images.Add(tmpImgList(k))
        Next
    End Sub
#End Region

    ''' <summary>
    ''' Shows the file properties of the selected item's path. With several items selected, the loop
    ''' leaves the last one. With none selected, the path stays empty and is still passed on.
    ''' </summary>
    Private Sub 属性ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 属性ToolStripMenuItem.Click
        Dim SI As IEnumerator = Nothing
        Dim filename As String = ""
        Try
            SI = ListView1.SelectedItems.GetEnumerator()
            While (SI.MoveNext())
                Dim SLI As ListViewItem = SI.Current
                filename = SLI.Name
            End While
        Finally
            If TypeOf SI Is IDisposable Then
                TryCast(SI, IDisposable).Dispose()
            End If
        End Try
        FilePropertie.ShowPropertie(Me.Handle, filename)

    End Sub

    ''' <summary>
    ''' flag is never set to False, so this loop sleeps in 5 s steps until the process ends, and
    ''' sender and e are not read.
    ''' </summary>
    Public Sub 数据复制(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim flag As Boolean = True
        While flag
            Thread.Sleep(5000)
        End While
    End Sub

    ''' <summary>
    ''' Merges two or four shots into one image, names it by Config.命名方式, saves it in the chosen
    ''' format and adds a thumbnail; the shots are kept for display. mergeDire 0 stacks the shots top
    ''' to bottom. Any other value places them left to right. If mergeCount is neither 2 nor 4,
    ''' mergeBmp stays Nothing.
    ''' </summary>
    Public Sub 图像合并函数()
        Dim mergeBmp As Bitmap = Nothing
        Dim filenametmp As String
        Dim imgName As String
        ' jdName is a subfolder with a leading backslash, or empty for the base folder. An ID-card
        ' folder below replaces a custom folder when both apply.
        Dim jdName As String = ""
        Dim dealstr As String, suffix As String
        ' mergeDire 0 stacks the shots. The canvas is as wide as the widest shot and as tall as
        ' their sum, and each shot is centred across with integer division. Example: widths 800
        ' and 600 put the second shot at x = 100.
        If mergeDire = 0 Then
            Dim maxWidth As Integer = 0
            If mergeCount = 2 Then
                If oneBmp.Width > maxWidth Then
                    maxWidth = oneBmp.Width
                End If
                If twoBmp.Width > maxWidth Then
                    maxWidth = twoBmp.Width
                End If
                If CheckBox身份证.Checked Then  '身份证做特殊处理
                    Dim tmpMaxWidth As Integer
                    Dim tmpMaxHeight As Integer
                    Dim tmpMiddleHeight As Integer
                    ' For ID cards the canvas size comes only from the first shot's width: 2.4
                    ' times across and 3.4 times down, each rounded to a multiple of 4. The /
                    ' operator yields a Double, and assigning it to an Integer rounds half to
                    ' even. Example: width 1001 gives 2402.4, then 2402, then 600.5, then 600, so
                    ' 2400 wide; the height goes 3403.4, then 3403, then 850.75, then 851, so 3404
                    ' tall.
                    tmpMaxWidth = oneBmp.Width * 240 / 100
                    tmpMaxWidth = tmpMaxWidth / 4
                    tmpMaxWidth = tmpMaxWidth * 4
                    tmpMaxHeight = oneBmp.Width * 340 / 100
                    tmpMaxHeight = tmpMaxHeight / 4
                    tmpMaxHeight = tmpMaxHeight * 4
                    ' The gap is set in tenths of the first shot's height. Height 600 with spacing
                    ' "2" gives 120 px. Text that is not a number (or empty) counts as 0.
                    tmpMiddleHeight = oneBmp.Height * Val(TextBox身份证间距.Text) / 10

                    mergeBmp = New Bitmap(tmpMaxWidth, tmpMaxHeight)
                    Dim mergeGraphics As Graphics = Graphics.FromImage(mergeBmp)
                    mergeGraphics.Clear(Color.White)
                    ' The first shot's bottom edge sits tmpMiddleHeight above the canvas's
                    ' vertical centre, and the second's top edge sits the same distance below it,
                    ' so the gap between them is twice that value. Example: canvas 3400 tall, shot
                    ' 600, gap 120 gives y = 980 and y = 1820.
                    mergeGraphics.DrawImage(oneBmp, (tmpMaxWidth - oneBmp.Width) \ 2, (tmpMaxHeight \ 2 - oneBmp.Height - tmpMiddleHeight))
                    mergeGraphics.DrawImage(twoBmp, (tmpMaxWidth - twoBmp.Width) \ 2, (tmpMaxHeight \ 2 + tmpMiddleHeight))
                    mergeGraphics.Dispose()
                Else
                    mergeBmp = New Bitmap(maxWidth, oneBmp.Height + twoBmp.Height)
                    Dim mergeGraphics As Graphics = Graphics.FromImage(mergeBmp)
                    mergeGraphics.Clear(Color.White)
                    mergeGraphics.DrawImage(oneBmp, (maxWidth - oneBmp.Width) \ 2, 0)
                    mergeGraphics.DrawImage(twoBmp, (maxWidth - twoBmp.Width) \ 2, oneBmp.Height)
                    mergeGraphics.Dispose()
                End If

            ElseIf mergeCount = 4 Then
                If oneBmp.Width > maxWidth Then
                    maxWidth = oneBmp.Width
                End If
                If twoBmp.Width > maxWidth Then
                    maxWidth = twoBmp.Width
                End If
                If threeBmp.Width > maxWidth Then
                    maxWidth = threeBmp.Width
                End If
                If fourBmp.Width > maxWidth Then
                    maxWidth = fourBmp.Width
                End If
                mergeBmp = New Bitmap(maxWidth, oneBmp.Height + twoBmp.Height + threeBmp.Height + fourBmp.Height)
                Dim mergeGraphics As Graphics = Graphics.FromImage(mergeBmp)
                mergeGraphics.Clear(Color.White)
                ' Each y offset is the sum of the heights of the shots drawn above it.
                mergeGraphics.DrawImage(oneBmp, (maxWidth - oneBmp.Width) \ 2, 0)
                mergeGraphics.DrawImage(twoBmp, (maxWidth - twoBmp.Width) \ 2, oneBmp.Height)
                mergeGraphics.DrawImage(threeBmp, (maxWidth - threeBmp.Width) \ 2, oneBmp.Height + twoBmp.Height)
                mergeGraphics.DrawImage(fourBmp, (maxWidth - fourBmp.Width) \ 2, oneBmp.Height + twoBmp.Height + threeBmp.Height)
                mergeGraphics.Dispose()
            End If

        Else
            ' Any other mergeDire places the shots side by side. The canvas is as tall as the
            ' tallest shot and as wide as their sum, and each shot is centred vertically. Example:
            ' heights 500 and 700 put the first shot at y = 100.
            Dim maxHeight As Integer = 0
            If mergeCount = 2 Then
                If oneBmp.Height > maxHeight Then
                    maxHeight = oneBmp.Height
                End If
                If twoBmp.Height > maxHeight Then
                    maxHeight = twoBmp.Height
                End If
                mergeBmp = New Bitmap(oneBmp.Width + twoBmp.Width, maxHeight)
                Dim mergeGraphics As Graphics = Graphics.FromImage(mergeBmp)
                mergeGraphics.Clear(Color.White)
                mergeGraphics.DrawImage(oneBmp, 0, (maxHeight - oneBmp.Height) \ 2)
                mergeGraphics.DrawImage(twoBmp, oneBmp.Width, (maxHeight - twoBmp.Height) \ 2)
                mergeGraphics.Dispose()
            ElseIf mergeCount = 4 Then
                If oneBmp.Height > maxHeight Then
                    maxHeight = oneBmp.Height
                End If
                If twoBmp.Height > maxHeight Then
                    maxHeight = twoBmp.Height
                End If
                If threeBmp.Height > maxHeight Then
                    maxHeight = threeBmp.Height
                End If
                If fourBmp.Height > maxHeight Then
                    maxHeight = fourBmp.Height
                End If
                mergeBmp = New Bitmap(oneBmp.Width + twoBmp.Width + threeBmp.Width + fourBmp.Width, maxHeight)
                Dim mergeGraphics As Graphics = Graphics.FromImage(mergeBmp)
                mergeGraphics.Clear(Color.White)
                mergeGraphics.DrawImage(oneBmp, 0, (maxHeight - oneBmp.Height) \ 2)
                mergeGraphics.DrawImage(twoBmp, oneBmp.Width, (maxHeight - twoBmp.Height) \ 2)
                mergeGraphics.DrawImage(threeBmp, oneBmp.Width + twoBmp.Width, (maxHeight - threeBmp.Height) \ 2)
                mergeGraphics.DrawImage(fourBmp, oneBmp.Width + twoBmp.Width + threeBmp.Width, (maxHeight - fourBmp.Height) \ 2)
                mergeGraphics.Dispose()
            End If
        End If


        ' CheckDirection and ConfigWaterMark each return the bitmap that replaces mergeBmp. They
        ' run before naming, so naming mode 6 reads its QR text from the adjusted image.
        If Config.isCheckDir = 1 Then
            mergeBmp = CheckDirection(mergeBmp)
        End If

        If myMainCam.isWaterMark Then
            mergeBmp = ConfigWaterMark(mergeBmp)
        End If

        ' suffix serves naming mode 1. Modes 3 and 6 overwrite it with the repeat count.
        suffix = GetSuffix()
        filenametmp = ""
        imgName = ""
        ' filenametmp 为文件名
        ' imgName为PDF保存的名称

        If Config.命名方式 = 1 Then  ' 按命名规则加序号为文件名
            If Config.命名规则 <> "" Then
                imgName = Config.命名规则 & "_" + suffix
            Else
                imgName = suffix
            End If
        ElseIf Config.命名方式 = 2 Then  ' 2命名 时间 为文件名 
            ' The timestamp is 16 digits: year to seconds followed by hundredths of a second. It
            ' is also the fallback name in several modes.
            imgName = Format(Now, "yyyyMMddHHmmssff")
        ElseIf Config.命名方式 = 3 Then  '条码命名 
            imgName = BarCodeStr
            If imgName = "" Then
                imgName = Format(Now, "yyyyMMddHHmmssff")
            Else
                ' BarString and BarCount persist between merges. Example: the same code X read
                ' three times in a row gives X, X_1, then X_2, and a different code in between
                ' starts the count again. An empty read falls back to the timestamp and leaves
                ' both fields unchanged.
                If imgName = BarString Then '说明是相同条码,文件名格式为：条码_序号                     
                    BarCount += 1
                    suffix = BarCount
                    imgName = imgName & "_" & suffix
                Else '不同条码 ，重置重复条码的计数
                    BarString = imgName
                    BarCount = 0
                End If
            End If
            ' FindChar is checked on the final name, after any _n suffix, and a true result falls
            ' back to the timestamp.
            If FindChar(imgName) Then
                imgName = Format(Now, "yyyyMMddHHmmssff")
            End If
        ElseIf Config.命名方式 = 4 Then
            ' During WiseShoot or TimingShot no dialog is shown, so the last entered FileNameStr
            ' is reused, with the time added so each shot keeps its file.
            If Not WiseShoot.Visible And Not TimingShot.Visible Then
                InputFileName.ShowDialog()
            End If
            imgName = InputFileName.FileNameStr
            If imgName = "" Then
                imgName = Format(Now, "yyyyMMddHHmmssff")
            ElseIf WiseShoot.Visible Or TimingShot.Visible Then
                imgName = imgName & "_" & Format(Now, "yyyyMMddHHmmssff")
            End If
        ElseIf Config.命名方式 = 5 Then
            Dim tmpfilepath As String
            ' Mode 5 makes a dated subfolder under the base folder. Dir returns an empty string
            ' when no such folder exists. The name carries the folder prefix so the save lands
            ' inside it.
            tmpfilepath = TextBox文件目录.Text & "\" & 当前日期

            If Dir(tmpfilepath, FileAttribute.Directory) = "" Then
                MkDir(tmpfilepath)
            End If
            imgName = 当前日期 & "\" & Format(Now, "yyyyMMddHHmmssff")
        ElseIf Config.命名方式 = 6 Then
            imgName = GetQRString(mergeBmp)
            If imgName = "" Then
                imgName = Format(Now, "yyyyMMddHHmmssff")
            Else
                If imgName = BarString Then '说明是相同条码,文件名格式为：条码_序号                     
                    BarCount += 1
                    suffix = BarCount
                    imgName = imgName & "_" & suffix
                Else '不同条码 ，重置重复条码的计数
                    BarString = imgName
                    BarCount = 0
                End If
            End If
            If FindChar(imgName) Then
                imgName = Format(Now, "yyyyMMddHHmmssff")
            End If
        End If


        If CheckBox定义文件夹.Checked Then
            dealstr = TextBox定义文件夹.Text
            ' A custom folder is used only when its text is not empty. It is created under the
            ' base folder if missing.
            If dealstr.Length > 0 Then
                jdName = "\" + dealstr
                Dim zdypath As String
                zdypath = TextBox文件目录.Text + jdName
                If Dir(zdypath, FileAttribute.Directory) = "" Then
                    MkDir(zdypath)
                End If
            End If
        End If

        If 身份证号码文件夹 Then
            Dim ttmp As String
            With 身份证
                ttmp = .GetCardMessage(1)
            End With

            ' When GetCardMessage(1) returns text, that text names the subfolder and replaces any
            ' custom folder chosen above.
            If ttmp.Length > 0 Then
                jdName = "\" + ttmp
                Dim IDCardpath As String
                IDCardpath = TextBox文件目录.Text + jdName
                If Dir(IDCardpath, FileAttribute.Directory) = "" Then
                    MkDir(IDCardpath)
                End If
            End If
        End If
        建日期文件夹(jdName)
        If mergeBmp IsNot Nothing Then
            mergeBmp.SetResolution(Config.XDPI, Config.YDPI)
        End If
        multiPDFpPro(imgName, mergeBmp)
        ' When shots are being combined into a multi-page PDF, nothing is saved here. There is
        ' also no thumbnail and no UpdateSuffix, and the merged bitmap is disposed before returning.
        ' The shots stay: ImagesJoin or ShenFenZheng still shows them, and 合并拍照 or the end of the
        ' mode disposes them.
        If CheckBox保留素材.Checked = False And multiPDFCombine = True Then
            mergeBmp.Dispose()
            Return
        End If
        ' Index 0 is BMP, 1 JPEG, 2 TIFF, 3 PDF, 4 PNG and 5 GIF. Any other index writes nothing,
        ' and the list item then gets an empty Name.
        If ComboBox文件类型.SelectedIndex = 1 Then
            imgName = imgName & ".jpg"
            filenametmp = TextBox文件目录.Text & jdName & "\" & imgName
            Dim myEncoderParameters As New EncoderParameters
            ' GDI+ JPEG quality runs from 0 to 100. Config.图像質量 is passed as a Long because the
            ' EncoderParameter takes one.
            myEncoderParameters.Param(0) = New EncoderParameter(System.Drawing.Imaging.Encoder.Quality, CLng(Config.图像质量))
            Dim myImageCodecInfo As System.Drawing.Imaging.ImageCodecInfo
            Dim myImageCodecInfos() As System.Drawing.Imaging.ImageCodecInfo = System.Drawing.Imaging.ImageCodecInfo.GetImageEncoders()
            myImageCodecInfo = Nothing
            ' The loop keeps the last installed encoder whose MIME type is image/jpeg.
            For Each codecInfo As System.Drawing.Imaging.ImageCodecInfo In myImageCodecInfos
                If codecInfo.MimeType = "image/jpeg" Then
                    myImageCodecInfo = codecInfo
                End If
            Next
            If filenametmp <> "" Or myImageCodecInfo IsNot Nothing Then
                mergeBmp.SetResolution(Config.XDPI, Config.YDPI)
                mergeBmp.Save(filenametmp, myImageCodecInfo, myEncoderParameters)
            End If

        ElseIf ComboBox文件类型.SelectedIndex = 0 Then
            imgName = imgName & ".bmp"
            filenametmp = TextBox文件目录.Text & jdName & "\" & imgName
            mergeBmp.SetResolution(Config.XDPI, Config.YDPI)
            mergeBmp.Save(filenametmp, ImageFormat.Bmp)
        ElseIf ComboBox文件类型.SelectedIndex = 2 Then
            imgName = imgName & ".tif"
            filenametmp = TextBox文件目录.Text & jdName & "\" & imgName
            mergeBmp.SetResolution(Config.XDPI, Config.YDPI)
            mergeBmp.Save(filenametmp, ImageFormat.Tiff)
        ElseIf ComboBox文件类型.SelectedIndex = 3 Then
            imgName = imgName & ".pdf"
            filenametmp = TextBox文件目录.Text & jdName & "\" & imgName
            导出PDF函数(filenametmp, mergeBmp)
            PdfEncrypt(filenametmp)
        ElseIf ComboBox文件类型.SelectedIndex = 4 Then
            imgName = imgName & ".png"
            filenametmp = TextBox文件目录.Text & jdName & "\" & imgName
            mergeBmp.SetResolution(Config.XDPI, Config.YDPI)
            mergeBmp.Save(filenametmp, ImageFormat.Png)
        ElseIf ComboBox文件类型.SelectedIndex = 5 Then
            imgName = imgName & ".gif"
            filenametmp = TextBox文件目录.Text & jdName & "\" & imgName
            mergeBmp.SetResolution(Config.XDPI, Config.YDPI)
            mergeBmp.Save(filenametmp, ImageFormat.Gif)
        End If

        If CheckBoxQR.Checked Then
            ' The QR popup shows the text read from the merged bitmap after saving.
            qr.TextBox1.Text = GetQRString(mergeBmp)
            qr.Show()
            qr.Focus()
        End If

        Try
            If isShotOcr Then
                ' isShotOcr is a one-shot flag, cleared before use so the next merge is a normal
                ' one. OCR runs on the saved file either way, but a thumbnail is added only when
                ' Config.OCR是否保存图片 is 1.
                isShotOcr = False
                If Config.OCR是否保存图片 = 1 Then
                    Dim newBmp As Bitmap = GenThumbnail(mergeBmp)
                    ImageList1.Images.Add(newBmp)
                    If Config.命名方式 = 5 Then
                        ' Removing the date-folder prefix leaves the bare file name as the item
                        ' text, while Name keeps the full path.
                        imgName = Replace(imgName, 当前日期 & "\", "")
                    End If
                    ListView1.Items.Add(imgName, ListView1.Items.Count)
                    ListView1.Items(ListView1.Items.Count - 1).Name = filenametmp
                    ListView1.Items(ListView1.Items.Count - 1).EnsureVisible()
                End If
                OcrRisdu(filenametmp, Config.文件格式OCRIndex)
            Else
                Dim newBmp As Bitmap = GenThumbnail(mergeBmp)
                ImageList1.Images.Add(newBmp)
                If Config.命名方式 = 5 Then
                    imgName = Replace(imgName, 当前日期 & "\", "")
                End If
                ' The image index is the item count before the add, which matches the thumbnail
                ' just appended to ImageList1.
                ListView1.Items.Add(imgName, ListView1.Items.Count)
                ListView1.Items(ListView1.Items.Count - 1).Name = filenametmp
                ListView1.Items(ListView1.Items.Count - 1).EnsureVisible()
            End If

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        ' The merged bitmap is disposed even if the thumbnail or OCR step threw, because those
        ' errors are caught above; the shots stay for the window that shows them.
        mergeBmp.Dispose()
        UpdateSuffix()

    End Sub

    Public Sub 委托打开主摄像头()
        ' Invoke runs 打开主摄像头 on the UI thread and blocks the caller until it returns, so worker
        ' threads can call this.
        Me.Invoke(New EventHandler(AddressOf 打开主摄像头))
    End Sub

    Public Sub 纸张检测()
        ' 数据复制 waits in 5 s steps without end, so it runs on a background thread of its own,
        ' which ends with the program, and not on the UI thread.
        Dim detectThread As New Thread(Sub() 数据复制(Nothing, Nothing))
        detectThread.IsBackground = True
        detectThread.Start()
    End Sub

    Private Sub 重命名ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 重命名ToolStripMenuItem.Click
        Dim SI As IEnumerator = Nothing
        If ListView1.SelectedItems.Count < 1 Then
            Return
        End If
        ' The edit starts on the first selected item; ListView1_AfterLabelEdit takes the index,
        ' name and folder of the item edited.
        mIndex = ListView1.SelectedItems(0).Index
        Try
            SI = ListView1.SelectedItems.GetEnumerator()
            While (SI.MoveNext())
                Dim SLI As ListViewItem = SI.Current
                oldFilenName = SLI.Text
                Dim pathStr As String = SLI.Name
                Dim idx As Integer
                idx = pathStr.LastIndexOf("\")
                ' renameFolder keeps the trailing backslash. Example: C:\scan\a.jpg gives
                ' C:\scan\. A path with no backslash gives an empty folder. The loop leaves the
                ' text and folder of the last selected item, which is the item at mIndex when only
                ' one is selected.
                renameFolder = Microsoft.VisualBasic.Left(pathStr, idx + 1)
            End While
        Finally
            If TypeOf SI Is IDisposable Then
                TryCast(SI, IDisposable).Dispose()
            End If
        End Try
        ' Labels are edited only here; ListView1_AfterLabelEdit switches editing off again.
        ListView1.LabelEdit = True
        ListView1.SelectedItems(0).BeginEdit()

    End Sub

End Class
