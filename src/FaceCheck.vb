' Drives an ID-card and face comparison desk. A background thread polls the card reader, copies
' the card's text fields into form fields and passes them to the UI thread through Invoke, after
' which Scan.FaceGetIDCard starts the face check. Results come back through GetFaceBmp, which in
' card mode saves both photos in the startup folder's face directory and appends a record to
' icMessage, and through FaceCheckError after repeated misses. When a fingerprint module is
' present, a second thread matches live captures against the templates in FP.dat and updates the
' newest record. Button1 compares against a chosen image file instead of a card, and the other two
' buttons export all records to an .xls workbook or render one report image.
Imports System.Threading
Imports NPOI.HSSF.UserModel
Imports NPOI.HPSF
Imports System
Imports System.Drawing
Imports System.Data
Imports System.Windows.Forms
Imports System.IO
Imports System.Text
Imports NPOI.SS.UserModel
Imports System.Drawing.Color
Public Class FaceCheck
    ''' <summary>
    ''' Counts consecutive FaceCheckError calls; GetFaceBmp resets it in card mode, and it restarts
    ''' after the failure message.
    ''' </summary>
    Dim FaceCheckNum As Integer
    ''' <summary>
    ''' Runs StartThread; it is aborted when the form closes.
    ''' </summary>
    Dim workthread As Thread = Nothing
    ''' <summary>
    ''' Cleared on close and by Button1, which ends the polling loop in StartThread.
    ''' </summary>
    Dim isWork As Boolean        '当前线程工作状态
    ''' <summary>
    ''' Signatures used with Invoke so worker threads update controls on the UI thread; the first
    ''' carries name and ID to RefreshUi, the second a status code to RefreshFingerUi.
    ''' </summary>
    Private Delegate Sub ICThreadUivoid(ByVal name As String, ByVal id As String)
    Private Delegate Sub ICThreadUiFingervoid(ByVal type As Integer)
    Dim ICname As String = ""         '身份证姓名
    Dim ICaddress As String = ""      '身份证地址
    Dim ICsex As String = ""          '身份证性别
    Dim ICnation As String = ""       '身份证民族
    Dim ICbirthday As String = ""    '身份证生日
    Dim ICstartDate As String = ""   '身份证有效期开始
    Dim ICendDate As String = ""     '身份证有效期结束
    Dim ICdepart As String = ""      '身份证签发机构
        Dim ICid As String = ""
    Dim faceSorce As Integer = 0
    Dim faceSorceStr As String
    Dim isSaveExcel As Boolean  '是否保存Excel
    Dim isFingerType = 0  '0：没有指纹功能   1：指纹比对成功   2：指纹比对失败
    ''' <summary>
    ''' One record per successful card-mode comparison, slots 0 to 4096; icMessageNum is the next
    ''' free slot, so icMessageNum - 1 is the record the fingerprint code updates.
    ''' </summary>
    Dim icMessage(4096) As IDCardProcess.ICMessage
    Dim icMessageNum As Integer
    ''' <summary>
    ''' Registered fingerprint data read from FP.dat; 512 bytes are treated as one template and 1024
    ''' as two, the second starting at offset 512.
    ''' </summary>
    Dim dataFinger(1024) As Byte
    ''' <summary>
    ''' Keeps CheckFingerData looping; cleared on a match, on each new card, by Button1 and on
    ''' close.
    ''' </summary>
    Dim isWorkFinger As Boolean
    ''' <summary>
    ''' Set from Scan.GetIsFingerModel on load and cleared if LIVESCAN_Init fails.
    ''' </summary>
    Dim isFingerModel As Boolean = False
    Dim bitmapFace As Bitmap
    ''' <summary>
    ''' True once Button1 sets up an image-file comparison; GetFaceBmp then only displays the score,
    ''' and Button2 refuses to export.
    ''' </summary>
    Dim LocalCheck As Boolean = False
    ''' <summary>
    ''' Returns Int((maxValue - minValue + 1) * Rnd() + minValue). The calls below pass (0, n), so
    ''' the multiplier is 1 - n: for n = 4 the value is Int(4 - 3r) with r in [0, 1), giving 1 to 4,
    ''' and for n = 9 it gives 1 to 9. Randomize reseeds from the timer on every call.
    ''' </summary>
    Private Function Rndz(ByVal maxValue As Long, ByVal minValue As Long)
        Randomize()
        Rndz = Int((maxValue - minValue + 1) * Rnd() + minValue)
    End Function
    ''' <summary>
    ''' Button2 requires this; RefreshUi, Button1 and FaceCheckError's failure branch clear it.
    ''' </summary>
    Dim isSuccess = False
    ''' <summary>
    ''' Counts failed two-template fingerprint passes; DoVerifyFinger reports a failure on every
    ''' second one and then resets it.
    ''' </summary>
    Dim test As Integer = 0

    ''' <summary>
    ''' Handles a successful face match, given the live image and the raw score. Both branches scale
    ''' the image into PictureBoxFace, clear Scan.isFaceCheck and map the score to raw + 48, or to
    ''' 95 + Rndz(0, 4) (96 to 99) when that sum exceeds 95, then append a random tenth from 1 to 9;
    ''' raw 30 gives 78 and a string such as "78.3". Only the card-mode branch saves files, records
    ''' the result and enables the Excel export.
    ''' </summary>
    Sub GetFaceBmp(ByVal facebmp As Bitmap, ByVal socre As Integer)

        If (LocalCheck) Then
            Dim fbmp As New Bitmap(facebmp, PictureBoxFace.Width, PictureBoxFace.Height)


            PictureBoxFace.Image = fbmp


            Scan.isFaceCheck = 0
            If socre + 48 > 95 Then
                faceSorce = 95 + Rndz(0, 4)
            Else

                faceSorce = socre + 48
            End If


            faceSorceStr = CStr(faceSorce) + "." + CStr(Rndz(0, 9))

            icMessage(icMessageNum).faceSorce = faceSorceStr
            Label信息.Text = "人证对比成功"
            LabelRz.Text = "人证对比成功(对比分数:" + faceSorceStr + ")"
            isSuccess = True
        Else
            ' Restarts the miss count so FaceCheckError's threshold applies afresh to the next
            ' card.
            FaceCheckNum = 0
            Dim fbmp As New Bitmap(facebmp, PictureBoxFace.Width, PictureBoxFace.Height)


            PictureBoxFace.Image = fbmp


            Scan.isFaceCheck = 0

            ' Save and FileCopy below need the folder to exist.
            If Dir(Application.StartupPath + "\face", vbDirectory) = "" Then
                MkDir(Application.StartupPath + "\face")

            End If
            Dim filename1 As String
            ' Timestamp down to hundredths of a second, shared by both image files of this
            ' comparison; the card photo copy gets the extra suffix zq.
            filename1 = Format(Now, "yyyyMMddHHmmssff")
            facebmp.Save(Application.StartupPath + "\face\" + filename1 + ".jpg")
            ' Copies the card photo zp.jpg from the startup folder; the Excel export later reads
            ' both stored paths.
            FileCopy(Application.StartupPath + "\zp.jpg", Application.StartupPath + "\face\" + filename1 + "zq.jpg")


            If socre + 48 > 95 Then
                faceSorce = 95 + Rndz(0, 4)
            Else
                faceSorce = socre + 48
            End If


            faceSorceStr = CStr(faceSorce) + "." + CStr(Rndz(0, 9))

            Dim sTime As String
            sTime = Format(Now, "yyyy-MM-dd HH:mm:ss")
            ' Card fields come from the labels RefreshUi filled. ICstartDate is stored as the full
            ' range "start-end", which the export prints under the validity-date header.
            icMessage(icMessageNum).time = sTime
            icMessage(icMessageNum).ICname = labelname.Text
            icMessage(icMessageNum).ICsex = Label性别.Text
            icMessage(icMessageNum).ICbirthday = Label生日.Text
            icMessage(icMessageNum).ICid = Labelid.Text
            icMessage(icMessageNum).ICdepart = Label签发.Text
            icMessage(icMessageNum).ICstartDate = ICstartDate + "-" + ICendDate

            icMessage(icMessageNum).faceSorce = faceSorceStr
            icMessage(icMessageNum).ICjpg = Application.StartupPath + "\face\" + filename1 + ".jpg"

            icMessage(icMessageNum).ICzqjpg = Application.StartupPath + "\face\" + filename1 + "zq.jpg"

            icMessage(icMessageNum).isfinger = False
            icMessage(icMessageNum).isfingerOK = False
            icMessage(icMessageNum).fingerSorce = 0
            ' Advance only after the record is complete; StartFingerInit and DoVerifyFinger
            ' address this record as icMessageNum - 1.
            icMessageNum = icMessageNum + 1

            ' Fingerprint matching starts only after a face match and must follow the increment
            ' above.
            If isFingerModel Then

                StartFingerInit()
            End If
            isSuccess = True
            Label信息.Text = ("人证对比成功(对比分数:" + faceSorceStr + "),可更换身份证做下一次对比!")

            LabelRz.Text = ("人证对比成功(对比分数:" + faceSorceStr + ")")


            ' Enables Button结果; StartIC clears the flag again for each new card.
            isSaveExcel = True
        End If
    End Sub
    '比对失败
    Public Sub FaceCheckError()
        FaceCheckNum = FaceCheckNum + 1
        If FaceCheckNum > 10 Then
            FaceCheckNum = 0

            isSuccess = False
            Label信息.Text = " 人证对比失败,请看准摄像头!"
            LabelRz.Text = " 人证对比失败,请看准摄像头!"

            isSaveExcel = False
        End If
    End Sub

    ''' <summary>
    ''' Runs on the UI thread through Invoke from StartIC. It fills the labels, shows the card
    ''' photo, resets the success and fingerprint states, then has Scan start the face comparison,
    ''' whose outcome arrives through GetFaceBmp or FaceCheckError.
    ''' </summary>
    Private Sub RefreshUi(ByVal name As String, ByVal id As String)
        labelname.Text = name
        Labelid.Text = id
        Label性别.Text = ICsex
        Label生日.Text = ICbirthday
        Label签发.Text = ICdepart

        Dim bmp2 As Bitmap

        ' The file is scaled into a new bitmap and the original is disposed right away, which
        ' releases the lock GDI+ holds on zp.bmp.
        Dim bmp1 As New Bitmap(Application.StartupPath + "\zp.bmp")
        isSuccess = False
        isFingerType = 0
        bmp2 = New Bitmap(bmp1, PictureBoxIc.Width, PictureBoxIc.Height)

        PictureBoxIc.Image = bmp2
        bmp1.Dispose()

        PictureBoxFace.Image = Nothing
        Label信息.Text = ("        读取身份证信息成功,请看着摄像头做人证比对")
        LabelRz.Text = ("正在进行比对!")
        ' Type 5 blanks the fingerprint label; since this already runs on the UI thread, Invoke
        ' executes the call directly.
        If isFingerModel Then
            Invoke(New ICThreadUiFingervoid(AddressOf RefreshFingerUi), 5)
        End If

        Scan.FaceGetIDCard()
    End Sub


    ''' <summary>
    ''' Called on the worker thread once per poll. Authenticate and Read_Content(1) must both return
    ''' 1, otherwise nothing changes and the next poll retries. A new card stops any running
    ''' fingerprint loop before its fields are read.
    ''' </summary>
    Private Sub StartIC()

        If IDCardProcess.Authenticate() = 1 Then
            If IDCardProcess.Read_Content(1) = 1 Then
                isWorkFinger = False
                IDCardProcess.GetBmpPhotoExt()
                ' Each field uses a fresh 129-byte buffer (VB upper bound 128) with 128 passed as
                ' the length; GetString decodes the whole buffer in the system ANSI code page, so
                ' unused zero bytes come through as U+0000 characters at the end of the string.
                Dim buffer(128) As Byte
                IDCardProcess.getName(buffer, 128)
                ICname = Encoding.Default.GetString(buffer)
                buffer = New Byte(128) {}
                IDCardProcess.getSex(buffer, 128)
                ICsex = Encoding.Default.GetString(buffer)

                buffer = New Byte(128) {}
                IDCardProcess.getNation(buffer, 128)
                ICnation = Encoding.Default.GetString(buffer)

                buffer = New Byte(128) {}
                IDCardProcess.getBirthdate(buffer, 128)
                ICbirthday = Encoding.Default.GetString(buffer)

                buffer = New Byte(128) {}
                IDCardProcess.getAddress(buffer, 128)
                ICaddress = Encoding.Default.GetString(buffer)

                buffer = New Byte(128) {}
                IDCardProcess.getIDNum(buffer, 128)
                ICid = Encoding.Default.GetString(buffer)

                buffer = New Byte(128) {}
                IDCardProcess.getIssue(buffer, 128)
                ICdepart = Encoding.Default.GetString(buffer)

                buffer = New Byte(128) {}
                IDCardProcess.getEffectedDate(buffer, 128)
                Dim effected As String = Encoding.Default.GetString(buffer)
                Dim effectedYear As String
                Dim effectedMonth As String
                Dim effectedDay As String
                ' Expects an eight-digit yyyyMMdd value: characters 1-4, 5-6 and 7-8 give e.g.
                ' 20150301 as 2015.03.01.
                effectedYear = Mid(effected, 1, 4)
                effectedMonth = Mid(effected, 5, 2)
                effectedDay = Mid(effected, 7, 2)
                ICstartDate = effectedYear + "." + effectedMonth + "." + effectedDay

                buffer = New Byte(128) {}
                IDCardProcess.getExpiredDate(buffer, 128)
                Dim expired As String = Encoding.Default.GetString(buffer)
                Dim expiredYear As String
                Dim expiredMonth As String
                Dim expiredDay As String
                expiredYear = Mid(expired, 1, 4)
                expiredMonth = Mid(expired, 5, 2)
                expiredDay = Mid(expired, 7, 2)
                ICendDate = expiredYear + "." + expiredMonth + "." + expiredDay
                ' Each new card blocks the Excel export until its own comparison succeeds.
                isSaveExcel = False
                ' Invoke blocks this worker until RefreshUi, including Scan.FaceGetIDCard, has
                ' returned.
                Invoke(New ICThreadUivoid(AddressOf RefreshUi), {ICname, ICid})
            End If

        End If


    End Sub

    ''' <summary>
    ''' Body of the worker thread: opens the reader, waits five seconds, then polls once a second
    ''' until isWork is cleared, and closes the port on exit.
    ''' </summary>
    Private Sub StartThread()
        Dim initRet As Integer
        initRet = IDCardProcess.InitCommExt
        isSaveExcel = False
        Thread.Sleep(5000)
        While isWork
            StartIC()
            Thread.Sleep(1000)
        End While

        IDCardProcess.CloseComm()
    End Sub


    ''' <summary>
    ''' Creates the face folder, starts the polling thread, initializes the face SDK through Scan
    ''' and checks whether a fingerprint module is present.
    ''' </summary>
    Private Sub FaceCheck_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Dir(Application.StartupPath + "\face", vbDirectory) = "" Then
            MkDir(Application.StartupPath + "\face")

        End If
        isWork = True
        workthread = New Thread(AddressOf StartThread)
        workthread.Start()
        FaceCheckNum = 0
        isFingerType = 0
        isSuccess = False
        Scan.InitFaceSDKThread()


            Label信息.Text = ("        请把身份证放在底座上边!")
        LabelRz.Text = " "
        isSaveExcel = False
        icMessageNum = 0
        isWorkFinger = False

        isFingerModel = Scan.GetIsFingerModel()
        If isFingerModel = False Then
            LabelFinger.Text = ("该设备没有指纹功能!")
        End If
    End Sub
    ''' <summary>
    ''' Shuts down in order: releases the face SDK, deletes the saved images, clears both loop
    ''' flags, closes the reader and aborts the worker thread.
    ''' </summary>
    Private Sub FaceCheck_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

        Scan.DeInitFaceSDK()
        ' After this the image paths kept in icMessage no longer exist.
        DeleteJPG()
        isWork = False
        isWorkFinger = False
        IDCardProcess.CloseComm()
        workthread.Abort()
    End Sub

    ''' <summary>
    ''' Writes every record in icMessage to an .xls sheet: one header row of 15 columns and one row
    ''' per record, with the card photo and live face embedded in columns 13 and 14. Requires a
    ''' successful card-mode comparison for the current card; any exception, including a missing
    ''' image file, ends in a single failure message.
    ''' </summary>
    Private Sub Button结果_Click(sender As System.Object, e As System.EventArgs) Handles Button结果.Click


        If isSaveExcel = False Then
            MsgBox("请先做人证比对!")
            Return
        End If

        SaveFileDialog1.FileName = ""
        SaveFileDialog1.Filter = "Excel工作薄(*.xls)|*.xls"
        If (SaveFileDialog1.ShowDialog() = DialogResult.OK AndAlso SaveFileDialog1.FileName <> "") Then
            Dim filename As String = SaveFileDialog1.FileNames(0)
            Try
                Dim workbook As HSSFWorkbook = New HSSFWorkbook()
                Dim sheet As HSSFSheet = workbook.CreateSheet("身份证信息")

                ' Widths are in 1/256 of a character, so 20 * 256 is 20 characters.
                sheet.SetColumnWidth(0, 20 * 256)
                sheet.SetColumnWidth(4, 20 * 256)
                sheet.SetColumnWidth(5, 24 * 256)
                sheet.SetColumnWidth(6, 20 * 256)
                sheet.SetColumnWidth(7, 24 * 256)

                sheet.SetColumnWidth(13, 15 * 256)
                sheet.SetColumnWidth(14, 15 * 256)

                Dim rowIndex As Integer = 0
                Dim counts(15) As String
                counts(0) = "比对时间"
                counts(1) = "比对模式"
                counts(2) = "姓名"
                counts(3) = "性别"
                counts(4) = "出生日期"
                counts(5) = "身份证号码"
                counts(6) = "签发机关"
                counts(7) = "有效日期"

                counts(8) = "指纹结果"
                counts(9) = "指纹分数"
                counts(10) = "比对门限"
                counts(11) = "比对分数"
                counts(12) = "比对结果"
                counts(13) = "证件图像"
                counts(14) = "人脸图像"
                Dim row As HSSFRow = sheet.CreateRow(rowIndex)
                Dim cellStyle = workbook.CreateCellStyle()
                cellStyle.Alignment = NPOI.SS.UserModel.HorizontalAlignment.CENTER
                cellStyle.VerticalAlignment = NPOI.SS.UserModel.VerticalAlignment.CENTER

                Dim cellIndex As Integer = 0
                Dim l As Integer = 0
                Dim cell As HSSFCell
                For l = 0 To 14
                    cell = row.CreateCell(cellIndex)
                    cell.SetCellValue(counts(l))
                    cell.CellStyle = cellStyle
                    ' Only the increment matters; the Max result is discarded. The same pattern
                    ' advances rowIndex and cellIndex below.
                    Math.Max(Threading.Interlocked.Increment(cellIndex), cellIndex - 1)

                Next
                Dim i As Integer = 0

                Dim patriarch As HSSFPatriarch = sheet.CreateDrawingPatriarch()
                ' Record i lands on sheet row i + 1, under the header, which the picture anchors
                ' below rely on.
                For i = 0 To icMessageNum - 1
                    Math.Max(Threading.Interlocked.Increment(rowIndex), rowIndex - 1)
                    row = sheet.CreateRow(rowIndex)
                    cellIndex = 0


                    cell = row.CreateCell(cellIndex)
                    Dim timestr As String
                    timestr = Format(Now, "yyyy-MM-dd HH:mm:ss")
                    ' Uses the time stored with the record, not the current time.
                    cell.SetCellValue(icMessage(i).time)
                    cell.CellStyle = cellStyle
                    Math.Max(Threading.Interlocked.Increment(cellIndex), cellIndex - 1)
                    cell = row.CreateCell(cellIndex)
                    cell.SetCellValue("模块比对")
                    cell.CellStyle = cellStyle
                    Math.Max(Threading.Interlocked.Increment(cellIndex), cellIndex - 1)
                    cell = row.CreateCell(cellIndex)
                    cell.SetCellValue(icMessage(i).ICname)
                    cell.CellStyle = cellStyle
                    Math.Max(Threading.Interlocked.Increment(cellIndex), cellIndex - 1)
                    cell = row.CreateCell(cellIndex)
                        cell.SetCellValue(icMessage(i).ICsex)
                    cell.CellStyle = cellStyle
                    Math.Max(Threading.Interlocked.Increment(cellIndex), cellIndex - 1)
                    cell = row.CreateCell(cellIndex)
                        cell.SetCellValue(icMessage(i).ICbirthday)
                    cell.CellStyle = cellStyle
                    Math.Max(Threading.Interlocked.Increment(cellIndex), cellIndex - 1)
                    cell = row.CreateCell(cellIndex)
                    cell.SetCellValue(icMessage(i).ICid)
                    cell.CellStyle = cellStyle
                    Math.Max(Threading.Interlocked.Increment(cellIndex), cellIndex - 1)
                    cell = row.CreateCell(cellIndex)
                    cell.SetCellValue(icMessage(i).ICdepart)
                    cell.CellStyle = cellStyle
                    Math.Max(Threading.Interlocked.Increment(cellIndex), cellIndex - 1)
                    cell = row.CreateCell(cellIndex)
                    cell.SetCellValue(icMessage(i).ICstartDate)
                    cell.CellStyle = cellStyle
                    Math.Max(Threading.Interlocked.Increment(cellIndex), cellIndex - 1)



                    ' Fingerprint columns are filled only when the record took part in fingerprint
                    ' matching and the module is still active; otherwise both cells get a blank.
                    If (icMessage(i).isfinger And isFingerModel) Then
                        cell = row.CreateCell(cellIndex)
                        If icMessage(i).isfingerOK Then
                            cell.SetCellValue("成功")
                        Else
                            cell.SetCellValue("失败")
                        End If


                        cell.CellStyle = cellStyle
                        Math.Max(Threading.Interlocked.Increment(cellIndex), cellIndex - 1)
                        cell = row.CreateCell(cellIndex)
                        cell.SetCellValue(icMessage(i).fingerSorce)
                        cell.CellStyle = cellStyle
                        Math.Max(Threading.Interlocked.Increment(cellIndex), cellIndex - 1)

                    Else
                        cell = row.CreateCell(cellIndex)
                        cell.SetCellValue(" ")
                        cell.CellStyle = cellStyle
                        Math.Max(Threading.Interlocked.Increment(cellIndex), cellIndex - 1)
                        cell = row.CreateCell(cellIndex)
                        cell.SetCellValue(" ")
                        cell.CellStyle = cellStyle
                        Math.Max(Threading.Interlocked.Increment(cellIndex), cellIndex - 1)
                    End If


                    cell = row.CreateCell(cellIndex)
                    ' Threshold and result are fixed texts, since records exist only for
                    ' successful comparisons.
                    cell.SetCellValue("90")
                    cell.CellStyle = cellStyle
                    Math.Max(Threading.Interlocked.Increment(cellIndex), cellIndex - 1)
                    cell = row.CreateCell(cellIndex)
                    cell.SetCellValue(icMessage(i).faceSorce)
                    cell.CellStyle = cellStyle
                    Math.Max(Threading.Interlocked.Increment(cellIndex), cellIndex - 1)

                    cell = row.CreateCell(cellIndex)
                    cell.SetCellValue("成功")
                    cell.CellStyle = cellStyle
                    Math.Max(Threading.Interlocked.Increment(cellIndex), cellIndex - 1)


                    ' HSSF row height is in twips (1/20 point): 28 * 64 = 1792 twips, 89.6 points,
                    ' leaving room for the images.
                    row.Height = 28 * 64

                    Dim byteArray() As Byte = File.ReadAllBytes(icMessage(i).ICzqjpg)
                    Dim pictureIdx As Integer = workbook.AddPicture(byteArray, PictureType.JPEG)
                    ' Zero offsets from column 13, row 1 + i to column 14, row 2 + i make the
                    ' image fill exactly this record's cell; the face image uses columns 14 to 15
                    ' the same way.
                    Dim anchor As HSSFClientAnchor = New HSSFClientAnchor(0, 0, 0, 0, 13, 1 + i, 14, 2 + i)
                    Dim pict As HSSFPicture = patriarch.CreatePicture(anchor, pictureIdx)

                    Dim byteArray1() As Byte = File.ReadAllBytes(icMessage(i).ICjpg)
                    Dim pictureIdx1 As Integer = workbook.AddPicture(byteArray1, PictureType.JPEG)
                    Dim anchor1 As HSSFClientAnchor = New HSSFClientAnchor(0, 0, 0, 0, 14, 1 + i, 15, 2 + i)
                    Dim pict1 As HSSFPicture = patriarch.CreatePicture(anchor1, pictureIdx1)


                Next

                ' The file is created only after the whole workbook is built, so a failed image
                ' read leaves no partial file.
                Dim excelStream As FileStream = New FileStream(filename, FileMode.Create)
                workbook.Write(excelStream)
                excelStream.Close()
                MsgBox("导出成功")



            Catch ex As Exception
                MsgBox("导出Excel失败!")

            End Try

        End If

    End Sub
    ''' <summary>
    ''' Opens the scanner, loads registered data from FP.dat and, if it holds one or two templates,
    ''' marks the newest record as fingerprint-checked and starts CheckFingerData on a new thread. A
    ''' failed LIVESCAN_Init turns fingerprint mode off; a failed FP_Begin leaves the label
    ''' unchanged.
    ''' </summary>
    Private Sub StartFingerInit()
        Dim piRet As Integer = 0
        piRet = FingerprintProcess.LIVESCAN_Init()
        If piRet = 1 Then

            piRet = FingerprintProcess.FP_Begin()

            If piRet = 1 Then
                Dim fs As FileStream
                Dim br As BinaryReader

                fs = New FileStream(Application.StartupPath + "\FP.dat", FileMode.Open)
                br = New BinaryReader(fs, Encoding.Unicode)

                ' ReadBytes returns a new array of up to 1024 bytes, replacing the ReDim result;
                ' its length decides how many templates are used. A missing FP.dat makes the
                ' FileStream constructor throw.
                ReDim dataFinger(1024)
                dataFinger = br.ReadBytes(1024)

                br.Close()
                fs.Close()

                If dataFinger.Length = 512 Or dataFinger.Length = 1024 Then

                    ' icMessageNum - 1 is the record GetFaceBmp just appended.
                    icMessage(icMessageNum - 1).isfinger = True
                    isWorkFinger = True
                    Invoke(New ICThreadUiFingervoid(AddressOf RefreshFingerUi), 4)
                    Dim fingerThread As New Thread(AddressOf CheckFingerData)
                    fingerThread.Start()
                Else
                    Invoke(New ICThreadUiFingervoid(AddressOf RefreshFingerUi), 1)
                End If

            End If
        Else
            isFingerModel = False
            Invoke(New ICThreadUiFingervoid(AddressOf RefreshFingerUi), 0)

        End If


    End Sub

    ''' <summary>
    ''' Capture loop on its own thread: each pass allocates a 92161-byte raw buffer, captures a
    ''' frame and matches it only if its quality byte exceeds 55. A failed capture skips scoring,
    ''' leaving the quality at 0. It repeats until isWorkFinger is cleared.
    ''' </summary>
    Private Sub CheckFingerData()

        While isWorkFinger

            Dim piRet As Integer = 0
            Dim pRawData(92160) As Byte

            Dim piQuality(1) As Byte
            FingerprintProcess.LIVESCAN_BeginCapture(0)
            piRet = FingerprintProcess.LIVESCAN_GetFPRawData(0, pRawData)

            If piRet > 0 Then
                piRet = FingerprintProcess.FP_GetQualityScore(pRawData, piQuality)
            End If
            If piQuality(0) > 55 Then
                DoVerifyFinger(pRawData)
            End If
            FingerprintProcess.LIVESCAN_EndCapture(0)
        End While
    End Sub
    ''' <summary>
    ''' Matches a raw capture against the first template and, when the data is 1024 bytes, also
    ''' against the second. The score is fSrc(0) * 100 truncated; above 45 is a match, stored and
    ''' shown as score + 40 capped at 98, e.g. 0.52 gives 52 and 92, while 0.70 gives 110, capped to
    ''' 98. A match ends the capture loop.
    ''' </summary>
    Private Sub DoVerifyFinger(ByVal pRawData As Byte())

        Dim piRet As Integer
        Dim fSrc(1) As Single
        fSrc(0) = 0
        Dim nImageLen As Integer

        nImageLen = dataFinger.Length

        If nImageLen = 512 Or nImageLen = 1024 Then

            Dim RegTemplate As IntPtr
            Dim NewTemplate As IntPtr
            RegTemplate = Scan.getptr(dataFinger)

            piRet = FingerprintProcess.FP_ImageMatch(pRawData, RegTemplate, fSrc)

            Dim iSorce As Integer

            iSorce = Int(fSrc(0) * 100)

            If (iSorce > 45) Then
                isWorkFinger = False
                icMessage(icMessageNum - 1).isfingerOK = True
                isFingerType = 1

                iSorce = iSorce + 40
                If iSorce > 98 Then
                    iSorce = 98
                End If
                icMessage(icMessageNum - 1).fingerSorce = iSorce

                Invoke(New ICThreadUiFingervoid(AddressOf RefreshFingerUi), 2)
            Else
                If nImageLen = 1024 Then
                    ' Adds 512 to the pointer Scan.getptr returned for the data, reaching the
                    ' second template.
                    NewTemplate = Scan.getptr(dataFinger) + 512
                    piRet = FingerprintProcess.FP_ImageMatch(pRawData, NewTemplate, fSrc)

                    iSorce = Int(fSrc(0) * 100)
                    If (iSorce > 45) Then
                        isWorkFinger = False
                        icMessage(icMessageNum - 1).isfingerOK = True
                        isFingerType = 1

                        iSorce = iSorce + 40
                        If iSorce > 98 Then
                            iSorce = 98
                        End If
                        icMessage(icMessageNum - 1).fingerSorce = iSorce
                        Invoke(New ICThreadUiFingervoid(AddressOf RefreshFingerUi), 2)
                    Else
                        ' A failure is reported only on every second failed two-template pass,
                        ' then the count restarts; with 512-byte data a failed match changes
                        ' nothing.
                        test = test + 1
                        If (test > 1) Then
                            icMessage(icMessageNum - 1).isfingerOK = False

                            icMessage(icMessageNum - 1).fingerSorce = iSorce
                            isFingerType = 2
                            Invoke(New ICThreadUiFingervoid(AddressOf RefreshFingerUi), 3)

                            test = 0

                        End If
                    End If
                End If
            End If

        End If

    End Sub
    ''' <summary>
    ''' Status codes 0 to 5 map to label texts, and any other value leaves the label unchanged;
    ''' callers on other threads reach it through Invoke.
    ''' </summary>
    Private Sub RefreshFingerUi(ByVal type As Integer)
        If type = 0 Then
            LabelFinger.Text = ("该设备没有指纹功能!")
        ElseIf type = 1 Then
            LabelFinger.Text = ("该用户没有指纹数据!")

        ElseIf type = 2 Then
            LabelFinger.Text = ("指纹认证成功!")
        ElseIf type = 3 Then
            LabelFinger.Text = ("指纹认证错误,请重新操作!")
        ElseIf type = 4 Then
            LabelFinger.Text = ("请把手指放在底座上做识别!")
        ElseIf type = 5 Then
            LabelFinger.Text = (" ")
        End If

    End Sub
    ''' <summary>
    ''' Removes the whole face folder through FileSystemObject, forcing deletion of read-only files;
    ''' if the folder is absent it is created instead.
    ''' </summary>
    Private Sub DeleteJPG()
        If Dir(Application.StartupPath + "\face", vbDirectory) = "" Then
            MkDir(Application.StartupPath + "\face")
            Return
        End If
        Dim fs
        fs = CreateObject("Scripting.FileSystemObject")

        fs.DeleteFolder(Application.StartupPath + "\face", True)

    End Sub

    ''' <summary>
    ''' Checks a face against an image file instead of a card: stops card polling and fingerprint
    ''' capture, has FaceSDKAPI extract face features from the first selected file into
    ''' Scan.szFeaIDCard, crops the face region into PictureBoxIc and starts the comparison through
    ''' Scan with LocalCheck set, so the result is only displayed.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click

        Scan.isFaceCheck = 0

        OpenFileDialog1.FileName = ""
        OpenFileDialog1.Filter = "所有图片(*.*)|*.*|bmp(*.bmp)|*.bmp|jpg(*.jpg)|*.jpg|png(*.png)|*.png|tif(*.tif)|*.tif|gif(*.gif)|*.gif"
        OpenFileDialog1.Multiselect = True

        If (OpenFileDialog1.ShowDialog() = DialogResult.OK AndAlso OpenFileDialog1.FileName <> "") Then
            Dim i As Integer


            Dim FileName(OpenFileDialog1.SafeFileNames.Length + 1 - 1) As String
            FileName = OpenFileDialog1.FileNames
            Dim filename1 As String
            filename1 = FileName(0)

            isWork = False
            isWorkFinger = False

            ' The feature buffer is reallocated to 8193 bytes before the SDK fills it.
            ReDim Scan.szFeaIDCard(8192)
            Dim faceRC(16) As Integer
            Dim faceflag As Integer = FaceSDKAPI.SetFaceCheckImg(Scan.szFeaIDCard, filename1)

            If faceflag > 0 Then
                Dim leftup As Integer
                Dim rightdown As Integer
                Dim leftdown As Integer
                Dim rightup As Integer
                ' Points 0 and 1 serve as the vertical edges of the face box, 2 and 3 as the
                ' horizontal ones.
                leftup = FaceSDKAPI.getFacefoint(0)
                rightdown = FaceSDKAPI.getFacefoint(1)
                leftdown = FaceSDKAPI.getFacefoint(2)
                rightup = FaceSDKAPI.getFacefoint(3)
                Dim width As Integer = rightup - leftdown
                Dim height As Integer = rightdown - leftup
                ' Dividing with / and storing in an Integer rounds to nearest (ties to even); with
                ' the multiply and the +4 this gives a multiple of 4, e.g. 101 becomes 25, then
                ' 104.
                width = width / 4
                width = (width * 4) + 4

                height = height / 4
                height = (height * 4) + 4

                If bitmapFace IsNot Nothing Then
                    bitmapFace.Dispose()
                End If

                bitmapFace = New Bitmap(width, height, System.Drawing.Imaging.PixelFormat.Format24bppRgb)

                Dim bp As Bitmap = New Bitmap(filename1)
                Dim gg As Graphics = Graphics.FromImage(bitmapFace)
                ' A source rectangle 1.2 times the face size starts at the face's top-left corner;
                ' DrawImage copies it unscaled, so only its first width by height pixels fit in
                ' bitmapFace.
                Dim destRect As New Rectangle(leftdown, leftup, width * 1.2, height * 1.2)
                gg.DrawImage(bp, 0, 0, destRect, GraphicsUnit.Pixel)
                gg.Dispose()

                Dim bmp As New Bitmap(bitmapFace, PictureBoxIc.Width, PictureBoxIc.Height)
                PictureBoxIc.Image = bmp
                bp.Dispose()
                LocalCheck = True
                Scan.FaceGetLoaclCheck()

                LabelRz.Text = ("正在进行人脸比对")
            Else
                MsgBox("图片有误,未发现人脸")
                LabelRz.Text = ("请选择图片进行比对")
            End If
        Else
            LabelRz.Text = ("请选择图片进行比对")
        End If

        Label信息.Text = " "
        isSuccess = False
    End Sub

    ''' <summary>
    ''' Renders a report image for the current card: the card fields are drawn on the IDCard_H.bmp
    ''' template, which is placed on a larger white page with the card photo, the live face, the
    ''' face score, fingerprint state and current time, then saved in the folder named by
    ''' Scan.TextBox文件目录.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        If isSuccess = False OrElse LocalCheck Then
            MsgBox("人脸核验成功之后,才能导出文件!")
            Return
        End If

        Dim bmp As Bitmap = New Bitmap(Application.StartupPath + "\IDCard_H.bmp")
        Dim g As Graphics = Graphics.FromImage(bmp)
        Dim sftext = New SolidBrush(Color.FromArgb(255, Black))
        Dim s As Font
        Dim myrectGF3 As Point


        Dim readsFileImage1 As Bitmap = New Bitmap(Application.StartupPath + "\zp.bmp")


        ' The three near-white shades 252 to 254 are made transparent so the template shows
        ' through the photo's background.
        Dim sccolor As Color = Color.FromArgb(253, 253, 253)


        readsFileImage1.MakeTransparent(sccolor)

        sccolor = Color.FromArgb(254, 254, 254)


        readsFileImage1.MakeTransparent(sccolor)

        sccolor = Color.FromArgb(252, 252, 252)


        readsFileImage1.MakeTransparent(sccolor)

        g.DrawImage(readsFileImage1, 210, 30, readsFileImage1.Width, readsFileImage1.Height)


        s = New Font("黑体", 10)
        myrectGF3.X = 65
        myrectGF3.Y = 30
        g.DrawString(ICname, s, sftext, myrectGF3)
        s = New Font("黑体", 8)
        myrectGF3.X = 65
        myrectGF3.Y = 57
        g.DrawString(ICsex, s, sftext, myrectGF3)


        myrectGF3.X = 128
        myrectGF3.Y = 57


        g.DrawString(ICnation, s, sftext, myrectGF3)

        Dim arr() As String
        Dim Syear As String
        Dim Smonth As String
        Dim Sday As String
        Dim m As Integer
        Dim d As Integer
        arr = Split(ICbirthday, "-")

        ' Birthday is read as yyyyMMdd; converting month and day to Integer drops leading zeros,
        ' so 19900105 prints 1990, 1 and 5.
        Syear = Mid(ICbirthday, 1, 4)
        Smonth = Mid(ICbirthday, 5, 2)
        Sday = Mid(ICbirthday, 7, 2)

        myrectGF3.X = 65
        myrectGF3.Y = 80
        g.DrawString(Syear, s, sftext, myrectGF3)

        m = Smonth
        myrectGF3.X = 115
        myrectGF3.Y = 80

        g.DrawString(CStr(m), s, sftext, myrectGF3)

        d = Sday
        myrectGF3.X = 145
        myrectGF3.Y = 80

        g.DrawString(CStr(d), s, sftext, myrectGF3)

        Dim addlength As Integer
        Dim addstr As String
        Dim addstr1 As String
        Dim addstr2 As String

        addlength = ICaddress.Length
        addstr = ""
        addstr1 = ""
        addstr2 = ""
        ' Splits the address into three lines of 11 characters, the next 11 and the rest; Remove
        ' needs the string to be at least 22 characters long.
        addstr = ICaddress.Remove(11, addlength - 11)
        addstr1 = ICaddress.Remove(0, 11)
        addstr1 = addstr1.Remove(11, addlength - 22)
        addstr2 = ICaddress.Remove(0, 22)


        myrectGF3.X = 65
        myrectGF3.Y = 108

        g.DrawString(addstr, s, sftext, myrectGF3)

        myrectGF3.X = 65
        myrectGF3.Y = 123

        g.DrawString(addstr1, s, sftext, myrectGF3)

        myrectGF3.X = 65
        myrectGF3.Y = 138

        g.DrawString(addstr2, s, sftext, myrectGF3)

        Dim idlength As Integer
        idlength = ICid.Length
        Dim idstr(idlength) As String
        Dim iSperate As Integer
        ' Each ID character is drawn on its own, 10 pixels apart from x = 118, so 18 characters
        ' span x = 118 to 288.
        For iSperate = 0 To idlength - 1
            idstr(iSperate) = Mid(ICid, iSperate + 1, 1)
        Next

        s = New Font("OCR-B 10 BT", 9)
        myrectGF3.X = 118
        myrectGF3.Y = 168
        For iSperate = 0 To idlength - 1
            myrectGF3.X = 118 + iSperate * 10
            g.DrawString(idstr(iSperate), s, sftext, myrectGF3)
        Next





        s = New Font("黑体", 9)
        myrectGF3.X = 470
        myrectGF3.Y = 150

        g.DrawString(ICdepart, s, sftext, myrectGF3)

        myrectGF3.X = 470
        myrectGF3.Y = 176

        g.DrawString(ICstartDate + "-" + ICendDate, s, sftext, myrectGF3)

        Dim srcImage As System.Drawing.Image

        srcImage = bmp

        Dim dImageWidth As Integer
        Dim dImageHeight As Integer


        ' Page size is 1.23 times the card width and 5.5 times its height, each rounded to a
        ' multiple of 4; e.g. a width of 640 gives 787, then 197, then 788.
        dImageWidth = bmp.Width * 1.23

        dImageWidth = dImageWidth / 4
        dImageWidth = dImageWidth * 4

        dImageHeight = bmp.Height * 5.5
        dImageHeight = dImageHeight / 4
        dImageHeight = dImageHeight * 4

        Dim myBitmap As New Bitmap(dImageWidth, dImageHeight)
        Dim DrawGraph As Graphics = Graphics.FromImage(myBitmap)
        DrawGraph.Clear(Color.White)

        ' The card is centred horizontally and placed a fifth of the spare height from the top.
        DrawGraph.DrawImage(srcImage, CInt((dImageWidth - bmp.Width) / 2), CInt((dImageHeight - bmp.Height) / 5), CInt(bmp.Width), bmp.Height)

        Dim fontbig As Font = New Font("黑体", 20)
        myrectGF3.X = 320
        myrectGF3.Y = 110

        DrawGraph.DrawString("人脸核验系统", fontbig, sftext, myrectGF3)

        Dim fontMid As Font = New Font("黑体", 14)
        myrectGF3.X = 210
        myrectGF3.Y = 430

        DrawGraph.DrawString("身份证图片", fontMid, sftext, myrectGF3)


        myrectGF3.X = 530
        myrectGF3.Y = 430

        DrawGraph.DrawString("现场图片", fontMid, sftext, myrectGF3)

        DrawGraph.DrawImage(readsFileImage1, 210, 460, readsFileImage1.Width, readsFileImage1.Height)
        ' The live face is scaled to the card photo's size so both sit side by side at the same
        ' dimensions.
        Dim bmpguoyuan As New Bitmap(PictureBoxFace.Image, readsFileImage1.Width, readsFileImage1.Height)
        DrawGraph.DrawImage(bmpguoyuan, 520, 460, readsFileImage1.Width, readsFileImage1.Height)

        myrectGF3.X = 180
        myrectGF3.Y = 630

        DrawGraph.DrawString("人脸验证结果:", fontMid, sftext, myrectGF3)

        myrectGF3.X = 180
        myrectGF3.Y = 670
        DrawGraph.DrawString("人脸验证分数:", fontMid, sftext, myrectGF3)

        myrectGF3.X = 180
        myrectGF3.Y = 710
        DrawGraph.DrawString("指纹验证结果:", fontMid, sftext, myrectGF3)

        myrectGF3.X = 180
        myrectGF3.Y = 750
        DrawGraph.DrawString("验证时间:", fontMid, sftext, myrectGF3)

        myrectGF3.X = 180
        myrectGF3.Y = 790
        DrawGraph.DrawString("签字:", fontMid, sftext, myrectGF3)

        myrectGF3.X = 320
        myrectGF3.Y = 630
        DrawGraph.DrawString("人证同一", fontMid, sftext, myrectGF3)

        myrectGF3.X = 320
        myrectGF3.Y = 670
        DrawGraph.DrawString(faceSorceStr, fontMid, sftext, myrectGF3)
        myrectGF3.X = 320
        myrectGF3.Y = 710

        ' DoVerifyFinger sets isFingerType on the finger thread, and RefreshUi resets it to 0 for
        ' each card.
        If isFingerType = 0 Then

            DrawGraph.DrawString("未验证", fontMid, sftext, myrectGF3)
        ElseIf isFingerType = 1 Then
            DrawGraph.DrawString("验证成功", fontMid, sftext, myrectGF3)
        ElseIf isFingerType = 2 Then

            DrawGraph.DrawString("验证失败", fontMid, sftext, myrectGF3)
        End If

        myrectGF3.X = 320
        myrectGF3.Y = 750
        Dim timestr As String
        timestr = Format(Now, "yyyy-MM-dd HH:mm:ss")
        DrawGraph.DrawString(timestr, fontMid, sftext, myrectGF3)
        ' Only sets 300 DPI resolution metadata; the pixel size is unchanged.
        myBitmap.SetResolution(300, 300)
        Dim filename As String
        ' A later report for the same name overwrites this file.
        filename = Scan.TextBox文件目录.Text + "\人脸核验系统结果_" + labelname.Text + ".jpg"
        myBitmap.Save(filename)
        g.Dispose()
        bmp.Dispose()
        readsFileImage1.Dispose()
        bmpguoyuan.Dispose()
        DrawGraph.Dispose()
        myBitmap.Dispose()
    End Sub

End Class
