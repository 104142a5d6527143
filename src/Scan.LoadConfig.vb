' Loads the scanner settings when the form starts, from an INI file in the user's Documents
' folder, into the shared Config and mWaterMark objects and into the form's controls. When the
' file is absent it is treated as a first run: defaults are assigned in code and every key of
' section SET is written out. Otherwise each key is read in turn, bad numbers are clamped, and the
' result is usually pushed onto a check box, combo or radio button; any key that is missing or
' empty gets its default and is written back. Watermark text comes from a separate watermark.txt
' rather than from the INI. Order matters in places: isE1000 is read before PrintType, and deskew
' before the controls it enables.
Imports System.IO
Imports System.Net.Mail
Imports System.Math
Imports System.Runtime.InteropServices.Marshal
Imports Microsoft.VisualBasic
Imports NPOI.SS.UserModel
Imports NPOI.HSSF.UserModel

Partial Public Class Scan
    Inherits Form

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '打开插件方法，所有的变量值的读取与赋值处理过程 开启插件后的最终执行方法。此处开始文件代码
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

    Sub getConfigParameter()
        ' Every setting is read the same way. A buffer of 256 spaces goes to
        ' GetPrivateProfileString, which copies the value and a terminating NUL over its front and
        ' returns the character count. substr is then everything before the first remaining space,
        ' so it still ends in that NUL.
        Dim substr As String
        Dim str As String = Nothing
        ' Every read and write below uses section SET of this one file, kept under a fixed name in
        ' the user's Documents folder.
        Dim CurrentFileDir As String = System.Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) & "\" & "GPYScanOFFICESET.ini"

        ' A missing file means first run, where every key is written. An existing file is read key
        ' by key, and a single key that is absent or empty is given its default and written back,
        ' so the next run finds it and takes the read path.
        If File.Exists(CurrentFileDir) = False Then
            '程序第一次运行，设置默认值
            ComboBox文件类型.SelectedIndex = 1 '0是多页Tiff 1是单页Tiff 2是单页JPG
            ' The watermark defaults go into mWaterMark first and are then copied into Config, so
            ' both start out equal.
            mWaterMark.水印内容 = "WaterMark"
            mWaterMark.字体Index = 0
            mWaterMark.colorIndex = 0
            mWaterMark.offsetX = 0
            mWaterMark.offsetY = 0
            mWaterMark.isAddTime = False
            mWaterMark.alpa = 255  '不透明度
            mWaterMark.fontsize = 50 '大小
            mWaterMark.angle = 0
            mWaterMark.全屏水印 = 0
            mWaterMark.watermarkrowspacing = 0 '行距
            ' From here Config receives the values that are written to the INI below. The
            ' watermark fields are taken from mWaterMark rather than repeated as literals.
            Config.图像序号 = 0
            Config.文件格式Index = ComboBox文件类型.SelectedIndex
            Config.颜色格式Index = 0 '彩色
            Config.水印内容 = mWaterMark.水印内容
            Config.字体Index = mWaterMark.字体Index
            Config.水印颜色选择Index = mWaterMark.colorIndex
            Config.水印偏移X = mWaterMark.offsetX
            Config.水印偏移Y = mWaterMark.offsetY
            '''''''''''''
            Config.angle = mWaterMark.angle
            Config.全屏水印 = mWaterMark.全屏水印
            Config.watermarkrowspacing = mWaterMark.watermarkrowspacing  '默认全屏水印行距为0
            '''''''''''''''
            Config.是否添加时间 = mWaterMark.isAddTime
            Config.fontsize = mWaterMark.fontsize
            Config.alpa = mWaterMark.alpa  '设置不透明度
            ' The saved camera-panel position starts as wherever Panel11 currently sits on the
            ' form.
            Config.secCamTop = Panel11.Top '地址
            Config.secCamLeft = Panel11.Left
            Config.亮度值 = 100 '设置为100 是亮度在软件里面是中间值，背离中间值，是不好的
            Config.曝光值 = 100
            Config.是否自动曝光 = True ' 直接使用自动曝光  0是线性亮度  曝光是 1
            ' Naming starts as type 2 with prefix IMG and counter text 0001. The else branch falls
            ' back to these same three values when their keys are missing.
            Config.命名方式 = 2
            Config.命名规则 = "IMG"
            Config.命名后缀 = "0001"  '系统默认是从0001开始扫描的
            Config.是否纠偏 = False
            Config.是否多图裁剪 = False
            ' Quality 80 is also the missing-key default below, though a stored quality outside
            ' 1..100 falls back to 60 instead.
            Config.图像质量 = 80
            ' The resolution is kept as text in the form width*height and is not split into
            ' numbers here.
            Config.ResolutionStr = "0*0"
            Config.RotateDir = 0
            '''''''
            Config.isQrCheck = 0
            '''''''''''''''''''''
            Config.PrintType = 3
            Config.isAddMark = 0
            Config.isCheckDir = 0
            Config.PdfEncrypt = 0
            Config.addSound = 0
            Config.XDPI = 215 ' 1比1分辨率
            Config.YDPI = 215
            Config.是否黑边补白 = 0 '黑边补白默认是没有打开的
            Config.是否去灰 = 0   '这个参数一定不要去掉，他可以用于F17的控制
            ' Here the language index is copied from 是否英语界面启动 unchanged. The else branch maps that
            ' same variable to 0, 1 or 2 when the key is missing.
            Config.语言选择 = 是否英语界面启动
            Config.isMjpg = 0
            Config.isSaveICzpbmp = 0
            Config.isMirrorBitmap = 0
            Config.是否插值 = 0
            Config.isE1000 = 0
            Config.isPDFName = 0
            Config.OCR是否保存图片 = 0
            Config.文件格式OCRIndex = 0
            ComboBoxOCR文件类型.SelectedIndex = 0
            CheckBoxOCR保存图片.Checked = False
            ' Of the three colour check boxes only the colour one starts checked. Their states are
            ' saved below as 1 or 0 under colorcheck, graycheck and blackcheck, and they have no
            ' Config field.
            ColorCheckBox.Checked = True
            GrayCheckBox.Checked = False
            BlackCheckBox.Checked = False
            ' Because 是否纠偏 starts False, the single/multi image choice and the black-edge fill box
            ' are disabled. This matches the rule the else branch applies after reading ismorecut.
            RadioButton单图.Checked = True
            RadioButton单图.Enabled = False
            RadioButton多图.Enabled = False
            CheckBox黑边补白.Enabled = False
            ' The language combo and ComboBox1 are set from Config so the form shows the defaults
            ' at once.
            ComboBox语言.SelectedIndex = Config.语言选择
            '在此添加插件初始化的参数！！
            ComboBox1.SelectedIndex = Config.isMjpg
            ' The five Zhanping flags are set in Config but not written here. Their keys are added
            ' on a later run that finds them missing while isUseOcrFun is True.
            Config.ZhanpingIsStart = 0
            Config.ZhanpingFunType = 0
            Config.ZhanpingIsDouble = 0
            Config.ZhanpingIsFinger = 0
            Config.ZhanpingIsQubian = 0


            ' Each key of section SET is written once here. The readers below expect Boolean
            ' settings to be stored as text containing True or False, and flags to be stored as
            ' numbers such as 0 or 1.
            WritePrivateProfileString("SET", "ImgIndex", Config.图像序号, CurrentFileDir)
            WritePrivateProfileString("SET", "FileIndex", Config.文件格式Index, CurrentFileDir)
            WritePrivateProfileString("SET", "ColorIndex", Config.颜色格式Index, CurrentFileDir)
            WritePrivateProfileString("SET", "WaterString", Config.水印内容, CurrentFileDir)
            WritePrivateProfileString("SET", "FontIndex", Config.字体Index, CurrentFileDir)
            WritePrivateProfileString("SET", "quanshuiyin", Config.全屏水印, CurrentFileDir)
            WritePrivateProfileString("SET", "watermarkrowspacing", Config.watermarkrowspacing, CurrentFileDir)
            WritePrivateProfileString("SET", "WaterColor", Config.水印颜色选择Index, CurrentFileDir)
            WritePrivateProfileString("SET", "OffSetX", Config.水印偏移X, CurrentFileDir)
            WritePrivateProfileString("SET", "OffSetY", Config.水印偏移Y, CurrentFileDir)
            WritePrivateProfileString("SET", "angle", Config.angle, CurrentFileDir)
            WritePrivateProfileString("SET", "FontSize", Config.fontsize, CurrentFileDir)
            WritePrivateProfileString("SET", "Alpa", Config.alpa, CurrentFileDir)
            WritePrivateProfileString("SET", "ResolutionStr", Config.ResolutionStr, CurrentFileDir)
            WritePrivateProfileString("SET", "RotateDir", Config.RotateDir, CurrentFileDir)
            WritePrivateProfileString("SET", "isQrCheck", Config.isQrCheck, CurrentFileDir)
            WritePrivateProfileString("SET", "PrintType", Config.PrintType, CurrentFileDir)
            WritePrivateProfileString("SET", "isAddMark", Config.isAddMark, CurrentFileDir)
            WritePrivateProfileString("SET", "isCheckDir", Config.isCheckDir, CurrentFileDir)
            WritePrivateProfileString("SET", "PdfEncrypt", Config.PdfEncrypt, CurrentFileDir)
            WritePrivateProfileString("SET", "addSound", Config.addSound, CurrentFileDir)
            WritePrivateProfileString("SET", "IsAddTime", Config.是否添加时间, CurrentFileDir)
            WritePrivateProfileString("SET", "secCamTop", Config.secCamTop, CurrentFileDir)
            WritePrivateProfileString("SET", "secCamLeft", Config.secCamLeft, CurrentFileDir)
            WritePrivateProfileString("SET", "brightness", Config.亮度值, CurrentFileDir)
            WritePrivateProfileString("SET", "exposure", Config.曝光值, CurrentFileDir)
            WritePrivateProfileString("SET", "AutoExposure", Config.是否自动曝光, CurrentFileDir)
            WritePrivateProfileString("SET", "NameType", Config.命名方式, CurrentFileDir)
            WritePrivateProfileString("SET", "NameRule", Config.命名规则, CurrentFileDir)
            WritePrivateProfileString("SET", "NameSuffix", Config.命名后缀, CurrentFileDir)
            WritePrivateProfileString("SET", "iscorrect", Config.是否纠偏, CurrentFileDir)
            WritePrivateProfileString("SET", "ismorecut", Config.是否多图裁剪, CurrentFileDir)
            WritePrivateProfileString("SET", "DelBackCol", Config.isDelBackCol, CurrentFileDir)
            WritePrivateProfileString("SET", "ImgQuality", Config.图像质量, CurrentFileDir)
            WritePrivateProfileString("SET", "XDPI", Config.XDPI, CurrentFileDir)
            WritePrivateProfileString("SET", "YDPI", Config.YDPI, CurrentFileDir)
            WritePrivateProfileString("SET", "blackToWhite", Config.是否黑边补白, CurrentFileDir)
            WritePrivateProfileString("SET", "quhui", Config.是否去灰, CurrentFileDir)
            WritePrivateProfileString("SET", "language", Config.语言选择, CurrentFileDir)
            WritePrivateProfileString("SET", "isMjpg", Config.isMjpg, CurrentFileDir)
            WritePrivateProfileString("SET", "isSaveICzpbmp", Config.isSaveICzpbmp, CurrentFileDir)
            WritePrivateProfileString("SET", "isMirrorBitmap", Config.isMirrorBitmap, CurrentFileDir)
            WritePrivateProfileString("SET", "ocrsave", Config.OCR是否保存图片, CurrentFileDir)
            WritePrivateProfileString("SET", "ocrtype", Config.文件格式OCRIndex, CurrentFileDir)
            WritePrivateProfileString("SET", "isPDFName", Config.isPDFName, CurrentFileDir)
            WritePrivateProfileString("SET", "ischazhi", Config.是否插值, CurrentFileDir)
            WritePrivateProfileString("SET", "isE1000", Config.isE1000, CurrentFileDir)
            ' The check box states are stored as 1 or 0 rather than as Booleans. The reader treats
            ' only the value 1 as checked.
            WritePrivateProfileString("SET", "colorcheck", (If(ColorCheckBox.Checked, 1, 0)), CurrentFileDir)
            WritePrivateProfileString("SET", "graycheck", (If(GrayCheckBox.Checked, 1, 0)), CurrentFileDir)
            WritePrivateProfileString("SET", "blackcheck", (If(BlackCheckBox.Checked, 1, 0)), CurrentFileDir)

        Else
            ' mWaterMark is reset to the first-run defaults, so any watermark key missing from the
            ' file falls back to these values and is written back from them.
            ComboBox文件类型.SelectedIndex = 1 '0是多页Tiff 1是单页Tiff 2是单页JPG
            mWaterMark.水印内容 = "WaterMark"
            mWaterMark.字体Index = 0
            mWaterMark.colorIndex = 0
            mWaterMark.offsetX = 0
            mWaterMark.offsetY = 0
            mWaterMark.isAddTime = False
            mWaterMark.alpa = 255  '不透明度
            mWaterMark.fontsize = 50 '大小
            mWaterMark.angle = 0
            mWaterMark.全屏水印 = 0
            mWaterMark.watermarkrowspacing = 0 '行距
            ' The buffer must be refilled with 256 spaces before each call. The API writes over
            ' the front of it, and the parse depends on a space surviving right after the value's
            ' NUL.
            str = ""
            str = LSet(str, 256)
            str = LSet(str, 256)          '得赋值
            ' GetPrivateProfileString returns the number of characters copied, and any nonzero
            ' count counts as True. A key that is absent or has an empty value returns 0 and takes
            ' the Else path.
            If GetPrivateProfileString("SET", "ImgIndex", "", str, str.Length, CurrentFileDir) Then
                ' Example: a stored ImgIndex of 37 leaves "37", a NUL, then spaces. InStr finds
                ' the first space at position 4, Left takes 3 characters, and Val reads 37,
                ' stopping at the NUL. A stored value that itself contains a space is cut at that
                ' space.
                substr = Microsoft.VisualBasic.Left$(str, InStr(str, " ") - 1)
                Config.图像序号 = Val(substr)
                ' Negative indices are raised to 0. Text that is not a number reads as 0 through
                ' Val.
                If (Config.图像序号 < 0) Then Config.图像序号 = 0
            Else
                Config.图像序号 = 0
                WritePrivateProfileString("SET", "ImgIndex", Config.图像序号, CurrentFileDir)
            End If

            str = ""
            str = LSet(str, 256)
            If GetPrivateProfileString("SET", "FileIndex", "", str, Len(str), CurrentFileDir) Then
                substr = Microsoft.VisualBasic.Left$(str, InStr(str, " ") - 1)
                Config.文件格式Index = Val(substr)
                ' A negative file-type index falls back to 1, the single-page TIFF default, not to
                ' 0. The value is then pushed onto the file-type combo.
                If (Config.文件格式Index < 0) Then Config.文件格式Index = 1
                ComboBox文件类型.SelectedIndex = Config.文件格式Index
            Else
                ' When the key is missing, the combo's index, set to 1 at the start of this
                ' branch, becomes the saved value.
                Config.文件格式Index = ComboBox文件类型.SelectedIndex
                WritePrivateProfileString("SET", "FileIndex", Config.文件格式Index, CurrentFileDir)
            End If

            str = ""
            str = LSet(str, 256)
            If GetPrivateProfileString("SET", "ColorIndex", "", str, Len(str), CurrentFileDir) Then
                substr = Microsoft.VisualBasic.Left$(str, InStr(str, " ") - 1)
                Config.颜色格式Index = Val(substr)
                ' The colour format index is kept in Config only. No control is updated from it
                ' here.
                If (Config.颜色格式Index < 0) Then Config.颜色格式Index = 0
            Else
                Config.颜色格式Index = 0
                WritePrivateProfileString("SET", "ColorIndex", Config.颜色格式Index, CurrentFileDir)
            End If

            Dim strNewFullFName As String
            ' The watermark text is not read from the INI. It comes from watermark.txt in
            ' Documents, and the WaterString key written on first run is not consulted here.
            strNewFullFName = System.Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) & "\" & "watermark.txt"
            If File.Exists(strNewFullFName) Then
                ' ReadAllText takes the whole file, line breaks included, so the watermark may
                ' span several lines. The same text goes into both Config and mWaterMark.
                Config.水印内容 = System.IO.File.ReadAllText(strNewFullFName)
                mWaterMark.水印内容 = Config.水印内容
            Else
                ' Without that file, a long repeated test string ending in CR LF is used instead.
                ' This method does not save it anywhere.
                Config.水印内容 = "水印测试      水印测试      水印测试      水印测试      水印测试      水印测试      水印测试      水印测试      水印测试      水印测试      水印测试" & Chr(13) & Chr(10)
                mWaterMark.水印内容 = Config.水印内容
            End If
            '************水印内容*******


            str = ""
            str = LSet(str, 256)
            ' Each watermark setting below follows one pattern. A stored value is clamped and
            ' copied into both Config and mWaterMark. A missing one is taken from the mWaterMark
            ' default set above and written back.
            If GetPrivateProfileString("SET", "FontIndex", "", str, Len(str), CurrentFileDir) Then
                substr = Microsoft.VisualBasic.Left$(str, InStr(str, " ") - 1)
                Config.字体Index = Val(substr)
                If (Config.字体Index < 0) Then Config.字体Index = 0
                mWaterMark.字体Index = Config.字体Index
            Else
                Config.字体Index = mWaterMark.字体Index
                WritePrivateProfileString("SET", "FontIndex", Config.字体Index, CurrentFileDir)
            End If

            str = ""
            str = LSet(str, 256)
            If GetPrivateProfileString("SET", "FontSize", "", str, Len(str), CurrentFileDir) Then
                substr = Microsoft.VisualBasic.Left$(str, InStr(str, " ") - 1)
                Config.fontsize = Val(substr)
                ' A size of 0 or less becomes 20, and so does non-numeric text, which Val reads as
                ' 0. A missing key instead gets mWaterMark's default of 50.
                If (Config.fontsize <= 0) Then Config.fontsize = 20
                mWaterMark.fontsize = Config.fontsize
            Else
                Config.fontsize = mWaterMark.fontsize
                WritePrivateProfileString("SET", "FontSize", Config.fontsize, CurrentFileDir)
            End If
            '**********************

            str = ""
            str = LSet(str, 256)
            If GetPrivateProfileString("SET", "WaterColor", "", str, Len(str), CurrentFileDir) Then
                substr = Microsoft.VisualBasic.Left$(str, InStr(str, " ") - 1)
                Config.水印颜色选择Index = Val(substr)
                ' The colour index is only kept from going negative. No upper limit is checked
                ' here.
                If (Config.水印颜色选择Index < 0) Then Config.水印颜色选择Index = 0
                mWaterMark.colorIndex = Config.水印颜色选择Index
            Else
                Config.水印颜色选择Index = mWaterMark.colorIndex
                WritePrivateProfileString("SET", "WaterColor", Config.水印颜色选择Index, CurrentFileDir)
            End If

            str = ""
            str = LSet(str, 256)
            If GetPrivateProfileString("SET", "OffSetX", "", str, Len(str), CurrentFileDir) Then
                substr = Microsoft.VisualBasic.Left$(str, InStr(str, " ") - 1)
                Config.水印偏移X = Val(substr)
                ' Offsets cannot be negative; for example, a stored -15 becomes 0. No upper limit
                ' is applied.
                If (Config.水印偏移X < 0) Then Config.水印偏移X = 0
                mWaterMark.offsetX = Config.水印偏移X
            Else
                Config.水印偏移X = mWaterMark.offsetX
                WritePrivateProfileString("SET", "OffSetX", Config.水印偏移X, CurrentFileDir)
            End If

            str = ""
            str = LSet(str, 256)
            If GetPrivateProfileString("SET", "OffSetY", "", str, Len(str), CurrentFileDir) Then
                substr = Microsoft.VisualBasic.Left$(str, InStr(str, " ") - 1)
                Config.水印偏移Y = Val(substr)
                If (Config.水印偏移Y < 0) Then Config.水印偏移Y = 0
                mWaterMark.offsetY = Config.水印偏移Y
            Else
                Config.水印偏移Y = mWaterMark.offsetY
                WritePrivateProfileString("SET", "OffSetY", Config.水印偏移Y, CurrentFileDir)
            End If

            str = ""
            str = LSet(str, 256)
            If GetPrivateProfileString("SET", "angle", "", str, Len(str), CurrentFileDir) Then
                substr = Microsoft.VisualBasic.Left$(str, InStr(str, " ") - 1)
                Config.angle = Val(substr)
                ' Angles below 0 are raised to 0, and no upper bound is applied.
                If (Config.angle < 0) Then Config.angle = 0
                mWaterMark.angle = Config.angle
            Else
                Config.angle = mWaterMark.angle
                WritePrivateProfileString("SET", "angle", Config.angle, CurrentFileDir)
            End If

            str = ""
            str = LSet(str, 256)
            If GetPrivateProfileString("SET", "quanshuiyin", "", str, Len(str), CurrentFileDir) Then
                substr = Microsoft.VisualBasic.Left$(str, InStr(str, " ") - 1)
                ' The full-screen watermark flag and the row spacing are taken as stored, with no
                ' range check.
                Config.全屏水印 = Val(substr)
                mWaterMark.全屏水印 = Config.全屏水印
            Else
                Config.全屏水印 = mWaterMark.全屏水印
                WritePrivateProfileString("SET", "quanshuiyin", Config.全屏水印, CurrentFileDir)

            End If
            str = ""
            str = LSet(str, 256)
            If GetPrivateProfileString("SET", "watermarkrowspacing", "", str, Len(str), CurrentFileDir) Then
                substr = Microsoft.VisualBasic.Left$(str, InStr(str, " ") - 1)
                Config.watermarkrowspacing = Val(substr)
                mWaterMark.watermarkrowspacing = Config.watermarkrowspacing
            Else
                Config.watermarkrowspacing = mWaterMark.watermarkrowspacing
                WritePrivateProfileString("SET", "watermarkrowspacing", Config.watermarkrowspacing, CurrentFileDir)
            End If
            '**********************
            str = ""
            str = LSet(str, 256)
            If GetPrivateProfileString("SET", "IsAddTime", "", str, Len(str), CurrentFileDir) Then
                substr = Microsoft.VisualBasic.Left$(str, InStr(str, " ") - 1)
                ' Any value containing the text True, such as True followed by the NUL, counts as
                ' set. A stored 1 or any other text counts as False.
                If (InStr(substr, "True") > 0) Then
                    Config.是否添加时间 = True
                Else
                    Config.是否添加时间 = False
                End If
                mWaterMark.isAddTime = Config.是否添加时间
            Else
                Config.是否添加时间 = mWaterMark.isAddTime
                ' The fallback comes from mWaterMark, which was reset to False above.
                WritePrivateProfileString("SET", "IsAddTime", Config.是否添加时间, CurrentFileDir)
            End If

            str = ""
            str = LSet(str, 256)
            If GetPrivateProfileString("SET", "secCamTop", "", str, Len(str), CurrentFileDir) Then
                substr = Microsoft.VisualBasic.Left$(str, InStr(str, " ") - 1)
                Config.secCamTop = Val(substr)
                ' Negative coordinates are raised to 0 before the stored position is applied to
                ' Panel10.
                If Config.secCamTop < 0 Then Config.secCamTop = 0
                Panel10.Top = Config.secCamTop
            Else
                Config.secCamTop = Panel11.Top
                WritePrivateProfileString("SET", "secCamTop", Config.secCamTop, CurrentFileDir)
            End If

            str = ""
            str = LSet(str, 256)
            If GetPrivateProfileString("SET", "secCamLeft", "", str, Len(str), CurrentFileDir) Then
                substr = Microsoft.VisualBasic.Left$(str, InStr(str, " ") - 1)
                Config.secCamLeft = Val(substr)
                If Config.secCamLeft < 0 Then Config.secCamLeft = 0
                Panel10.Left = Config.secCamLeft
            Else
                Config.secCamLeft = Panel11.Left
                WritePrivateProfileString("SET", "secCamLeft", Config.secCamLeft, CurrentFileDir)
            End If

            str = ""
            str = LSet(str, 256)
            If GetPrivateProfileString("SET", "brightness", "", str, Len(str), CurrentFileDir) Then
                substr = Microsoft.VisualBasic.Left$(str, InStr(str, " ") - 1)
                ' Brightness and exposure are used as stored, with no range check. 100 is the
                ' fallback for a missing key.
                Config.亮度值 = Val(substr)
            Else
                Config.亮度值 = 100
                WritePrivateProfileString("SET", "brightness", Config.亮度值, CurrentFileDir)
            End If

            str = ""
            str = LSet(str, 256)
            If GetPrivateProfileString("SET", "exposure", "", str, Len(str), CurrentFileDir) Then
                substr = Microsoft.VisualBasic.Left$(str, InStr(str, " ") - 1)
                Config.曝光值 = Val(substr)
            Else
                Config.曝光值 = 100
                WritePrivateProfileString("SET", "exposure", Config.曝光值, CurrentFileDir)
            End If

            str = ""
            str = LSet(str, 256)
            If GetPrivateProfileString("SET", "AutoExposure", "", str, Len(str), CurrentFileDir) Then
                substr = Microsoft.VisualBasic.Left$(str, InStr(str, " ") - 1)
                ' The same text test as IsAddTime applies. Automatic exposure defaults to on only
                ' when the key is missing.
                If (InStr(substr, "True") > 0) Then
                    Config.是否自动曝光 = True
                Else
                    Config.是否自动曝光 = False
                End If
            Else
                Config.是否自动曝光 = True
                WritePrivateProfileString("SET", "AutoExposure", Config.是否自动曝光, CurrentFileDir)
            End If

            str = ""
            str = LSet(str, 256)
            If GetPrivateProfileString("SET", "NameType", "", str, Len(str), CurrentFileDir) Then
                substr = Microsoft.VisualBasic.Left$(str, InStr(str, " ") - 1)
                ' The naming type is taken as any number, with no range check.
                Config.命名方式 = Val(substr)
            Else
                Config.命名方式 = 2
                WritePrivateProfileString("SET", "NameType", Config.命名方式, CurrentFileDir)
            End If

            str = ""
            str = LSet(str, 256)
            If GetPrivateProfileString("SET", "NameRule", "", str, Len(str), CurrentFileDir) Then
                substr = Microsoft.VisualBasic.Left$(str, InStr(str, " ") - 1)
                Config.命名规则 = substr
                ' An empty naming prefix cannot be stored as an empty value, because an empty
                ' value reads back as a missing key and would be replaced by "IMG". The literal
                ' text "NULL" in the file (read with the NUL the API leaves after it) therefore stands
                ' for an empty prefix.
                If Config.命名规则.TrimEnd(vbNullChar) = "NULL" Then Config.命名规则 = "" ''就是[命名规则]一定不等于EMPTY
            Else
                ' A missing or empty NameRule gives the prefix IMG. To store an empty prefix, the
                ' file must hold the text NULL.
                Config.命名规则 = "IMG"
                WritePrivateProfileString("SET", "NameRule", Config.命名规则, CurrentFileDir)
            End If

            str = ""
            str = LSet(str, 256)
            If GetPrivateProfileString("SET", "NameSuffix", "", str, Len(str), CurrentFileDir) Then
                substr = Microsoft.VisualBasic.Left$(str, InStr(str, " ") - 1)
                ' The suffix is kept as read, including the trailing NUL. 0001 is the fallback.
                Config.命名后缀 = substr
                If Config.命名后缀 = "" Then Config.命名后缀 = "0001"
            Else
                Config.命名后缀 = "0001"
                WritePrivateProfileString("SET", "NameSuffix", Config.命名后缀, CurrentFileDir)
            End If
            '*****************
            str = ""
            str = LSet(str, 256)
            ' Deskew is mirrored into both Config and its check box. The assignment after End If
            ' sets the box again, so it also shows the False default when the key is missing.
            If GetPrivateProfileString("SET", "iscorrect", "", str, Len(str), CurrentFileDir) Then
                substr = Microsoft.VisualBasic.Left$(str, InStr(str, " ") - 1)
                If (InStr(substr, "True") > 0) Then
                    CheckBox自动纠偏.Checked = True
                    Config.是否纠偏 = True
                Else
                    CheckBox自动纠偏.Checked = False
                    Config.是否纠偏 = False
                End If
            Else
                Config.是否纠偏 = False
                WritePrivateProfileString("SET", "iscorrect", Config.是否纠偏, CurrentFileDir)
            End If
            CheckBox自动纠偏.Checked = Config.是否纠偏
            '***********************
            str = ""
            str = LSet(str, 256)
            If GetPrivateProfileString("SET", "ismorecut", "", str, Len(str), CurrentFileDir) Then
                substr = Microsoft.VisualBasic.Left$(str, InStr(str, " ") - 1)
                If (InStr(substr, "True") > 0) Then
                    Config.是否多图裁剪 = True
                Else
                    Config.是否多图裁剪 = False
                End If
            Else
                Config.是否多图裁剪 = False
                WritePrivateProfileString("SET", "ismorecut", Config.是否多图裁剪, CurrentFileDir)
            End If

            ' Multi-image cropping decides which radio button is checked, even when the buttons
            ' end up disabled just below.
            If (Config.是否多图裁剪 = True) Then
                RadioButton多图.Checked = True
            Else
                RadioButton单图.Checked = True
            End If

            ' The single/multi choice and the black-edge fill box are enabled only while deskew is
            ' on, the same rule the first-run branch applies.
            If Config.是否纠偏 = True Then
                RadioButton单图.Enabled = True
                RadioButton多图.Enabled = True
                CheckBox黑边补白.Enabled = True

            Else
                RadioButton单图.Enabled = False
                RadioButton多图.Enabled = False
                CheckBox黑边补白.Enabled = False
            End If

            str = ""
            str = LSet(str, 256)
            If GetPrivateProfileString("SET", "ImgQuality", "", str, Len(str), CurrentFileDir) Then
                substr = Microsoft.VisualBasic.Left$(str, InStr(str, " ") - 1)
                Config.图像质量 = Val(substr)
                ' Quality must lie in 1..100, so 0, 150 or non-numeric text all become 60. The
                ' track bar and its label, for example 60%, are updated only on this path, so a
                ' missing key changes only Config.
                If Config.图像质量 < 1 Or Config.图像质量 > 100 Then Config.图像质量 = 60
                TrackBar图像质量.Value = Config.图像质量
                Label图像质量.Text = TrackBar图像质量.Value & "%"
            Else
                Config.图像质量 = 80
                WritePrivateProfileString("SET", "ImgQuality", Config.图像质量, CurrentFileDir)
            End If

            str = ""
            str = LSet(str, 256)
            If GetPrivateProfileString("SET", "Alpa", "", str, Len(str), CurrentFileDir) Then
                substr = Microsoft.VisualBasic.Left$(str, InStr(str, " ") - 1)
                Config.alpa = Val(substr)
                ' Opacity must lie in 0..255; a stored 300 or -1 becomes 128. A missing key takes
                ' mWaterMark's default of 255.
                If Config.alpa < 0 Or Config.alpa > 255 Then Config.alpa = 128
                mWaterMark.alpa = Config.alpa
            Else
                Config.alpa = mWaterMark.alpa
                WritePrivateProfileString("SET", "Alpa", Config.alpa, CurrentFileDir)
            End If

            str = ""
            str = LSet(str, 256)
            If GetPrivateProfileString("SET", "DelBackCol", "", str, Len(str), CurrentFileDir) Then
                substr = Microsoft.VisualBasic.Left$(str, InStr(str, " ") - 1)
                ' Only the texts "True" and "False" (followed by the NUL the API leaves) change
                ' isDelBackCol. Any other stored text leaves its previous value untouched.
                If InStr(substr, "True") Then
                    Config.isDelBackCol = True
                End If
                If InStr(substr, "False") Then
                    Config.isDelBackCol = False
                End If
            Else
                ' A missing key turns background removal off and saves False.
                Config.isDelBackCol = False
                WritePrivateProfileString("SET", "DelBackCol", Config.isDelBackCol, CurrentFileDir)
            End If

            str = ""
            str = LSet(str, 256)
            If GetPrivateProfileString("SET", "ResolutionStr", "", str, Len(str), CurrentFileDir) Then
                substr = Microsoft.VisualBasic.Left$(str, InStr(str, " ") - 1)
                ' The resolution text is stored as read, NUL included, with no check of its form.
                ' 0*0 is the fallback.
                Config.ResolutionStr = substr
            Else
                Config.ResolutionStr = "0*0"
                WritePrivateProfileString("SET", "ResolutionStr", Config.ResolutionStr, CurrentFileDir)
            End If

            str = ""
            str = LSet(str, 256)
            If GetPrivateProfileString("SET", "RotateDir", "", str, Len(str), CurrentFileDir) Then
                substr = Microsoft.VisualBasic.Left$(str, InStr(str, " ") - 1)
                Config.RotateDir = Val(substr)
                ' Only directions 0 to 3 are kept; any other number becomes 0.
                If Config.RotateDir < 0 Or Config.RotateDir > 3 Then Config.RotateDir = 0
                '******************** 
                RoateCount = Config.RotateDir '老的是1，2，3  新的是0，1，2，3
                ' RoateCount and 翻转角度 follow the direction in quarter turns: 0 gives 0, 1 gives
                ' 90, 2 gives 180 and 3 gives 270. When the key is missing, neither is touched.
                If RoateCount = 0 Then
                    翻转角度 = 0
                ElseIf RoateCount = 1 Then
                    翻转角度 = 90
                ElseIf RoateCount = 2 Then
                    翻转角度 = 180
                ElseIf RoateCount = 3 Then
                    翻转角度 = 270
                End If
                ''''''''''''''''''''''''''''
            Else
                Config.RotateDir = 0
                ' A missing direction is saved as 0, with no rotation.
                WritePrivateProfileString("SET", "RotateDir", Config.RotateDir, CurrentFileDir)
            End If

            str = ""
            str = LSet(str, 256)
            If GetPrivateProfileString("SET", "isQrCheck", "", str, Len(str), CurrentFileDir) Then
                substr = Microsoft.VisualBasic.Left$(str, InStr(str, " ") - 1)
                Config.isQrCheck = Val(substr)
                ' Only the values 1 and 0 set the QR check box. Any other number is kept in Config
                ' but leaves the box as it was.
                If Config.isQrCheck = 1 Then CheckBoxQR.Checked = True
                If Config.isQrCheck = 0 Then CheckBoxQR.Checked = False
            Else
                Config.isQrCheck = 0
                WritePrivateProfileString("SET", "isQrCheck", Config.isQrCheck, CurrentFileDir)
            End If


            str = ""
            str = LSet(str, 256)
            ' isE1000 must be read before PrintType, because the 1:1 print branch below chooses
            ' its radio button and its ChangeDPI argument from it.
            If GetPrivateProfileString("SET", "isE1000", "", str, Len(str), CurrentFileDir) Then
                substr = Microsoft.VisualBasic.Left$(str, InStr(str, " ") - 1)
                Config.isE1000 = Val(substr)
            Else
                Config.isE1000 = 0
                WritePrivateProfileString("SET", "isE1000", 0, CurrentFileDir)
            End If

            str = ""
            str = LSet(str, 256)
            If GetPrivateProfileString("SET", "PrintType", "", str, Len(str), CurrentFileDir) Then
                substr = Microsoft.VisualBasic.Left$(str, InStr(str, " ") - 1)
                Config.PrintType = Val(substr)
                ' Only print types 2 and 3 are accepted; anything else becomes 3. Type 2 checks
                ' the scaling button. Type 3 checks one of two 1:1 buttons and calls ChangeDPI
                ' with True when isE1000 is 1, otherwise with False.
                If Config.PrintType <> 2 And Config.PrintType <> 3 Then Config.PrintType = 3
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
            Else
                ' A missing key sets type 3 without touching the radio buttons or calling
                ' ChangeDPI.
                Config.PrintType = 3
                WritePrivateProfileString("SET", "PrintType", Config.PrintType, CurrentFileDir)
            End If

            str = ""
            str = LSet(str, 256)
            If GetPrivateProfileString("SET", "isAddMark", "", str, Len(str), CurrentFileDir) Then
                substr = Microsoft.VisualBasic.Left$(str, InStr(str, " ") - 1)
                Config.isAddMark = Val(substr)
                ' As with isQrCheck, only 1 and 0 change the watermark check box.
                If Config.isAddMark = 1 Then CheckBox打水印.Checked = True
                If Config.isAddMark = 0 Then CheckBox打水印.Checked = False
            Else
                Config.isAddMark = 0
                WritePrivateProfileString("SET", "isAddMark", Config.isAddMark, CurrentFileDir)
            End If

            str = ""
            str = LSet(str, 256)
            If GetPrivateProfileString("SET", "isCheckDir", "", str, Len(str), CurrentFileDir) Then
                substr = Microsoft.VisualBasic.Left$(str, InStr(str, " ") - 1)
                ' The direction-check flag is stored in Config only. No control is updated here.
                Config.isCheckDir = Val(substr)
            Else
                Config.isCheckDir = 0
                WritePrivateProfileString("SET", "isCheckDir", Config.isCheckDir, CurrentFileDir)
            End If

            str = ""
            str = LSet(str, 256)
            If GetPrivateProfileString("SET", "PdfEncrypt", "", str, Len(str), CurrentFileDir) Then
                substr = Microsoft.VisualBasic.Left$(str, InStr(str, " ") - 1)
                Config.PdfEncrypt = Val(substr)
                ' PDF encryption follows the same rule: 1 checks the box, 0 clears it, and other
                ' values leave it unchanged.
                If Config.PdfEncrypt = 1 Then
                    CheckBoxPDF加密.Checked = True
                End If
                If Config.PdfEncrypt = 0 Then
                    CheckBoxPDF加密.Checked = False
                End If
            Else
                Config.PdfEncrypt = 0
                WritePrivateProfileString("SET", "PdfEncrypt", Config.PdfEncrypt, CurrentFileDir)
            End If


            str = ""
            str = LSet(str, 256)
            If GetPrivateProfileString("SET", "addSound", "", str, Len(str), CurrentFileDir) Then
                substr = Microsoft.VisualBasic.Left$(str, InStr(str, " ") - 1)
                Config.addSound = Val(substr)
                ' The sound flag uses the same 1/0 rule for its check box.
                If Config.addSound = 1 Then CheckBoxSound.Checked = True
                If Config.addSound = 0 Then CheckBoxSound.Checked = False
            Else
                Config.addSound = 0
                WritePrivateProfileString("SET", "addSound", Config.addSound, CurrentFileDir)
            End If

            str = ""
            str = LSet(str, 256)
            If GetPrivateProfileString("SET", "XDPI", "", str, Len(str), CurrentFileDir) Then
                substr = Microsoft.VisualBasic.Left$(str, InStr(str, " ") - 1)
                ' DPI values are taken as stored, with no check. 215 on each axis is the fallback
                ' for a missing key.
                Config.XDPI = Val(substr)
            Else
                Config.XDPI = 215
                WritePrivateProfileString("SET", "XDPI", Config.XDPI, CurrentFileDir)
            End If

            str = ""
            str = LSet(str, 256)
            If GetPrivateProfileString("SET", "YDPI", "", str, Len(str), CurrentFileDir) Then
                substr = Microsoft.VisualBasic.Left$(str, InStr(str, " ") - 1)
                Config.YDPI = Val(substr)
            Else
                Config.YDPI = 215
                WritePrivateProfileString("SET", "YDPI", Config.YDPI, CurrentFileDir)
            End If

            str = ""
            str = LSet(str, 256)
            If GetPrivateProfileString("SET", "blackToWhite", "", str, Len(str), CurrentFileDir) Then
                substr = Microsoft.VisualBasic.Left$(str, InStr(str, " ") - 1)
                ' Black-edge fill sets its check box on 1 or 0. The box itself stays disabled
                ' unless deskew was found to be on above.
                Config.是否黑边补白 = Val(substr)
                If Config.是否黑边补白 = 1 Then
                    CheckBox黑边补白.Checked = True

                End If
                If Config.是否黑边补白 = 0 Then
                    CheckBox黑边补白.Checked = False
                End If
            Else
                Config.是否黑边补白 = 0
                WritePrivateProfileString("SET", "blackToWhite", Config.是否黑边补白, CurrentFileDir)
            End If

            str = ""
            str = LSet(str, 256)
            If GetPrivateProfileString("SET", "quhui", "", str, Len(str), CurrentFileDir) Then
                substr = Microsoft.VisualBasic.Left$(str, InStr(str, " ") - 1)
                Config.是否去灰 = Val(substr)
                ' The grey-removal flag follows the same 1/0 rule for its check box.
                If Config.是否去灰 = 1 Then
                    CheckBox去灰.Checked = True
                End If
                If Config.是否去灰 = 0 Then
                    CheckBox去灰.Checked = False
                End If
            Else
                Config.是否去灰 = 0
                WritePrivateProfileString("SET", "quhui", Config.是否去灰, CurrentFileDir)
            End If


            '***************************************************
            str = ""
            str = LSet(str, 256)
            If GetPrivateProfileString("SET", "language", "", str, Len(str), CurrentFileDir) Then
                substr = Microsoft.VisualBasic.Left$(str, InStr(str, " ") - 1)
                Config.语言选择 = Val(substr)
                ' A stored language index is applied directly to the language combo, with no range
                ' check.
                ComboBox语言.SelectedIndex = Config.语言选择
            Else
                ' Without a stored value, the language comes from 是否英语界面启动: 2 and 1 carry over,
                ' and any other value gives 0.
                If 是否英语界面启动 = 2 Then
                    Config.语言选择 = 2
                ElseIf 是否英语界面启动 = 1 Then
                    Config.语言选择 = 1
                Else
                    Config.语言选择 = 0
                End If
                WritePrivateProfileString("SET", "language", Config.语言选择, CurrentFileDir)
                ComboBox语言.SelectedIndex = Config.语言选择
            End If


            str = ""
            str = LSet(str, 256)
            If GetPrivateProfileString("SET", "isMjpg", "", str, Len(str), CurrentFileDir) Then
                substr = Microsoft.VisualBasic.Left$(str, InStr(str, " ") - 1)
                Config.isMjpg = Val(substr)
                ' The isMjpg value is used as the index of ComboBox1, whether it was read or
                ' defaulted to 0.
                ComboBox1.SelectedIndex = Config.isMjpg
            Else
                Config.isMjpg = 0

                WritePrivateProfileString("SET", "isMjpg", Config.isMjpg, CurrentFileDir)
                ComboBox1.SelectedIndex = Config.isMjpg
            End If

            str = ""
            str = LSet(str, 256)
            If GetPrivateProfileString("SET", "isSaveICzpbmp", "", str, Len(str), CurrentFileDir) Then
                substr = Microsoft.VisualBasic.Left$(str, InStr(str, " ") - 1)
                ' This flag is stored in Config only. No control reflects it here.
                Config.isSaveICzpbmp = Val(substr)
            Else
                Config.isSaveICzpbmp = 0

                WritePrivateProfileString("SET", "isSaveICzpbmp", Config.isSaveICzpbmp, CurrentFileDir)
            End If


            str = ""
            str = LSet(str, 256)
            If GetPrivateProfileString("SET", "isMirrorBitmap", "", str, Len(str), CurrentFileDir) Then
                substr = Microsoft.VisualBasic.Left$(str, InStr(str, " ") - 1)
                Config.isMirrorBitmap = Val(substr)
                '********************************************************
                If Config.isMirrorBitmap = 0 Then
                    Checkbox镜像拍摄.Checked = False
                Else
                    Checkbox镜像拍摄.Checked = True
                End If
                '****************************************************************
            Else
                ' On a missing key, the value Config.isMirrorBitmap already holds is written and
                ' shown, since this branch does not reset it first. Any nonzero value checks the
                ' mirror box.
                WritePrivateProfileString("SET", "isMirrorBitmap", Config.isMirrorBitmap, CurrentFileDir)
                If Config.isMirrorBitmap = 0 Then
                    Checkbox镜像拍摄.Checked = False
                Else
                    Checkbox镜像拍摄.Checked = True
                End If
            End If

            str = ""
            str = LSet(str, 256)
            If GetPrivateProfileString("SET", "ocrtype", "", str, Len(str), CurrentFileDir) Then
                substr = Microsoft.VisualBasic.Left$(str, InStr(str, " ") - 1)
                ' The OCR file-type index is read into Config and shown in its combo. A missing
                ' key writes and shows whatever Config already holds.
                Config.文件格式OCRIndex = Val(substr)
                ComboBoxOCR文件类型.SelectedIndex = Config.文件格式OCRIndex
            Else
                WritePrivateProfileString("SET", "ocrtype", Config.文件格式OCRIndex, CurrentFileDir)
                ComboBoxOCR文件类型.SelectedIndex = Config.文件格式OCRIndex
            End If
            str = ""
            str = LSet(str, 256)
            If GetPrivateProfileString("SET", "ocrsave", "", str, Len(str), CurrentFileDir) Then
                substr = Microsoft.VisualBasic.Left$(str, InStr(str, " ") - 1)
                Config.OCR是否保存图片 = Val(substr)
                ' Any nonzero value checks the OCR save-image box; only 0 clears it. A missing key
                ' again uses the value Config already holds.
                If Config.OCR是否保存图片 = 0 Then
                    CheckBoxOCR保存图片.Checked = False
                Else
                    CheckBoxOCR保存图片.Checked = True
                End If
            Else
                WritePrivateProfileString("SET", "ocrsave", Config.OCR是否保存图片, CurrentFileDir)
                If Config.OCR是否保存图片 = 0 Then
                    CheckBoxOCR保存图片.Checked = False
                Else
                    CheckBoxOCR保存图片.Checked = True
                End If
            End If

            str = ""
            str = LSet(str, 256)
            If GetPrivateProfileString("SET", "ischazhi", "", str, Len(str), CurrentFileDir) Then
                substr = Microsoft.VisualBasic.Left$(str, InStr(str, " ") - 1)
                ' The interpolation flag is stored in Config only.
                Config.是否插值 = Val(substr)
            Else
                Config.是否插值 = 0
                WritePrivateProfileString("SET", "ischazhi", Config.是否插值, CurrentFileDir)
            End If

            str = ""
            str = LSet(str, 256)
            If GetPrivateProfileString("SET", "isPDFName", "", str, Len(str), CurrentFileDir) Then
                substr = Microsoft.VisualBasic.Left$(str, InStr(str, " ") - 1)
                Config.isPDFName = Val(substr)
                ' Only a value of 1 changes the PDF-name box, and it can only check it. 0 leaves
                ' the box as it was.
                If Config.isPDFName = 1 Then
                    CheckBoxPDFName.Checked = True
                End If
            Else
                Config.isPDFName = 0
                WritePrivateProfileString("SET", "isPDFName", Config.isPDFName, CurrentFileDir)
            End If
            str = ""
            str = LSet(str, 256)
            ' Only a stored 1 checks the box; any other number clears it. Missing keys give colour
            ' on, grey off and black off, and those defaults are saved.
            If GetPrivateProfileString("SET", "colorcheck", "", str, Len(str), CurrentFileDir) Then
                substr = Microsoft.VisualBasic.Left$(str, InStr(str, " ") - 1)
                If (Val(substr) = 1) Then
                    ColorCheckBox.Checked = True
                Else
                    ColorCheckBox.Checked = False
                End If
            Else
                ColorCheckBox.Checked = True
                WritePrivateProfileString("SET", "colorcheck", 1, CurrentFileDir)
            End If

            str = ""
            str = LSet(str, 256)
            If GetPrivateProfileString("SET", "graycheck", "", str, Len(str), CurrentFileDir) Then
                substr = Microsoft.VisualBasic.Left$(str, InStr(str, " ") - 1)
                If (Val(substr) = 1) Then
                    GrayCheckBox.Checked = True
                Else
                    GrayCheckBox.Checked = False
                End If
            Else
                GrayCheckBox.Checked = False
                WritePrivateProfileString("SET", "graycheck", 0, CurrentFileDir)
            End If

            str = ""
            str = LSet(str, 256)

            If GetPrivateProfileString("SET", "blackcheck", "", str, Len(str), CurrentFileDir) Then
                substr = Microsoft.VisualBasic.Left$(str, InStr(str, " ") - 1)
                If (Val(substr) = 1) Then
                    BlackCheckBox.Checked = True
                Else
                    BlackCheckBox.Checked = False
                End If
            Else
                BlackCheckBox.Checked = False
                WritePrivateProfileString("SET", "blackcheck", 0, CurrentFileDir)
            End If


            ' The Zhanping keys are read only when isUseOcrFun is True. A stored value sets only
            ' its check box, with 1 checking it and anything else clearing it. The Config field is
            ' set, to 0, only when the key is missing.
            If isUseOcrFun = True Then
                str = ""
                str = LSet(str, 256)
                If GetPrivateProfileString("SET", "ZhanpingIsStart", "", str, Len(str), CurrentFileDir) Then   '扫描识别开关
                    substr = Microsoft.VisualBasic.Left$(str, InStr(str, " ") - 1)
                    If (Val(substr) = 1) Then
                        CheckBox_ZhanpingStart.Checked = True
                    Else
                        CheckBox_ZhanpingStart.Checked = False
                    End If
                Else
                    ' A missing key is written as 0 and its Config field is zeroed. The matching
                    ' check box keeps its current state.
                    Config.ZhanpingIsStart = 0
                    WritePrivateProfileString("SET", "ZhanpingIsStart", 0, CurrentFileDir)
                End If

                str = ""
                str = LSet(str, 256)
                If GetPrivateProfileString("SET", "ZhanpingIsFinger", "", str, Len(str), CurrentFileDir) Then   '扫描去指开关
                    substr = Microsoft.VisualBasic.Left$(str, InStr(str, " ") - 1)
                    If (Val(substr) = 1) Then
                        CheckBox_ZhanpingFinger.Checked = True
                    Else
                        CheckBox_ZhanpingFinger.Checked = False
                    End If
                Else
                    Config.ZhanpingIsFinger = 0
                    WritePrivateProfileString("SET", "ZhanpingIsFinger", 0, CurrentFileDir)
                End If

                str = ""
                str = LSet(str, 256)
                If GetPrivateProfileString("SET", "ZhanpingIsQubian", "", str, Len(str), CurrentFileDir) Then   '扫描去彩开关
                    substr = Microsoft.VisualBasic.Left$(str, InStr(str, " ") - 1)
                    If (Val(substr) = 1) Then
                        CheckBox_ZhanpingQubian.Checked = True
                    Else
                        CheckBox_ZhanpingQubian.Checked = False
                    End If
                Else
                    Config.ZhanpingIsQubian = 0
                    WritePrivateProfileString("SET", "ZhanpingIsQubian", 0, CurrentFileDir)
                End If

                str = ""
                str = LSet(str, 256)
                If GetPrivateProfileString("SET", "ZhanpingIsDouble", "", str, Len(str), CurrentFileDir) Then   '扫描双风开关
                    substr = Microsoft.VisualBasic.Left$(str, InStr(str, " ") - 1)
                    If (Val(substr) = 1) Then
                        CheckBox_FingerDouble.Checked = True
                    Else
                        CheckBox_FingerDouble.Checked = False
                    End If
                Else
                    Config.ZhanpingIsDouble = 0
                    WritePrivateProfileString("SET", "ZhanpingIsDouble", 0, CurrentFileDir)
                End If


                str = ""
                str = LSet(str, 256)
                If GetPrivateProfileString("SET", "ZhanpingFunType", "", str, Len(str), CurrentFileDir) Then  '扫描去底去黑边开关
                    substr = Microsoft.VisualBasic.Left$(str, InStr(str, " ") - 1)
                    ' The function type chooses between two check boxes: 1 checks the
                    ' background-removal box and 2 checks the black/white box. Any other value
                    ' checks neither and clears neither.
                    If (Val(substr) = 1) Then
                        CheckBox_zhanpingQuD.Checked = True
                    ElseIf (Val(substr) = 2) Then
                        CheckBox_zhanpingBW.Checked = True
                    End If
                Else
                    Config.ZhanpingFunType = 0
                    WritePrivateProfileString("SET", "ZhanpingFunType", 0, CurrentFileDir)
                End If
            Else
                ' With the OCR function off, only the start flag is cleared. The other Zhanping
                ' fields keep their values.
                Config.ZhanpingIsStart = 0
            End If
        End If
    End Sub


End Class
