' Drives the Scan form's recording, camera and option controls. Recording takes two threads
' started in order: RefrehButton录像(1) sets isVideoWorking and starts CatchVideoData, which crops
' the preview region out of xxptr into its own buffer and publishes it through xxptrCatch. The
' startVideo thread then waits for that pointer and feeds frames and audio to the HGBENCODE.dll
' entry points that InitVido binds. Dual recording skips the capture thread and stacks both
' cameras' frames itself. Stopping only clears isVideoWorking, which ends both loops. The rest
' handles language, device probes, the crop-box overlay, face SDK flags, secondary-camera setup
' and checkbox options that write to Config or form fields.
Imports System.Data.SqlClient
Imports System.Text
Imports System
Imports System.Threading

Imports System.Object
Imports System.Windows.Forms

Imports System.Drawing
Imports System.Timers.Timer
Imports System.IO
Imports Spire.Pdf

Imports Spire.Pdf.Graphics
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices
Imports System.Math
Imports System.Security.Cryptography
Imports System.Threading.Timer
Partial Public Class Scan
    Inherits Form

    ''' <summary>
    ''' Stores the index in Config.语言选择 and loads one ini file from the Language folder under the
    ''' startup path: 0 loads Chinese.ini, 1 loads Taiwan.ini and 2 loads English.ini. Any other
    ''' index, such as -1 when the list has no selection, is still stored but no file is applied.
    ''' </summary>
    Private Sub ComboBox语言_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox语言.SelectedIndexChanged

        Config.语言选择 = ComboBox语言.SelectedIndex
        If ComboBox语言.SelectedIndex = 0 Then
            Dim Url As String
            Url = Application.StartupPath & "\Language\Chinese.ini"
            Apply_Language(Url)
        ElseIf ComboBox语言.SelectedIndex = 1 Then
            Dim Url As String
            Url = Application.StartupPath & "\Language\Taiwan.ini"
            Apply_Language(Url)
        ElseIf ComboBox语言.SelectedIndex = 2 Then
            Dim Url As String
            Url = Application.StartupPath & "\Language\English.ini"
            Apply_Language(Url)
        End If

    End Sub
    ''' <summary>
    ''' LIVESCAN_Init returning exactly 1 counts as a fingerprint device being present. The button
    ''' change goes through Me.Invoke so it runs on the form's thread whichever thread calls this.
    ''' isFingerModel holds the result for other code.
    ''' </summary>
    Private Sub CheckFingerModuel()
        Dim CallResult As Integer = 0
        CallResult = FingerprintProcess.LIVESCAN_Init()
        If CallResult = 1 Then
            Me.Invoke(New ThreadRCheckFingerModuel(AddressOf CheckFingerModuelUi), 1)
            isFingerModel = True
        Else
            isFingerModel = False
            Me.Invoke(New ThreadRCheckFingerModuel(AddressOf CheckFingerModuelUi), 0)
        End If
    End Sub
    ''' <summary>
    ''' Only a ret of 1 shows the fingerprint button; every other value hides it.
    ''' </summary>
    Private Sub CheckFingerModuelUi(ret As Integer)
        If ret = 1 Then
            ToolStripButton指纹.Visible = True
        Else
            ToolStripButton指纹.Visible = False
        End If

    End Sub
    ''' <summary>
    ''' Opens the communication link only to test it and closes it again straight away, so a True
    ''' result leaves nothing open. A caller that wants to read a card must open the link again. Any
    ''' positive return from InitCommExt counts as success; zero and negative values give False.
    ''' </summary>
    Private Function CheckICModuel() As Boolean
        Dim ret As Integer = IDCardProcess.InitCommExt()

        IDCardProcess.CloseComm()
        If ret > 0 Then

            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' The form is shown before it is positioned, so its Width and Height are final when centring
    ''' on the primary screen's working area. For example, a 1920-wide working area and a 400-wide
    ''' form give Left = 960 - 200 = 760.
    ''' </summary>
    Private Sub ToolStripButton身份证_Click(sender As Object, e As EventArgs) Handles ToolStripButton身份证.Click

        身份证.Show()
        身份证.Left = Screen.PrimaryScreen.WorkingArea.Width / 2 - 身份证.Width / 2
        身份证.Top = Screen.PrimaryScreen.WorkingArea.Height / 2 - 身份证.Height / 2

    End Sub

#Region "录像函数"
    ''' <summary>
    ''' Runs RefrehIsCanVideo on its own thread, so the three-second wait does not block the caller.
    ''' </summary>
    Private Sub RefrehIsCanVideoThread()
        Dim RefrehIsCanVideoThreadThread As New System.Threading.Thread(AddressOf RefrehIsCanVideo)
        RefrehIsCanVideoThreadThread.Start()
    End Sub
    ''' <summary>
    ''' For 3000 ms isCanVideo is False. Both record buttons refuse to start during that window and
    ''' show the not-ready message.
    ''' </summary>
    Private Sub RefrehIsCanVideo()
        isCanVideo = False
        Thread.Sleep(3000)
        isCanVideo = True

    End Sub
    Private Sub CatchVideoDataThread()
        Dim CatchVideoDataThreadThread As New System.Threading.Thread(AddressOf CatchVideoData)
        CatchVideoDataThreadThread.Start()

    End Sub
    ''' <summary>
    ''' Works out which part of the full frame the preview panel shows and copies only that part, at
    ''' the size fixed here, for as long as recording runs. The sizes it writes to videoWidth and
    ''' videoHeight are the ones startVideo passes to the encoder.
    ''' </summary>
    Private Sub CatchVideoData()
        Dim tempVideoX As Integer = 图片起始X
        Dim tempVideoY As Integer = 图片起始Y
        ' Converts the panel size into image pixels using 放大倍数 as a percentage. For example, an
        ' 800-pixel-wide panel with 放大倍数 = 50 gives videoWidth = 1600.
        videoWidth = (Panel11.Width * 100) / 放大倍数
        videoHeight = (Panel11.Height * 100) / 放大倍数
        videoWidthOrignal = ImgWidth
        videoHeightOrignal = ImgHeight
        ' RoateCount values 1 and 3 swap the frame's width and height. The bounds below are then
        ' checked against the swapped size.
        If RoateCount = 1 Or RoateCount = 3 Then
            videoWidthOrignal = ImgHeight
            videoHeightOrignal = ImgWidth
        End If

        ' A negative start X shrinks the width by that amount and starts the copy at column 0. For
        ' example, 1600 + (-200) = 1400, capped at the frame width. Otherwise, a region that runs
        ' past the right edge is cut to the frame width minus the start minus 4: a 1280 frame
        ' starting at 100 gives 1176.
        If 图片起始X < 0 Then
            videoWidth = videoWidth + 图片起始X
            tempVideoX = 0
            If videoWidth > videoWidthOrignal Then
                videoWidth = videoWidthOrignal
            End If
        Else
            If videoWidth + 图片起始X > videoWidthOrignal Then
                videoWidth = videoWidthOrignal - 图片起始X - 4
            End If
        End If

        ' The same clipping as for X, applied to the height and start row.
        If 图片起始Y < 0 Then
            videoHeight = videoHeight + 图片起始Y
            tempVideoY = 0
            If videoHeight > videoHeightOrignal Then
                videoHeight = videoHeightOrignal
            End If
        Else
            If videoHeight + 图片起始Y > videoHeightOrignal Then
                videoHeight = videoHeightOrignal - 图片起始Y - 4
            End If
        End If

        ' If videoWidth and videoHeight are Integer fields, each division by 4 rounds to the
        ' nearest whole number when stored, so the pair leaves a multiple of 4. For example, 1175
        ' / 4 = 293.75 is stored as 294, giving 1176.
        videoWidth = videoWidth / 4
        videoWidth = videoWidth * 4
        videoHeight = videoHeight / 4
        videoHeight = videoHeight * 4
        ' A region within 40 pixels of the full size is widened to the whole frame from the
        ' origin. For example, 1280 - 1248 = 32, so the full 1280 columns are recorded from x = 0.
        If videoWidthOrignal - videoWidth < 40 Then
            videoWidth = videoWidthOrignal
            tempVideoX = 0
        End If
        If videoHeightOrignal - videoHeight < 40 Then
            videoHeight = videoHeightOrignal
            tempVideoY = 0
        End If
        ' VB array bounds are inclusive, so the buffer holds videoWidth * videoHeight * 4 + 1
        ' bytes. That is more than the width * height * 3 bytes that startVideo hands to the
        ' encoder per frame.
        Dim szFeaFinger((videoWidth * videoHeight * 4)) As Byte
        ' xxptrCatch is set once it holds a frame: startVideo waits for it.
        catchData(xxptr, getptr(szFeaFinger), videoWidth, videoHeight, tempVideoX, tempVideoY, videoWidthOrignal, videoHeightOrignal)
        xxptrCatch = getptr(szFeaFinger)
        ' The loop has no sleep. It copies frames continuously until isVideoWorking is cleared or
        ' the frame size changes.
        While isVideoWorking
            Dim ImgWidthTemp As Integer = ImgWidth
            Dim ImgHeightTemp As Integer = ImgHeight
            If RoateCount = 1 Or RoateCount = 3 Then
                ImgWidthTemp = ImgHeight
                ImgHeightTemp = ImgWidth
            End If
            ' Capture runs only while the frame size and rotation match the values taken at start.
            ' Any change stops the recording as the stop button does, which also ends the encoder
            ' loop in startVideo.
            If videoWidthOrignal = ImgWidthTemp And videoHeightOrignal = ImgHeightTemp Then
                catchData(xxptr, xxptrCatch, videoWidth, videoHeight, tempVideoX, tempVideoY, videoWidthOrignal, videoHeightOrignal)
            Else
                Me.Invoke(New ThreadUiRefrehButton录像(AddressOf RefrehButton录像), 0)
                Exit While
            End If

        End While
        ' xxptrCatch points into this buffer until the recording ends.
        xxptrCatch = IntPtr.Zero
        ' Keeps szFeaFinger reachable up to this point, so the array is not collected while
        ' xxptrCatch still pointed into it.
        GC.KeepAlive(szFeaFinger)
    End Sub

    ''' <summary>
    ''' The encoder thread for single-camera recording. It needs CatchVideoData to be running and
    ''' InitVido to have bound the mode* delegates first.
    ''' </summary>
    Private Sub startVideo()
        ' CatchVideoData sets the recorded size and then xxptrCatch.
        While xxptrCatch = IntPtr.Zero And isVideoWorking
            Thread.Sleep(10)
        End While
        ' Picks the bitrate from the recorded width: below 650 gives 400000, below 1280 gives
        ' 800000, below 1900 gives 1600000, and anything wider gives 2000000. For example, a
        ' 1280-wide recording falls in the third band and gets 1600000.
        Dim cvbr As Integer = 400000

        If videoWidth < 650 Then
            cvbr = 400000
        ElseIf videoWidth < 1280 Then
            cvbr = 800000
        ElseIf videoWidth < 1900 Then
            cvbr = 1600000
        Else
            cvbr = 2000000
        End If
        frameIndex = 0
        ' videoFrame is the frame rate handed to hgbenc_init and used below to space the frames.
        Dim temp_push As Integer = videoFrame
        Dim videoPathString As String = videoPath & "\" & videoFileName
        ' Encoding.Default is the system ANSI code page. Path characters outside it are encoded as
        ' '?'. The encoder takes a NUL-terminated string.
        Dim filename1() As Byte = System.Text.Encoding.Default.GetBytes(videoPathString & vbNullChar)
        ' An eleven-element array (bounds 0 to 10), passed to hgbenc_init together with the other
        ' settings.
        Dim FrameArray(10) As Integer
        Dim Tempp As Integer = modehgbenc_init.Invoke(filename1, videoWidth, videoHeight, cvbr, temp_push, 44100, 64000, 2, FrameArray)

        Dim ret As Integer = modeinitAudioWork.Invoke()


        Dim CountTempTime As Integer = GetTickCount()
        ' gelv is the frame interval in milliseconds, stored as an Integer. A videoFrame of 25
        ' gives 40, and 30 gives 33.33, which is stored as 33.
        Dim gelv As Integer = 1000 / temp_push

        While isVideoWorking
            ' Frame n is written once n * gelv milliseconds have passed since the start. Because
            ' frameIndex starts at 0, the first frame goes out immediately. If the loop falls
            ' behind, it writes one frame per pass until the count catches up with the clock.
            ' audioWork runs on every pass whether or not a frame was due.
            If GetTickCount() - CountTempTime >= gelv * frameIndex Then
                frameIndex = frameIndex + 1

                ' Sends the current crop buffer as one frame of videoWidth * videoHeight * 3
                ' bytes, with frameIndex as its sequence number.
                modehgbenc_video.Invoke(xxptrCatch, videoWidth, videoHeight, videoWidth * videoHeight * 3, frameIndex)

            End If
            modeaudioWork.Invoke()
        End While
        ' Audio and the encoder are shut down before FreeLibraryDll, because the delegates point
        ' into that library. A new recording loads it again through InitVido.
        modeCloseWave.Invoke()
        modehgbenc_deinit.Invoke()
        invokeDll.FreeLibraryDll()
        If isVideoWorking Then
            Me.Invoke(New ThreadUiRefrehButton录像(AddressOf RefrehButton录像), 0)
            Exit Sub
        End If

    End Sub
    ''' <summary>
    ''' The encoder thread for dual recording. It writes frames ImgWidth wide and ImgHeight * 2
    ''' tall. InitVido(1) starts it only when the secondary camera is open at the same resolution as
    ''' the main one. The bitrate ladder is the same as in startVideo, keyed on videoWidth.
    ''' </summary>
    Private Sub startVideoDouble()

        ' A local buffer of ImgWidth * ImgHeight * 2 * 4 + 1 bytes. xxptrVideo points into it, and
        ' it is held alive by the KeepAlive call after the loop.
        Dim szFeaFinger((ImgWidth * ImgHeight * 2 * 4)) As Byte
        xxptrVideo = getptr(szFeaFinger)


        Dim cvbr As Integer = 400000

        If videoWidth < 650 Then
            cvbr = 400000
        ElseIf videoWidth < 1280 Then
            cvbr = 800000
        ElseIf videoWidth < 1900 Then
            cvbr = 1600000
        Else
            cvbr = 2000000
        End If
        frameIndex = 0
        Dim temp_push As Integer = videoFrame
        Dim videoPathString As String = videoPath & "\" & videoFileName
        Dim filename1() As Byte = System.Text.Encoding.Default.GetBytes(videoPathString & vbNullChar)
        Dim FrameArray(10) As Integer
        Dim Tempp As Integer = modehgbenc_init.Invoke(filename1, ImgWidth, ImgHeight * 2, cvbr, temp_push, 44100, 64000, 2, FrameArray)

        Dim ret As Integer = modeinitAudioWork.Invoke()


        Dim CountTempTime As Integer = GetTickCount()
        Dim gelv As Integer = 1000 / temp_push

        ' Uses the same frame pacing as startVideo. On each due frame, the two camera buffers are
        ' combined into xxptrVideo before being encoded.
        While isVideoWorking
            If GetTickCount() - CountTempTime >= gelv * frameIndex Then
                frameIndex = frameIndex + 1

                ' The main frame above the secondary one.
                getvideoDataDouble(xxptr, bufo2, ImgWidth, ImgHeight, xxptrVideo)
                modehgbenc_video.Invoke(xxptrVideo, ImgWidth, ImgHeight * 2, ImgWidth * ImgHeight * 2 * 3, frameIndex)

            End If
            modeaudioWork.Invoke()
        End While
        ' Clears the pointer before the buffer is released by the end of KeepAlive's reach.
        xxptrVideo = 0
        GC.KeepAlive(szFeaFinger)
        modeCloseWave.Invoke()
        modehgbenc_deinit.Invoke()
        invokeDll.FreeLibraryDll()
        If isVideoWorking Then
            Me.Invoke(New ThreadUiRefrehButton录像(AddressOf RefrehButton录像), 0)
            Exit Sub
        End If

    End Sub
    ''' <summary>
    ''' type selects an action. 0 stops recording, restores the controls and offers to open the
    ''' output folder. 1 starts single recording. 2 and 3 show or hide the ID-card button and
    ''' re-centre the toolbar. 4 sets the controls for dual recording. 5 hides GroupBox19.
    ''' </summary>
    Private Sub RefrehButton录像(type As Integer)
        If type = 0 Then
            ' Clearing isVideoWorking is all that stops the capture and encoder loops. They notice
            ' on their next pass and then close the encoder themselves.
            isVideoWorking = False
            Me.ToolStripButton录像.Image = My.Resources.startvideo
            Me.ToolStripButton录像1.Image = My.Resources.startvideo
            ' Re-enables the secondary camera controls as well, although type 1 never disabled
            ' them.
            ComboBox主头分辨率.Enabled = True

            ComboBox主摄像头.Enabled = True
            ComboBox副头分辨率.Enabled = True

            ComboBox副摄像头.Enabled = True
            Me.ToolStripButton左旋.Enabled = True
            Me.ToolStripButton右旋.Enabled = True

            Dim urlxx, gooc As String
            urlxx = "提示"
            gooc = "录像成功!是否打开文件目录?"
            If ComboBox语言.SelectedIndex = 0 Then
                urlxx = "提示"
                gooc = "录像成功!是否打开文件目录?"
            ElseIf ComboBox语言.SelectedIndex = 1 Then
                urlxx = "提示"
                gooc = "錄像成功!是否打開文件目錄?"
            ElseIf ComboBox语言.SelectedIndex = 2 Then
                urlxx = "Tip"
                gooc = "Video success!Whether to open the file directory?"
            End If
            ' The ShellExecute show command 3 is SW_SHOWMAXIMIZED, so the folder opens in a
            ' maximised window. Answering No leaves the folder closed.
            If MsgBox(gooc, MsgBoxStyle.Question Or MsgBoxStyle.YesNo, urlxx) = MsgBoxResult.Yes Then
                Dim Url As String
                Url = videoPath
                ShellExecute(0, vbNullString, Url, vbNullString, vbNullString, 3)
            End If
        ElseIf type = 1 Then

            ' isVideoWorking must be True before the capture thread starts; otherwise its While
            ' loop would exit at once.
            isVideoWorking = True
            CatchVideoDataThread()

            Me.ToolStripButton录像.Image = My.Resources.stopvideo
            Me.ToolStripButton录像1.Image = My.Resources.stopvideo
            ComboBox主头分辨率.Enabled = False

            ComboBox主摄像头.Enabled = False
            Me.ToolStripButton左旋.Enabled = False
            Me.ToolStripButton右旋.Enabled = False
        ElseIf type = 2 Then
            ToolStripButton身份证.Visible = True
            ' Centres the toolbar in the group box. For example, (600 - 400) / 2 puts it at Left =
            ' 100.
            ToolStrip1.Left = Math.Round((GroupBox15.Width - ToolStrip1.Width) / 2, 0)

        ElseIf type = 3 Then
            ToolStripButton身份证.Visible = False
            ToolStrip1.Left = Math.Round((GroupBox15.Width - ToolStrip1.Width) / 2, 0)
        ElseIf type = 4 Then

            ' No capture thread is started here, because startVideoDouble reads both camera
            ' buffers itself.
            isVideoWorking = True


            Me.ToolStripButton录像.Image = My.Resources.stopvideo
            Me.ToolStripButton录像1.Image = My.Resources.stopvideo
            ComboBox主头分辨率.Enabled = False

            ComboBox主摄像头.Enabled = False
            ComboBox副头分辨率.Enabled = False

            ComboBox副摄像头.Enabled = False
            Me.ToolStripButton左旋.Enabled = False
            Me.ToolStripButton右旋.Enabled = False
        ElseIf type = 5 Then
            GroupBox19.Visible = False
        End If
    End Sub
    ''' <summary>
    ''' Loads HGBENCODE.dll and binds its exported functions to the mode* delegate fields, then
    ''' starts recording. type 0 starts single recording; type 1 starts dual recording. The binding
    ''' must come first, because both encoder threads call the delegates as soon as they start.
    ''' </summary>
    Public Sub InitVido(type As Integer)
        If type = 0 Then
            invokeDll = New DllInvoke("HGBENCODE.dll")
            modeCloseWave = invokeDll.Invoke("CloseWave", GetType(CloseWave))
            modeRecordWave = invokeDll.Invoke("RecordWave", GetType(RecordWave))
            modehgbenc_init = invokeDll.Invoke("hgbenc_init", GetType(hgbenc_init))
            modehgbenc_video = invokeDll.Invoke("hgbenc_video", GetType(hgbenc_video))
            modehgbenc_deinit = invokeDll.Invoke("hgbenc_deinit", GetType(hgbenc_deinit))
            modeaudioWork = invokeDll.Invoke("audioWork", GetType(audioWork))
            modeinitAudioWork = invokeDll.Invoke("initAudioWork", GetType(initAudioWork))

            ' Starts the capture thread before the encoder thread. startVideo still waits for
            ' xxptrCatch, so the order of the two threads does not matter for the first frame.
            RefrehButton录像(1)

            Dim InitVidoithread As New System.Threading.Thread(AddressOf startVideo)
            InitVidoithread.Start()

        ElseIf type = 1 Then
            If isOpenSecCam Then
                ' Dual recording stacks two frames of ImgWidth x ImgHeight, so the secondary
                ' camera's size must match exactly. Otherwise a message is shown and nothing is
                ' loaded.
                If mySecCam.width = ImgWidth And mySecCam.height = ImgHeight Then
                    invokeDll = New DllInvoke("HGBENCODE.dll")
                    modeCloseWave = invokeDll.Invoke("CloseWave", GetType(CloseWave))
                    modeRecordWave = invokeDll.Invoke("RecordWave", GetType(RecordWave))
                    modehgbenc_init = invokeDll.Invoke("hgbenc_init", GetType(hgbenc_init))
                    modehgbenc_video = invokeDll.Invoke("hgbenc_video", GetType(hgbenc_video))
                    modehgbenc_deinit = invokeDll.Invoke("hgbenc_deinit", GetType(hgbenc_deinit))
                    modeaudioWork = invokeDll.Invoke("audioWork", GetType(audioWork))
                    modeinitAudioWork = invokeDll.Invoke("initAudioWork", GetType(initAudioWork))

                    RefrehButton录像(4)

                    Dim InitVidoithread As New System.Threading.Thread(AddressOf startVideoDouble)
                    InitVidoithread.Start()
                Else
                    MsgBox("主头与副头的分辨率需要设置为一样!")
                End If
            Else
                MsgBox("请先打开副头!")
            End If
        End If

    End Sub

    ''' <summary>
    ''' Frames wider than 1600 or taller than 1200 are refused. For example, 1920x1080 fails on
    ''' width, while 1600x1200 passes. Recording is also refused while isCanVideo is False. If not
    ''' recording, it opens the VideoRecord form centred on screen; if recording, it stops through
    ''' RefrehButton录像(0).
    ''' </summary>
    Private Sub ToolStripButton录像_Click(sender As Object, e As EventArgs) Handles ToolStripButton录像.Click
        If ImgWidth > 1600 Or ImgHeight > 1200 Then
            If ComboBox语言.SelectedIndex = 0 Then
                MsgBox("请选择低于1600*1200分辨率进行录像")
            ElseIf ComboBox语言.SelectedIndex = 1 Then
                MsgBox("請選擇低於1600*1200分辨率進行錄像")
            ElseIf ComboBox语言.SelectedIndex = 2 Then
                MsgBox("Please select a video below 1600*1200 resolution for video")
            End If

            Exit Sub
        End If
        If isCanVideo = False Then
            If ComboBox语言.SelectedIndex = 0 Then
                MsgBox("设备未准备好,请重新启动录像")
            ElseIf ComboBox语言.SelectedIndex = 1 Then
                MsgBox("設備未準備好,請重新啟動錄像")
            ElseIf ComboBox语言.SelectedIndex = 2 Then
                MsgBox("The device is not ready, please video again")
            End If

            Exit Sub
        End If
        If isVideoWorking = False Then
            VideoRecord.Show()
            VideoRecord.Left = Screen.PrimaryScreen.WorkingArea.Width / 2 - VideoRecord.Width / 2
            VideoRecord.Top = Screen.PrimaryScreen.WorkingArea.Height / 2 - VideoRecord.Height / 2
        Else
            RefrehButton录像(0)
        End If

    End Sub
    ''' <summary>
    ''' Behaves the same as ToolStripButton录像_Click, including the same limits and messages.
    ''' </summary>
    Private Sub ToolStripButton录像1_Click(sender As Object, e As EventArgs) Handles ToolStripButton录像1.Click
        If ImgWidth > 1600 Or ImgHeight > 1200 Then
            If ComboBox语言.SelectedIndex = 0 Then
                MsgBox("请选择低于1600*1200分辨率进行录像")
            ElseIf ComboBox语言.SelectedIndex = 1 Then
                MsgBox("請選擇低於1600*1200分辨率進行錄像")
            ElseIf ComboBox语言.SelectedIndex = 2 Then
                MsgBox("Please select a video below 1600*1200 resolution for video")
            End If

            Exit Sub
        End If
        If isCanVideo = False Then
            If ComboBox语言.SelectedIndex = 0 Then
                MsgBox("设备未准备好,请重新启动录像")
            ElseIf ComboBox语言.SelectedIndex = 1 Then
                MsgBox("設備未準備好,請重新啟動錄像")
            ElseIf ComboBox语言.SelectedIndex = 2 Then
                MsgBox("The device is not ready, please video again")
            End If

            Exit Sub
        End If
        If isVideoWorking = False Then
            VideoRecord.Show()
            VideoRecord.Left = Screen.PrimaryScreen.WorkingArea.Width / 2 - VideoRecord.Width / 2
            VideoRecord.Top = Screen.PrimaryScreen.WorkingArea.Height / 2 - VideoRecord.Height / 2
        Else
            RefrehButton录像(0)
        End If


    End Sub
#End Region
    ''' <summary>
    ''' Shows the FingerprintCheck form centred on the primary screen's working area.
    ''' </summary>
    Private Sub ToolStripButton指纹_Click(sender As Object, e As EventArgs) Handles ToolStripButton指纹.Click
        FingerprintCheck.Show()
        FingerprintCheck.Left = Screen.PrimaryScreen.WorkingArea.Width / 2 - FingerprintCheck.Width / 2
        FingerprintCheck.Top = Screen.PrimaryScreen.WorkingArea.Height / 2 - FingerprintCheck.Height / 2

    End Sub

    ''' <summary>
    ''' Runs 刷新手动裁边坐标 on a new thread, so its 300 ms delay does not block the caller.
    ''' </summary>
    Private Sub RefrehCutThread()
        Dim RefrehCutThreadThread As New System.Threading.Thread(AddressOf 刷新手动裁边坐标)
        RefrehCutThreadThread.Start()
    End Sub
    ''' <summary>
    ''' Only when isCut is set, it turns the crop rectangle RcDraw a quarter turn inside the
    ''' quarter-scale overlay and redraws it. type 0 turns it one way and any other value the other
    ''' way. re receives the result in full-size coordinates. For example, with 图片宽度 = 1600 and
    ''' RcDraw = (10, 20, 100, 50), type 0 gives (20, 400 - 100 - 10 = 290, 50, 100).
    ''' </summary>
    Private Sub 选择后裁边坐标(type As Integer)


        If isCut Then
            If bm_缓存 IsNot Nothing Then
                bm_缓存.Dispose()
            End If
            Dim DashedPenRed As New Pen(Color.FromArgb(&HFF, Color.Blue), 1)
            Dim temp_P As Brush = New  _
             SolidBrush(Color.FromArgb(&HFF, Color.Blue))
            Dim temp_Point As Point

            Dim Temp_loca As Integer
            Dim Temp_loca1 As Integer
            DashedPenRed.DashStyle = System.Drawing.Drawing2D.DashStyle.Dash
            If bm_缓存 IsNot Nothing Then
                bm_缓存.Dispose()
            End If
            ' The overlay bitmap is a quarter of the image size, so a 1600x1200 image gives
            ' 400x300. RcDraw is kept in these quarter-scale units.
            bm_缓存 = New Bitmap(CInt(Math.Round(图片宽度 / 4)), CInt(Math.Round(图片高度 / 4)))
            Using g1 As Graphics = Graphics.FromImage(bm_缓存)
                If type = 0 Then
                    Temp_loca = RcDraw.X
                    RcDraw.X = RcDraw.Y
                    RcDraw.Y = Math.Round(图片宽度 / 4) - RcDraw.Width - Temp_loca
                    Temp_loca1 = RcDraw.Width
                    RcDraw.Width = RcDraw.Height
                    RcDraw.Height = Temp_loca1
                Else
                    ' For the other direction, with 图片高度 = 1200 and RcDraw = (10, 20, 100, 50),
                    ' this gives (300 - 50 - 20 = 230, 10, 50, 100).
                    Temp_loca = RcDraw.X
                    RcDraw.X = Math.Round(图片高度 / 4) - RcDraw.Height - RcDraw.Y
                    RcDraw.Y = Temp_loca
                    Temp_loca1 = RcDraw.Width
                    RcDraw.Width = RcDraw.Height
                    RcDraw.Height = Temp_loca1
                End If
                g1.DrawRectangle(DashedPenRed, RcDraw)
                ' Draws eight 4x4 handles: four at the corners and four at the edge midpoints. The
                ' top-left handle is offset by -4 so it sits just outside the rectangle.
                temp_Point = New Point(RcDraw.X - 4, RcDraw.Y - 4)
                Dim rr2 As New Rectangle(temp_Point.X, temp_Point.Y, 4, 4)
                g1.FillRectangle(temp_P, rr2)
                temp_Point = New Point(Math.Round(RcDraw.Width / 2) - 2 + RcDraw.X, RcDraw.Y - 4)
                rr2 = New Rectangle(temp_Point.X, temp_Point.Y, 4, 4)
                g1.FillRectangle(temp_P, rr2)
                temp_Point = New Point((RcDraw.X + RcDraw.Width), RcDraw.Y - 4)
                rr2 = New Rectangle(temp_Point.X, temp_Point.Y, 4, 4)
                g1.FillRectangle(temp_P, rr2)
                temp_Point = New Point(RcDraw.X + RcDraw.Width, Math.Round(RcDraw.Height / 2) - 2 + RcDraw.Y)
                rr2 = New Rectangle(temp_Point.X, temp_Point.Y, 4, 4)
                g1.FillRectangle(temp_P, rr2)
                temp_Point = New Point(RcDraw.X + RcDraw.Width, RcDraw.Y + RcDraw.Height)
                rr2 = New Rectangle(temp_Point.X, temp_Point.Y, 4, 4)
                g1.FillRectangle(temp_P, rr2)
                temp_Point = New Point(Math.Round(RcDraw.Width / 2) - 2 + RcDraw.X, RcDraw.Y + RcDraw.Height)
                rr2 = New Rectangle(temp_Point.X, temp_Point.Y, 4, 4)
                g1.FillRectangle(temp_P, rr2)
                temp_Point = New Point(RcDraw.X - 4, RcDraw.Y + RcDraw.Height)
                rr2 = New Rectangle(temp_Point.X, temp_Point.Y, 4, 4)
                g1.FillRectangle(temp_P, rr2)
                temp_Point = New Point(RcDraw.X - 4, Math.Round(RcDraw.Height / 2) - 2 + RcDraw.Y)
                rr2 = New Rectangle(temp_Point.X, temp_Point.Y, 4, 4)
                g1.FillRectangle(temp_P, rr2)
                g1.Dispose()
            End Using
            DashedPenRed.Dispose()
            temp_P.Dispose()
            ' Scales the quarter-size rectangle back to image pixels as left, top, right, bottom.
            ' For example, X = 20 and Width = 50 give re(0) = 80 and re(2) = 280.
            re(0) = RcDraw.X * 4
            re(1) = RcDraw.Y * 4
            re(2) = (RcDraw.X + RcDraw.Width) * 4
            re(3) = (RcDraw.Y + RcDraw.Height) * 4


        End If


    End Sub
    ''' <summary>
    ''' Waits 300 ms and then redraws the crop box.
    ''' </summary>
    Private Sub 刷新手动裁边坐标()

        Thread.Sleep(300)
        画裁边框()
    End Sub

    ''' <summary>
    ''' Redraws the current RcDraw as a dashed box with handles on a fresh quarter-scale bitmap,
    ''' without rotating it. It also refreshes re in full-size coordinates, using the same ×4
    ''' scaling as 选择后裁边坐标.
    ''' </summary>
    Private Sub 画裁边框()

        If bm_缓存 IsNot Nothing Then
            bm_缓存.Dispose()
        End If
        Dim DashedPenRed As New Pen(Color.FromArgb(&HFF, Color.Blue), 1)
        Dim temp_P As Brush = New  _
         SolidBrush(Color.FromArgb(&HFF, Color.Blue))
        Dim temp_Point As Point
        DashedPenRed.DashStyle = System.Drawing.Drawing2D.DashStyle.Dash
        If bm_缓存 IsNot Nothing Then
            bm_缓存.Dispose()
        End If
        bm_缓存 = New Bitmap(CInt(Math.Round(图片宽度 / 4)), CInt(Math.Round(图片高度 / 4)))
        Using g1 As Graphics = Graphics.FromImage(bm_缓存)

            g1.DrawRectangle(DashedPenRed, RcDraw)
            temp_Point = New Point(RcDraw.X - 4, RcDraw.Y - 4)
            Dim rr2 As New Rectangle(temp_Point.X, temp_Point.Y, 4, 4)
            g1.FillRectangle(temp_P, rr2)
            temp_Point = New Point(Math.Round(RcDraw.Width / 2) - 2 + RcDraw.X, RcDraw.Y - 4)
            rr2 = New Rectangle(temp_Point.X, temp_Point.Y, 4, 4)
            g1.FillRectangle(temp_P, rr2)
            temp_Point = New Point((RcDraw.X + RcDraw.Width), RcDraw.Y - 4)
            rr2 = New Rectangle(temp_Point.X, temp_Point.Y, 4, 4)
            g1.FillRectangle(temp_P, rr2)
            temp_Point = New Point(RcDraw.X + RcDraw.Width, Math.Round(RcDraw.Height / 2) - 2 + RcDraw.Y)
            rr2 = New Rectangle(temp_Point.X, temp_Point.Y, 4, 4)
            g1.FillRectangle(temp_P, rr2)
            temp_Point = New Point(RcDraw.X + RcDraw.Width, RcDraw.Y + RcDraw.Height)
            rr2 = New Rectangle(temp_Point.X, temp_Point.Y, 4, 4)
            g1.FillRectangle(temp_P, rr2)
            temp_Point = New Point(Math.Round(RcDraw.Width / 2) - 2 + RcDraw.X, RcDraw.Y + RcDraw.Height)
            rr2 = New Rectangle(temp_Point.X, temp_Point.Y, 4, 4)
            g1.FillRectangle(temp_P, rr2)
            temp_Point = New Point(RcDraw.X - 4, RcDraw.Y + RcDraw.Height)
            rr2 = New Rectangle(temp_Point.X, temp_Point.Y, 4, 4)
            g1.FillRectangle(temp_P, rr2)
            temp_Point = New Point(RcDraw.X - 4, Math.Round(RcDraw.Height / 2) - 2 + RcDraw.Y)
            rr2 = New Rectangle(temp_Point.X, temp_Point.Y, 4, 4)
            g1.FillRectangle(temp_P, rr2)
            g1.Dispose()
        End Using
        DashedPenRed.Dispose()
        temp_P.Dispose()

        re(0) = RcDraw.X * 4
        re(1) = RcDraw.Y * 4
        re(2) = (RcDraw.X + RcDraw.Width) * 4
        re(3) = (RcDraw.Y + RcDraw.Height) * 4


    End Sub


#Region "人脸识别函数"
    ''' <summary>
    ''' The SDK is initialised once. After a success, isFaceSDKOpen stays 1, so later calls only set
    ''' isFaceSDK again. If FaceSDK_InitAPI returns anything other than 1, a message is shown and
    ''' both flags keep their previous values.
    ''' </summary>
    Private Sub InitFaceSDK()
        If isFaceSDKOpen = 1 Then
            isFaceSDK = 1
            Exit Sub
        End If
        Dim ret As Integer = FaceSDKAPI.FaceSDK_InitAPI()
        If ret = 1 Then
            isFaceSDKOpen = 1
            isFaceSDK = 1


        Else
            MsgBox("设备未激活!")
        End If


    End Sub
    ''' <summary>
    ''' Runs InitFaceSDK on its own thread.
    ''' </summary>
    Public Sub InitFaceSDKThread()
        Dim InitFaceSDKThreadThread As New System.Threading.Thread(AddressOf InitFaceSDK)
        InitFaceSDKThreadThread.Start()

    End Sub
    ''' <summary>
    ''' Clears isFaceSDK and isCut but leaves isFaceSDKOpen set, so the next InitFaceSDK skips the
    ''' API call.
    ''' </summary>
    Public Sub DeInitFaceSDK()
        If isFaceSDK = 1 Then
            isCut = False
            isFaceSDK = 0
        End If

    End Sub

    ''' <summary>
    ''' Reads the ID-card face features into a new 8193-byte buffer. A positive result sets
    ''' isFaceCheck to 1; any other result sets it to 0 and shows a message. faceStartTime is reset
    ''' in both cases.
    ''' </summary>
    Public Sub FaceGetIDCard()
        szFeaIDCard = New Byte(8192) {}
        Dim ret As Integer = FaceSDKAPI.FaceSDK_GetFeatrueAPIIDCard(szFeaIDCard)
        Dim picture_Path As String
        picture_Path = System.Windows.Forms.Application.StartupPath & "\zp.jpg"

        If ret > 0 Then
            isFaceCheck = 1
        Else
            isFaceCheck = 0

            MsgBox("身份证人脸不清晰")
        End If

        faceStartTime = GetTickCount()

    End Sub
    ''' <summary>
    ''' Turns face checking on without reading any features and restarts the timer in faceStartTime.
    ''' </summary>
    Public Sub FaceGetLoaclCheck()

        isFaceCheck = 1

        faceStartTime = GetTickCount()


    End Sub

    ''' <summary>
    ''' Makes the first camera index that passes 只判断PID是否通过最初(ID, 2) the main camera. If no index
    ''' passes, or there are no cameras, nothing changes. Setting ComboBox主摄像头.SelectedIndex raises
    ''' its SelectedIndexChanged event when the value changes.
    ''' </summary>
    Public Sub CheckPix_ChangeFaceMainCam()

        Dim cunzhNum As Integer

        cunzhNum = CAMAPI_CameraCount()

        If cunzhNum >= 1 Then
            Dim ID As Integer = 0
            Dim ISIDGood As Boolean = False

            For ID = 0 To cunzhNum - 1
                Dim StartStatus As Boolean = 只判断PID是否通过最初(ID, 2)
                If StartStatus Then
                    myMainCam.id = ID
                    ISIDGood = True
                    Exit For
                End If

            Next ID
            If ISIDGood = False Then
                Exit Sub
            End If


            ComboBox主摄像头.SelectedIndex = myMainCam.id
        End If
    End Sub
#End Region
    ''' <summary>
    ''' Lists all cameras in ComboBox副摄像头 and picks one that is not the main camera. It fills the
    ''' resolution list and selects the widest entry, sizes insertBuf_sub, and then opens the camera
    ''' if the PID check passes. iscomboboxchang2 stays False while selections change. It is set
    ''' back to True only after an open attempt, so it stays False when the PID check fails or the
    ''' open fails.
    ''' </summary>
    Public Sub CheckAndOpenSecCam()
        Me.ComboBox副摄像头.Items.Clear()
        Dim secCamCount As Integer = CAMAPI_CameraCount()
        Dim master As Integer
        Dim brg(7) As Byte
        Dim brg2(2048) As Byte
        Dim ctry As Integer
        Dim maxwid As Integer, widindex As Integer
        Dim Nam As String
        Dim i As Integer
        ' With no cameras, the open-secondary checkbox is disabled and the lists stay empty.
        If (secCamCount <= 0) Then
            Me.CheckBox打开副摄像头.Enabled = False
            Exit Sub
        Else
            Me.CheckBox打开副摄像头.Enabled = True
        End If


        For i = 0 To secCamCount - 1
            Array.Clear(brg2, 0, brg2.Length)
            CAMAPI_CameraName(i, brg2, 2048)
            Nam = ""
            ' Decodes the name as GB2312 over the whole buffer. TrimEnd then removes the trailing
            ' NUL characters left after a shorter name.
            Nam = System.Text.Encoding.GetEncoding("gb2312").GetString(brg2).TrimEnd(ChrW(0))
            Me.ComboBox副摄像头.Items.Add(Nam)
        Next

        Me.iscomboboxchang2 = False
        ' The default secondary camera is index 0 if the main camera is not 0, and index 1
        ' otherwise. The loop then switches to the first non-main index that passes
        ' 只判断PID是否通过最初(master, 0). With exactly one camera, index 0 is used even if it is also the
        ' main camera.
        If secCamCount > 1 Then
            If myMainCam.id <> 0 Then
                Me.ComboBox副摄像头.SelectedIndex = 0
                mySecCam.id = Me.ComboBox副摄像头.SelectedIndex
            Else
                Me.ComboBox副摄像头.SelectedIndex = 1
                mySecCam.id = Me.ComboBox副摄像头.SelectedIndex
            End If

            For master = 0 To secCamCount - 1

                If myMainCam.id <> master Then
                    Dim isfindcam As Boolean = 只判断PID是否通过最初(master, 0)

                    If isfindcam Then
                        Me.ComboBox副摄像头.SelectedIndex = master
                        mySecCam.id = Me.ComboBox副摄像头.SelectedIndex
                        Exit For
                    End If
                End If
            Next
        ElseIf secCamCount = 1 Then
            Me.ComboBox副摄像头.SelectedIndex = 0
            mySecCam.id = Me.ComboBox副摄像头.SelectedIndex
        End If
        If mySecCam.id < 0 Then
            mySecCam.id = 0
            Me.ComboBox副摄像头.SelectedIndex = 0
        End If
        ' Maps the camera format code to videoMode and a scale for the size queries. Codes 1, 3, 5
        ' and 7 give videoMode 1 with scale 1. Codes 2 and 6 give videoMode 0 with scale 2. Code 4
        ' gives videoMode 0 with scale 4. Code 0, or any unlisted code, keeps the previous
        ' videoMode with scale 1.
        mySecCam.supportMode = GetCamFormat(mySecCam.id)
        Dim scale As Integer = 1
        Select Case mySecCam.supportMode
            Case 0
                '未知
            Case 1
                mySecCam.videoMode = 1
                scale = 1
            Case 2
                mySecCam.videoMode = 0
                scale = 2
            Case 3
                mySecCam.videoMode = 1
                scale = 1
            Case 4
                mySecCam.videoMode = 0
                scale = 4
            Case 5
                mySecCam.videoMode = 1
                scale = 1
            Case 6
                mySecCam.videoMode = 0
                scale = 2
            Case 7
                mySecCam.videoMode = 1
                scale = 1
        End Select

        sImgWidth = GetCamPixWidths(mySecCam.id, scale)
        sImgHeight = GetCamPixHeights(mySecCam.id, scale)
        If sImgWidth Is Nothing Then Exit Sub
        Me.ComboBox副头分辨率.Items.Clear()
        Dim ctemp As Integer
        ' Keeps the first entry with the largest width, because the comparison is strict and
        ' maxwid starts at 0. For example, widths 640, 1280, 1280 select index 1.
        For ctemp = 0 To sImgWidth.Length - 1
            If maxwid < sImgWidth(ctemp) Then
                widindex = ctemp
                maxwid = sImgWidth(ctemp)
            End If
            Me.ComboBox副头分辨率.Items.Add(sImgWidth(ctemp) & "*" & sImgHeight(ctemp))
        Next
        mySecCam.width = sImgWidth(widindex)
        mySecCam.height = sImgHeight(widindex)
        ' The widest size is the most a secondary frame holds; larger entries are interpolated
        ' into insertBuf_sub by 副头拍照.
        maxWidth_sub = mySecCam.width
        maxHeight_sub = mySecCam.height
        ' Sized from the largest width and the largest height, even if they come from different
        ' entries, times 3 bytes. With inclusive bounds there is one extra byte.
        ReDim insertBuf_sub(sImgWidth.Max() * sImgHeight.Max() * 3)
        Me.ComboBox副头分辨率.SelectedIndex = widindex
        Dim isPidPass As Boolean = 判断PID是否通过(mySecCam.id)
        If isPidPass Then
            Try
                ' OpenCamera2 returning 0 means success. Any other value unticks the checkbox and
                ' shows a message in the selected language. Unticking runs
                ' CheckBox打开副摄像头_CheckedChanged, which clears both lists and hides Panel10.
                ' Exceptions from the open are caught and leave isOpenSecCam as it was.
                ctry = OpenCamera2(mySecCam.id, mySecCam.videoMode, mySecCam.width, mySecCam.height)

                If ctry <> 0 Then
                    iscomboboxchang2 = True
                    Me.CheckBox打开副摄像头.Checked = False
                    If Me.ComboBox语言.SelectedIndex = 0 Then
                        MsgBox("打开副头失败")
                    ElseIf Me.ComboBox语言.SelectedIndex = 1 Then
                        MsgBox("打開副頭失敗")
                    ElseIf Me.ComboBox语言.SelectedIndex = 2 Then
                        MsgBox("Open the sub camera and fail")
                    End If
                    Exit Sub
                Else
                    isOpenSecCam = True
                End If
            Catch ex As Exception

            End Try
            iscomboboxchang2 = True
        End If

    End Sub

    Private Sub CheckBoxDelBackCol_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub CheckBoxDir_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' CheckBoxFour and CheckBoxTwo are kept opposite each other. Setting the other box runs its
    ''' handler, which sets this one to the value it already has, so no further events fire. For
    ''' example, unticking Four sets mergeCount to 2 and ticks Two. Two's handler then sets
    ''' mergeCount to 2 again and resets takePhotoCount.
    ''' </summary>
    Private Sub CheckBoxFour_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxFour.CheckedChanged
        If Me.CheckBoxFour.Checked = False Then
            Me.mergeCount = 2
            Me.CheckBoxTwo.Checked = True
        Else
            Me.mergeCount = 4
            Me.CheckBoxTwo.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' Config.PdfEncrypt is 1 when the box is ticked and 0 otherwise.
    ''' </summary>
    Private Sub CheckBoxPDF加密_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxPDF加密.CheckedChanged

        If (CheckBoxPDF加密.Checked = False) Then
            Config.PdfEncrypt = 0
        Else
            Config.PdfEncrypt = 1
        End If
    End Sub

    ''' <summary>
    ''' Turning the QR option on also unticks the image-merge and ID-card boxes, which runs their
    ''' own handlers. Turning it off only clears Config.isQrCheck.
    ''' </summary>
    Private Sub CheckBoxQR_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxQR.CheckedChanged
        If Me.CheckBoxQR.Checked = False Then
            Config.isQrCheck = 0
        Else
            Me.CheckBox图像合并.Checked = False
            Me.CheckBox身份证.Checked = False
            Config.isQrCheck = 1
        End If
    End Sub

    ''' <summary>
    ''' Config.addSound is 1 when the box is ticked and 0 otherwise.
    ''' </summary>
    Private Sub CheckBoxSound_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxSound.CheckedChanged

        If Me.CheckBoxSound.Checked = False Then
            Config.addSound = 0
        Else
            Config.addSound = 1
        End If

    End Sub

    Private Sub CheckBoxTwo_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxTwo.CheckedChanged

        If Me.CheckBoxTwo.Checked = False Then
            Me.mergeCount = 4
            Me.CheckBoxFour.Checked = True
        Else
            Me.mergeCount = 2
            Me.CheckBoxFour.Checked = False
        End If
        ' A new page count starts a new series (this handler runs whichever of the two is clicked).
        takePhotoCount = 0

    End Sub

    ''' <summary>
    ''' Paired with CheckBox水平: exactly one of the two stays ticked. mergeDire is 0 when this box is
    ''' ticked and 1 when CheckBox水平 is ticked.
    ''' </summary>
    Private Sub CheckBox垂直_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox垂直.CheckedChanged

        If Me.CheckBox垂直.Checked = False Then
            Me.CheckBox水平.Checked = True
            Me.mergeDire = 1
        Else
            Me.CheckBox水平.Checked = False
            Me.mergeDire = 0
        End If
    End Sub

    ''' <summary>
    ''' Unticking closes the secondary camera only if it was open, clears its lists and hides
    ''' Panel10. Ticking needs at least two cameras; otherwise the box unticks itself. Panel10 goes
    ''' to the saved Config position, or to Panel11's position when either saved coordinate is 0.
    ''' </summary>
    Private Sub CheckBox打开副摄像头_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox打开副摄像头.CheckedChanged
        Dim cCount As Integer
        Dim tmph As Double
        Dim tmpw As Double
        If Me.CheckBox打开副摄像头.Checked = False Then

            Me.ComboBox副摄像头.Items.Clear()
            Me.ComboBox副头分辨率.Items.Clear()
            If Me.isOpenSecCam Then
                Me.CloseCamera2()
            End If
            Me.isOpenSecCam = False
            Me.Panel10.Visible = False
        Else
            cCount = CAMAPI_CameraCount()
            If cCount <= 1 Then
                Me.CheckBox打开副摄像头.Checked = False
                Exit Sub
            End If
            Me.CheckAndOpenSecCam()

            If (Config.secCamLeft = 0 Or Config.secCamTop = 0) Then
                Me.Panel10.Top = Me.Panel11.Top
                Me.Panel10.Left = Me.Panel11.Left
            Else
                Me.Panel10.Top = Config.secCamTop
                Me.Panel10.Left = Config.secCamLeft
            End If
            ' Uses the larger of the main camera's height and width ratios to the panel, so the
            ' secondary panel uses the main camera's scale. For example, a 1600x1200 main camera
            ' on an 800x500 panel gives ratios 2.4 and 2.0, so 2.4 is used. A 640x480 secondary
            ' then gets a 267x200 panel.
            tmph = myMainCam.height / Me.Panel11.Height
            tmpw = myMainCam.width / Me.Panel11.Width
            If tmph < tmpw Then tmph = tmpw
            Me.Panel10.Width = mySecCam.width / tmph
            Me.Panel10.Height = mySecCam.height / tmph
            Me.Panel10.Visible = True
            Me.副头尺寸大小初始化()
        End If

    End Sub

    Private Sub CheckBox打水印_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox打水印.CheckedChanged
        '打水印''
        If Me.CheckBox打水印.Checked = False Then
            myMainCam.isWaterMark = False
            Config.isAddMark = 0
        Else
            myMainCam.isWaterMark = True
            Config.isAddMark = 1
        End If

    End Sub

    ''' <summary>
    ''' Unticking ends a multi-page run and resets the page count and the button text. Ticking
    ''' starts a run, asking for a name first when CheckBoxPDFName is ticked. The dialog is skipped
    ''' while WiseShoot or TimingShot is visible, and FileNameStr is then used as it stands. A name
    ''' that comes back empty unticks the box, which runs the ending branch here with nothing to
    ''' save.
    ''' </summary>
    Private Sub CheckBox多页PDF_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox多页PDF.CheckedChanged
        Dim byteArr As Byte()
        Dim path As String
        If Not Me.CheckBox多页PDF.Checked Then
            ' Pages are written out, and then encrypted, only if at least one was added. The path
            ' goes to pdf_save as GB2312 bytes.
            If thePdfCount > 0 Then
                path = multiPDFpath
                byteArr = Encoding.GetEncoding("gb2312").GetBytes(path)
                ' Builds the document in order: pdf_init, then one pdf_addPage per stored page
                ' file in 多页PDF页文件, then pdf_save. The saved file is then passed to PdfEncrypt.
                pdf_init()
                For i As Integer = 0 To thePdfCount - 1
                    pdf_addPage(Encoding.GetEncoding("gb2312").GetBytes(多页PDF页文件(i)))
                Next
                pdf_save(byteArr)
                Me.PdfEncrypt(multiPDFpath)
            End If
            thePdfCount = 0
            multiPDFCombine = False
            If Me.ComboBox语言.SelectedIndex = 0 Then
                Me.CheckBox多页PDF.Text = "开始多页PDF"
            ElseIf Me.ComboBox语言.SelectedIndex = 1 Then
                Me.CheckBox多页PDF.Text = "開始多頁PDF"
            ElseIf Me.ComboBox语言.SelectedIndex = 2 Then
                Me.CheckBox多页PDF.Text = "Start"
            End If
            Me.Label12.Text = thePdfCount
            Me.Label12.Enabled = False

            ' When CheckBox保留素材 is not ticked, UpdateSuffix runs after the run ends.
            If Not Me.CheckBox保留素材.Checked Then
                Me.UpdateSuffix()
            End If
        Else
            If CheckBoxPDFName.Checked Then
                pdfNameStr = ""
                If Not WiseShoot.Visible And Not TimingShot.Visible Then
                    InputFileName.ShowDialog()
                End If
                pdfNameStr = InputFileName.FileNameStr
                If pdfNameStr = "" Then
                    Me.CheckBox多页PDF.Checked = False
                    Exit Sub
                End If
            End If

            multiPDFCombine = True
            If Me.ComboBox语言.SelectedIndex = 0 Then
                Me.CheckBox多页PDF.Text = "停止多页PDF"
            ElseIf Me.ComboBox语言.SelectedIndex = 1 Then
                Me.CheckBox多页PDF.Text = "停止多頁PDF"
            ElseIf Me.ComboBox语言.SelectedIndex = 2 Then
                Me.CheckBox多页PDF.Text = "Stop"
            End If
            Me.Label12.Enabled = True
            ' A multi-page run and image merging are not used together, so starting a run unticks
            ' CheckBox图像合并.
            If Me.CheckBox图像合并.Checked Then
                Me.CheckBox图像合并.Checked = False
            End If
        End If

    End Sub

    ''' <summary>
    ''' The mirror of CheckBox垂直_CheckedChanged. Ticking this box sets mergeDire to 1 and unticks
    ''' CheckBox垂直; unticking it ticks CheckBox垂直 and sets mergeDire to 0.
    ''' </summary>
    Private Sub CheckBox水平_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox水平.CheckedChanged
        If Me.CheckBox水平.Checked = False Then
            Me.CheckBox垂直.Checked = True
            Me.mergeDire = 0
        Else
            Me.CheckBox垂直.Checked = False
            Me.mergeDire = 1
        End If
    End Sub
End Class
