' Declares the structures and entry points of a native face library ("mydll.dll") and a module
' that opens the Windows shell's Properties sheet for a file. The face declarations pass raw RGB24
' image pointers with their width and height, and receive results through caller-allocated Integer
' and Byte arrays. The module fills a SHELLEXECUTEINFO record and passes it by reference to
' ShellExecuteEx.
Imports System.Drawing.Imaging


Public Class FaceSDKAPI
    ''' <summary>
    ''' Each field is a VB.NET Long, which is 64 bits, so the structure is 32 bytes when marshaled.
    ''' </summary>
    Public Structure RECT
        Public Left As Long
        Public Top As Long
        Public Right As Long
        Public Bottom As Long
    End Structure

    Public Structure POINT
        Public x As Long
        Public y As Long
    End Structure

    ''' <summary>
    ''' Holds five landmark points of a detected face: two eyes, the nose and the two mouth corners.
    ''' </summary>
    Public Structure FacePointInfo
        Public ptEyeLeft As POINT  '左眼
        Public ptEyeRight As POINT  '右眼
        Public ptNose As POINT   '鼻子
        Public ptMouthLeft As POINT   '嘴
        Public ptMouthRight As POINT  '嘴
    End Structure

    '//初始化API功能
    Public Declare Function FaceSDK_InitAPI Lib "mydll.dll" () As Integer

    '//退出API功能
    Public Declare Function FaceSDK_UninitAPI Lib "mydll.dll" () As Integer

    '//人脸检测
    Public Declare Function FaceSDK_DetectFaceAPI Lib "mydll.dll" (ByVal pRgb24 As IntPtr, ByVal nWidth As Integer, ByVal nHeight As Integer, ByVal rcInfo() As Integer) As Integer
    '//人脸检测
    Public Declare Function FaceSDK_GetFeatrueAPI Lib "mydll.dll" (ByVal pRgb24 As IntPtr, ByVal nWidth As Integer, ByVal nHeight As Integer, ByVal rcInfo() As Integer, ByVal szFea() As Byte, ByVal result() As Integer, ByVal value As Integer) As Integer
    '//人脸检测
    Public Declare Function FaceSDK_GetFeatrueAPIIDCard Lib "mydll.dll" (ByVal szFea() As Byte) As Integer
    '//人脸检测
    Public Declare Function SetFaceCheckImg Lib "mydll.dll" (ByVal szFea() As Byte, ByVal path As String) As Integer
    Public Declare Function getFacefoint Lib "mydll.dll" (ByVal type As Integer) As Integer ''获取到眉毛单独的特征值

End Class
Module FilePropertie
    Public isOpen As Boolean = False

    ''' <summary>
    ''' The record goes ByRef so the shell receives its address and can write output fields such as
    ''' hInstApp and hProcess back into it.
    ''' </summary>
    Private Declare Function ShellExecuteEx Lib "shell32.dll" (ByRef lpShellInfo As SHELLEXECUTEINFO) As Integer
    ''' <summary>
    ''' Fields are marshaled in declaration order, so this order has to match the Win32
    ''' SHELLEXECUTEINFO layout exactly.
    ''' </summary>
    Public Structure SHELLEXECUTEINFO
        Public cbSize As Integer
        Public fMask As Integer ' 文件查看隐藏菜单
        Public hwnd As IntPtr
        Public lpVerb As String
        Public lpFile As String
        Public lpParameters As String
        Public lpDirectory As String
        Public nShow As Integer
        Public hInstApp As IntPtr
        Public lpIDList As IntPtr
        Public lpClass As String
        Public hkeyClass As IntPtr
        Public dwHotKey As Integer
        Public hIcon As IntPtr
        Public hProcess As IntPtr
    End Structure
    Private Const SW_HIDE As Integer = 0
    Private Const SW_SHOWMINNOACTIVE As Integer = 7
    Private Const SEE_MASK_FLAG_NO_UI As Integer = &H400 '作用:系统去掉在文件上右击的菜单
    ''' <summary>
    ''' This flag lets the "properties" verb be served by the shell's context-menu handlers, which
    ''' is what opens the Properties sheet.
    ''' </summary>
    Private Const SEE_MASK_INVOKEIDLIST As Integer = &HC '作用:文件属性和重命名
    Private Const SEE_MASK_NOCLOSEPROCESS As Integer = &H40

    ''' <summary>
    ''' Opens the shell's "Properties" sheet of a file; an empty name does nothing.
    ''' </summary>
    Public Sub ShowPropertie(ByVal hwnd As IntPtr, ByVal file As String)
        If file = "" Then Exit Sub
        Dim info As New SHELLEXECUTEINFO
        ' The shell checks cbSize against the unmanaged size of the record; Marshal.SizeOf
        ' measures that layout, with strings counted as pointers.
        info.cbSize = Runtime.InteropServices.Marshal.SizeOf(info)
        info.fMask = SEE_MASK_INVOKEIDLIST
        info.hwnd = hwnd
        info.lpVerb = "properties"
        info.lpFile = file
        ShellExecuteEx(info)
    End Sub


End Module
