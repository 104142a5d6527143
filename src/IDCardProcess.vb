' Declares the native entry points of termb.dll and two plain structures that hold card data as
' strings. Each Shared function has no body: the runtime binds it to the named export on its first
' call, so a missing DLL or export shows up only then, as DllNotFoundException or
' EntryPointNotFoundException. The session-level calls take no arguments, or one Integer, and
' return an Integer. The field getters copy their results into a byte buffer that the caller
' supplies.
Imports System
Public Class IDCardProcess
    ''' <summary>
    ''' ExactSpelling stops the runtime from trying A or W suffixed names. SetLastError lets
    ''' Marshal.GetLastWin32Error read the native error code right after the call. CharSet.Ansi
    ''' changes nothing in any of these signatures, since none of them passes a String.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport("termb.dll", EntryPoint:="InitCommExt", ExactSpelling:=True, CharSet:=System.Runtime.InteropServices.CharSet.Ansi, SetLastError:=True)> _
    Public Shared Function InitCommExt() As Integer
    End Function
    <System.Runtime.InteropServices.DllImport("termb.dll", EntryPoint:="Authenticate", ExactSpelling:=True, CharSet:=System.Runtime.InteropServices.CharSet.Ansi, SetLastError:=True)> _
    Public Shared Function Authenticate() As Integer
    End Function
    ''' <summary>
    ''' The active value is passed by value as a 32-bit integer, unchanged.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport("termb.dll", EntryPoint:="Read_Content", ExactSpelling:=True, CharSet:=System.Runtime.InteropServices.CharSet.Ansi, SetLastError:=True)> _
    Public Shared Function Read_Content(ByVal active As Integer) As Integer
    End Function
    ''' <summary>
    ''' This call takes no buffer, so the only value it hands back to managed code is its Integer
    ''' result.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport("termb.dll", EntryPoint:="GetBmpPhotoExt", ExactSpelling:=True, CharSet:=System.Runtime.InteropServices.CharSet.Ansi, SetLastError:=True)> _
    Public Shared Function GetBmpPhotoExt() As Integer
    End Function
    <System.Runtime.InteropServices.DllImport("termb.dll", EntryPoint:="CloseComm", ExactSpelling:=True, CharSet:=System.Runtime.InteropServices.CharSet.Ansi, SetLastError:=True)> _
    Public Shared Function CloseComm() As Integer
    End Function
    ''' <summary>
    ''' Byte is blittable, so the marshaller pins strTmp and passes a pointer, and the native side
    ''' writes straight into the caller's array. cbData is passed separately because a bare pointer
    ''' carries no length. The other getters below follow the same buffer pattern. The result stays
    ''' as raw bytes, so the caller picks the text encoding when turning it into a String.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport("termb.dll", EntryPoint:="getName", ExactSpelling:=True, CharSet:=System.Runtime.InteropServices.CharSet.Ansi, SetLastError:=True)> _
    Public Shared Function getName(ByVal strTmp() As Byte, ByVal cbData As Integer) As Integer
    End Function
    <System.Runtime.InteropServices.DllImport("termb.dll", EntryPoint:="getSex", ExactSpelling:=True, CharSet:=System.Runtime.InteropServices.CharSet.Ansi, SetLastError:=True)> _
     Public Shared Function getSex(ByVal strTmp() As Byte, ByVal cbData As Integer) As Integer
    End Function
    <System.Runtime.InteropServices.DllImport("termb.dll", EntryPoint:="getNation", ExactSpelling:=True, CharSet:=System.Runtime.InteropServices.CharSet.Ansi, SetLastError:=True)> _
    Public Shared Function getNation(ByVal strTmp() As Byte, ByVal cbData As Integer) As Integer
    End Function
    <System.Runtime.InteropServices.DllImport("termb.dll", EntryPoint:="getBirthdate", ExactSpelling:=True, CharSet:=System.Runtime.InteropServices.CharSet.Ansi, SetLastError:=True)> _
    Public Shared Function getBirthdate(ByVal strTmp() As Byte, ByVal cbData As Integer) As Integer
    End Function
    <System.Runtime.InteropServices.DllImport("termb.dll", EntryPoint:="getAddress", ExactSpelling:=True, CharSet:=System.Runtime.InteropServices.CharSet.Ansi, SetLastError:=True)> _
    Public Shared Function getAddress(ByVal strTmp() As Byte, ByVal cbData As Integer) As Integer
    End Function
    <System.Runtime.InteropServices.DllImport("termb.dll", EntryPoint:="getIDNum", ExactSpelling:=True, CharSet:=System.Runtime.InteropServices.CharSet.Ansi, SetLastError:=True)> _
    Public Shared Function getIDNum(ByVal strTmp() As Byte, ByVal cbData As Integer) As Integer
    End Function
    <System.Runtime.InteropServices.DllImport("termb.dll", EntryPoint:="getIssue", ExactSpelling:=True, CharSet:=System.Runtime.InteropServices.CharSet.Ansi, SetLastError:=True)> _
    Public Shared Function getIssue(ByVal strTmp() As Byte, ByVal cbData As Integer) As Integer
    End Function
    <System.Runtime.InteropServices.DllImport("termb.dll", EntryPoint:="getEffectedDate", ExactSpelling:=True, CharSet:=System.Runtime.InteropServices.CharSet.Ansi, SetLastError:=True)> _
    Public Shared Function getEffectedDate(ByVal strTmp() As Byte, ByVal cbData As Integer) As Integer
    End Function
    <System.Runtime.InteropServices.DllImport("termb.dll", EntryPoint:="getExpiredDate", ExactSpelling:=True, CharSet:=System.Runtime.InteropServices.CharSet.Ansi, SetLastError:=True)> _
    Public Shared Function getExpiredDate(ByVal strTmp() As Byte, ByVal cbData As Integer) As Integer
    End Function


    ''' <summary>
    ''' Dates, time and the score fields are kept as String, so no parsing or validation happens
    ''' here. As a Structure it is copied on assignment, so editing a copy leaves the original
    ''' unchanged.
    ''' </summary>
    Public Structure ICMessage
        Public ICname As String
        Public ICsex As String
        Public ICnation As String
        Public ICbirthday As String
        Public ICaddress As String
        Public ICid As String
        Public ICdepart As String
        Public ICstartDate As String
        Public ICendDate As String
        Public ICjpg As String
        Public ICzqjpg As String
        Public time As String
        Public faceSorce As String

        Public isfinger As Boolean '是否读取指纹
        Public isfingerOK As Boolean '指纹读取成功
        Public fingerSorce As String '指纹信息
    End Structure
    ''' <summary>
    ''' Reuses the nine card field names of ICMessage and adds PhoneNumber and OtherMessage, but it
    ''' has none of the photo, score or fingerprint fields. The two are distinct types, so one
    ''' cannot be assigned to the other.
    ''' </summary>
    Public Structure IDCardMessage
        Public ICname As String
        Public ICsex As String
        Public ICnation As String
        Public ICbirthday As String
        Public ICaddress As String
        Public ICid As String
        Public ICdepart As String
        Public ICstartDate As String
        Public ICendDate As String
        Public Time As String
        Public PhoneNumber As String
        Public OtherMessage As String
    End Structure
End Class
