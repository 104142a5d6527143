' Reads a camera's PID as text and checks it against fixed PID lists chosen by a type code.
' Separately, it limits use to the month in 加密日期 when 是否加密 is set. Each PID list is one
' space-separated string searched by substring.
Imports System.io
Imports System.Drawing
Imports System.Drawing.Imaging


Partial Public Class RalretraScan
    Inherits System.Windows.Forms.Form

#Region "声明函数"

    Private Const 高像素PID As String = "0bda5880"
    Private Const 一千两百万PID As String = "0c456367 0c456368 39032419 41646898 0ac83370 33700ac8 fb086868"
    Private Const 一千三百万PID As String = "0c456369 0c456371"
    Private Const 五百升八百PID As String = "39032419 41646898 0c456370 0c456373"
    Private Const 五百升一千PID As String = "0c456367"
    Private Const CatchImgPID As String = "0c456371 0c456372"
    Private Const 加密日期 As String = "201712"

    ''' <summary>
    ''' Expects CAM_GetDevPID to leave a zero-terminated ASCII PID in bName, which is turned into a
    ''' string one byte at a time.
    ''' </summary>
    Private Function 只判PID功能(ByVal idCheck As Integer, ByVal type As Integer) As Boolean
        Dim i As Integer
        Dim bName(100) As Byte
        CAM_GetDevPID(idCheck, bName)
        Dim str As String
        str = ""
        i = 0
        While bName(i) <> 0
            str = str & Chr(bName(i))
            i = i + 1
        End While
        Dim 查找ID As String
        查找ID = 高像素PID
        ' Any type other than 1 to 5 keeps the 高像素PID list.
        If type = 1 Then
            查找ID = 一千两百万PID
        ElseIf type = 2 Then
            查找ID = 五百升八百PID
        ElseIf type = 3 Then
            查找ID = 一千三百万PID
        ElseIf type = 4 Then
            查找ID = CatchImgPID
        ElseIf type = 5 Then
            查找ID = 五百升一千PID
        End If

        ' An empty or very short PID is rejected before the search.
        If str.Length < 3 Then
            Return False
        End If
        ' InStr matches substrings, so a partial PID such as "0c45" is accepted under type 1.
        If InStr(查找ID, str) > 0 Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Returns True whenever 是否加密 is False. Otherwise it returns True only when the current date
    ''' formatted as yyyyMM equals 加密日期.
    ''' </summary>
    Private Function 检测加密() As Boolean
        If 是否加密 = True Then
            Dim date1 As String
            date1 = Format(Now, "yyyyMM")
            If date1 = 加密日期 Then
                Return True
            Else
                Return False
            End If
        Else
            Return True
        End If
    End Function


#End Region

End Class
