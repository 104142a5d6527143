' Detects the cameras exposed by the CAMAPI functions, fills the main-camera list, picks a main
' camera, and chooses an image format from its support bitmask. It then builds the main resolution
' list, restores the saved resolution and opens the device. The selection handlers below respond
' to list changes but ignore them while the flags isComboboxchange1 and iscomboboxchang2 are
' False, so code can set SelectedIndex without switching cameras. The main and secondary lists are
' kept from naming the same index by restoring the previous choice. The close helpers release
' devices A and B.
Option Strict Off
Option Explicit On
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Security.Cryptography
Imports Microsoft.Win32
Imports NPOI.HSSF.UserModel
Imports NPOI.DDF
Imports NPOI.HSSF.Util
Imports NPOI.HSSF.Extractor
Imports NPOI.SS.UserModel
Imports Spire.Pdf

Imports System.IO.Ports

Partial Public Class Scan
    Inherits System.Windows.Forms.Form

    '检查PIX摄像头
    Public Sub CheckPix_OpenMainCam()
        Dim nCount As Integer  '检测到的PIX摄像头数量

        ' The count is queried once; when it is zero, nothing below runs and both camera lists
        ' keep their previous contents.
        nCount = CAMAPI_CameraCount()  '检测到的PIX摄像头数量
        If nCount > 0 Then  '检测到PIX摄像头数量大于0
            ' Both camera lists are emptied, but only the main list is refilled here.
            ComboBox主摄像头.Items.Clear()
            ComboBox副摄像头.Items.Clear()

            Dim i As Integer
            Dim id As Integer
            Dim camname As String

            Dim nWidthCount As Integer  '支持分辨率个数

            Dim RRqueRying As Boolean
            Dim TPid2 As Integer
            Dim ncx As Integer
            Dim StdName(7) As Byte
            Dim Qneme(2048) As Byte
            For i = 0 To nCount - 1  '检测PIX 摄像头。
                ' The buffer is cleared on each pass so a shorter name does not keep the tail of a
                ' longer previous name; TrimEnd then removes the NUL padding after GB2312
                ' decoding.
                Array.Clear(Qneme, 0, Qneme.Length)
                CAMAPI_CameraName(i, Qneme, 2048)
                camname = ""
                camname = System.Text.Encoding.GetEncoding("gb2312").GetString(Qneme).TrimEnd(ChrW(0))
                ComboBox主摄像头.Items.Add(camname)
            Next
            ' Kept False while this method sets SelectedIndex, so
            ' ComboBox主摄像头_SelectedIndexChanged does not switch cameras during setup; it is set
            ' back to True only after an open attempt further down.
            isComboboxchange1 = False
            ComboBox主摄像头.SelectedIndex = 0
            ' With several cameras, the first index that passes 只判断PID是否通过最初 with argument 1 is
            ' chosen, then with 0; if none pass, index 0 stays. A single camera is taken without
            ' either check.
            If nCount > 1 Then
                Dim RRes As Boolean = False
                For i = 0 To nCount - 1
                    RRes = 只判断PID是否通过最初(i, 1)
                    If RRes = True Then
                        ComboBox主摄像头.SelectedIndex = i
                        Exit For
                    End If
                Next
                If RRes = False Then
                    For i = 0 To nCount - 1
                        RRes = 只判断PID是否通过最初(i, 0)
                        If RRes = True Then
                            ComboBox主摄像头.SelectedIndex = i
                            Exit For
                        End If
                    Next
                End If
            End If

            ' The camera id is simply its position in the list.
            myMainCam.id = ComboBox主摄像头.SelectedIndex()
            myMainCam.supportMode = GetCamFormat(myMainCam.id)

            Dim ImgFormat As Integer

            ImgFormat = 1
            ' Any mask with bit 1 set gives format 1, otherwise bit 2 gives 2, and a mask of only
            ' 4 gives 4; for example &H6 gives 2. A mask of 0 or above 7 leaves without opening
            ' anything.
            Select Case (myMainCam.supportMode)
                Case &H1 '只支持YUV
                    ImgFormat = 1
                Case &H2 '只支持NV12
                    ImgFormat = 2
                Case &H3 '支持YUV+NV12
                    ImgFormat = 1
                Case &H4 '支持RAW8
                    ImgFormat = 4
                Case &H5 '支持YUV+RAW8
                    ImgFormat = 1
                Case &H6 '支持RAW8+NV12
                    ImgFormat = 2
                Case &H7 '支持YUV+NV12+RAW8
                    ImgFormat = 1
                Case Else
                    Exit Sub
            End Select

            ' Widths and heights are parallel arrays read at the same index; a Nothing width array
            ' ends the method without opening the camera.
            mImgWidth = GetCamPixWidths(myMainCam.id, ImgFormat)
            mImgHeight = GetCamPixHeights(myMainCam.id, ImgFormat)
            If mImgWidth Is Nothing Then
                Exit Sub
            End If

            Dim mMaxWidth As Integer
            Dim mMaxIndex As Integer
            Dim j As Integer

            ' Because the comparison is a strict "<", ties keep the earliest index. For example,
            ' widths {640, 3264, 1920} give index 1. The height comes from that same index, not
            ' from a separate maximum.
            mMaxWidth = mImgWidth(0)
            mMaxIndex = 0
            For j = 0 To mImgWidth.Length - 1
                If mMaxWidth < mImgWidth(j) Then
                    mMaxWidth = mImgWidth(j)
                    mMaxIndex = j
                End If
            Next
            myMainCam.maxWidth = mImgWidth(mMaxIndex)
            myMainCam.maxHeight = mImgHeight(mMaxIndex)

            ' The working size starts at the largest native size.
            myMainCam.width = myMainCam.maxWidth
            myMainCam.height = myMainCam.maxHeight

            ' Each flag comes from 只判PID功能 with its own numeric code. Set1200or1300 runs after
            ' is1200, is1300 and is2400 are set and before the list below reads width12or13 and
            ' heigh12or13.
            ComboBox主头分辨率.Items.Clear()
            is1200 = 只判PID功能(myMainCam.id, 1)
            is1300 = 只判PID功能(myMainCam.id, 3)
            is2400 = 只判PID功能(myMainCam.id, 6)
            Set1200or1300()
            is500to800 = 只判PID功能(myMainCam.id, 2)
            is500to1000 = 只判PID功能(myMainCam.id, 5)
            isCatchImg = 只判PID功能(myMainCam.id, 4)
            is1300to2000 = 只判PID功能(myMainCam.id, 7)
            is1300to2200 = 只判PID功能(myMainCam.id, 9)
            is800to1800 = 只判PID功能(myMainCam.id, 8)
            is800to2000 = 只判PID功能(myMainCam.id, 18)
            is800to2500 = 只判PID功能(myMainCam.id, 10)
            is800to2600 = 只判PID功能(myMainCam.id, 19)
            is800to2200 = 只判PID功能(myMainCam.id, 21)
            is800to3000 = 只判PID功能(myMainCam.id, 23)
            is500to1200 = 只判PID功能(myMainCam.id, 11)
            is500to1300 = 只判PID功能(myMainCam.id, 12)
            is500to1400 = 只判PID功能(myMainCam.id, 20)
            is500to1600 = 只判PID功能(myMainCam.id, 17)
            is500to2000 = 只判PID功能(myMainCam.id, 22)
            is800to1500 = 只判PID功能(myMainCam.id, 13)
            is800to1700 = 只判PID功能(myMainCam.id, 14)

            is200to500 = 只判PID功能(mySecCam.id, 16)
            ' The list is built by branching on the largest native width. Extra sizes are listed
            ' first, largest first, and then all native sizes follow in driver order, so index 0,
            ' the fallback used later, is the largest extra entry whenever one exists.
            If myMainCam.maxWidth = 3264 Then
                ' Only the first true flag in the ElseIf chain adds entries, in this order: 3000,
                ' 2600, 2500, 2400, 2200, 2000, 1800, 1700, 1500. A camera with only is1200 or
                ' is1300 gets no chain entries but still gets the width12or13 entry and 3672*2856.
                If is1200 = True Or is1300 = True Or is2400 = True Or is800to1800 = True Or is800to2000 = True Or is800to2500 = True _
                        Or is800to2600 = True Or is800to1500 = True Or is800to1700 = True Or is800to2200 = True Or is800to3000 = True Then
                    If is800to3000 = True Then
                        ComboBox主头分辨率.Items.Add(6328 & "*" & 4748)
                        ComboBox主头分辨率.Items.Add(5800 & "*" & 4320)
                        ComboBox主头分辨率.Items.Add(res1800W & "*" & res1800H)
                        ComboBox主头分辨率.Items.Add(4640 & "*" & 3452)
                        ComboBox主头分辨率.Items.Add(4480 & "*" & 3360)
                    ElseIf is800to2600 = True Then
                        ComboBox主头分辨率.Items.Add(5888 & "*" & 4416)
                        ComboBox主头分辨率.Items.Add(res1800W & "*" & res1800H)
                        ComboBox主头分辨率.Items.Add(4640 & "*" & 3452)
                        ComboBox主头分辨率.Items.Add(4480 & "*" & 3360)
                    ElseIf is800to2500 = True Then
                        ComboBox主头分辨率.Items.Add(5800 & "*" & 4320)
                        ComboBox主头分辨率.Items.Add(res1800W & "*" & res1800H)
                        ComboBox主头分辨率.Items.Add(4640 & "*" & 3452)
                        ComboBox主头分辨率.Items.Add(4480 & "*" & 3360)
                    ElseIf is2400 = True Then
                        ComboBox主头分辨率.Items.Add(res2400W & "*" & res2400H)
                        ComboBox主头分辨率.Items.Add(res1800W & "*" & res1800H)
                    ElseIf is800to2200 = True Then
                        ComboBox主头分辨率.Items.Add(5348 & "*" & 4120)
                        ComboBox主头分辨率.Items.Add(5152 & "*" & 3888)
                        ComboBox主头分辨率.Items.Add(res1800W & "*" & res1800H)
                        ComboBox主头分辨率.Items.Add(4760 & "*" & 3580)
                        ComboBox主头分辨率.Items.Add(4640 & "*" & 3452)
                        ComboBox主头分辨率.Items.Add(4480 & "*" & 3360)
                    ElseIf is800to2000 = True Then
                        ComboBox主头分辨率.Items.Add(5248 & "*" & 3936)
                        ComboBox主头分辨率.Items.Add(res1800W & "*" & res1800H)
                        ComboBox主头分辨率.Items.Add(4760 & "*" & 3580)
                        ComboBox主头分辨率.Items.Add(4640 & "*" & 3452)
                        ComboBox主头分辨率.Items.Add(4480 & "*" & 3360)
                    ElseIf is800to1800 = True Then
                        ComboBox主头分辨率.Items.Add(res1800W & "*" & res1800H)
                        ComboBox主头分辨率.Items.Add(4760 & "*" & 3580)
                        ComboBox主头分辨率.Items.Add(4640 & "*" & 3452)
                        ComboBox主头分辨率.Items.Add(4480 & "*" & 3360)
                    ElseIf is800to1700 = True Then
                        ComboBox主头分辨率.Items.Add(4760 & "*" & 3580)
                        ComboBox主头分辨率.Items.Add(4640 & "*" & 3452)
                        ComboBox主头分辨率.Items.Add(4480 & "*" & 3360)
                    ElseIf is800to1500 = True Then
                        ComboBox主头分辨率.Items.Add(4480 & "*" & 3360)
                    End If
                    ComboBox主头分辨率.Items.Add(width12or13 & "*" & heigh12or13)
                    ComboBox主头分辨率.Items.Add(3672 & "*" & 2856)
                    For i = 0 To mImgWidth.Length - 1
                        ComboBox主头分辨率.Items.Add(mImgWidth(i) & "*" & mImgHeight(i))
                    Next
                Else
                    ComboBox主头分辨率.Items.Add(3672 & "*" & 2856)
                    For i = 0 To mImgWidth.Length - 1
                        ComboBox主头分辨率.Items.Add(mImgWidth(i) & "*" & mImgHeight(i))
                    Next
                End If
            ElseIf (myMainCam.maxWidth = 4208 Or myMainCam.maxWidth = 4160) Then
                If is1300to2200 = True Then
                    ComboBox主头分辨率.Items.Add(5348 & "*" & 4120)
                    ComboBox主头分辨率.Items.Add(5152 & "*" & 3888)
                ElseIf is1300to2000 = True Then
                    ComboBox主头分辨率.Items.Add(5152 & "*" & 3888)
                End If
                ComboBox主头分辨率.Items.Add(4896 & "*" & 3672)
                ComboBox主头分辨率.Items.Add(4640 & "*" & 3452)
                For i = 0 To mImgWidth.Length - 1
                    ComboBox主头分辨率.Items.Add(mImgWidth(i) & "*" & mImgHeight(i))
                Next
            ElseIf (myMainCam.maxWidth = 4608 Or myMainCam.maxWidth = 4656) Then
                ComboBox主头分辨率.Items.Add(5280 & "*" & 3988)
                ComboBox主头分辨率.Items.Add(5152 & "*" & 3888)
                For i = 0 To mImgWidth.Length - 1
                    ComboBox主头分辨率.Items.Add(mImgWidth(i) & "*" & mImgHeight(i))
                Next
            ElseIf myMainCam.maxWidth = 3840 Then
                ComboBox主头分辨率.Items.Add(4896 & "*" & 3672)
                ComboBox主头分辨率.Items.Add(4608 & "*" & 3456)
                ComboBox主头分辨率.Items.Add(4480 & "*" & 3360)
                ComboBox主头分辨率.Items.Add(4000 & "*" & 3000)
                For i = 0 To mImgWidth.Length - 1
                    ComboBox主头分辨率.Items.Add(mImgWidth(i) & "*" & mImgHeight(i))
                Next
            ElseIf myMainCam.maxWidth = 1600 Then
                ' 2592*1944 is added only when is200to500 is True; 2000*1600 is always added for
                ' this width.
                If is200to500 = True Then
                    ComboBox主头分辨率.Items.Add(2592 & "*" & 1944)
                End If
                ComboBox主头分辨率.Items.Add(2000 & "*" & 1600)
                For i = 0 To mImgWidth.Length - 1
                    ComboBox主头分辨率.Items.Add(mImgWidth(i) & "*" & mImgHeight(i))
                Next
            Else
                ' Every clause also requires the width 2592, so this means a 2592-wide camera with
                ' any of the seven flags. Precedence runs 2000, 1600, 1400, 1300, 1200, 1000.
                ' is500to800 alone adds only 3264*2448.
                If (is500to800 = True And myMainCam.maxWidth = 2592) Or (is500to1000 = True And myMainCam.maxWidth = 2592) _
                    Or (is500to1200 = True And myMainCam.maxWidth = 2592) Or (is500to1300 = True And myMainCam.maxWidth = 2592) _
                    Or (is500to1400 = True And myMainCam.maxWidth = 2592) Or (is500to1600 = True And myMainCam.maxWidth = 2592) _
                    Or (is500to2000 = True And myMainCam.maxWidth = 2592) Then
                    If is500to2000 = True Then
                        ComboBox主头分辨率.Items.Add(5248 & "*" & 3936)
                        ComboBox主头分辨率.Items.Add(4608 & "*" & 3456)
                        ComboBox主头分辨率.Items.Add(4208 & "*" & 3156)
                        ComboBox主头分辨率.Items.Add(4000 & "*" & 3000)
                        ComboBox主头分辨率.Items.Add(3672 & "*" & 2856)
                    ElseIf is500to1600 = True Then
                        ComboBox主头分辨率.Items.Add(4608 & "*" & 3456)
                        ComboBox主头分辨率.Items.Add(4208 & "*" & 3156)
                        ComboBox主头分辨率.Items.Add(4000 & "*" & 3000)
                        ComboBox主头分辨率.Items.Add(3672 & "*" & 2856)
                    ElseIf is500to1400 = True Then
                        ComboBox主头分辨率.Items.Add(4320 & "*" & 3240)
                        ComboBox主头分辨率.Items.Add(4208 & "*" & 3156)
                        ComboBox主头分辨率.Items.Add(4000 & "*" & 3000)
                        ComboBox主头分辨率.Items.Add(3672 & "*" & 2856)
                    ElseIf is500to1300 = True Then
                        ComboBox主头分辨率.Items.Add(4208 & "*" & 3156)
                        ComboBox主头分辨率.Items.Add(4000 & "*" & 3000)
                        ComboBox主头分辨率.Items.Add(3672 & "*" & 2856)
                    ElseIf is500to1200 = True Then
                        ComboBox主头分辨率.Items.Add(4000 & "*" & 3000)
                        ComboBox主头分辨率.Items.Add(3672 & "*" & 2856)
                    ElseIf is500to1000 = True Then
                        ComboBox主头分辨率.Items.Add(3672 & "*" & 2856)
                    End If
                    ComboBox主头分辨率.Items.Add(3264 & "*" & 2448)
                    For i = 0 To mImgWidth.Length - 1
                        ComboBox主头分辨率.Items.Add(mImgWidth(i) & "*" & mImgHeight(i))
                    Next
                Else
                    For i = 0 To mImgWidth.Length - 1
                        ComboBox主头分辨率.Items.Add(mImgWidth(i) & "*" & mImgHeight(i))
                    Next
                End If
            End If

            id = 0
            Dim tmpvals As Boolean = False
            ' Matches Config.ResolutionStr against each entry by numeric width and height, both
            ' split at the last "*". Val reads the leading digits, so "3264*2448" gives 3264 and
            ' 2448. ResolutionStr must contain "*": LastIndexOf returns -1 otherwise, and
            ' Substring(0, -1) throws ArgumentOutOfRangeException.
            For i = 0 To ComboBox主头分辨率.Items.Count - 1
                Dim tmpMax As String
                Dim tmpCur As String
                Dim nPosi As Integer

                tmpMax = ComboBox主头分辨率.Items.Item(i)
                nPosi = Config.ResolutionStr.LastIndexOf("*")
                tmpCur = Config.ResolutionStr.Substring(0, nPosi)
                Dim tmpQX As String
                tmpQX = Config.ResolutionStr.Substring(nPosi + 1, Config.ResolutionStr.Length - nPosi - 1)
                Dim nPosi2 As Integer
                Dim tmpCX As String
                Dim tmpVX As String
                nPosi2 = tmpMax.LastIndexOf("*")
                tmpCX = tmpMax.Substring(0, nPosi2)
                tmpVX = tmpMax.Substring(nPosi2 + 1, tmpMax.Length - nPosi2 - 1)
                If (Val(tmpCur) = Val(tmpCX)) And (Val(tmpQX) = Val(tmpVX)) Then
                    ComboBox主头分辨率.SelectedIndex = i
                    tmpvals = True
                    Exit For
                End If
            Next
            ' With no saved match, the first entry is selected, which is the largest extra size
            ' when the branch above added any.
            If tmpvals = False Then
                ComboBox主头分辨率.SelectedIndex = 0
            End If
            ' The device is opened only when 判断PID是否通过 passes. myMainCam.videoMode is not set in
            ' this method, so the open uses whatever value it already holds.
            RRqueRying = 判断PID是否通过(myMainCam.id)
            If RRqueRying Then
                '加入Pixcam摄像头
                If OpenCamera(myMainCam.id, myMainCam.videoMode, myMainCam.width, myMainCam.height) <> 0 Then
                    ' A nonzero OpenCamera result counts as failure: isOpenMainCam and
                    ' FilePropertie.isOpen are left unchanged, and neither SuitableSize nor
                    ' Get_Set_Ctr runs.
                    isComboboxchange1 = True
                    Exit Sub
                End If
                isOpenMainCam = True
                FilePropertie.isOpen = True
                '设置摄像头适应图片框
                SuitableSize()
                Get_Set_Ctr()
                isComboboxchange1 = True
            End If
        End If
    End Sub

    '关闭摄像头
    Private Sub CloseCamera()
        ' The key callback is released before device A is closed.
        keycallbak = Nothing
        CloseDeviceA()
    End Sub

    ''' <summary>
    ''' Closes device B only; unlike CloseCamera, it leaves keycallbak alone.
    ''' </summary>
    Private Sub CloseCamera2()
        CloseDeviceB()
    End Sub

    ''' <summary>
    ''' Both checkbox branches do the same thing: a choice equal to the main index is undone by
    ''' restoring mySecCam.id. When that value differs from the current one, restoring it raises
    ''' this handler again while the flag is still True, and the nested call runs changeSecCam for
    ''' the restored index unless it too equals the main index.
    ''' </summary>
    Private Sub ComboBox副摄像头_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox副摄像头.SelectedIndexChanged
        If iscomboboxchang2 = False Then
            Exit Sub
        End If
        If CheckBox打开副摄像头.Checked = False Then
            If ComboBox副摄像头.SelectedIndex = ComboBox主摄像头.SelectedIndex Then
                ComboBox副摄像头.SelectedIndex = mySecCam.id
                Exit Sub
            Else
                mySecCam.id = ComboBox副摄像头.SelectedIndex
                changeSecCam()
            End If
        Else
            If ComboBox副摄像头.SelectedIndex = ComboBox主摄像头.SelectedIndex Then
                ComboBox副摄像头.SelectedIndex = mySecCam.id
                Exit Sub
            Else
                mySecCam.id = ComboBox副摄像头.SelectedIndex
                changeSecCam()
            End If
        End If
        副头尺寸大小初始化()
    End Sub

    ''' <summary>
    ''' Ignored while the flag is False or the secondary camera box is unchecked. The text must
    ''' contain "*" for the Substring calls to succeed.
    ''' </summary>
    Private Sub ComboBox副头分辨率_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox副头分辨率.SelectedIndexChanged
        If iscomboboxchang2 = False Then
            Exit Sub
        End If
        If CheckBox打开副摄像头.Checked = False Then
            Exit Sub
        End If
        Timer3切换.Enabled = True
        Dim nPosi As Integer
        Dim nx2 As String
        Dim vx2 As String
        Dim nxx As Integer
        Dim vxx As Integer

        nPosi = ComboBox副头分辨率.Text.LastIndexOf("*")
        nx2 = ComboBox副头分辨率.Text.Substring(0, nPosi)
        vx2 = ComboBox副头分辨率.Text.Substring(nPosi + 1, ComboBox副头分辨率.Text.Length - nPosi - 1)

        nxx = CInt(Val(nx2))
        vxx = CInt(Val(vx2))
        ' The clamp compares pixel areas, not each side. With a 1920*1080 maximum (2,073,600
        ' pixels), 2592*1944 (5,038,848) falls back to 1920*1080, while 2560*720 (1,843,200)
        ' passes through even though its width exceeds 1920.
        If nxx * vxx > maxWidth_sub * maxHeight_sub Then
            mySecCam.width = maxWidth_sub
            mySecCam.height = maxHeight_sub
        Else
            mySecCam.width = nxx
            mySecCam.height = vxx
        End If
        副头尺寸大小初始化()
    End Sub

    Private Sub ComboBox文件类型_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox文件类型.SelectedIndexChanged
        ' The selection is written to Config immediately, and focus is returned to Panel2.
        Config.文件格式Index = ComboBox文件类型.SelectedIndex
        Panel2.Focus()

    End Sub


    Private Sub ComboBox主摄像头_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox主摄像头.SelectedIndexChanged

        ' Acts only while isComboboxchange1 is True, which excludes the setup inside
        ' CheckPix_OpenMainCam.
        If isComboboxchange1 = True Then
            RefrehIsCanVideoThread()
            ' Without an open secondary camera, every change switches the main camera.
            If (isOpenSecCam = False) Then
                CheckPix_ChangeMainCam()
            Else
                ' With the secondary camera open, a choice equal to the secondary index is undone
                ' by restoring myMainCam.id. That assignment re-raises this handler, which then
                ' leaves at the "same as current" check. Both early exits skip the Panel2 focus
                ' and the 显示自动对焦按键 call below.
                If (ComboBox主摄像头.SelectedIndex = ComboBox副摄像头.SelectedIndex) Then
                    ComboBox主摄像头.SelectedIndex = myMainCam.id
                    Exit Sub
                ElseIf ComboBox主摄像头.SelectedIndex = myMainCam.id Then
                    Exit Sub
                Else
                    CheckPix_ChangeMainCam()
                End If
            End If
        End If

        Panel2.Focus()
        显示自动对焦按键()
    End Sub


End Class
