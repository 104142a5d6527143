' Groups the value-type records and delegate signatures that the Scan form uses for its settings,
' its two cameras and a video/audio encoder. configObject carries every persisted option in one
' copyable value. mainCam and secondCam hold the size, mode and id of each camera. The four
' private delegates only define call shapes: encoder start, per-frame write, shutdown and audio
' start; the shown code binds none of them.
Partial Public Class Scan
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Being a Structure, assigning a configObject copies every field, so edits to a copy do not
    ''' reach the original; its String fields start as Nothing and its numeric fields as zero.
    ''' </summary>
    Public Structure configObject
        Public 文件格式Index As Integer
        Public 颜色格式Index As Integer
        Public 图像序号 As Integer
        Public 水印内容 As String
        Public 字体Index As Integer
        Public fontsize As Integer
        Public alpa As Integer
        Public angle As Integer
        Public 全屏水印 As Integer
        Public watermarkrowspacing As Integer
        Public 水印颜色选择Index As Integer
        Public 水印偏移X As Integer
        Public 水印偏移Y As Integer
        Public 是否添加时间 As Boolean
        Public secCamTop As Integer
        Public secCamLeft As Integer
        Public 亮度值 As Integer
        Public 曝光值 As Integer
        Public 是否自动曝光 As Boolean
        ''' <summary>
        ''' Held as Byte, so any value stored here must fit in 0 to 255.
        ''' </summary>
        Public 命名方式 As Byte
        Public 命名规则 As String
        Public 命名后缀 As String
        Public 是否纠偏 As Boolean
        Public 图像质量 As Integer
        Public 是否多图裁剪 As Boolean
        Public isDelBackCol As Boolean
        Public ResolutionStr As String
        Public RotateDir As Integer
        Public isQrCheck As Integer
        Public PrintType As Integer
        Public isAddMark As Integer
        Public isCheckDir As Integer
        Public PdfEncrypt As Integer
        Public addSound As Integer
        Public 身份证间距 As Integer
        Public 手动合并间隔 As Integer
        Public XDPI As Integer
        Public YDPI As Integer
        Public 是否黑边补白 As Integer
        Public 是否去灰 As Integer
        Public 语言选择 As Integer
        Public 是否插值 As Integer
        Public isE1000 As Integer
        Public isPDFName As Integer
        Public 文件格式OCRIndex As Integer
        Public OCR是否保存图片 As Integer
        Public isMjpg As Integer
        Public ZhanpingIsStart As Integer
        Public ZhanpingIsFinger As Integer
        Public ZhanpingIsQubian As Integer
        Public ZhanpingIsDouble As Integer
        Public ZhanpingFunType As Integer
        Public isSaveICzpbmp As Integer
        Public isMirrorBitmap As Integer
    End Structure

    ''' <summary>
    ''' Both arrays are passed ByVal, but arrays are reference types, so the callee can still write
    ''' into the elements of size() and the caller sees those writes.
    ''' </summary>
    Private Delegate Function hgbenc_init(ByVal file() As Byte, ByVal w As Integer, ByVal h As Integer, ByVal bitrate As Integer, ByVal fps As Integer, ByVal audioHZ As Integer, ByVal audioBPS As Integer, ByVal audioCHN As Integer, ByVal size() As Integer) As Integer
    ''' <summary>
    ''' The frame arrives as a raw pointer with its byte length passed separately from width and
    ''' height, so the caller must keep that memory alive for the whole call.
    ''' </summary>
    Private Delegate Function hgbenc_video(ByVal buf As IntPtr, ByVal width As Integer, ByVal height As Integer, ByVal len As Integer, ByVal frameIndex As Integer) As Integer
    Private Delegate Sub hgbenc_deinit()
    Private Delegate Function initAudioWork() As Integer

    ''' <summary>
    ''' Keeps the current capture size next to its maximum and minimum bounds, so callers can check
    ''' a requested size against the range; until assigned, every field is zero or False.
    ''' </summary>
    Public Structure mainCam
        Public width As Integer
        Public height As Integer
        Public maxWidth As Integer
        Public maxHeight As Integer
        Public minWidth As Integer
        Public minHeight As Integer
        Public id As Integer
        Public videoMode As Integer
        Public supportMode As Integer
        Public isJiuPian As Boolean
        Public isWaterMark As Boolean
        Public 亮度 As Integer
        Public 对比度 As Integer
        Public 曝光 As Integer
        Public 自动曝光 As Integer
    End Structure

    ''' <summary>
    ''' Holds only mode, size and id for the second camera, with no bounds or image adjustments like
    ''' those in mainCam.
    ''' </summary>
    Public Structure secondCam
        Public videoMode As Integer
        Public supportMode As Integer
        Public width As Integer
        Public height As Integer
        Public id As Integer
    End Structure
End Class
