' Runs optical character recognition on scanned images through the native functions initOcr and
' getOccrData, writing the recognised text to a .doc or .txt file next to the source image, and
' handles the button that arms a camera capture for OCR. initOcr is given the program folder once
' per process, guarded by isInitOcr, and must run before any getOccrData call. isOCRworking is a
' shared busy flag that stops recognition runs from overlapping. Each path is encoded with
' Encoding.Default, and the resulting byte array is passed through getptr to get the IntPtr the
' native call takes. Every user message is picked by the ComboBox语言 index 0 to 7; any other index
' shows nothing.
Imports System.IO
Imports System.IO.Ports
Imports System.Net.Sockets
Imports System.Text
Imports NPOI
Imports System.Runtime.InteropServices
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Threading.Thread
Imports System.Math


Partial Public Class Scan
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Recognises the one selected list entry into a .doc whose name is the entry name with its
    ''' last extension replaced. Example: "scan.01.jpg" splits into {"scan","01","jpg"}, the loop
    ''' keeps every part but the last to give "scan.01.", and "doc" makes "scan.01.doc"; a name with
    ''' no dot gives just "doc".
    ''' </summary>
    Private Sub DocToolStripMenuItem_Click(sender As Object, e As EventArgs)
        Dim a As Int32
        Dim strPath As String
        Dim ch() As Byte
        Dim target() As Byte
        Dim ptr3 As IntPtr
        Dim ptr2 As IntPtr


        ' The startup folder is sent as Default-encoded bytes, and isInitOcr stays True
        ' afterwards, so later calls here or in OcrYunMai skip initialisation.
        If Not isInitOcr Then
            strPath = Application.StartupPath
            ReDim ch(256)
            ch = System.Text.Encoding.Default.GetBytes(strPath)
            ptr2 = getptr(ch)
            a = initOcr(ptr2)

            isInitOcr = True
        End If
        ' A request made while recognition is already running returns silently. Every exit below
        ' clears the flag again, so it cannot stay set.
        If isOCRworking Then
            Exit Sub
        Else
            isOCRworking = True
        End If

        Dim sleft As String

        Dim change As Integer
        Dim modusname As String
        Dim ename() As String
        Dim Item As ListViewItem = Nothing
        Dim ptruser As IntPtr
        Dim chuser() As Byte
        Dim targetuser() As Byte
        ' Zero or several selected entries abort the run, so the loop below runs for exactly one
        ' item.
        If ListView1.SelectedItems.Count <> 1 Then
            isOCRworking = False
            Exit Sub
        Else
            ' Multi-page PDF mode blocks recognition; the user is told to stop it first, in the
            ' language chosen by the index.
            If CheckBox多页PDF.Checked Then

                If ComboBox语言.SelectedIndex = 0 Then
                    MsgBox("当前为多页PDF状态，如需预览请先停止多页PDF!")
                ElseIf ComboBox语言.SelectedIndex = 1 Then
                    MsgBox("當前為多頁PDF狀態,如需預覽請先停止多頁PDF")
                ElseIf ComboBox语言.SelectedIndex = 2 Then
                    MsgBox("Please stop PDF")
                ElseIf ComboBox语言.SelectedIndex = 3 Then
                    MsgBox("現在は複数のページのPDF状態です。プレビューが必要なら、複数のページのPDFを停止してください!")
                ElseIf ComboBox语言.SelectedIndex = 4 Then
                    MsgBox("Actuellement, il s'agit d'un état PDF Multi - pages. Pour prévisualiser, veuillez d'abord arrêter le PDF Multi - pages")
                ElseIf ComboBox语言.SelectedIndex = 5 Then
                    MsgBox("Der aktuelle Status ist mehrseitiges PDF. Um eine Vorschau zu sehen, bitte mehrere Seiten PDF zuerst stoppen")
                ElseIf ComboBox语言.SelectedIndex = 6 Then
                    MsgBox("Si prega di fermare PDF ")
                ElseIf ComboBox语言.SelectedIndex = 7 Then
                    MsgBox("Por favor, detenga PDF")
                End If
                isOCRworking = False
                Exit Sub
            Else

                modusname = ""

                change = 0
                For Each Item In ListView1.SelectedItems
                    sleft = Item.Name

                    ename = Split(sleft, ".")
                    For icount As Integer = 0 To ename.Length - 2
                        modusname = modusname + ename(icount) + "."
                    Next
                    modusname = modusname + "doc"


                    ReDim chuser(256)
                    chuser = System.Text.Encoding.Default.GetBytes(sleft)
                    ReDim targetuser(256)
                    ' Source and target encodings are the same, so the text stays in the system
                    ' ANSI code page the native side receives.
                    targetuser = System.Text.Encoding.Convert(System.Text.Encoding.Default, System.Text.Encoding.Default, chuser)
                    ptruser = getptr(targetuser)

                    ReDim ch(256)
                    ch = System.Text.Encoding.Default.GetBytes(modusname)
                    ReDim target(256)
                    target = System.Text.Encoding.Convert(System.Text.Encoding.Default, System.Text.Encoding.Default, ch)
                    ptr3 = getptr(target)
                    ' Arguments are the source path, type 1 (the same value OcrYunMai uses for
                    ' .doc output) and the output path. The result is compared with 1 below, and
                    ' any other value counts as failure.
                    change = getOccrData(ptruser, 1, ptr3)

                Next

            End If
        End If
        ' The busy flag is cleared before the modal message box, so OCR is not locked while the
        ' box is open.
        isOCRworking = False
        If change = 1 Then

            If ComboBox语言.SelectedIndex = 0 Then
                MsgBox("OCR识别成功," + modusname)
            ElseIf ComboBox语言.SelectedIndex = 1 Then
                MsgBox("OCR識別成功," + modusname)
            ElseIf ComboBox语言.SelectedIndex = 2 Then
                MsgBox("OCR recognizes successfully," + modusname)
            ElseIf ComboBox语言.SelectedIndex = 3 Then
                MsgBox("OCRの認識に成功しました," + modusname)
            ElseIf ComboBox语言.SelectedIndex = 4 Then
                MsgBox("Reconnaissance OCR réussie," + modusname)
            ElseIf ComboBox语言.SelectedIndex = 5 Then
                MsgBox("OCR-Identifikation erfolgreich," + modusname)
            ElseIf ComboBox语言.SelectedIndex = 6 Then
                MsgBox("OCR riconosce con successo, ")
            ElseIf ComboBox语言.SelectedIndex = 7 Then
                MsgBox("Reconocimiento OCR exitoso,")

            End If
        Else
            If ComboBox语言.SelectedIndex = 0 Then
                MsgBox("OCR识别失败")
            ElseIf ComboBox语言.SelectedIndex = 1 Then
                MsgBox("OCR識別失敗")
            ElseIf ComboBox语言.SelectedIndex = 2 Then
                MsgBox("OCR fails")
            ElseIf ComboBox语言.SelectedIndex = 3 Then
                MsgBox("OCRの識別に失敗しました")
            ElseIf ComboBox语言.SelectedIndex = 4 Then
                MsgBox("Échec de la reconnaissance ocr")
            ElseIf ComboBox语言.SelectedIndex = 5 Then
                MsgBox("OCR-Identifikation fehlgeschlagen")
            ElseIf ComboBox语言.SelectedIndex = 6 Then
                MsgBox("OCR non riuscita ")
            ElseIf ComboBox语言.SelectedIndex = 7 Then
                MsgBox("Fallo OCR")

            End If

        End If

    End Sub

    ''' <summary>
    ''' Recognises the image file name into a sibling file: type 0 gives .txt and any other value
    ''' gives .doc. Example: "C:\my.dir\a.jpg" with type 0 becomes "C:\my.dir\a.txt", because only
    ''' the part after the last dot is dropped. All UI work goes through Me.Invoke.
    ''' </summary>
    Private Sub OcrYunMai(ByVal name As String, ByVal type As Int32)
        Dim a As Int32
        Dim strPath As String
        Dim ch() As Byte
        Dim target() As Byte
        Dim ptr3 As IntPtr
        Dim ptr2 As IntPtr

        Dim change As Integer
        Dim modusname As String
        Dim ename() As String
        Dim ptruser As IntPtr
        Dim chuser() As Byte
        Dim targetuser() As Byte

        If Not isInitOcr Then
            strPath = Application.StartupPath
            ReDim ch(256)
            ch = System.Text.Encoding.Default.GetBytes(strPath)
            ptr2 = getptr(ch)
            a = initOcr(ptr2)

            isInitOcr = True
        End If

        ' When another run is active, this returns before the image is deleted or the UI is
        ' refreshed.
        If isOCRworking Then
            Exit Sub
        Else
            isOCRworking = True
        End If

        modusname = ""

        change = 0

        ename = Split(name, ".")
        For icount As Integer = 0 To ename.Length - 2
            modusname = modusname + ename(icount) + "."
        Next


        If type = 0 Then
            modusname = modusname + "txt"
        Else
            modusname = modusname + "doc"
        End If


        ReDim chuser(256)
        chuser = System.Text.Encoding.Default.GetBytes(name)
        ReDim targetuser(256)
        targetuser = System.Text.Encoding.Convert(System.Text.Encoding.Default, System.Text.Encoding.Default, chuser)
        ptruser = getptr(targetuser)

        ReDim ch(256)
        ch = System.Text.Encoding.Default.GetBytes(modusname)
        ReDim target(256)
        target = System.Text.Encoding.Convert(System.Text.Encoding.Default, System.Text.Encoding.Default, ch)
        ptr3 = getptr(target)
        ' The same type value that picked the extension is passed to the native call.
        change = getOccrData(ptruser, type, ptr3)


        isOCRworking = False
        ' When image saving is off (0, set by CheckBoxOCR保存图片), the source image is deleted after
        ' recognition whether it succeeded or not.
        If Config.OCR是否保存图片 = 0 Then

            File.Delete(name)


        End If
        ' The refresh delegate is called on the UI thread with argument 5.
        Me.Invoke(New ThreadUiRefrehButton录像(AddressOf RefrehButton录像), 5)

        ' Invoke blocks this thread until the lambda finishes, which includes the user closing the
        ' message box. The lambda reads change and modusname from this call.
        Me.Invoke(New MethodInvoker(Sub()
            If change = 1 Then

                If ComboBox语言.SelectedIndex = 0 Then
                    MsgBox("OCR识别成功," + modusname)
                ElseIf ComboBox语言.SelectedIndex = 1 Then
                    MsgBox("OCR識別成功," + modusname)
                ElseIf ComboBox语言.SelectedIndex = 2 Then
                    MsgBox("OCR recognizes successfully," + modusname)
                ElseIf ComboBox语言.SelectedIndex = 3 Then
                    MsgBox("OCRの認識に成功しました," + modusname)
                ElseIf ComboBox语言.SelectedIndex = 4 Then
                    MsgBox("Reconnaissance OCR réussie," + modusname)
                ElseIf ComboBox语言.SelectedIndex = 5 Then
                    MsgBox("OCR-Identifikation erfolgreich," + modusname)
                ElseIf ComboBox语言.SelectedIndex = 6 Then
                    MsgBox("OCR riconosce con successo, ")
                ElseIf ComboBox语言.SelectedIndex = 7 Then
                    MsgBox("Reconocimiento OCR exitoso, ")

                End If
            Else
                If ComboBox语言.SelectedIndex = 0 Then
                    MsgBox("OCR识别失败")
                ElseIf ComboBox语言.SelectedIndex = 1 Then
                    MsgBox("OCR識別失敗")
                ElseIf ComboBox语言.SelectedIndex = 2 Then
                    MsgBox("OCR fails")
                ElseIf ComboBox语言.SelectedIndex = 3 Then
                    MsgBox("OCRの識別に失敗しました")
                ElseIf ComboBox语言.SelectedIndex = 4 Then
                    MsgBox("Échec de la reconnaissance ocr")
                ElseIf ComboBox语言.SelectedIndex = 5 Then
                    MsgBox("OCR-Identifikation fehlgeschlagen")
                ElseIf ComboBox语言.SelectedIndex = 6 Then
                    MsgBox("OCR non riuscita ")
                ElseIf ComboBox语言.SelectedIndex = 7 Then
                    MsgBox("Fallo OCR ")
                End If

            End If
        End Sub))


    End Sub

    ''' <summary>
    ''' Validates the capture settings, then sets flags such as isShotOcr and isGetBmp instead of
    ''' taking the picture itself.
    ''' </summary>
    Private Sub Button1_Click_OCR(sender As Object, e As EventArgs) Handles ButtonOCR.Click

        ' Clicks are ignored while the wait form is showing.
        If WaitForm.Visible = True Then
            Exit Sub
        End If
        ' File-type index 3 is rejected, since the message says a photo cannot be a PDF.
        If ComboBox文件类型.SelectedIndex = 3 Then
            If ComboBox语言.SelectedIndex = 0 Then
                MsgBox("拍照图片不能是PDF")
            ElseIf ComboBox语言.SelectedIndex = 1 Then
                MsgBox("拍照圖片不能是PDF")
            ElseIf ComboBox语言.SelectedIndex = 2 Then
                MsgBox("The photo cannot be pdf")
            ElseIf ComboBox语言.SelectedIndex = 3 Then
                MsgBox("写真を撮るのはPDFではいけません")
            ElseIf ComboBox语言.SelectedIndex = 4 Then
                MsgBox("L'image photographique ne peut pas être PDF")
            ElseIf ComboBox语言.SelectedIndex = 5 Then
                MsgBox("Fotos können nicht PDF sein")
            ElseIf ComboBox语言.SelectedIndex = 6 Then
                MsgBox("La foto non può essere pdf ")
            ElseIf ComboBox语言.SelectedIndex = 7 Then
                MsgBox("Las fotos no pueden estar en formato PDF")
            End If

            Exit Sub
        End If
        isShotOcr = True
        ' Dir with vbDirectory returns an empty string when the folder is missing, and MkDir then
        ' creates it.
        If Dir(TextBox文件目录.Text, vbDirectory) = "" Then
            MkDir(TextBox文件目录.Text)
        End If
        Dim xDPI As Int32

        ' Only two- or three-character entries are considered, and only values from 11 to 800 are
        ' stored. Examples: "300" is saved to Config.XDPI; "10" fails the range check; "1200" is
        ' too long; a non-numeric entry leaves xDPI at 0. In each rejected case the box is reset
        ' to the stored value.
        If (TextBoxXDPI.TextLength = 3 Or TextBoxXDPI.TextLength = 2) Then
            Int32.TryParse(TextBoxXDPI.Text, xDPI)
            If xDPI > 10 And xDPI < 801 Then
                Config.XDPI = xDPI
            Else
                TextBoxXDPI.Text = Config.XDPI
            End If
        Else
            TextBoxXDPI.Text = Config.XDPI
        End If

        Dim yDPI As Int32
        ' Same rules as the X resolution, applied to Config.YDPI.
        If (TextBoxYDPI.TextLength = 3 Or TextBoxYDPI.TextLength = 2) Then
            Int32.TryParse(TextBoxYDPI.Text, yDPI)
            If yDPI > 10 And yDPI < 801 Then
                Config.YDPI = yDPI
            Else
                TextBoxYDPI.Text = Config.YDPI
            End If

        Else
            TextBoxYDPI.Text = Config.YDPI
        End If

        ' The custom naming rule must pass, and the message says a prefix or suffix is empty
        ' otherwise.
        If Not CheckNameRule() Then
            If ComboBox语言.SelectedIndex = 0 Then
                MsgBox("自定义命名时,前缀或者后缀输入不能为空")
            ElseIf ComboBox语言.SelectedIndex = 1 Then
                MsgBox("自定義命名時,前綴或者後綴輸入不能為空")
            ElseIf ComboBox语言.SelectedIndex = 2 Then
                MsgBox("Prefix or suffix input can not be empty")
            ElseIf ComboBox语言.SelectedIndex = 3 Then
                MsgBox("カスタム名前の場合、プレフィックスまたは拡張子入力は空にできません")
            ElseIf ComboBox语言.SelectedIndex = 4 Then
                MsgBox("L'entrée du préfixe ou du suffixe ne peut pas être vide lors de la personnalisation du nom")
            ElseIf ComboBox语言.SelectedIndex = 5 Then
                MsgBox("Die Eingabe von Präfix oder Suffix kann in der benutzerdefinierten Namensgebung nicht leer sein")
            ElseIf ComboBox语言.SelectedIndex = 6 Then
                MsgBox("Prefisso o suffisso non può essere vuoto ")
            ElseIf ComboBox语言.SelectedIndex = 7 Then
                MsgBox("La entrada de prefijo o sufijo no puede estar vacía ")
            End If

            Exit Sub
        End If

        ' SuitableSize runs only when JoinInMainCam is nonzero.
        If JoinInMainCam <> 0 Then
            SuitableSize()
        End If
        ' In SFZ mode, an existing SFZ_out.jpg in the application folder stops the capture.
        ' Otherwise deskewing is forced on in both Config and the checkbox.
        If isSFZshoot Then
            If File.Exists(My.Application.Info.DirectoryPath + "\SFZ_out.jpg") Then
                Exit Sub
            End If

            Config.是否纠偏 = True
            If CheckBox自动纠偏.Checked = False Then
                CheckBox自动纠偏.Checked = True


            End If
        End If
        ' When isWiseShoot is set, none of the flags or colour settings below change, so isGetBmp
        ' is not raised either.
        If Not isWiseShoot Then

            ' isJoinTakePhoto is set only when JoinInMainCam is nonzero and the second camera is
            ' open.
            If JoinInMainCam = 0 Or isOpenSecCam = False Then
            Else
                isJoinTakePhoto = True
            End If

            ' Mapping of the ticked boxes: all three give colorCatch 30, colorModel 4 and format
            ' index 2; colour with gray gives 20/3/index 1; colour with black gives 20/2/index 2;
            ' gray with black gives 20/1/index 2. A single box, or none, sets both fields to 0,
            ' and with none ticked Colour is ticked and used.
            If (ColorCheckBox.Checked = True And GrayCheckBox.Checked = True And BlackCheckBox.Checked = True) Then
                colorCatch = 30
                colorModel = 4
                Config.颜色格式Index = 2
            ElseIf (ColorCheckBox.Checked = True And GrayCheckBox.Checked = True) Then
                colorCatch = 20
                colorModel = 3
                Config.颜色格式Index = 1
            ElseIf (ColorCheckBox.Checked = True And BlackCheckBox.Checked = True) Then
                colorCatch = 20
                colorModel = 2
                Config.颜色格式Index = 2
            ElseIf (GrayCheckBox.Checked = True And BlackCheckBox.Checked = True) Then
                colorCatch = 20
                colorModel = 1
                Config.颜色格式Index = 2
            Else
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
                colorCatch = 0
                colorModel = 0
            End If
            ' isGetBmp is set only after colorCatch, colorModel and the format index have been
            ' assigned.
            isGetBmp = True
        End If

    End Sub


    ''' <summary>
    ''' The OCR output-format choice is stored in Config by its list index.
    ''' </summary>
    Private Sub ComboBoxOCR文件类型_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBoxOCR文件类型.SelectedIndexChanged
        Config.文件格式OCRIndex = ComboBoxOCR文件类型.SelectedIndex
    End Sub

    ''' <summary>
    ''' The checkbox maps to 1 or 0 in Config.OCR是否保存图片, which OcrYunMai checks before deleting the
    ''' source image.
    ''' </summary>
    Private Sub CheckBoxOCR保存图片_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxOCR保存图片.CheckedChanged
        If CheckBoxOCR保存图片.Checked = True Then
            Config.OCR是否保存图片 = 1

        Else
            Config.OCR是否保存图片 = 0

        End If
    End Sub


End Class
