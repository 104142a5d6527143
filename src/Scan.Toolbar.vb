' Handles the Scan form's toolbar buttons, list menu items, trackbars and two timers. Most view
' buttons act only while isOpenMainCam is True, and the zoom and size buttons also need
' JoinInMainCam = 0. They pass on to ZoomIn, ZoomOut, SuitableSize, RealitySize or the rotation
' routines, which share the percentage 放大倍数, the origin 图片起始X and 图片起始Y, and RoateCount. The
' continuous-shoot timer checks mainBuf on each tick and raises isGetBmp to ask for a capture,
' while the merge timer runs once and reports. Print, preview and open act on ListView1's
' selection, whose Name holds each file path, and user text follows ComboBox语言's index 0 to 7.
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices
Imports System.Threading
Imports System
Imports System.Drawing
Imports System.Text
Imports Microsoft.VisualBasic
Imports Microsoft.VisualBasic.VBMath
Imports System.IO
Imports NPOI.SS.UserModel
Imports NPOI.HSSF.UserModel
Imports NPOI.SS.Util
Imports NPOI.SS
Imports System.Math
Imports Spire.Pdf
Imports Spire.Pdf.Graphics
Imports Spire.Pdf.Annotations
Imports System.Drawing.Printing


Partial Public Class Scan
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' The timer turns itself off before merging, so the merge runs once per enabling. The
    ''' completion text goes to the ImagesJoin form when CheckBox图像合并 is checked and to the
    ''' ShenFenZheng form otherwise. An index outside 0 to 7 leaves the label unchanged.
    ''' </summary>
    Private Sub Timer图像合并_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer图像合并.Tick
        Timer图像合并.Enabled = False
        图像合并函数()
        If CheckBox图像合并.Checked = True Then
            If ComboBox语言.SelectedIndex = 0 Then

                ImagesJoin.Label1.Text = "合并完成"
            ElseIf ComboBox语言.SelectedIndex = 1 Then

                ImagesJoin.Label1.Text = "合併完成"

            ElseIf ComboBox语言.SelectedIndex = 2 Then

                ImagesJoin.Label1.Text = "Complete"


            ElseIf ComboBox语言.SelectedIndex = 3 Then

                ImagesJoin.Label1.Text = "完了"


            ElseIf ComboBox语言.SelectedIndex = 4 Then

                ImagesJoin.Label1.Text = "Terminé"

            ElseIf ComboBox语言.SelectedIndex = 5 Then

                ImagesJoin.Label1.Text = "vollständig"


            ElseIf ComboBox语言.SelectedIndex = 6 Then

                ImagesJoin.Label1.Text = "Completo"

            ElseIf ComboBox语言.SelectedIndex = 7 Then

                ImagesJoin.Label1.Text = "Complete"


            End If

        Else


            If ComboBox语言.SelectedIndex = 0 Then


                ShenFenZheng.Label身份证.Text = "身份证拍摄完成"
            ElseIf ComboBox语言.SelectedIndex = 1 Then

                ShenFenZheng.Label身份证.Text = "身份證拍攝完成"

            ElseIf ComboBox语言.SelectedIndex = 2 Then

                ShenFenZheng.Label身份证.Text = "Complete"


            ElseIf ComboBox语言.SelectedIndex = 3 Then

                ShenFenZheng.Label身份证.Text = "身分証の撮影が終わりました。"


            ElseIf ComboBox语言.SelectedIndex = 4 Then

                ShenFenZheng.Label身份证.Text = "Photo d'identité terminée"

            ElseIf ComboBox语言.SelectedIndex = 5 Then

                ShenFenZheng.Label身份证.Text = "Personalauswahl abgeschlossen"


            ElseIf ComboBox语言.SelectedIndex = 6 Then

                ShenFenZheng.Label身份证.Text = "Completo"

            ElseIf ComboBox语言.SelectedIndex = 7 Then

                ShenFenZheng.Label身份证.Text = "Complete"


            End If
        End If
    End Sub

    ''' <summary>
    ''' Checks the main frame for a new, steady page and asks for one capture per page. The tick
    ''' turns its timer off first and back on last, so the interval restarts after the work, sleeps
    ''' included. The check runs only when startWiseShoot is False, and each tick leaves it True.
    ''' </summary>
    Private Sub Timer智能连拍_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer智能连拍.Tick
        Dim cc As Integer
        Dim T() As Integer = {0, 0, 0, 0, 0}
        Dim zb As Integer
        Timer智能连拍.Enabled = False
        If Not startWiseShoot Then
            zb = get_average(mainBuf, 图片宽度, 图片高度)
            ' The return value of biankuang is replaced just below, and only the bounds it writes
            ' into T decide. T(0) < T(1) and T(2) < T(3) give 1, e.g. {10, 600, 20, 400, 0}. Equal
            ' or crossed pairs such as {50, 50, ...} give -1, and the tick does nothing more.
            cc = biankuang(mainBuf, 图片宽度, 图片高度, zb, 30, T)
            If (T(0) >= T(1)) Or (T(2) >= T(3)) Then
                cc = -1
            Else
                cc = 1
            End If
            If cc > 0 Then
                ' wisecount grows on each tick where CompareBuf returns zero or more, and a
                ' negative result does not clear it. A shot is therefore due on every eleventh
                ' such tick, after which the count restarts from 0.
                If CompareBuf(mainBuf, vsBuf, 图片宽度, 图片高度, xcValue, RangeValue) >= 0 Then
                    wisecount = wisecount + 1
                    If wisecount > 10 Then
                        ' isljb stays True after a shot and is cleared only by a tick whose
                        ' CompareBuf result is negative, so the same page is not taken twice.
                        ' While it is True, the eleventh tick just resets the count.
                        If isljb = False Then
                            ' A join waits for the secondary frame, so it is asked for only
                            ' while that camera is open.
                            If Not isOpenSecCam Then
                                isJoinTakePhoto = False
                            ElseIf CheckBox与主画合并.Checked = True Then
                                isJoinTakePhoto = True
                            ElseIf CheckBox上下合并.Checked = True Then

                                isJoinTakePhoto = True
                            ElseIf CheckBox左右合并.Checked = True Then
                                isJoinTakePhoto = True
                            Else
                                isJoinTakePhoto = False
                            End If

                            Thread.Sleep(100)
                            ' isGetBmp is the capture request; isJoinTakePhoto is set first, so it
                            ' is already in place when the request is raised.
                            isGetBmp = True

                            ' The WiseShoot counter counts each capture request made here.
                            WiseShoot.count += 1
                            WiseShoot.Label2.Text = WiseShoot.count

                            If ComboBox语言.SelectedIndex = 0 Then

                                WiseShoot.Label3.Text = "拍照完成，请换纸"
                            ElseIf ComboBox语言.SelectedIndex = 1 Then

                                WiseShoot.Label3.Text = "拍照完成,請換紙"
                            ElseIf ComboBox语言.SelectedIndex = 2 Then

                                WiseShoot.Label3.Text = "Please Continue..."

                            ElseIf ComboBox语言.SelectedIndex = 3 Then

                                WiseShoot.Label3.Text = "写真を撮りました。紙を換えてください"

                            ElseIf ComboBox语言.SelectedIndex = 4 Then

                                WiseShoot.Label3.Text = "La photo est terminée"
                            ElseIf ComboBox语言.SelectedIndex = 5 Then

                                WiseShoot.Label3.Text = "Foto gemacht, bitte ändern Sie die Zeitung"

                            ElseIf ComboBox语言.SelectedIndex = 6 Then

                                WiseShoot.Label3.Text = "Prego, continui..."
                            ElseIf ComboBox语言.SelectedIndex = 7 Then

                                WiseShoot.Label3.Text = "Por favor, continúe..."

                            End If


                            Thread.Sleep(200)
                            ' Set after the prompt, this blocks further shots until CompareBuf
                            ' reports a change.
                            isljb = True


                        End If
                        wisecount = 0
                    End If
                Else
                    isljb = False
                End If
            End If
        End If
        startWiseShoot = True
        Timer智能连拍.Enabled = True
    End Sub

    ''' <summary>
    ''' Sends control 6 twice, first with a last argument of 0 and then with 1, and only while the
    ''' main camera is open.
    ''' </summary>
    Private Sub ToolStripButtonFocus_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonFocus.Click
        If isOpenMainCam = True Then
            CAM_CtlSetA(6, 0, 0)
            CAM_CtlSetA(6, 0, 1)
        End If
    End Sub

    ''' <summary>
    ''' Toggles crop mode. Either way the quarter-size buffer bm_缓存 is disposed and rebuilt, so
    ''' earlier contents are dropped. The size is rounded: 1920 x 1080 gives 480 x 270, and a width
    ''' of 2590 gives 648, since Math.Round sends 647.5 to the even number.
    ''' </summary>
    Private Sub ToolStripButton裁剪_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton裁剪.Click
        If isOpenMainCam = True Then
            If isCut = True Then
                isCut = False
                Me.Cursor = Cursors.Default
                If bm_缓存 IsNot Nothing Then
                    bm_缓存.Dispose()
                End If
                bm_缓存 = New Bitmap(CInt(Math.Round(图片宽度 / 4)), CInt(Math.Round(图片高度 / 4)))
            Else
                isCut = True
                If bm_缓存 IsNot Nothing Then
                    bm_缓存.Dispose()
                End If

                bm_缓存 = New Bitmap(CInt(Math.Round(图片宽度 / 4)), CInt(Math.Round(图片高度 / 4)))
                ' Entering crop mode resets the selection to a 1x1 rectangle at the origin; the
                ' buffer is a quarter of the image, as everywhere else.
                point1_rec.X = 0
                point1_rec.Y = 0
                point2_rec.X = 1
                point2_rec.Y = 1
                RcDraw.Width = 1
                RcDraw.Height = 1
                myCursor = GetCutCursor("cross_il.cur")
                Me.Cursor = myCursor
            End If
        End If
    End Sub

    ''' <summary>
    ''' ZoomOut raises the scale; the button does nothing while JoinInMainCam is not 0.
    ''' </summary>
    Private Sub ToolStripButton放大_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton放大.Click
        If isOpenMainCam = True AndAlso JoinInMainCam = 0 Then
            ZoomOut()
        End If
    End Sub

    Private Sub ToolStripButton放大1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton放大1.Click
        If isOpenMainCam = True AndAlso JoinInMainCam = 0 Then
            ZoomOut()
        End If
    End Sub

    ''' <summary>
    ''' Makes Panel11 fill the primary screen with the side controls hidden. The form bounds are
    ''' saved first so that ToolStripButton退出全屏 can put them back.
    ''' </summary>
    Private Sub ToolStripButton全屏_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton全屏.Click
        Panel6.Visible = False
        TabControl1.Visible = False
        ListView1.Visible = False
        Label15.Visible = False
        ButtonLoad.Visible = False
        ComboBox语言.Visible = False
        ScanFormTop = Me.Top
        ScanFormLeft = Me.Left
        ScanFormWidth = Me.Width
        ScanFormHeight = Me.Height
        Me.FormBorderStyle = Windows.Forms.FormBorderStyle.None
        Me.Height = Screen.PrimaryScreen.Bounds.Height
        Me.Width = Screen.PrimaryScreen.Bounds.Width
        Me.WindowState = FormWindowState.Normal
        Me.Top = 0
        Me.Left = 0
        Panel11.Height = Screen.PrimaryScreen.Bounds.Height

        Panel11.Width = Screen.PrimaryScreen.Bounds.Width
        Panel11.Top = 0
        Panel11.Left = 0

        Panel8.Top = Panel11.Height - Panel8.Height

        ' Panel8 is centred on the bottom edge: a screen 1920 wide and a Panel8 1000 wide give
        ' Left = 460.
        Panel8.Left = (Panel11.Width - Panel8.Width) / 2
        Panel8.BringToFront()
        Panel8.Focus()
        ' Timer1 runs only in full screen; ToolStripButton退出全屏 stops it again.
        Timer1.Enabled = True
        If isOpenMainCam = True Then
            SuitableSize()
        End If
    End Sub

    Private Sub ToolStripButton实际像素_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton实际像素.Click
        If isOpenMainCam = True AndAlso JoinInMainCam = 0 Then
            RealitySize()
        End If
    End Sub

    Private Sub ToolStripButton适合大小_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton适合大小.Click
        If isOpenMainCam = True AndAlso JoinInMainCam = 0 Then
            SuitableSize()
        End If

    End Sub

    Private Sub ToolStripButton缩小_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton缩小.Click
        If isOpenMainCam = True AndAlso JoinInMainCam = 0 Then
            ZoomIn()
        End If
    End Sub

    Private Sub ToolStripButton缩小1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton缩小1.Click
        If isOpenMainCam = True AndAlso JoinInMainCam = 0 Then
            ZoomIn()
        End If
    End Sub

    ''' <summary>
    ''' Reverses the full-screen switch from the bounds saved in ScanFormTop, ScanFormLeft,
    ''' ScanFormWidth and ScanFormHeight.
    ''' </summary>
    Private Sub ToolStripButton退出全屏_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton退出全屏.Click
        Me.FormBorderStyle = Windows.Forms.FormBorderStyle.Sizable
        Me.Top = ScanFormTop
        Me.Left = ScanFormLeft
        Me.Width = ScanFormWidth
        Me.Height = ScanFormHeight

        Panel6.Visible = True
        TabControl1.Visible = True
        ListView1.Visible = True
        Label15.Visible = True
        ButtonLoad.Visible = True
        ComboBox语言.Visible = True

        Panel8.SendToBack()
        ' Panel11 goes back to a fixed spot at (175, 5), ends where Panel6 begins and takes
        ' GroupBox15's width.
        Panel11.Top = 5
        Panel11.Left = 175
        Panel11.Height = Panel6.Top - Panel11.Top
        Panel11.Width = GroupBox15.Width
        If isOpenMainCam Then
            SuitableSize()
        End If

        Timer1.Enabled = False
    End Sub

    ''' <summary>
    ''' Rotation is refused while isVideoWorking is True. The steps run in a fixed order: rotate,
    ''' recompute the crop coordinates for that direction (1 after RoatL, 0 after RoatR), then
    ''' refresh the crop thread. The refusal message is always in Chinese, whatever ComboBox语言
    ''' holds.
    ''' </summary>
    Private Sub ToolStripButton右旋_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton右旋.Click
        If isOpenMainCam = True Then
            If Not isVideoWorking Then
                RoatL()
                选择后裁边坐标(1)
                RefrehCutThread()
            Else
                MsgBox("正在录像中,请勿旋转画面!")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same steps as ToolStripButton右旋_Click, for the second copy of the button.
    ''' </summary>
    Private Sub ToolStripButton右旋1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton右旋1.Click
        If isOpenMainCam = True Then
            If Not isVideoWorking Then
                RoatL()
                选择后裁边坐标(1)
                RefrehCutThread()
            Else
                MsgBox("正在录像中,请勿旋转画面!")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Mirror of the 右旋 handlers, using RoatR and crop direction 0.
    ''' </summary>
    Private Sub ToolStripButton左旋_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton左旋.Click


        If isOpenMainCam = True Then
            If Not isVideoWorking Then
                RoatR()
                选择后裁边坐标(0)
                RefrehCutThread()
            Else
                MsgBox("正在录像中,请勿旋转画面!")
            End If
        End If
    End Sub

    Private Sub ToolStripButton左旋1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton左旋1.Click
        If isOpenMainCam = True Then
            If Not isVideoWorking Then
                RoatR()
                选择后裁边坐标(0)
                RefrehCutThread()
            Else
                MsgBox("正在录像中,请勿旋转画面!")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Prints through PrintDocument1 after the print dialog. Each selected item sets the document
    ''' name to its path in Item.Name, so the last one selected names the job. Any item whose text
    ''' ends in pdf, in any letter case, shows a message and ends the handler before the dialog
    ''' opens, even when the other items are images.
    ''' </summary>
    Private Sub ToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem1.Click

        CheckBox身份证.Checked = False
        For Each Item As ListViewItem In ListView1.SelectedItems
            Dim the_filepath As String
            the_filepath = Item.Name


            PrintDocument1.DocumentName = the_filepath
            ' Strings.Right returns the whole text when it is shorter than three characters, so
            ' such names never match.
            If Strings.Right(Item.Text, 3).ToLower = "pdf" Then
                If ComboBox语言.SelectedIndex = 0 Then

                    MsgBox("暂不支持PDF文件打印")
                ElseIf ComboBox语言.SelectedIndex = 1 Then

                    MsgBox("暫不支持PDF文件打印")

                ElseIf ComboBox语言.SelectedIndex = 2 Then

                    MsgBox("PDF file printing is not supported temporarily")


                ElseIf ComboBox语言.SelectedIndex = 3 Then

                    MsgBox("PDFファイルの印刷はしばらくサポートされていません。")


                ElseIf ComboBox语言.SelectedIndex = 4 Then

                    MsgBox("L'impression de fichiers PDF n'est pas prise en charge pour le moment")

                ElseIf ComboBox语言.SelectedIndex = 5 Then

                    MsgBox("Der Pdf-Dateidruck wird derzeit nicht unterstützt")


                ElseIf ComboBox语言.SelectedIndex = 6 Then

                    MsgBox("La stampa file PDF non è supportata temporaneamente")
                ElseIf ComboBox语言.SelectedIndex = 7 Then

                    MsgBox("Impresión de archivos PDF no soportada temporalmente")


                End If
                Exit Sub
            End If
        Next
        PrintDialog1.Document = PrintDocument1
        If PrintDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
            PrintDocument1.Print()
        End If
    End Sub

    ''' <summary>
    ''' Preview follows the same pdf rule as ToolStripMenuItem1_Click but does not set DocumentName,
    ''' so the name from the last print stays.
    ''' </summary>
    Private Sub ToolStripMenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem2.Click
        CheckBox身份证.Checked = False
        For Each Item In ListView1.SelectedItems
            If Strings.Right(Item.Text, 3).ToLower = "pdf" Then
                If ComboBox语言.SelectedIndex = 0 Then

                    MsgBox("暂不支持PDF文件打印预览")
                ElseIf ComboBox语言.SelectedIndex = 1 Then

                    MsgBox("暫不支持PDF文件打印預覽")

                ElseIf ComboBox语言.SelectedIndex = 2 Then

                    MsgBox("PDF file print preview is not supported temporarily")

                ElseIf ComboBox语言.SelectedIndex = 3 Then

                    MsgBox("PDFファイルの印刷プレビューをサポートしていません。")


                ElseIf ComboBox语言.SelectedIndex = 4 Then

                    MsgBox("L'aperçu d'impression du fichier PDF n'est pas pris en charge pour le moment")

                ElseIf ComboBox语言.SelectedIndex = 5 Then

                    MsgBox("Die Druckvorschau von Pdf wird im Moment nicht unterstützt")


                ElseIf ComboBox语言.SelectedIndex = 6 Then

                    MsgBox("Anteprima di stampa file PDF non è supportata temporaneamente ")

                ElseIf ComboBox语言.SelectedIndex = 7 Then

                    MsgBox("Previsualización de impresión de archivos PDF no soportada temporalmente")


                End If
                Exit Sub
            End If
        Next

        PrintPreviewDialog1.Document = PrintDocument1
        ' Zoom 1 opens the preview at 100 percent.
        PrintPreviewDialog1.PrintPreviewControl.Zoom = 1
        PrintPreviewDialog1.WindowState = FormWindowState.Normal
        ' Mono's preview leaves its own print controller on the document: the one before it is put
        ' back, so that printing goes to the printer. The preview takes the document's controller
        ' as its own when it is one with a status dialog, as the print dialog leaves it, and would
        ' print: it starts from a plain one.
        Dim pc As Printing.PrintController = PrintDocument1.PrintController
        PrintDocument1.PrintController = New Printing.StandardPrintController()
        If PrintPreviewDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
            PrintDocument1.PrintController = pc
            PrintDocument1.Print()
        End If
        PrintDocument1.PrintController = pc
    End Sub

    ''' <summary>
    ''' Selects every row by index. On an empty list sum is -1, and the loop does not run.
    ''' </summary>
    Private Sub ToolStripMenuItem全选_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem全选.Click
        Dim I As Integer = 0
        Dim sum As Integer = ListView1.Items.Count - 1
        For I = 0 To sum
            ListView1.Items(I).Selected = True
        Next
    End Sub


    ''' <summary>
    ''' Works only while the main camera is open; otherwise the slider moves, but the camera, the
    ''' label and Config.亮度值 stay as they were. Focus returns to Panel2 after each move.
    ''' </summary>
    Private Sub TrackBar亮度_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TrackBar亮度.Scroll
        If isOpenMainCam = True Then
            CAM_ProSetA(0, TrackBar亮度.Value, 0)
            Label亮度.Text = TrackBar亮度.Value
            Config.亮度值 = TrackBar亮度.Value
            Panel2.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Same pattern for exposure, sent as control 4 through CAM_CtlSetA rather than CAM_ProSetA.
    ''' </summary>
    Private Sub TrackBar曝光_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TrackBar曝光.Scroll
        If isOpenMainCam = True Then
            CAM_CtlSetA(4, TrackBar曝光.Value, 0)
            Label曝光.Text = TrackBar曝光.Value
            Config.曝光值 = TrackBar曝光.Value
            Panel2.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Quality is stored even with no camera open; 导出PDF函数 uses Config.图像质量 as the JPEG quality.
    ''' </summary>
    Private Sub TrackBar图像质量_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TrackBar图像质量.Scroll
        Config.图像质量 = TrackBar图像质量.Value
        Label图像质量.Text = TrackBar图像质量.Value & "%"
    End Sub

    ''' <summary>
    ''' Only naming mode 1 advances the suffix. Val reads the leading number, so "0009" gives 9 and
    ''' "12a" gives 12. The incremented value is written to Config.命名后缀 before GetSuffix runs, and
    ''' GetSuffix's result then replaces it and is shown in TextBox后缀.
    ''' </summary>
    Public Sub UpdateSuffix()
        If Config.命名方式 = 1 Then
            Dim iSuffix As Integer = Val(Config.命名后缀)
            iSuffix = iSuffix + 1
            Config.命名后缀 = iSuffix
            Dim strSuffix As String
            strSuffix = GetSuffix()
            Config.命名后缀 = strSuffix
            TextBox后缀.Text = Config.命名后缀
        End If
    End Sub

    Public Function WriteRegistry() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Writes the save folder to HKEY_CURRENT_USER\ljbpathconfig as savepath. The key must already
    ''' exist: OpenSubKey returns Nothing for a missing key, and SetValue then throws, so True comes
    ''' back only after a write.
    ''' </summary>
    Public Function WriteRegistry2() As Boolean
        Dim system As Microsoft.Win32.RegistryKey = My.Computer.Registry.CurrentUser
        Dim systemnew As Microsoft.Win32.RegistryKey
        systemnew = system.OpenSubKey("ljbpathconfig", True)
        systemnew.SetValue("savepath", TextBox文件目录.Text)
        systemnew.Close()
        Return True
    End Function

    ''' <summary>
    ''' Lowers the display scale by one point, never below 5, and recomputes the view origin; 临时文字
    ''' and 临时文字时间 record the new percentage and the tick count at that moment. RoateCount 1 and 3
    ''' swap width and height, and a value outside 0 to 3 leaves both at 0.
    ''' </summary>
    Private Sub ZoomIn()
        Dim oriHeight As Integer = 0
        Dim oriWidth As Integer = 0
        If RoateCount = 0 Or RoateCount = 2 Then
            oriWidth = ImgWidth
            oriHeight = ImgHeight
        End If
        If RoateCount = 1 Or RoateCount = 3 Then
            oriWidth = ImgHeight
            oriHeight = ImgWidth
        End If
        放大倍数 = 放大倍数 - 1
        If 放大倍数 < 5 Then 放大倍数 = 5
        Dim newWidth, newHeight As Integer
        newWidth = Math.Round(oriWidth * 放大倍数 / 100)
        newHeight = Math.Round(oriHeight * 放大倍数 / 100)
        临时文字 = 放大倍数 & "%"
        临时文字时间 = GetTickCount()
        ' When the scaled image is smaller than Panel11 in both directions, the origin is half the
        ' size difference in screen pixels and is negative: 600 wide in an 800 panel gives -100.
        If newWidth < Panel11.Width And newHeight < Panel11.Height Then
            图片起始X = (newWidth - Panel11.Width) / 2
            图片起始Y = (newHeight - Panel11.Height) / 2
        Else
            图片起始X = (newWidth - Panel11.Width) / 2
            图片起始Y = (newHeight - Panel11.Height) / 2
            ' A side that covers the panel has its half-overflow turned into image pixels:
            ' ImgWidth 2000 at 50 percent is 1000 wide, (1000 - 800) / 2 = 100, and 100 * 100 / 50
            ' = 200. A side that is still smaller keeps its negative screen-pixel value.
            If newWidth >= Panel11.Width Then
                图片起始X = Math.Round((图片起始X * 100) / 放大倍数)
            End If
            If newHeight >= Panel11.Height Then
                图片起始Y = Math.Round((图片起始Y * 100) / 放大倍数)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same as ZoomIn, but the scale rises by two points and is capped at 400, so one step out is
    ''' undone by two steps in.
    ''' </summary>
    Private Sub ZoomOut()
        Dim oriHeight As Integer = 0
        Dim oriWidth As Integer = 0
        If RoateCount = 0 Or RoateCount = 2 Then
            oriWidth = ImgWidth
            oriHeight = ImgHeight
        End If
        If RoateCount = 1 Or RoateCount = 3 Then
            oriWidth = ImgHeight
            oriHeight = ImgWidth
        End If
        放大倍数 = 放大倍数 + 2
        If 放大倍数 > 400 Then 放大倍数 = 400
        Dim newWidth, newHeight As Integer
        newWidth = Math.Round(oriWidth * 放大倍数 / 100)
        newHeight = Math.Round(oriHeight * 放大倍数 / 100)
        临时文字 = 放大倍数 & "%"
        临时文字时间 = GetTickCount()
        If newWidth < Panel11.Width And newHeight < Panel11.Height Then
            图片起始X = (newWidth - Panel11.Width) / 2
            图片起始Y = (newHeight - Panel11.Height) / 2
        Else
            图片起始X = (newWidth - Panel11.Width) / 2
            图片起始Y = (newHeight - Panel11.Height) / 2
            If newWidth >= Panel11.Width Then
                图片起始X = Math.Round((图片起始X * 100) / 放大倍数)
            End If
            If newHeight >= Panel11.Height Then
                图片起始Y = Math.Round((图片起始Y * 100) / 放大倍数)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Hands each selected file to ShellExecute by the path kept in Item.Name, with no verb or
    ''' parameters. Nothing happens with an empty selection, and while CheckBox多页PDF is checked a
    ''' message is shown instead of opening.
    ''' </summary>
    Private Sub 打开ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 打开ToolStripMenuItem.Click
        If ListView1.SelectedItems.Count < 1 Then Exit Sub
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

                MsgBox("Si prega di fermare PDF ")

            ElseIf ComboBox语言.SelectedIndex = 7 Then

                MsgBox("Por favor, detenga PDF")


            End If
            Exit Sub
        End If

        For Each Item As ListViewItem In ListView1.SelectedItems
            Dim the_filepath As String
            the_filepath = Item.Name
            Dim sPath As String = Nothing
            Dim lpOperation As String = Nothing
            Dim lpParameters As String = Nothing
            ShellExecute(0, sPath, the_filepath, lpParameters, lpOperation, 3)
        Next

    End Sub

    ''' <summary>
    ''' Opens the main camera with the id, mode and size held in myMainCam. A nonzero result from
    ''' OpenCamera counts as failure: the change flags are cleared and isOpenMainCam keeps its
    ''' value. On success the open flags are set before SuitableSize fits the view, and any
    ''' exception ends the method without a message.
    ''' </summary>
    Public Sub 打开主摄像头(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            If OpenCamera(myMainCam.id, myMainCam.videoMode, myMainCam.width, myMainCam.height) <> 0 Then
                isChangeMainCam = False
                isChangePix = False
                isChangeMainCam = False
                Exit Sub
            End If

            isOpenMainCam = True
            FilePropertie.isOpen = True

            SuitableSize()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Writes one bitmap as a one-page PDF. The bitmap is saved as tempxx.jpg in My Documents, at
    ''' quality Config.图像质量 and with Config's DPI; that file becomes the page. The pdf_ calls run in
    ''' the order init, add page, save.
    ''' </summary>
    Private Sub 导出PDF函数(ByVal savePdfPath As String, ByVal xbm As Bitmap)
        Dim tempfilepath As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) & "\tempxx.jpg"
        Dim tempfilepathbuf As Byte()

        Dim myEncoderParameters As New EncoderParameters()
        myEncoderParameters.Param(0) = New EncoderParameter(System.Drawing.Imaging.Encoder.Quality, Config.图像质量)

        ' Get an ImageCodecInfo object that represents the JPEG codec.
        Dim imageEncoders() As ImageCodecInfo = ImageCodecInfo.GetImageEncoders()
        Dim jgpEncoder As ImageCodecInfo = Nothing
        ' The loop keeps the last encoder whose MIME type is image/jpeg.
        For Each codec As ImageCodecInfo In imageEncoders
            If codec.MimeType = "image/jpeg" Then jgpEncoder = codec
        Next
        ' SetResolution changes the caller's bitmap as well as the saved file.
        xbm.SetResolution(Config.XDPI, Config.YDPI)
        xbm.Save(tempfilepath, jgpEncoder, myEncoderParameters)
        ' Both paths reach the pdf_ routines as GB2312 bytes, so characters that code page lacks
        ' do not survive the conversion.
        tempfilepathbuf = System.Text.Encoding.GetEncoding("gb2312").GetBytes(savePdfPath)
        '开始生成pdf
        pdf_init()
        Dim tempBuf_File() As Byte = System.Text.Encoding.GetEncoding("gb2312").GetBytes(tempfilepath)
        pdf_addPage(tempBuf_File)
        pdf_save(tempfilepathbuf)
        ' The temp file is deleted only after pdf_save, so it exists for the whole PDF build.
        File.Delete(tempfilepath)

    End Sub

End Class
