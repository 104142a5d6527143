' Handles the scanner form's timer ticks and its toolbar and menu clicks. Camera close and reopen,
' and application shutdown, run as small state machines: a counter field (changcount, changcount2,
' close_state) moves one step per tick, and the timer is disabled and the counter reset at the
' last step. Timed and automatic repeat capture do not save images here; they set the
' isJoinTakePhoto and isGetBmp flags. Zoom, rotation and fullscreen handlers change the shared
' display fields (放大倍数, 图片起始X/Y, Panel11 bounds). Most camera handlers do nothing unless
' isOpenMainCam is set, and the zoom and fit handlers also need JoinInMainCam to be 0.
Imports System.IO
Imports System.IO.File
Imports System.IO.Path
Imports System.Text
Imports NPOI.HSSF.UserModel
Imports NPOI.SS.UserModel
Imports Microsoft.VisualBasic
Imports System.Drawing.Text
Imports System.Threading
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports System.Security.Cryptography
Imports Spire.Pdf
Imports Spire.Pdf.Fields
Imports System.Threading.Thread

Partial Public Class RalretraScan
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Hides Panel8 once the cursor has stayed still for more than 25 ticks in a row, and shows it
    ''' again when the cursor moves. CursorX and CursorY hold the position from the previous tick.
    ''' For example, 26 still ticks give CurCount 26, which is over 25, so the panel is hidden.
    ''' Timer1 only runs in fullscreen mode: the 全屏 button enables it and the 退出全屏 button disables
    ''' it.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Dim cursor1 As Point = Cursor.Position()
        Dim cursor2 As Point = Cursor.Position()
        ' Both readings are compared with the position saved on the previous tick, so a cursor
        ' that has not moved since then adds one to the idle count.
        If (Math.Abs(cursor1.X - CursorX) = 0 And Math.Abs(cursor2.Y - CursorY) = 0) Then
            CurCount = CurCount + 1
        End If
        cursor2 = Cursor.Position()
        cursor1 = Cursor.Position()
        ' Any movement on either axis shows the panel and restarts the idle count. This check runs
        ' after the increment above, so a tick with movement always ends with CurCount at 0.
        If (Math.Abs(cursor2.X - CursorX) > 0 Or Math.Abs(cursor1.Y - CursorY) > 0) Then
            Panel8.Visible = True
            CurCount = 0
        End If
        If (CurCount > 25) Then
            Panel8.Visible = False
        End If
        ' Saves the current position as the baseline for the next tick.
        CursorX = Cursor.Position.X
        CursorY = Cursor.Position.Y
    End Sub
    ''' <summary>
    ''' Reopens the main camera over three ticks. Tick 1 closes it, tick 2 checks the id and reopens
    ''' it with the mode and size in myMainCam, and tick 3 stops the timer and resets changcount so
    ''' the sequence can be started again. Because the steps are spread over ticks, there is one
    ''' timer interval between closing and reopening.
    ''' </summary>
    Private Sub Timer2切换_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer2切换.Tick
        changcount = changcount + 1
        If (changcount = 1) Then
            CloseCamera()
        ElseIf (changcount = 2) Then
            Dim IsOK As Boolean
            ' The reopen is skipped if 判断PID是否通过 rejects the id. The camera then stays closed, and
            ' the sequence still ends on tick 3.
            IsOK = 判断PID是否通过(myMainCam.id)
            If (IsOK = True) Then
                Try
                    Dim aa As Integer
                    aa = OpenCamera(myMainCam.id, myMainCam.videoMode, myMainCam.width, myMainCam.height)
                    ' OpenCamera reports success as 0. Only then is the camera marked open and the
                    ' preview refitted to the panel. Any other value clears the change flags
                    ' instead.
                    If (aa = 0) Then
                        isOpenMainCam = True
                        FilePropertie.isOpen = True
                        SuitableSize()
                    Else

                        isChangeMainCam = False
                        isChangePix = False
                        isChangeMainCam = False
                    End If
                Catch ex As Exception

                End Try

            End If
        ElseIf (changcount = 3) Then
            Timer2切换.Enabled = False
            changcount = 0
        End If
    End Sub
    ''' <summary>
    ''' Does the same three-tick close, check and reopen sequence for the secondary camera, using
    ''' changcount2 and mySecCam. Panel10 is repainted at the end of every tick that does not leave
    ''' early.
    ''' </summary>
    Private Sub Timer3切换_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer3切换.Tick
        changcount2 = changcount2 + 1
        If (changcount2 = 1) Then
            CloseCamera2()
        ElseIf (changcount2 = 2) Then
            Dim IsOK As Boolean
            IsOK = 判断PID是否通过(mySecCam.id)
            If (IsOK = True) Then
                Try
                    Dim aa As Integer
                    Dim i As Integer
                    aa = OpenCamera2(mySecCam.id, mySecCam.videoMode, mySecCam.width, mySecCam.height)
                    ' A nonzero result from OpenCamera2 is treated as failure. The code then picks
                    ' the first resolution in sImgWidth/sImgHeight whose area is at most 640×480
                    ' (307200 pixels), opens again at that size and selects it in the combo box.
                    ' For example, a list of 1920×1080, 1280×720, 640×480 picks index 2. If no
                    ' entry is small enough, index 0 is used.
                    If (aa <> 0) Then
                        Dim iRealIndex As Integer = 0
                        Dim iAllCount As Integer = sImgWidth.Length - 1
                        For i = 0 To iAllCount
                            If (sImgWidth(i) * sImgHeight(i)) <= 640 * 480 Then
                                iRealIndex = i
                                Exit For
                            End If
                        Next

                        mySecCam.width = sImgWidth(iRealIndex)
                        mySecCam.height = sImgHeight(iRealIndex)
                        OpenCamera2(mySecCam.id, mySecCam.videoMode, mySecCam.width, mySecCam.height)
                        ComboBox副头分辨率.SelectedIndex = iRealIndex
                        ' Leaving here skips the Panel10 repaint. changcount2 is already 2, so the
                        ' next tick still reaches step 3 and stops the timer.
                        Exit Sub

                    Else
                        isOpenSecCam = True

                        Dim a As Double
                        Dim b As Double
                        a = myMainCam.height / (Panel11.Height)
                        b = myMainCam.width / Panel11.Width
                        If (a < b) Then
                            a = b
                        End If
                        副头尺寸大小初始化()
                    End If
                Catch ex As Exception
                    ' If opening throws, the panel is repainted and the tick ends early. The
                    ' counter still moves on to step 3 on the next tick.
                    Panel10.Invalidate()
                    Exit Sub
                End Try

            End If
        ElseIf (changcount2 = 3) Then
            Timer3切换.Enabled = False
            changcount2 = 0
        End If
        Panel10.Invalidate()
    End Sub
    ''' <summary>
    ''' Shuts down over four ticks. Tick 1 does nothing, tick 2 closes the main camera if it is
    ''' open, tick 3 closes the secondary camera, and tick 4 closes the form and exits the
    ''' application. Errors from closing are swallowed, so shutdown always reaches tick 4.
    ''' </summary>
    Private Sub TimerClose_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerClose.Tick
        close_state = close_state + 1
        If (close_state = 2) Then
            If (isOpenMainCam = True) Then
                Try
                    CloseCamera()
                Catch ex1 As Exception

                End Try
            End If
        End If
        If (close_state = 3) Then
            If (isOpenSecCam = True) Then
                Try
                    CloseCamera2()
                Catch ex As Exception

                End Try
            End If
        End If
        If (close_state = 4) Then
            Me.Close()
            Application.Exit()
        End If
    End Sub
    ''' <summary>
    ''' While the main camera is open, calls CheckPaperAndFocus on every tick until FocuCount×400
    ''' reaches 600000. Starting from FocuCount 0, that is 1500 calls. After that, CcFocuCount
    ''' allows three more calls. The first comes on the tick where the count crosses the threshold,
    ''' so that tick makes two calls. Later ticks keep raising FocuCount but make no calls.
    ''' </summary>
    Private Sub TimerFocus_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerFocus.Tick
        If (isOpenMainCam = True) Then
            If FocuCount * 400 < 600000 Then
                CheckPaperAndFocus()
            End If
            FocuCount = FocuCount + 1
            If FocuCount * 400 >= 600000 Then
                If (CcFocuCount < 3) Then
                    CheckPaperAndFocus()
                End If
                CcFocuCount = CcFocuCount + 1
            End If
        End If
    End Sub
    ''' <summary>
    ''' Resets the repeat-shot counter and its label. Timer连拍 exits at once while shotCount is at or
    ''' above TimingShot.AllCount, so this must run before that timer is enabled again.
    ''' </summary>
    Public Sub SetShotCount()
        shotCount = 0
        TimingShot.Label4.Text = shotCount
    End Sub
    ''' <summary>
    ''' Takes one shot per tick by raising isGetBmp, until shotCount reaches TimingShot.AllCount.
    ''' For example, with AllCount 5, the fifth tick sets shotCount to 5 and disables the timer.
    ''' </summary>
    Private Sub Timer连拍_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer连拍.Tick
        If (shotCount >= TimingShot.AllCount) Then Exit Sub
        ' In isSFZshoot mode, a tick is skipped without counting while SFZ_out.jpg exists in the
        ' application folder. Automatic correction is forced on both in Config and on the check
        ' box.
        If (isSFZshoot = True) Then
            If (File.Exists(My.Application.Info.DirectoryPath + "\SFZ_out.jpg") = True) Then
                Exit Sub
            End If
            Config.是否纠偏 = True
            If (CheckBox自动纠偏.Checked = False) Then
                CheckBox自动纠偏.Checked = True
            End If
        End If

        ' isJoinTakePhoto is set when any one of the three merge check boxes is ticked. Their
        ' order does not matter, since each gives the same result.
        If (CheckBox与主画合并.Checked = True) Then
            isJoinTakePhoto = True
        ElseIf (CheckBox上下合并.Checked = True) Then
            isJoinTakePhoto = True
        ElseIf (CheckBox左右合并.Checked = True) Then
            isJoinTakePhoto = True
        Else
            isJoinTakePhoto = False
        End If

        ' This sleep blocks the UI thread for 100 ms before the capture flag is raised.
        System.Threading.Thread.Sleep(100)
        isGetBmp = True

        shotCount = shotCount + 1
        TimingShot.Label4.Text = shotCount
        If TimingShot.Label4.Visible = False Then
            TimingShot.Label4.Visible = True
        End If
        If (shotCount >= TimingShot.AllCount) Then
            Timer连拍.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' Runs once per enable, because it disables itself before calling 图像合并函数. The completion text
    ''' goes to the merge dialog when CheckBox图像合并 is ticked, and to the ID-card dialog otherwise.
    ''' Language indexes 0, 1 and 2 give simplified Chinese, traditional Chinese and English. Any
    ''' other index leaves the label unchanged.
    ''' </summary>
    Private Sub Timer图像合并_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer图像合并.Tick
        Timer图像合并.Enabled = False
        图像合并函数()
        If (CheckBox图像合并.Checked = True) Then
            If (ComboBox语言.SelectedIndex = 0) Then
                ImagesJoin.Label1.Text = "合并完成"
            ElseIf (ComboBox语言.SelectedIndex = 1) Then
                ImagesJoin.Label1.Text = "合併完成"
            ElseIf (ComboBox语言.SelectedIndex = 2) Then
                ImagesJoin.Label1.Text = "Complete"
            End If
        Else
            If (ComboBox语言.SelectedIndex = 0) Then
                ShenFenZheng.Label身份证.Text = "身份证拍摄完成"
            ElseIf (ComboBox语言.SelectedIndex = 1) Then
                ShenFenZheng.Label身份证.Text = "身份證拍攝完成"
            ElseIf (ComboBox语言.SelectedIndex = 2) Then
                ShenFenZheng.Label身份证.Text = "Complete"
            End If
        End If
    End Sub

    ''' <summary>
    ''' Automatic capture when the paper settles. The timer is disabled during the work, including
    ''' the two sleeps, and enabled again at the end, so the interval restarts after each pass. When
    ''' startWiseShoot is already set, the tick jumps to label_01 and skips all detection, only
    ''' setting startWiseShoot again and restarting the timer. Detection runs only on a tick that
    ''' starts with startWiseShoot False.
    ''' </summary>
    Private Sub Timer智能连拍_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer智能连拍.Tick
        Dim index As Integer
        Dim aveValue As Integer
        ' The array has five elements (0 to 4). biankuang fills it, and only elements 0 to 3 are
        ' read below.
        Dim temp(4) As Integer
        Timer智能连拍.Enabled = False
        If (startWiseShoot = True) Then
            GoTo Label_01
        End If
        aveValue = get_average(mainBuf, 图片宽度, 图片高度)
        index = biankuang(mainBuf, 图片宽度, 图片高度, aveValue, 30, temp)
        ' biankuang's return value is overwritten. Only the order of the values in temp decides
        ' the outcome: 1 when temp(0) < temp(1) and temp(2) < temp(3), otherwise -1.
        If ((temp(0) < temp(1) And temp(2) < temp(3))) Then
            index = 1
        Else
            index = -1
        End If


        If (index > 0) Then
            ' Each tick where CompareBuf returns 0 or more adds one to wisecount. On the 11th such
            ' tick, a shot is taken unless isljb is already set, and wisecount goes back to 0
            ' either way. A negative comparison clears isljb, which allows the next shot. When
            ' index is -1, neither wisecount nor isljb changes.
            If (CompareBuf(mainBuf, vsBuf, 图片宽度, 图片高度, xcValue, RangeValue) >= 0) Then
                wisecount = wisecount + 1
                If (wisecount > 10) Then
                    If (isljb = False) Then

                        If (CheckBox与主画合并.Checked = True) Then
                            isJoinTakePhoto = True
                        ElseIf (CheckBox上下合并.Checked = True) Then
                            isJoinTakePhoto = True
                        ElseIf (CheckBox左右合并.Checked = True) Then
                            isJoinTakePhoto = True
                        Else
                            isJoinTakePhoto = False
                        End If
                        System.Threading.Thread.Sleep(100)
                        isGetBmp = True
                        WiseShoot.count = WiseShoot.count + 1
                        WiseShoot.Label2.Text = WiseShoot.count
                        If (ComboBox语言.SelectedIndex = 0) Then
                            WiseShoot.Label3.Text = "拍照完成，请换纸"
                        ElseIf (ComboBox语言.SelectedIndex = 1) Then
                            WiseShoot.Label3.Text = "拍照完成,請換紙"
                        ElseIf (ComboBox语言.SelectedIndex = 2) Then
                            WiseShoot.Label3.Text = "Please Continue..."
                        End If
                        System.Threading.Thread.Sleep(200)
                        ' Setting isljb means one shot per settled sheet. No new shot is taken
                        ' until CompareBuf goes negative.
                        isljb = True
                    End If
                    wisecount = 0
                End If
            Else
                isljb = False
            End If
        End If
label_01:
        startWiseShoot = True
        Timer智能连拍.Enabled = True
    End Sub
    ''' <summary>
    ''' Sends two CAM_CtlSetA calls with the same first two arguments: first with 0 and then with 1
    ''' as the last argument.
    ''' </summary>
    Private Sub ToolStripButtonFocus_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonFocus.Click
        If (isOpenMainCam = True) Then
            CAM_CtlSetA(6, 0, 0)
            CAM_CtlSetA(6, 0, 1)
        End If
    End Sub
    ''' <summary>
    ''' Switches crop mode. The old bm_缓存 is disposed before it is replaced, so its GDI resources
    ''' are freed. Turning crop mode off restores the default cursor and sizes the buffer to a
    ''' quarter of 图片宽度×图片高度, for example 2592×1944 gives 648×486. Turning it on sizes the buffer to
    ''' Panel11, resets the selection to a 1×1 rectangle at the origin, and loads the cross cursor
    ''' from the Cursors folder. The Cursor constructor throws if that file is missing.
    ''' </summary>
    Private Sub ToolStripButton裁剪_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton裁剪.Click
        If (isOpenMainCam = True) Then
            If (isCut = True) Then
                isCut = False
                Me.Cursor = System.Windows.Forms.Cursors.Default

                If Not bm_缓存 Is Nothing Then
                    bm_缓存.Dispose()
                End If

                bm_缓存 = New System.Drawing.Bitmap(图片宽度 / 4.0, 图片高度 / 4.0)
            Else
                isCut = True

                If Not bm_缓存 Is Nothing Then
                    bm_缓存.Dispose()
                End If
                bm_缓存 = New System.Drawing.Bitmap(Panel11.Width, Panel11.Height)

                point1_rec.X = 0
                point1_rec.Y = 0
                point2_rec.X = 1
                point2_rec.Y = 1
                RcDraw.Width = 1
                RcDraw.Height = 1
                myCursor = New System.Windows.Forms.Cursor(My.Application.Info.DirectoryPath & "\Cursors\cross_il.cur")
                Me.Cursor = myCursor
            End If
        End If
    End Sub
    ''' <summary>
    ''' Calls ZoomOut, which raises 放大倍数 by 2, up to a maximum of 400.
    ''' </summary>
    Private Sub ToolStripButton放大_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton放大.Click
        If (isOpenMainCam = True) Then
            If (JoinInMainCam = 0) Then
                ZoomOut()
            End If

        End If
    End Sub
    Private Sub ToolStripButton放大1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton放大1.Click
        If (isOpenMainCam = True) Then
            If (JoinInMainCam = 0) Then
                ZoomOut()
            End If

        End If
    End Sub
    ''' <summary>
    ''' Enters fullscreen. It hides the side controls, saves the form bounds in the ScanForm* fields
    ''' for 退出全屏, removes the border and sizes the form and Panel11 to the primary screen. Panel8 is
    ''' centred along the bottom edge, for example at Left 760 for a 1920-wide screen and a 400-wide
    ''' panel. Timer1 is started so Panel8 hides when the cursor is idle.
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
        FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Height = Screen.PrimaryScreen.Bounds.Height
        Me.Width = Screen.PrimaryScreen.Bounds.Width
        WindowState = FormWindowState.Normal
        Me.Top = 0
        Me.Left = 0
        Panel11.Height = Screen.PrimaryScreen.Bounds.Height
        Panel11.Width = Screen.PrimaryScreen.Bounds.Width
        Panel11.Top = 0
        Panel11.Left = 0
        Panel8.Top = Panel11.Height - Panel8.Height
        Panel8.Left = (Panel11.Width - Panel8.Width) / 2
        Panel8.BringToFront()
        Timer1.Enabled = True
        If (isOpenMainCam = True) Then
            SuitableSize()
        End If
    End Sub
    Private Sub ToolStripButton实际像素_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton实际像素.Click
        If (isOpenMainCam = True) Then
            If (JoinInMainCam = 0) Then
                RealitySize()
            End If
        End If
    End Sub
    Private Sub ToolStripButton适合大小_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton适合大小.Click
        If (isOpenMainCam = True) Then
            If (JoinInMainCam = 0) Then
                SuitableSize()
            End If
        End If
    End Sub
    Private Sub ToolStripButton缩小_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton缩小.Click
        If (isOpenMainCam = True) Then
            If (JoinInMainCam = 0) Then
                ZoomIn()
            End If

        End If
    End Sub
    Private Sub ToolStripButton缩小1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton缩小1.Click
        If (isOpenMainCam = True) Then
            If (JoinInMainCam = 0) Then
                ZoomIn()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Leaves fullscreen by restoring the saved bounds and the hidden controls. Panel11 goes back
    ''' to (175, 5), with its height running to Panel6.Top and its width matching GroupBox15. The
    ''' preview is refitted, and Timer1 is stopped so it no longer hides Panel8.
    ''' </summary>
    Private Sub ToolStripButton退出全屏_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton退出全屏.Click
        FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable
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
        Panel11.Top = 5
        Panel11.Left = 175
        Panel11.Height = Panel6.Top - Panel11.Top
        Panel11.Width = GroupBox15.Width
        If (isOpenMainCam = True) Then
            SuitableSize()
        End If
        Timer1.Enabled = False
    End Sub
    ''' <summary>
    ''' Rotation is refused while isVideoWorking is set. The 右旋 buttons call RoatL together with
    ''' 选择后裁边坐标(1), and the 左旋 buttons call RoatR with 选择后裁边坐标(0). Each is followed by
    ''' RefrehCutThread. The warning message is in Chinese only, whatever the selected language.
    ''' </summary>
    Private Sub ToolStripButton右旋_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton右旋.Click
        If (isOpenMainCam = True) Then
            If (isVideoWorking = False) Then
                RoatL()
                选择后裁边坐标(1)
                RefrehCutThread()
            Else
                MsgBox("正在录像中,请勿旋转画面!")
            End If
        End If
    End Sub
    Private Sub ToolStripButton右旋1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton右旋1.Click
        If (isOpenMainCam = True) Then
            If (isVideoWorking = False) Then
                RoatL()
                选择后裁边坐标(1)
                RefrehCutThread()
            Else
                MsgBox("正在录像中,请勿旋转画面!")
            End If
        End If
    End Sub
    Private Sub ToolStripButton左旋_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton左旋.Click
        If (isOpenMainCam = True) Then
            If (isVideoWorking = False) Then
                RoatR()
                选择后裁边坐标(0)
                RefrehCutThread()
            Else
                MsgBox("正在录像中,请勿旋转画面!")
            End If
        End If
    End Sub
    Private Sub ToolStripButton左旋1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton左旋1.Click
        If (isOpenMainCam = True) Then
            If (isVideoWorking = False) Then
                RoatR()
                选择后裁边坐标(0)
                RefrehCutThread()
            Else
                MsgBox("正在录像中,请勿旋转画面!")
            End If
        End If
    End Sub
    ''' <summary>
    ''' Prints the selected items. Each selected item's Name is assigned to DocumentName in turn, so
    ''' the last one is used. The whole print is cancelled if any selected item's text ends in
    ''' "pdf", compared on its last three characters and ignoring case, so "A.PDF" matches.
    ''' </summary>
    Private Sub ToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem1.Click
        CheckBox身份证.Checked = False
        For Each lvi As ListViewItem In ListView1.SelectedItems
            Dim aa As String
            aa = lvi.Name
            PrintDocument1.DocumentName = aa
            Dim tempfilename As String
            tempfilename = Strings.Right(lvi.Text, 3)
            If (tempfilename.ToLower = "pdf") Then
                If (ComboBox语言.SelectedIndex = 0) Then
                    MsgBox("暂不支持PDF文件打印")
                ElseIf (ComboBox语言.SelectedIndex = 1) Then
                    MsgBox("暫不支持PDF文件打印")
                ElseIf (ComboBox语言.SelectedIndex = 2) Then
                    MsgBox("PDF file printing is not supported temporarily")
                End If
                Exit Sub
            End If
        Next
        PrintDialog1.Document = PrintDocument1
        If (PrintDialog1.ShowDialog() = DialogResult.OK) Then
            PrintDocument1.Print()
        End If
    End Sub
    ''' <summary>
    ''' Print preview with the same PDF check. Zoom 1 shows the page at 100%. Print is called only
    ''' if the preview dialog returns OK.
    ''' </summary>
    Private Sub ToolStripMenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem2.Click
        CheckBox身份证.Checked = False
        For Each lvi As ListViewItem In ListView1.SelectedItems
            Dim tempfilename As String
            tempfilename = Strings.Right(lvi.Text, 3)
            If (tempfilename.ToLower = "pdf") Then
                If (ComboBox语言.SelectedIndex = 0) Then
                    MsgBox("暂不支持PDF文件打印预览")
                ElseIf (ComboBox语言.SelectedIndex = 1) Then
                    MsgBox("暫不支持PDF文件打印預覽")
                ElseIf (ComboBox语言.SelectedIndex = 2) Then
                    MsgBox("PDF file print preview is not supported temporarily")
                End If
                Exit Sub
            End If
        Next

        PrintPreviewDialog1.Document = PrintDocument1
        AddHandler PrintDocument1.PrintPage, AddressOf Me.PrintDocument1_PrintPage
        PrintPreviewDialog1.PrintPreviewControl.Zoom = 1
        PrintPreviewDialog1.WindowState = FormWindowState.Normal
        If (PrintPreviewDialog1.ShowDialog() = DialogResult.OK) Then
            PrintDocument1.Print()

        End If
    End Sub
    ''' <summary>
    ''' Selects every list item. For an empty list endcount is -1, so the loop does not run.
    ''' </summary>
    Private Sub ToolStripMenuItem全选_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem全选.Click
        Dim endcount As Integer
        Dim i As Integer
        i = 0
        endcount = ListView1.Items.Count - 1
        For i = 0 To endcount
            ListView1.Items(i).Selected = True
        Next
    End Sub
    ''' <summary>
    ''' Applies brightness to the open main camera, shows the value and stores it in Config. Focus
    ''' then moves to Panel2, so the track bar no longer takes keyboard input.
    ''' </summary>
    Private Sub TrackBar亮度_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TrackBar亮度.Scroll
        If (isOpenMainCam = True) Then
            CAM_ProSetA(0, TrackBar亮度.Value, 0)
            Label亮度.Text = TrackBar亮度.Value
            Config.亮度值 = TrackBar亮度.Value
            Panel2.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Applies exposure through CAM_CtlSetA with selector 4, then updates the label and Config in
    ''' the same way as brightness.
    ''' </summary>
    Private Sub TrackBar曝光_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TrackBar曝光.Scroll
        If (isOpenMainCam = True) Then
            CAM_CtlSetA(4, TrackBar曝光.Value, 0)
            Label曝光.Text = TrackBar曝光.Value
            Config.曝光值 = TrackBar曝光.Value
            Panel2.Focus()
        End If
    End Sub
    ''' <summary>
    ''' The stored quality is the JPEG quality that 导出PDF函数 uses when it writes the temporary page
    ''' image.
    ''' </summary>
    Private Sub TrackBar图像质量_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TrackBar图像质量.Scroll
        Config.图像质量 = TrackBar图像质量.Value
        Label图像质量.Text = TrackBar图像质量.Value & "%"
    End Sub
    ''' <summary>
    ''' Runs only when naming mode 1 is selected. Val reads the number at the start of the current
    ''' suffix, and gives 0 if there is none. For example, "007" becomes 7 and then 8. That number
    ''' is written to Config.命名后缀 before GetSuffix is called, and GetSuffix's result then replaces
    ''' it and is shown in the text box.
    ''' </summary>
    Public Sub UpdateSuffix()
        If (Config.命名方式 = 1) Then
            Dim suffix As String
            Dim num_suffix As Integer
            num_suffix = Val(Config.命名后缀)
            num_suffix = num_suffix + 1
            Config.命名后缀 = num_suffix
            suffix = GetSuffix()
            Config.命名后缀 = suffix
            TextBox后缀.Text = Config.命名后缀
        End If
    End Sub
    Public Function WriteRegistry() As Boolean
        Return (True)
    End Function
    ''' <summary>
    ''' Writes the save directory text to the savepath value under HKCU\ljbpathconfig. OpenSubKey
    ''' returns Nothing when the key is missing, so the key must already exist or SetValue fails.
    ''' </summary>
    Public Function WriteRegistry2() As Boolean
        Dim HKCU As RegistryKey = My.Computer.Registry.CurrentUser
        Dim mykey As RegistryKey = HKCU.OpenSubKey("ljbpathconfig", True)
        mykey.SetValue("savepath", TextBox文件目录.Text)
        mykey.Close()
        Return (True)
    End Function
    ''' <summary>
    ''' Lowers 放大倍数 by 1, down to a minimum of 5. For a quarter turn (RoateCount 1 or 3) the image
    ''' width and height are swapped before scaling. The new percentage is placed in 临时文字 and
    ''' stamped with GetTickCount.
    ''' </summary>
    Private Sub ZoomIn()
        Dim old_width As Integer
        Dim old_height As Integer
        Dim tempInt As Integer
        Dim tempInt1 As Integer
        old_width = 0
        old_height = 0
        If (RoateCount = 0 Or RoateCount = 2) Then
            old_width = ImgWidth
            old_height = ImgHeight
        End If
        If (RoateCount = 1 Or RoateCount = 3) Then
            old_width = ImgHeight
            old_height = ImgWidth
        End If
        放大倍数 = 放大倍数 - 1
        If (放大倍数 < 5) Then
            放大倍数 = 5
        End If
        tempInt = old_width * 放大倍数 / 100
        tempInt1 = old_height * 放大倍数 / 100
        临时文字 = 放大倍数 & "%"

        临时文字时间 = GetTickCount()
        ' Every offset starts as half the difference between the scaled size and the panel size.
        ' The offset is negative when the image is smaller than the panel, and it then stays in
        ' panel pixels. On an axis where the scaled image covers the panel, the offset is
        ' converted back to unscaled image units. For example, width 2000 at 80% gives 1600; in a
        ' 1000-wide panel that is (1600-1000)/2 = 300, then 300×100/80 = 375.
        If Not ((tempInt >= Panel11.Width) Or (tempInt1 >= Panel11.Height)) Then
            图片起始X = (tempInt - Panel11.Width) / 2
            图片起始Y = (tempInt1 - Panel11.Height) / 2
        Else
            图片起始X = (tempInt - Panel11.Width) / 2
            图片起始Y = (tempInt1 - Panel11.Height) / 2
            If (tempInt >= Panel11.Width) Then
                图片起始X = 图片起始X * 100 / 放大倍数
            End If
            If (tempInt1 >= Panel11.Height) Then
                图片起始Y = 图片起始Y * 100 / 放大倍数
            End If
        End If
    End Sub
    ''' <summary>
    ''' Same calculation as ZoomIn, except that 放大倍数 rises by 2 and is capped at 400.
    ''' </summary>
    Private Sub ZoomOut()
        Dim old_width As Integer
        Dim old_height As Integer
        Dim tempInt As Integer
        Dim tempInt1 As Integer
        old_width = 0
        old_height = 0
        If (RoateCount = 0 Or RoateCount = 2) Then
            old_width = ImgWidth
            old_height = ImgHeight
        End If
        If (RoateCount = 1 Or RoateCount = 3) Then
            old_width = ImgHeight
            old_height = ImgWidth
        End If
        放大倍数 = 放大倍数 + 2
        If (放大倍数 > 400) Then
            放大倍数 = 400
        End If
        tempInt = old_width * 放大倍数 / 100
        tempInt1 = old_height * 放大倍数 / 100
        临时文字 = 放大倍数 & "%"

        临时文字时间 = GetTickCount()
        If Not ((tempInt >= Panel11.Width) Or (tempInt1 >= Panel11.Height)) Then
            图片起始X = (tempInt - Panel11.Width) / 2
            图片起始Y = (tempInt1 - Panel11.Height) / 2
        Else
            图片起始X = (tempInt - Panel11.Width) / 2
            图片起始Y = (tempInt1 - Panel11.Height) / 2
            If (tempInt >= Panel11.Width) Then
                图片起始X = 图片起始X * 100 / 放大倍数
            End If
            If (tempInt1 >= Panel11.Height) Then
                图片起始Y = 图片起始Y * 100 / 放大倍数
            End If
        End If
    End Sub

    ''' <summary>
    ''' Opens the main camera with the settings in myMainCam. It works like step 2 of Timer2切换 but
    ''' without the 判断PID是否通过 check. It has an event-handler signature but no Handles clause.
    ''' Exceptions are swallowed.
    ''' </summary>
    Public Sub 打开主摄像头(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            Dim aa As Integer
            aa = OpenCamera(myMainCam.id, myMainCam.videoMode, myMainCam.width, myMainCam.height)
            If (aa = 0) Then
                isOpenMainCam = True
                FilePropertie.isOpen = True
                SuitableSize()
            Else
                isChangeMainCam = False
                isChangePix = False
                isChangeMainCam = False
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Exports one bitmap as a one-page PDF. The bitmap is first saved as a JPEG, using Config
    ''' quality and DPI, to the fixed file tempxx.jpg in My Documents. Both paths are then passed as
    ''' GB2312 bytes to pdf_init, pdf_addPage and pdf_save, in that order, and the temporary file is
    ''' deleted. SetResolution changes the caller's bitmap too.
    ''' </summary>
    Private Sub 导出PDF函数(ByVal savePdfPath As String, ByVal xbm As Bitmap)
        Dim pdf_path() As Byte

        Dim str_temppath As String
        str_temppath = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) & "\tempxx.jpg"
        Dim jgpEncoder As ImageCodecInfo
        Dim myEncoderParameters As New EncoderParameters()
        myEncoderParameters.Param(0) = New EncoderParameter(System.Drawing.Imaging.Encoder.Quality, Config.图像质量)
        Dim codecs() As ImageCodecInfo = ImageCodecInfo.GetImageEncoders()
        jgpEncoder = Nothing
        ' If more than one encoder has the JPEG MIME type, the last one found is used.
        For Each codec As ImageCodecInfo In codecs
            If codec.MimeType = "image/jpeg" Then
                jgpEncoder = codec
            End If
        Next
        xbm.SetResolution(Config.XDPI, Config.YDPI)
        xbm.Save(str_temppath, jgpEncoder, myEncoderParameters)
        ' Characters in the path that GB2312 cannot encode are replaced by the encoder's fallback
        ' character.
        pdf_path = System.Text.Encoding.GetEncoding("gb2312").GetBytes(savePdfPath)
        pdf_init()
        Dim temppathofpdf() As Byte
        temppathofpdf = System.Text.Encoding.GetEncoding("gb2312").GetBytes(str_temppath)
        pdf_addPage(temppathofpdf)
        pdf_save(pdf_path)
        File.Delete(str_temppath)
    End Sub

    ''' <summary>
    ''' Opens each selected item with the shell, using the path stored in the item's Name. Nothing
    ''' happens when there is no selection. Opening is refused while multi-page PDF mode is on.
    ''' </summary>
    Private Sub 打开ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 打开ToolStripMenuItem.Click
        If (ListView1.SelectedItems.Count < 1) Then
            Exit Sub
        End If
        If (CheckBox多页PDF.Checked = True) Then
            If (ComboBox语言.SelectedIndex = 0) Then
                MsgBox("当前为多页PDF状态，如需预览请先停止多页PDF!")
            ElseIf (ComboBox语言.SelectedIndex = 1) Then
                MsgBox("當前為多頁PDF狀態,如需預覽請先停止多頁PDF")
            ElseIf (ComboBox语言.SelectedIndex = 2) Then
                MsgBox("Please stop PDF")
            End If
        Else
            For Each lvi As ListViewItem In ListView1.SelectedItems
                Dim str As String
                str = lvi.Name()
                ShellExecute(0, Nothing, str, Nothing, Nothing, 3)
            Next
        End If
    End Sub
End Class
