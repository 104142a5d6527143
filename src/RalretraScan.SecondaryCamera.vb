' Handles the secondary camera inside the main form: turns each raw frame into a live preview,
' captures stills on request, saves them under the chosen naming and file format, and assembles
' multi-page PDFs. 副头数据处理 feeds the native frame buffer to 副头处理, which paints Panel10 and, when
' isJoinTakePhoto or isGetSecBmp is set, leaves a copy in secIMG and the raw bytes in secBuf for
' later processing. 副头拍照 turns secIMG or secBuf into the saved file and the ListView entry whose
' Name holds the full path; the copy-to-clipboard handler reads that Name back. 合并拍照 collects up
' to four shots for joining or ID-card merging, and the PDF exporters drive pdf_init, pdf_addPage
' and pdf_save in that order.
Imports NPOI
Imports NPOI.HSSF.UserModel
Imports System.IO
Imports NPOI.SS.UserModel
Imports NPOI.XSSF.UserModel
Imports NPOI.SS.Formula.Functions
Imports NPOI.SS.Util
Imports NPOI.POIFS.FileSystem
Imports Microsoft.Win32
Imports Microsoft.VisualBasic.Devices
Imports System.IO.Ports
Imports System.Runtime.InteropServices
Imports System.Drawing.Imaging
Imports System.Windows.Forms
Imports System.Text
Imports System.Security.Cryptography
Imports System.Threading
Imports Spire.Pdf

Imports System.Drawing

Imports System.Drawing.Drawing2D

Partial Public Class RalretraScan
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds one PDF from the given image paths and names it after a timestamp. Paths that no
    ''' longer exist are skipped, so the page count can be lower than the list count.
    ''' </summary>
    Private Sub 导出多页PDF函数(ByVal listPaths As List(Of String))
        '导出PDF
        Dim pdfFile As String = TextBox文件目录.Text + "\"
        ' Sixteen digits: year, month, day, hour, minute, second and hundredths. Two exports
        ' within the same hundredth of a second would get the same file name.
        Dim rnHASH As String = Format(Now, "yyyyMMddHHmmssff")
        pdfFile += rnHASH + ".pdf"
        ' The pdf_* routines receive paths as GB2312-encoded byte arrays. Characters outside that
        ' code page cannot be represented in those bytes.
        Dim byte_file() As Byte = System.Text.Encoding.GetEncoding("gb2312").GetBytes(pdfFile)

        ' pdf_init must run before any pdf_addPage and pdf_save must run after the last one,
        ' because all three act on one document held outside this method.
        pdf_init()
        '增加页
        Dim jpegnum As Int32 = (listPaths.Count - 1)
        For idx = 0 To jpegnum Step 1
            If File.Exists(listPaths(idx)) Then
                ' The comparison is case-sensitive and checks only the last three characters.
                ' "a.jpg" is added directly, while "a.JPG" or "a.jpeg" goes through re-encoding.
                If Not Microsoft.VisualBasic.Right(listPaths(idx), 3) = "jpg" Then '将tif.pdf.bmp都转化为jpg在保存PDF，
                    ' One temporary file is reused for every converted page. Each page is
                    ' therefore handed to pdf_addPage and the file deleted before the next page
                    ' overwrites it.
                    Dim PICpath As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) + "\tempxx.jpg"
                    Dim fs As New System.IO.FileStream(listPaths(idx), System.IO.FileMode.Open, System.IO.FileAccess.Read)
                    Dim img As Bitmap = Bitmap.FromStream(fs, False)
                    ' Drawing into a new default-format bitmap gives an independent copy of the
                    ' pixels. The source stream can then be closed and the result saved as JPEG
                    ' whatever the source pixel format.
                    Dim img1 As New Bitmap(img.Width, img.Height) '定位图片放置的大小   
                    Using g As Graphics = Graphics.FromImage(img1)
                        g.DrawImage(img, 0, 0, img.Width, img.Height)
                        fs.Flush()
                        fs.Close()
                        ' 调用 Save 时，传给它要使用的 JPEG 编码器的 Clsid  
                        Dim myJpgEncoder As ImageCodecInfo = Nothing

                        Dim array As ImageCodecInfo() = ImageCodecInfo.GetImageEncoders()

                        ' Create an EncoderParameters object.  
                        ' An EncoderParameters object has an array of EncoderParameter  
                        ' objects. In this case, there is only one  
                        ' EncoderParameter object in the array.  
                        Dim EncoderP As New EncoderParameters()
                        ' The JPEG quality setting comes from configuration. The GDI+ JPEG encoder
                        ' reads it on a 0–100 scale.
                        EncoderP.Param(0) = New EncoderParameter(System.Drawing.Imaging.Encoder.Quality, Config.图像质量)

                        Dim iimcd As ImageCodecInfo

                        '从数组的开头一直搜到末尾  
                        For Each iimcd In array
                            ' If several encoders report image/jpeg, the last one wins. If none
                            ' does, myJpgEncoder stays Nothing.
                            If iimcd.MimeType = "image/jpeg" Then
                                myJpgEncoder = iimcd
                            End If
                        Next

                        ' Only the DPI metadata changes. The pixel dimensions stay as drawn, so
                        ' the physical page size follows from width divided by XDPI.
                        img1.SetResolution(Config.XDPI, Config.YDPI)
                        img1.Save(PICpath, myJpgEncoder, EncoderP)
                    End Using

                    Dim byteImg() As Byte
                    byteImg = System.Text.Encoding.GetEncoding("gb2312").GetBytes(PICpath)
                    ' The temp file is deleted right after this call, so pdf_addPage has to finish
                    ' reading the file before returning.
                    pdf_addPage(byteImg)
                    File.Delete(PICpath)
                    img1.Dispose()
                    img.Dispose()
                Else
                    Dim byteImg() As Byte
                    byteImg = System.Text.Encoding.GetEncoding("gb2312").GetBytes(listPaths(idx))
                    pdf_addPage(byteImg)
                End If
            End If
        Next
        ' The document is written first and encrypted afterwards, because PdfEncrypt works on the
        ' finished file at pdfFile.
        pdf_save(byte_file)
        PdfEncrypt(pdfFile)
        ' When the keep-sources box is unchecked, the source images are deleted from disk once
        ' they are in the PDF. The list-clearing handler is then invoked directly with no sender.
        If Not CheckBox保留素材.Checked Then
            For idx = 0 To listPaths.Count - 1 Step 1
                File.Delete(listPaths(idx))
            Next
        End If
        If Not CheckBox保留素材.Checked Then
            删除ToolStripMenuItem1_Click(Nothing, Nothing)
        End If

        ' Index 0 gives simplified Chinese, 1 traditional Chinese and 2 English. Any other
        ' selection shows no message.
        If ComboBox语言.SelectedIndex = 0 Then
            MsgBox("合并完成！文件位置：" + pdfFile)
        ElseIf ComboBox语言.SelectedIndex = 1 Then
            MsgBox("合併完成！文件位置：" + pdfFile)
        ElseIf ComboBox语言.SelectedIndex = 2 Then
            MsgBox("File location：" + pdfFile)
        End If
    End Sub

    ''' <summary>
    ''' Works the same way as 导出多页PDF函数, except the caller supplies the file base name instead of a
    ''' timestamp. The same name given twice targets the same path.
    ''' </summary>
    Private Sub 导出多页PDF函数Name(ByVal listPaths As List(Of String), ByVal str1 As String)
        '导出PDF
        Dim pdfFile As String = TextBox文件目录.Text + "\"
        pdfFile += str1 + ".pdf"
        Dim byte_file() As Byte = System.Text.Encoding.GetEncoding("gb2312").GetBytes(pdfFile)

        ' Same init → addPage → save sequence as above. The exporters share that outside document
        ' and must not overlap.
        pdf_init()
        '增加页
        Dim jpegnum As Int32 = (listPaths.Count - 1)
        For idx = 0 To jpegnum Step 1
            If File.Exists(listPaths(idx)) Then
                If Not Microsoft.VisualBasic.Right(listPaths(idx), 3) = "jpg" Then '将tif.pdf.bmp都转化为jpg在保存PDF，
                    Dim PICpath As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) + "\tempxx.jpg"
                    Dim fs As New System.IO.FileStream(listPaths(idx), System.IO.FileMode.Open, System.IO.FileAccess.Read)
                    Dim img As Bitmap = Bitmap.FromStream(fs, False)
                    ' Here the stream is closed before the bitmap is redrawn, whereas the
                    ' timestamp variant closes it after drawing.
                    fs.Flush()
                    fs.Close()
                    Dim img1 As New Bitmap(img.Width, img.Height) '定位图片放置的大小   
                    Using g As Graphics = Graphics.FromImage(img1)
                        g.DrawImage(img, 0, 0, img.Width, img.Height)
                        ' 调用 Save 时，传给它要使用的 JPEG 编码器的 Clsid  
                        Dim myJpgEncoder As ImageCodecInfo = Nothing

                        Dim array As ImageCodecInfo() = ImageCodecInfo.GetImageEncoders()

                        ' Create an EncoderParameters object.  
                        ' An EncoderParameters object has an array of EncoderParameter  
                        ' objects. In this case, there is only one  
                        ' EncoderParameter object in the array.  
                        Dim EncoderP As New EncoderParameters()
                        EncoderP.Param(0) = New EncoderParameter(System.Drawing.Imaging.Encoder.Quality, Config.图像质量)

                        Dim iimcd As ImageCodecInfo

                        '从数组的开头一直搜到末尾  
                        For Each iimcd In array
                            If iimcd.MimeType = "image/jpeg" Then
                                myJpgEncoder = iimcd
                            End If
                        Next

                        img1.SetResolution(Config.XDPI, Config.YDPI)
                        img1.Save(PICpath, myJpgEncoder, EncoderP)
                    End Using

                    Dim byteImg() As Byte
                    byteImg = System.Text.Encoding.GetEncoding("gb2312").GetBytes(PICpath)
                    pdf_addPage(byteImg)
                    File.Delete(PICpath)
                    img1.Dispose()
                    img.Dispose()
                Else
                    Dim byteImg() As Byte
                    byteImg = System.Text.Encoding.GetEncoding("gb2312").GetBytes(listPaths(idx))
                    pdf_addPage(byteImg)
                End If
            End If
        Next
        pdf_save(byte_file)
        PdfEncrypt(pdfFile)
        If Not CheckBox保留素材.Checked Then
            For idx = 0 To listPaths.Count - 1 Step 1
                File.Delete(listPaths(idx))
            Next
        End If
        If Not CheckBox保留素材.Checked Then
            删除ToolStripMenuItem1_Click(Nothing, Nothing)
        End If

        If ComboBox语言.SelectedIndex = 0 Then
            MsgBox("合并完成！文件位置：" + pdfFile)
        ElseIf ComboBox语言.SelectedIndex = 1 Then
            MsgBox("合併完成！文件位置：" + pdfFile)
        ElseIf ComboBox语言.SelectedIndex = 2 Then
            MsgBox("File location：" + pdfFile)
        End If
    End Sub

    ''' <summary>
    ''' Places the selected files, not their names as text, on the clipboard so they can be pasted
    ''' into a file manager.
    ''' </summary>
    Private Sub 复制ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 复制ToolStripMenuItem.Click
        If Me.ListView1.SelectedItems.Count < 1 Then Exit Sub
        ' Clears the clipboard before building the file drop list.
        System.Windows.Forms.Clipboard.SetDataObject(DBNull.Value)
        Dim item As ListViewItem
        ' The String array is sized exactly to the selection, and idx fills it in selection order.
        Dim FileName As Array = Array.CreateInstance(System.Type.GetType("System.String"), Me.ListView1.SelectedItems.Count)
        Dim idx As Integer = 0

        For Each item In Me.ListView1.SelectedItems

            ' A file drop list of the selected paths lets a file manager paste the files
            ' themselves. item.Name holds the full saved path.
            FileName.SetValue(item.Name, idx)
            idx += 1
        Next item
        ' Passing True asks Windows Forms to keep the data on the clipboard after the application
        ' exits.
        System.Windows.Forms.Clipboard.SetDataObject(New System.Windows.Forms.DataObject(System.Windows.Forms.DataFormats.FileDrop, FileName), True)
    End Sub

    ''' <summary>
    ''' Called once per frame. goflag2 is False while the frame is being processed and is set True
    ''' again on every exit path, including the early returns. The size argument is not read.
    ''' </summary>
    Private Sub 副头处理(ByVal imgptr As IntPtr, ByVal size As Integer)
        goflag2 = False
        ' While Timer3切换 runs, frames are dropped entirely, with no preview and no capture.
        If Timer3切换.Enabled = True Then
            goflag2 = True
            Return
        End If
        Dim ip As IntPtr = imgptr
        If ip = IntPtr.Zero Then
            goflag2 = True
            Return
        End If

        Dim bmp As Bitmap
        ' Wraps the native buffer without copying it, so this bitmap is valid only while that
        ' buffer holds this frame. The stride of width*3 assumes packed 24-bit rows, and GDI+
        ' requires a stride that is a multiple of 4.
        bmp = New Bitmap(mySecCam.width, mySecCam.height, mySecCam.width * 3, PixelFormat.Format24bppRgb, ip)
        '拼接拍照
        If isJoinTakePhoto = True Then
            getbuf(secBuf, ip, mySecCam.width, mySecCam.height)
            If Config.颜色格式Index = 1 Then
                toGray8Bit(secBuf, mySecCam.width, mySecCam.height)
                ' The 8-bit image is built over secBuf with a stride equal to the width. The bytes
                ' must stay in secBuf as long as secIMG uses them, and the width must be a
                ' multiple of 4.
                secIMG = New Bitmap(mySecCam.width, mySecCam.height, mySecCam.width, PixelFormat.Format8bppIndexed, getptr(secBuf))
                ' An indexed bitmap maps each byte value to a colour through its palette, and
                ' GetPalette supplies that table.
                secIMG.Palette = GetPalette()
            ElseIf Config.颜色格式Index = 2 Then
                toGray8Bit(secBuf, mySecCam.width, mySecCam.height)
                ' The Otsu threshold is computed over the whole frame, from (0,0) to
                ' (width,height). The result is then used to split pixels into black and white.
                Dim d As Integer = otsu(secBuf, mySecCam.width, mySecCam.height, 0, 0, mySecCam.width, mySecCam.height)
                toBlackWhite8Bit(secBuf, mySecCam.width, mySecCam.height, d)
                secIMG = New Bitmap(mySecCam.width, mySecCam.height, mySecCam.width, PixelFormat.Format8bppIndexed, getptr(secBuf))
                secIMG.Palette = GetPalette()
            Else
                secIMG = New Bitmap(bmp.Width, bmp.Height)
                Dim g As Graphics = Graphics.FromImage(secIMG)
                g.DrawImage(bmp, 0, 0)
                g.Dispose()
            End If
            isJoinTakePhoto = False
            isGetBmp = True
        End If
        ' A normal capture takes a colour deep copy into secIMG and the raw bytes into secBuf. The
        ' rest of the work runs on a new thread, so this frame callback returns quickly.
        If isGetSecBmp = True Then
            '深复制internal
            secIMG = New Bitmap(bmp.Width, bmp.Height)
            Dim g As Graphics = Graphics.FromImage(secIMG)
            g.DrawImage(bmp, 0, 0)
            g.Dispose()

            isGetSecBmp = False
            '灰度化前处理
            getbuf(secBuf, ip, mySecCam.width, mySecCam.height)

            Dim newTIPic As New Thread(New ThreadStart(AddressOf Me.SecCamTakePhoto))
            newTIPic.Start()
        End If
        If Not bmp Is Nothing Then
            ' Draws the frame scaled to the panel through CreateGraphics. Nothing is kept, so a
            ' repaint of Panel10 erases it until the next frame arrives.
            Using pg As Graphics = Panel10.CreateGraphics
                pg.DrawImage(bmp, 0, 0, Panel10.Width, Panel10.Height)
            End Using
            ' Disposing the wrapper releases only the Bitmap object. The native buffer it pointed
            ' to is not owned here.
            bmp.Dispose()
            bmp = Nothing
        End If
        goflag2 = True
    End Sub
    ''' <summary>
    ''' Saves one secondary-camera still. It starts from the colour secIMG, or rebuilds grayscale or
    ''' black-and-white from secBuf, optionally watermarks it, and then writes it with the
    ''' configured name and format.
    ''' </summary>
    Private Sub 副头拍照()
        Dim CAM2_img As Bitmap = secIMG

        If Config.颜色格式Index = 1 Then
            toGray8Bit(secBuf, mySecCam.width, mySecCam.height)
            Dim img As New Bitmap(mySecCam.width, mySecCam.height, mySecCam.width, PixelFormat.Format8bppIndexed, getptr(secBuf))
            img.Palette = GetPalette()
            ' For indexed modes, the image taken from secBuf replaces the colour capture.
            CAM2_img = img.Clone
        ElseIf Config.颜色格式Index = 2 Then
            toGray8Bit(secBuf, mySecCam.width, mySecCam.height)
            Dim d As Integer = otsu(secBuf, mySecCam.width, mySecCam.height, 0, 0, mySecCam.width, mySecCam.height)
            toBlackWhite8Bit(secBuf, mySecCam.width, mySecCam.height, d)
            Dim img As New Bitmap(mySecCam.width, mySecCam.height, mySecCam.width, PixelFormat.Format8bppIndexed, getptr(secBuf))
            img.Palette = GetPalette()
            CAM2_img = img.Clone
        End If
        If myMainCam.isWaterMark = True Then
            CAM2_img = ConfigWaterMark(CAM2_img)
        End If

        Dim suffix As String = GetSuffix()

        Dim PicPath As String = ""
        Dim PatchStr As String = ""
        Dim filename As String = ""

        ' Naming modes work as follows. Mode 1 joins the rule and the suffix, so rule "A" with
        ' suffix "3" gives "A_3", and an empty rule gives just the suffix. Modes 2, 3 and 6 use a
        ' timestamp. Mode 4 asks the user. Mode 5 puts a timestamp inside a date subfolder. Any
        ' other value leaves the name empty.
        If Config.命名方式 = 1 Then
            If Config.命名规则 = "" Then
                filename = suffix
            Else
                filename = Config.命名规则 + "_" + suffix

            End If
        ElseIf Config.命名方式 = 2 Then
            filename = Format(Now, "yyyyMMddHHmmssff")
        ElseIf Config.命名方式 = 3 Or Config.命名方式 = 6 Then

            filename = Format(Now, "yyyyMMddHHmmssff")
        ElseIf Config.命名方式 = 4 Then '用户命名

            ' The name dialog is not shown while WiseShoot or TimingShot is visible. In that case
            ' the name from the last dialog entry is reused, and an empty entry falls back to a
            ' timestamp.
            If (Not WiseShoot.Visible) And (Not TimingShot.Visible) Then
                InputFileNameSec.ShowDialog() 'show的方式弹出,编译不过 
            End If
            filename = InputFileNameSec.FileNameStr
            If filename = "" Then
                filename = Format(Now, "yyyyMMddHHmmssff")
            End If
        ElseIf Config.命名方式 = 5 Then '按日期存储
            ' The date folder is created under the output directory before its name becomes part
            ' of filename, so the save path can resolve.
            Dim mPatchStr As String = Me.TextBox文件目录.Text & "\" & 当前日期
            If Dir(mPatchStr, FileAttribute.Directory) = "" Then
                MkDir(mPatchStr)
            End If
            filename = 当前日期 + "\" + Format(Now, "yyyyMMddHHmmssff")

        End If
        Dim DefineFilePath As String = ""
        ' When the custom-folder option is on with a non-empty name, "\name" is inserted between
        ' the output directory and the file name for every format, and the folder is created if it
        ' is missing.
        If CheckBox定义文件夹.Checked Then
            Dim defineFileStr As String = TextBox定义文件夹.Text
            If (defineFileStr.Length > 0) Then
                PatchStr = "\" + defineFileStr
                Dim PatchStr1 As String = Me.TextBox文件目录.Text & PatchStr
                If Dir(PatchStr1, FileAttribute.Directory) = "" Then
                    MkDir(PatchStr1)
                End If
                DefineFilePath = PatchStr
            End If
        End If
        '如果存在跳转目录和定位目录，优先跳转目录
        If CAM2_img IsNot Nothing Then
            ' The 140 DPI value applies to the image handed to multiPDFpPro. Each format branch
            ' below resets the DPI from configuration before writing.
            CAM2_img.SetResolution(140.0, 140.0)
        End If
        multiPDFpPro(filename, CAM2_img)
        ' In multi-page PDF mode without keeping sources, the capture goes only to multiPDFpPro.
        ' No separate file or list entry is made.
        If CheckBox保留素材.Checked = False And multiPDFCombine = True Then '仅考虑多页
            CAM2_img.Dispose()
            CAM1_img.Dispose()
            Exit Sub
        End If
        ' File type index: 0 is bmp, 1 jpg, 2 tif, 3 pdf, 4 png, 5 gif. In every branch an
        ' existing file at the target path aborts the capture instead of overwriting it.
        If ComboBox文件类型.SelectedIndex = 1 Then
            filename += ".jpg"
            PicPath = TextBox文件目录.Text + DefineFilePath + "\" + filename
            Dim PicExists As Boolean = CheckFileExists(PicPath)
            If PicExists Then
                If ComboBox语言.SelectedIndex = 0 Then
                    MsgBox("拍照失败,图片已存在!")
                ElseIf ComboBox语言.SelectedIndex = 1 Then
                    MsgBox("拍照失敗,圖片已存在!")
                ElseIf ComboBox语言.SelectedIndex = 2 Then
                    MsgBox("Failed to take a picture, the picture already exists!")
                End If
                CAM2_img.Dispose()
                Exit Sub
            End If

            CAM2_img.SetResolution(Config.XDPI, Config.YDPI)
            CAM2_img.Save(PicPath, ImageFormat.Jpeg)
        ElseIf ComboBox文件类型.SelectedIndex = 0 Then
            filename += ".bmp"
            PicPath = TextBox文件目录.Text + DefineFilePath + "\" + filename
            Dim PicExists As Boolean = CheckFileExists(PicPath)
            If PicExists Then
                If ComboBox语言.SelectedIndex = 0 Then
                    MsgBox("拍照失败,图片已存在!")
                ElseIf ComboBox语言.SelectedIndex = 1 Then
                    MsgBox("拍照失敗,圖片已存在!")
                ElseIf ComboBox语言.SelectedIndex = 2 Then
                    MsgBox("Failed to take a picture, the picture already exists!")
                End If
                CAM2_img.Dispose()
                Exit Sub
            End If
            CAM2_img.SetResolution(Config.XDPI, Config.YDPI)
            CAM2_img.Save(PicPath, ImageFormat.Bmp)
        ElseIf ComboBox文件类型.SelectedIndex = 2 Then
            filename += ".tif"
            PicPath = TextBox文件目录.Text + DefineFilePath + "\" + filename
            Dim PicExists As Boolean = CheckFileExists(PicPath)

            If PicExists Then
                If ComboBox语言.SelectedIndex = 0 Then
                    MsgBox("拍照失败,图片已存在!")
                ElseIf ComboBox语言.SelectedIndex = 1 Then
                    MsgBox("拍照失敗,圖片已存在!")
                ElseIf ComboBox语言.SelectedIndex = 2 Then
                    MsgBox("Failed to take a picture, the picture already exists!")
                End If
                CAM2_img.Dispose()
                Exit Sub
            End If

            CAM2_img.SetResolution(Config.XDPI, Config.YDPI)
            CAM2_img.Save(PicPath, ImageFormat.Tiff)
        ElseIf ComboBox文件类型.SelectedIndex = 3 Then
            filename += ".pdf"
            PicPath = TextBox文件目录.Text + DefineFilePath + "\" + filename
            Dim PicExists As Boolean = CheckFileExists(PicPath)

            If PicExists Then
                If ComboBox语言.SelectedIndex = 0 Then
                    MsgBox("拍照失败,图片已存在!")
                ElseIf ComboBox语言.SelectedIndex = 1 Then
                    MsgBox("拍照失敗,圖片已存在!")
                ElseIf ComboBox语言.SelectedIndex = 2 Then
                    MsgBox("Failed to take a picture, the picture already exists!")
                End If
                CAM2_img.Dispose()
                Exit Sub
            End If
            导出PDF函数(PicPath, CAM2_img)
            PdfEncrypt(PicPath)
        ElseIf ComboBox文件类型.SelectedIndex = 4 Then
            filename += ".png"
            PicPath = TextBox文件目录.Text + DefineFilePath + "\" + filename
            Dim PicExists As Boolean = CheckFileExists(PicPath)

            If PicExists Then
                If ComboBox语言.SelectedIndex = 0 Then
                    MsgBox("拍照失败,图片已存在!")
                ElseIf ComboBox语言.SelectedIndex = 1 Then
                    MsgBox("拍照失敗,圖片已存在!")
                ElseIf ComboBox语言.SelectedIndex = 2 Then
                    MsgBox("Failed to take a picture, the picture already exists!")
                End If
                CAM2_img.Dispose()
                Exit Sub
            End If
            CAM2_img.SetResolution(Config.XDPI, Config.YDPI)
            CAM2_img.Save(PicPath, ImageFormat.Png)

        ElseIf ComboBox文件类型.SelectedIndex = 5 Then
            filename += ".gif"
            PicPath = TextBox文件目录.Text + DefineFilePath + "\" + filename
            Dim PicExists As Boolean = CheckFileExists(PicPath)
            If PicExists Then
                If ComboBox语言.SelectedIndex = 0 Then
                    MsgBox("拍照失败,图片已存在!")
                ElseIf ComboBox语言.SelectedIndex = 1 Then
                    MsgBox("拍照失敗,圖片已存在!")
                ElseIf ComboBox语言.SelectedIndex = 2 Then
                    MsgBox("Failed to take a picture, the picture already exists!")
                End If
                CAM2_img.Dispose()
                Exit Sub
            End If
            CAM2_img.SetResolution(Config.XDPI, Config.YDPI)
            CAM2_img.Save(PicPath, ImageFormat.Gif)
        End If
        ' The thumbnail's image index equals the item count before adding, which matches the
        ' position of the image just added to ImageList1 as long as both grow together. The item
        ' Name holds the full path that the copy handler reads.
        Try
            Dim img As Bitmap = GenThumbnail(CAM2_img)
            Me.ImageList1.Images.Add(img)
            ' In date mode the list caption is taken from BarCodeStr with the date-folder prefix
            ' removed.
            If (Config.命名方式 = 5) Then
                filename = Replace(BarCodeStr, 当前日期 + "\", "")
            End If
            ListView1.Items.Add(filename, Me.ListView1.Items.Count)
            ListView1.Items(Me.ListView1.Items.Count - 1).Name = PicPath
            ListView1.Items(Me.ListView1.Items.Count - 1).EnsureVisible()
            ' The suffix advances only after the item is listed. Any exception in this block is
            ' swallowed, so the file stays saved but the suffix does not advance.
            UpdateSuffix()
        Catch ex As Exception
        End Try

        CAM2_img.Dispose()
    End Sub
    ''' <summary>
    ''' Adapts the frame callback to an EventHandler signature and always processes bufo2. The size
    ''' argument is not used.
    ''' </summary>
    Public Sub 副头数据处理(ByVal sender As Object, ByVal e As System.EventArgs)
        副头处理(bufo2, 0)
    End Sub


    ''' <summary>
    ''' Counts shots and keeps a private copy of each in oneBmp to fourBmp, disposing any older copy
    ''' first. When the count reaches mergeCount (2 or 4), it enables Timer图像合并 and resets the
    ''' count. For any other mergeCount the count never resets here, and shots past the fourth are
    ''' ignored.
    ''' </summary>
    Public Sub 合并拍照(ByVal bm As Bitmap)
        takePhotoCount = takePhotoCount + 1
        ' Black-edge filling runs only when configuration enables it and auto-deskew is checked,
        ' and it replaces bm before copying.
        If Config.是否黑边补白 = 1 And CheckBox自动纠偏.Checked = True Then
            bm = 纠边黑边补白(bm)
        End If
        If takePhotoCount = 1 Then
            If oneBmp IsNot Nothing Then
                oneBmp.Dispose()
            End If
            oneBmp = New Bitmap(bm.Width, bm.Height)
            Dim g As Graphics = Graphics.FromImage(oneBmp)
            g.DrawImage(bm, 0, 0)
            g.Dispose()

            ' In ID-card mode, the first shot becomes the front image, the back slot is cleared,
            ' and the prompt asks for the reverse side.
            If CheckBox身份证.Checked = True Then
                ShenFenZheng.PictureBox1.BackgroundImage = oneBmp
                ShenFenZheng.PictureBox2.BackgroundImage = Nothing
                If ComboBox语言.SelectedIndex = 0 Then
                    ShenFenZheng.Label身份证.Text = "请拍摄身份证反面"
                ElseIf ComboBox语言.SelectedIndex = 1 Then
                    ShenFenZheng.Label身份证.Text = "請拍攝身份證反面"
                ElseIf ComboBox语言.SelectedIndex = 2 Then
                    ShenFenZheng.Label身份证.Text = "The back side"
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
            If CheckBox身份证.Checked = True Then
                ShenFenZheng.PictureBox2.BackgroundImage = twoBmp
            Else
                ImagesJoin.PictureBox1.BackgroundImage = twoBmp
                ImagesJoin.Label1.Text = "2"
            End If
            ' Two-shot merge: the timer starts the merge of oneBmp and twoBmp, and resetting the
            ' count makes the next shot start a new pair.
            If mergeCount = 2 Then
                If CheckBox图像合并.Checked = True Then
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
            ' Four-shot merge: it triggers only after the fourth stored image.
            If mergeCount = 4 Then

                ImagesJoin.Label1.Text = "4 "
                Timer图像合并.Enabled = True
                takePhotoCount = 0
            End If

        End If

    End Sub
End Class
