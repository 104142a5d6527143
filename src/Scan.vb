' Declares the state behind a Windows Forms scanning window: designer-managed controls, camera and
' image buffers, crop and selection geometry, lists of device ids, and native entry points into
' camera, imaging, barcode, OCR, PDF and recording libraries. Image data moves between managed
' Byte arrays, Bitmap objects and unmanaged IntPtr buffers, and each Declare signature fixes which
' of these forms a native routine accepts. Native code calls back into the form through
' CamCallFunc and KeyCallFunc delegates, which are kept in fields so they stay reachable. Device
' categories are stored as strings of space-separated hex ids, and one id can sit in several
' lists.
Option Strict Off
Option Explicit On
Imports System.Threading.Thread
Imports System.IO
Imports System.Drawing.Printing
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Security.Permissions

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Scan
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Friend WithEvents lets handlers bind with Handles clauses. Assigning a different control to
    ''' one of these fields detaches the handlers from the old control and attaches them to the new
    ''' one, so a control replaced at run time must go through its field to keep its events.
    ''' </summary>
    Friend WithEvents ToolStripButton录像 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton录像1 As System.Windows.Forms.ToolStripButton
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
    Friend WithEvents ButtonOCR As System.Windows.Forms.Button
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox18 As System.Windows.Forms.GroupBox
    Friend WithEvents ComboBoxOCR文件类型 As System.Windows.Forms.ComboBox
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents CheckBoxOCR保存图片 As System.Windows.Forms.CheckBox
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents GroupBox19 As System.Windows.Forms.GroupBox
    Friend WithEvents CheckBox_ZhanpingStart As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox_ZhanpingQubian As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox_ZhanpingFinger As System.Windows.Forms.CheckBox
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents CheckBox_FingerDouble As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox_zhanpingBW As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox_zhanpingQuD As System.Windows.Forms.CheckBox
    Friend WithEvents Checkbox镜像拍摄 As System.Windows.Forms.CheckBox
    Friend WithEvents Button_update As System.Windows.Forms.Button

    '主线程回调//函数C#
    Private callback As CamCallFunc

    ''' <summary>
    ''' Like callback, this holds a CamCallFunc, the delegate type that previewDeviceA,
    ''' previewDeviceB and CloseDevice accept. Native code keeps only a function pointer, so the
    ''' delegate must stay referenced by a field for as long as the device may call it. If it isn't,
    ''' the garbage collector can reclaim it and the next callback fails.
    ''' </summary>
    Private callback2 As CamCallFunc

    ''' <summary>
    ''' Holds the KeyCallFunc passed to StartHidFunc, kept in a field for the same reachability
    ''' reason as the camera callbacks.
    ''' </summary>
    Dim keycallbak As KeyCallFunc

    ''' <summary>
    ''' An IntPtr points at memory the garbage collector neither tracks nor frees. Routines such as
    ''' rora0 and catchData take an output pointer like this with no capacity argument, so whoever
    ''' supplies it must size it for everything the routine writes.
    ''' </summary>
    Dim bufo As IntPtr


    Dim CMP_SRC As Byte()
    Dim CMP_BUF As Byte()

    Dim bufo2 As IntPtr

    ''' <summary>
    ''' This is the value of the Win32 WM_CLOSE window message, for use with the SendMessage
    ''' declaration. Because Option Strict is Off, the constant needs no As clause and takes the
    ''' Integer type of its literal.
    ''' </summary>
    Private Const WM_CLOSE = 16

    Public myMainCam As mainCam
    Public mWaterMark As Mywatermark
    Dim mySecCam As secondCam


    ''' <summary>
    ''' CAM_CtlGetA and CAM_ProGetA return min, max, step, default, flag and current value through
    ''' ByRef parameters. These default, minimum and maximum fields have the same shape, so the
    ''' values can be copied across directly.
    ''' </summary>
    Public 曝光默认值 As Integer
    Private 亮度默认值 As Integer

    Public 曝光最小值 As Integer
    Public 曝光最大值 As Integer

    ''' <summary>
    ''' These arrays are declared without bounds, so each one is Nothing until it is assigned.
    ''' Indexing one before then throws a NullReferenceException. sImgHeight, which pairs with
    ''' sImgWidth, is declared separately a few lines below.
    ''' </summary>
    Dim mImgWidth As Integer()
    Dim mImgHeight As Integer()
    Dim sImgWidth As Integer()
    Dim maxWidth_sub As Integer
    Dim maxHeight_sub As Integer

    Dim sImgHeight As Integer()
    ''' <summary>
    ''' Each Bitmap field owns a GDI+ handle. Replacing the field without calling Dispose on the old
    ''' value leaves that handle alive until finalization, which adds up quickly with
    ''' full-resolution camera frames.
    ''' </summary>
    Dim CAM1_img As Bitmap
    Dim takePhotoCount As Integer
    Dim oneBmp As Bitmap
    Dim twoBmp As Bitmap
    Dim threeBmp As Bitmap
    Dim fourBmp As Bitmap

    Dim myCursor As System.Windows.Forms.Cursor

    '裁边修改
    Dim jiupian_buf_tmp As [Byte]()
    ''' <summary>
    ''' Together these bound an axis-aligned box. Width and height are differences of its limits:
    ''' x_min 100 and x_max 900 give a span of 800.
    ''' </summary>
    Dim x_min As Integer
    Dim x_max As Integer
    Dim y_min As Integer
    Dim y_max As Integer
    Dim 角度 As Double

    '裁边修改
    Dim last_w As Integer
    Dim last_h As Integer

    Dim BarString As String

    ''' <summary>
    ''' The horizontal and vertical resolutions are kept as separate fields, so the two can differ.
    ''' </summary>
    Dim h_dpi As Integer
    Dim v_dpi As Integer

    Dim BarCodeStr As String

    ''' <summary>
    ''' A Graphics object also wraps native resources. When one draws into a Bitmap, it must be
    ''' disposed before or together with that bitmap, never after it.
    ''' </summary>
    Private grDest As System.Drawing.Graphics
    Private grSrc As System.Drawing.Graphics

    Private multiPDFpath As String


    Private ScanFormTop As Integer
    Private ScanFormLeft As Integer
    Private ScanFormWidth As Integer
    Private ScanFormHeight As Integer

    Public Config As configObject

    '区域拍照相关

    Private A_x0 As Integer
    Private A_y0 As Integer
    Private A_x1 As Integer
    Private A_y1 As Integer

    ''' <summary>
    ''' rcSel and ImgBounds are value-type Rectangles, so assigning one copies it. AreaPen and
    ''' WorkImg are disposable GDI+ objects, and replacing them carries the same release rule as the
    ''' Bitmap fields.
    ''' </summary>
    Private rcSel As Rectangle
    Private ImgBounds As Rectangle
    Private AreaPen As Pen
    Private WorkImg As Bitmap
    '***************************
    '图片累计数

    Private oldFilenName As String
    Private newFilenName As String
    Dim mIndex As Integer

    Dim renameFolder As String

    Dim secIMG As Bitmap

    Private Lx As Integer
    Private Ly As Integer

    Private ImgWidth As Integer
    Private ImgHeight As Integer

    Private 放大倍数 As Integer

    Private RoateCount As Integer

    Private 图片起始X As Integer
    Private 图片起始Y As Integer
    Private 图片宽度 As Integer
    Private 图片高度 As Integer

    ''' <summary>
    ''' bm_All and gr_All form a bitmap and graphics pair of the kind Graphics.FromImage produces.
    ''' Any such Graphics must be disposed before its Bitmap is.
    ''' </summary>
    Private bm_All As Bitmap
    Private gr_All As Graphics
    Private bm_缓存 As Bitmap

    Private GetBmp As Bitmap

    Public xxptr As IntPtr
    Public xxptrVideo As IntPtr
    Public xxptrCatch As IntPtr

    Public bm As Bitmap
    Dim count As Integer

    ''' <summary>
    ''' These are public Byte arrays, so other classes can read or replace them. A native routine
    ''' given one of them writes straight into it, because a ByVal Byte() in a Declare is pinned and
    ''' passed as a pointer to its first element.
    ''' </summary>
    Public mainBuf As [Byte]()
    Public insertBuf As [Byte]()
    Public insertBuf_sub As Byte()
    Public quiseBuf As Byte()


    '移动图像相关
    Private 上次坐标 As Point
    '***************************


    Private Drag_X As Integer
    Private Drag_Y As Integer
    Private dragResize As Integer

    '上左右下四边小方块
    Private top_rec As Rectangle
    ''' <summary>
    ''' Together with top_rec, these are eight Rectangle fields declared clockwise from the top
    ''' edge: four edge squares and four corner squares.
    ''' </summary>
    Private TopRight_rec As Rectangle
    Private Right_rec As Rectangle
    Private BottomRight_rec As Rectangle
    Private Bottom_rec As Rectangle
    Private BottomLeft_rec As Rectangle
    Private Left_rec As Rectangle
    Private TopLeft_rec As Rectangle

    '手动裁边绘图点
    '***************************

    Private frame_num2 As Integer

    Dim secBuf As Byte()

    Dim transBuf As [Byte]()

    Private printpath As String

    Public 上一次纠边 As Boolean


    Dim 条码命名 As String
    Dim 当前日期 As String

    '主头PID（三种，有两种视频PID，拍照PID，认证用PID）
    Const 主头所有PID As String = "0c456366 0edc3080 63663370 1b171001 3c4da3e8 3c4da3e8 1b17033a 1b171000 1b170512 090c5640 3c4d1a2b 01456366 1b1710a3 3c4db3e8 0bda5880 1c4c0100 1b171502 00010001 0ac81110 0c456367 0c456368 0c456378 3c4d1a2b 0bda0230 00cc00bb 0bda5842 59860670 1bcf0b15 3c4db1f4 0c456369 0c456370  0c456371 0c456372 0c456373 3c4dc708 1bcf3288 3c4da708 3c4da514 0ac8c498 1e2f9785 32ec048b 0bda5881 1b1e0001 1b173600 1b173300 1b171300 1b176684 1b175500 1b175300 1b171800 1b175600 1b1e0001 0bda5883 2b166689 3c4dc960 0c456379 3c4da4b0 3c40a4b0 34fa0043 34fa0044 34fa0045 34fa0046 34fa004e 34fa0047 34fa0049 34fa004b 34fa004c 34fa004d 34fa004f 34fa0050 34fa0051 34fa0052 34fa0053 0c456374 0c456375 0c456376 0c456377 0c456378 0ac83370 32ec048a 32ec048b 0c450a10 2e5a0d22 3c4da898 3c4d0960 1b1e0103"
    '所有副头PID
    Const 所有PID As String = "0c456366 1b176684 0edc3080 63663370 1b171001 3c4da3e8 3c4da3e8 1b170209 1b171000 1b176684 1b17033a 090c5640 1b170512 01456366 1b1710a3 3c4db3e8 0bda5880 1b176685 1c4c0100 1b171502 0c456340 00010001 0ac81110 2c7f3a50 0c456367 0c456368 3c4d1a2b 1e4e0109 0bda0230 00cc00bb 0bda5842 59860670 1bcf0b15 3c4db1f4 0c456369 0c456370 0c456371 0c456372 0c456373 3c4dc708 fb086868 1bcf3288 04f2b32c 3c4da708 1e4e012c 3c4da514 1e4e01f4 0ac8c498 1e4e0320 0c453399 1e2f9785 32ec048b 0bda5881 1b1e0001 1b173600 1b173300 1b171000 1b171300 1b176684 1b175500 1b175300 1b171800 1b175600 1b1e0001 0c456378 0bda5883 2b166689 3c4dc960 0c456379 3c4da4b0 3c4da4b0 3c40a4b0 34fa0043 34fa0044 34fa0045 34fa0046 34fa004e 34fa0047 34fa0049 34fa004b 34fa004c 34fa004d 34fa004f 34fa0050 34fa0051 34fa0052 34fa0053 1bcf3399 1e140109 34fa0048 34fa004a 0c456374 0c456375 0c456376 0c456377 0c456378 1b170219 0ac83370 32ec048a 32ec048b 0c450a10 2e5a0d22 0ac83420 3c4da898 3c4d0960 1b1e0103 39032420 39032421 39032422 39032423"

    '人脸副头PID
    Const 人脸副头PID As String = "1b170209 2c7f3a50 1b176685 0bda0230"

    ''' <summary>
    ''' Each id list is a single String of space-separated hex tokens, so a device can match more
    ''' than one category. For example, 0bda5880 appears here, in 自动对焦PID and in 一千三升两千二PID.
    ''' Likewise, 0c456368 is in 主头所有PID, 自动对焦PID and 一千两百万PID, and 39032420 is in both 一千五百万PID and
    ''' 五百升一千三PID.
    ''' </summary>
    Const 高像素PID As String = "0bda5880"


    '自动对焦PID
    Const 自动对焦PID As String = "0bda5880 1c4c0100 1b171502 0c456368"
    '1200万像素PID
    Const 一千两百万PID As String = "0c456367 0c456368 0ac83370 33700ac8 1b1710a3"
    '1300万像素PID
    Const 一千三百万PID As String = "0c456373 0c456371 39032419 41646898 0c456369"
    '1500万像素PID
    Const 一千五百万PID As String = "39032420"
    '1700万像素PID
    Const 一千七百万PID As String = "39032421"
    '1800万像素PID
    Const 一千八百万PID As String = "39032422"
    '2000万像素PID
    Const 两千万PID As String = ""
    '2200万像素PID
    Const 两千二百万PID As String = "0c456378 39032423"

    '2500万像素PID
    Const PID2500 As String = "0c456376 0c456377"

    '2600万像素PID
    Const PID2600 As String = "fb086868"

    '3000万像素PID
    Const PID3000 As String = "0c456379"

    '2400万像素PID
    Const PID2400 As String = "0ac83370 33700ac8"

    '五百升800识别
    Const 五百升八百PID As String = " 39032419 41646898 0c456370 1e4e0320 1b170209 1b176685"

    '五百升1000识别
    Const 五百升一千PID As String = "54545454545454"

    '五百升1200识别
    Const 五百升一千二PID As String = "0c456374"

    '五百升1300识别
    Const 五百升一千三PID As String = "39032420"

    '五百升1400识别
    Const 五百升一千四PID As String = ""

    '五百升1600识别
    Const 五百升一千六PID As String = ""

    '五百升2000识别
    Const 五百升两千PID As String = "0c456373 0c456375"

    '1300升2000识别
    Const 一千三升两千PID As String = "0bda5881"


    '1300升2200识别
    Const 一千三升两千二PID As String = "0bda5883 0bda5880"

    '800---1200副头PID
    Const PID_800to1200_sub As String = "0c456367"

    '200到500副头PID
    Const PID_200to500_sub As String = "1b170219"


    '芯片可以使用USB抓取全分辨率图像PID

    Private lastCamNum As Integer
    ''' <summary>
    ''' These flags are Integers rather than Booleans, so they can carry values other than two
    ''' states. A field not yet assigned reads as 0.
    ''' </summary>
    Private isFaceSDK As Integer
    Private isFaceSDKOpen As Integer
    Public isFaceCheck As Integer
    Private faceStartTime As Integer
    Private bitmapFace As Bitmap

    ''' <summary>
    ''' The data() output buffer is passed without a capacity, so it must be allocated large enough
    ''' for the longest text the library can write. The return value is the only other result.
    ''' </summary>
    Public Declare Function BarCodeRead Lib "ReadBarCode.dll" (ByVal img_data() As Byte, ByVal ww As Integer, ByVal hh As Integer, ByVal data() As Byte) As Integer
    ''' <summary>
    ''' rs() is an Integer array passed as a pinned pointer, so the native routine returns extra
    ''' results by writing into it. It must be allocated with enough elements before the call.
    ''' </summary>
    Public Declare Function biankuang Lib "ToBlankWhite.dll" (ByVal buf As Byte(), ByVal w As Integer, ByVal h As Integer, ByVal gate As Integer, ByVal range As Integer, ByVal rs() As Integer) As Integer
    ''' <summary>
    ''' Standard GDI order for off-screen copies: CreateCompatibleDC, CreateCompatibleBitmap, then
    ''' SelectObject, keeping the object it returns. Next comes BitBlt, then selecting the old
    ''' object back, then DeleteObject on the bitmap and DeleteDC. Deleting a bitmap while it is
    ''' still selected into a DC fails and leaks it.
    ''' </summary>
    Public Declare Function BitBlt Lib "Gdi32.dll" (ByVal hdcDest As IntPtr, ByVal nXDest As Integer, ByVal nYDest As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer, ByVal hdcSrc As IntPtr, ByVal nXSrc As Integer, ByVal nYSrc As Integer, ByVal dwRop As Integer) As Boolean


    '*************
    Public Declare Function CAM_CtlGetA Lib "KHCAPDLLscan.dll" (ByVal id As Integer, ByRef min As Integer, ByRef max As Integer, ByRef ste As Integer, ByRef def As Integer, ByRef flag As Integer, ByRef val As Integer) As Integer
    Public Declare Function CAM_CtlSetA Lib "KHCAPDLLscan.dll" (ByVal id As Integer, ByVal val As Integer, ByVal flag As Integer) As Integer
    Public Declare Function CAM_CtlSetB Lib "KHCAPDLLscan.dll" (ByVal id As Integer, ByVal val As Integer, ByVal flag As Integer) As Integer
    ''' <summary>
    ''' format() and path() are filled by native code, and neither carries a length, so both must be
    ''' pre-sized by the caller.
    ''' </summary>
    Public Declare Function CAM_EnumFormat Lib "KHCAPDLLscan.dll" (ByVal id As Integer, ByVal format() As Integer, ByVal path() As Byte) As Integer
    Public Declare Function CAM_GetDevCount Lib "KHCAPDLLscan.dll" () As Integer
    Public Declare Function CAM_GetDevNUM Lib "KHCAPDLLscan.dll" (ByVal path() As Byte) As Integer
    Public Declare Function CAM_GetDevPID Lib "KHCAPDLLscan.dll" (ByVal id As Integer, ByVal path() As Byte) As Integer
    Public Declare Function CAM_ProGetA Lib "KHCAPDLLscan.dll" (ByVal id As Integer, ByRef min As Integer, ByRef max As Integer, ByRef ste As Integer, ByRef def As Integer, ByRef flag As Integer, ByRef val As Integer) As Integer
    Public Declare Function CAM_ProSetA Lib "KHCAPDLLscan.dll" (ByVal id As Integer, ByVal val As Integer, ByVal flag As Integer) As Integer
    Public Declare Function CAM_showDLGA Lib "KHCAPDLLscan.dll" () As Integer
    Public Declare Function CAM_showDLGB Lib "KHCAPDLLscan.dll" () As Integer
    Public Declare Function CAMAPI_CameraCount Lib "scancap2.dll" () As Integer
    ''' <summary>
    ''' Unlike most declarations here, this one passes nBufferSize, so the native side can stop at
    ''' the array's capacity. The value passed should match sName's actual length.
    ''' </summary>
    Public Declare Function CAMAPI_CameraName Lib "scancap2.dll" (ByVal nCamID As Integer, ByVal sName() As Byte, ByVal nBufferSize As Integer) As Integer


    ''' <summary>
    ''' These routines take only the source pointer and its size, so any result lands in that same
    ''' buffer. The image is altered in place, and the caller has to keep a copy if the original is
    ''' needed.
    ''' </summary>
    Public Declare Sub hgb_qudise Lib "jiupian.dll" (ByVal ptr As IntPtr, ByVal w As Integer, ByVal h As Integer, ByVal gate1 As Integer, ByVal gate2 As Integer, ByVal gate3 As Integer)
    Public Declare Sub hgb_qudise2 Lib "jiupian.dll" (ByVal ptr As IntPtr, ByVal w As Integer, ByVal h As Integer, ByVal gate1 As Integer, ByVal gate2 As Integer, ByVal gate3 As Integer, ByVal rr As Integer)

    Public Declare Sub hgb_qudise2RD Lib "qudiseRD.dll" (ByVal ptr As IntPtr, ByVal w As Integer, ByVal h As Integer, ByVal gate1 As Integer, ByVal gate2 As Integer, ByVal gate3 As Integer, ByVal rr As Integer)

    ''' <summary>
    ''' src and des are separate unmanaged buffers of the same w by h image, and des must be
    ''' allocated before the call.
    ''' </summary>
    Public Declare Function qudiseData Lib "mydll.dll" (ByVal src As IntPtr, ByVal des As IntPtr, ByVal w As Integer, ByVal h As Integer) As Integer

    Public Declare Function quMadian Lib "mydll.dll" (ByVal data As IntPtr, ByVal w As Integer, ByVal h As Integer) As Integer

    ''' <summary>
    ''' w, h, x and y describe a region inside a frame of videoW by videoH, with bufo as its
    ''' destination. A region that runs past the frame has no size check in this signature.
    ''' </summary>
    Public Declare Function catchData Lib "mydll.dll" (ByVal bufi As IntPtr, ByVal bufo As IntPtr, ByVal w As Integer, ByVal h As Integer, ByVal x As Integer, ByVal y As Integer, ByVal videoW As Integer, ByVal videoH As Integer) As Integer

    ''' <summary>
    ''' The two input frames share one width and height, so both must have the same dimensions as
    ''' each other and as the output buffer.
    ''' </summary>
    Public Declare Function getvideoDataDouble Lib "mydll.dll" (ByVal bufFirst As IntPtr, ByVal bufSecond As IntPtr, ByVal w As Integer, ByVal h As Integer, ByVal bufo As IntPtr) As Integer

    Public Declare Function controlLed Lib "mydll.dll" (ByVal camid As Integer, ByVal type As Integer) As Integer
    Public Declare Function CheckPaper Lib "ImageBinarization.dll" (ByVal img_data() As Byte, ByVal ww As Integer, ByVal hh As Integer) As Integer
    ''' <summary>
    ''' CloseDevice also takes a CamCallFunc, so the delegate has to stay reachable until the device
    ''' is closed, not only while it is previewing.
    ''' </summary>
    Public Declare Function CloseDevice Lib "KHCAPDLLscan.dll" (ByVal id As Integer, ByVal isJpg As Integer, ByVal ww As Integer, ByVal hh As Integer, ByVal callback As CamCallFunc) As Integer
    Public Declare Function CloseDeviceA Lib "KHCAPDLLscan.dll" () As Integer
    Public Declare Function CloseDeviceB Lib "KHCAPDLLscan.dll" () As Integer
    Public Declare Function ColorToGray Lib "ToBlankWhite.dll" (ByVal ptr As IntPtr, ByVal buf2 As Byte(), ByVal w As Integer, ByVal h As Integer) As Integer
    ''' <summary>
    ''' Both arrays share one width and height, so the two images compared must have identical
    ''' dimensions.
    ''' </summary>
    Public Declare Function CompareBuf Lib "ToBlankWhite.dll" (ByVal buf1 As Byte(), ByVal buf2 As Byte(), ByVal w As Integer, ByVal h As Integer, ByVal range1 As Integer, ByVal range2 As Integer) As Integer
    Public Declare Function CompareBuf2 Lib "ToBlankWhite.dll" (ByVal buf1 As Byte(), ByVal buf2 As Byte(), ByVal w As Integer, ByVal h As Integer, ByVal range1 As Integer, ByVal range2 As Integer) As Integer
    Public Declare Function CreateCompatibleBitmap Lib "Gdi32.dll" (ByVal dc As IntPtr, ByVal w As Integer, ByVal h As Integer) As IntPtr
    Public Declare Function CreateCompatibleDC Lib "Gdi32.dll" (ByVal dc As IntPtr) As IntPtr
    Public Declare Function CreateDC Lib "Gdi32.dll" (ByRef lpszDriver As String, ByRef lpszDevice As String, ByRef lpszOutput As String, ByVal lpInitData As IntPtr) As IntPtr
    Public Declare Function DelBackColor Lib "ImageBinarization.dll" (ByVal path() As Byte) As Integer
    Public Declare Function DelBackColor2 Lib "ImageBinarization.dll" (ByVal path() As Byte, ByVal ww As Integer, ByVal hh As Integer) As Integer
    Public Declare Function DeleteDC Lib "gdi32.dll" (ByVal hdc As IntPtr) As IntPtr
    Public Declare Function DeleteObject Lib "gdi32.dll" (ByVal bmp As IntPtr) As IntPtr
    Public Declare Function fin_audio Lib "HGB_record.dll" (ByVal audio_id As Integer, ByVal dev_Name() As Byte) As Integer
    ''' <summary>
    ''' Declare Auto selects the ANSI or Unicode export of FindWindow by platform. Most other string
    ''' declarations here have no charset modifier and so marshal strings as ANSI.
    ''' </summary>
    Private Declare Auto Function FindWindow Lib "user32" (ByRef lpClassName As String, ByRef lpWindowName As String) As Integer
    Public Declare Function get_average Lib "ToBlankWhite.dll" (ByVal buf As Byte(), ByVal w As Integer, ByVal h As Integer) As Integer
    ''' <summary>
    ''' getbuf is declared twice from two different libraries, and Visual Basic picks one by
    ''' argument list. A call with (Byte(), IntPtr, Integer, Integer) binds to ToBlankWhite.dll,
    ''' while a single Integer binds to KHCAPDLLscan.dll and returns an IntPtr.
    ''' </summary>
    Public Declare Function getbuf Lib "ToBlankWhite.dll" (ByVal buf As Byte(), ByVal ptr As IntPtr, ByVal w As Integer, ByVal h As Integer) As Integer
    Public Declare Function getbuf Lib "KHCAPDLLscan.dll" (ByVal size As Integer) As IntPtr
    ''' <summary>
    ''' getbuf2 is overloaded the same way: two Byte arrays with a size reach ToBlankWhite.dll, and
    ''' a single Integer size reaches KHCAPDLLscan.dll.
    ''' </summary>
    Public Declare Function getbuf2 Lib "ToBlankWhite.dll" (ByVal buf As Byte(), ByVal buf2 As Byte(), ByVal w As Integer, ByVal h As Integer) As Integer
    Public Declare Function getbuf2 Lib "KHCAPDLLscan.dll" (ByVal size As Integer) As IntPtr
    Public Declare Function GetDirectionFromBMP Lib "TestDll.dll" (ByVal data() As Byte) As Integer
    Private Declare Function GetDriveType Lib "kernel32" (ByRef nDrive As String) As Long
    ''' <summary>
    ''' The Alias picks the ANSI export, and the LPStr attributes pass those arguments as
    ''' null-terminated ANSI strings. lpReturnedString has no attribute and uses the Declare
    ''' default, and nSize tells the API how many characters that buffer can take.
    ''' </summary>
    Public Declare Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileStringA" (<Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.LPStr)> ByVal lpApplicationName As String, <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.LPStr)> ByVal lpKeyName As String, <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.LPStr)> ByVal lpDefault As String, ByVal lpReturnedString As String, ByVal nSize As Integer, <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.LPStr)> ByVal lpFileName As String) As Integer
    Public Declare Function WritePrivateProfileString Lib "kernel32" Alias "WritePrivateProfileStringA" (<Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.LPStr)> ByVal lpApplicationName As String, <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.LPStr)> ByVal lpKeyName As String, <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.LPStr)> ByVal lpString As String, <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.LPStr)> ByVal lpFileName As String) As Long
    Public Declare Function getptr Lib "ToBlankWhite.dll" (ByVal status As Byte()) As IntPtr
    ''' <summary>
    ''' This returns milliseconds since system start as a 32-bit value, which wraps. Held in an
    ''' Integer, it turns negative once it passes Integer.MaxValue, after about 24.8 days of uptime.
    ''' </summary>
    Public Declare Function GetTickCount Lib "kernel32.dll" () As Integer
    ''' <summary>
    ''' Two sizes are passed: w by h for the image at ptr and w2 by h2 for obuf. Each buffer must
    ''' match the size given for it.
    ''' </summary>
    Public Declare Function ImageInsert Lib "ImageBinarization.dll" (ByVal ptr As IntPtr, ByVal obuf As Byte(), ByVal w As Integer, ByVal h As Integer, ByVal w2 As Integer, ByVal h2 As Integer) As Integer
    Public Declare Function initdll Lib "KHCAPDLLscan.dll" () As Integer
    Public Declare Function insert_200to300 Lib "ToBlankWhite.dll" (ByVal ptr As IntPtr, ByVal buf2 As Byte(), ByVal w As Integer, ByVal h As Integer, ByVal dir As Integer) As Integer
    Public Declare Function insert_800to1000 Lib "ToBlankWhite.dll" (ByVal ptr As IntPtr, ByVal buf2 As Byte(), ByVal w As Integer, ByVal h As Integer, ByVal dir As Integer) As Integer
    ''' <summary>
    ''' tmp_buf and return_val are pinned managed arrays that the native side writes into.
    ''' return_val must already have room for all the values the routine returns.
    ''' </summary>
    Public Declare Function jiupian5_sub Lib "JiuPianVB.dll" (ByVal buf As IntPtr, ByVal tmp_buf As [Byte](), ByVal return_val As Integer(), ByVal img_w As Integer, ByVal img_h As Integer, ByVal ste As Integer, ByVal gate As Integer, ByVal gate1 As Integer, ByVal gate2 As Integer, ByVal gate3 As Integer) As Integer
    Public Declare Function ManualFocus Lib "ReadNum.dll" () As Boolean
    Public Declare Function mciSendString Lib "winmm.dll" (ByRef lpstrCommand As String, ByRef lpstrReturnString As String, ByVal uReturnLength As Integer, ByVal hwndCallback As Integer) As Integer
    Public Declare Function meanFilter Lib "ToBlankWhite.dll" (ByVal ptr As IntPtr, ByVal dot2 As Byte(), ByVal w As Integer, ByVal h As Integer) As Integer
    Public Declare Function meanFilter2 Lib "ToBlankWhite.dll" (ByVal ptr As IntPtr, ByVal dot2 As Byte(), ByVal w As Integer, ByVal h As Integer) As Integer
    ''' <summary>
    ''' x0, y0, dx and dy select a sub-rectangle of the w by h buffer. For example, x0 10, y0 20, dx
    ''' 100 and dy 50 cover columns 10 to 109 and rows 20 to 69.
    ''' </summary>
    Public Declare Function otsu Lib "ToBlankWhite.dll" (ByVal buf1 As Byte(), ByVal w As Integer, ByVal h As Integer, ByVal x0 As Integer, ByVal y0 As Integer, ByVal dx As Integer, ByVal dy As Integer) As Integer
    ''' <summary>
    ''' PDF names go in as Byte arrays rather than Strings, so the caller chooses the encoding. No
    ''' length accompanies the array, so the end of the name has to be carried inside the bytes.
    ''' </summary>
    Public Declare Function pdf_addPage Lib "PDFDLL.dll" (ByVal name As Byte()) As Integer
    Public Declare Function pdf_init Lib "PDFDLL.dll" () As Integer
    Public Declare Function pdf_save Lib "PDFDLL.dll" (ByVal name As Byte()) As Integer
    ''' <summary>
    ''' The two preview functions have identical signatures for the A and B devices. Each stores the
    ''' callback it is given, so its delegate must outlive the preview.
    ''' </summary>
    Public Declare Function previewDeviceA Lib "KHCAPDLLscan.dll" (ByVal id As Integer, ByVal isJpg As Integer, ByVal ww As Integer, ByVal hh As Integer, ByVal callback As CamCallFunc, ByVal str As Integer) As Integer
    Public Declare Function previewDeviceB Lib "KHCAPDLLscan.dll" (ByVal id As Integer, ByVal isJpg As Integer, ByVal ww As Integer, ByVal hh As Integer, ByVal callback As CamCallFunc, ByVal str As Integer) As Integer
    Public Declare Function StartHidFunc Lib "mydll.dll" (ByVal callback As KeyCallFunc) As Integer

    Public Declare Function QrCodeRead Lib "ReadBarCode.dll" (ByVal img_data() As Byte, ByVal ww As Integer, ByVal hh As Integer, ByVal data() As Byte) As Integer
    ''' <summary>
    ''' This takes an unmanaged image pointer, while BarCodeRead takes a managed Byte array. Pixel
    ''' data can reach the reader without a copy when it already sits in unmanaged memory.
    ''' </summary>
    Public Declare Function ReadBarCodeEx Lib "ReadBarCode.dll" (ByVal imgptr As IntPtr, ByVal ww As Integer, ByVal hh As Integer, ByVal data() As Byte) As Integer

    ''' <summary>
    ''' These rotation routines are Subs with no return value, so a failure can't be detected from
    ''' the call. bufo must be allocated by the caller with room for the whole output image.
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

    Public Declare Function SelectObject Lib "Gdi32.dll" (ByVal dc As IntPtr, ByVal Obj As IntPtr) As IntPtr
    Private Declare Function SendMessage Lib "user32" (ByVal hwnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer
    ''' <summary>
    ''' ShellExecute returns a value greater than 32 on success. Values of 32 or less are error
    ''' codes, so testing for nonzero is not enough.
    ''' </summary>
    Public Declare Function ShellExecute Lib "shell32.dll" Alias "ShellExecuteA" (ByVal hWnd As Integer, <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.LPStr)> ByVal lpOperation As String, <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.LPStr)> ByVal lpFile As String, <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.LPStr)> ByVal lpParameters As String, <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.LPStr)> ByVal lpDirectory As String, ByVal nShowCmd As Integer) As Integer
    ''' <summary>
    ''' Like ReadBarCodeEx, this reads from an unmanaged pointer and writes its text into data()
    ''' without a size limit.
    ''' </summary>
    Public Declare Function skRecogBarcodeImage Lib "BarcodeDll.dll" (ByVal imgptr As IntPtr, ByVal ww As Integer, ByVal hh As Integer, ByVal data() As Byte) As Integer
    Public Declare Function sopt_cap Lib "HGB_record.dll" () As Integer
    ''' <summary>
    ''' out_file is passed as raw bytes with no length, so the file name must carry its own
    ''' terminator inside the array.
    ''' </summary>
    Public Declare Function start_cap Lib "HGB_record.dll" (ByVal audio_id As Integer, ByVal out_file() As Byte) As Integer

    Public Declare Function Subtracting Lib "ToBlankWhite.dll" (ByVal dot() As Byte, ByVal dot2() As Byte, ByVal val1 As Integer, ByVal val2 As Integer, ByVal val3 As Integer) As Integer
    Public Declare Function toBlackWhite Lib "ToBlankWhite.dll" (ByVal buf As Byte(), ByVal w As Integer, ByVal h As Integer, ByVal val As Integer) As Integer

    Public Declare Function toBlackWhite8Bit Lib "ToBlankWhite.dll" (ByVal buf As Byte(), ByVal w As Integer, ByVal h As Integer, ByVal val As Integer) As Integer
    Public Declare Function toGray Lib "ToBlankWhite.dll" (ByVal buf As Byte(), ByVal w As Integer, ByVal h As Integer) As Integer
    ''' <summary>
    ''' toGray8Bit is overloaded within one library: a Byte() call passes a pinned managed array,
    ''' and an IntPtr call passes existing unmanaged memory.
    ''' </summary>
    Public Declare Function toGray8Bit Lib "ToBlankWhite.dll" (ByVal buf As Byte(), ByVal w As Integer, ByVal h As Integer) As Integer
    Public Declare Function toGray8Bit Lib "ToBlankWhite.dll" (ByVal ptr As IntPtr, ByVal w As Integer, ByVal h As Integer) As Integer
    Public Declare Function WiseCheck Lib "ToBlankWhite.dll" (ByVal buf As Byte(), ByVal w As Integer, ByVal h As Integer, ByVal dot As Byte()) As Integer
    '********************************************************


    Public Declare Function BitmapMirrorData Lib "mydll.dll" (ByVal src As System.IntPtr, ByVal ww As Integer, ByVal hh As Integer, ByVal type As Integer) As Integer
    ''' <summary>
    ''' icNo is an output array with no capacity argument, so it must be large enough for the full
    ''' card number.
    ''' </summary>
    Public Declare Function GetBankCardNo Lib "mydll.dll" (ByVal icNo As Byte()) As Integer
    Public Declare Function InitBankCard Lib "mydll.dll" () As Integer
    Public Declare Function UninitBankCard Lib "mydll.dll" () As Integer
    Public Declare Function InitOcrFun Lib "ocrworkdll.dll" () As Integer
    ''' <summary>
    ''' Both paths are ByVal Strings in a Declare without a charset, so they are marshaled as ANSI.
    ''' Characters outside the system code page do not survive the conversion.
    ''' </summary>
    Public Declare Function DiscernOcrFun Lib "ocrworkdll.dll" (ByVal imgpath As String, ByVal dstpath As String) As Integer
    Public Declare Function DeinitOcrFun Lib "ocrworkdll.dll" () As Integer

    ''' <summary>
    ''' The paths are IntPtr here, so the caller converts each string to unmanaged memory, owns that
    ''' memory and must free it after the call.
    ''' </summary>
    Public Declare Function initOcr Lib "ocrdoc.dll" (ByVal strPath As IntPtr) As Integer
    Public Declare Function getOccrData Lib "ocrdoc.dll" (ByVal imagepath As IntPtr, ByVal type As Integer, ByVal savepath As IntPtr) As Integer
    Public Declare Function deInitOcr Lib "ocrdoc.dll" () As Integer


    Public Declare Function fnReadQrcodeDll Lib "ReadQrcodeDll.dll" () As Integer
    ''' <summary>
    ''' A String return is built by the interop marshaler from the native pointer. The marshaler
    ''' then releases that native buffer with CoTaskMemFree.
    ''' </summary>
    Public Declare Function getTest Lib "ReadQrcodeDll.dll" (ByVal data() As Byte) As String
    Public Declare Function GetQrcode Lib "ReadQrcodeDll.dll" (ByVal imgptr As IntPtr, ByVal ww As Integer, ByVal hh As Integer) As String

    Public Declare Function fnqudiseRD Lib "qudiseRD.dll" () As Integer

    Public Declare Function fnZhanPingdll Lib "ZhanPingdll.dll" () As Integer
    ''' <summary>
    ''' All image arguments are file paths, so the images exchanged with this routine pass through
    ''' disk rather than memory buffers.
    ''' </summary>
    Public Declare Function ZhanPingWork Lib "ZhanPingdll.dll" (ByVal srcImg As String, ByVal leftImg As String, ByVal rightImg As String, ByVal bRemoveFinger As Integer, ByVal flag As Integer, ByVal bDouble As Integer, ByVal type As Integer) As Integer

    Dim colorCatch As Integer
    Dim colorModel As Integer

    Private maxWidthConnet As Integer
    Private maxHeighConnet As Integer

    ''' <summary>
    ''' These four hold a width, height and start point in the same order as catchData's w, h, x and
    ''' y parameters. The 倍数 set repeats the same four values.
    ''' </summary>
    Private img_w_Catch As Integer
    Private img_h_Catch As Integer
    Private startx_Catch As Integer
    Private starty_Catch As Integer
    Private img_w_Catch倍数 As Integer
    Private img_h_Catch倍数 As Integer
    Private startx_Catch倍数 As Integer
    Private starty_Catch倍数 As Integer


    ''' <summary>
    ''' Boolean fields start as False, so until they are set the OCR state reads as not initialized
    ''' and not working.
    ''' </summary>
    Private isInitOcr As Boolean


    Private isOCRworking As Boolean

    Dim invokeDll As DllInvoke

    Private modeCloseWave As CloseWave
    Private modeRecordWave As RecordWave
    Private modehgbenc_init As hgbenc_init
    Private modehgbenc_video As hgbenc_video
    Private modehgbenc_deinit As hgbenc_deinit

    Dim modeaudioWork As audioWork
    Dim modeinitAudioWork As initAudioWork
    '************************************

    Public videoPath As String
    Public videoFileName As String

    '区分A3或者A4PID主头（200万及以上 300w 500w）
End Class
