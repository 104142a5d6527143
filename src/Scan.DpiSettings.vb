' Handles several controls on the scanning form. It places the FaceCheck window beside this form
' and registers a HID keyboard callback. It maps three color checkboxes to a color format index
' and reads a bank card number through native calls. It also chooses the main camera's DPI.
' ChangeDPI first picks a DPI from the current image's pixel count, then overrides it from the
' camera's maximum width and the selected resolution index, and stores the result in Config and
' the two DPI text boxes. The 1:1 B radio button sets print type 3 and calls ChangeDPI(True), so
' Config.isE1000 becomes 1 before the lookup.
Partial Public Class Scan
    Inherits System.Windows.Forms.Form

#Region "变量和结构"


#End Region


    Private Sub ToolStripButton人证_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton人证.Click
        Dim scrnResolution As Rectangle

        CheckPix_ChangeFaceMainCam()
        RoatNormal()
        FaceCheck.Show()
        ' The form is recentered only if it fits beside ShenFenZheng.Width. For example, with a
        ' 1920 working area, ShenFenZheng at 400 and the form at 1200: 1200 <= 1520, so Left =
        ' round((1920-400-1200)/2) = 160, and FaceCheck sits at 160+1200+1 = 1361, just right of
        ' the form.
        If Me.Width <= Screen.PrimaryScreen.WorkingArea.Width - ShenFenZheng.Width Then
            scrnResolution = Screen.PrimaryScreen.WorkingArea
            Left = Math.Round(((scrnResolution.Width - ShenFenZheng.Width - Me.Width) / 2))

            scrnResolution = Screen.PrimaryScreen.WorkingArea
            Top = Math.Round(((scrnResolution.Height - Me.Height) / 2))

            FaceCheck.Top = Me.Top + 25
            FaceCheck.Left = Me.Left + Me.Width + 1
            FaceCheck.TopMost = True
        Else

            ' When the form is too wide it is not moved, and FaceCheck is placed inside the form's
            ' right edge, ShenFenZheng.Width+25 pixels in from it.
            FaceCheck.Top = Me.Top + 50
            FaceCheck.Left = Me.Left + Me.Width - ShenFenZheng.Width - 25
            FaceCheck.TopMost = True
        End If

    End Sub


    Sub InitKeyBoard()
        ' The delegate is kept in a field rather than a local so it stays reachable while native
        ' HID code may call it; a collected delegate would fail when invoked.
        keycallbak = New KeyCallFunc(AddressOf keyboardback_do)
        Dim ret As Integer = StartHidFunc(keycallbak)
    End Sub

#Region "颜色checkbox"
    Private Sub ColorCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ColorCheckBox.CheckedChanged

        ' The three boxes rank Color (0) above Gray (1) above Black (2). If none is checked, the
        ' index keeps its previous value.
        If ColorCheckBox.Checked = True Then
            Config.颜色格式Index = 0

        Else
            If GrayCheckBox.Checked = True Then
                Config.颜色格式Index = 1
            Else
                If BlackCheckBox.Checked = True Then
                    Config.颜色格式Index = 2
                End If
            End If

        End If
    End Sub

    Private Sub GrayCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles GrayCheckBox.CheckedChanged
        ' Gray acts only while Color is unchecked, so Color keeps priority. Unchecking Gray falls
        ' back to 2 if Black is checked.
        If ColorCheckBox.Checked = False Then
            If GrayCheckBox.Checked Then
                Config.颜色格式Index = 1
            Else
                If BlackCheckBox.Checked Then
                    Config.颜色格式Index = 2
                End If
            End If

        End If

    End Sub

    Private Sub BlackCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles BlackCheckBox.CheckedChanged
        ' Black sets 2 only when both higher-ranked boxes are unchecked. Unchecking Black never
        ' changes the index.
        If ColorCheckBox.Checked = False And GrayCheckBox.Checked = False Then
            If BlackCheckBox.Checked Then
                Config.颜色格式Index = 2
            End If
        End If
    End Sub
#End Region

    Private Sub 银行卡读取_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 银行卡读取.Click
        Dim page As Integer
        Dim ret As Integer = -1
        ret = InitBankCard()

        If ret = 1 Then
            ' A VB array bound of 128 allocates 129 bytes.
            Dim buffer(128) As Byte
            ret = GetBankCardNo(buffer)
            If ret = 1 Then


                ' Decoding uses the system default code page. Any unused zero bytes stay in the
                ' string and end up after the last field.
                Dim info As String = System.Text.Encoding.Default.GetString(buffer)
                ' The text before the first "D" is shown as the card number, and the text after it
                ' as the year-month of validity.
                Dim strtemp() As String = Split(info, "D")
                MsgBox("银行卡号: " + strtemp(0) + "   有效日期(年月): " + strtemp(1))

            ElseIf ret = -1 Then
                MsgBox("先初始化!")
            ElseIf ret = -2 Then
                MsgBox("没有发现模块!")
            ElseIf ret = -3 Then
                MsgBox("没有检测到银行卡!")
            ElseIf ret = -5 Then
                MsgBox("请检查卡插入是否正确!")
            Else
                MsgBox("请联系开发人员!")
            End If
        Else
            MsgBox("没有发现银行卡模块")
        End If

        page = 2
    End Sub

    Public Function GetIsFingerModel() As Boolean
        Return isFingerModel
    End Function

    Function CheckFileExists(ByVal str As String) As Boolean
        ' Dir returns an empty string when nothing matches. Because Dir accepts wildcards, a
        ' pattern matching any file also returns True.
        If Dir(str) = "" Then
            Return False
        End If
        Return True
    End Function


    Private Sub ChangeDPI(ByVal type As Boolean)

        If type = False Then
            Config.isE1000 = 0
        Else
            Config.isE1000 = 1
        End If

        ' Cases compare pixel areas, not width and height, so a swapped 2448*3264 image matches
        ' the same case.
        If ImgWidth * ImgHeight = 3264 * 2448 Then
            If Config.isE1000 = 1 Then
                h_dpi = 254
                v_dpi = 254
            Else
                h_dpi = 270
                v_dpi = 270
            End If

            ' The ElseIf chain tests only the first of these strings present in the list. If it is
            ' selected, 270 applies whatever isE1000 is.
            If ComboBox主头分辨率.Items.Contains("3672*2856") Then
                If ComboBox主头分辨率.SelectedItem.ToString = "3672*2856" Then
                    h_dpi = 270
                    v_dpi = 270
                End If
            ElseIf ComboBox主头分辨率.Items.Contains("4000*3000") Then
                If ComboBox主头分辨率.SelectedItem.ToString = "4000*3000" Then
                    h_dpi = 270
                    v_dpi = 270
                End If
            ElseIf ComboBox主头分辨率.Items.Contains("4208*3120") Then
                If ComboBox主头分辨率.SelectedItem.ToString = "4208*3120" Then
                    h_dpi = 270
                    v_dpi = 270
                End If
            End If
        ElseIf ImgWidth * ImgHeight = 2592 * 1944 Then
            If Config.isE1000 = 1 Then
                h_dpi = 206
                v_dpi = 206
            Else
                h_dpi = 215
                v_dpi = 215
            End If

        ElseIf ImgWidth * ImgHeight = 2048 * 1536 Then
            If Config.isE1000 = 1 Then
                h_dpi = 161
                v_dpi = 161
            Else
                h_dpi = 170
                v_dpi = 170
            End If

        ElseIf ImgWidth * ImgHeight = 1920 * 1080 Then
            ' The 1920*1080, 1280*720, 800*600, 640*480, 4208*3120 and 4608*3456 cases ignore
            ' isE1000.
            h_dpi = 159
            v_dpi = 159

        ElseIf ImgWidth * ImgHeight = 1600 * 1200 Then
            If Config.isE1000 = 1 Then
                h_dpi = 128
                v_dpi = 128
            Else
                h_dpi = 133
                v_dpi = 133
            End If

        ElseIf ImgWidth * ImgHeight = 1280 * 960 Then
            If Config.isE1000 = 1 Then
                h_dpi = 102
                v_dpi = 102
            Else
                h_dpi = 106
                v_dpi = 106
            End If

        ElseIf ImgWidth * ImgHeight = 1280 * 720 Then
            h_dpi = 106
            v_dpi = 106
        ElseIf ImgWidth * ImgHeight = 1024 * 768 Then
            If Config.isE1000 = 1 Then
                h_dpi = 82
                v_dpi = 82
            Else
                h_dpi = 85
                v_dpi = 85
            End If

        ElseIf ImgWidth * ImgHeight = 800 * 600 Then
            h_dpi = 67
            v_dpi = 67

        ElseIf ImgWidth * ImgHeight = 640 * 480 Then
            h_dpi = 53
            v_dpi = 53
        ElseIf ImgWidth * ImgHeight = 4208 * 3120 Then
            h_dpi = 346
            v_dpi = 346
        ElseIf ImgWidth * ImgHeight = 4608 * 3456 Then
            h_dpi = 350
            v_dpi = 350
        Else
            ' Any pixel area not listed falls back to 215.
            h_dpi = 215
            v_dpi = 215
        End If


        ' This second stage overrides the area-based value. For example, a 3264-wide camera at
        ' index 0 with isE1000 = 0, is1200 False and is1300 True gets 325, whatever the first
        ' stage chose.
        If (myMainCam.maxWidth = 3264) AndAlso (ComboBox主头分辨率.SelectedIndex = 0) Then
            If Config.isE1000 = 1 Then
                h_dpi = 295
                v_dpi = 295
            ElseIf is1200 = True Then
                h_dpi = 315
                v_dpi = 315
            ElseIf is1300 = True Then
                h_dpi = 325
                v_dpi = 325
            Else
                h_dpi = 305
                v_dpi = 305
            End If
        End If

        If (myMainCam.maxWidth = 4208) AndAlso (ComboBox主头分辨率.SelectedIndex = 0) Then
            h_dpi = 350
            v_dpi = 350
        End If
        ' For a 2592-wide camera, index 0 with is500to800 and index 0 or 1 with is500to1000 both
        ' give 305. Other cases keep the first-stage value.
        If (myMainCam.maxWidth = 2592) Then
            If (ComboBox主头分辨率.SelectedIndex = 0) And (is500to800 = True) Then
                h_dpi = 305
                v_dpi = 305
            End If
            If (ComboBox主头分辨率.SelectedIndex < 2) And (is500to1000 = True) Then
                h_dpi = 305
                v_dpi = 305
            End If
        End If


        If (myMainCam.maxWidth = 4608) AndAlso (ComboBox主头分辨率.SelectedIndex = 0) Then
            h_dpi = 360
            v_dpi = 360
        End If
        ' For a 3840-wide camera, indexes 0, 1 and 2 give 350, 330 and 320; any higher index keeps
        ' the first-stage value.
        If myMainCam.maxWidth = 3840 Then
            If ComboBox主头分辨率.SelectedIndex = 0 Then
                h_dpi = 350
                v_dpi = 350
            ElseIf ComboBox主头分辨率.SelectedIndex = 1 Then
                h_dpi = 330
                v_dpi = 330
            ElseIf ComboBox主头分辨率.SelectedIndex = 2 Then
                h_dpi = 320
                v_dpi = 320
            End If

        End If


        ' Every branch sets equal horizontal and vertical values. The text boxes receive them
        ' through implicit conversion to string.
        Config.XDPI = h_dpi
        Config.YDPI = v_dpi

        TextBoxXDPI.Text = h_dpi
        TextBoxYDPI.Text = v_dpi

    End Sub

    Private Sub RadioButton1比1B_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButton1比1B.CheckedChanged
        ' Only checking the button triggers the change; unchecking it leaves print_type and the
        ' DPI as they were.
        If RadioButton1比1B.Checked Then
            print_type = 3
            ChangeDPI(True)
        End If

    End Sub

End Class
