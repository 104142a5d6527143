' Drives the crop rectangle drawn on Panel11, prints scanned images, password-protects saved PDFs
' through Spire.Pdf, and keeps view, naming and save-folder settings. MouseUp normalises RcDraw
' and rebuilds its eight 4x4 handle rectangles. MouseDown and MouseMove then hit-test those
' handles and RcDraw in the same divided-by-4 coordinate space to choose a drag mode and a cursor.
' The radio-button handlers set print_type, and PrintPage reads it to pick one of three scaling
' modes. It prints either the single image at printpath or each selected ListView1 item on its own
' page, tracked by selectedPrintIndex. RoatL, RoatR and RealitySize adjust RoateCount, 翻转角度, 放大倍数
' and the 图片起始 offsets that describe the displayed image.
Imports System
Imports System.Net.Sockets
Imports System.IO
Imports System.Drawing
Imports System.Drawing.Image
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text
Imports System.Data.Common
Imports System.Data.SqlClient
Imports System.Data
Imports System.Security.Cryptography
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports System.Drawing.Printing

Imports Spire.Pdf
Imports Spire.Pdf.Graphics
Imports Spire.Pdf.Utilities
Imports Spire.Pdf.Security

Partial Public Class RalretraScan
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Position within ListView1.SelectedItems of the next image to print. It is zeroed at
    ''' BeginPrint and after the last page, and advanced once per printed page.
    ''' </summary>
    Private selectedPrintIndex As Integer

    ''' <summary>
    ''' Runs at the start of every print job, so a job always begins at the first selected item,
    ''' even if an earlier job ended before its last page.
    ''' </summary>
    Private Sub ResetSelectedPrintIndex(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintEventArgs) Handles PrintDocument1.BeginPrint
        selectedPrintIndex = 0
    End Sub


    ''' <summary>
    ''' Chooses what a left-button drag will do in crop mode. The click is mapped through 坐标变换 and
    ''' divided by 4, then tested against the eight handles first and the body of RcDraw last. The
    ''' result is stored in dragResize (1 to 8 for top, top-right, right, bottom-right, bottom,
    ''' bottom-left, left and top-left; 9 for a move; 0 for neither), with the start point in
    ''' Drag_X/Drag_Y.
    ''' </summary>
    Private Sub Panel11_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Panel11.MouseDown
        Dim tempx, tempy As Integer
        Panel11.Focus()
        If e.Button = MouseButtons.Left Then
            上次坐标 = e.Location
            左键按下 = True

            If isCut = True Then
                tempx = e.X
                tempy = e.Y
                坐标变换(tempx, tempy, RoateCount)
                ' Integer assignment of a Double rounds to even, so e.g. 10/4 = 2.5 gives 2 and
                ' 14/4 = 3.5 gives 4.
                tempx = tempx / 4
                tempy = tempy / 4


                ' The comparisons are strict, so a 4-wide handle at X = 48 only matches 49, 50 and
                ' 51. Handles are tested before RcDraw, so a click on a handle that overlaps the
                ' rectangle resizes rather than moves.
                If tempx > top_rec.X And tempx < top_rec.X + 4 And tempy > top_rec.Y And tempy < top_rec.Y + 4 Then

                    dragResize = 1
                    isDragRcDraw = True
                    Drag_X = tempx
                    Drag_Y = tempy

                ElseIf tempx > TopRight_rec.X And tempx < TopRight_rec.X + 4 And tempy > TopRight_rec.Y And tempy < TopRight_rec.Y + 4 Then

                    dragResize = 2
                    isDragRcDraw = True
                    Drag_X = tempx
                    Drag_Y = tempy

                ElseIf tempx > Right_rec.X And tempx < Right_rec.X + 4 And tempy > Right_rec.Y And tempy < Right_rec.Y + 4 Then

                    dragResize = 3
                    isDragRcDraw = True
                    Drag_X = tempx
                    Drag_Y = tempy

                ElseIf tempx > BottomRight_rec.X And tempx < BottomRight_rec.X + 4 And tempy > BottomRight_rec.Y And tempy < BottomRight_rec.Y + 4 Then

                    dragResize = 4
                    isDragRcDraw = True
                    Drag_X = tempx
                    Drag_Y = tempy

                ElseIf tempx > Bottom_rec.X And tempx < Bottom_rec.X + 4 And tempy > Bottom_rec.Y And tempy < Bottom_rec.Y + 4 Then

                    dragResize = 5
                    isDragRcDraw = True
                    Drag_X = tempx
                    Drag_Y = tempy

                ElseIf tempx > BottomLeft_rec.X And tempx < BottomLeft_rec.X + 4 And tempy > BottomLeft_rec.Y And tempy < BottomLeft_rec.Y + 4 Then

                    dragResize = 6
                    isDragRcDraw = True
                    Drag_X = tempx
                    Drag_Y = tempy

                ElseIf tempx > Left_rec.X And tempx < Left_rec.X + 4 And tempy > Left_rec.Y And tempy < Left_rec.Y + 4 Then

                    dragResize = 7
                    isDragRcDraw = True
                    Drag_X = tempx
                    Drag_Y = tempy

                ElseIf tempx > TopLeft_rec.X And tempx < TopLeft_rec.X + 4 And tempy > TopLeft_rec.Y And tempy < TopLeft_rec.Y + 4 Then

                    dragResize = 8
                    isDragRcDraw = True
                    Drag_X = tempx
                    Drag_Y = tempy

                ElseIf tempx > RcDraw.X And tempx < RcDraw.X + RcDraw.Width And tempy > RcDraw.Y And tempy < RcDraw.Y + RcDraw.Height Then

                    ' Inside the rectangle but on no handle: mode 9 moves the whole selection.
                    dragResize = 9
                    isDragRcDraw = True
                    Drag_X = tempx
                    Drag_Y = tempy

                Else
                    ' A click outside both the handles and the rectangle leaves isDragRcDraw
                    ' False. MouseUp then rebuilds RcDraw and its handles from point1_rec and
                    ' point2_rec.
                    isDragRcDraw = False
                    dragResize = 0
                End If


                ' Opposite handles share a cursor file: 1/5, 2/6, 3/7 and 4/8. Modes 0 and 9 keep
                ' whatever cursor myCursor already holds.
                If dragResize = 1 Or dragResize = 5 Then
                    myCursor = New Cursor(My.Application.Info.DirectoryPath & "\Cursors\size4_il.cur")
                    Me.Cursor = myCursor
                ElseIf dragResize = 2 Or dragResize = 6 Then
                    myCursor = New Cursor(My.Application.Info.DirectoryPath & "\Cursors\size1_il.cur")
                    Me.Cursor = myCursor
                ElseIf dragResize = 3 Or dragResize = 7 Then
                    myCursor = New Cursor(My.Application.Info.DirectoryPath & "\Cursors\size3_il.cur")
                    Me.Cursor = myCursor
                ElseIf dragResize = 4 Or dragResize = 8 Then
                    myCursor = New Cursor(My.Application.Info.DirectoryPath & "\Cursors\size2_il.cur")
                    Me.Cursor = myCursor
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Restores the last crop cursor when the pointer comes back over the panel; MouseLeave always
    ''' resets to the default cursor.
    ''' </summary>
    Private Sub Panel11_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Panel11.MouseEnter
        If isCut = True Then
            Me.Cursor = myCursor
        End If
    End Sub

    Private Sub Panel11_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Panel11.MouseLeave
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub Panel11_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Panel11.MouseMove
        Dim tempx, tempy As Integer

        ' While the button is held, every move is passed to 处理鼠标移动, which receives the raw event
        ' coordinates.
        If e.Button = MouseButtons.Left And 左键按下 = True Then
            处理鼠标移动(e)
        End If
        If (isCut = True And 左键按下 = False And top_rec.Width > 0) Then


            ' Hover feedback runs only when no button is held and every handle has a positive
            ' width. MouseUp here gives each handle a width of 4.
            If (isCut = True And 左键按下 = False And top_rec.Width > 0 And
            TopRight_rec.Width > 0 And Right_rec.Width > 0 And
             BottomRight_rec.Width > 0 And Bottom_rec.Width > 0 And
             BottomLeft_rec.Width > 0 And Left_rec.Width > 0 And
             TopLeft_rec.Width > 0) Then

                tempx = e.X
                tempy = e.Y
                坐标变换(tempx, tempy, RoateCount)
                tempx = tempx / 4
                tempy = tempy / 4
                ' Uses the same transform, scaling, test order and cursor files as MouseDown, so
                ' the hover cursor matches the drag mode a click at that point would start.
                If tempx > top_rec.X And tempx < top_rec.X + 4 And tempy > top_rec.Y And tempy < top_rec.Y + 4 Then
                    myCursor = New Cursor(My.Application.Info.DirectoryPath & "\Cursors\size4_il.cur")
                    Me.Cursor = myCursor
                ElseIf tempx > TopRight_rec.X And tempx < TopRight_rec.X + 4 And tempy > TopRight_rec.Y And tempy < TopRight_rec.Y + 4 Then
                    myCursor = New Cursor(My.Application.Info.DirectoryPath & "\Cursors\size1_il.cur")
                    Me.Cursor = myCursor
                ElseIf tempx > Right_rec.X And tempx < Right_rec.X + 4 And tempy > Right_rec.Y And tempy < Right_rec.Y + 4 Then
                    myCursor = New Cursor(My.Application.Info.DirectoryPath & "\Cursors\size3_il.cur")
                    Me.Cursor = myCursor
                ElseIf tempx > BottomRight_rec.X And tempx < BottomRight_rec.X + 4 And tempy > BottomRight_rec.Y And tempy < BottomRight_rec.Y + 4 Then
                    myCursor = New Cursor(My.Application.Info.DirectoryPath & "\Cursors\size2_il.cur")
                    Me.Cursor = myCursor
                ElseIf tempx > Bottom_rec.X And tempx < Bottom_rec.X + 4 And tempy > Bottom_rec.Y And tempy < Bottom_rec.Y + 4 Then
                    myCursor = New Cursor(My.Application.Info.DirectoryPath & "\Cursors\size4_il.cur")
                    Me.Cursor = myCursor
                ElseIf tempx > BottomLeft_rec.X And tempx < BottomLeft_rec.X + 4 And tempy > BottomLeft_rec.Y And tempy < BottomLeft_rec.Y + 4 Then
                    myCursor = New Cursor(My.Application.Info.DirectoryPath & "\Cursors\size1_il.cur")
                    Me.Cursor = myCursor
                ElseIf tempx > Left_rec.X And tempx < Left_rec.X + 4 And tempy > Left_rec.Y And tempy < Left_rec.Y + 4 Then
                    myCursor = New Cursor(My.Application.Info.DirectoryPath & "\Cursors\size3_il.cur")
                    Me.Cursor = myCursor
                ElseIf tempx > TopLeft_rec.X And tempx < TopLeft_rec.X + 4 And tempy > TopLeft_rec.Y And tempy < TopLeft_rec.Y + 4 Then
                    myCursor = New Cursor(My.Application.Info.DirectoryPath & "\Cursors\size2_il.cur")
                    Me.Cursor = myCursor
                ElseIf tempx > RcDraw.X And tempx < RcDraw.X + RcDraw.Width And tempy > RcDraw.Y And tempy < RcDraw.Y + RcDraw.Height Then
                    myCursor = Cursors.SizeAll
                    Me.Cursor = myCursor
                Else
                    ' Outside the selection the cross cursor shows that a click will begin a new
                    ' rectangle.
                    myCursor = New Cursor(My.Application.Info.DirectoryPath & "\Cursors\cross_il.cur")
                    Me.Cursor = myCursor
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Ends a drag. In crop mode, when no existing rectangle was being dragged, it turns the two
    ''' drag points into a rectangle with its top-left at RcDraw.X/Y and places the eight handles
    ''' around it.
    ''' </summary>
    Private Sub Panel11_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Panel11.MouseUp
        If e.Button = MouseButtons.Left Then
            左键按下 = False
        End If

        ' After moving or resizing an existing rectangle (isDragRcDraw True) the handles are not
        ' rebuilt here.
        If isCut = True And isDragRcDraw = False Then

            myCursor = New Cursor(My.Application.Info.DirectoryPath & "\Cursors\cross_il.cur")
            Me.Cursor = myCursor



            ' Each branch moves RcDraw.X/Y to the smaller coordinates and makes Width/Height
            ' positive. When point1 is already above-left of point2, or a coordinate is equal, no
            ' branch runs and RcDraw keeps its values.
            If point1_rec.X < point2_rec.X And point1_rec.Y > point2_rec.Y Then
                RcDraw.X = point1_rec.X
                RcDraw.Y = point2_rec.Y
                RcDraw.Width = Math.Abs(RcDraw.Width)
                RcDraw.Height = Math.Abs(RcDraw.Height)

            End If
            If point1_rec.X > point2_rec.X And point1_rec.Y < point2_rec.Y Then
                RcDraw.X = point2_rec.X
                RcDraw.Y = point1_rec.Y
                RcDraw.Width = Math.Abs(RcDraw.Width)
                RcDraw.Height = Math.Abs(RcDraw.Height)
            End If
            If point1_rec.X > point2_rec.X And point1_rec.Y > point2_rec.Y Then
                RcDraw.X = point2_rec.X
                RcDraw.Y = point2_rec.Y
                RcDraw.Width = Math.Abs(RcDraw.Width)
                RcDraw.Height = Math.Abs(RcDraw.Height)
            End If

            '''''''上边
            top_rec.X = CInt(RcDraw.Width / 2) - 2 + RcDraw.X
            ' Each handle is a 4x4 square just outside the rectangle. For RcDraw = (100, 50, 40,
            ' 20): top (118, 46), top-right (140, 46), right (140, 58), bottom-right (140, 70),
            ' bottom (118, 70), bottom-left (96, 70), left (96, 58), top-left (96, 46).
            top_rec.Y = RcDraw.Y - 4
            top_rec.Width = 4
            top_rec.Height = 4
            '''右上角
            TopRight_rec.X = RcDraw.X + RcDraw.Width
            TopRight_rec.Y = RcDraw.Y - 4
            TopRight_rec.Width = 4
            TopRight_rec.Height = 4
            ''右边
            Right_rec.X = RcDraw.X + RcDraw.Width
            Right_rec.Y = RcDraw.Y + CInt(RcDraw.Height / 2) - 2
            Right_rec.Width = 4
            Right_rec.Height = 4
            '右下
            BottomRight_rec.X = RcDraw.X + RcDraw.Width
            BottomRight_rec.Y = RcDraw.Y + RcDraw.Height
            BottomRight_rec.Width = 4
            BottomRight_rec.Height = 4
            ''下边
            Bottom_rec.X = CInt(RcDraw.Width / 2) - 2 + RcDraw.X
            Bottom_rec.Y = RcDraw.Y + RcDraw.Height
            Bottom_rec.Width = 4
            Bottom_rec.Height = 4
            ''左下
            BottomLeft_rec.X = RcDraw.X - 4
            BottomLeft_rec.Y = RcDraw.Y + RcDraw.Height
            BottomLeft_rec.Width = 4
            BottomLeft_rec.Height = 4
            ''左边
            Left_rec.X = RcDraw.X - 4
            Left_rec.Y = RcDraw.Y + CInt(RcDraw.Height / 2) - 2
            Left_rec.Width = 4
            Left_rec.Height = 4
            ''左上
            TopLeft_rec.X = RcDraw.X - 4
            TopLeft_rec.Y = RcDraw.Y - 4
            TopLeft_rec.Width = 4
            TopLeft_rec.Height = 4

        End If

    End Sub

    ''' <summary>
    ''' Adds password protection to the PDF at path, overwriting it in place. This only happens when
    ''' Config.PdfEncrypt is 1 and neither WiseShoot nor TimingShot is visible.
    ''' </summary>
    Public Sub PdfEncrypt(path As String)
        If Config.PdfEncrypt = 1 And WiseShoot.Visible = False And TimingShot.Visible = False Then
            ' Cancelling the password dialog leaves the file unencrypted.
            If InputPassword.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then Return
            Dim doc As PdfDocument = New PdfDocument()
            ' A Nothing path skips loading and saving, although the dialog has already been shown.
            If (path IsNot Nothing) Then
                '根据路径加载文件
                doc.LoadFromFile(path)
                '设置密钥长度
                doc.Security.KeySize = PdfEncryptionKeySize.Key256Bit
                '所有者密码: random and kept nowhere, so no one can lift the restrictions
                Dim ownerKey(15) As Byte
                ' Sixteen random bytes become a 24-character Base64 owner password.
                Using rng As New System.Security.Cryptography.RNGCryptoServiceProvider
                    rng.GetBytes(ownerKey)
                End Using
                doc.Security.OwnerPassword = Convert.ToBase64String(ownerKey)
                '加密文档
                doc.Security.UserPassword = InputPassword.PasswordStr
                ' Opening the file needs the typed user password; once opened, only printing and
                ' copying content are granted.
                doc.Security.Permissions = PdfPermissionsFlags.Print Or PdfPermissionsFlags.CopyContent
                '保存文档
                doc.SaveToFile(path, FileFormat.PDF)

            End If
        End If

    End Sub


    ''' <summary>
    ''' Prints one page per call. When isCopytoprint is set it prints printpath alone; otherwise it
    ''' prints the current selected ListView1 item and asks for another page until all are done.
    ''' print_type chooses fit (1), stretch (2) or 1:1 size (3); any other value draws nothing.
    ''' </summary>
    Public Sub PrintDocument1_PrintPage(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
        Dim w1, h1, w, h As Integer
        If (isCopytoprint) Then
            ' The flag is cleared first, so the next print job falls back to the selected-items
            ' path unless it is set again.
            isCopytoprint = False
            Dim img2print As New Bitmap(printpath)
            Dim pw As Integer
            Dim ph As Integer
            Dim x As Integer
            Dim y As Integer
            Dim isLandspace As Short

            ' PaperSize is measured in hundredths of an inch, the same units the page Graphics
            ' uses for the rectangles below.
            pw = PrintDialog1.PrinterSettings.DefaultPageSettings.PaperSize.Width
            ph = PrintDialog1.PrinterSettings.DefaultPageSettings.PaperSize.Height

            ' Assigning True to a Short stores -1, which compares equal to True. In landscape the
            ' paper width and height are swapped.
            isLandspace = PrintDialog1.PrinterSettings.DefaultPageSettings.Landscape
            If (isLandspace = True) Then
                h = pw
                w = ph
            Else
                w = pw
                h = ph
            End If
            '等比例缩放
            If print_type = 1 Then
                ' h1 holds the drawn width and w1 the drawn height, as Rectangle(x, y, h1, w1)
                ' shows. An image smaller than the page in both dimensions keeps its pixel count
                ' as its size in page units.
                If img2print.Width < w And img2print.Height < h Then
                    h1 = img2print.Width
                    w1 = img2print.Height
                Else
                    ' A relatively wider image fills the page width. For example, 3000x2000 on
                    ' 850x1100 gives 1.5 ≥ 0.77, so the width is 850 and the height is
                    ' 850*2000/3000 ≈ 567.
                    If img2print.Width / img2print.Height >= w / h Then
                        h1 = w
                        w1 = w * img2print.Height / img2print.Width
                    Else
                        w1 = h
                        h1 = h * img2print.Width / img2print.Height
                    End If
                End If
                ' Centres the image. With the numbers above, y = (1100 - 567)/2 = 266.5, which
                ' rounds to 266, and x = 0.
                y = (h - w1) / 2
                x = (w - h1) / 2
                Dim rc As New Rectangle(x, y, h1, w1)
                e.Graphics.DrawImage(img2print, rc, 0, 0, img2print.Width, img2print.Height, GraphicsUnit.Pixel)
                img2print.Dispose()
            ElseIf print_type = 2 Then
                ' Fills the whole paper, so the aspect ratio is not kept.
                Dim rc As New Rectangle(0, 0, w, h)
                e.Graphics.DrawImage(img2print, rc, 0, 0, img2print.Width, img2print.Height, GraphicsUnit.Pixel)
                img2print.Dispose()
            ElseIf print_type = 3 Then

                Dim TmpbBitmap As Bitmap
                Dim g As Graphics

                Dim gW As Integer
                Dim gH As Integer
                ' Converts pixels to hundredths of an inch using the file's own DPI. For example,
                ' 2480 px at 300 dpi gives 826.67, stored as 827, so the page copy keeps the
                ' scanned physical size.
                gW = img2print.Width * 100 / img2print.HorizontalResolution
                gH = img2print.Height * 100 / img2print.VerticalResolution
                TmpbBitmap = New Bitmap(gW, gH)
                g = Graphics.FromImage(TmpbBitmap)
                g.DrawImage(img2print, 0, 0, gW, gH)
                g.Dispose()
                ' The resolution is set after drawing, so it changes only the bitmap's metadata;
                ' the page rectangle below uses its pixel count directly.
                TmpbBitmap.SetResolution(Config.XDPI, Config.YDPI)

                y = (h - TmpbBitmap.Height) / 2
                x = (w - TmpbBitmap.Width) / 2
                Dim g1 As Graphics
                g1 = e.Graphics
                Dim rc As New Rectangle(x, y, TmpbBitmap.Width, TmpbBitmap.Height)
                g1.DrawImage(TmpbBitmap, rc, 0, 0, TmpbBitmap.Width, TmpbBitmap.Height, GraphicsUnit.Pixel)
                img2print.Dispose()
                TmpbBitmap.Dispose()
            End If
        Else
            ' Each selected item is printed on its own page; HasMorePages requests the next one.
            ' curitem.Name is used as the file path.
            If ListView1.SelectedItems.Count > 0 Then
                ' Guards against the selection shrinking between pages; an out-of-range index
                ' restarts at the first item.
                If selectedPrintIndex >= ListView1.SelectedItems.Count Then selectedPrintIndex = 0
                Dim curitem As ListViewItem = ListView1.SelectedItems(selectedPrintIndex)
                Dim img2print As New Bitmap(curitem.Name)
                Dim pw As Integer
                Dim ph As Integer
                Dim x As Integer
                Dim y As Integer
                Dim isLandspace As Short

                pw = PrintDialog1.PrinterSettings.DefaultPageSettings.PaperSize.Width
                ph = PrintDialog1.PrinterSettings.DefaultPageSettings.PaperSize.Height

                isLandspace = PrintDialog1.PrinterSettings.DefaultPageSettings.Landscape
                If (isLandspace = True) Then
                    h = pw
                    w = ph
                Else
                    w = pw
                    h = ph
                End If
                '等比例缩放
                If print_type = 1 Then
                    ' The same three scaling modes as the single-image path, applied to each
                    ' selected file.
                    If img2print.Width < w And img2print.Height < h Then
                        h1 = img2print.Width
                        w1 = img2print.Height
                    Else
                        If img2print.Width / img2print.Height >= w / h Then
                            h1 = w
                            w1 = w * img2print.Height / img2print.Width
                        Else
                            w1 = h
                            h1 = h * img2print.Width / img2print.Height
                        End If
                    End If
                    y = (h - w1) / 2
                    x = (w - h1) / 2
                    Dim rc As New Rectangle(x, y, h1, w1)
                    e.Graphics.DrawImage(img2print, rc, 0, 0, img2print.Width, img2print.Height, GraphicsUnit.Pixel)
                    img2print.Dispose()
                ElseIf print_type = 2 Then
                    Dim rc As New Rectangle(0, 0, w, h)
                    e.Graphics.DrawImage(img2print, rc, 0, 0, img2print.Width, img2print.Height, GraphicsUnit.Pixel)
                    img2print.Dispose()
                ElseIf print_type = 3 Then

                    Dim TmpbBitmap As Bitmap
                    Dim g As Graphics

                    Dim gW As Integer
                    Dim gH As Integer
                    gW = img2print.Width * 100 / img2print.HorizontalResolution
                    gH = img2print.Height * 100 / img2print.VerticalResolution
                    TmpbBitmap = New Bitmap(gW, gH)
                    g = Graphics.FromImage(TmpbBitmap)
                    g.DrawImage(img2print, 0, 0, gW, gH)
                    g.Dispose()
                    TmpbBitmap.SetResolution(Config.XDPI, Config.YDPI)

                    y = (h - TmpbBitmap.Height) / 2
                    x = (w - TmpbBitmap.Width) / 2
                    Dim g1 As Graphics
                    g1 = e.Graphics
                    Dim rc As New Rectangle(x, y, TmpbBitmap.Width, TmpbBitmap.Height)
                    g1.DrawImage(TmpbBitmap, rc, 0, 0, TmpbBitmap.Width, TmpbBitmap.Height, GraphicsUnit.Pixel)
                    img2print.Dispose()
                    TmpbBitmap.Dispose()
                End If
                ' Requests another page while selected items remain. Zeroing the index after the
                ' last page lets the next job start at the first item even without BeginPrint.
                selectedPrintIndex = selectedPrintIndex + 1
                e.HasMorePages = selectedPrintIndex < ListView1.SelectedItems.Count
                If Not e.HasMorePages Then selectedPrintIndex = 0
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sets naming mode 1 and unchecks the other four buttons. Their handlers then run with Checked
    ''' False and change nothing, so exactly one mode stays selected. RadioButton2 to RadioButton5
    ''' follow the same pattern for modes 2 to 5.
    ''' </summary>
    Private Sub RadioButton1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton1.CheckedChanged
        If RadioButton1.Checked Then
            Config.命名方式 = 1
            RadioButton2.Checked = False
            RadioButton3.Checked = False
            RadioButton4.Checked = False
            RadioButton5.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' 1:1 printing uses print_type 3, the physical-size mode in PrintPage.
    ''' </summary>
    Private Sub RadioButton1比1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton1比1.CheckedChanged
        If RadioButton1比1.Checked = True Then
            print_type = 3
            ChangeDPI(False)
        End If
    End Sub

    Private Sub RadioButton2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton2.CheckedChanged
        If RadioButton2.Checked Then
            Config.命名方式 = 2
            RadioButton1.Checked = False
            RadioButton3.Checked = False
            RadioButton4.Checked = False
            RadioButton5.Checked = False
        End If
    End Sub

    Private Sub RadioButton3_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton3.CheckedChanged
        If RadioButton3.Checked Then
            Config.命名方式 = 3
            RadioButton1.Checked = False
            RadioButton2.Checked = False
            RadioButton4.Checked = False
            RadioButton5.Checked = False
        End If
    End Sub

    Private Sub RadioButton4_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton4.CheckedChanged
        If RadioButton4.Checked Then
            Config.命名方式 = 4
            RadioButton1.Checked = False
            RadioButton2.Checked = False
            RadioButton3.Checked = False
            RadioButton5.Checked = False
        End If
    End Sub

    Private Sub RadioButton5_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton5.CheckedChanged
        If RadioButton5.Checked Then
            Config.命名方式 = 5
            RadioButton1.Checked = False
            RadioButton2.Checked = False
            RadioButton3.Checked = False
            RadioButton4.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' 单图 and 多图 each set Config.是否多图裁剪 only when they become checked, so the flag follows
    ''' whichever was chosen last.
    ''' </summary>
    Private Sub RadioButton单图_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton单图.CheckedChanged
        If RadioButton单图.Checked = True Then
            Config.是否多图裁剪 = False
        End If
    End Sub

    Private Sub RadioButton多图_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton多图.CheckedChanged
        If RadioButton多图.Checked = True Then
            Config.是否多图裁剪 = True
        End If
    End Sub

    ''' <summary>
    ''' Stretch printing uses print_type 2, which fills the whole paper in PrintPage.
    ''' </summary>
    Private Sub RadioButton缩放_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton缩放.CheckedChanged
        If RadioButton缩放.Checked = True Then
            print_type = 2
        End If
    End Sub
    ''' <summary>
    ''' Returns True unconditionally.
    ''' </summary>
    Function ReadRegistry() As Boolean
        Return True
    End Function
    ''' <summary>
    ''' Decides the save folder shown in TextBox文件目录 using HKCU\ljbpathconfig\savepath. It creates
    ''' the key and value from savefolder when they are missing, falls back to savefolder when the
    ''' stored drive is not on this machine, and makes sure the chosen folder exists. It always
    ''' returns True.
    ''' </summary>
    Function ReadRegistry2(ByVal savefolder As String) As Boolean
        Dim reg As Microsoft.Win32.RegistryKey
        Dim reg_ljbpathconfig As Microsoft.Win32.RegistryKey
        reg = My.Computer.Registry.CurrentUser
        reg_ljbpathconfig = reg.OpenSubKey("ljbpathconfig", True)

        ' No key yet: savefolder is used and recorded as the first savepath.
        If reg_ljbpathconfig Is Nothing Then      ' 如果没有创建
            If Dir(savefolder) = "" Then
                System.IO.Directory.CreateDirectory(savefolder)
            End If
            Me.TextBox文件目录.Text = savefolder
            reg_ljbpathconfig = reg.CreateSubKey("ljbpathconfig")
            reg_ljbpathconfig.SetValue("savepath", Me.TextBox文件目录.Text)

        Else
            ' The key exists but holds no values, so savefolder is written into it.
            If reg_ljbpathconfig.ValueCount <= 0 Then
                If Dir(savefolder) = "" Then
                    System.IO.Directory.CreateDirectory(savefolder)
                End If
                TextBox文件目录.Text = savefolder
                reg_ljbpathconfig.SetValue("savepath", TextBox文件目录.Text)
            Else
                Dim pPath As Object
                Dim i, j, k As Integer
                Dim logicalDrives As String()
                pPath = reg_ljbpathconfig.GetValue("savepath")
                ' The prefix up to and including the first backslash is the drive root, e.g. "D:\"
                ' from "D:\Scans". A path without a backslash gives index -1, an empty prefix, no
                ' match and the fallback.
                i = pPath.ToString.IndexOf("\")
                Dim t2 As String
                t2 = pPath.ToString.Substring(0, i + 1)
                j = 0
                k = 0
                logicalDrives = Directory.GetLogicalDrives()  ' 取本机所有分区
                ' GetLogicalDrives returns roots such as "C:\", matching the prefix form. k walks
                ' in step with the loop, so logicalDrives(k) is the current driver.
                For Each driver As String In logicalDrives
                    If logicalDrives(k) = t2 Then
                        j = 1
                        Exit For
                    End If
                    k = k + 1
                Next
                If j = 1 Then
                    TextBox文件目录.Text = pPath.ToString
                Else
                    TextBox文件目录.Text = savefolder
                End If
                ' CreateDirectory runs only when Dir returns an empty string;
                ' Directory.CreateDirectory leaves an existing folder as it is.
                If Dir(TextBox文件目录.Text) = "" Then
                    System.IO.Directory.CreateDirectory(TextBox文件目录.Text)
                End If
            End If
        End If
        ' Closes the key on every path, since each branch leaves reg_ljbpathconfig open.
        reg_ljbpathconfig.Close()
        Return True
    End Function
    ''' <summary>
    ''' Resets the view to 100%, shows "100%" as the transient text stamped with the current tick
    ''' count, and centres the image in Panel11. For example, a 2000 px wide image in an 800 px
    ''' panel gets 图片起始X = (2000 - 800)/2 = 600. The rescale by 100/放大倍数 is 1 at this zoom.
    ''' </summary>
    Private Sub RealitySize()
        Dim w, h As Integer
        w = ImgWidth * 放大倍数 / 100
        h = ImgHeight * 放大倍数 / 100

        ''''''下面是按宽度自动显示
        放大倍数 = 100
        Dim w3, h3 As Integer
        w3 = ImgWidth * 放大倍数 / 100
        h3 = ImgHeight * 放大倍数 / 100
        临时文字 = CStr(100) + "%"
        临时文字时间 = GetTickCount()

        图片起始X = (w3 - Panel11.Width) / 2
        图片起始Y = (h3 - Panel11.Height) / 2

        图片起始X = 图片起始X * 100 / 放大倍数
        图片起始Y = 图片起始Y * 100 / 放大倍数

    End Sub
    ''' <summary>
    ''' Returns rotation to the unrotated state without touching zoom or the 图片起始 offsets.
    ''' </summary>
    Private Sub RoatNormal()

        Dim w, h As Integer


        w = 0
        h = 0
        RoateCount = 0
        翻转角度 = 0
    End Sub
    ''' <summary>
    ''' Advances RoateCount by one, wrapping 3 to 0, sets 翻转角度 to RoateCount*90, and shifts the
    ''' image origin so the centre of the displayed image stays in place.
    ''' </summary>
    Private Sub RoatL()

        Dim w, h As Integer
        Dim w1, h1 As Integer


        w = 0
        h = 0
        RoateCount = RoateCount + 1
        If RoateCount > 3 Then
            RoateCount = 0
        End If
        If RoateCount = 0 Then
            翻转角度 = 0
        ElseIf RoateCount = 1 Then
            翻转角度 = 90
        ElseIf RoateCount = 2 Then
            翻转角度 = 180
        ElseIf RoateCount = 3 Then
            翻转角度 = 270
        End If

        ' For odd counts the displayed width and height are the image height and width, swapped by
        ' the rotation.
        If RoateCount = 0 Or RoateCount = 2 Then
            w = ImgWidth * 放大倍数 / 100
            h = ImgHeight * 放大倍数 / 100

        End If
        If RoateCount = 1 Or RoateCount = 3 Then
            w = ImgHeight * 放大倍数 / 100
            h = ImgWidth * 放大倍数 / 100

        End If

        ' The origin moves by half the new width minus half the new height. For example, 2000x1000
        ' at 50% turned to count 1 gives w = 500 and h = 1000, so 图片起始X drops by 250 and 图片起始Y
        ' grows by 250.
        w1 = 图片起始X - CInt(h / 2)
        h1 = 图片起始Y - CInt(w / 2)
        图片起始X = w1 + CInt(w / 2)
        图片起始Y = h1 + CInt(h / 2)
    End Sub
    ''' <summary>
    ''' Mirrors RoatL with RoateCount stepping back by one (0 wraps to 3), using the same angle
    ''' table and centre-preserving shift.
    ''' </summary>
    Private Sub RoatR()

        Dim w, h As Integer
        Dim w1, h1 As Integer

        w = 0
        h = 0
        RoateCount = RoateCount - 1
        If RoateCount < 0 Then
            RoateCount = 3
        End If
        If RoateCount = 0 Then
            翻转角度 = 0
        ElseIf RoateCount = 1 Then
            翻转角度 = 90
        ElseIf RoateCount = 2 Then
            翻转角度 = 180
        ElseIf RoateCount = 3 Then
            翻转角度 = 270
        End If

        If RoateCount = 0 Or RoateCount = 2 Then
            w = ImgWidth * 放大倍数 / 100
            h = ImgHeight * 放大倍数 / 100
        End If
        If RoateCount = 1 Or RoateCount = 3 Then
            w = ImgHeight * 放大倍数 / 100
            h = ImgWidth * 放大倍数 / 100
        End If


        w1 = 图片起始X - CInt(h / 2)
        h1 = 图片起始Y - CInt(w / 2)
        图片起始X = w1 + CInt(w / 2)
        图片起始Y = h1 + CInt(h / 2)
    End Sub
    ''' <summary>
    ''' Copies the file type index and every watermark setting from mWaterMark into Config, then
    ''' calls setConfigParameter and WriteRegistry2. 颜色格式Index is always reset to 0 here rather than
    ''' read from a control.
    ''' </summary>
    Public Sub SaveConfig()
        Config.文件格式Index = ComboBox文件类型.SelectedIndex
        Config.颜色格式Index = 0
        Config.水印内容 = mWaterMark.水印内容
        Config.字体Index = mWaterMark.字体Index
        Config.全屏水印 = mWaterMark.全屏水印
        Config.watermarkrowspacing = mWaterMark.watermarkrowspacing
        Config.水印颜色选择Index = mWaterMark.colorIndex
        Config.水印偏移X = mWaterMark.offsetX
        Config.水印偏移Y = mWaterMark.offsetY
        Config.angle = mWaterMark.angle
        Config.是否添加时间 = mWaterMark.isAddTime
        Config.fontsize = mWaterMark.fontsize
        Config.alpa = mWaterMark.alpa
        setConfigParameter()
        Call WriteRegistry2()
    End Sub
End Class
