Partial Class Scan
    Inherits System.Windows.Forms.Form

    Public Sub New()
        KeyPreview = True
        InitializeComponent()
    End Sub

    Private 副头宽高比 As Double = 1.0R
    Private isqudiseRDDll As Boolean = True
    Private width12or13 As Integer = 4000
    Private heigh12or13 As Integer = 3000
    Friend szFeaIDCard As Byte() = New Byte(8192) {}
    Private 是否加密 As Boolean = False
    Private dataFinger As Byte() = New Byte(1024) {}
    Private is1200 As Boolean = False
    Private is1300 As Boolean = False
    Private is500to800 As Boolean = False
    Private is500to1000 As Boolean = False
    Private is500to1200 As Boolean = False
    Private is500to1300 As Boolean = False
    Private is500to1400 As Boolean = False
    Private is500to1600 As Boolean = False
    Private is500to2000 As Boolean = False
    Private is1300to2000 As Boolean = False
    Private is1300to2200 As Boolean = False
    Private is2400 As Boolean = False
    Private is800to1500 As Boolean = False
    Private is800to1700 As Boolean = False
    Private is800to1800 As Boolean = False
    Private is800to2000 As Boolean = False
    Private is800to2200 As Boolean = False
    Private is800to2500 As Boolean = False
    Private is800to2600 As Boolean = False
    Private is800to3000 As Boolean = False
    Private is200to500 As Boolean = False
    Private is800to1200_sub As Boolean = False
    Private is200to500_sub As Boolean = False
    Private isFingerModel As Boolean = False
    Private 是否英语界面启动 As Integer = 0
    Private PID不加密 As Boolean = False
    Private CatchImgTypePid As String() = {"0c456371", "0c456372"}
    Private CatchImgTypePidNum As Integer = 2
    Private isCatchImg As Boolean = False
    Private isWaitCatchImg As Boolean = False
    Private pdfNameStr As String = ""
    Private isShotOcr As Boolean = False
    Private ocrSavePath As String = ""
    Private ocrImgPath As String = ""
    Private isUseOcrFun As Boolean = False
    Private 身份证号码文件夹 As Boolean = False
    Private isSetCallback As Boolean = False
    Private res1800W As Integer = 4912
    Private res1800H As Integer = 3684
    Private res2400W As Integer = 5680
    Private res2400H As Integer = 4260
    Private isVideoWorking As Boolean = False
    Private isCanVideo As Boolean = False
    Private videoWidth As Integer = 0
    Private videoHeight As Integer = 0
    Private videoWidthOrignal As Integer = 0
    Private videoHeightOrignal As Integer = 0
    Private videoFrame As Integer = 4
    Private frameIndex As Integer = 0
    Private tmpViewList As List(Of ListViewImageList) = New List(Of ListViewImageList)()
    Private tmpImgList As List(Of Bitmap) = New List(Of Bitmap)()
    Private myCamVal As Integer() = New Integer(256) {}
    Private isA3OrA4 As Boolean = False
    Private sizeA3OrA4 As Integer = 0
    Private indexA3OrA4 As Integer = 0
    Private rora As Integer = 0
    Private goflag As Boolean = True
    Private goflag2 As Boolean = True
    Private framecount As Integer = 0
    Private temcount As Integer = 0
    Private isAutoFocusThrRun As Boolean = True
    Private FocuCount As Integer = 0
    Private CcFocuCount As Integer = 0
    Private isSteady2 As Boolean = False
    Private SteadyCount2 As Integer = 0
    Friend isOpenMainCam As Boolean = False
    Private isExistCam As Boolean = False
    Private allCamCount As Integer = 0
    Private mergeDire As Integer = 0
    Private 裁边间隔 As Integer = 4
    Private return_val As Integer() = New Integer(40) {}
    Private return_val2 As Integer() = New Integer(40) {}
    Private pVal As Integer() = New Integer(40) {}
    Private isComboboxchange1 As Boolean = True
    Private BarCount As Integer = 0
    Private mergeCount As Integer = 2
    Private multiPDFCombine As Boolean = False
    Private thePdfCount As Integer = 0
    Private hdcDest As IntPtr = IntPtr.Zero
    Private hdcSrc As IntPtr = IntPtr.Zero
    Private hBitmap As IntPtr = IntPtr.Zero
    Private hOldObject As IntPtr = IntPtr.Zero
    Private pdfPathList As List(Of String) = New List(Of String)()
    Private tifPathList As List(Of String) = New List(Of String)()
    Private close_state As Integer = 0
    Private ismax As Boolean = False
    Private CursorX As Integer = 0
    Private CursorY As Integer = 0
    Private CurCount As Integer = 0
    Private isCut As Boolean = False
    Private isAreaTakePhoto As Boolean = False
    Private AreaCount As Integer = 0
    Private RcDraw As Rectangle = Rectangle.Empty
    Private shotCount As Integer = 0
    Private CharIsNormal As Boolean = True
    Private iscomboboxchang2 As Boolean = True
    Private isOpenSecCam As Boolean = False
    Private JoinInMainCam As Integer = 0
    Private pIsDown As Boolean = False
    Private changcount2 As Integer = 0
    Private changcount As Integer = 0
    Private isChangeMainCam As Boolean = False
    Private isChangePix As Boolean = False
    Private pSelecteIndex As Integer = 0
    Private frame_num As Integer = 0
    Private 临时文字 As String = ""
    Private 临时文字时间 As Integer = 0
    Private 绘图模式 As Integer = 0
    Friend isGetBmp As Boolean = False
    Private isGetSecBmp As Boolean = False
    Private re As Integer() = New Integer(3) {}
    Private 翻转角度 As Integer = 0
    Private iScans As Integer = 100
    Private runone As Boolean = False
    Private 左键按下 As Boolean = False
    Private isDragRcDraw As Boolean = False
    Private point1_rec As Point = Nothing
    Private point2_rec As Point = Nothing
    Private isJoinTakePhoto As Boolean = False
    Friend isWiseShoot As Boolean = False
    Friend startWiseShoot As Boolean = False
    Private vsBuf As Byte() = New Byte(23970816) {}
    Private wisecount As Integer = 0
    Private xxxbuf As Integer() = New Integer(8) {}
    Private isljb As Boolean = False
    Friend xcValue As Integer = 10
    Friend RangeValue As Integer = 80
    Private isSFZshoot As Boolean = False
    Private print_type As Integer = 3
    Private isCopy As Boolean = False
    Private isCopytoprint As Boolean = False

    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents FontDialog1 As System.Windows.Forms.FontDialog
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents CheckBoxQR As System.Windows.Forms.CheckBox
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButton多图 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton单图 As System.Windows.Forms.RadioButton
    Friend WithEvents CheckBox自动纠偏 As System.Windows.Forms.CheckBox
    Friend WithEvents ComboBox主头分辨率 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox主摄像头 As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents GroupBox身份证 As System.Windows.Forms.GroupBox
    Friend WithEvents Label身份证厘米 As System.Windows.Forms.Label
    Friend WithEvents TextBox身份证间距 As System.Windows.Forms.TextBox
    Friend WithEvents Label身份证间隔 As System.Windows.Forms.Label
    Friend WithEvents CheckBox身份证 As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox11 As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButton4 As System.Windows.Forms.RadioButton
    Friend WithEvents TextBox后缀 As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents TextBox命名 As System.Windows.Forms.TextBox
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents CheckBox多页PDF As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox保留素材 As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox7 As System.Windows.Forms.GroupBox
    Friend WithEvents CheckBox图像合并 As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBoxDir As System.Windows.Forms.GroupBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents CheckBox垂直 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox水平 As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBoxPCount As System.Windows.Forms.GroupBox
    Friend WithEvents CheckBoxFour As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxTwo As System.Windows.Forms.CheckBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents RadioButton3 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton5 As System.Windows.Forms.RadioButton
    Friend WithEvents CheckBox上下合并 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox左右合并 As System.Windows.Forms.CheckBox
    Friend WithEvents TextBoxYDPI As System.Windows.Forms.TextBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents TextBoxXDPI As System.Windows.Forms.TextBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents CheckBox黑边补白 As System.Windows.Forms.CheckBox
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents TrackBar副头尺寸 As System.Windows.Forms.TrackBar
    Friend WithEvents CheckBox去灰 As System.Windows.Forms.CheckBox
    Friend WithEvents ComboBox语言 As System.Windows.Forms.ComboBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents ToolStripButton身份证 As System.Windows.Forms.ToolStripButton
End Class
