' Loads the scanner form's saved settings from an INI file named RalretraOFFICESET.ini in the
' user's My Documents folder, using the GetPrivateProfileString and WritePrivateProfileString
' calls under the single section "SET". The results go into three places that later code reads:
' the Config object, the mWaterMark watermark settings, and the form's controls. On first run the
' method fills all three with defaults and writes them out. Otherwise it reads each key in turn,
' clamps it, and writes a default back for any key that comes back empty. The watermark text is
' the one exception: it comes from a separate watermark.txt file. Some reads depend on values read
' before them, so the order of the key blocks matters.
Imports NPOI.OpenXml4Net.Exceptions
Imports NPOI.OpenXml4Net.Opc
Imports Spire.Pdf
Imports Spire.Pdf.Graphics
Imports System.IO
Imports Spire.Pdf.Security
Imports System.Drawing.Imaging
Imports NPOI.XSSF.UserModel
Imports NPOI.HSSF.UserModel
Imports NPOI.SS.UserModel

Partial Public Class RalretraScan

    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Loads the settings in RalretraOFFICESET.ini into Config, mWaterMark and the form controls.
    ''' Without the file, it sets defaults and writes every key, and the first write creates the
    ''' file. With the file, each key is read, range-checked and shown, and any key that is missing
    ''' or empty is written back with its default.
    ''' </summary>
    Sub getConfigParameter()
        ' Has two jobs. It is the empty default passed to every read, so a missing key returns
        ' nothing, and it also holds the text form of a value before each write.
        Dim ret As String
        ' Buffer that receives each value. Before every read it is reset and padded with spaces so
        ' the API has room to copy into it.
        Dim sSetString As String = Nothing
        ' Count returned by each GetPrivateProfileString call. Zero means the key is absent or its
        ' value is empty, and every read block uses that single test to choose between parsing the
        ' value and writing a default.
        Dim lSetP As Integer
        Dim szKey, szSection, szFileName As String

        ' The file sits in the per-user Documents folder, so each Windows user has separate
        ' settings. The watermark.txt file read in step 4 lives in the same folder.
        szFileName = System.Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) + "\RalretraOFFICESET.ini"	'文件所有路径+文件名/文件名

        ' A missing file takes the first-run branch, which writes every key. Any later start takes
        ' the read branch, which also repairs keys that were deleted or emptied since the last
        ' run.
        If Not IO.File.Exists(szFileName) Then

            ' This must be set before Config.文件格式Index copies it further down, so the stored
            ' file-format default is whatever index 1 means in the combo. The combo therefore
            ' needs at least two items.
            ComboBox文件类型.SelectedIndex = 1
            '水印内容....初始化
            mWaterMark.水印内容 = "WaterMark"
            ' The mWaterMark defaults are set first because the Config watermark fields below copy
            ' them. That keeps the two objects equal at start.
            mWaterMark.字体Index = 0
            mWaterMark.colorIndex = 0
            mWaterMark.offsetX = 0
            mWaterMark.offsetY = 0
            mWaterMark.isAddTime = False
            mWaterMark.alpa = 255
            mWaterMark.fontsize = 50
            mWaterMark.angle = 0
            mWaterMark.全屏水印 = 0
            mWaterMark.watermarkrowspacing = 0
            'Config设置给默认值
            Config.图像序号 = 0
            ' Copies the combo index chosen above instead of a literal, so the combo and Config
            ' cannot disagree on first run.
            Config.文件格式Index = ComboBox文件类型.SelectedIndex
            Config.颜色格式Index = 0

            Config.水印内容 = mWaterMark.水印内容
            Config.字体Index = mWaterMark.字体Index
            Config.水印颜色选择Index = mWaterMark.colorIndex
            Config.水印偏移X = mWaterMark.offsetX
            Config.水印偏移Y = mWaterMark.offsetY
            Config.angle = mWaterMark.angle
            Config.全屏水印 = mWaterMark.全屏水印
            Config.watermarkrowspacing = mWaterMark.watermarkrowspacing
            Config.是否添加时间 = mWaterMark.isAddTime
            Config.fontsize = mWaterMark.fontsize
            Config.alpa = mWaterMark.alpa
            ' Records Panel11's position at load time as the default second-camera position. The
            ' read branch falls back to the same panel coordinates when these keys are missing.
            Config.secCamTop = Panel11.Top
            Config.secCamLeft = Panel11.Left


            ' Brightness and exposure both start at 100, and auto exposure is on. The read branch
            ' uses the same literals as its fallbacks, so a deleted key returns to these first-run
            ' values.
            Config.亮度值 = 100
            Config.曝光值 = 100
            Config.是否自动曝光 = True
            ' Naming defaults: mode 1, prefix "IMG", suffix "0001". The read branch restores the
            ' same three values when a naming key is missing.
            Config.命名方式 = 1
            Config.命名规则 = "IMG"
            Config.命名后缀 = "0001"
            Config.是否纠偏 = False
            Config.是否多图裁剪 = False
            ' JPEG-style quality default of 80. When the read branch finds a value outside 1 to
            ' 100 it uses 60 instead, so the two defaults differ on purpose in the code paths.
            Config.图像质量 = 80
            ' "0*0" is the resolution text stored when nothing has been chosen. It is written and
            ' read back as plain text with no parsing here.
            Config.ResolutionStr = "0*0"
            Config.RotateDir = 0
            Config.isQrCheck = 0
            ' PrintType starts at 3. The read branch accepts only 2 or 3 and turns any other
            ' number into 3.
            Config.PrintType = 3
            Config.isAddMark = 0
            Config.isCheckDir = 0
            Config.PdfEncrypt = 0

            Config.addSound = 0
            ' Both DPI axes default to 215. The read branch restores 215 only for a missing key
            ' and does not range-check stored values.
            Config.XDPI = 215
            Config.YDPI = 215
            Config.是否黑边补白 = 0
            Config.是否去灰 = 0
            '语言选择
            If 是否英语界面启动 = 2 Then
                ' Maps the startup language flag to the combo index: 2 gives 2, 1 gives 1, and any
                ' other value gives 0. The read branch repeats the same mapping when the language
                ' key is missing.
                Config.语言选择 = 2
            ElseIf 是否英语界面启动 = 1 Then
                Config.语言选择 = 1
            Else
                Config.语言选择 = 0
            End If
            Config.是否插值 = 0
            Config.isE1000 = 0
            Config.isPDFName = 0

            '文件OCR设置
            Config.OCR是否保存图片 = 0
            Config.文件格式OCRIndex = 0
            ' Index 0 matches Config.文件格式OCRIndex set just above, so the OCR combo and Config
            ' start in agreement.
            ComboBoxOCR文件类型.SelectedIndex = 0
            CheckBoxOCR保存图片.Checked = False

            '边缘模式增加多选项 
            ColorCheckBox.Checked = True
            ' Edge mode starts as color only. The same three states are written below as 1, 0, 0
            ' and are kept only on the checkboxes, not in Config.
            GrayCheckBox.Checked = False
            BlackCheckBox.Checked = False


            ' UI按钮设置
            RadioButton单图.Checked = True

            ' Deskew (是否纠偏) starts False, so the multi-image choice and black-border fill are
            ' disabled. The read branch enables these three controls only when deskew is stored as
            ' True.
            RadioButton单图.Enabled = False
            RadioButton多图.Enabled = False
            CheckBox黑边补白.Enabled = False

            ' The language index is used directly as the combo position. Value 2 therefore needs
            ' at least three items in ComboBox语言.
            ComboBox语言.SelectedIndex = Config.语言选择
            '将配置文件信息写入到ini文件中
            '图像序号1
            szSection = "SET"
            ' Every write below follows one pattern: section "SET", a key, and the value as text.
            ' The first write creates the file, so later starts take the read branch.
            szKey = "ImgIndex"
            ret = CStr(Config.图像序号)
            WritePrivateProfileString(szSection, szKey, ret, szFileName)

            '文件格式Index2
            szSection = "SET"
            szKey = "FileIndex"
            ret = CStr(Config.文件格式Index)
            WritePrivateProfileString(szSection, szKey, ret, szFileName)

            '颜色格式Index3
            szSection = "SET"
            szKey = "ColorIndex"
            ret = CStr(Config.颜色格式Index)
            WritePrivateProfileString(szSection, szKey, ret, szFileName)

            '水印内容4
            szSection = "SET"
            szKey = "WaterString"
            ' The watermark text is stored under WaterString here. The read branch never reads
            ' this key; it loads the text from watermark.txt or uses a built-in fallback.
            WritePrivateProfileString(szSection, szKey, Config.水印内容, szFileName)

            '水印字体序号5
            szSection = "SET"
            szKey = "FontIndex"
            ret = CStr(Config.字体Index)
            WritePrivateProfileString(szSection, szKey, ret, szFileName)

            '全屏水印
            szSection = "SET"
            ' Full-screen watermark flag and the row spacing below both start at 0. They are read
            ' back later without any range check.
            szKey = "quanshuiyin"
            ret = CStr(Config.全屏水印)
            WritePrivateProfileString(szSection, szKey, ret, szFileName)
            '水印行间距
            szSection = "SET"
            szKey = "watermarkrowspacing"
            ret = CStr(Config.watermarkrowspacing)
            WritePrivateProfileString(szSection, szKey, ret, szFileName)
            '水印颜色6
            szSection = "SET"
            szKey = "WaterColor"
            ret = CStr(Config.水印颜色选择Index)
            WritePrivateProfileString(szSection, szKey, ret, szFileName)

            '水印X偏移量7
            szSection = "SET"
            szKey = "OffSetX"
            ret = CStr(Config.水印偏移X)
            WritePrivateProfileString(szSection, szKey, ret, szFileName)

            '水印Y偏移量8
            szSection = "SET"
            szKey = "OffSetY"
            ret = CStr(Config.水印偏移Y)
            WritePrivateProfileString(szSection, szKey, ret, szFileName)

            '角度9
            szSection = "SET"
            szKey = "angle"
            ret = CStr(Config.angle)
            WritePrivateProfileString(szSection, szKey, ret, szFileName)

            '10
            szSection = "SET"
            szKey = "FontSize"
            ret = CStr(Config.fontsize)
            WritePrivateProfileString(szSection, szKey, ret, szFileName)

            '10+时间的透明度
            szSection = "SET"
            szKey = "Alpa"
            ret = CStr(Config.alpa)
            WritePrivateProfileString(szSection, szKey, ret, szFileName)

            '分辨率11
            szSection = "SET"
            szKey = "ResolutionStr"
            ' Resolution is already a string, so it is written without CStr. The text must not
            ' contain a space, because reading keeps only the text before the first space.
            WritePrivateProfileString(szSection, szKey, Config.ResolutionStr, szFileName)
            '拨图方向12   需要注意
            szSection = "SET"
            szKey = "RotateDir"
            ret = CStr(Config.RotateDir)
            WritePrivateProfileString(szSection, szKey, ret, szFileName)

            szSection = "SET"
            szKey = "isQrCheck"
            ret = CStr(Config.isQrCheck)
            WritePrivateProfileString(szSection, szKey, ret, szFileName)



            '保存到U盘改成存储类型
            szSection = "SET"
            szKey = "PrintType"
            ret = CStr(Config.PrintType)
            WritePrivateProfileString(szSection, szKey, ret, szFileName)

            '是否打印水印
            szSection = "SET"
            szKey = "isAddMark"
            ret = CStr(Config.isAddMark)
            WritePrivateProfileString(szSection, szKey, ret, szFileName)
            '保存文件格式的功能
            szSection = "SET"
            szKey = "isCheckDir"
            ret = CStr(Config.isCheckDir)
            WritePrivateProfileString(szSection, szKey, ret, szFileName)
            'Pdf 是否加密码
            szSection = "SET"
            szKey = "PdfEncrypt"
            ret = CStr(Config.PdfEncrypt)
            WritePrivateProfileString(szSection, szKey, ret, szFileName)

            'add sound
            szSection = "SET"
            szKey = "addSound"
            ret = CStr(Config.addSound)
            WritePrivateProfileString(szSection, szKey, ret, szFileName)
            '是否添加时间
            szSection = "SET"
            szKey = "IsAddTime"
            ' CStr of a Boolean writes "True" or "False". The read branch looks for the substring
            ' "True", so this round-trips.
            ret = CStr(Config.是否添加时间)
            WritePrivateProfileString(szSection, szKey, ret, szFileName)


            szSection = "SET"
            szKey = "secCamTop"
            ret = CStr(Config.secCamTop)
            WritePrivateProfileString(szSection, szKey, ret, szFileName)

            szSection = "SET"
            szKey = "secCamLeft"
            ret = CStr(Config.secCamLeft)
            WritePrivateProfileString(szSection, szKey, ret, szFileName)

            '亮度值
            szSection = "SET"
            szKey = "brightness"
            ret = CStr(Config.亮度值)
            WritePrivateProfileString(szSection, szKey, ret, szFileName)

            '曝光值
            szSection = "SET"
            szKey = "exposure"
            ret = CStr(Config.曝光值)
            WritePrivateProfileString(szSection, szKey, ret, szFileName)

            '是否自动曝光
            szSection = "SET"
            szKey = "AutoExposure"
            ' Written as "True". On read, any value containing "True" turns auto exposure on and
            ' anything else turns it off.
            ret = CStr(Config.是否自动曝光)
            WritePrivateProfileString(szSection, szKey, ret, szFileName)

            '命名方式
            szSection = "SET"
            szKey = "NameType"
            ret = CStr(Config.命名方式)
            WritePrivateProfileString(szSection, szKey, ret, szFileName)

            '命名规则
            szSection = "SET"
            szKey = "NameRule"
            ' The prefix is written as is. An empty prefix cannot be stored this way because it
            ' would read back as missing; the read branch uses "NULL" for that case.
            WritePrivateProfileString(szSection, szKey, Config.命名规则, szFileName)

            '命名后缀
            szSection = "SET"
            szKey = "NameSuffix"
            WritePrivateProfileString(szSection, szKey, Config.命名后缀, szFileName)

            '是否自动纠偏
            szSection = "SET"
            szKey = "iscorrect"
            ret = CStr(Config.是否纠偏)
            WritePrivateProfileString(szSection, szKey, ret, szFileName)


            '是否去黑边
            szSection = "SET"
            szKey = "ismorecut"
            ret = CStr(Config.是否多图裁剪)
            WritePrivateProfileString(szSection, szKey, ret, szFileName)


            szSection = "SET"
            szKey = "DelBackCol"
            ' This branch never assigns Config.isDelBackCol, so whatever Config already holds is
            ' written here.
            ret = CStr(Config.isDelBackCol)
            WritePrivateProfileString(szSection, szKey, ret, szFileName)

            '图像质量
            szSection = "SET"
            szKey = "ImgQuality"
            ret = CStr(Config.图像质量)
            WritePrivateProfileString(szSection, szKey, ret, szFileName)

            '扫描仪分辨率
            szSection = "SET"
            szKey = "XDPI"
            ret = CStr(Config.XDPI)
            WritePrivateProfileString(szSection, szKey, ret, szFileName)
            'YDPI
            szSection = "SET"
            szKey = "YDPI"
            ret = CStr(Config.YDPI)
            WritePrivateProfileString(szSection, szKey, ret, szFileName)

            '是否黑边补白
            szSection = "SET"
            szKey = "blackToWhite"
            ret = CStr(Config.是否黑边补白)
            WritePrivateProfileString(szSection, szKey, ret, szFileName)

            '是否去灰
            szSection = "SET"
            szKey = "quhui"
            ret = CStr(Config.是否去灰)
            WritePrivateProfileString(szSection, szKey, ret, szFileName)
            '语言选择
            szSection = "SET"
            szKey = "language"
            ' Stores the index computed from the startup language flag. Reading it back sets
            ' ComboBox语言 directly.
            ret = CStr(Config.语言选择)
            WritePrivateProfileString(szSection, szKey, ret, szFileName)

            '文件OCR相关设置
            szSection = "SET"
            szKey = "ocrsave"
            ret = CStr(Config.OCR是否保存图片)
            WritePrivateProfileString(szSection, szKey, ret, szFileName)
            szSection = "SET"
            szKey = "ocrtype"
            ' Both OCR keys store the zero values assigned in the OCR block above.
            ret = CStr(Config.文件格式OCRIndex)
            WritePrivateProfileString(szSection, szKey, ret, szFileName)

            '是否PDF文件名方式
            szSection = "SET"
            szKey = "isPDFName"
            ret = CStr(Config.isPDFName)
            WritePrivateProfileString(szSection, szKey, ret, szFileName)

            szSection = "SET"
            szKey = "ischazhi"
            ret = CStr(Config.是否插值)
            WritePrivateProfileString(szSection, szKey, ret, szFileName)

            szSection = "SET"
            szKey = "isE1000"
            ret = CStr(Config.isE1000)
            WritePrivateProfileString(szSection, szKey, ret, szFileName)

            '边缘模式增加
            szSection = "SET"
            szKey = "colorcheck"
            ' Checkbox states are saved as 1 or 0. On read only a numeric 1 checks a box, and any
            ' other number unchecks it.
            Dim icolorcheck As Integer = 0
            If ColorCheckBox.Checked Then
                icolorcheck = 1
            End If
            ret = CStr(icolorcheck)
            WritePrivateProfileString(szSection, szKey, ret, szFileName)
            szSection = "SET"
            szKey = "graycheck"
            icolorcheck = 0
            If GrayCheckBox.Checked Then
                icolorcheck = 1
            End If
            ret = CStr(icolorcheck)
            WritePrivateProfileString(szSection, szKey, ret, szFileName)
            szSection = "SET"
            szKey = "blackcheck"
            icolorcheck = 0
            If BlackCheckBox.Checked Then
                icolorcheck = 1
            End If
            ret = CStr(icolorcheck)
            WritePrivateProfileString(szSection, szKey, ret, szFileName)

        Else
            '文件存在的情况下，需要把所有的参数都读到并赋值
            ComboBox文件类型.SelectedIndex = 1
            '水印内容....初始化
            mWaterMark.水印内容 = "WaterMark"
            ' The same watermark defaults as the first-run branch. Several missing-key fallbacks
            ' below copy from mWaterMark, so these lines must come before the key reads.
            mWaterMark.字体Index = 0
            mWaterMark.colorIndex = 0
            mWaterMark.offsetX = 0
            mWaterMark.offsetY = 0
            mWaterMark.isAddTime = False
            mWaterMark.alpa = 255
            mWaterMark.fontsize = 50
            mWaterMark.angle = 0
            mWaterMark.全屏水印 = 0
            mWaterMark.watermarkrowspacing = 0
            '1.图像序号
            sSetString = ""
            ' Pads the buffer to 256 spaces. Its length is passed to the call as the capacity, so
            ' a stored value longer than that is cut off by the API.
            sSetString = LSet(sSetString, 256)
            sSetString = LSet(sSetString, 256)
            szKey = "ImgIndex"
            szSection = "SET"
            ret = ""
            ' The empty default in ret means a missing key copies nothing and returns 0, the same
            ' as a key written with an empty value.
            lSetP = GetPrivateProfileString(szSection, szKey, ret, sSetString, sSetString.Length, szFileName)
            If (lSetP <> 0) Then
                ' Keeps only the text before the first space of the padded buffer. This removes
                ' the unused padding, but it also cuts a value with inner spaces: stored "A B"
                ' becomes "A".
                sSetString = Microsoft.VisualBasic.Left(sSetString, InStr(sSetString, Chr(32)) - 1)
                ' Val reads the leading number and ignores trailing text, so "abc" gives 0 and
                ' "7px" gives 7. CInt then rounds, so "3.6" gives 4, and a negative value is
                ' clamped to 0.
                Config.图像序号 = CInt(Val(sSetString))
                '界面赋值给Config
                If Config.图像序号 < 0 Then
                    Config.图像序号 = 0
                End If
            Else
                ' Writing the default back means the next start finds the key and takes the parse
                ' path instead.
                Config.图像序号 = 0
                szSection = "SET"
                szKey = "ImgIndex"
                ret = CStr(Config.图像序号)
                '写入到文件中
                WritePrivateProfileString(szSection, szKey, ret, szFileName)
            End If


            '2、文件格式
            sSetString = ""
            sSetString = LSet(sSetString, 256)
            szKey = "FileIndex"
            szSection = "SET"
            ret = ""
            lSetP = GetPrivateProfileString(szSection, szKey, ret, sSetString, Len(sSetString), szFileName)
            If (lSetP <> 0) Then
                sSetString = Microsoft.VisualBasic.Left(sSetString, InStr(sSetString, Chr(32)) - 1)
                ' A negative stored format becomes 1, not 0, to match the first-run default. The
                ' value goes straight into the combo, so it must also be below the combo's item
                ' count.
                Config.文件格式Index = CInt(Val(sSetString))
                '界面赋值给Config
                If (Config.文件格式Index < 0) Then
                    Config.文件格式Index = 1
                End If
                ComboBox文件类型.SelectedIndex = Config.文件格式Index
            Else
                '写入到配置文件中
                Config.文件格式Index = ComboBox文件类型.SelectedIndex
                szSection = "SET"
                szKey = "FileIndex"
                ret = CStr(Config.文件格式Index)
                WritePrivateProfileString(szSection, szKey, ret, szFileName)
            End If

            '3、颜色格式
            sSetString = ""
            sSetString = LSet(sSetString, 256)
            szKey = "ColorIndex"
            szSection = "SET"
            ret = ""
            lSetP = GetPrivateProfileString(szSection, szKey, ret, sSetString, Len(sSetString), szFileName)
            If (lSetP <> 0) Then
                sSetString = Microsoft.VisualBasic.Left(sSetString, InStr(sSetString, Chr(32)) - 1)
                ' The color format only reaches Config here. No control is updated from it in this
                ' method.
                Config.颜色格式Index = CInt(Val(sSetString))
                '界面赋值给Config
                If (Config.颜色格式Index < 0) Then
                    Config.颜色格式Index = 0
                End If
            Else
                '写入到配置文件中
                Config.颜色格式Index = 0
                szSection = "SET"
                szKey = "ColorIndex"
                ret = CStr(Config.颜色格式Index)
                WritePrivateProfileString(szSection, szKey, ret, szFileName)
            End If


            '4、水印内容 
            Dim waterStr As String = System.Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) + "\" + "watermark.txt"
            If (System.IO.File.Exists(waterStr)) Then
                Config.水印内容 = System.IO.File.ReadAllText(waterStr)
                mWaterMark.水印内容 = Config.水印内容
            Else
                ' The fallback text is a repeated phrase ending in CR LF. It is held in memory
                ' only and is not written to watermark.txt or to the INI file.
                Config.水印内容 = "水印测试      水印测试      水印测试      水印测试      水印测试      水印测试      水印测试      水印测试      水印测试      水印测试      水印测试" + Chr(13) + Chr(10)
                mWaterMark.水印内容 = Config.水印内容
            End If

            '5、水印字体index
            sSetString = ""
            sSetString = LSet(sSetString, 256)
            szKey = "FontIndex"
            szSection = "SET"
            ret = ""
            lSetP = GetPrivateProfileString(szSection, szKey, ret, sSetString, Len(sSetString), szFileName)
            If (lSetP <> 0) Then
                sSetString = Microsoft.VisualBasic.Left(sSetString, InStr(sSetString, Chr(32)) - 1)
                ' A negative font index clamps to 0, and the result is copied into mWaterMark for
                ' the watermark drawing code.
                Config.字体Index = CInt(Val(sSetString))
                '界面赋值给Config
                If (Config.字体Index < 0) Then
                    Config.字体Index = 0
                End If
                mWaterMark.字体Index = Config.字体Index
            Else
                '写入到配置文件中
                Config.字体Index = mWaterMark.字体Index
                szSection = "SET"
                szKey = "FontIndex"
                ret = CStr(Config.字体Index)
                WritePrivateProfileString(szSection, szKey, ret, szFileName)
            End If


            '10、字体大小
            sSetString = ""
            sSetString = LSet(sSetString, 256)
            szKey = "FontSize"
            szSection = "SET"
            ret = ""
            lSetP = GetPrivateProfileString(szSection, szKey, ret, sSetString, Len(sSetString), szFileName)
            If (lSetP <> 0) Then
                sSetString = Microsoft.VisualBasic.Left(sSetString, InStr(sSetString, Chr(32)) - 1)
                ' Any size of 0 or below becomes 20, while a missing key gives the mWaterMark
                ' default of 50. For example, "0" gives 20, "-5" gives 20, and "36" stays 36.
                Config.fontsize = CInt(Val(sSetString))
                '界面赋值给Config
                If (Config.fontsize <= 0) Then
                    Config.fontsize = 20
                End If
                mWaterMark.fontsize = Config.fontsize
            Else
                '写入到配置文件中
                Config.fontsize = mWaterMark.fontsize
                szSection = "SET"
                szKey = "FontSize"
                ret = CStr(Config.fontsize)
                WritePrivateProfileString(szSection, szKey, ret, szFileName)
            End If

            '6、水印颜色选择
            sSetString = ""
            sSetString = LSet(sSetString, 256)
            szKey = "WaterColor"
            szSection = "SET"
            ret = ""
            lSetP = GetPrivateProfileString(szSection, szKey, ret, sSetString, Len(sSetString), szFileName)
            If (lSetP <> 0) Then
                sSetString = Microsoft.VisualBasic.Left(sSetString, InStr(sSetString, Chr(32)) - 1)
                ' A negative color index clamps to 0. No upper bound is applied, so the watermark
                ' code receives any larger index unchanged.
                Config.水印颜色选择Index = CInt(Val(sSetString))
                '界面赋值给Config
                If (Config.水印颜色选择Index < 0) Then
                    Config.水印颜色选择Index = 0
                End If
                mWaterMark.colorIndex = Config.水印颜色选择Index
            Else
                '写入到配置文件中
                Config.水印颜色选择Index = mWaterMark.colorIndex
                szSection = "SET"
                szKey = "WaterColor"
                ret = CStr(Config.水印颜色选择Index)
                WritePrivateProfileString(szSection, szKey, ret, szFileName)
            End If
            '7、水印X偏移量
            sSetString = ""
            sSetString = LSet(sSetString, 256)
            szKey = "OffSetX"
            szSection = "SET"
            ret = ""
            lSetP = GetPrivateProfileString(szSection, szKey, ret, sSetString, Len(sSetString), szFileName)
            If (lSetP <> 0) Then
                sSetString = Microsoft.VisualBasic.Left(sSetString, InStr(sSetString, Chr(32)) - 1)
                ' Watermark offsets are clamped to 0 or more, so the watermark can only be shifted
                ' right and down from its origin. For example, "-10" becomes 0.
                Config.水印偏移X = CInt(Val(sSetString))
                '界面赋值给Config
                If (Config.水印偏移X < 0) Then
                    Config.水印偏移X = 0
                End If
                mWaterMark.offsetX = Config.水印偏移X
            Else
                '写入到配置文件中
                Config.水印偏移X = mWaterMark.offsetX
                szSection = "SET"
                szKey = "OffSetX"
                ret = CStr(Config.水印偏移X)
                WritePrivateProfileString(szSection, szKey, ret, szFileName)
            End If
            '8、水印Y偏移量
            sSetString = ""
            sSetString = LSet(sSetString, 256)
            szKey = "OffSetY"
            szSection = "SET"
            ret = ""
            lSetP = GetPrivateProfileString(szSection, szKey, ret, sSetString, Len(sSetString), szFileName)
            If (lSetP <> 0) Then
                sSetString = Microsoft.VisualBasic.Left(sSetString, InStr(sSetString, Chr(32)) - 1)
                Config.水印偏移Y = CInt(Val(sSetString))
                '界面赋值给Config
                If (Config.水印偏移Y < 0) Then
                    Config.水印偏移Y = 0
                End If
                mWaterMark.offsetY = Config.水印偏移Y
            Else
                '写入到配置文件中
                Config.水印偏移Y = mWaterMark.offsetY
                szSection = "SET"
                szKey = "OffSetY"
                ret = CStr(Config.水印偏移Y)
                WritePrivateProfileString(szSection, szKey, ret, szFileName)
            End If

            '9.角度
            sSetString = ""
            sSetString = LSet(sSetString, 256)
            szKey = "angle"
            szSection = "SET"
            ret = ""
            lSetP = GetPrivateProfileString(szSection, szKey, ret, sSetString, Len(sSetString), szFileName)
            If (lSetP <> 0) Then
                sSetString = Microsoft.VisualBasic.Left(sSetString, InStr(sSetString, Chr(32)) - 1)
                ' A negative angle becomes 0, but there is no upper limit, so a stored "400"
                ' reaches mWaterMark as 400.
                Config.angle = CInt(Val(sSetString))
                '界面赋值给Config
                If (Config.angle < 0) Then
                    Config.angle = 0
                End If
                mWaterMark.angle = Config.angle
            Else
                '写入到配置文件中
                Config.angle = mWaterMark.angle
                szSection = "SET"
                szKey = "angle"
                ret = CStr(Config.angle)
                WritePrivateProfileString(szSection, szKey, ret, szFileName)
            End If
            '10.全屏时之间间隔
            sSetString = ""
            sSetString = LSet(sSetString, 256)
            szKey = "quanshuiyin"
            szSection = "SET"
            ret = ""
            lSetP = GetPrivateProfileString(szSection, szKey, ret, sSetString, Len(sSetString), szFileName)
            If (lSetP <> 0) Then
                sSetString = Microsoft.VisualBasic.Left(sSetString, InStr(sSetString, Chr(32)) - 1)
                ' The full-screen watermark value and the row spacing below are copied with no
                ' clamping, so negative numbers pass through to mWaterMark.
                Config.全屏水印 = CInt(Val(sSetString))
                mWaterMark.全屏水印 = Config.全屏水印
            Else
                '写入到配置文件中
                Config.全屏水印 = mWaterMark.全屏水印
                szSection = "SET"
                szKey = "quanshuiyin"
                ret = CStr(Config.全屏水印)
                WritePrivateProfileString(szSection, szKey, ret, szFileName)
            End If
            'watermarkrowspacing
            sSetString = ""
            sSetString = LSet(sSetString, 256)
            szKey = "watermarkrowspacing"
            szSection = "SET"
            ret = ""
            lSetP = GetPrivateProfileString(szSection, szKey, ret, sSetString, Len(sSetString), szFileName)
            If (lSetP <> 0) Then
                sSetString = Microsoft.VisualBasic.Left(sSetString, InStr(sSetString, Chr(32)) - 1)
                Config.watermarkrowspacing = CInt(Val(sSetString))
                mWaterMark.watermarkrowspacing = Config.watermarkrowspacing
            Else
                '写入到配置文件中
                Config.watermarkrowspacing = mWaterMark.watermarkrowspacing
                szSection = "SET"
                szKey = "watermarkrowspacing"
                ret = CStr(Config.watermarkrowspacing)
                WritePrivateProfileString(szSection, szKey, ret, szFileName)
            End If


            '11.是否添加时间
            sSetString = ""
            sSetString = LSet(sSetString, 256)
            szKey = "IsAddTime"
            szSection = "SET"
            ret = ""
            lSetP = GetPrivateProfileString(szSection, szKey, ret, sSetString, Len(sSetString), szFileName)
            If (lSetP <> 0) Then
                sSetString = Microsoft.VisualBasic.Left(sSetString, InStr(sSetString, Chr(32)) - 1)
                ' The flag is decided by a substring test, not an exact match. "True" or "xTrue"
                ' gives True, while "1" or "true" in lower case gives False.
                If (InStr(sSetString, "True") > 0) Then
                    Config.是否添加时间 = True
                Else
                    Config.是否添加时间 = False
                End If
                mWaterMark.isAddTime = Config.是否添加时间
            Else
                '写入到配置文件中
                Config.是否添加时间 = mWaterMark.isAddTime
                szSection = "SET"
                szKey = "IsAddTime"
                ret = CStr(Config.是否添加时间)
                WritePrivateProfileString(szSection, szKey, ret, szFileName)
            End If
            '12.secCamTop
            sSetString = ""
            sSetString = LSet(sSetString, 256)
            szKey = "secCamTop"
            szSection = "SET"
            ret = ""
            lSetP = GetPrivateProfileString(szSection, szKey, ret, sSetString, Len(sSetString), szFileName)
            If (lSetP <> 0) Then
                sSetString = Microsoft.VisualBasic.Left(sSetString, InStr(sSetString, Chr(32)) - 1)
                ' A negative coordinate becomes 0 before it positions Panel10. The left coordinate
                ' below is handled the same way.
                Config.secCamTop = CInt(Val(sSetString))
                '界面赋值给Config
                If (Config.secCamTop < 0) Then
                    Config.secCamTop = 0
                End If
                Panel10.Top = Config.secCamTop
            Else
                '写入到配置文件中
                Config.secCamTop = Panel11.Top
                szSection = "SET"
                szKey = "secCamTop"
                ret = CStr(Config.secCamTop)
                WritePrivateProfileString(szSection, szKey, ret, szFileName)
            End If
            '13.secCamLeft
            sSetString = ""
            sSetString = LSet(sSetString, 256)
            szKey = "secCamLeft"
            szSection = "SET"
            ret = ""
            lSetP = GetPrivateProfileString(szSection, szKey, ret, sSetString, Len(sSetString), szFileName)
            If (lSetP <> 0) Then
                sSetString = Microsoft.VisualBasic.Left(sSetString, InStr(sSetString, Chr(32)) - 1)
                Config.secCamLeft = CInt(Val(sSetString))
                '界面赋值给Config
                If (Config.secCamLeft < 0) Then
                    Config.secCamLeft = 0
                End If
                Panel10.Left = Config.secCamLeft
            Else
                '写入到配置文件中
                Config.secCamLeft = Panel11.Left
                szSection = "SET"
                szKey = "secCamLeft"
                ret = CStr(Config.secCamLeft)
                WritePrivateProfileString(szSection, szKey, ret, szFileName)
            End If

            '14.亮度值
            sSetString = ""
            sSetString = LSet(sSetString, 256)
            szKey = "brightness"
            szSection = "SET"
            ret = ""
            lSetP = GetPrivateProfileString(szSection, szKey, ret, sSetString, Len(sSetString), szFileName)
            If (lSetP <> 0) Then
                sSetString = Microsoft.VisualBasic.Left(sSetString, InStr(sSetString, Chr(32)) - 1)
                ' Brightness and exposure are stored without any range check or control update. A
                ' non-numeric value reads as 0.
                Config.亮度值 = CInt(Val(sSetString))
            Else
                '写入到配置文件中
                Config.亮度值 = 100
                szSection = "SET"
                szKey = "brightness"
                ret = CStr(Config.亮度值)
                WritePrivateProfileString(szSection, szKey, ret, szFileName)
            End If
            '15.曝光值
            sSetString = ""
            sSetString = LSet(sSetString, 256)
            szKey = "exposure"
            szSection = "SET"
            ret = ""
            lSetP = GetPrivateProfileString(szSection, szKey, ret, sSetString, Len(sSetString), szFileName)
            If (lSetP <> 0) Then
                sSetString = Microsoft.VisualBasic.Left(sSetString, InStr(sSetString, Chr(32)) - 1)
                Config.曝光值 = CInt(Val(sSetString))
            Else
                '写入到配置文件中
                Config.曝光值 = 100
                szSection = "SET"
                szKey = "exposure"
                ret = CStr(Config.曝光值)
                WritePrivateProfileString(szSection, szKey, ret, szFileName)
            End If
            '16.是否自动曝光
            sSetString = ""
            sSetString = LSet(sSetString, 256)
            szKey = "AutoExposure"
            szSection = "SET"
            ret = ""
            lSetP = GetPrivateProfileString(szSection, szKey, ret, sSetString, Len(sSetString), szFileName)
            If (lSetP <> 0) Then
                sSetString = Microsoft.VisualBasic.Left(sSetString, InStr(sSetString, Chr(32)) - 1)
                ' Uses the same substring test as IsAddTime, so only text containing "True" in
                ' that case enables auto exposure.
                If (InStr(sSetString, "True") > 0) Then
                    Config.是否自动曝光 = True
                Else
                    Config.是否自动曝光 = False
                End If
            Else
                '写入到配置文件中
                Config.是否自动曝光 = True
                szSection = "SET"
                szKey = "AutoExposure"
                ret = CStr(Config.是否自动曝光)
                WritePrivateProfileString(szSection, szKey, ret, szFileName)
            End If

            '17.命名方式
            sSetString = ""
            sSetString = LSet(sSetString, 256)
            szKey = "NameType"
            szSection = "SET"
            ret = ""
            lSetP = GetPrivateProfileString(szSection, szKey, ret, sSetString, Len(sSetString), szFileName)
            If (lSetP <> 0) Then
                sSetString = Microsoft.VisualBasic.Left(sSetString, InStr(sSetString, Chr(32)) - 1)
                ' CByte limits the naming mode to 0 through 255. A value outside that range, such
                ' as "300", raises OverflowException, and this method has no handler for it.
                Config.命名方式 = CByte(Val(sSetString))
            Else
                '写入到配置文件中
                Config.命名方式 = 1
                szSection = "SET"
                szKey = "NameType"
                ret = CStr(Config.命名方式)
                WritePrivateProfileString(szSection, szKey, ret, szFileName)
            End If
            '18.命名规则
            sSetString = ""
            sSetString = LSet(sSetString, 256)
            szKey = "NameRule"
            szSection = "SET"
            ret = ""
            lSetP = GetPrivateProfileString(szSection, szKey, ret, sSetString, Len(sSetString), szFileName)
            If (lSetP <> 0) Then
                '&&这时要特殊处理一下    
                sSetString = Microsoft.VisualBasic.Left(sSetString, InStr(sSetString, Chr(32)) - 1)
                ' A stored empty value returns a zero count and would be treated as missing, then
                ' reset to "IMG". The text "NULL" is therefore how the file asks for an empty
                ' prefix.
                Config.命名规则 = sSetString
                If (Config.命名规则 = "NULL") Then
                    Config.命名规则 = ""
                End If
            Else
                '写入到配置文件中
                Config.命名规则 = "IMG"
                szSection = "SET"
                szKey = "NameRule"
                WritePrivateProfileString(szSection, szKey, Config.命名规则, szFileName)
            End If
            '19.命名后缀
            sSetString = ""
            sSetString = LSet(sSetString, 256)
            szKey = "NameSuffix"
            szSection = "SET"
            ret = ""
            lSetP = GetPrivateProfileString(szSection, szKey, ret, sSetString, Len(sSetString), szFileName)
            If (lSetP <> 0) Then
                '&&这时要特殊处理一下    
                sSetString = Microsoft.VisualBasic.Left(sSetString, InStr(sSetString, Chr(32)) - 1)
                ' If trimming at the first space leaves nothing, the suffix falls back to "0001".
                ' Unlike the missing-key path, that fallback is not written to the file.
                Config.命名后缀 = sSetString
                If (Config.命名后缀 = "") Then
                    Config.命名后缀 = "0001"
                End If
            Else
                '写入到配置文件中
                Config.命名后缀 = "0001"
                szSection = "SET"
                szKey = "NameSuffix"
                WritePrivateProfileString(szSection, szKey, Config.命名后缀, szFileName)
            End If
            '20.是否自动纠偏
            sSetString = ""
            sSetString = LSet(sSetString, 256)
            szKey = "iscorrect"
            szSection = "SET"
            ret = ""
            lSetP = GetPrivateProfileString(szSection, szKey, ret, sSetString, Len(sSetString), szFileName)
            ' A nonzero Integer converts to True in this test, so it behaves the same as the lSetP
            ' <> 0 checks elsewhere.
            If lSetP Then
                sSetString = Microsoft.VisualBasic.Left(sSetString, InStr(sSetString, Chr(32)) - 1)
                If InStr(sSetString, "True") > 0 Then
                    CheckBox自动纠偏.Checked = True
                    Config.是否纠偏 = True
                Else
                    CheckBox自动纠偏.Checked = False
                    Config.是否纠偏 = False
                End If

            Else
                Config.是否纠偏 = False
                szSection = "SET"
                szKey = "iscorrect"
                ret = CStr(Config.是否纠偏)
                WritePrivateProfileString(szSection, szKey, ret, szFileName)
            End If
            ' Syncs the checkbox with Config on both paths, so a missing key also leaves the
            ' deskew box unchecked.
            CheckBox自动纠偏.Checked = Config.是否纠偏
            '21 是否去黑边
            sSetString = ""
            sSetString = LSet(sSetString, 256)
            szKey = "ismorecut"
            szSection = "SET"
            ret = ""
            lSetP = GetPrivateProfileString(szSection, szKey, ret, sSetString, Len(sSetString), szFileName)
            If (lSetP <> 0) Then
                sSetString = Microsoft.VisualBasic.Left(sSetString, InStr(sSetString, Chr(32)) - 1)
                If (InStr(sSetString, "True") > 0) Then
                    Config.是否多图裁剪 = True
                Else
                    Config.是否多图裁剪 = False
                End If
            Else
                '写入到配置文件中
                Config.是否多图裁剪 = False
                szSection = "SET"
                szKey = "ismorecut"
                ret = CStr(Config.是否多图裁剪)
                WritePrivateProfileString(szSection, szKey, ret, szFileName)
            End If

            ' The multi-cut flag only chooses between the two radio buttons. Whether they can be
            ' clicked depends on the deskew flag checked next.
            If (Config.是否多图裁剪 = True) Then
                RadioButton多图.Checked = True
            Else
                RadioButton单图.Checked = True
            End If

            ' This must run after both iscorrect and ismorecut are read. The multi-image controls
            ' and black-border fill are enabled only while deskew is on.
            If Config.是否纠偏 = True Then

                RadioButton单图.Enabled = True
                RadioButton多图.Enabled = True
                CheckBox黑边补白.Enabled = True
            Else

                RadioButton单图.Enabled = False
                RadioButton多图.Enabled = False
                CheckBox黑边补白.Enabled = False
            End If

            '22. 图像质量
            sSetString = ""
            sSetString = LSet(sSetString, 256)
            szKey = "ImgQuality"
            szSection = "SET"
            ret = ""
            lSetP = GetPrivateProfileString(szSection, szKey, ret, sSetString, Len(sSetString), szFileName)
            If (lSetP <> 0) Then
                sSetString = Microsoft.VisualBasic.Left(sSetString, InStr(sSetString, Chr(32)) - 1)
                ' Values outside 1 to 100 become 60. For example, "150" sets the trackbar to 60
                ' and the label to "60%". A missing key stores 80 but leaves the trackbar and
                ' label untouched.
                Config.图像质量 = CInt(Val(sSetString))
                If ((Config.图像质量 < 1) Or (Config.图像质量 > 100)) Then
                    Config.图像质量 = 60
                End If
                TrackBar图像质量.Value = Config.图像质量
                Label图像质量.Text = CStr(TrackBar图像质量.Value) + "%"
            Else
                '写入到配置文件中
                Config.图像质量 = 80
                szSection = "SET"
                szKey = "ImgQuality"
                ret = CStr(Config.图像质量)
                WritePrivateProfileString(szSection, szKey, ret, szFileName)
            End If
            '22+.水印字体透明度
            sSetString = ""
            sSetString = LSet(sSetString, 256)
            szKey = "Alpa"
            szSection = "SET"
            ret = ""
            lSetP = GetPrivateProfileString(szSection, szKey, ret, sSetString, Len(sSetString), szFileName)
            If (lSetP <> 0) Then
                sSetString = Microsoft.VisualBasic.Left(sSetString, InStr(sSetString, Chr(32)) - 1)
                ' Alpha must stay within 0 to 255, and any value outside that becomes 128. For
                ' example, "300" gives 128, while a missing key keeps the mWaterMark default of
                ' 255.
                Config.alpa = CInt(Val(sSetString))
                If ((Config.alpa < 0)) Or ((Config.alpa > 255)) Then
                    Config.alpa = 128
                End If
                mWaterMark.alpa = Config.alpa
            Else
                '写入到配置文件中
                Config.alpa = mWaterMark.alpa
                szSection = "SET"
                szKey = "Alpa"
                ret = CStr(Config.alpa)
                WritePrivateProfileString(szSection, szKey, ret, szFileName)
            End If

            '22+1.去白边自动
            sSetString = ""
            sSetString = LSet(sSetString, 256)
            szKey = "isDelBackCol"
            szSection = "SET"
            ret = ""
            lSetP = GetPrivateProfileString(szSection, szKey, ret, sSetString, Len(sSetString), szFileName)
            If (lSetP <> 0) Then
                sSetString = Microsoft.VisualBasic.Left(sSetString, InStr(sSetString, Chr(32)) - 1)
                ' Only exact "True" or "False" text changes the flag. Any other stored text leaves
                ' Config.isDelBackCol as it was before this method ran.
                If sSetString = "True" Then
                    Config.isDelBackCol = True
                End If
                If sSetString = "False" Then
                    Config.isDelBackCol = False
                End If
            Else
                '写入到配置文件中
                Config.isDelBackCol = False
                szSection = "SET"
                szKey = "isDelBackCol"
                ret = CStr(Config.isDelBackCol)
                WritePrivateProfileString(szSection, szKey, ret, szFileName)
            End If

            '23.分辨率
            sSetString = ""
            sSetString = LSet(sSetString, 256)
            szKey = "ResolutionStr"
            szSection = "SET"
            ret = ""
            lSetP = GetPrivateProfileString(szSection, szKey, ret, sSetString, Len(sSetString), szFileName)
            If (lSetP <> 0) Then
                ' Resolution is kept as raw text cut at the first space. Nothing here checks its
                ' "width*height" shape.
                sSetString = Microsoft.VisualBasic.Left(sSetString, InStr(sSetString, Chr(32)) - 1)
                '分辨率
                Config.ResolutionStr = sSetString
            Else
                '写入到配置文件中
                Config.ResolutionStr = "0*0"
                szSection = "SET"
                szKey = "ResolutionStr"
                WritePrivateProfileString(szSection, szKey, Config.ResolutionStr, szFileName)
            End If
            '24.翻转角度度
            sSetString = ""
            sSetString = LSet(sSetString, 256)
            szKey = "RotateDir"
            szSection = "SET"
            ret = ""
            lSetP = GetPrivateProfileString(szSection, szKey, ret, sSetString, Len(sSetString), szFileName)
            If (lSetP <> 0) Then
                sSetString = Microsoft.VisualBasic.Left(sSetString, InStr(sSetString, Chr(32)) - 1)
                ' The step count is limited to 0 to 3 and becomes a rotation angle of 90 degrees
                ' per step. For example, 2 gives 180 and 3 gives 270. A missing key leaves
                ' RoateCount and 翻转角度 unchanged.
                Config.RotateDir = CInt(Val(sSetString))
                '界面赋值给Config
                If ((Config.RotateDir < 0) Or (Config.RotateDir > 3)) Then
                    Config.RotateDir = 0
                End If
                RoateCount = Config.RotateDir
                If (RoateCount = 0) Then
                    翻转角度 = 0
                ElseIf (RoateCount = 1) Then
                    翻转角度 = 90
                ElseIf (RoateCount = 2) Then
                    翻转角度 = 180
                ElseIf (RoateCount = 3) Then
                    翻转角度 = 270
                End If
            Else
                '写入到配置文件中
                Config.RotateDir = 0
                szSection = "SET"
                szKey = "RotateDir"
                ret = CStr(Config.RotateDir)
                WritePrivateProfileString(szSection, szKey, ret, szFileName)
            End If
            '25.是否double check
            sSetString = ""
            sSetString = LSet(sSetString, 256)
            szKey = "isQrCheck"
            szSection = "SET"
            ret = ""
            lSetP = GetPrivateProfileString(szSection, szKey, ret, sSetString, Len(sSetString), szFileName)
            If (lSetP <> 0) Then
                sSetString = Microsoft.VisualBasic.Left(sSetString, InStr(sSetString, Chr(32)) - 1)
                ' Only 1 checks and only 0 unchecks the QR box. Any other number stays in Config
                ' and leaves the checkbox as it was.
                Config.isQrCheck = CInt(Val(sSetString))
                '界面赋值给Config
                If Config.isQrCheck = 1 Then
                    CheckBoxQR.Checked = True
                End If

                If Config.isQrCheck = 0 Then
                    CheckBoxQR.Checked = False
                End If
            Else
                '写入到配置文件中
                Config.isQrCheck = 0
                szSection = "SET"
                szKey = "isQrCheck"
                ret = CStr(Config.isQrCheck)
                WritePrivateProfileString(szSection, szKey, ret, szFileName)
            End If

            'E1000扫描仪
            sSetString = ""
            sSetString = LSet(sSetString, 256)
            szKey = "isE1000"
            szSection = "SET"
            ret = ""
            lSetP = GetPrivateProfileString(szSection, szKey, ret, sSetString, Len(sSetString), szFileName)
            If (lSetP <> 0) Then
                sSetString = Microsoft.VisualBasic.Left(sSetString, InStr(sSetString, Chr(32)) - 1)
                ' This is read before PrintType because the PrintType block uses isE1000 to choose
                ' its radio button and the ChangeDPI argument.
                Config.isE1000 = CInt(Val(sSetString))

            Else
                '写入到配置文件中
                Config.isE1000 = 0
                szSection = "SET"
                szKey = "isE1000"
                ret = CStr(0)
                WritePrivateProfileString(szSection, szKey, ret, szFileName)
            End If

            '26.打印类型
            sSetString = ""
            sSetString = LSet(sSetString, 256)
            szKey = "PrintType"
            szSection = "SET"
            ret = ""
            lSetP = GetPrivateProfileString(szSection, szKey, ret, sSetString, Len(sSetString), szFileName)
            If (lSetP <> 0) Then
                sSetString = Microsoft.VisualBasic.Left(sSetString, InStr(sSetString, Chr(32)) - 1)
                ' Any type other than 2 or 3 becomes 3. Type 2 selects the scaling button, and
                ' type 3 selects one of the two 1:1 buttons depending on whether isE1000 equals 1.
                ' A missing key sets Config to 3 but changes no control and does not call
                ' ChangeDPI.
                Config.PrintType = CInt(Val(sSetString))
                If (Config.PrintType <> 2) And (Config.PrintType <> 3) Then
                    Config.PrintType = 3
                End If
                If Config.PrintType = 2 Then
                    RadioButton缩放.Checked = True
                ElseIf Config.PrintType = 3 Then
                    If Config.isE1000 = 1 Then
                        RadioButton1比1B.Checked = True
                        ChangeDPI(True)
                    Else
                        RadioButton1比1.Checked = True
                        ChangeDPI(False)
                    End If
                End If

                '界面赋值给Config
            Else
                '写入到配置文件中
                Config.PrintType = 3
                szSection = "SET"
                szKey = "PrintType"
                ret = CStr(Config.PrintType)
                WritePrivateProfileString(szSection, szKey, ret, szFileName)
            End If

            '27.是否打水印
            sSetString = ""
            sSetString = LSet(sSetString, 256)
            szKey = "isAddMark"
            szSection = "SET"
            ret = ""
            lSetP = GetPrivateProfileString(szSection, szKey, ret, sSetString, Len(sSetString), szFileName)
            If (lSetP <> 0) Then
                sSetString = Microsoft.VisualBasic.Left(sSetString, InStr(sSetString, Chr(32)) - 1)
                ' Only 1 checks and only 0 unchecks the watermark box. Other numbers are kept in
                ' Config alone.
                Config.isAddMark = CInt(Val(sSetString))
                If Config.isAddMark = 1 Then
                    CheckBox打水印.Checked = True
                End If

                If Config.isAddMark = 0 Then
                    CheckBox打水印.Checked = False
                End If
                '界面赋值给Config
            Else
                '写入到配置文件中
                Config.isAddMark = 0
                szSection = "SET"
                szKey = "isAddMark"
                ret = CStr(Config.isAddMark)
                WritePrivateProfileString(szSection, szKey, ret, szFileName)
            End If

            '28.是否需要文件夹
            sSetString = ""
            sSetString = LSet(sSetString, 256)
            szKey = "isCheckDir"
            szSection = "SET"
            ret = ""
            lSetP = GetPrivateProfileString(szSection, szKey, ret, sSetString, Len(sSetString), szFileName)
            If (lSetP <> 0) Then
                sSetString = Microsoft.VisualBasic.Left(sSetString, InStr(sSetString, Chr(32)) - 1)
                ' The folder flag is stored in Config only. Neither value changes a control here.
                Config.isCheckDir = CInt(Val(sSetString))
                If Config.isCheckDir = 1 Then
                End If

                If Config.isCheckDir = 0 Then
                End If
                '界面赋值给Config
            Else
                '写入到配置文件中
                Config.isCheckDir = 0
                szSection = "SET"
                szKey = "isCheckDir"
                ret = CStr(Config.isCheckDir)
                WritePrivateProfileString(szSection, szKey, ret, szFileName)
            End If

            '29.pdf是否加密
            sSetString = ""
            sSetString = LSet(sSetString, 256)
            szKey = "PdfEncrypt"
            szSection = "SET"
            ret = ""
            lSetP = GetPrivateProfileString(szSection, szKey, ret, sSetString, Len(sSetString), szFileName)
            If (lSetP <> 0) Then
                sSetString = Microsoft.VisualBasic.Left(sSetString, InStr(sSetString, Chr(32)) - 1)
                ' The PDF encryption flag follows the same 1 or 0 checkbox rule, and the sound
                ' flag below does too.
                Config.PdfEncrypt = CInt(Val(sSetString))
                '界面赋值给Config
                If Config.PdfEncrypt = 1 Then
                    CheckBoxPDF加密.Checked = True
                End If

                If Config.PdfEncrypt = 0 Then
                    CheckBoxPDF加密.Checked = False
                End If
            Else
                '写入到配置文件中
                Config.PdfEncrypt = 0
                szSection = "SET"
                szKey = "PdfEncrypt"
                ret = CStr(Config.PdfEncrypt)
                WritePrivateProfileString(szSection, szKey, ret, szFileName)
            End If

            'add sound
            sSetString = ""
            sSetString = LSet(sSetString, 256)
            szKey = "addSound"
            szSection = "SET"
            ret = ""
            lSetP = GetPrivateProfileString(szSection, szKey, ret, sSetString, Len(sSetString), szFileName)
            If (lSetP <> 0) Then
                sSetString = Microsoft.VisualBasic.Left(sSetString, InStr(sSetString, Chr(32)) - 1)
                Config.addSound = CInt(Val(sSetString))
                '界面赋值给Config
                If Config.addSound = 1 Then
                    CheckBoxSound.Checked = True
                End If

                If Config.addSound = 0 Then
                    CheckBoxSound.Checked = False
                End If
            Else
                '写入到配置文件中
                Config.addSound = 0
                szSection = "SET"
                szKey = "addSound"
                ret = CStr(Config.addSound)
                WritePrivateProfileString(szSection, szKey, ret, szFileName)
            End If
            '30.XDPI
            sSetString = ""
            sSetString = LSet(sSetString, 256)
            szKey = "XDPI"
            szSection = "SET"
            ret = ""
            lSetP = GetPrivateProfileString(szSection, szKey, ret, sSetString, Len(sSetString), szFileName)
            If (lSetP <> 0) Then
                sSetString = Microsoft.VisualBasic.Left(sSetString, InStr(sSetString, Chr(32)) - 1)
                ' DPI values are accepted as read, including 0 or negatives, and nothing on the
                ' form shows them here.
                Config.XDPI = CInt(Val(sSetString))
                '//////读取到XDPI中
            Else

                Config.XDPI = 215

                szSection = "SET"
                szKey = "XDPI"
                ret = CStr(Config.XDPI)
                WritePrivateProfileString(szSection, szKey, ret, szFileName)
            End If
            '31.YDPI
            sSetString = ""
            sSetString = LSet(sSetString, 256)
            szKey = "YDPI"
            szSection = "SET"
            ret = ""
            lSetP = GetPrivateProfileString(szSection, szKey, ret, sSetString, Len(sSetString), szFileName)
            If (lSetP <> 0) Then
                sSetString = Microsoft.VisualBasic.Left(sSetString, InStr(sSetString, Chr(32)) - 1)
                Config.YDPI = CInt(Val(sSetString))
                '//////读YDPI到系统中
            Else

                Config.YDPI = 215
                szSection = "SET"
                szKey = "YDPI"
                ret = CStr(Config.YDPI)
                WritePrivateProfileString(szSection, szKey, ret, szFileName)
            End If
            '32.是否黑边补白
            sSetString = ""
            sSetString = LSet(sSetString, 256)
            szKey = "blackToWhite"
            szSection = "SET"
            ret = ""
            lSetP = GetPrivateProfileString(szSection, szKey, ret, sSetString, Len(sSetString), szFileName)
            If (lSetP <> 0) Then
                sSetString = Microsoft.VisualBasic.Left(sSetString, InStr(sSetString, Chr(32)) - 1)
                ' The box is set even when it was disabled above because deskew is off, so its
                ' checked state and its enabled state are independent. Debug.Print output appears
                ' only in debug builds.
                Config.是否黑边补白 = CInt(Val(sSetString))
                Debug.Print(CStr(Config.是否黑边补白))
                '界面赋值给Config
                If Config.是否黑边补白 = 1 Then CheckBox黑边补白.Checked = True
                If Config.是否黑边补白 = 0 Then CheckBox黑边补白.Checked = False
            Else
                '写入到配置文件中
                Config.是否黑边补白 = 0
                szSection = "SET"
                szKey = "blackToWhite"
                ret = CStr(Config.是否黑边补白)
                WritePrivateProfileString(szSection, szKey, ret, szFileName)
            End If

            '33.是否去灰
            sSetString = ""
            sSetString = LSet(sSetString, 256)
            szKey = "quhui"
            szSection = "SET"
            ret = ""
            lSetP = GetPrivateProfileString(szSection, szKey, ret, sSetString, Len(sSetString), szFileName)
            If (lSetP <> 0) Then
                sSetString = Microsoft.VisualBasic.Left(sSetString, InStr(sSetString, Chr(32)) - 1)
                ' The gray-removal flag uses the same rule: 1 checks the box, 0 unchecks it, and
                ' other numbers change only Config.
                Config.是否去灰 = CInt(Val(sSetString))
                Debug.Print(CStr(Config.是否去灰))
                '界面赋值给Config
                If Config.是否去灰 = 1 Then
                    CheckBox去灰.Checked = True
                End If

                If Config.是否去灰 = 0 Then
                    CheckBox去灰.Checked = False
                End If
            Else
                '写入到配置文件中
                Config.是否去灰 = 0
                szSection = "SET"
                szKey = "quhui"
                ret = CStr(Config.是否去灰)
                WritePrivateProfileString(szSection, szKey, ret, szFileName)
            End If
            '34:语言选择
            sSetString = ""
            sSetString = LSet(sSetString, 256)
            szKey = "language"
            szSection = "SET"
            ret = ""
            lSetP = GetPrivateProfileString(szSection, szKey, ret, sSetString, Len(sSetString), szFileName)
            If (lSetP <> 0) Then
                sSetString = Microsoft.VisualBasic.Left(sSetString, InStr(sSetString, Chr(32)) - 1)
                ' The stored language index goes straight into the combo without a range check. It
                ' must be below the combo's item count.
                Config.语言选择 = CInt(Val(sSetString))
                Debug.Print(CStr(Config.语言选择))
                '界面赋值给Config
                ComboBox语言.SelectedIndex = Config.语言选择
            Else
                '写入到配置文件中
                If 是否英语界面启动 = 2 Then
                    ' Uses the same startup-flag mapping as the first-run branch, then stores the
                    ' result and selects it in the combo.
                    Config.语言选择 = 2
                ElseIf 是否英语界面启动 = 1 Then
                    Config.语言选择 = 1
                Else
                    Config.语言选择 = 0
                End If
                szSection = "SET"
                szKey = "language"
                ret = CStr(Config.语言选择)
                WritePrivateProfileString(szSection, szKey, ret, szFileName)

                ComboBox语言.SelectedIndex = Config.语言选择
            End If

            '34:OCR文件类型选择
            sSetString = ""
            sSetString = LSet(sSetString, 256)
            szKey = "ocrtype"
            szSection = "SET"
            ret = ""
            lSetP = GetPrivateProfileString(szSection, szKey, ret, sSetString, Len(sSetString), szFileName)
            If (lSetP <> 0) Then
                sSetString = Microsoft.VisualBasic.Left(sSetString, InStr(sSetString, Chr(32)) - 1)
                ' The OCR file type goes straight into the OCR combo as its index, without
                ' clamping.
                Config.文件格式OCRIndex = CInt(Val(sSetString))
                '界面赋值给Config
                ComboBoxOCR文件类型.SelectedIndex = Config.文件格式OCRIndex
            Else
                '写入到配置文件中
                szSection = "SET"
                ' A missing key writes whatever Config.文件格式OCRIndex already holds instead of a
                ' literal default, and the combo is set to that same value.
                szKey = "ocrtype"
                ret = CStr(Config.文件格式OCRIndex)
                WritePrivateProfileString(szSection, szKey, ret, szFileName)
                ComboBoxOCR文件类型.SelectedIndex = Config.文件格式OCRIndex
            End If


            '35.

            sSetString = ""
            sSetString = LSet(sSetString, 256)
            szKey = "ocrsave"
            szSection = "SET"
            ret = ""
            lSetP = GetPrivateProfileString(szSection, szKey, ret, sSetString, Len(sSetString), szFileName)
            If (lSetP <> 0) Then
                sSetString = Microsoft.VisualBasic.Left(sSetString, InStr(sSetString, Chr(32)) - 1)
                ' Unlike the 1 or 0 flags above, any nonzero value checks this box. For example,
                ' "2" checks it.
                Config.OCR是否保存图片 = CInt(Val(sSetString))

                '界面赋值给Config
                If Config.OCR是否保存图片 = 0 Then
                    CheckBoxOCR保存图片.Checked = False
                Else
                    CheckBoxOCR保存图片.Checked = True
                End If
            Else
                '写入到配置文件中
                szSection = "SET"
                szKey = "ocrsave"
                ret = CStr(Config.OCR是否保存图片)
                WritePrivateProfileString(szSection, szKey, ret, szFileName)
                If Config.OCR是否保存图片 = 0 Then
                    CheckBoxOCR保存图片.Checked = False
                Else
                    CheckBoxOCR保存图片.Checked = True
                End If
            End If

            '36.
            'ischazhi
            sSetString = ""
            sSetString = LSet(sSetString, 256)
            szKey = "ischazhi"
            szSection = "SET"
            ret = ""
            lSetP = GetPrivateProfileString(szSection, szKey, ret, sSetString, Len(sSetString), szFileName)
            If (lSetP <> 0) Then
                sSetString = Microsoft.VisualBasic.Left(sSetString, InStr(sSetString, Chr(32)) - 1)
                ' The interpolation flag reaches Config only. No control is touched here.
                Config.是否插值 = CInt(Val(sSetString))
            Else
                '写入到配置文件中
                Config.是否插值 = 0
                szSection = "SET"
                szKey = "ischazhi"
                ret = CStr(Config.是否插值)
                WritePrivateProfileString(szSection, szKey, ret, szFileName)
            End If

            sSetString = ""
            sSetString = LSet(sSetString, 256)
            szKey = "isPDFName"
            szSection = "SET"
            ret = ""
            lSetP = GetPrivateProfileString(szSection, szKey, ret, sSetString, Len(sSetString), szFileName)
            If (lSetP <> 0) Then
                sSetString = Microsoft.VisualBasic.Left(sSetString, InStr(sSetString, Chr(32)) - 1)
                ' Only 1 checks the PDF-name box. A value of 0 leaves the box in whatever state it
                ' already had.
                Config.isPDFName = CInt(Val(sSetString))

                If Config.isPDFName = 1 Then
                    CheckBoxPDFName.Checked = True
                End If
            Else
                '写入到配置文件中
                Config.isPDFName = 0
                szSection = "SET"
                szKey = "isPDFName"
                ret = CStr(Config.isPDFName)
                WritePrivateProfileString(szSection, szKey, ret, szFileName)
            End If


            'colorcheck                     
            sSetString = ""
            sSetString = LSet(sSetString, 256)
            szKey = "colorcheck"
            szSection = "SET"
            ret = ""
            lSetP = GetPrivateProfileString(szSection, szKey, ret, sSetString, Len(sSetString), szFileName)
            If (lSetP <> 0) Then
                sSetString = Microsoft.VisualBasic.Left(sSetString, InStr(sSetString, Chr(32)) - 1)
                ' Val equal to 1 checks the box and anything else unchecks it. These edge-mode
                ' states live only on the checkboxes, not in Config.
                If Val(sSetString) = 1 Then
                    ColorCheckBox.Checked = True
                Else
                    ColorCheckBox.Checked = False
                End If
            Else
                '写入到配置文件中
                ColorCheckBox.Checked = True
                szSection = "SET"
                szKey = "colorcheck"
                ret = CStr(1)
                WritePrivateProfileString(szSection, szKey, ret, szFileName)
            End If

            'graycheck                     
            sSetString = ""
            sSetString = LSet(sSetString, 256)
            szKey = "graycheck"
            szSection = "SET"
            ret = ""
            lSetP = GetPrivateProfileString(szSection, szKey, ret, sSetString, Len(sSetString), szFileName)
            If (lSetP <> 0) Then
                sSetString = Microsoft.VisualBasic.Left(sSetString, InStr(sSetString, Chr(32)) - 1)
                If Val(sSetString) = 1 Then
                    GrayCheckBox.Checked = True
                Else
                    GrayCheckBox.Checked = False
                End If
            Else
                '写入到配置文件中
                GrayCheckBox.Checked = False
                szSection = "SET"
                szKey = "graycheck"
                ret = CStr(0)
                WritePrivateProfileString(szSection, szKey, ret, szFileName)
            End If
            'blackcheck                     
            sSetString = ""
            sSetString = LSet(sSetString, 256)
            szKey = "blackcheck"
            szSection = "SET"
            ret = ""
            lSetP = GetPrivateProfileString(szSection, szKey, ret, sSetString, Len(sSetString), szFileName)
            If (lSetP <> 0) Then
                sSetString = Microsoft.VisualBasic.Left(sSetString, InStr(sSetString, Chr(32)) - 1)
                If Val(sSetString) = 1 Then
                    BlackCheckBox.Checked = True
                Else
                    BlackCheckBox.Checked = False
                End If
            Else
                '写入到配置文件中
                BlackCheckBox.Checked = False
                szSection = "SET"
                szKey = "blackcheck"
                ret = CStr(0)
                WritePrivateProfileString(szSection, szKey, ret, szFileName)
            End If
        End If
    End Sub
End Class
