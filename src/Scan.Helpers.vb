' Helpers for the scanner form, sharing fields with the rest of the partial class Scan. jiupian
' turns the corner points found by jiupian5_sub into image coordinates, in return_val, myCamVal
' and pVal. getCutParameter reduces one quadrilateral of those points to a bounding box, a tilt
' angle and a width and height. GetData_fast and GetQRString feed packed pixel bytes to QrCodeRead
' and log the decoded text. AfterLabelEdit and MouseMove share mIndex, oldFilenName and
' CharIsNormal to rename files and restore a rejected name. multiPDFpPro stages multi-page PDF
' pages as numbered JPEG files, counted by thePdfCount.
Imports System.IO
Imports System
Imports System.Drawing
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Math
Imports System.Drawing.Imaging
Imports NPOI.HSSF.UserModel
Imports NPOI.HSSF.Util

Partial Public Class Scan
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Reads one quadrilateral of four (x, y) corners from an 8-value window of buf and sets x_min,
    ''' x_max, y_min, y_max and 角度. last_w and last_h are taken from the same window of pVal, not of
    ''' buf.
    ''' </summary>
    Private Sub getCutParameter(buf As Int32(), num As Int32)
        Dim bias As Int32 = 0
        ' num 1 to 5 picks one of five consecutive windows. For example, num 3 gives bias 16, so
        ' the corners are buf(16) to buf(23). Any other num falls back to the first window.
        Select Case num
            Case 1
                bias = 0
            Case 2
                bias = 8
            Case 3
                bias = 16
            Case 4
                bias = 24
            Case 5
                bias = 32
            Case Else
                bias = 0
        End Select
        Dim i As Int32
        Dim temp As Int32

        temp = buf(0 + bias)
        ' Even offsets hold x values and odd offsets hold y values. temp starts at the window's
        ' first value and the test uses >=, so the first pass always assigns x_min; the same holds
        ' for the other three bounds.
        For i = 0 + bias To 7 + bias Step 2
            If (temp >= buf(i)) Then
                temp = buf(i)
                x_min = temp
            End If
        Next

        temp = buf(0 + bias)
        For i = 0 + bias To 7 + bias Step 2
            If (temp <= buf(i)) Then
                temp = buf(i)
                x_max = temp
            End If
        Next

        temp = buf(1 + bias)
        For i = 1 + bias To 7 + bias Step 2
            If (temp >= buf(i)) Then
                temp = buf(i)
                y_min = temp
            End If
        Next

        temp = buf(1 + bias)
        For i = 1 + bias To 7 + bias Step 2
            If (temp <= buf(i)) Then
                temp = buf(i)
                y_max = temp
            End If
        Next

        Dim y_now_num As Int32
        ' The tilt is taken from the edge running from corner 0 to corner 1: dy = y0 - y1 and dx =
        ' x1 - x0. The / operator on Int32 yields a Double. Example: corner 0 at (0,100) and
        ' corner 1 at (200,90) give Atan(10/200) = 0.04996 rad, which is about 2.86 degrees.
        y_now_num = buf(1 + bias) - buf(3 + bias)
        Dim x_now_num As Int32
        x_now_num = buf(2 + bias) - buf(0 + bias)
        角度 = Math.Atan(y_now_num / x_now_num)
        角度 = (角度 * 180) / 3.14

        ' Atan yields about -90 to 90, so negative tilts take this branch. Width is the length of
        ' corner 0 to corner 1 and height is the length of corner 0 to corner 3, rounded. Example:
        ' (0,0) to (300,40) gives Sqrt(90000+1600) = 302.65, which rounds to 303. Above 45 degrees
        ' the two lengths swap roles.
        If 角度 <= 45 Then
            last_w = System.Math.Round(System.Math.Sqrt(System.Math.Abs(pVal(3 + bias) - pVal(1 + bias)) ^ 2 + System.Math.Abs(pVal(2 + bias) - pVal(0 + bias)) ^ 2))
            last_h = System.Math.Round(System.Math.Sqrt(System.Math.Abs(pVal(7 + bias) - pVal(1 + bias)) ^ 2 + System.Math.Abs(pVal(6 + bias) - pVal(0 + bias)) ^ 2))
        Else
            last_h = System.Math.Round(System.Math.Sqrt(System.Math.Abs(pVal(3 + bias) - pVal(1 + bias)) ^ 2 + System.Math.Abs(pVal(2 + bias) - pVal(0 + bias)) ^ 2))
            last_w = System.Math.Round(System.Math.Sqrt(System.Math.Abs(pVal(7 + bias) - pVal(1 + bias)) ^ 2 + System.Math.Abs(pVal(6 + bias) - pVal(0 + bias)) ^ 2))
        End If
        ' Steep tilts are shifted so that 60 becomes 330.
        If 角度 > 45 Then
            角度 = 角度 + 270
        End If
    End Sub

    ''' <summary>
    ''' Copies the image's pixels into ibuf as packed 3-byte groups. buf refers to the same array as
    ''' ibuf, so the writes reach the caller's array.
    ''' </summary>
    Private Sub GetData_fast(ByVal inputImage As Image, ibuf() As Byte)
        Dim buf() As Byte = ibuf
        Dim bmp As New System.Drawing.Bitmap(inputImage)
        Dim w As Integer = bmp.Width
        Dim h As Integer = bmp.Height
        Dim rect As New Rectangle(0, 0, w, h)
        Dim data As System.Drawing.Imaging.BitmapData
        data = bmp.LockBits(rect, System.Drawing.Imaging.ImageLockMode.ReadWrite, bmp.PixelFormat)
        Dim ptr As IntPtr = data.Scan0
        ' Stride times h covers every row, including any padding. The loop steps four bytes per
        ' pixel and keeps the first three in memory order, dropping the fourth. For a 32-bit
        ' bitmap that is w*h groups, so the buffer needs at least w*h*3 bytes.
        Dim bytes As Int32 = data.Stride * h
        Dim Rgbbuf((bytes) - 1) As Byte
        System.Runtime.InteropServices.Marshal.Copy(ptr, Rgbbuf, 0, bytes)
        Dim t As Int32
        t = 0
        For i = 0 To Rgbbuf.Length - 4 Step 4
            buf(t * 3) = Rgbbuf(i)
            buf(t * 3 + 1) = Rgbbuf(i + 1)
            buf(t * 3 + 2) = Rgbbuf(i + 2)
            t = t + 1
        Next
        ' The bits are unlocked before the copy is disposed. The lock was only needed while the
        ' bytes were copied out.
        bmp.UnlockBits(data)
        bmp.Dispose()
        ibuf = buf
    End Sub
    ''' <summary>
    ''' Builds a grey ramp in which index i maps to the colour (i,i,i). ColorPalette has no public
    ''' constructor, so the palette is borrowed from a throwaway 1×1 8-bit indexed bitmap.
    ''' </summary>
    Private Function GetPalette() As System.Drawing.Imaging.ColorPalette
        Dim bmp As New Bitmap(1, 1, Imaging.PixelFormat.Format8bppIndexed)
        Dim pal As Imaging.ColorPalette = bmp.Palette
        Dim i As Int32
        For i = 0 To 255
            pal.Entries(i) = System.Drawing.Color.FromArgb(i, i, i)
        Next
        Return pal
    End Function
    ''' <summary>
    ''' Decodes a QR code in the bitmap. It packs the pixels, lets QrCodeRead fill a zero-terminated
    ''' byte buffer, and returns the text decoded as GB2312 or an empty string.
    ''' </summary>
    Public Function GetQRString(inputImage As Bitmap) As String
        Dim Strlen As Int32 = 0
        Dim st As String = ""
        ' The buffer holds 2049 bytes, but only the first 2048 are scanned for the terminating
        ' zero.
        Dim data(2048) As Byte
        Dim m_CamVal(inputImage.Width * inputImage.Height * 3) As Byte
        GetData_fast(inputImage, m_CamVal)
        QrCodeRead(m_CamVal, inputImage.Width, inputImage.Height, data)
        Dim i As Int32
        ' Strlen stays 0 when the first byte is zero or when no zero appears within 2048 bytes. In
        ' both cases an empty string is returned and nothing is logged.
        For i = 0 To 2047
            If data(i) <> 0 Then
            Else
                Strlen = i
                Exit For
            End If
        Next
        If Strlen > 0 Then
            Dim m As Byte()
            m = New Byte(Strlen - 1) {}
            For i = 0 To Strlen - 1
                m(i) = data(i)
            Next
            st = Encoding.GetEncoding("gb2312").GetString(m)
            ' Each decoded code is appended to Qrcode.txt with a timestamp in 12-hour hh form,
            ' followed by a blank line. The Desktop folder is made first when the home has none.
            Directory.CreateDirectory(System.Environment.GetFolderPath(Environment.SpecialFolder.Desktop))
            Dim sw As System.IO.StreamWriter = File.AppendText(System.Environment.GetFolderPath(Environment.SpecialFolder.Desktop) & "\\" & "Qrcode.txt")
            Dim dtNow As DateTime = System.DateTime.Now
            sw.Write(dtNow.ToString("yyyy-MM-dd hh:mm:ss") + vbNewLine & st & vbNewLine & vbNewLine)
            sw.Close()
        End If
        ' The large pixel and result buffers are shrunk to one element before returning.
        ReDim m_CamVal(0)
        ReDim data(0)
        Return st
    End Function
    ''' <summary>
    ''' Builds the numeric file-name suffix from Config.命名后缀.
    ''' </summary>
    Public Function GetSuffix() As String
        Dim st As String = ""
        Dim num As Int32
        ' Val reads the leading number of the setting. Storing that value in Int32 rounds it, and
        ' assigning num to st gives its decimal text.
        num = Val(Config.命名后缀)
        st = num
        ' In naming mode 1 the number is left-padded with zeros up to the text length of
        ' TextBox后缀, for lengths 2 to 7. Example: with length 4, 7 becomes "0007" and 42 becomes
        ' "0042". A number with at least as many digits as the length, or one at or below zero,
        ' stays unpadded. Lengths above 7 also leave it unpadded.
        If Config.命名方式 = 1 Then
            If Me.TextBox后缀.Text.Length = 1 Then
                st = num
            End If
            If Me.TextBox后缀.Text.Length = 2 Then
                If num > 0 Then
                    If num < 10 Then
                        st = "0" & num
                    End If
                End If
            End If
            If Me.TextBox后缀.Text.Length = 3 Then
                If num > 0 Then
                    If num < 10 Then
                        st = "00" & num
                    End If
                    If num >= 10 Then
                        If num < 100 Then
                            st = "0" & num
                        End If
                    End If
                End If
            End If
            If Me.TextBox后缀.Text.Length = 4 Then
                If num > 0 Then
                    If num < 10 Then
                        st = "000" & num
                    End If
                    If num >= 10 Then
                        If num < 100 Then
                            st = "00" & num
                        End If
                    End If
                    If num >= 100 Then
                        If num < 1000 Then
                            st = "0" & num
                        End If
                    End If
                End If
            End If
            If Me.TextBox后缀.Text.Length = 5 Then
                If num > 0 Then
                    If num < 10 Then
                        st = "0000" & num
                    End If
                    If num >= 10 Then
                        If num < 100 Then
                            st = "000" & num
                        End If
                    End If
                    If num >= 100 Then
                        If num < 1000 Then
                            st = "00" & num
                        End If
                    End If
                    If num >= 1000 Then
                        If num < 10000 Then
                            st = "0" & num
                        End If
                    End If
                End If
            End If
            If Me.TextBox后缀.Text.Length = 6 Then
                If num > 0 Then
                    If num < 10 Then
                        st = "00000" & num
                    End If
                    If num >= 10 Then
                        If num < 100 Then
                            st = "0000" & num
                        End If
                    End If
                    If num >= 100 Then
                        If num < 1000 Then
                            st = "000" & num
                        End If
                    End If
                    If num >= 1000 Then
                        If num < 10000 Then
                            st = "00" & num
                        End If
                    End If
                    If num >= 10000 Then
                        If num < 100000 Then
                            st = "0" & num
                        End If
                    End If
                End If
            End If
            If Me.TextBox后缀.Text.Length = 7 Then
                If num > 0 Then
                    If num < 10 Then
                        st = "000000" & num
                    End If
                    If num >= 10 Then
                        If num < 100 Then
                            st = "00000" & num
                        End If
                    End If
                    If num >= 100 Then
                        If num < 1000 Then
                            st = "0000" & num
                        End If
                    End If
                    If num >= 1000 Then
                        If num < 10000 Then
                            st = "000" & num
                        End If
                    End If
                    If num >= 10000 Then
                        If num < 100000 Then
                            st = "00" & num
                        End If
                    End If
                    If num >= 100000 Then
                        If num < 1000000 Then
                            st = "0" & num
                        End If
                    End If
                End If
            End If
        End If
        Return st
    End Function

    '文件重命名
    Private Sub ListView1_AfterLabelEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.LabelEditEventArgs) Handles ListView1.AfterLabelEdit
        ' Mono's label editor keeps the line break of the Enter that ends the edit: it is dropped,
        ' and the item text is set below from the name without it.
        newFilenName = Replace(e.Label, vbLf, "")
        ' Cancelling the edit keeps the control from applying the typed label itself. The item
        ' text changes only after a successful rename.
        e.CancelEdit = True
        ListView1.LabelEdit = False
        ' An unchanged name, or no label at all, ends here and leaves the file and the rename
        ' state alone.
        If newFilenName Is Nothing OrElse newFilenName = ListView1.Items(e.Item).Text Then
            Exit Sub
        End If
        ' The item edited (through 重命名 or straight in the list) gives the index, the old name and
        ' the folder up to its last "\" or "/".
        mIndex = e.Item
        oldFilenName = ListView1.Items(mIndex).Text
        renameFolder = Microsoft.VisualBasic.Left(ListView1.Items(mIndex).Name, ListView1.Items(mIndex).Name.LastIndexOfAny({"\"c, "/"c}) + 1)
        ' Any character from the listed set clears CharIsNormal. Only MouseMove sets the flag
        ' back, so until the mouse moves over the list, later renames are skipped as well.
        If InStr(newFilenName, "?") > 0 Or InStr(newFilenName, "\") > 0 Or InStr(newFilenName, "/") > 0 Or InStr(newFilenName, "*") > 0 Or InStr(newFilenName, "|") > 0 Or InStr(newFilenName, "<") > 0 Or InStr(newFilenName, ">") > 0 Or InStr(newFilenName, ":") > 0 Then
            CharIsNormal = False
        End If
        If CharIsNormal Then
            ' Only an existing file blocks the rename. Otherwise the file is moved within its
            ' folder, and the item's Name keeps the full new path.
            If Not File.Exists(renameFolder & newFilenName) Then
                FileSystem.Rename(renameFolder & oldFilenName, renameFolder & newFilenName)
                ListView1.Items(mIndex).Name = renameFolder & newFilenName
                ListView1.Items(mIndex).Text = newFilenName
            Else
                ' Language indexes 0 to 7 each get a message. Any other index shows nothing, but
                ' CharIsNormal is still cleared, so the old name is restored on the next mouse
                ' move.
                If ComboBox语言.SelectedIndex = 0 Then
                    MsgBox("文件已存在，请重新命名")
                ElseIf ComboBox语言.SelectedIndex = 1 Then
                    MsgBox("文件已存在,請重新命名")
                ElseIf ComboBox语言.SelectedIndex = 2 Then
                    MsgBox("File already exists, please rename")
                ElseIf ComboBox语言.SelectedIndex = 3 Then
                    MsgBox("ファイルは既に存在します。名前を変えてください。")
                ElseIf ComboBox语言.SelectedIndex = 4 Then
                    MsgBox("Le fichier existe déjà, veuillez le renommer")
                ElseIf ComboBox语言.SelectedIndex = 5 Then
                    MsgBox("Die Datei existiert bereits. Bitte benennen Sie sie um")
                ElseIf ComboBox语言.SelectedIndex = 6 Then
                    MsgBox("Il file esiste già, rinomina")
                ElseIf ComboBox语言.SelectedIndex = 7 Then
                    MsgBox("El archivo ya existe, por favor cambie el nombre")
                End If
                CharIsNormal = False
            End If
        End If
    End Sub
    Private Sub ListView1_DoubleClick(sender As Object, e As EventArgs) Handles ListView1.DoubleClick
        ' Previewing is refused while the multi-page PDF box is checked.
        If CheckBox多页PDF.Checked = True Then
            If ComboBox语言.SelectedIndex = 0 Then
                MsgBox("当前为多页PDF状态，如需预览请先停止多页PDF!")
            ElseIf ComboBox语言.SelectedIndex = 1 Then
                MsgBox("當前為多頁PDF狀態,如需預覽請先停止多頁PDF")
            ElseIf ComboBox语言.SelectedIndex = 2 Then
                MsgBox("Please stop PDF")
            ElseIf ComboBox语言.SelectedIndex = 3 Then
                MsgBox("現在は複数ページのPDF状態です。プレビューが必要なら、複数ページのPDFを停止してください。")
            ElseIf ComboBox语言.SelectedIndex = 4 Then
                MsgBox("Actuellement, il s'agit d'un pdf Multi - pages. Pour prévisualiser, veuillez arrêter le PDF Multi - pages!")
            ElseIf ComboBox语言.SelectedIndex = 5 Then
                MsgBox("Derzeit in mehrseitigem PDF-Status, wenn Sie eine Vorschau benötigen, stoppen Sie bitte Multi-Seite PDF zuerst!")
            ElseIf ComboBox语言.SelectedIndex = 6 Then
                MsgBox("Si prega di fermare PDF")
            ElseIf ComboBox语言.SelectedIndex = 7 Then
                MsgBox("Por favor, detenga PDF")
            End If
        Else
            Dim desktop As ListViewItem
            For Each desktop In ListView1.SelectedItems
                ' Each selected item's Name holds its full path. That path is opened with the
                ' shell's default handler, and the show flag 1 is SW_SHOWNORMAL.
                ShellExecute(0, "open", desktop.Name, Nothing, Nothing, 1)
            Next
        End If
    End Sub
    '文件重命名鼠标离开，还原
    Private Sub ListView1_MouseMove(sender As Object, e As MouseEventArgs) Handles ListView1.MouseMove
        ' Pairs with AfterLabelEdit: after a rejected rename, the first mouse move puts back the
        ' old text of item mIndex and re-arms the flag.
        If CharIsNormal = False Then
            ListView1.Items(mIndex).Text = oldFilenName
            CharIsNormal = True
        End If
    End Sub


    ''' <summary>
    ''' Runs corner detection on the locked pixel data at ptr and spreads the scaled results into
    ''' the shared coordinate arrays.
    ''' </summary>
    Private Sub jiupian(ptr As IntPtr, w As Int32, h As Int32)
        Dim v As Int32

        v = jiupian5_sub(ptr, jiupian_buf_tmp, return_val2, w, h, 裁边间隔, 10, 50, 40, 20)

        ' A nonzero result clears both coordinate arrays and the bounding box. myCamVal and pVal
        ' keep whatever they held before.
        If v Then
            For i = 0 To 39
                return_val2(i) = 0
                return_val(i) = 0
            Next
            x_max = 0
            x_min = 0
            y_max = 0
            y_min = 0
        Else
            ' return_val2 holds x counted from the right edge in steps of 裁边间隔, and y from the
            ' top. Example: w = 1000, step 4 and a raw x of 50 give 1000 - 200 = 800.
            For i = 0 To 9
                return_val(i * 4) = w - return_val2(i * 4) * 裁边间隔
                return_val(i * 4 + 1) = (return_val2(i * 4 + 1) * 裁边间隔)
                return_val(i * 4 + 2) = w - return_val2(i * 4 + 2) * 裁边间隔

                return_val(i * 4 + 3) = (return_val2(i * 4 + 3) * 裁边间隔)
            Next
            ' The first 8 values, which are the four corners of the first quadrilateral, also go
            ' to xxxbuf.
            If isWiseShoot Then
                For i = 0 To 1
                    xxxbuf(i * 4) = w - return_val2(i * 4) * 裁边间隔
                    xxxbuf(i * 4 + 1) = (return_val2(i * 4 + 1) * 裁边间隔)
                    xxxbuf(i * 4 + 2) = w - return_val2(i * 4 + 2) * 裁边间隔

                    xxxbuf(i * 4 + 3) = (return_val2(i * 4 + 3) * 裁边间隔)
                Next
            End If

            ' The 40 values form five quadrilaterals of four corners each, matching the five
            ' windows that getCutParameter selects with num.
            For i = 0 To 39
                myCamVal(i) = return_val(i)
            Next
            If isGetBmp = True Then
                For i = 0 To 39
                    pVal(i) = return_val(i)
                Next
            End If
            If isWiseShoot Then
                For i = 0 To 39
                    pVal(i) = return_val(i)
                Next
            End If
        End If
    End Sub

    ''' <summary>The JPEG file that holds page i (from 0) of a multi-page PDF run until it stops.</summary>
    Private Function 多页PDF页文件(ByVal i As Integer) As String
        ' Example: page 2 is written to pdf2.jpg in the Personal folder. Files from an earlier run
        ' with the same index are overwritten.
        Return System.Environment.GetFolderPath(Environment.SpecialFolder.Personal) + "\pdf" & i & ".jpg"
    End Function

    ''' <summary>
    ''' Adds one photo to a multi-page PDF run. It does nothing unless multiPDFCombine is set.
    ''' </summary>
    Public Sub multiPDFpPro(ByVal namestr As String, bm As Bitmap)
        If Me.CheckBoxPDFName.Checked = True Then
            ' With the PDF-name box checked, pdfNameStr replaces the name for every page.
            namestr = pdfNameStr
        End If
        If multiPDFCombine Then
            ' Only the first page sets multiPDFpath and adds one list entry for the whole PDF. The
            ' entry's Name is the full path.
            If thePdfCount = 0 Then
                ' With file type pdf and the material kept, the first photo's own PDF has its name.
                If ComboBox文件类型.SelectedIndex = 3 And CheckBox保留素材.Checked Then namestr = namestr & "_multi"
                multiPDFpath = Me.TextBox文件目录.Text + "\" + namestr + ".pdf"
                Dim y7 As Byte() = System.Text.Encoding.GetEncoding("gb2312").GetBytes(Me.TextBox文件目录.Text + "\" + namestr + ".pdf")
                ' Any error while adding the thumbnail or the list entry is ignored, so the page
                ' is still saved.
                Try
                    Dim newBmp_3 As Bitmap = GenThumbnail(bm)
                    ImageList1.Images.Add(newBmp_3)
                    ' The image index is the item count before the add, which points at the
                    ' thumbnail just appended when ImageList1 and the items stay the same length.
                    ListView1.Items.Add(namestr + ".pdf", ListView1.Items.Count)
                    ListView1.Items(ListView1.Items.Count - 1).Name = multiPDFpath
                    ListView1.Items(ListView1.Items.Count - 1).EnsureVisible()
                Catch ex As Exception

                End Try
            End If
            Dim tmp_file_name As String
            ' Every page is written to a JPEG file of its own. The pages go into the PDF when the run
            ' stops: a single-page PDF saved meanwhile restarts the one document of the PDF writer.
            tmp_file_name = 多页PDF页文件(thePdfCount)
            Dim myEncoderParameters = New EncoderParameters()
            myEncoderParameters.Param(0) = New EncoderParameter(System.Drawing.Imaging.Encoder.Quality, Config.图像质量)
            Dim codecs As ImageCodecInfo() = ImageCodecInfo.GetImageEncoders()
            Dim jgpEncoder As ImageCodecInfo = Nothing
            ' The last codec with the JPEG MIME type is kept. Quality comes from Config.图像质量.
            For Each codec As ImageCodecInfo In codecs
                If codec.MimeType = "image/jpeg" Then
                    jgpEncoder = codec
                End If
            Next
            ' The configured DPI is stored with the page so it travels with the JPEG file.
            bm.SetResolution(Config.XDPI, Config.YDPI)
            bm.Save(tmp_file_name, jgpEncoder, myEncoderParameters)
            ' thePdfCount is also the next page's file index, and Label12 shows the number of
            ' pages staged so far.
            thePdfCount = thePdfCount + 1
            Label12.Text = thePdfCount
        End If
    End Sub


End Class
