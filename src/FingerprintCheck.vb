' Verifies a person by matching a live fingerprint against the fingerprint templates tied to an ID
' card. A polling thread reads the card once a second; after a successful read it runs the
' fingerprint setup itself and loads up to 1024 template bytes from FP.dat. A separate matching
' thread then captures images, skips low-quality ones and compares each remaining image with one
' or two 512-byte templates. The flags isWork and isWorkFinger are shared between these threads
' and the UI thread and switch control between the card stage and the fingerprint stage. Every
' screen change goes through RefreshGif via Invoke.
Imports System.IO
Imports System.Threading

Public Class FingerprintCheck
    Dim isWork As Boolean                 '循环读取操作
    Dim isWorkFinger As Boolean           '循环比对指纹
    ''' <summary>
    ''' Reassigned each time card polling restarts, so closing the form aborts only the most recent
    ''' polling thread.
    ''' </summary>
    Dim workthread As Thread = Nothing     '工作线程

    ''' <summary>
    ''' After loading it holds exactly the bytes read from FP.dat; the code treats 512 bytes as one
    ''' template and 1024 bytes as two.
    ''' </summary>
    Dim dataFinger(1024) As Byte   '从文本中读取的指纹数据
    ''' <summary>
    ''' Counts failed matches against the second template so that the error message appears only on
    ''' every second failure.
    ''' </summary>
    Dim test As Integer = 0 ''判断指纹是否为空

    Private Sub ICModule_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        isWork = True
        isWorkFinger = False
        workthread = New Thread(AddressOf StartThread)
        workthread.Start()

        Dim strImg As String = "<img border='0' src='" & Application.StartupPath & "\0.gif' width='100%' height='100%'>"
        WebBrowser1.Navigate("about:blank")
        ' Replaces the blank page with an img tag for 0.gif from the startup folder, which is the
        ' card-stage animation.
        WebBrowser1.Document.OpenNew(False)
        WebBrowser1.Document.Write(strImg)
        Label3.Text = "请把身份证放在底座上"
    End Sub

    Private Sub ICModule_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        isWork = False
        isWorkFinger = False
        IDCardProcess.CloseComm()
        ' The matching thread is not aborted here; it stops after its current pass because
        ' isWorkFinger is now False.
        workthread.Abort()
    End Sub

#Region "身份证"
    Private Sub StartThread()    '开启循环线程循环读卡
        Dim ireturn As Integer = 0
        ireturn = IDCardProcess.InitCommExt

        ' StartIC runs the whole fingerprint setup on this thread, so the flag is only checked
        ' again after that returns. If no template was found, isWork is True again and polling
        ' continues.
        While isWork = True
            StartIC()          '开始读卡
            Thread.Sleep(1000)
        End While
        IDCardProcess.CloseComm()
    End Sub

    Private Sub StartIC()
        Dim ireturn As Integer = 0
        ireturn = IDCardProcess.Authenticate

        If ireturn = 1 Then
            ireturn = IDCardProcess.Read_Content(1)
            If ireturn = 1 Then
                ' The photo shown later by RefreshGif is read from zp.bmp in the startup folder.
                IDCardProcess.GetBmpPhotoExt()
                ' This ends the polling loop once StartFingerInit returns, unless that method
                ' turns polling back on.
                isWork = False
                StartFingerInit()
            End If
        End If
    End Sub
#End Region

#Region "指纹"
    Private Sub StartFingerInit()
        Dim iret As Integer = 0

        iret = FingerprintProcess.LIVESCAN_Init

        ' Both the scanner initialisation and the matching algorithm have to return 1 before
        ' FP.dat is read.
        If iret = 1 Then
            iret = FingerprintProcess.FP_Begin

            If iret = 1 Then
                Dim br As BinaryReader
                ' An absent FP.dat reads as empty: no fingerprint on the card.
                Dim fs As FileStream = New FileStream(Application.StartupPath & "\FP.dat", FileMode.OpenOrCreate)
                br = New BinaryReader(fs, System.Text.Encoding.Unicode)
                ' ReadBytes returns a new array sized to the bytes actually read: 0 for a newly
                ' created file and at most 1024, so this ReDim is replaced.
                ReDim dataFinger(1024)
                dataFinger = br.ReadBytes(1024)
                br.Close()
                fs.Close()

                ' For example, 512 bytes passes with one template, while 0 or 700 bytes counts as
                ' "no fingerprint recorded".
                If dataFinger.Length = 512 Or dataFinger.Length = 1024 Then
                    Me.Invoke(New ThreadRefreshGif(AddressOf RefreshGif), 1, True)
                    isWorkFinger = True
                    ' Matching runs on its own thread; the polling thread then returns, leaves its
                    ' loop and closes the card port.
                    Dim workthread1 As Thread = New Thread(AddressOf Me.CheckFingerData)
                    workthread1.Start()
                Else
                    ' The message box is shown from the polling thread and holds polling until it
                    ' is dismissed.
                    MsgBox("该身份证没有录入指纹")
                    ' This is the polling thread: it goes on polling.
                    isWork = True
                    isWorkFinger = False
                    Me.Invoke(New ThreadRefreshGif(AddressOf RefreshGif), 0, False)
                End If
            End If
        Else
            MsgBox("未发现指纹模块")
        End If
    End Sub

    Private Sub CheckFingerData()    '循环匹配指纹
        Do While isWorkFinger = True
            Dim iret As Integer = 0
            ' The upper bound 92160 gives a 92161-byte buffer; both buffers are allocated fresh on
            ' each pass.
            Dim imgData(92160) As Byte    '指纹原始图片数据缓存
            Dim ScoreBuf(1) As Byte       '用于储存指纹质量值
            FingerprintProcess.LIVESCAN_BeginCapture(0)   '开始获取指纹原始数据
            iret = FingerprintProcess.LIVESCAN_GetFPRawData(0, imgData)   '获取指纹原始数据并保存到指定内存空间
            If iret > 0 Then
                iret = FingerprintProcess.FP_GetQualityScore(imgData, ScoreBuf)  '获取指纹图片质量信息
            End If
            ' If raw capture returned 0 or less, ScoreBuf(0) stays 0 and the image is never
            ' matched.
            If ScoreBuf(0) > 55 Then
                DoVerifyFinger(imgData)   '开始比对指纹
            End If
            FingerprintProcess.LIVESCAN_EndCapture(0)    '结束获取指纹原始数据
        Loop
    End Sub

    Private Sub DoVerifyFinger(ByVal pRawData As Byte())
        Dim iret As Integer
        Dim fSimilarity(1) As Single
        fSimilarity(0) = 0.0
        Dim length As Integer
        length = dataFinger.Length
        Dim pFeatureData As IntPtr

        If length = 512 Or length = 1024 Then
            ' Passes the first 512 bytes of dataFinger as the card-side template, through the
            ' pointer from Scan.getptr.
            pFeatureData = Scan.getptr(dataFinger)
            iret = FingerprintProcess.FP_ImageMatch(pRawData, pFeatureData, fSimilarity)  '开始对比指纹
            ' For example, a similarity of 0.47 gives 47, which passes, while 0.45 gives 45, which
            ' fails.
            Dim score As Integer = Int(fSimilarity(0) * 100)   '获取指纹的相似度

            If score > 45 Then
                isWorkFinger = False
                Me.Invoke(New ThreadRefreshGif(AddressOf RefreshGif), 2, False)
                isWork = True
                ' A success switches back to card polling on a new thread; this matching loop ends
                ' after its current pass.
                workthread = New Thread(AddressOf StartThread)
                workthread.Start()

            Else
                If length = 1024 Then
                    ' The second template starts 512 bytes into the same buffer.
                    pFeatureData = Scan.getptr(dataFinger) + 512
                    iret = FingerprintProcess.FP_ImageMatch(pRawData, pFeatureData, fSimilarity)  '开始对比指纹
                    score = Int(fSimilarity(0) * 100)   '获取指纹的相似度
                    If score > 45 Then
                        isWorkFinger = False
                        Me.Invoke(New ThreadRefreshGif(AddressOf RefreshGif), 2, False)
                        isWork = True
                        workthread = New Thread(AddressOf StartThread)
                        workthread.Start()

                    Else
                        ' With a single 512-byte template a failed match never reaches this
                        ' counter, so no error message is shown.
                        test = test + 1
                        If test > 1 Then   '调用2次后才显示弹窗
                            MsgBox("指纹认证错误")
                            test = 0
                        End If
                    End If
                End If
            End If
        End If
    End Sub
#End Region

#Region "控件的操作"
    Private Delegate Sub ThreadRefreshGif(ByVal type As Integer, ByVal isICBmp As Boolean)

    ''' <summary>
    ''' Runs on the UI thread. Type 0 resets to the card stage, 1 shows the fingerprint animation, 2
    ''' shows success, and any other value keeps 0.gif. When isICBmp is True, it also shows the
    ''' cardholder's name and photo.
    ''' </summary>
    Private Sub RefreshGif(ByVal type As Integer, ByVal isICBmp As Boolean)
        '0:身份证的gif 1:指纹的gif 2:指纹对比成功的图片
        Dim strImg As String = "<img border='0' src='" & Application.StartupPath & "\0.gif' width='100%' height='100%'>"

        If type = 0 Then
            Label2.Text = ""
            Label3.Text = "请把身份证放在底座上"
            PictureBox1.Image = Nothing
        ElseIf type = 1 Then
            Label3.Text = "请把手指放在底座上做识别"
            strImg = "<img border='0' src='" & Application.StartupPath & "\1.gif' width='100%' height='100%'>"
        ElseIf type = 2 Then
            strImg = "<img border='0' src='" & Application.StartupPath & "\success.jpg' width='100%' height='100%'>"
            Label3.Text = "指纹对比成功"
        End If

        WebBrowser1.Navigate("about:blank")
        WebBrowser1.Document.OpenNew(False)
        WebBrowser1.Document.Write(strImg)
        WebBrowser1.Refresh()

        If isICBmp = True Then
            Dim bname(128) As Byte
            ' Fills the 129-byte buffer with the name bytes from the card reader.
            IDCardProcess.getName(bname, 128)
            ' Decoded with the system default code page, up to the NUL that ends the name.
            Dim name As String = System.Text.Encoding.Default.GetString(bname).TrimEnd(ChrW(0))
            Label2.Text = name

            Dim bmp As System.Drawing.Bitmap = New System.Drawing.Bitmap(Application.StartupPath & "\zp.bmp")
            ' Draws a copy scaled to the picture box, so the source can be disposed and zp.bmp is
            ' not held open by GDI+.
            Dim bpmp As System.Drawing.Bitmap = New System.Drawing.Bitmap(bmp, PictureBox1.Width, PictureBox1.Height)
            PictureBox1.Image = bpmp
            bmp.Dispose()
        End If
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Acts only during the fingerprint stage; it cancels matching and returns to card polling.
        If isWork = False Then
            isWorkFinger = False
            Me.Invoke(New ThreadRefreshGif(AddressOf RefreshGif), 0, False)
            isWork = True
            workthread = New Thread(AddressOf StartThread)
            workthread.Start()
        End If
    End Sub
#End Region
End Class
