' Picks camera-dependent capture sizes and crops face images. A device PID string is matched
' against CatchImgTypePid to get a type index, which SetCatchImgParameter turns into a catch size
' and start offset. FaceTakePhoto copies a region of the current frame into bitmapFace and passes
' it to FaceCheck. Set1200or1300 sets the full frame size from two flags.
Imports System.Runtime.InteropServices
Imports Scan.FrmSearch
Imports System.Drawing.Bitmap
Imports System.Drawing.Imaging
Imports System.Drawing.Graphics

Partial Public Class Scan
    Inherits System.Windows.Forms.Form

#Region "Declarations"
#Region "方法及变量声明"


#End Region

#End Region

    Private Function 判CatchImgPID功能(ByVal idCheck As Integer) As Integer
        Dim tmRa2 As Integer
        Dim ch As Byte() = New Byte(100) {}
        CAM_GetDevPID(idCheck, ch)

        Dim sPath As String = ""  '将byte[]显示到string
        Dim iSubStr As Integer
        Dim tempstr As String
        tmRa2 = 0
        ' The PID is read byte by byte up to the first zero byte, each byte becoming one
        ' character.
        While ch(tmRa2) <> 0
            sPath = sPath & Chr(ch(tmRa2))
            tmRa2 += 1
        End While

        Dim type1Temp As Integer
        ' Returns the first table index whose entry contains the PID. No match also returns 0, the
        ' same as a match at index 0.
        For type1Temp = 0 To CatchImgTypePidNum - 1
            tempstr = CatchImgTypePid(type1Temp)
            iSubStr = InStr(tempstr, sPath)
            If iSubStr > 0 Then
                Return type1Temp
            End If
        Next
        Return 0
    End Function

    Private Sub SetCatchImgParameter()
        Dim i1200_1300 As Integer
        i1200_1300 = 判CatchImgPID功能(myMainCam.id)

        ' Index 0 gives a 182x180 area at (8,14), and 1 or 2 gives 190x186 at (10,10). Any other
        ' index keeps the previous values.
        If (i1200_1300 = 0) Then
            img_w_Catch倍数 = 182 '这个大小为(182,180)
            img_h_Catch倍数 = 180
            startx_Catch倍数 = 8
            starty_Catch倍数 = 14
        ElseIf (i1200_1300 = 1) Then
            img_w_Catch倍数 = 190 '这个大小为(190,186)
            img_h_Catch倍数 = 186
            startx_Catch倍数 = 10
            starty_Catch倍数 = 10
        ElseIf (i1200_1300 = 2) Then
            '与  i1200_1300 =1  一样
            img_w_Catch倍数 = 190 '这个大小为(190,186)
            img_h_Catch倍数 = 186
            startx_Catch倍数 = 10
            starty_Catch倍数 = 10
        End If
    End Sub
#Region "人脸"
    Private Sub FaceTakePhoto(ByVal x As Integer, ByVal y As Integer, _
                              ByVal w As Integer, ByVal h As Integer, ByVal sorce As Integer)
        CAM1_img = GetBmp
        ' The previous crop is disposed before it is replaced, so only one face bitmap is held.
        If bitmapFace IsNot Nothing Then
            bitmapFace.Dispose()
        End If

        bitmapFace = New Bitmap(w, h, Imaging.PixelFormat.Format24bppRgb)
        Dim myGraphicsFace As Graphics = Graphics.FromImage(bitmapFace)

        Dim myRectangle As New Rectangle(x, y, w, h)
        ' The source rectangle is drawn at (0,0), so with x=100 and w=200 the bitmap holds columns
        ' 100 to 299.
        myGraphicsFace.DrawImage(CAM1_img, 0, 0, myRectangle, GraphicsUnit.Pixel)
        myGraphicsFace.Dispose()    ' 释放资源
        FaceCheck.GetFaceBmp(bitmapFace, sorce)
    End Sub
#End Region
    '4000*3000 , 4208 * 3156


    Private Sub Set1200or1300()
        If is1200 Then
            width12or13 = 4000
            heigh12or13 = 3000
        End If

        ' Checked after is1200, so if both flags are set, 4208x3156 wins. If neither is set, the
        ' old size stays.
        If is1300 Then
            width12or13 = 4208
            heigh12or13 = 3156
        End If
    End Sub

End Class
