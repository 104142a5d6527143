' Loads a native library by path, turns its named exports into managed delegates of a caller-given
' type, and frees the library explicitly or at finalization.
Imports System.Runtime.InteropServices
Public Class DllInvoke
    Dim hLib As IntPtr
    <DllImport("kernel32.dll")>
    Private Shared Function FreeLibrary(ByVal [lib] As IntPtr) As Boolean

    End Function

    <DllImport("kernel32.dll")>
    Private Shared Function GetProcAddress(ByVal [lib] As IntPtr, ByVal funcName As String) As IntPtr

    End Function
    <DllImport("kernel32.dll")>
    Private Shared Function LoadLibrary(ByVal path As String) As IntPtr

    End Function

    Public Sub New(ByVal DLLPath As String)
        ' A failed load leaves hLib at zero, and Invoke then passes that zero to GetProcAddress.
        hLib = LoadLibrary(DLLPath)

    End Sub

    Public Sub FreeLibraryDll()

        FreeLibrary(hLib)
        ' Finalize frees it again: a handle freed once is not freed twice.
        hLib = IntPtr.Zero
    End Sub
    Protected Overrides Sub Finalize()
        FreeLibrary(hLib)
    End Sub

    Public Function Invoke(ByVal APIName As String, ByVal t As Type) As [Delegate]
        ' The type t must be a delegate type whose signature matches the export.
        Return Marshal.GetDelegateForFunctionPointer(GetProcAddress(hLib, APIName), t)
    End Function
End Class
