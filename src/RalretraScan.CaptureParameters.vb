' Picks crop offsets and sizes for image capture by matching the main camera's PID string against
' a known list, then cuts a region from the current camera image into a fresh bitmap for
' FaceCheck, and sets a width and height pair from two flags.
Partial Public Class RalretraScan
    Inherits System.Windows.Forms.Form

    '获取Catch类型PID固件的ID的功能
    Private Function 判CatchImgPID功能(ByVal idCheck As Integer) As Integer
        Dim CamPID(100) As Byte
        Dim CamPIDStr As String
        Dim i As Integer '用于计数
        Call CAM_GetDevPID(idCheck, CamPID)
        CamPIDStr = ""
        i = 0
        ' Bytes are read up to the first zero, one character each, so bytes 65,66,0 give "AB".
        While CamPID(i) <> 0
            CamPIDStr = CamPIDStr + Chr(CamPID(i))
            i += 1
        End While
        ' Returns the index of the first entry containing the PID string; no match also yields 0,
        ' like a match on entry 0.
        For i = 0 To CatchImgTypePidNum - 1
            Dim TempCatchPID As String
            TempCatchPID = CatchImgTypePid(i)
            If InStr(TempCatchPID, CamPIDStr) > 0 Then Return i
        Next
        Return 0
    End Function
    '设置图像收集时的值
    Private Sub SetCatchImgParameter()
        Dim TempNum As Integer
        TempNum = 判CatchImgPID功能(myMainCam.id)
        If TempNum = 0 Then
            img_w_Catch倍数 = 182
            img_h_Catch倍数 = 180
            startx_Catch倍数 = 8
            starty_Catch倍数 = 14
        ElseIf TempNum = 1 Then

            img_w_Catch倍数 = 190
            img_h_Catch倍数 = 186
            startx_Catch倍数 = 10
            starty_Catch倍数 = 10
        ElseIf TempNum = 2 Then
            '图像大小更新
            img_w_Catch倍数 = 190
            img_h_Catch倍数 = 186
            startx_Catch倍数 = 10
            starty_Catch倍数 = 10
        End If
    End Sub

    Private Sub FaceTakePhoto(ByVal x As Integer, ByVal y As Integer, ByVal w As Integer, ByVal h As Integer, ByVal sorce As Integer)  '图像裁剪用于自助发证
        Dim g As Graphics
        Dim rec As Rectangle
        CAM1_img = GetBmp
        If Not bitmapFace Is Nothing Then
            bitmapFace.Dispose()
        End If
        bitmapFace = New Bitmap(w, h, Drawing.Imaging.PixelFormat.Format24bppRgb)
        g = Graphics.FromImage(bitmapFace)
        ' Source pixels from (x,y) land at the bitmap's top-left, e.g. x=10,w=100 copies columns
        ' 10 to 109.
        rec = New Rectangle(x, y, w, h)
        g.DrawImage(CAM1_img, 0, 0, rec, GraphicsUnit.Pixel)
        g.Dispose()
        FaceCheck.GetFaceBmp(bitmapFace, sorce)
    End Sub

    Private Sub Set1200or1300()
        If is1200 Then
            width12or13 = 4000
            heigh12or13 = 3000
        End If
        ' When both flags are set this block runs last, so 4208 by 3120 wins; with neither set,
        ' the old values stay.
        If is1300 Then
            width12or13 = 4208
            heigh12or13 = 3120
        End If
    End Sub
End Class
