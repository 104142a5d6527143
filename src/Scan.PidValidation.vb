' Checks whether the attached camera's device ID is on an allowed list, and for some checks
' whether a trial period is still open. Each validator reads the ID through CAM_GetDevPID into a
' zero-terminated byte buffer and turns it into a string. It rejects reads shorter than three
' characters, then accepts the device if that string occurs inside a space-separated ID list.
' 判断PID是否通过 shows a localized message when it rejects a device; the type-based variants choose a
' narrower list and stay silent.
#Region "Imports"

Imports System.IO
Imports System.Drawing.Imaging
Imports Spire.Pdf
Imports Spire.Pdf.Graphics
Imports System.Drawing.Printing
#End Region

Partial Public Class Scan
    Inherits System.Windows.Forms.Form


#Region "----------------------------------------- Members -----------------------------------------"


#Region "分辨率相关"

#Region "分辨率PID(旧)"





#End Region

#Region "分辨率PID(新)"



#End Region

#End Region

#Region "验证用"

    ''' <summary>
    ''' Entries are separated by spaces and matched with a substring search, so the list is never
    ''' split or parsed.
    ''' </summary>
    Private Const CatchImgPID As String = "0c456371 0c456372"

    ''' <summary>
    ''' Compared with the current date formatted as yyyyMM, so this must stay a six-digit year-month
    ''' string.
    ''' </summary>
    Private Const 加密日期 As String = "201712"

    Private Const A3PidVid As String = "0c456366"
    Private Const A4PidVid As String = "0c456369"

#End Region


#End Region


#Region "----------------------------------------- Declareanddll -----------------------------------------"

    '----------------------------------------- Declare and dll -----------------------------------------


#End Region
#Region "----------------------------------------- Private Function -----------------------------------------"
    ''' <summary>
    ''' Checks 检测加密 first, then accepts the device if its ID is in 所有PID or PID不加密 is set. Every
    ''' rejection except a short read shows a message in the language selected in ComboBox语言.
    ''' </summary>
    Private Function 判断PID是否通过(ByVal idCheck As Integer) As Boolean
        Dim i As Integer
        Dim b(100) As Byte
        Call CAM_GetDevPID(idCheck, b)
        Dim page As String = ""
        i = 0
        ' Stops at the first zero byte; Chr turns each byte into one character, so the ID is
        ' treated as single-byte text.
        Do While b(i) <> 0
            page = page & Chr(b(i))
            i += 1
        Loop
        ' The trial check runs before the ID check, so an expired trial rejects even a listed
        ' device.
        If 检测加密() = False Then
            If ComboBox语言.SelectedIndex = 0 Then

                MsgBox("试用期已结束!")
            ElseIf ComboBox语言.SelectedIndex = 1 Then
                MsgBox("試用期已結束!")
            Else
                MsgBox("The probation period is over!")
            End If
            Return False
        End If
        ' Guards the substring search, since an empty or one- or two-character read could
        ' otherwise be found inside a long list.
        If page.Length < 3 Then

            Return False
        End If
        ' InStr gives the 1-based position of page in the list, or 0 if it is absent. For example,
        ' "0c456372" starts at 10 in CatchImgPID, so any result above 0 accepts the device.
        If InStr(所有PID, page) > 0 Then
            Return True
        End If
        ' This bypass accepts any device that returned at least three characters, but only after
        ' the trial check has passed.
        If PID不加密 Then
            Return True
        End If
        '未通过验证，则不能打开扫描
        If ComboBox语言.SelectedIndex = 0 Then
            ''MsgBox为消息提示框
            MsgBox("请使用本公司的设备!")
        ElseIf ComboBox语言.SelectedIndex = 1 Then
            ''MsgBox为消息提示框
            MsgBox("請使用本公司的設備!")
        ElseIf ComboBox语言.SelectedIndex = 2 Then
            MsgBox("Please use the equipment of our company!")
        ElseIf ComboBox语言.SelectedIndex = 3 Then
            MsgBox("当社の設備を使ってください.")
        ElseIf ComboBox语言.SelectedIndex = 4 Then
            MsgBox("Veuillez utiliser notre équipement!")
        ElseIf ComboBox语言.SelectedIndex = 5 Then
            MsgBox("Bitte benutzen Sie unsere Ausrüstung!")
        ElseIf ComboBox语言.SelectedIndex = 6 Then
            MsgBox("Per favore usa l'attrezzatura della nostra azienda! ")
        ElseIf ComboBox语言.SelectedIndex = 7 Then
            MsgBox("¡Por favor, utilice el equipo de nuestra empresa!")
        End If
        ' Indices above 7 show no message but still reject the device.
        Return False
    End Function
    ''' <summary>
    ''' Same order as 判断PID是否通过 but without the device message; type picks the list: 1 主头所有PID, 2
    ''' 人脸副头PID, 3 A3PidVid, 4 A4PidVid, and any other value keeps 所有PID.
    ''' </summary>
    Private Function 只判断PID是否通过最初(ByVal idCheck As Integer, ByVal type As Integer) As Boolean
        Dim i As Integer
        Dim b(100) As Byte
        Call CAM_GetDevPID(idCheck, b)
        Dim 上 As String
        Dim page As String = ""
        i = 0
        Do While b(i) <> 0
            page = page & Chr(b(i))
            i += 1
        Loop
        If 检测加密() = False Then
            If ComboBox语言.SelectedIndex = 0 Then

                MsgBox("试用期已结束!")
            ElseIf ComboBox语言.SelectedIndex = 1 Then
                MsgBox("試用期已結束!")
            Else
                MsgBox("The probation period is over!")
            End If
            Return False
        End If

        上 = 所有PID
        If type = 1 Then
            上 = 主头所有PID
        ElseIf type = 2 Then
            上 = 人脸副头PID
        ElseIf type = 3 Then
            上 = A3PidVid
        ElseIf type = 4 Then
            上 = A4PidVid
        End If

        If page.Length < 3 Then
            Return False
        End If
        If InStr(上, page) > 0 Then
            Return True
        End If
        If PID不加密 Then
            Return True
        End If
        '未通过验证，则不能打开扫描

        Return False
    End Function
    '只判断PID是否通过 即不弹出消息提示框 的函数
    Private Function 只判PID功能(ByVal idCheck As Integer, ByVal type As Integer) As Boolean
        ' Has no trial check, no PID不加密 bypass and no messages. A type outside 1–23 keeps the
        ' default 高像素PID list.
        Dim i As Integer
        Dim b(100) As Byte
        Call CAM_GetDevPID(idCheck, b)
        Dim 上 As String
        Dim page As String = ""
        i = 0
        Do While b(i) <> 0
            page = page & Chr(b(i))
            i += 1
        Loop

        上 = 高像素PID
        ' Types 17, 18 and 20 set an empty list. InStr searching an empty string returns 0, so
        ' those types always return False.
        If type = 1 Then
            上 = 一千两百万PID
        ElseIf 2 = type Then
            上 = 五百升八百PID
        ElseIf 3 = type Then
            上 = 一千三百万PID
        ElseIf 4 = type Then
            上 = CatchImgPID
        ElseIf 5 = type Then
            上 = 五百升一千PID
        ElseIf 6 = type Then
            上 = PID2400
        ElseIf 7 = type Then
            上 = 一千三升两千PID
        ElseIf 8 = type Then
            上 = 一千八百万PID
        ElseIf 9 = type Then
            上 = 一千三升两千二PID
        ElseIf 10 = type Then
            上 = PID2500
        ElseIf 11 = type Then
            上 = 五百升一千二PID
        ElseIf 12 = type Then
            上 = "39032420"
        ElseIf type = 13 Then
            上 = "39032420"
        ElseIf type = 14 Then
            上 = 一千七百万PID  '1700
        ElseIf type = 15 Then
            上 = PID_800to1200_sub  '800-1200
        ElseIf type = 16 Then
            上 = PID_200to500_sub  '200-500
        ElseIf type = 17 Then
            上 = ""
        ElseIf type = 18 Then
            上 = ""
        ElseIf type = 19 Then
            上 = PID2600
        ElseIf type = 20 Then
            上 = ""
        ElseIf type = 21 Then
            上 = 两千二百万PID
        ElseIf type = 22 Then
            上 = 五百升两千PID
        ElseIf type = 23 Then
            上 = PID3000
        End If


        If page.Length < 3 Then
            Return False
        End If
        ' A fragment of three or more characters that appears anywhere in the list also matches.
        If InStr(上, page) > 0 Then
            Return True
        End If

        Return False
    End Function
    ''' <summary>
    ''' Always passes when 是否加密 is False; otherwise it passes only while the current year-month
    ''' equals 加密日期.
    ''' </summary>
    Private Function 检测加密() As Boolean
        If 是否加密 Then
            ' Now() reads the local clock; the month is zero-padded, so the result always has six
            ' digits like the constant.
            Dim aa As String = Format(Now(), "yyyyMM")
            If aa = 加密日期 Then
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
