' Event handlers and helpers of the main scan form: printing, option radio buttons, the save
' folder kept in the registry, the view's zoom and rotation state, multi-page image saving, and
' the form's load, key, wheel, resize and close events. PrintPage draws either the one file named
' by printpath, when isCopytoprint is set, or one selected ListView1 item per page, using 打印页 as
' its page cursor and print_type from the radio buttons as its layout. RoatL, RoatR, RoatNormal
' and RealitySize share RoateCount, 翻转角度, 放大倍数 and 图片起始X/Y, and each leaves them consistent for 0
' to 3 quarter turns. Scan_Load fills Config by calling ConfigInit before it reads any setting,
' while FormClosing delays the close through TimerClose and FormClosed saves the settings back.
Option Strict Off
Option Explicit On

Imports Scan.MyClass
Imports Scan.MyUtility
Imports System.Drawing.Imaging
Imports System.Threading
Imports System.Text.Encoding
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Runtime.InteropServices.Marshal
Imports System.Net.Mail
Imports System.Timers
Imports System.Math
Imports System.Collections.Generic
Imports GlobalHook
Imports System.Web
Imports Scan.Data
Imports Microsoft.Win32
Partial Public Class Scan
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Zero-based index into ListView1.SelectedItems of the page being printed, advanced once per
    ''' PrintPage call.
    ''' </summary>
    Private 打印页 As Integer

    ''' <summary>
    ''' print_type 1 fits the image inside the page, keeping its aspect ratio and never enlarging
    ''' it. Type 2 stretches it to fill the page. Type 3 prints at physical size taken from the
    ''' image DPI. The file at printpath is used once when isCopytoprint is set; otherwise each
    ''' selected list item is drawn on a page of its own. The whole image is drawn into DestRect
    ''' with DrawImage(image, rectangle): libgdiplus draws the form with a source rectangle and
    ''' unit 100/72 too large on a printer page.
    ''' </summary>
    Public Sub PrintDocument1_PrintPage(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
        ' Page sizes come from PaperSize, which is in hundredths of an inch, the same unit the
        ' print Graphics uses by default, so a size computed here is drawn at that many hundredths
        ' of an inch.
        Dim PageH, PageW As Integer
        Dim PageWD, PageHG As Integer
        Dim DestRect As Rectangle
        Dim DestW, DestH As Integer

        ' The flag is cleared at once and HasMorePages is left False, so this path prints exactly
        ' one page and the next job goes back to the list selection.
        If isCopytoprint = True Then
            isCopytoprint = False
            Dim bm As Bitmap
            bm = New Bitmap(printpath)
            ' libgdiplus writes no DPI into a JPEG and reads 0 from one without it: the DPI photos
            ' are saved with stands in, so that 1:1 printing has a size.
            If bm.HorizontalResolution = 0 Then bm.SetResolution(Config.XDPI, Config.YDPI)

            ' The default page settings of the dialog's printer are read, not e.PageSettings, so
            ' the layout follows the printer's default paper and orientation.
            Dim w = PrintDialog1.PrinterSettings.DefaultPageSettings.PaperSize.Width
            Dim h = PrintDialog1.PrinterSettings.DefaultPageSettings.PaperSize.Height
            Dim I = PrintDialog1.PrinterSettings.DefaultPageSettings.Landscape * 1
            If I Then
                PageH = w
                PageW = h
            Else
                PageW = w
                PageH = h
            End If

            If print_type = 1 Then
                ' Fit mode. An image smaller than the page in both sides keeps its pixel count as
                ' its size; otherwise the side whose ratio dominates fills the page. Example: a
                ' 2000x1000 image on a portrait page of 850x1100 has ratio 2 ≥ 0.77, giving
                ' 850x425.
                If bm.Width < PageW And bm.Height < PageH Then
                    DestW = bm.Width
                    DestH = bm.Height
                Else
                    ' The / operator yields Double in VB, so both ratios are compared as
                    ' fractions, not truncated integers.
                    If bm.Width / bm.Height >= PageW / PageH Then
                        DestW = PageW
                        DestH = PageW * bm.Height / bm.Width
                    Else
                        DestH = PageH
                        DestW = PageH * bm.Width / bm.Height
                    End If
                End If
                Dim DestY As Integer
                Dim DestX As Integer
                ' With the 850x425 example, DestY = (1100 - 425) / 2 = 337.5, which is rounded
                ' half to even into the Integer, giving 338, and DestX = 0.
                DestY = (PageH - DestH) / 2
                DestX = (PageW - DestW) / 2
                DestRect = New Rectangle(DestX, DestY, DestW, DestH)
                e.Graphics.DrawImage(bm, DestRect)
                bm.Dispose()
            ElseIf print_type = 2 Then
                ' Stretch mode draws into the full page rectangle, so the aspect ratio is not
                ' kept.
                DestRect = New Rectangle(0, 0, PageW, PageH)
                e.Graphics.DrawImage(bm, DestRect)
                bm.Dispose()
            ElseIf print_type = 3 Then
                Dim flag1, flag2 As Boolean
                flag1 = RoateCount = 0 Or (RoateCount = 2 And I = 0)
                flag2 = RoateCount = 1 Or (RoateCount = 3 And I <> 0)

                Dim CurWidth As Integer
                Dim CurHeight As Integer
                Dim bmp As Bitmap
                Dim g As Graphics
                Dim gg As Graphics

                ' Physical size in hundredths of an inch: a 2480-pixel-wide image at 300 DPI gives
                ' 2480 * 100 / 300 = 826.67, stored as 827. The DPI cannot be 0 here because zero
                ' resolutions were replaced above.
                CurWidth = bm.Width * 100 / bm.HorizontalResolution
                CurHeight = bm.Height * 100 / bm.VerticalResolution
                ' The image is resampled into a bitmap of exactly that many pixels, so drawing it
                ' at its pixel size in print units gives the image its real size on paper.
                bmp = New Bitmap(CurWidth, CurHeight)
                g = Graphics.FromImage(bmp)
                g.DrawImage(bm, 0, 0, CurWidth, CurHeight)
                g.Dispose()
                bmp.SetResolution(Config.XDPI, Config.YDPI)

                Dim DestY As Integer
                Dim DestX As Integer
                ' The image is centred; when it is larger than the page the offsets turn negative
                ' and equal amounts are cut off on both sides.
                DestY = (PageH - bmp.Height) / 2
                DestX = (PageW - bmp.Width) / 2
                gg = e.Graphics
                DestRect = New Rectangle(DestX, DestY, bmp.Width, bmp.Height)
                gg.DrawImage(bmp, DestRect)
                bm.Dispose()
                bmp.Dispose()
            End If

        ElseIf ListView1.SelectedItems.Count > 0 Then
            ' 打印页 counts the pages of the current job and is back to 0 after its last page.
            Dim lvi As ListViewItem = ListView1.SelectedItems(打印页)
                Dim bm As Bitmap
                ' The item's Name holds the path of the image file that is drawn for this page.
                bm = New Bitmap(lvi.Name)
                If bm.HorizontalResolution = 0 Then bm.SetResolution(Config.XDPI, Config.YDPI)

                Dim w = PrintDialog1.PrinterSettings.DefaultPageSettings.PaperSize.Width
                Dim h = PrintDialog1.PrinterSettings.DefaultPageSettings.PaperSize.Height
                Dim I = PrintDialog1.PrinterSettings.DefaultPageSettings.Landscape * 1
                If I Then
                    PageH = w
                    PageW = h
                Else
                    PageW = w
                    PageH = h
                End If


                ' The same three layouts as the single-file branch, with PageWD and PageHG holding
                ' the fitted size.
                If print_type = 1 Then
                    If bm.Width < PageW And bm.Height < PageH Then
                        PageWD = bm.Width
                        PageHG = bm.Height
                    Else
                        If bm.Width / bm.Height >= PageW / PageH Then
                            PageWD = PageW
                            PageHG = PageW * bm.Height / bm.Width
                        Else
                            PageHG = PageH
                            PageWD = PageH * bm.Width / bm.Height
                        End If
                    End If
                    Dim DestY As Integer
                    Dim DestX As Integer
                    DestY = (PageH - PageHG) / 2
                    DestX = (PageW - PageWD) / 2
                    DestRect = New Rectangle(DestX, DestY, PageWD, PageHG)
                    e.Graphics.DrawImage(bm, DestRect)
                    bm.Dispose()
                ElseIf print_type = 2 Then
                    DestRect = New Rectangle(0, 0, PageW, PageH)
                    e.Graphics.DrawImage(bm, DestRect)
                    bm.Dispose()
                ElseIf print_type = 3 Then
                    Dim flag1, flag2 As Boolean
                    flag1 = RoateCount = 0 Or (RoateCount = 2 And I = 0)
                    flag2 = RoateCount = 1 Or (RoateCount = 3 And I <> 0)

                    Dim CurWidth As Integer
                    Dim CurHeight As Integer
                    Dim bmp As Bitmap
                    Dim g As Graphics
                    Dim gg As Graphics

                    CurWidth = bm.Width * 100 / bm.HorizontalResolution
                    CurHeight = bm.Height * 100 / bm.VerticalResolution
                    bmp = New Bitmap(CurWidth, CurHeight)
                    g = Graphics.FromImage(bmp)
                    g.DrawImage(bm, 0, 0, CurWidth, CurHeight)
                    g.Dispose()
                    bmp.SetResolution(Config.XDPI, Config.YDPI)

                    Dim DestY As Integer
                    Dim DestX As Integer
                    DestY = (PageH - bmp.Height) / 2
                    DestX = (PageW - bmp.Width) / 2
                    gg = e.Graphics
                    DestRect = New Rectangle(DestX, DestY, bmp.Width, bmp.Height)
                    gg.DrawImage(bmp, DestRect)
                    bm.Dispose()
                    bmp.Dispose()
                End If
            打印页 = 打印页 + 1
            ' With three items selected, the counter reaches 1 and 2 with more pages to come, then
            ' 3 ends the job and is reset, so the next job starts at the first selected item.
            e.HasMorePages = 打印页 < ListView1.SelectedItems.Count
            If Not e.HasMorePages Then 打印页 = 0
        End If
    End Sub
    ''' <summary>
    ''' Each of RadioButton1 to RadioButton5 stores its own naming mode, 1 to 5, and unchecks the
    ''' other four; an uncheck raises that button's handler with Checked False, which does nothing,
    ''' so the calls do not loop.
    ''' </summary>
    Private Sub RadioButton1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton1.CheckedChanged
        If RadioButton1.Checked = True Then
            Config.命名方式 = 1
            RadioButton2.Checked = False
            RadioButton3.Checked = False
            RadioButton4.Checked = False
            RadioButton5.Checked = False
        End If
    End Sub
    ''' <summary>
    ''' Selecting 1:1 printing picks layout 3 in PrintPage.
    ''' </summary>
    Private Sub RadioButton1比1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton1比1.CheckedChanged
        If RadioButton1比1.Checked = True Then
            print_type = 3
            ChangeDPI(False)
        End If
    End Sub
    Private Sub RadioButton2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton2.CheckedChanged
        If RadioButton2.Checked = True Then
            Config.命名方式 = 2
            RadioButton1.Checked = False
            RadioButton3.Checked = False
            RadioButton4.Checked = False
            RadioButton5.Checked = False
        End If
    End Sub
    Private Sub RadioButton3_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton3.CheckedChanged
        If RadioButton3.Checked = True Then
            Config.命名方式 = 3
            RadioButton1.Checked = False
            RadioButton2.Checked = False
            RadioButton4.Checked = False
            RadioButton5.Checked = False
        End If
    End Sub
    Private Sub RadioButton4_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton4.CheckedChanged
        If RadioButton4.Checked = True Then
            Config.命名方式 = 4
            RadioButton1.Checked = False
            RadioButton2.Checked = False
            RadioButton3.Checked = False
            RadioButton5.Checked = False
        End If
    End Sub
    Private Sub RadioButton5_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton5.CheckedChanged
        If RadioButton5.Checked = True Then
            Config.命名方式 = 5
            RadioButton1.Checked = False
            RadioButton2.Checked = False
            RadioButton3.Checked = False
            RadioButton4.Checked = False
        End If
    End Sub
    ''' <summary>
    ''' Single and multiple cropping write opposite values of Config.是否多图裁剪; only the checked button
    ''' writes.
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
    ''' Selecting scaling picks the stretch layout 2 in PrintPage.
    ''' </summary>
    Private Sub RadioButton缩放_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton缩放.CheckedChanged
        If RadioButton缩放.Checked = True Then
            print_type = 2
        End If
    End Sub

    ''' <summary>
    ''' Returns True without reading anything; the registry work is done by ReadRegistry2.
    ''' </summary>
    Public Function ReadRegistry() As Boolean
        Return True
    End Function
    ''' <summary>
    ''' Sets TextBox文件目录 to the save folder. With no ljbpathconfig key under the current user, or a
    ''' key with no values, savefolder is used and written as savepath. Otherwise the stored path is
    ''' used if its root is a logical drive, else savefolder. The chosen folder is created when
    ''' missing, and the result is always True unless a call throws.
    ''' </summary>
    Public Function ReadRegistry2(ByVal savefolder As String) As Boolean
        Dim regkey As RegistryKey
        regkey = My.Computer.Registry.CurrentUser
        Dim subkey As RegistryKey
        subkey = regkey.OpenSubKey("ljbpathconfig", True)
        If subkey Is Nothing Then '不存在子键
            '创建子键
            If Dir(savefolder, FileAttribute.Normal) = "" Then
                Directory.CreateDirectory(savefolder)
            End If
            TextBox文件目录.Text = savefolder
            '写入键表值
            subkey = regkey.CreateSubKey("ljbpathconfig")
            subkey.SetValue("savepath", TextBox文件目录.Text)
        Else '存在子键
            If (subkey.ValueCount <= 0) Then '是否有键值

                If Dir(savefolder, FileAttribute.Normal) = "" Then
                    Directory.CreateDirectory(savefolder)
                End If

                '写入表
                TextBox文件目录.Text = savefolder
                subkey.SetValue("savepath", TextBox文件目录.Text)
            Else

                Dim str As Object = (subkey.GetValue("savepath"))
                Dim str1 As String
                ' This takes the root of the path, for example "D:\" from "D:\Scans" (or "/" on
                ' Linux), and compares it with GetLogicalDrives entries of the same form.
                Dim x = Path.GetPathRoot(str.ToString)
                Dim flag As Boolean = False
                Dim drives As String() = Directory.GetLogicalDrives()
                For i As Integer = 0 To drives.Length - 1
                    If drives(i) = x Then
                        flag = True
                        Exit For

                    End If
                Next

                ' The fallback to savefolder is shown but not written back, so the stored path
                ' stays in the registry for a later start when its drive is present again.
                If flag Then
                    TextBox文件目录.Text = str.ToString()
                Else
                    TextBox文件目录.Text = savefolder
                End If
                If Dir(TextBox文件目录.Text, FileAttribute.Normal) = "" Then
                    Directory.CreateDirectory(TextBox文件目录.Text)
                End If
            End If
        End If
        ' The key was opened or created writable in every branch, so this one Close releases it on
        ' every path that reaches it.
        subkey.Close()
        Return True
    End Function
    ''' <summary>
    ''' Resets the zoom to 100% and centres the image in Panel11 using the formula in the comment
    ''' below, showing "100%" in 临时文字 with the tick count at which it was set.
    ''' </summary>
    Private Sub RealitySize()
        Dim pw As Integer
        Dim ph As Integer
        pw = ImgWidth * 放大倍数 / 100
        ph = ImgHeight * 放大倍数 / 100
        放大倍数 = 100

        Dim picw As Integer
        Dim pich As Integer
        ' The start offset is half the overflow of the image over the panel. A 2000-wide image in
        ' an 800-wide panel gives 600; the offset is negative when the image is smaller. Dividing
        ' by the zoom factor has no effect at 100%. Width and height are those shown, swapped for
        ' RoateCount 1 and 3.
        picw = If(RoateCount = 1 Or RoateCount = 3, ImgHeight, ImgWidth) * 放大倍数 / 100
        pich = If(RoateCount = 1 Or RoateCount = 3, ImgWidth, ImgHeight) * 放大倍数 / 100
        临时文字 = CStr(100) & "%"
        临时文字时间 = GetTickCount()

        图片起始X = (picw - Panel11.Width) / 2
        图片起始Y = (pich - Panel11.Height) / 2

        图片起始X = 图片起始X * 100 / 放大倍数
        图片起始Y = 图片起始Y * 100 / 放大倍数
    End Sub

    ''' <summary>
    ''' Resets the view to no rotation; the start offsets are left as they were.
    ''' </summary>
    Private Sub RoatNormal()
        Dim tw As Integer
        Dim th As Integer

        tw = 0
        th = 0

        RoateCount = 0
        翻转角度 = 0
    End Sub

    ''' <summary>
    ''' Turns one quarter step forward, wrapping 3 to 0, with 翻转角度 always 90 times RoateCount. tw
    ''' and th are the shown width and height after the turn at the current zoom.
    ''' </summary>
    Private Sub RoatL()
        Dim tw As Integer
        Dim th As Integer

        tw = 0
        th = 0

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

        If RoateCount = 0 Or RoateCount = 2 Then
            tw = ImgWidth * 放大倍数 / 100
            th = ImgHeight * 放大倍数 / 100
        End If

        If RoateCount = 1 Or RoateCount = 3 Then
            tw = ImgHeight * 放大倍数 / 100
            th = ImgWidth * 放大倍数 / 100
        End If

        Dim X As Integer
        Dim Y As Integer
        ' The net shift is CInt(tw/2) - CInt(th/2) on X and the reverse on Y, the same change the
        ' centring formula gives when the shown sides swap. Example: a 2000x1000 image at 50%
        ' turning to 1 gives tw 500, th 1000, so X moves by -250 and Y by +250.
        X = 图片起始X - CInt(th / 2)   '图片原始中心坐标
        Y = 图片起始Y - CInt(tw / 2)

        图片起始X = X + CInt(tw / 2)
        图片起始Y = Y + CInt(th / 2)
    End Sub

    ''' <summary>
    ''' The same as RoatL but steps backward, wrapping 0 to 3, with the same start-offset shift for
    ''' the swapped sides.
    ''' </summary>
    Private Sub RoatR()
        Dim tw As Integer
        Dim th As Integer

        tw = 0
        th = 0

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
            tw = ImgWidth * 放大倍数 / 100
            th = ImgHeight * 放大倍数 / 100
        End If
        If RoateCount = 1 Or RoateCount = 3 Then
            tw = ImgHeight * 放大倍数 / 100
            th = ImgWidth * 放大倍数 / 100
        End If

        Dim picw As Integer
        Dim pich As Integer


        Dim X As Integer
        Dim Y As Integer
        X = 图片起始X - CInt(th / 2)  '图片原始中心坐标
        Y = 图片起始Y - CInt(tw / 2)

        图片起始X = X + CInt(tw / 2)
        图片起始Y = Y + CInt(th / 2)

    End Sub

    ''' <summary>
    ''' The file-type index and every watermark setting are copied into Config before
    ''' setConfigParameter and WriteRegistry2 run, so those two calls see the current values.
    ''' </summary>
    Public Sub SaveConfig()
        Config.文件格式Index = ComboBox文件类型.SelectedIndex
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
        WriteRegistry2()

    End Sub
    ''' <summary>
    ''' Writes every file in pathList as one image at location with LZW compression, using the codec
    ''' from getCodecForstring. One path is saved as a single frame. Several paths start a
    ''' multi-frame file with the first image, append each later one with SaveAdd, then flush. An
    ''' empty list writes nothing and still returns True; any exception returns False.
    ''' </summary>
    Public Function SaveMultipage(ByVal pathList As System.Collections.Generic.List(Of String), _
                                  ByVal location As String) As Boolean
        Dim bmmp As Bitmap = Nothing
        Dim ii As Integer = 0
        Dim encoderparameters As EncoderParameters
        Dim imagePar As ImageCodecInfo
        Dim b As EncoderParameter

        Try
            imagePar = getCodecForstring()

            If (pathList.Count = 1) Then
                bmmp = CType(Image.FromFile(pathList(0)), Bitmap)
                encoderparameters = New EncoderParameters(1)
                encoderparameters.Param(0) = New EncoderParameter(Encoder.Compression, CType(EncoderValue.CompressionLZW, Int64))
                bmmp.Save(location, imagePar, encoderparameters)
            ElseIf (pathList.Count > 1) Then
                Dim ist As Integer

                encoderparameters = New EncoderParameters(2)
                ' SaveFlag MultiFrame on the first Save opens a file that later SaveAdd calls
                ' extend; the first bitmap must stay open until the Flush because the file is tied
                ' to it.
                encoderparameters.Param(0) = New EncoderParameter(Encoder.SaveFlag, CType(EncoderValue.MultiFrame, Int64))
                encoderparameters.Param(1) = New EncoderParameter(Encoder.Compression, CType(EncoderValue.CompressionLZW, Int64))
                bmmp = CType(Image.FromFile(pathList(0)), Bitmap)
                bmmp.Save(location, imagePar, encoderparameters)
                ist = pathList.Count - 1
                ii = 1

                ' With three paths ist is 2, so the loop appends pathList(1) and pathList(2),
                ' disposing each one once it has been added.
                Do While (ii <= ist)
                    encoderparameters.Param(0) = New EncoderParameter(Encoder.SaveFlag, CType(EncoderValue.FrameDimensionPage, Int64))
                    encoderparameters.Param(1) = New EncoderParameter(Encoder.Compression, CType(EncoderValue.CompressionLZW, Int64))
                    Dim bmm As Bitmap

                    bmm = CType(Image.FromFile(pathList(ii)), Bitmap)
                    bmmp.SaveAdd(bmm, encoderparameters)
                    bmm.Dispose()
                    ii = (ii + 1)
                Loop

                ' Flush on the first bitmap closes the multi-frame file; without it the file is
                ' not completed.
                encoderparameters.Param(0) = New EncoderParameter(Encoder.SaveFlag, CType(EncoderValue.Flush, Int64))
                bmmp.SaveAdd(encoderparameters)
            End If

            Return (True)
        Catch ex As Exception
            Return (False)
        Finally
            ' The first bitmap is released here on success and on failure, which also frees its
            ' source file.
            If bmmp IsNot Nothing Then
                bmmp.Dispose()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Runs once the close has gone through. It clears isVideoWorking, saves the settings, calls
    ''' UninitBankCard, marks FilePropertie closed and closes ImagesJoin if it is shown.
    ''' </summary>
    Private Sub Scan_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        isVideoWorking = False
        SaveConfig()
        UninitBankCard()
        FilePropertie.isOpen = False
        If My.Forms.ImagesJoin.Visible = True Then
            My.Forms.ImagesJoin.Close()
        End If
    End Sub

    ''' <summary>
    ''' Each close attempt drops keycallbak, deletes SFZ_out.jpg in the application folder and
    ''' clears isAutoFocusThrRun. While TimerClose is off, the close is canceled and the timer
    ''' started, so the form closes only on a request made while the timer is enabled.
    ''' </summary>
    Private Sub Scan_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        keycallbak = Nothing
        If File.Exists(My.Application.Info.DirectoryPath & "\SFZ_out.jpg") Then
            File.Delete(My.Application.Info.DirectoryPath & "\SFZ_out.jpg")
        End If
        If isAutoFocusThrRun = True Then
            isAutoFocusThrRun = False
        End If
        If TimerClose.Enabled = False Then
            e.Cancel = True
            TimerClose.Enabled = True
        End If
    End Sub

    Private Sub Scan_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' 123 is F12 and 13 is Enter. Setting isGetBmp requests a capture. In ID mode the key is
        ' ignored while SFZ_out.jpg exists, and during a rename the key belongs to the label editor.
        If (e.KeyValue = 123 Or e.KeyValue = 13) And Not ListView1.LabelEdit Then
            ' In join mode 1 the view is refitted with SuitableSize before the capture request.
            If JoinInMainCam = 1 Then
                SuitableSize()
            End If
            If isSFZshoot = True Then
                If File.Exists(My.Application.Info.DirectoryPath & "\SFZ_out.jpg") Then
                    Exit Sub
                End If
                ' ID mode forces deskewing on, in Config and on the checkbox.
                Config.是否纠偏 = True
                If CheckBox自动纠偏.Checked = False Then
                    CheckBox自动纠偏.Checked = True
                End If
            End If
            ' A failing naming rule shows its message in the language picked by ComboBox语言 indices
            ' 0 to 7; any other index shows none, but the capture is still stopped.
            If Not CheckNameRule() Then
                If ComboBox语言.SelectedIndex = 0 Then MsgBox("自定义命名时,前缀或者后缀输入不能为空")
                If ComboBox语言.SelectedIndex = 1 Then MsgBox("自定義命名時,前綴或者後綴輸入不能為空")
                If ComboBox语言.SelectedIndex = 2 Then MsgBox("Prefix or suffix input can not be empty")
                If ComboBox语言.SelectedIndex = 3 Then MsgBox("カスタム名前の場合、プレフィックスまたは拡張子入力は空にできません。")
                If ComboBox语言.SelectedIndex = 4 Then MsgBox("L'entrée du préfixe ou du suffixe ne peut pas être vide lors de la personnalisation du nom")
                If ComboBox语言.SelectedIndex = 5 Then MsgBox("Beim Anpassen eines Namens kann der Präfix- oder Suffix-Eingang nicht leer sein")
                If ComboBox语言.SelectedIndex = 6 Then MsgBox("Prefisso o suffisso non può essere vuoto")
                If ComboBox语言.SelectedIndex = 7 Then MsgBox("La entrada de prefijo o sufijo no puede estar vacía")
                Exit Sub
            End If
            ' When isWiseShoot is True the key requests nothing. With a join mode and the second
            ' camera open, isJoinTakePhoto is set too, so both captures are requested together.
            If isWiseShoot = False Then
                If JoinInMainCam <> 0 And isOpenSecCam Then
                    isJoinTakePhoto = True
                End If
                isGetBmp = True
            End If
        End If
    End Sub

    Private Sub Scan_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        maxWidthConnet = 0
        maxHeighConnet = 0
        RefrehIsCanVideoThread()

        Dim ProcessCount As Integer
        Dim TitleText As String
        Dim FingerThread As Thread

        ' A form that is as tall or as wide as the working area, or larger, is resized to exactly
        ' the working area before it is centred further down.
        If Screen.PrimaryScreen.WorkingArea.Height <= Me.Height Or Screen.PrimaryScreen.WorkingArea.Width <= Me.Width Then
            Me.Height = Screen.PrimaryScreen.WorkingArea.Height
            Me.Width = Screen.PrimaryScreen.WorkingArea.Width
        End If

        ProcessCount = 0
        ' Counts the running processes with the first name and asks those with the other two names
        ' to close their main windows. If the count is above one, the first process with that name
        ' found by the second scan is killed.
        For Each proc As Process In Process.GetProcesses()
            ' A process that ends before its name is read is none of these three.
            Try
            If proc.ProcessName = "SyvolioScan_Window_2010" Then
                ProcessCount = ProcessCount + 1
            End If
            If proc.ProcessName = "SyvolioView_2012" Then
                proc.CloseMainWindow()
            End If
            If proc.ProcessName = "SyvolioShow" Then
                proc.CloseMainWindow()
            End If
            Catch ex As InvalidOperationException
            End Try
        Next
        If ProcessCount > 1 Then
            For Each proc As Process In Process.GetProcesses()
                Try
                If proc.ProcessName = "SyvolioScan_Window_2010" Then
                    proc.Kill()
                    Exit For
                End If
                Catch ex As InvalidOperationException
                End Try
            Next
        End If

        ' Config is filled here; every Config read in the rest of this method depends on it.
        ConfigInit()
        当前日期 = Format(Now, "yyyy-MM-dd")
        TextBox命名.Text = Config.命名规则
        TextBox后缀.Text = Config.命名后缀
        Config.命名规则 = TextBox命名.Text
        ' These two spacings are set to 5 and 0 on every start, whatever was stored before.
        Config.身份证间距 = 5
        Config.手动合并间隔 = 0
        上一次纠边 = Config.是否纠偏
        lastCamNum = 0
        isFaceSDK = 0
        isFaceSDKOpen = 0
        bitmapFace = Nothing
        isFaceCheck = 0
        isInitOcr = False
        isOCRworking = False
        If isUseOcrFun = False Then
            ' Setting Parent to Nothing takes the OCR tab out of its tab control when OCR is not
            ' in use.
            TabPage4.Parent = Nothing
            OCRToolStripMenuItem.Visible = False
        End If
        条码命名 = ""
        TextBox身份证间距.Text = CStr(Config.身份证间距)
        TextBox手动合并间隔.Text = CStr(Config.手动合并间隔)

        ' Maps naming modes 1 to 6 onto the radio buttons, with mode 6 on RadioButton8; checking a
        ' button raises its handler, which writes the same mode back. Any other value leaves the
        ' buttons as they were.
        If Config.命名方式 = 1 Then
            RadioButton1.Checked = True
            RadioButton2.Checked = False
            RadioButton3.Checked = False
            RadioButton4.Checked = False
            RadioButton5.Checked = False
            RadioButton8.Checked = False
        ElseIf Config.命名方式 = 2 Then
            RadioButton1.Checked = False
            RadioButton2.Checked = True
            RadioButton3.Checked = False
            RadioButton4.Checked = False
            RadioButton5.Checked = False
            RadioButton8.Checked = False
        ElseIf Config.命名方式 = 3 Then
            RadioButton1.Checked = False
            RadioButton2.Checked = False
            RadioButton3.Checked = True
            RadioButton4.Checked = False
            RadioButton5.Checked = False
            RadioButton8.Checked = False
        ElseIf Config.命名方式 = 4 Then
            RadioButton1.Checked = False
            RadioButton2.Checked = False
            RadioButton3.Checked = False
            RadioButton4.Checked = True
            RadioButton5.Checked = False
            RadioButton8.Checked = False
        ElseIf Config.命名方式 = 5 Then
            RadioButton1.Checked = False
            RadioButton2.Checked = False
            RadioButton3.Checked = False
            RadioButton4.Checked = False
            RadioButton5.Checked = True
            RadioButton8.Checked = False
        ElseIf Config.命名方式 = 6 Then
            RadioButton1.Checked = False
            RadioButton2.Checked = False
            RadioButton3.Checked = False
            RadioButton4.Checked = False
            RadioButton5.Checked = False
            RadioButton8.Checked = True
        End If

        TextBoxXDPI.Text = CStr(Config.XDPI)
        TextBoxYDPI.Text = CStr(Config.YDPI)
        Timer_CheckDev.Enabled = True
        CamControl_Load()
        ' The form is centred after CamControl_Load, using the size set above.
        Me.Top = (Screen.PrimaryScreen.WorkingArea.Height - Me.Height) / 2
        Me.Left = (Screen.PrimaryScreen.WorkingArea.Width - Me.Width) / 2
        ' Writes back the settings just loaded and adjusted, including the two fixed spacings.
        SaveConfig()
        FilePropertie.isOpen = False
        bm_缓存 = New Bitmap(240, 320)
        ' Assigning a new PrintDocument to the WithEvents field moves the Handles
        ' PrintDocument1.PrintPage link to the new instance.
        PrintDocument1 = New System.Drawing.Printing.PrintDocument()
        initdll()
        显示自动对焦按键()
        If CheckICModuel() Then
            ToolStripButton身份证.Visible = True
        Else
            ToolStripButton身份证.Visible = False
        End If

        TitleText = Text
        ' The update button is shown only when the title contains a fixed word, compared
        ' case-sensitively.
        If InStr(TitleText, "Ralretra", CompareMethod.Binary) > 0 Then
            Button_update.Visible = True
        Else
            Button_update.Visible = False
        End If

        ' CheckFingerModuel runs on its own thread so Load does not wait for it; a new Thread is a
        ' foreground thread by default, so it keeps the process alive until it ends.
        FingerThread = New Thread(AddressOf CheckFingerModuel)
        FingerThread.Start()
        ToolStrip1.Left = (GroupBox15.Width - ToolStrip1.Width) / 2

        ' The first checked box among colour, grey and black sets the colour format index 0, 1 or
        ' 2; if none is checked, colour is checked and used.
        If ColorCheckBox.Checked = True Then
            Config.颜色格式Index = 0
        ElseIf GrayCheckBox.Checked = True Then
            Config.颜色格式Index = 1
        ElseIf BlackCheckBox.Checked = True Then
            Config.颜色格式Index = 2
        Else
            ColorCheckBox.Checked = True
            Config.颜色格式Index = 0
        End If
    End Sub

    ''' <summary>
    ''' With the usual Delta of 120 and 3 scroll lines, 120 * 3 / 150 = 2.4 gives 2, so rolling
    ''' forward calls ZoomOut and rolling back calls ZoomIn. A small delta that rounds to 0 also
    ''' goes to ZoomIn. Zoom is only changed when JoinInMainCam is 0.
    ''' </summary>
    Private Sub Scan_MouseWheel(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseWheel
        Dim WheelLines As Integer
        WheelLines = e.Delta * SystemInformation.MouseWheelScrollLines / 150
        If WheelLines > 0 Then
            If JoinInMainCam = 0 Then
                ZoomOut()
            End If
        ElseIf JoinInMainCam = 0 Then
            ZoomIn()
        End If
    End Sub

    ''' <summary>
    ''' Keeps the toolstrip centred in GroupBox15, refits the video when the main camera is open,
    ''' and turns image merging and ID mode off when the form is minimized.
    ''' </summary>
    Private Sub Scan_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Resize
        ToolStrip1.Left = (GroupBox15.Width - ToolStrip1.Width) / 2
        If isOpenMainCam = True Then
            SuitableSize()
        End If
        If WindowState = FormWindowState.Minimized Then
            CheckBox图像合并.Checked = False
            CheckBox身份证.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' Can be called from any thread. Invoke runs DoSecCamTakePhoto on the form's UI thread and
    ''' blocks the caller until it returns.
    ''' </summary>
    Public Sub SecCamTakePhoto()
        Me.Invoke(New EventHandler(AddressOf DoSecCamTakePhoto))
    End Sub


End Class
