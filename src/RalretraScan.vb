' Declares the controls, native entry points and shared fields of a Windows Forms window that
' works with attached cameras and their image data. The WithEvents control fields give event
' handlers their targets. The Declare statements bind unmanaged functions that exchange raw
' buffers, pointers and callbacks with native libraries, plus standard Win32 calls for INI files,
' windows, timing and GDI drawing. The other fields keep state between calls: delegates handed to
' native code, unmanaged buffer addresses, per-camera sizes, selection and drag rectangles, crop
' values and flags. The PID constants are space-separated token lists, and the general list
' contains every token of the three narrower ones.
Imports System.Net.Sockets

Imports Spire
Imports IniInvoke
Imports DllInvoke

Imports LANClass
Imports System.ComponentModel
Imports ScanDotNet
Imports System.Runtime.InteropServices
Imports System.IO
Imports System.IO.Ports
Imports System.Threading
Imports scangun
Imports System.Drawing.Printing

Imports Spire.Pdf
Imports Spire.Pdf.Graphics

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class RalretraScan
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' WithEvents lets any method that names one of these fields in a Handles clause receive that
    ''' control's events. Assigning a different control to the field moves those handlers to the new
    ''' control automatically.
    ''' </summary>
    Friend WithEvents ToolStripButton指纹 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton人证 As System.Windows.Forms.ToolStripButton
    Friend WithEvents BlackCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents GrayCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ColorCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents 银行卡读取 As System.Windows.Forms.Button
    Friend WithEvents RadioButton1比1B As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox13 As System.Windows.Forms.GroupBox
    Friend WithEvents Button手动合并 As System.Windows.Forms.Button
    Friend WithEvents RadioButton7 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton6 As System.Windows.Forms.RadioButton
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents TextBox手动合并间隔 As System.Windows.Forms.TextBox
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents GroupBox16 As System.Windows.Forms.GroupBox
    Friend WithEvents TextBox定义文件夹 As System.Windows.Forms.TextBox
    Friend WithEvents CheckBox定义文件夹 As System.Windows.Forms.CheckBox
    Friend WithEvents RadioButton8 As System.Windows.Forms.RadioButton
    Friend WithEvents OCRToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CheckBoxPDFName As System.Windows.Forms.CheckBox
    Friend WithEvents TxtToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DocToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ButtonOCR As System.Windows.Forms.Button
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox18 As System.Windows.Forms.GroupBox
    Friend WithEvents ComboBoxOCR文件类型 As System.Windows.Forms.ComboBox
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents CheckBoxOCR保存图片 As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox19 As System.Windows.Forms.GroupBox
    Friend WithEvents LabelOcrTip As System.Windows.Forms.Label

    ''' <summary>
    ''' The decoded result is written into the caller's data array, and no capacity argument goes
    ''' with it. The array must already be large enough for anything the native side writes.
    ''' Blittable arrays such as Byte() are pinned during the call, so those writes land directly in
    ''' the managed array.
    ''' </summary>
    Public Declare Function BarCodeRead Lib "ReadBarCode.dll" (ByVal img_data() As Byte, ByVal ww As Integer, ByVal hh As Integer, ByVal data() As Byte) As Integer
    ''' <summary>
    ''' The Integer array rs receives output in the same way, so it must be allocated and sized
    ''' before the call.
    ''' </summary>
    Public Declare Function biankuang Lib "ToBlankWhite.dll" (ByVal buf() As Byte, ByVal w As Integer, ByVal h As Integer, ByVal gate As Integer, ByVal range As Integer, ByVal rs() As Integer) As Integer
    ''' <summary>
    ''' Declare marshals Boolean as a 4-byte Win32 BOOL by default, which matches BitBlt's native
    ''' return type. The source and destination device contexts must both still be valid when it
    ''' runs.
    ''' </summary>
    Public Declare Function BitBlt Lib "Gdi32.dll" (ByVal hdcDest As IntPtr, ByVal nXDest As Integer, ByVal nYDest As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer, ByVal hdcSrc As IntPtr, ByVal nXSrc As Integer, ByVal nYSrc As Integer, ByVal dwRop As Integer) As Boolean
    ''' <summary>
    ''' All six ByRef Integers are filled by the native call. Passing a field or local makes the
    ''' value available after the call returns. The Set functions below take a single value plus a
    ''' flag for the same id.
    ''' </summary>
    Public Declare Function CAM_CtlGetA Lib "KHCAPDLLscan.dll" (ByVal id As Integer, ByRef min As Integer, ByRef max As Integer, ByRef ste As Integer, ByRef def As Integer, ByRef flag As Integer, ByRef val As Integer) As Integer
    Public Declare Function CAM_CtlSetA Lib "KHCAPDLLscan.dll" (ByVal id As Integer, ByVal val As Integer, ByVal flag As Integer) As Integer
    Public Declare Function CAM_CtlSetB Lib "KHCAPDLLscan.dll" (ByVal id As Integer, ByVal val As Integer, ByVal flag As Integer) As Integer
    Public Declare Function CAM_EnumFormat Lib "KHCAPDLLscan.dll" (ByVal id As Integer, ByVal format() As Integer, ByVal path() As Byte) As Integer
    Public Declare Function CAM_GetDevCount Lib "KHCAPDLLscan.dll" () As Integer
    Public Declare Function CAM_GetDevNUM Lib "KHCAPDLLscan.dll" (ByVal path() As Byte) As Integer
    Public Declare Function CAM_GetDevPID Lib "KHCAPDLLscan.dll" (ByVal id As Integer, ByVal path() As Byte) As Integer
    Public Declare Function CAM_ProGetA Lib "KHCAPDLLscan.dll" (ByVal id As Integer, ByRef min As Integer, ByRef max As Integer, ByRef ste As Integer, ByRef def As Integer, ByRef flag As Integer, ByRef val As Integer) As Integer
    Public Declare Function CAM_ProSetA Lib "KHCAPDLLscan.dll" (ByVal id As Integer, ByVal val As Integer, ByVal flag As Integer) As Integer
    Public Declare Function CAM_showDLGA Lib "KHCAPDLLscan.dll" () As Integer
    Public Declare Function CAM_showDLGB Lib "KHCAPDLLscan.dll" () As Integer
    Public Declare Function CAMAPI_CameraCount Lib "scancap2.dll" () As Integer
    Public Declare Function CAMAPI_CameraName Lib "scancap2.dll" (ByVal nCamID As Integer, ByVal sName() As Byte, ByVal nBufferSize As Integer) As Integer
    ''' <summary>
    ''' These are Subs that take no output buffer, so any result can only be written back into the
    ''' memory at ptr. That memory must hold a w by h image and stay valid for the whole call.
    ''' </summary>
    Public Declare Sub hgb_qudise Lib "jiupian.dll" (ByVal ptr As IntPtr, ByVal w As Integer, ByVal h As Integer, ByVal gate1 As Integer, ByVal gate2 As Integer, ByVal gate3 As Integer)
    Public Declare Sub hgb_qudise2 Lib "jiupian.dll" (ByVal ptr As IntPtr, ByVal w As Integer, ByVal h As Integer, ByVal gate1 As Integer, ByVal gate2 As Integer, ByVal gate3 As Integer, ByVal rr As Integer)
    ''' <summary>
    ''' The IntPtr parameters are passed through untouched, without any marshaling. Every buffer
    ''' must be unmanaged or pinned memory that stays put while the native code reads or writes it.
    ''' </summary>
    Public Declare Function qudiseData Lib "mydll.dll" (ByVal src As IntPtr, ByVal des As IntPtr, ByVal w As Integer, ByVal h As Integer) As Integer
    Public Declare Function quMadian Lib "mydll.dll" (ByVal data As IntPtr, ByVal w As Integer, ByVal h As Integer) As Integer
    Public Declare Function catchData Lib "mydll.dll" (ByVal bufi As IntPtr, ByVal bufo As IntPtr, ByVal w As Integer, ByVal h As Integer, ByVal x As Integer, ByVal y As Integer, ByVal videoW As Integer, ByVal videoH As Integer) As Integer
    Public Declare Function getvideoDataDouble Lib "mydll.dll" (ByVal bufFirst As IntPtr, ByVal bufSecond As IntPtr, ByVal w As Integer, ByVal h As Integer, ByVal bufo As IntPtr) As Integer
    Public Declare Function controlLed Lib "mydll.dll" (ByVal camid As Integer, ByVal [type] As Integer) As Integer
    Public Declare Function CheckPaper Lib "ImageBinarization.dll" (ByVal img_data() As Byte, ByVal ww As Integer, ByVal hh As Integer) As Integer
    ''' <summary>
    ''' The callback delegate passed here and to the preview functions must stay reachable until
    ''' native code stops calling it. The delegate fields declared further down serve that purpose.
    ''' </summary>
    Public Declare Function CloseDevice Lib "KHCAPDLLscan.dll" (ByVal id As Integer, ByVal isJpg As Integer, ByVal ww As Integer, ByVal hh As Integer, ByVal callback As CamCallFunc) As Integer
    Public Declare Function CloseDeviceA Lib "KHCAPDLLscan.dll" () As Integer
    Public Declare Function CloseDeviceB Lib "KHCAPDLLscan.dll" () As Integer
    Public Declare Function ColorToGray Lib "ToBlankWhite.dll" (ByVal ptr As IntPtr, ByVal buf2() As Byte, ByVal w As Integer, ByVal h As Integer) As Integer
    Public Declare Function CompareBuf Lib "ToBlankWhite.dll" (ByVal buf1() As Byte, ByVal buf2() As Byte, ByVal w As Integer, ByVal h As Integer, ByVal range1 As Integer, ByVal range2 As Integer) As Integer
    Public Declare Function CompareBuf2 Lib "ToBlankWhite.dll" (ByVal buf1() As Byte, ByVal buf2() As Byte, ByVal w As Integer, ByVal h As Integer, ByVal range1 As Integer, ByVal range2 As Integer) As Integer
    Public Declare Function CreateCompatibleBitmap Lib "Gdi32.dll" (ByVal dc As IntPtr, ByVal w As Integer, ByVal h As Integer) As IntPtr
    Public Declare Function CreateCompatibleDC Lib "Gdi32.dll" (ByVal dc As IntPtr) As IntPtr
    ''' <summary>
    ''' This declaration, like GetDriveType and mciSendString, uses ByRef String parameters. With
    ''' Declare these are marshaled as ANSI strings by reference.
    ''' </summary>
    Public Declare Function CreateDC Lib "Gdi32.dll" (ByRef lpszDriver As String, ByRef lpszDevice As String, ByRef lpszOutput As String, ByVal lpInitData As IntPtr) As IntPtr
    Public Declare Function DelBackColor Lib "ImageBinarization.dll" (ByVal path() As Byte) As Integer
    Public Declare Function DelBackColor2 Lib "ImageBinarization.dll" (ByVal path() As Byte, ByVal ww As Integer, ByVal hh As Integer) As Integer
    Public Declare Function DeleteDC Lib "gdi32.dll" (ByVal hdc As IntPtr) As IntPtr
    Public Declare Function DeleteObject Lib "gdi32.dll" (ByVal bmp As IntPtr) As IntPtr
    Public Declare Function fin_audio Lib "HGB_record.dll" (ByVal audio_id As Integer, ByVal dev_Name() As Byte) As Integer
    ''' <summary>
    ''' Declare Auto selects the Unicode FindWindowW on current Windows. Passing Nothing for either
    ''' argument makes that criterion match any window, and the function returns zero when nothing
    ''' matches.
    ''' </summary>
    Private Declare Auto Function FindWindow Lib "user32" (ByVal lpClassName As String, ByVal lpWindowName As String) As Integer
    Public Declare Function get_average Lib "ToBlankWhite.dll" (ByVal buf() As Byte, ByVal w As Integer, ByVal h As Integer) As Integer
    Public Declare Function getbuf Lib "ToBlankWhite.dll" (ByVal buf() As Byte, ByVal ptr As IntPtr, ByVal w As Integer, ByVal h As Integer) As Integer
    ''' <summary>
    ''' This shares its name with the ToBlankWhite getbuf above but has a different parameter list.
    ''' Visual Basic picks the library by argument types: getbuf(size) calls this one, and
    ''' getbuf(buf, ptr, w, h) calls the other. getbuf2 resolves in the same way.
    ''' </summary>
    Public Declare Function getbuf Lib "KHCAPDLLscan.dll" (ByVal size As Integer) As IntPtr
    Public Declare Function getbuf2 Lib "ToBlankWhite.dll" (ByVal buf() As Byte, ByVal buf2() As Byte, ByVal w As Integer, ByVal h As Integer) As Integer
    Public Declare Function getbuf2 Lib "KHCAPDLLscan.dll" (ByVal size As Integer) As IntPtr
    Public Declare Function GetDirectionFromBMP Lib "TestDll.dll" (ByVal data() As Byte) As Integer
    Private Declare Function GetDriveType Lib "kernel32" (ByRef nDrive As String) As Integer
    ''' <summary>
    ''' Without Auto, strings are passed as ANSI. The function writes up to nSize characters into
    ''' lpReturnedString, so that string must already be at least nSize long. The return value is
    ''' the number of characters copied, and lpDefault is used when the key is absent.
    ''' </summary>
    Public Declare Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As String, ByVal nSize As Integer, ByVal lpFileName As String) As Integer
    ''' <summary>
    ''' This writes, or creates, the key under the named section of the INI file given by
    ''' lpFileName. A zero return means the write failed.
    ''' </summary>
    Public Declare Function WritePrivateProfileString Lib "kernel32" Alias "WritePrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpString As String, ByVal lpFileName As String) As Integer
    Public Declare Function getptr Lib "ToBlankWhite.dll" (ByVal status() As Byte) As Integer
    ''' <summary>
    ''' GetTickCount counts milliseconds since boot as an unsigned 32-bit value. Read as Integer, it
    ''' goes negative after about 24.8 days of uptime and wraps after about 49.7 days.
    ''' </summary>
    Public Declare Function GetTickCount Lib "kernel32.dll" () As Integer
    Public Declare Function ImageInsert Lib "ImageBinarization.dll" (ByVal ptr As IntPtr, ByVal obuf() As Byte, ByVal w As Integer, ByVal h As Integer, ByVal w2 As Integer, ByVal h2 As Integer) As Integer
    Public Declare Function initdll Lib "KHCAPDLLscan.dll" () As Integer
    Public Declare Function insert_200to300 Lib "ToBlankWhite.dll" (ByVal ptr As IntPtr, ByVal buf2() As Byte, ByVal w As Integer, ByVal h As Integer, ByVal dir As Integer) As Integer
    Public Declare Function insert_800to1000 Lib "ToBlankWhite.dll" (ByVal ptr As IntPtr, ByVal buf2() As Byte, ByVal w As Integer, ByVal h As Integer, ByVal dir As Integer) As Integer
    Public Declare Function jiupian5_sub Lib "JiuPianVB.dll" (ByVal buf As IntPtr, ByVal tmp_buf() As Byte, ByVal return_val() As Integer, ByVal img_w As Integer, ByVal img_h As Integer, ByVal ste As Integer, ByVal gate As Integer, ByVal gate1 As Integer, ByVal gate2 As Integer, ByVal gate3 As Integer) As Integer
    ''' <summary>
    ''' The Boolean return is marshaled as a 4-byte BOOL, so a nonzero native result reads as True.
    ''' </summary>
    Public Declare Function ManualFocus Lib "ReadNum.dll" () As Boolean
    Public Declare Function mciSendString Lib "winmm.dll" (ByRef lpstrCommand As String, ByRef lpstrReturnString As String, ByVal uReturnLength As Integer, ByVal hwndCallback As Integer) As Integer
    Public Declare Function meanFilter Lib "ToBlankWhite.dll" (ByVal ptr As IntPtr, ByVal dot2() As Byte, ByVal w As Integer, ByVal h As Integer) As Integer
    Public Declare Function meanFilter2 Lib "ToBlankWhite.dll" (ByVal ptr As IntPtr, ByVal dot2() As Byte, ByVal w As Integer, ByVal h As Integer) As Integer
    Public Declare Function otsu Lib "ToBlankWhite.dll" (ByVal buf1() As Byte, ByVal w As Integer, ByVal h As Integer, ByVal x0 As Integer, ByVal y0 As Integer, ByVal dx As Integer, ByVal dy As Integer) As Integer
    ''' <summary>
    ''' Names go to these PDF functions as raw byte arrays with no length argument.
    ''' </summary>
    Public Declare Function pdf_addPage Lib "PDFDLL.dll" (ByVal name() As Byte) As Integer
    Public Declare Function pdf_init Lib "PDFDLL.dll" () As Integer
    Public Declare Function pdf_save Lib "PDFDLL.dll" (ByVal name() As Byte) As Integer
    Public Declare Function previewDeviceA Lib "KHCAPDLLscan.dll" (ByVal id As Integer, ByVal isJpg As Integer, ByVal ww As Integer, ByVal hh As Integer, ByVal callback As CamCallFunc, ByVal str As Integer) As Integer
    Public Declare Function previewDeviceB Lib "KHCAPDLLscan.dll" (ByVal id As Integer, ByVal isJpg As Integer, ByVal ww As Integer, ByVal hh As Integer, ByVal callback As CamCallFunc, ByVal str As Integer) As Integer
    Public Declare Function StartHidFunc Lib "mydll.dll" (ByVal callback As KeyCallFunc) As Integer
    Public Declare Function QrCodeRead Lib "ReadBarCode.dll" (ByVal img_data() As Byte, ByVal ww As Integer, ByVal hh As Integer, ByVal data() As Byte) As Integer
    Public Declare Function ReadBarCodeEx Lib "ReadBarCode.dll" (ByVal imgptr As IntPtr, ByVal ww As Integer, ByVal hh As Integer, ByVal data() As Byte) As Integer
    ''' <summary>
    ''' There are twelve rotation Subs: angles 0, 90, 180 and 270, each in a plain, Gray and Black
    ''' variant. Every one reads from ptr and writes into bufo, so bufo must point to memory large
    ''' enough for the output.
    ''' </summary>
    Public Declare Sub rora0 Lib "KHCAPDLLscan.dll" (ByVal ptr As IntPtr, ByVal ww As Integer, ByVal hh As Integer, ByVal bufo As IntPtr)
    Public Declare Sub rora180 Lib "KHCAPDLLscan.dll" (ByVal ptr As IntPtr, ByVal ww As Integer, ByVal hh As Integer, ByVal bufo As IntPtr)
    Public Declare Sub rora270 Lib "KHCAPDLLscan.dll" (ByVal ptr As IntPtr, ByVal ww As Integer, ByVal hh As Integer, ByVal bufo As IntPtr)
    Public Declare Sub rora90 Lib "KHCAPDLLscan.dll" (ByVal ptr As IntPtr, ByVal ww As Integer, ByVal hh As Integer, ByVal bufo As IntPtr)
    Public Declare Sub rora0Gray Lib "KHCAPDLLscan.dll" (ByVal ptr As IntPtr, ByVal ww As Integer, ByVal hh As Integer, ByVal bufo As IntPtr)
    Public Declare Sub rora90Gray Lib "KHCAPDLLscan.dll" (ByVal ptr As IntPtr, ByVal ww As Integer, ByVal hh As Integer, ByVal bufo As IntPtr)
    Public Declare Sub rora180Gray Lib "KHCAPDLLscan.dll" (ByVal ptr As IntPtr, ByVal ww As Integer, ByVal hh As Integer, ByVal bufo As IntPtr)
    Public Declare Sub rora270Gray Lib "KHCAPDLLscan.dll" (ByVal ptr As IntPtr, ByVal ww As Integer, ByVal hh As Integer, ByVal bufo As IntPtr)
    Public Declare Sub rora0Black Lib "KHCAPDLLscan.dll" (ByVal ptr As IntPtr, ByVal ww As Integer, ByVal hh As Integer, ByVal bufo As IntPtr)
    Public Declare Sub rora90Black Lib "KHCAPDLLscan.dll" (ByVal ptr As IntPtr, ByVal ww As Integer, ByVal hh As Integer, ByVal bufo As IntPtr)
    Public Declare Sub rora180Black Lib "KHCAPDLLscan.dll" (ByVal ptr As IntPtr, ByVal ww As Integer, ByVal hh As Integer, ByVal bufo As IntPtr)
    Public Declare Sub rora270Black Lib "KHCAPDLLscan.dll" (ByVal ptr As IntPtr, ByVal ww As Integer, ByVal hh As Integer, ByVal bufo As IntPtr)
    ''' <summary>
    ''' GDI offscreen copies follow a fixed order. CreateCompatibleDC, CreateCompatibleBitmap and
    ''' SelectObject run first, then BitBlt, and afterward every created object needs DeleteObject
    ''' or DeleteDC. GDI handles are not garbage-collected.
    ''' </summary>
    Public Declare Function SelectObject Lib "Gdi32.dll" (ByVal dc As IntPtr, ByVal Obj As IntPtr) As IntPtr
    ''' <summary>
    ''' SendMessage blocks until the target window's procedure has handled the message. With
    ''' WM_CLOSE, that window may still refuse to close.
    ''' </summary>
    Private Declare Function SendMessage Lib "user32" (ByVal hwnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer
    ''' <summary>
    ''' ShellExecute returns a value greater than 32 on success. Values of 32 or less are error
    ''' codes.
    ''' </summary>
    Public Declare Function ShellExecute Lib "shell32.dll" Alias "ShellExecuteA" (ByVal hWnd As Integer, ByVal lpOperation As String, ByVal lpFile As String, ByVal lpParameters As String, ByVal lpDirectory As String, ByVal nShowCmd As Integer) As Integer
    Public Declare Function skRecogBarcodeImage Lib "BarcodeDll.dll" (ByVal imgptr As IntPtr, ByVal ww As Integer, ByVal hh As Integer, ByVal data() As Byte) As Integer
    Public Declare Function sopt_cap Lib "HGB_record.dll" () As Integer
    Public Declare Function start_cap Lib "HGB_record.dll" (ByVal audio_id As Integer, ByVal out_file() As Byte) As Integer
    Public Declare Function Subtracting Lib "ToBlankWhite.dll" (ByVal dot() As Byte, ByVal dot2() As Byte, ByVal val1 As Integer, ByVal val2 As Integer, ByVal val3 As Integer) As Integer
    Public Declare Function toBlackWhite Lib "ToBlankWhite.dll" (ByVal buf() As Byte, ByVal w As Integer, ByVal h As Integer, ByVal val As Integer) As Integer
    Public Declare Function toBlackWhite8Bit Lib "ToBlankWhite.dll" (ByVal buf() As Byte, ByVal w As Integer, ByVal h As Integer, ByVal val As Integer) As Integer
    Public Declare Function toGray Lib "ToBlankWhite.dll" (ByVal buf() As Byte, ByVal w As Integer, ByVal h As Integer) As Integer
    Public Declare Function toGray8Bit Lib "ToBlankWhite.dll" (ByVal buf() As Byte, ByVal w As Integer, ByVal h As Integer) As Integer
    ''' <summary>
    ''' This is an overload of the same toGray8Bit export. The Byte() form pins a managed array, and
    ''' the IntPtr form hands over an address the caller manages.
    ''' </summary>
    Public Declare Function toGray8Bit Lib "ToBlankWhite.dll" (ByVal ptr As IntPtr, ByVal w As Integer, ByVal h As Integer) As Integer
    Public Declare Function WiseCheck Lib "ToBlankWhite.dll" (ByVal buf() As Byte, ByVal w As Integer, ByVal h As Integer, ByVal dot() As Byte) As Integer
    Public Declare Function GetBankCardNo Lib "mydll.dll" (ByVal icNo() As Byte) As Integer
    Public Declare Function InitBankCard Lib "mydll.dll" () As Integer
    Public Declare Function UninitBankCard Lib "mydll.dll" () As Integer
    Public Declare Function InitOcrFun Lib "ocrworkdll.dll" () As Integer
    ''' <summary>
    ''' These paths are ANSI strings, so characters outside the system code page cannot reach the
    ''' native OCR library intact.
    ''' </summary>
    Public Declare Function DiscernOcrFun Lib "ocrworkdll.dll" (ByVal imgpath As String, ByVal dstpath As String) As Integer
    Public Declare Function DeinitOcrFun Lib "ocrworkdll.dll" () As Integer
    ''' <summary>
    ''' The ocrdoc functions take paths as IntPtr, so the caller must place the text in unmanaged
    ''' memory itself and free it after the call. The brackets around type are needed because Type
    ''' is a Visual Basic keyword.
    ''' </summary>
    Public Declare Function initOcr Lib "ocrdoc.dll" (ByVal strPath As IntPtr) As Integer
    Public Declare Function getOccrData Lib "ocrdoc.dll" (ByVal imagepath As IntPtr, ByVal [type] As Integer, ByVal savepath As IntPtr) As Integer
    Public Declare Function deInitOcr Lib "ocrdoc.dll" () As Integer
    Public Declare Function fnReadQrcodeDll Lib "ReadQrcodeDll.dll" () As Integer
    ''' <summary>
    ''' For a String return, the marshaler copies the native ANSI text and then releases the
    ''' returned pointer with CoTaskMemFree. The native side must therefore return memory allocated
    ''' in a way that call can free.
    ''' </summary>
    Public Declare Function getTest Lib "ReadQrcodeDll.dll" (ByVal data() As Byte) As String
    Public Declare Function GetQrcode Lib "ReadQrcodeDll.dll" (ByVal imgptr As IntPtr, ByVal ww As Integer, ByVal hh As Integer) As String

    ''' <summary>
    ''' &amp;H10 is the Win32 WM_CLOSE message number, which asks a window to close as if the user
    ''' had clicked its close box.
    ''' </summary>
    Const WM_CLOSE As Integer = &H10 '关闭窗体

    ''' <summary>
    ''' A delegate passed to native code turns into a function pointer the garbage collector does
    ''' not track. Holding the delegate in a field keeps it alive. If only a local held it, it could
    ''' be collected while the camera or key hook still calls it.
    ''' </summary>
    Dim callback As CamCallFunc
    Dim callback2 As CamCallFunc
    Dim keycallbak As KeyCallFunc
    ''' <summary>
    ''' IntPtr fields hold raw addresses. Nothing managed keeps the memory behind them alive or
    ''' frees it, so whoever allocates that memory also decides when it becomes invalid.
    ''' </summary>
    Dim bufo As IntPtr

    Dim CMP_SRC As Byte()
    Dim CMP_BUF As Byte()

    Dim bufo2 As IntPtr
    Public myMainCam As mainCam '定义主摄像头对象
    Public mWaterMark As Mywatermark '定义水印
    Dim mySecCam As secondCam '定义副摄像头
    Public 曝光默认值 As Integer  '曝光默认值
    Dim 亮度默认值 As Integer  '亮度默认值
    Public 曝光最小值 As Integer  '曝光最小值
    Public 曝光最大值 As Integer  '曝光最大值

    ''' <summary>
    ''' Arrays declared with empty parentheses stay Nothing until they are ReDim'd or assigned.
    ''' Indexing one before that throws NullReferenceException.
    ''' </summary>
    Dim mImgWidth() As Integer '每个摄像头的宽度信息
    Dim mImgHeight() As Integer  '每个摄像头的高度信息


    Dim sImgWidth() As Integer '第二个每个摄像头的宽度信息
    Dim sImgHeight() As Integer  '第二个每个摄像头的高度信息
    ''' <summary>
    ''' A Bitmap holds unmanaged GDI+ memory that is released only by Dispose or finalization.
    ''' Assigning a new image to one of these fields leaves the previous image alive until then.
    ''' </summary>
    Dim CAM1_img As Bitmap '摄像头拍摄图片
    Dim takePhotoCount As Integer 'CAM1的编号 
    Dim oneBmp As Bitmap '拼图一个图片 
    Dim twoBmp As Bitmap '拼图二个图片 
    Dim threeBmp As Bitmap '拼图三个图片 ;
    Dim fourBmp As Bitmap '拼图四个图片 ;
    Dim myCursor As Cursor

    '-------------------------------------------------------------------------客户需求
    Dim jiupian_buf_tmp() As Byte

    ''' <summary>
    ''' Int32 and Integer are the same type, so these fields mix freely with the Integer fields
    ''' below.
    ''' </summary>
    Dim x_min As Int32 'Xmin
    Dim x_max As Int32 'xmax
    Dim y_min As Int32 'ymin
    Dim y_max As Int32 'ymax
    ''' <summary>
    ''' This is a Double, so fractional angles are kept without rounding.
    ''' </summary>
    Dim 角度 As Double



    Dim last_w As Int32 'old width
    Dim last_h As Int32 'old height


    Dim BarString As String '条码字符串 


    Dim h_dpi As Integer ' 水平分辨率
    Dim v_dpi As Integer '垂直分辨率

    Dim BarCodeStr As String

    '----------------------------------------------------------------------------------合并
    Dim grDest As Graphics
    Dim grSrc As Graphics

    '多页PDF文件路径列表
    Dim multiPDFpath As String '合并后的
    Dim ScanFormTop As Int32 '上一次位置
    Dim ScanFormLeft As Int32
    Dim ScanFormWidth As Int32
    Dim ScanFormHeight As Int32
    Public Config As configObject


    ''' <summary>
    ''' In Visual Basic, As applies to every name in the list, so all four fields are Int32 and
    ''' start at zero.
    ''' </summary>
    Dim A_x0, A_y0, A_x1, A_y1 As Int32
    Dim rcSel As Rectangle
    Dim ImgBounds As Rectangle  '显示图片区
    Dim AreaPen As Pen '画笔
    Dim WorkImg As Bitmap


    Dim oldFilenName As String '旧的名字
    Dim newFilenName As String '新的名字
    Dim mIndex As Int32 '改名的索引
    Dim renameFolder As String '重命名目录
    Dim secIMG As Bitmap

    Dim Lx As Integer
    Dim Ly As Integer

    Dim ImgWidth As Int32 '图片宽度
    Dim ImgHeight As Int32 '图片高度
    ''' <summary>
    ''' As an Integer this factor can only take whole values. A computation such as 3 / 2 assigned
    ''' here is rounded, to 2.
    ''' </summary>
    Dim 放大倍数 As Integer '放大倍数
    Dim RoateCount As Integer
    Dim 图片起始X As Integer
    Dim 图片起始Y As Integer
    Dim 图片宽度 As Integer
    Dim 图片高度 As Integer

    ''' <summary>
    ''' A Graphics created from a Bitmap draws into that bitmap. It must be disposed before the
    ''' bitmap is, or later drawing fails.
    ''' </summary>
    Dim bm_All As Bitmap
    Dim gr_All As Graphics
    Dim bm_缓存 As Bitmap

    Dim GetBmp As Bitmap 
    Dim xxptr As IntPtr
    Dim xxptrVideo As IntPtr
    Dim xxptrCatch As IntPtr

    Dim bm As Bitmap

    Dim count As Integer

    Dim mainBuf() As Byte
    Dim insertBuf() As Byte
    Dim quiseBuf() As Byte
    ''' <summary>
    ''' A Point starts at (0, 0), which cannot be told apart from a real position at the origin
    ''' until the field is first set.
    ''' </summary>
    Dim 上次坐标 As Point

    Dim Drag_X As Integer  '第一次按下位置
    Dim Drag_Y As Integer  '第一次按下位置

    Dim dragResize As Integer '变形类型
    ''' <summary>
    ''' Eight rectangles are named for the four sides and four corners. They pair with dragResize
    ''' and the Drag_X and Drag_Y start position.
    ''' </summary>
    Dim top_rec As Rectangle
    Dim TopRight_rec As Rectangle
    Dim Right_rec As Rectangle
    Dim BottomRight_rec As Rectangle
    Dim Bottom_rec As Rectangle
    Dim BottomLeft_rec As Rectangle
    Dim Left_rec As Rectangle
    Dim TopLeft_rec As Rectangle
    Dim frame_num2 As Integer '副摄像头


    '-----------------------------------------------------------------------------联动
    Dim secBuf() As Byte

    Dim transBuf() As Byte


    Dim printpath As String

    ''' <summary>
    ''' A Boolean field starts False, so nothing counts as done previously until the field is set.
    ''' </summary>
    Public 上一次纠边 As Boolean  '是否上一次纠边

    Dim 条码命名 As String   ''比如:中文_pdf
    Dim 当前日期 As String  '比如:20141218 

    ''' <summary>
    ''' The &amp; joins the pieces into one constant string. Each piece except the last ends with a
    ''' space inside its quotes, which keeps the tokens separated. Dropping that space would fuse
    ''' two tokens, such as "1b17033a1b171000". Some tokens, such as 3c4da3e8, appear more than
    ''' once.
    ''' </summary>
    Const 主头所有PID As String = "0c456366 0edc3080 63663370 1b171001 3c4da3e8 3c4da3e8 1b17033a " &
        "1b171000 0ac83370 1b170512 090c5640 3c4d1a2b 01456366 1b1710a3 3c4db3e8 0bda5880 1c4c0100 " &
        "1b171502 00010001 0ac81110 0c456367 0c456368 3c4d1a2b 0bda0230 00cc00bb 0bda5842 59860670 " &
        "1bcf0b15 39032419 41646898 3c4db1f4 0c456369 0c456370 0ac83370 33700ac8 0c456371 0c456372 " &
        "fb086868 0c456373"

    ''' <summary>
    ''' This list contains every token of 主头所有PID, 人脸副头PID and 自动对焦PID. It also adds tokens found in
    ''' none of them, for example 1b176684 and 0c456340.
    ''' </summary>
    Const 所有PID As String = "0c456366 1b176684 0edc3080 63663370 1b171001 3c4da3e8 3c4da3e8 1b170209 1b171000 " &
        "1b176684 0ac83370 1b17033a 090c5640 1b170512 01456366 1b1710a3 3c4db3e8 0bda5880 1b176685 1c4c0100 " &
        "1b171502 0c456340 00010001 0ac81110 2c7f3a50 0c456367 0c456368 3c4d1a2b 1e4e0109 0bda0230 00cc00bb " &
        "0bda5842 59860670 1bcf0b15 39032419 41646898 3c4db1f4 0c456369 0c456370 0ac83370 33700ac8 0c456371 " &
        "0c456372 fb086868 0c456373"

    ''' <summary>
    ''' Of these four tokens, only 0bda0230 also appears in 主头所有PID.
    ''' </summary>
    Const 人脸副头PID As String = "1b170209 2c7f3a50 1b176685 0bda0230"
    ''' <summary>
    ''' All four tokens here also appear in both 主头所有PID and 所有PID.
    ''' </summary>
    Const 自动对焦PID As String = "0bda5880 1c4c0100 1b171502 0c456368"

    Dim lastCamNum As Int32 '最后一个摄像头



    '**********人脸********
    Dim isFaceSDK As Integer
    ''' <summary>
    ''' These are Integer rather than Boolean, so any nonzero value reads as True when one of them
    ''' is used as a condition.
    ''' </summary>
    Dim isFaceSDKOpen As Integer
    Public isFaceCheck As Integer
    Dim faceStartTime As Integer
    Dim bitmapFace As Bitmap

    '********************是否使用了指纹模式的相机*********
    Dim colorCatch As Integer
    Dim colorModel As Integer

    ''' <summary>
    ''' These two fields hold a maximum width and height as whole pixels. Both start at zero until
    ''' assigned.
    ''' </summary>
    Dim maxWidthConnet As Integer   '最大的宽
    Dim maxHeighConnet As Integer  '最大的高

    ''' <summary>
    ''' This group and the 倍数 group below are separate fields with the same four roles. Changing one
    ''' set does not update the other.
    ''' </summary>
    Dim img_w_Catch As Integer  '抠像的宽
    Dim img_h_Catch As Integer  '抠像的高
    Dim startx_Catch As Integer  '抠像的起始宽
    Dim starty_Catch As Integer  '抠像的起始高

    Dim img_w_Catch倍数 As Integer  '抠像的宽
    Dim img_h_Catch倍数 As Integer  '抠像的高
    Dim startx_Catch倍数 As Integer  '抠像的起始宽
    Dim starty_Catch倍数 As Integer  '抠像的起始高

    ''' <summary>
    ''' Both flags start False, so the OCR library counts as neither initialized nor busy until code
    ''' sets them.
    ''' </summary>
    Dim isInitOcr As Boolean
    Dim isOCRworking As Boolean

    Dim invokeDll As DllInvoke.DllInvoke


    '*************************************声音*********************************************
    Private modeCloseWave As CloseWave
    Private modeRecordWave As RecordWave
    Private modehgbenc_init As hgbenc_init
    Private modehgbenc_video As hgbenc_video
    Private modehgbenc_deinit As hgbenc_deinit
    Private modeaudioWork As audioWork
    Private modeinitAudioWork As initAudioWork


    '*******************************************************************************

    '****************声音录像******************
    Public videoPath As String
    Public videoFileName As String


    '******************************************




End Class
