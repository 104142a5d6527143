' The Scan form's secondary-camera and output routines share state through form fields. 副头处理 takes
' each raw frame from a native pointer into secBuf and paints it on Panel10. When a flag asks for
' it, the frame handler also captures the frame into secIMG, for a join photo or for a snapshot
' that runs on a worker thread. 副头拍照 turns secIMG, or an upscaled copy of secBuf, into a colour,
' grey or black-and-white image, then names it, saves it and adds it to ListView1. The two
' multi-page routines build one PDF through pdf_init, pdf_addPage and pdf_save, in that order, and
' 合并拍照 fills up to four shared bitmap slots before it starts Timer图像合并.
Imports System.Runtime.InteropServices
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Drawing.Text
Imports System.Text
Imports System.IO
Imports System.Threading
Imports System.Media
Imports System.Net.Mail
Imports Spire.Pdf
Imports Spire.Pdf.Print
Imports Spire.Pdf.Graphics
Imports System.Drawing.Printing
Imports System.Drawing
Imports System.Runtime.Serialization.Formatters.Binary
Imports NPOI.POIFS.FileSystem
Imports NPOI.HSSF.UserModel
Imports NPOI.SS.UserModel
Imports System.Security.Permissions

Partial Public Class Scan
    Inherits Form

    '多页PDF函数（windows操作系统版本下）
    Private Sub 导出多页PDF函数(ByVal listPaths As List(Of String))
        ' The output name is the folder text plus a 16-digit clock stamp (year, month, day, hours,
        ' minutes, seconds, hundredths), so two exports within the same hundredth of a second get
        ' the same path.
        Dim newName As String = TextBox文件目录.Text & "\"
        Dim fileName As String = Format(Now, "yyyyMMddHHmmssff")
        newName = newName & fileName & ".pdf"
        ' The pdf_* calls take byte buffers rather than strings, so every path handed to them is
        ' first encoded as GB2312 bytes.
        Dim pdfnamebuf() As Byte = System.Text.Encoding.GetEncoding("gb2312").GetBytes(newName)
        ' pdf_init must come before any pdf_addPage, and pdf_save only after the last page; an
        ' early return between them would leave a document that was started but never saved.
        pdf_init()
        For i As Integer = 0 To listPaths.Count - 1
            ' Paths that no longer exist are skipped without notice, so the PDF can have fewer
            ' pages than listPaths has entries.
            If File.Exists(listPaths(i)) Then
                ' The check is case-sensitive on the last three characters. "a.jpg" is added as it
                ' is, but "a.JPG" or "a.jpeg" (last three "peg") go through the re-encode branch.
                If Strings.Right(listPaths(i), 3) <> "jpg" Then
                    Dim bm As Bitmap
                    Dim bm201 As System.Drawing.Bitmap
                    ' Every page reuses one fixed temporary path in the Personal folder, which is
                    ' why the file is deleted right after pdf_addPage and before the next page is
                    ' written.
                    Dim tempFilename As String = Environment.GetFolderPath( _
                    Environment.SpecialFolder.Personal) & "\tempxx.jpg"
                    Dim fs As FileStream
                    fs = New FileStream(listPaths(i), FileMode.Open, FileAccess.Read)
                    ' Bitmap.FromStream needs its stream open while the image is in use, so fs is
                    ' closed only after bm has been disposed.
                    bm = Bitmap.FromStream(fs, False)
                    ' Redrawing into a new Bitmap(width, height) gives a 32bpp ARGB copy, whatever
                    ' pixel format the source file had.
                    bm201 = New Bitmap(bm.Width, bm.Height)
                    Using g As Graphics = Graphics.FromImage(bm201)
                        g.DrawImage(bm, 0, 0, bm.Width, bm.Height)
                        Dim ep As New System.Drawing.Imaging.EncoderParameters
                        ep.Param(0) = New System.Drawing.Imaging.EncoderParameter( _
                        System.Drawing.Imaging.Encoder.Quality, Config.图像质量)
                        Dim ici As Imaging.ImageCodecInfo = Nothing
                        Dim codecs As Imaging.ImageCodecInfo() = _
                            Imaging.ImageCodecInfo.GetImageEncoders()
                        Dim codec As Imaging.ImageCodecInfo
                        ' The loop keeps the last encoder whose MIME type is image/jpeg; if there
                        ' were none, ici would stay Nothing when Save is called.
                        For Each codec In codecs
                            If codec.MimeType = "image/jpeg" Then
                                ici = codec
                            End If
                        Next codec
                        bm201.SetResolution(Config.XDPI, Config.YDPI)
                        bm201.Save(tempFilename, ici, ep)
                    End Using
                    Dim pdfnamebuf1() As Byte = System.Text.Encoding.GetEncoding("gb2312").GetBytes(tempFilename)
                    ' pdf_addPage reads the temp JPEG by its path, so it has to finish before the
                    ' delete on the next line.
                    pdf_addPage(pdfnamebuf1)
                    System.IO.File.Delete(tempFilename)
                    bm201.Dispose()
                    bm.Dispose()
                    fs.Flush()
                    fs.Close()
                Else
                    Dim pdfnamebuf1() As Byte = System.Text.Encoding.GetEncoding("gb2312").GetBytes(listPaths(i))
                    pdf_addPage(pdfnamebuf1)
                End If
            End If
        Next
        pdf_save(pdfnamebuf)
        ' Encryption runs on the file pdf_save has just written, addressed by its string path.
        PdfEncrypt(newName)
        ' Without 保留素材, every listed source is deleted, including entries that were skipped;
        ' File.Delete does not throw for a path that does not exist.
        If Not CheckBox保留素材.Checked Then
            For i As Integer = 0 To listPaths.Count - 1
                File.Delete(listPaths(i))
            Next
        End If
        If CheckBox保留素材.Checked = False Then
            删除ToolStripMenuItem1_Click(Nothing, Nothing)
        End If
        ' The completion message depends on the language index 0 to 7; any other index shows no
        ' message.
        If ComboBox语言.SelectedIndex = 0 Then
            MsgBox("合并完成！文件位置：" & newName)
        ElseIf ComboBox语言.SelectedIndex = 1 Then
            MsgBox("合併完成！文件位置：" & newName)
        ElseIf ComboBox语言.SelectedIndex = 2 Then
            MsgBox("File location: " & newName)
        ElseIf ComboBox语言.SelectedIndex = 3 Then
            MsgBox("合併完了！ファイルの場所: " & newName)
        ElseIf ComboBox语言.SelectedIndex = 4 Then
            MsgBox("Fusion terminée!Emplacement du fichier: " & newName)
        ElseIf ComboBox语言.SelectedIndex = 5 Then
            MsgBox("Verschmelzung abgeschlossen!Lage der Datei: " & newName)
        ElseIf ComboBox语言.SelectedIndex = 6 Then
            MsgBox("Posizione del file: " & newName)
        ElseIf ComboBox语言.SelectedIndex = 7 Then
            MsgBox("Ubicación del archivo:" & newName)
        End If
    End Sub

    ''' <summary>
    ''' Same steps as 导出多页PDF函数, except that the PDF is named from str1 instead of the clock.
    ''' </summary>
    Private Sub 导出多页PDF函数Name(ByVal listPaths As List(Of String), ByVal str1 As String)
        Dim newName As String = TextBox文件目录.Text & "\"
        Dim fileName As String = str1
        newName = newName & fileName & ".pdf"
        Dim pdfnamebuf() As Byte = System.Text.Encoding.GetEncoding("gb2312").GetBytes(newName)
        pdf_init()
        For i As Integer = 0 To listPaths.Count - 1
            If File.Exists(listPaths(i)) Then
                If Strings.Right(listPaths(i), 3) <> "jpg" Then
                    Dim bm As Bitmap
                    Dim bm201 As System.Drawing.Bitmap
                    Dim tempFilename As String = Environment.GetFolderPath( _
                    Environment.SpecialFolder.Personal) & "\tempxx.jpg"
                    Dim fs As FileStream
                    fs = New FileStream(listPaths(i), FileMode.Open, FileAccess.Read)
                    bm = Bitmap.FromStream(fs, False)
                    bm201 = New Bitmap(bm.Width, bm.Height)
                    Using g As Graphics = Graphics.FromImage(bm201)
                        g.DrawImage(bm, 0, 0, bm.Width, bm.Height)
                        Dim ep As New System.Drawing.Imaging.EncoderParameters
                        ep.Param(0) = New System.Drawing.Imaging.EncoderParameter( _
                        System.Drawing.Imaging.Encoder.Quality, Config.图像质量)
                        Dim ici As Imaging.ImageCodecInfo = Nothing
                        Dim codecs As Imaging.ImageCodecInfo() = _
                            Imaging.ImageCodecInfo.GetImageEncoders()
                        Dim codec As Imaging.ImageCodecInfo
                        For Each codec In codecs
                            If codec.MimeType = "image/jpeg" Then
                                ici = codec
                            End If
                        Next codec
                        bm201.SetResolution(Config.XDPI, Config.YDPI)
                        bm201.Save(tempFilename, ici, ep)
                    End Using
                    Dim pdfnamebuf1() As Byte = System.Text.Encoding.GetEncoding("gb2312").GetBytes(tempFilename)
                    pdf_addPage(pdfnamebuf1)
                    System.IO.File.Delete(tempFilename)
                    bm201.Dispose()
                    bm.Dispose()
                    fs.Flush()
                    fs.Close()
                Else
                    Dim pdfnamebuf1() As Byte = System.Text.Encoding.GetEncoding("gb2312").GetBytes(listPaths(i))
                    pdf_addPage(pdfnamebuf1)
                End If
            End If
        Next
        pdf_save(pdfnamebuf)
        PdfEncrypt(newName)
        If Not CheckBox保留素材.Checked Then
            For i As Integer = 0 To listPaths.Count - 1
                File.Delete(listPaths(i))
            Next
        End If
        If CheckBox保留素材.Checked = False Then
            删除ToolStripMenuItem1_Click(Nothing, Nothing)
        End If
        If ComboBox语言.SelectedIndex = 0 Then
            MsgBox("合并完成！文件位置：" & newName)
        ElseIf ComboBox语言.SelectedIndex = 1 Then
            MsgBox("合併完成！文件位置：" & newName)
        ElseIf ComboBox语言.SelectedIndex = 2 Then
            MsgBox("File location：" & newName)
        ElseIf ComboBox语言.SelectedIndex = 3 Then
            MsgBox("合併完了！ファイルの場所: " & newName)
        ElseIf ComboBox语言.SelectedIndex = 4 Then
            MsgBox("Fusion terminée!Emplacement du fichier: " & newName)
        ElseIf ComboBox语言.SelectedIndex = 5 Then
            MsgBox("Verschmelzung abgeschlossen!Lage der Datei: " & newName)
        ElseIf ComboBox语言.SelectedIndex = 6 Then
            MsgBox("Posizione del file: " & newName)
        ElseIf ComboBox语言.SelectedIndex = 7 Then
            MsgBox("Ubicación del archivo:" & newName)
        End If
    End Sub

    Private Sub 复制ToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles 复制ToolStripMenuItem.Click
        Dim Item1 As ListViewItem
        ' With nothing selected, the clipboard is left untouched.
        If ListView1.SelectedItems.Count < 1 Then Exit Sub
        ' The clipboard is cleared first. The items are then offered together as "FileNameW"
        ' holding a string array with each item's Name, which is the saved file path.
        Clipboard.SetDataObject(System.DBNull.Value) '清空剪切板
        Dim strAryData As Array
        strAryData = Array.CreateInstance(System.Type.GetType("System.String"), ListView1.SelectedItems.Count) ' 字符串类型
        For Each Item1 In ListView1.SelectedItems
            ' IndexOf within SelectedItems places each path at its position in the selection, so
            ' the array has the same order as the selection.
            strAryData.SetValue(Item1.Name, ListView1.SelectedItems.IndexOf(Item1))
        Next
        ' Passing True keeps the data on the clipboard after the application exits. The paths are
        ' the ones 副头拍照 stores in each item's Name.
        Clipboard.SetDataObject( _
           New DataObject("FileNameW", strAryData), True)
    End Sub


    '副头处理函数处理
    Private Sub 副头处理(ByVal imgptr As IntPtr, ByVal size As Integer)
        ' goflag2 stays False while a frame is being handled and is set back to True on every exit.
        goflag2 = False
        ' While Timer3切换 runs, frames are dropped before anything is read from the pointer.
        If Timer3切换.Enabled = True Then goflag2 = True : Exit Sub
        Dim bit1bufptr As IntPtr = imgptr
        Dim bmp1 As System.Drawing.Bitmap
        bmp1 = Nothing
        If bit1bufptr = 0 Then
            goflag2 = True
            Exit Sub
        End If
        ' The frame (stride 3 * width, no row padding) is copied into secBuf and into a bitmap of
        ' its own, which is disposed at the end of this call.
        getbuf(secBuf, bit1bufptr, mySecCam.width, mySecCam.height)
        ' bmp1 is used for the preview and for colour captures; the grey modes work on secBuf
        ' directly.
        bmp1 = 帧位图(secBuf, mySecCam.width, mySecCam.height)
        If isJoinTakePhoto Then
            ' secBuf is refilled from the pointer before the in-place conversions below, which
            ' rewrite it.
            getbuf(secBuf, bit1bufptr, mySecCam.width, mySecCam.height)
            '转换为黑白图片
            ' The grey and black-and-white images are cloned, since the next frame overwrites secBuf.
            If (Config.颜色格式Index = 1) Then
                ' toGray8Bit rewrites secBuf to one byte per pixel, so the 8bpp bitmap uses a
                ' stride equal to width.
                toGray8Bit(secBuf, mySecCam.width, mySecCam.height)
                secIMG = New Bitmap(mySecCam.width, mySecCam.height, mySecCam.width, PixelFormat.Format8bppIndexed, getptr(secBuf)).Clone()
                secIMG.Palette = GetPalette()
            ElseIf (Config.颜色格式Index = 2) Then
                toGray8Bit(secBuf, mySecCam.width, mySecCam.height)
                ' otsu computes a threshold over the whole frame (rectangle 0,0 to width,height),
                ' and toBlackWhite8Bit splits the pixels at that value.
                Dim value1 As Integer = _
                  otsu(secBuf, mySecCam.width, mySecCam.height, 0, 0, mySecCam.width, mySecCam.height)
                toBlackWhite8Bit(secBuf, mySecCam.width, mySecCam.height, value1)
                secIMG = New Bitmap(mySecCam.width, mySecCam.height, mySecCam.width, PixelFormat.Format8bppIndexed, getptr(secBuf)).Clone()
                secIMG.Palette = GetPalette()
            Else
                secIMG = New Bitmap(bmp1.Width, bmp1.Height)
                Dim g As Graphics = Graphics.FromImage(secIMG)
                g.DrawImage(bmp1, 0, 0)
                g.Dispose()
            End If
            ' The join request is used up by exactly one frame, and isGetBmp tells the waiting
            ' code that secIMG holds the capture.
            isJoinTakePhoto = False
            isGetBmp = True
        End If
        ' For a secondary snapshot, secIMG gets a colour copy and secBuf is reloaded with the raw
        ' frame before the worker thread starts. 副头拍照 reads both secBuf and secIMG.
        If (isGetSecBmp = True) Then
            secIMG = New Bitmap(bmp1.Width, bmp1.Height)
            Dim g As Graphics = Graphics.FromImage(secIMG)
            g.DrawImage(bmp1, 0, 0)
            g.Dispose()
            isGetSecBmp = False
            getbuf(secBuf, bit1bufptr, mySecCam.width, mySecCam.height)
            Dim oneThreed2 As New System.Threading.Thread(AddressOf Me.SecCamTakePhoto)
            oneThreed2.Start()
        End If
        If (Not bmp1 Is Nothing) Then
            ' Each frame is stretched to Panel10's current size, and bmp1 is then disposed, so no
            ' frame bitmap outlives the call.
            Using pg As Graphics = Panel10.CreateGraphics()
                pg.DrawImage(bmp1, 0, 0, Panel10.Width, Panel10.Height)
            End Using
            bmp1.Dispose()
            bmp1 = Nothing
        End If
        goflag2 = True
    End Sub

    '副头拍照函数
    Private Sub 副头拍照()
        Dim newImg As System.Drawing.Bitmap
        Dim FileSavePath1 As String = ""
        Dim width_Sec As Integer
        Dim lenght_Sec As Integer
        ' The resolution text must have the form "W*H". For "3264*2448", ss4 is 4, ss43 is "3264"
        ' and ss128 is "2448". Text without "*" makes Substring fail.
        Dim ss4 As Integer = ComboBox副头分辨率.Text.LastIndexOf("*")
        Dim ss43 As String = ComboBox副头分辨率.Text.Substring(0, ss4)
        Dim ss128 As String = ComboBox副头分辨率.Text.Substring(ss4 + 1, ComboBox副头分辨率.Text.Length - ss4 - 1)
        ' Val reads only the leading numeric part, so trailing spaces or letters after the digits
        ' are ignored.
        Dim width2 As Integer = Val(ss43)
        Dim height2 As Integer = Val(ss128)
        Dim isInsect As Boolean
        ' When the chosen area is larger than the maximum frame area, ImageInsert reads secBuf as
        ' a maxWidth_sub by maxHeight_sub frame and fills insertBuf_sub at width2 by height2. For
        ' example, with a 2592*1944 maximum (5,038,848 pixels), choosing 3264*2448 (7,990,272)
        ' takes this branch.
        If (width2 * height2 > maxWidth_sub * maxHeight_sub) Then
            isInsect = True
            ImageInsert(getptr(secBuf), insertBuf_sub, maxWidth_sub, maxHeight_sub, width2, height2)
            newImg = 帧位图(insertBuf_sub, width2, height2)
        Else
            isInsect = False
            ' In colour mode newImg is secIMG itself, not a copy, so the Dispose at the end of
            ' this method also disposes secIMG.
            newImg = secIMG
        End If
        ' Colour index 0 (or any other value) leaves the enlarged colour bitmap from 帧位图
        ' unchanged.
        If isInsect Then
            If (Config.颜色格式Index = 1) Then
                toGray8Bit(insertBuf_sub, width2, height2)
                Dim newimg11 As New Bitmap(width2, height2, width2, PixelFormat.Format8bppIndexed, getptr(insertBuf_sub))
                newimg11.Palette = GetPalette()
                ' The bitmap built over insertBuf_sub only points at that buffer, so Clone copies
                ' the pixels before the buffer can be reused.
                newImg = newimg11.Clone()
            ElseIf (Config.颜色格式Index = 2) Then
                toGray8Bit(insertBuf_sub, width2, height2)
                Dim value1 As Integer = _
                    otsu(insertBuf_sub, width2, height2, 0, 0, width2, height2)
                toBlackWhite8Bit(insertBuf_sub, width2, height2, value1)
                Dim newimg11 As New Bitmap(width2, height2, width2, PixelFormat.Format8bppIndexed, getptr(insertBuf_sub))
                newimg11.Palette = GetPalette()
                newImg = newimg11.Clone()
            End If
        Else
            If (Config.颜色格式Index = 1) Then
                ' This works on the raw frame that 副头处理 reloaded into secBuf just before it
                ' started the snapshot thread.
                toGray8Bit(secBuf, mySecCam.width, mySecCam.height)
                Dim newimg11 As New Bitmap(mySecCam.width, mySecCam.height, mySecCam.width, PixelFormat.Format8bppIndexed, getptr(secBuf))
                newimg11.Palette = GetPalette()
                newImg = newimg11.Clone()
            ElseIf (Config.颜色格式Index = 2) Then
                toGray8Bit(secBuf, mySecCam.width, mySecCam.height)
                Dim value1 As Integer = _
                    otsu(secBuf, mySecCam.width, mySecCam.height, 0, 0, mySecCam.width, mySecCam.height)
                toBlackWhite8Bit(secBuf, mySecCam.width, mySecCam.height, value1)
                Dim newimg11 As New System.Drawing.Bitmap(mySecCam.width, mySecCam.height, mySecCam.width, PixelFormat.Format8bppIndexed, getptr(secBuf))
                newimg11.Palette = GetPalette()
                newImg = newimg11.Clone()
            End If
        End If
        ' The watermark switch is read from the main camera's settings, even though this image
        ' comes from the secondary camera.
        If myMainCam.isWaterMark Then
            newImg = ConfigWaterMark(newImg)
        End If
        Dim fileSuffix As String = GetSuffix()
        Dim FileName As String = ""
        ' Naming mode 1 joins the rule and the suffix: a rule "doc" with suffix "0001" gives
        ' "doc_0001". Modes 2, 3 and 6 use the clock stamp, and a mode outside 1 to 6 leaves
        ' FileName empty.
        If (Config.命名方式 = 1) Then
            If Config.命名规则 <> "" Then
                FileName = Config.命名规则 & "_" & fileSuffix
            Else
                FileName = fileSuffix
            End If
        ElseIf (Config.命名方式 = 2) Then
            FileName = Format(Now, "yyyyMMddHHmmssff")
        ElseIf (Config.命名方式 = 3 Or Config.命名方式 = 6) Then
            FileName = Format(Now, "yyyyMMddHHmmssff")
        ElseIf (Config.命名方式 = 4) Then
            ' The name dialog is skipped while WiseShoot or TimingShot is visible; an empty answer
            ' falls back to the clock stamp.
            If (Not WiseShoot.Visible) And (Not TimingShot.Visible) Then
                InputFileNameSec.ShowDialog()
            End If
            FileName = InputFileNameSec.FileNameStr
            If FileName = "" Then
                FileName = Format(Now, "yyyyMMddHHmmssff")
            End If
        ElseIf (Config.命名方式 = 5) Then
            ' Mode 5 makes sure a dated subfolder exists and puts the file inside it; Dir returns
            ' an empty string when the folder is missing.
            Dim path1 As String = TextBox文件目录.Text & "\" & 当前日期
            Dim PathFolder1 As String = Dir(path1, FileAttribute.Directory)
            If PathFolder1 = "" Then
                MkDir(path1)
            End If
            FileName = 当前日期 & "\" & Format(Now, "yyyyMMddHHmmssff")
        End If
        Dim firstDirForSec As String = ""
        If CheckBox定义文件夹.Checked Then
            Dim firstDir As String = TextBox定义文件夹.Text
            If firstDir.Length > 0 Then
                firstDirForSec = "\" & firstDir
                '创建多级目录
                Dim FilePathFolder2 As String = TextBox文件目录.Text & firstDirForSec
                Dim PathFolder2 As String = Dir(FilePathFolder2, FileAttribute.Directory)
                If PathFolder2 = "" Then
                    MkDir(FilePathFolder2)
                End If
            End If
        End If

        ' If both the custom folder and the ID-number folder apply, the ID-number folder wins,
        ' because it overwrites firstDirForSec.
        If 身份证号码文件夹 Then
            Dim firstDir As String = 身份证.GetCardMessage(1)
            If firstDir.Length > 0 Then
                firstDirForSec = "\" & firstDir
                Dim FilePathFolder2 As String = TextBox文件目录.Text & firstDirForSec
                Dim PathFolder2 As String = Dir(FilePathFolder2, FileAttribute.Directory)
                If PathFolder2 = "" Then
                    MkDir(FilePathFolder2)
                End If
            End If
        End If
        建日期文件夹(firstDirForSec)
        ' The image carries 140 DPI when it goes to multiPDFpPro; before a file save it is set
        ' again to Config.XDPI and Config.YDPI.
        If newImg IsNot Nothing Then newImg.SetResolution(140, 140)
        multiPDFpPro(FileName, newImg)
        ' When merging into a multi-page PDF without keeping sources, the image only goes to
        ' multiPDFpPro: no file is saved and nothing is listed.
        If CheckBox保留素材.Checked = False And multiPDFCombine Then newImg.Dispose() : Exit Sub
        ' File type indices: 0 bmp, 1 jpg, 2 tif, 3 pdf, 4 png, 5 gif. Only the image formats
        ' apply the mirror setting, and any other index leaves FileSavePath1 empty.
        If ComboBox文件类型.SelectedIndex = 1 Then
            FileName = FileName & ".jpg"
            FileSavePath1 = TextBox文件目录.Text & firstDirForSec & "\" & FileName
            If Config.isMirrorBitmap = 1 Then newImg = BitmapMirror(newImg)
            newImg.SetResolution(Config.XDPI, Config.YDPI)
            newImg.Save(FileSavePath1, System.Drawing.Imaging.ImageFormat.Jpeg)
        ElseIf ComboBox文件类型.SelectedIndex = 0 Then
            FileName = FileName & ".bmp"
            FileSavePath1 = TextBox文件目录.Text & firstDirForSec & "\" & FileName
            If Config.isMirrorBitmap = 1 Then newImg = BitmapMirror(newImg)
            newImg.SetResolution(Config.XDPI, Config.YDPI)
            newImg.Save(FileSavePath1, System.Drawing.Imaging.ImageFormat.Bmp)
        ElseIf ComboBox文件类型.SelectedIndex = 2 Then
            FileName = FileName & ".tif"
            FileSavePath1 = TextBox文件目录.Text & firstDirForSec & "\" & FileName
            If Config.isMirrorBitmap = 1 Then newImg = BitmapMirror(newImg)
            newImg.SetResolution(Config.XDPI, Config.YDPI)
            newImg.Save(FileSavePath1, System.Drawing.Imaging.ImageFormat.Tiff)
        ElseIf ComboBox文件类型.SelectedIndex = 3 Then
            FileName = FileName & ".pdf"
            FileSavePath1 = TextBox文件目录.Text & firstDirForSec & "\" & FileName
            导出PDF函数(FileSavePath1, newImg)
            PdfEncrypt(FileSavePath1)
        ElseIf ComboBox文件类型.SelectedIndex = 4 Then
            FileName = FileName & ".png"
            FileSavePath1 = TextBox文件目录.Text & firstDirForSec & "\" & FileName
            If Config.isMirrorBitmap = 1 Then newImg = BitmapMirror(newImg)
            newImg.SetResolution(Config.XDPI, Config.YDPI)
            newImg.Save(FileSavePath1, System.Drawing.Imaging.ImageFormat.Png)
        ElseIf ComboBox文件类型.SelectedIndex = 5 Then
            FileName = FileName & ".gif"
            FileSavePath1 = TextBox文件目录.Text & firstDirForSec & "\" & FileName
            If Config.isMirrorBitmap = 1 Then newImg = BitmapMirror(newImg)
            newImg.SetResolution(Config.XDPI, Config.YDPI)
            newImg.Save(FileSavePath1, System.Drawing.Imaging.ImageFormat.Gif)
        End If
        ' Any failure in the thumbnail or list steps is swallowed, so a saved file can end up with
        ' no entry in ListView1.
        Try
            Dim BMP2 As Bitmap = GenThumbnail(newImg)
            ImageList1.Images.Add(BMP2)
            If Config.命名方式 = 5 Then
                ' In mode 5 the list text is taken from BarCodeStr with the date-folder prefix
                ' removed, not from the generated name.
                FileName = Replace(BarCodeStr, 当前日期 & "\", "")
            End If
            ListView1.Items.Add(FileName, ListView1.Items.Count)
            ' The item's Name holds the full saved path, and the copy handler uses it to put the
            ' file on the clipboard.
            ListView1.Items(ListView1.Items.Count - 1).Name = FileSavePath1
            ListView1.Items(ListView1.Items.Count - 1).EnsureVisible()
            UpdateSuffix()
        Catch ex As Exception
        End Try
        newImg.Dispose()
    End Sub

    '副头数据处理
    Public Sub 副头数据处理(ByVal sender As System.Object, ByVal e As System.EventArgs)
        副头处理(bufo2, 0)
    End Sub

    Public Sub 合并拍照(ByVal bm As Bitmap)
        ' takePhotoCount picks the slot for this picture (1 to 4); a value above 4 matches no
        ' branch and the picture is ignored.
        takePhotoCount += 1
        ' Black-border filling runs only when the config flag is on and auto deskew is checked.
        If Config.是否黑边补白 = 1 And CheckBox自动纠偏.Checked Then
            bm = 纠边黑边补白(bm)
        End If
        ' Each slot keeps its own copy of bm, and the slot's previous bitmap is disposed first, so
        ' the caller's bitmap is not held.
        If takePhotoCount = 1 Then
            If oneBmp IsNot Nothing Then
                oneBmp.Dispose()
            End If
            oneBmp = New Bitmap(bm.Width, bm.Height)
            Dim g As Graphics = Graphics.FromImage(oneBmp)
            g.DrawImage(bm, 0, 0)
            g.Dispose()
            ' In ID-card mode the first picture is the front: PictureBox2 is cleared and the
            ' prompt asks for the back side.
            If CheckBox身份证.Checked Then
                ShenFenZheng.PictureBox1.BackgroundImage = oneBmp
                ShenFenZheng.PictureBox2.BackgroundImage = Nothing
                If ComboBox语言.SelectedIndex = 0 Then
                    ShenFenZheng.Label身份证.Text = "请拍摄身份证反面"
                ElseIf ComboBox语言.SelectedIndex = 1 Then
                    ShenFenZheng.Label身份证.Text = "請拍攝身份證反面"
                ElseIf ComboBox语言.SelectedIndex = 2 Then
                    ShenFenZheng.Label身份证.Text = "The back side"
                ElseIf ComboBox语言.SelectedIndex = 3 Then
                    ShenFenZheng.Label身份证.Text = "身分証の裏を撮ってください。"
                ElseIf ComboBox语言.SelectedIndex = 4 Then
                    ShenFenZheng.Label身份证.Text = "Veuillez prendre une photo au verso de votre carte d'identité."
                ElseIf ComboBox语言.SelectedIndex = 5 Then
                    ShenFenZheng.Label身份证.Text = "Bitte nehmen Sie die Rückseite des Personalausweises"
                ElseIf ComboBox语言.SelectedIndex = 6 Then
                    ShenFenZheng.Label身份证.Text = "Il lato posteriore "
                ElseIf ComboBox语言.SelectedIndex = 7 Then
                    ShenFenZheng.Label身份证.Text = "Reversa"
                End If
            Else
                ImagesJoin.PictureBox1.BackgroundImage = oneBmp
                ImagesJoin.Label1.Text = "1"
            End If
        ElseIf takePhotoCount = 2 Then
            If twoBmp IsNot Nothing Then
                twoBmp.Dispose()
            End If
            twoBmp = New Bitmap(bm.Width, bm.Height)
            Dim g As Graphics = Graphics.FromImage(twoBmp)
            g.DrawImage(bm, 0, 0)
            g.Dispose()
            If CheckBox身份证.Checked Then
                ShenFenZheng.PictureBox2.BackgroundImage = twoBmp
            Else
                ImagesJoin.PictureBox1.BackgroundImage = twoBmp
                ImagesJoin.Label1.Text = "2"
            End If
            ' With mergeCount 2, the second picture starts the merge timer and resets the counter.
            ' With 4, pictures three and four fill the remaining slots first.
            If mergeCount = 2 Then
                If CheckBox图像合并.Checked Then
                    ImagesJoin.Label1.Text = "2"
                End If
                Timer图像合并.Enabled = True
                takePhotoCount = 0
            End If
        ElseIf takePhotoCount = 3 Then
            If threeBmp IsNot Nothing Then
                threeBmp.Dispose()
            End If
            threeBmp = New Bitmap(bm.Width, bm.Height)
            Dim g As Graphics = Graphics.FromImage(threeBmp)
            g.DrawImage(bm, 0, 0)
            g.Dispose()
            ' Slots three and four always show in ImagesJoin, even in ID-card mode.
            ImagesJoin.PictureBox1.BackgroundImage = threeBmp
            ImagesJoin.Label1.Text = "3"
        ElseIf takePhotoCount = 4 Then
            If fourBmp IsNot Nothing Then
                fourBmp.Dispose()
            End If
            fourBmp = New Bitmap(bm.Width, bm.Height)
            Dim g As Graphics = Graphics.FromImage(fourBmp)
            g.DrawImage(bm, 0, 0)
            g.Dispose()
            ImagesJoin.PictureBox1.BackgroundImage = fourBmp
            ImagesJoin.Label1.Text = "4"
            ' The counter returns to zero only here or at slot two, so the next picture starts
            ' again at slot one.
            If mergeCount = 4 Then
                ImagesJoin.Label1.Text = "4 "
                Timer图像合并.Enabled = True
                takePhotoCount = 0
            End If
        End If
    End Sub

End Class
