Partial Class RalretraScan
    Inherits System.Windows.Forms.Form

    Dim 副头宽高比 As Double = 1.0
    Dim width12or13 As Integer = 4000
    Dim heigh12or13 As Integer = 3000
    Dim szFeaIDCard(8192) As Byte
    Dim 是否加密 As Boolean = False
    Dim dataFinger(1024) As Byte
    Dim is1200 As Boolean = False
    Dim is1300 As Boolean = False
    Dim is500to800 As Boolean = False
    Dim is500to1000 As Boolean = False
    Dim isFingerModel As Boolean = False
    Dim 是否英语界面启动 As Integer = 0
    Dim PID不加密 As Boolean = False
    Dim CatchImgTypePid As String() = {"0c456371", "0c456372"}
    Dim CatchImgTypePidNum As Integer = 2
    Dim isCatchImg As Boolean = False
    Dim isWaitCatchImg As Boolean = False
    Dim pdfNameStr As String = ""
    Dim isShotOcr As Boolean = False
    Dim isVideoWorking As Boolean = False
    Dim isCanVideo As Boolean = False
    Dim videoWidth As Integer = 0
    Dim videoHeight As Integer = 0
    Dim videoWidthOrignal As Integer = 0
    Dim videoHeightOrignal As Integer = 0
    Dim videoFrame As Integer = 4
    Dim frameIndex As Integer = 0
    Dim tmpViewList As New List(Of ListViewImageList)
    Dim tmpImgList As New List(Of Bitmap)
    Dim rora As Integer = 0
    Dim goflag As Boolean = True
    Dim goflag2 As Boolean = True
    Dim framecount As Integer = 0
    Dim temcount As Integer = 0
    Dim isAutoFocusThrRun As Boolean = True
    Dim FocuCount As Integer = 0
    Dim CcFocuCount As Integer = 0
    Dim isSteady2 As Boolean = False
    Dim SteadyCount2 As Integer = 0
    Dim isOpenMainCam As Boolean = False
    Dim isExistCam As Boolean = False
    Dim allCamCount As Integer = 0
    Dim mergeDire As Integer = 0
    Dim 裁边间隔 As Integer = 4
    Dim return_val(40) As Integer
    Dim return_val2(40) As Integer
    Dim pVal(40) As Integer
    Dim isComboboxchange1 As Boolean = True
    Dim BarCount As Integer = 0
    Dim mergeCount As Integer = 2
    Dim multiPDFCombine As Boolean = False
    Dim thePdfCount As Integer = 0
    Dim hdcDest As IntPtr = IntPtr.Zero
    Dim hdcSrc As IntPtr = IntPtr.Zero
    Dim hBitmap As IntPtr = IntPtr.Zero
    Dim hOldObject As IntPtr = IntPtr.Zero
    Dim pdfPathList As New List(Of String)
    Dim tifPathList As New List(Of String)
    Dim close_state As Integer = 0
    Dim ismax As Boolean = False
    Dim CursorX As Integer = 0
    Dim CursorY As Integer = 0
    Dim CurCount As Integer = 0
    Dim isCut As Boolean = False
    Dim isAreaTakePhoto As Boolean = False
    Dim AreaCount As Integer = 0
    Dim RcDraw As Rectangle = Rectangle.Empty
    Dim shotCount As Integer = 0
    Dim CharIsNormal As Boolean = True
    Dim iscomboboxchang2 As Boolean = True
    Dim isOpenSecCam As Boolean = False
    Dim JoinInMainCam As Integer = 0
    Dim pIsDown As Boolean = False
    Dim changcount2 As Integer = 0
    Dim changcount As Integer = 0
    Dim isChangeMainCam As Boolean = False
    Dim isChangePix As Boolean = False
    Dim pSelecteIndex As Integer = 0
    Dim frame_num As Integer = 0
    Dim 临时文字 As String = ""
    Dim 临时文字时间 As Integer = 0
    Dim 绘图模式 As Integer = 0
    Dim isGetBmp As Boolean = False
    Dim isGetSecBmp As Boolean = False
    Dim re(3) As Integer
    Dim 翻转角度 As Integer = 0
    Dim iScans As Integer = 100
    Dim runone As Boolean = False
    Dim 左键按下 As Boolean = False
    Dim isDragRcDraw As Boolean = False
    Dim point1_rec As Point = New Point()
    Dim point2_rec As Point = New Point()
    Dim isJoinTakePhoto As Boolean = False
    Dim isWiseShoot As Boolean = False
    Dim startWiseShoot As Boolean = False
    Dim vsBuf(23970816) As Byte
    Dim wisecount As Integer = 0
    Dim xxxbuf(8) As Integer
    Dim isljb As Boolean = False
    Dim xcValue As Integer = 10
    Dim RangeValue As Integer = 80
    Dim isSFZshoot As Boolean = False
    Dim print_type As Integer = 3
    Dim isCopy As Boolean = False
    Dim isCopytoprint As Boolean = False

    Public Sub New()
        KeyPreview = True
        InitializeComponent()
    End Sub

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
    Friend WithEvents ToolStripButton录像 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton录像1 As System.Windows.Forms.ToolStripButton
End Class
