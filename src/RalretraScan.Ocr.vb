' Handles the scanner form's image-list commands: manual merging of two to four selected images,
' drag-and-drop reordering of ListView1, and OCR of one image into a txt or doc file through
' initOcr and getOccrData. ListView1 items and ImageList1 images are kept index for index, and the
' reorder code rebuilds both together to keep that pairing. The OCR paths share two flags:
' isInitOcr makes initOcr run once, before the first getOccrData call, and isOCRworking blocks a
' second request while one is running. The OCR capture button checks DPI and colour settings and
' then raises isGetBmp. The checkbox and combo handlers copy control state into Config, which
' other code reads, for example OcrYunMai reading OCR是否保存图片.
Option Explicit On
Imports System.Runtime.InteropServices
Imports System.Data.OleDb
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Collections.Generic
Imports System.Linq
Imports System.Text
Imports System.IO
Imports System.IO.Ports
Imports System.Windows.Forms
Imports System.Runtime.InteropServices.Marshal
Imports System.Security.Cryptography
Partial Public Class RalretraScan
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Sequential layout keeps the fields in their declared order when the structure is marshalled.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)> _
    Public Structure mainCam
        Dim width As Integer                    '宽度
        Dim height As Integer                   '高度
        Dim maxWidth As Integer
        Dim maxHeight As Integer
        Dim minWidth As Integer
        Dim minHeight As Integer
        Dim id As Integer
        Dim videoMode As Integer                '高清视频编码
        Dim supportMode As Integer              '支持的视频模式
        Dim isJiuPian As Boolean                '是否纠偏
        Dim isWaterMark As Boolean              '是否加水印
        Dim 亮度 As Integer
        Dim 对比度 As Integer
        Dim 曝光 As Integer
        Dim 自动曝光 As Integer
    End Structure


    ''' <summary>
    ''' Holds the secondary camera's video mode, frame size and id, kept in declared order like
    ''' mainCam.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)> _
   Public Structure secondCam
        Dim videoMode As Integer                '高清视频编码
        Dim supportMode As Integer              '支持的视频模式
        Dim width As Integer                    '宽度
        Dim height As Integer                   '高度
        Dim id As Integer                       '副摄像头ID
    End Structure


    ''' <summary>
    ''' Watermark settings; offsetX/offsetY and fontsize are plain integers, and color holds the
    ''' colour as a Color object.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)> _
    Public Structure Mywatermark
        Dim 水印内容 As String
        Dim 字体Index As Integer
        Dim color As Color
        Dim colorIndex As Integer
        Dim offsetX As Integer
        Dim offsetY As Integer
        Dim isAddTime As Boolean
        Dim fontsize As Integer
        Dim alpa As Integer
        Dim angle As Integer
        Dim 全屏水印 As Integer
        Dim watermarkrowspacing As Integer
    End Structure

    ''' <summary>
    ''' Settings record behind Config. Many options are Integer flags that the handlers here set to
    ''' 1 or 0, for example isPDFName and OCR是否保存图片. 命名方式 is a Byte mode number, and RadioButton8
    ''' sets it to 6.
    ''' </summary>
    Public Structure configObject
        Dim 文件格式Index As Integer
        Dim 颜色格式Index As Integer
        Dim 图像序号 As Integer
        Dim 水印内容 As String
        Dim 字体Index As Integer
        Dim fontsize As Integer
        Dim alpa As Integer
        Dim angle As Integer
        Dim 全屏水印 As Integer
        Dim watermarkrowspacing As Integer
        Dim 水印颜色选择Index As Integer
        Dim 水印偏移X As Integer
        Dim 水印偏移Y As Integer
        Dim 是否添加时间 As Boolean
        Dim secCamTop As Integer
        Dim secCamLeft As Integer
        Dim 亮度值 As Integer
        Dim 曝光值 As Integer
        Dim 是否自动曝光 As Boolean
        Dim 命名方式 As Byte
        Dim 命名规则 As String
        Dim 命名后缀 As String
        Dim 是否纠偏 As Boolean
        Dim 图像质量 As Integer
        Dim 是否多图裁剪 As Boolean
        Dim isDelBackCol As Boolean
        Dim ResolutionStr As String
        Dim RotateDir As Integer
        Dim isQrCheck As Integer
        Dim PrintType As Integer
        Dim isAddMark As Integer
        Dim isCheckDir As Integer
        Dim PdfEncrypt As Integer
        Dim addSound As Integer
        Dim 身份证间距 As Integer
        Dim 手动合并间隔 As Integer
        Dim XDPI As Integer
        Dim YDPI As Integer
        Dim 是否黑边补白 As Integer
        Dim 是否去灰 As Integer
        Dim 语言选择 As Integer
        Dim 是否插值 As Integer
        Dim isE1000 As Integer
        Dim isPDFName As Integer
        Dim 文件格式OCRIndex As Integer
        Dim OCR是否保存图片 As Integer
    End Structure

    ''' <summary>
    ''' Callback shape for a frame buffer pointer plus its width and height.
    ''' </summary>
    Public Delegate Sub CamCallFunc(ByVal ptr As IntPtr, ByVal ww As Integer, ByVal hh As Integer)
    Private Delegate Sub CloseWave()
    Private Delegate Sub ColorModelThreadUivoid(ByVal type As Integer)
    Public Delegate Sub DelegateHandler()
    Public Delegate Sub DelegateHandler2()
    Public Delegate Sub KeyCallFunc(ByVal type As Integer, ByVal len As Integer)
    Private Delegate Function RecordWave(ByVal id As Integer, ByVal fsize As Integer, ByVal audioDatai As IntPtr, ByVal audioData_wri() As Integer, ByVal audioData_rdi() As Integer) As Integer
    Private Delegate Sub ThreadRCheckFingerModuel(ByVal ret As Integer)
    ''' <summary>
    ''' Used by OcrYunMai with Me.Invoke to run RefrehButton录像 on the form's UI thread.
    ''' </summary>
    Private Delegate Sub ThreadUiRefrehButton录像(ByVal type As Integer)
    Private Delegate Sub ThreadUivoid(ByVal strDes As String, ByVal name As String)
    Private Delegate Sub audioWork()
    Private Delegate Sub hgbenc_deinit()
    Private Delegate Function hgbenc_init(ByVal file As IntPtr, ByVal w As Integer, ByVal h As Integer, ByVal bitrate As Integer, ByVal fps As Integer, ByVal audioHZ As Integer, ByVal audioBPS As Integer, ByVal audioCHN As Integer, ByVal size() As Integer) As Integer
    Private Delegate Function hgbenc_video(ByVal buf As IntPtr, ByVal width As Integer, ByVal height As Integer, ByVal len As Integer, ByVal frameIndex As Integer) As Integer
    Private Delegate Sub initAudioWork()

    'pdf文件的路径集合


    Public Structure ListViewImageList       '一个ListViewImageList结构的数据类型
        ''' <summary>
        ''' Name stores the item's file path, which the merge and OCR code use as the file name.
        ''' Text is the caption shown in the list.
        ''' </summary>
        Dim Name As String
        Dim Text As String
    End Structure


    ''' <summary>
    ''' Collects the selected image files into pdfPathList and passes them to 手动合并图片垂直, together
    ''' with the count, the gap and the colour mode.
    ''' </summary>
    Private Sub Button手动合并_Click(sender As Object, e As EventArgs) Handles Button手动合并.Click
        pdfPathList.Clear()
        Dim tpext As String = ""
        For Each tempitem As ListViewItem In ListView1.SelectedItems
            ' Only the last three characters decide the type, compared in lower case. "Scan.JPG"
            ' gives "jpg" and is kept, while "scan.jpeg" gives "peg" and is skipped.
            tpext = Strings.Right(tempitem.Text, 3)
            tpext = tpext.ToLower
            If tpext = "bmp" Or tpext = "jpg" Or tpext = "png" Or tpext = "tif" Then
                pdfPathList.Add(tempitem.Name)
            End If
        Next
        ' The merge needs exactly 2, 3 or 4 usable images. Non-image selections have already been
        ' filtered out, so selecting 3 jpgs and 1 pdf counts as 3.
        If pdfPathList.Count = 2 Or pdfPathList.Count = 3 Or pdfPathList.Count = 4 Then
            Dim tmpisJoinColor As Integer = 1
            If RadioButton7.Checked = True Then
                tmpisJoinColor = 2
            End If
            Dim tmpInterval As Integer = 0
            ' An empty or non-numeric gap leaves tmpInterval at 0, because TryParse writes 0 when
            ' it fails.
            If TextBox手动合并间隔.Text.Length > 0 Then Integer.TryParse(TextBox手动合并间隔.Text, tmpInterval)
            手动合并图片垂直(pdfPathList.Count, pdfPathList, tmpInterval, tmpisJoinColor)


        Else
            ' The message follows the UI language index (0, 1 or 2). Any other index shows
            ' nothing.
            If ComboBox语言.SelectedIndex = 0 Then
                MsgBox("请选中两张,三张或者四张图片")
            ElseIf ComboBox语言.SelectedIndex = 1 Then
                MsgBox("請選中兩張,三張或者四張圖片")
            ElseIf ComboBox语言.SelectedIndex = 2 Then
                MsgBox("Please select two,three or four pictures")
            End If
        End If
        ' The selection is cleared on both paths, so the next merge starts from a fresh selection.
        Me.ListView1.SelectedItems.Clear()

    End Sub

    Private Sub ListView1_DragEnter(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles ListView1.DragEnter
        ' Only ListViewItem payloads may be dropped. Other data keeps the default effect of None,
        ' so DragDrop is not raised for it.
        If (e.Data.GetDataPresent(GetType(ListViewItem))) Then
            e.Effect = DragDropEffects.Move
        End If
    End Sub

    Private Sub ListView1_ItemDrag(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles ListView1.ItemDrag
        ' Only the first selected item is dragged, even when several are selected.
        If ListView1.SelectedItems.Count > 0 Then
            ListView1.DoDragDrop(ListView1.SelectedItems(0), DragDropEffects.All)
        End If
    End Sub

    Private Sub ListView1_DragDrop(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles ListView1.DragDrop
        If (e.Data.GetDataPresent(GetType(ListViewItem))) Then
            Dim ptInClient_x As Integer
            Dim ptInClient_y As Integer
            Dim myListView As ListView = CType(sender, ListView) 'sender代表触发事件的对象，也就是ListView1
            Dim iasv As Integer
            '这里要进行坐标变换，窗体坐标==》控件坐标(其中的控件ListView1完全嵌套在窗体中,如果ListView1只有部分截掉在窗体外部，仍然是0,0。请注意)
            Dim positionStart As Point = myListView.PointToClient(New Point(e.X, e.Y))
            ptInClient_x = positionStart.X
            ptInClient_y = myListView.PointToClient(New Point(e.X, e.Y)).Y
            '取得拖放的源对象
            If e.Data.GetDataPresent("System.Windows.Forms.ListViewItem", False) = True Then
                Dim selectedItem As ListViewItem = CType(e.Data.GetData("System.Windows.Forms.ListViewItem"), ListViewItem)
                Dim destInsertItem As ListViewItem = CType(sender, ListView).GetItemAt(ptInClient_x, ptInClient_y)
                ' A drop on empty space, or the same item dropped on itself, leaves the list
                ' unchanged.
                If destInsertItem Is Nothing Then Exit Sub
                Dim indexSelect As Integer = selectedItem.Index 'selectedItem在listview中的索引
                Dim indexDestInsert As Integer = destInsertItem.Index
                If indexSelect = indexDestInsert Then Exit Sub
                ' Names and captions are copied out first, because ListView1.Clear below removes
                ' the items they come from.
                tmpViewList.Clear()
                For iasv = 0 To ListView1.Items.Count - 1
                    Dim tmplistitem As ListViewItem = ListView1.Items(iasv)

                    Dim listViewIma As ListViewImageList
                    listViewIma.Name = tmplistitem.Name
                    listViewIma.Text = tmplistitem.Text
                    tmpViewList.Add(listViewIma)
                Next
                tmpImgList.Clear()
                ' Moving up places the item before the target. With A,B,C,D, dragging D (3) onto B
                ' (1) inserts a copy at 1, giving A,D,B,C,D. RemoveAt(4) then drops the old D,
                ' leaving A,D,B,C. The image loop builds the same order, so each image stays with
                ' its item.
                If indexSelect > indexDestInsert Then

                    tmpViewList.Insert(indexDestInsert, tmpViewList(indexSelect))
                    tmpViewList.RemoveAt(indexSelect + 1)

                    For iasv = 0 To ImageList1.Images.Count - 1
                        If iasv = indexDestInsert Then
                            tmpImgList.Add(ImageList1.Images(indexSelect))
                        End If
                        tmpImgList.Add(ImageList1.Images(iasv))
                    Next
                    tmpImgList.RemoveAt(indexSelect + 1)


                Else

                    ' Moving down places the item after the target. With A,B,C,D, dragging A (0)
                    ' onto C (2) inserts at 3, giving A,B,C,A,D. RemoveAt(0) then leaves B,C,A,D.
                    ' The image loop adds image 0 right after image 2 and removes the original,
                    ' matching the items.
                    tmpViewList.Insert(indexDestInsert + 1, tmpViewList(indexSelect))
                    tmpViewList.RemoveAt(indexSelect)

                    For iasv = 0 To ImageList1.Images.Count - 1
                        tmpImgList.Add(ImageList1.Images(iasv))
                        If iasv = indexDestInsert Then
                            tmpImgList.Add(ImageList1.Images(indexSelect))
                        End If
                    Next
                    tmpImgList.RemoveAt(indexSelect)

                End If

                ' Both collections are refilled from the reordered copies. ListView1.Clear also
                ' removes any columns.
                ImageList1.Images.Clear()
                ListView1.Clear()
                For iasv = 0 To tmpImgList.Count - 1
                    ImageList1.Images.Add(tmpImgList(iasv))
                Next

                For iasv = 0 To tmpViewList.Count - 1
                    ' Each new item takes the image whose index equals the item's position. This
                    ' works only because tmpImgList and tmpViewList have the same order and
                    ' length.
                    ListView1.Items.Add(tmpViewList(iasv).Text, ListView1.Items.Count)
                    ListView1.Items(ListView1.Items.Count - 1).Name = tmpViewList(iasv).Name
                    ListView1.Items(ListView1.Items.Count - 1).EnsureVisible()
                Next

            End If
        End If
    End Sub


    ''' <summary>
    ''' Naming mode 6 is chosen by clearing RadioButton1 to 5 by hand, which leaves these six
    ''' options mutually exclusive.
    ''' </summary>
    Private Sub RadioButton8_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton8.CheckedChanged

        If RadioButton8.Checked = True Then
            Config.命名方式 = 6
            Me.RadioButton1.Checked = False
            Me.RadioButton2.Checked = False
            Me.RadioButton3.Checked = False
            Me.RadioButton4.Checked = False
            Me.RadioButton5.Checked = False
        End If
    End Sub

    Private Sub OCRToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OCRToolStripMenuItem.Click

    End Sub

    Private Sub CheckBoxPDFName_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxPDFName.CheckedChanged
        If CheckBoxPDFName.Checked = True Then
            Config.isPDFName = 1
        Else
            Config.isPDFName = 0
        End If
    End Sub

    Private Sub TxtToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles TxtToolStripMenuItem.Click

        ' The first OCR request passes the startup folder to initOcr, encoded in the system
        ' default ANSI code page. isInitOcr is set whatever initOcr returns, so this runs only
        ' once per run of the form.
        If isInitOcr = False Then

            Dim dirapp As String
            dirapp = Application.StartupPath  '获取当前目录路径
            Dim arr1() As Byte

            ReDim arr1(256)
            arr1 = System.Text.Encoding.Default.GetBytes(dirapp)
            Dim str As IntPtr
            str = getptr(arr1)
            Dim tmpRet As Integer = initOcr(str)
            isInitOcr = True
        End If
        ' isOCRworking blocks re-entry. Every exit below resets it, so a refused request does not
        ' lock out later ones.
        If isOCRworking = True Then Exit Sub
        isOCRworking = True
        ' Exactly one selected item is required; zero or several items exit silently.
        If Me.ListView1.SelectedItems.Count <> 1 Then
            isOCRworking = False
            Exit Sub
        End If
        ' OCR is refused while multi-page PDF mode is on.
        If CheckBox多页PDF.Checked = True Then
            If ComboBox语言.SelectedIndex = 0 Then
                MsgBox("当前为多页PDF状态，如需预览请先停止多页PDF!")
            ElseIf ComboBox语言.SelectedIndex = 1 Then
                MsgBox("當前為多頁PDF狀態,如需預覽請先停止多頁PDF")
            ElseIf ComboBox语言.SelectedIndex = 2 Then
                MsgBox("Please stop PDF")
            End If
            isOCRworking = False
            Exit Sub
        End If
        Dim tmpText As String = ""
        Dim tmpname As String = ""
        Dim tmpnameSp() As String
        Dim tmprettype As Integer = 0

        For Each tempitem As ListViewItem In ListView1.SelectedItems

            tmpname = tempitem.Name
            ' The output path replaces the last extension. "D:\scan\img.01.jpg" splits into
            ' "D:\scan\img", "01" and "jpg", and rejoining all but the last part gives
            ' "D:\scan\img.01.txt". A name with no dot gives just "txt".
            tmpnameSp = Split(tmpname, ".")
            Dim arr1() As Byte
            Dim str1 As IntPtr
            Dim arr2() As Byte
            Dim str2 As IntPtr
            For iasv = 0 To tmpnameSp.Length - 2
                tmpText = tmpText & tmpnameSp(iasv) & "."
            Next
            tmpText = tmpText & "txt"
            ReDim arr2(256)
            arr2 = System.Text.Encoding.Default.GetBytes(tmpname)
            ReDim arr1(256)
            arr1 = System.Text.Encoding.Convert(System.Text.Encoding.Default, System.Text.Encoding.Default, arr2)
            str1 = getptr(arr1)
            Dim arr3() As Byte
            ReDim arr3(256)
            arr3 = System.Text.Encoding.Default.GetBytes(tmpText)
            ReDim arr2(256)
            arr2 = System.Text.Encoding.Convert(System.Text.Encoding.Default, System.Text.Encoding.Default, arr3)

            str2 = getptr(arr2)
            ' Both paths go to getOccrData as byte-array pointers in the default code page. Mode 0
            ' asks for text output, and a return value of 1 is treated as success.
            tmprettype = getOccrData(str1, 0, str2)
        Next
        isOCRworking = False
        ' Only the last call's result is checked. This is enough because the guard above allows
        ' only one item.
        If tmprettype = 1 Then
            If ComboBox语言.SelectedIndex = 0 Then
                MsgBox("OCR识别成功," & tmpText)
            ElseIf ComboBox语言.SelectedIndex = 1 Then
                MsgBox("OCR識別成功," & tmpText)
            ElseIf ComboBox语言.SelectedIndex = 2 Then
                MsgBox("OCR recognizes successfully," & tmpText)
            End If

        Else
            If ComboBox语言.SelectedIndex = 0 Then
                MsgBox("OCR识别失败")
            ElseIf ComboBox语言.SelectedIndex = 1 Then
                MsgBox("OCR識別失敗")
            ElseIf ComboBox语言.SelectedIndex = 2 Then
                MsgBox("OCR fails")
            End If
        End If

    End Sub

    Private Sub DocToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DocToolStripMenuItem.Click
        If isInitOcr = False Then

            Dim dirapp As String
            dirapp = Application.StartupPath  '获取当前目录路径
            Dim arr1() As Byte

            ReDim arr1(256)
            arr1 = System.Text.Encoding.Default.GetBytes(dirapp)
            Dim str As IntPtr
            str = getptr(arr1)
            Dim tmpRet As Integer = initOcr(str)
            isInitOcr = True
        End If
        If isOCRworking = True Then Exit Sub
        isOCRworking = True
        If Me.ListView1.SelectedItems.Count <> 1 Then
            isOCRworking = False
            Exit Sub
        End If
        If CheckBox多页PDF.Checked = True Then
            If ComboBox语言.SelectedIndex = 0 Then
                MsgBox("当前为多页PDF状态，如需预览请先停止多页PDF!")
            ElseIf ComboBox语言.SelectedIndex = 1 Then
                MsgBox("當前為多頁PDF狀態,如需預覽請先停止多頁PDF")
            ElseIf ComboBox语言.SelectedIndex = 2 Then
                MsgBox("Please stop PDF")
            End If
            isOCRworking = False
            Exit Sub
        End If
        Dim tmpText As String = ""
        Dim tmpname As String = ""
        Dim tmpnameSp() As String
        Dim tmprettype As Integer = 0

        For Each tempitem As ListViewItem In ListView1.SelectedItems

            tmpname = tempitem.Name
            tmpnameSp = Split(tmpname, ".")
            Dim arr1() As Byte
            Dim str1 As IntPtr
            Dim arr2() As Byte
            Dim str2 As IntPtr
            For iasv = 0 To tmpnameSp.Length - 2
                tmpText = tmpText & tmpnameSp(iasv) & "."
            Next
            ' Same flow as the txt command, except the output gets the "doc" extension and
            ' getOccrData receives mode 1.
            tmpText = tmpText & "doc"
            ReDim arr2(256)
            arr2 = System.Text.Encoding.Default.GetBytes(tmpname)
            ReDim arr1(256)
            arr1 = System.Text.Encoding.Convert(System.Text.Encoding.Default, System.Text.Encoding.Default, arr2)
            str1 = getptr(arr1)
            Dim arr3() As Byte
            ReDim arr3(256)
            arr3 = System.Text.Encoding.Default.GetBytes(tmpText)
            ReDim arr2(256)
            arr2 = System.Text.Encoding.Convert(System.Text.Encoding.Default, System.Text.Encoding.Default, arr3)

            str2 = getptr(arr2)
            tmprettype = getOccrData(str1, 1, str2)
        Next
        isOCRworking = False
        If tmprettype = 1 Then
            If ComboBox语言.SelectedIndex = 0 Then
                MsgBox("OCR识别成功," & tmpText)
            ElseIf ComboBox语言.SelectedIndex = 1 Then
                MsgBox("OCR識別成功," & tmpText)
            ElseIf ComboBox语言.SelectedIndex = 2 Then
                MsgBox("OCR recognizes successfully," & tmpText)
            End If
        Else
            If ComboBox语言.SelectedIndex = 0 Then
                MsgBox("OCR识别失败")
            ElseIf ComboBox语言.SelectedIndex = 1 Then
                MsgBox("OCR識別失敗")
            ElseIf ComboBox语言.SelectedIndex = 2 Then
                MsgBox("OCR fails")
            End If
        End If

    End Sub
    ''' <summary>
    ''' OCR识别
    ''' </summary>
    ''' <param name="name"></param>
    ''' <param name="type">0为txt，1为doc</param>
    ''' <remarks></remarks>
    Private Sub OcrYunMai(ByVal name As String, ByVal type As Integer)
        ' Same one-time initOcr step as the menu commands, so this method can run before either
        ' menu command has been used.
        If isInitOcr = False Then

            Dim dirapp As String
            dirapp = Application.StartupPath  '获取当前目录路径
            Dim arr0() As Byte

            ReDim arr0(256)
            arr0 = System.Text.Encoding.Default.GetBytes(dirapp)
            Dim str As IntPtr
            str = getptr(arr0)
            Dim tmpRet As Integer = initOcr(str)
            isInitOcr = True
        End If
        ' When another OCR is running the request is dropped, and the image file is kept.
        If isOCRworking = True Then Exit Sub
        isOCRworking = True
        Dim tmpText As String = ""
        Dim tmpnameSp() As String
        Dim tmprettype As Integer = 0
        ' Any type other than 0 gives a ".doc" name, but the raw type value still goes to
        ' getOccrData.
        tmpnameSp = Split(name, ".")

        For iasv = 0 To tmpnameSp.Length - 2
            tmpText = tmpText & tmpnameSp(iasv) & "."
        Next
        If type = 0 Then
            tmpText = tmpText & "txt"
        Else
            tmpText = tmpText & "doc"
        End If
        Dim arr1() As Byte
        Dim str1 As IntPtr
        Dim arr2() As Byte
        Dim str2 As IntPtr


        ReDim arr2(256)
        arr2 = System.Text.Encoding.Default.GetBytes(name)
        ReDim arr1(256)
        arr1 = System.Text.Encoding.Convert(System.Text.Encoding.Default, System.Text.Encoding.Default, arr2)
        str1 = getptr(arr1)
        Dim arr3() As Byte
        ReDim arr3(256)
        arr3 = System.Text.Encoding.Default.GetBytes(tmpText)
        ReDim arr2(256)
        arr2 = System.Text.Encoding.Convert(System.Text.Encoding.Default, System.Text.Encoding.Default, arr3)

        str2 = getptr(arr2)
        tmprettype = getOccrData(str1, type, str2)
        isOCRworking = False
        ' When saving images is off (0), the source image is deleted after recognition, whether it
        ' succeeded or failed.
        If Config.OCR是否保存图片 = 0 Then
            System.IO.File.Delete(name)
        End If
        ' Me.Invoke runs RefrehButton录像(5) on the UI thread and waits for it to finish.
        Me.Invoke(New ThreadUiRefrehButton录像(AddressOf RefrehButton录像), {5})
        If tmprettype = 1 Then
            If ComboBox语言.SelectedIndex = 0 Then
                MsgBox("OCR识别成功," & tmpText)
            ElseIf ComboBox语言.SelectedIndex = 1 Then
                MsgBox("OCR識別成功," & tmpText)
            ElseIf ComboBox语言.SelectedIndex = 2 Then
                MsgBox("OCR recognizes successfully," & tmpText)
            End If
        Else
            If ComboBox语言.SelectedIndex = 0 Then
                MsgBox("OCR识别失败")
            ElseIf ComboBox语言.SelectedIndex = 1 Then
                MsgBox("OCR識別失敗")
            ElseIf ComboBox语言.SelectedIndex = 2 Then
                MsgBox("OCR fails")
            End If

        End If
    End Sub

    Private Sub Button1_Click_OCR(sender As Object, e As EventArgs) Handles ButtonOCR.Click
        ' isShotOcr and the panel are set before any checks, so they stay set even if the name
        ' check below fails.
        isShotOcr = True

        GroupBox19.Visible = True
        Dim tempStr As String
        '若存储文件夹不存在，则自动创建
        tempStr = Dir(Me.TextBox文件目录.Text, FileAttribute.Directory)
        If tempStr = "" Then
            MkDir(Me.TextBox文件目录.Text)
        End If

        '将设置的DPI值保存，并检验输入的格式.XDPI
        If TextBoxXDPI.TextLength = 3 Or TextBoxXDPI.TextLength = 2 Then
            Dim tmpCheckDPi As Integer = 0
            Integer.TryParse(TextBoxXDPI.Text, tmpCheckDPi)
            If tmpCheckDPi > 10 And tmpCheckDPi < 801 Then
                Config.XDPI = tmpCheckDPi
            Else
                TextBoxXDPI.Text = Config.XDPI
            End If
        Else

            TextBoxXDPI.Text = Config.XDPI
        End If


        '将设置的DPI值保存，并检验输入的格式YDPI
        If TextBoxYDPI.TextLength = 3 Or TextBoxYDPI.TextLength = 2 Then
            Dim tmpCheckDPi As Integer = 0
            Integer.TryParse(TextBoxYDPI.Text, tmpCheckDPi)
            If tmpCheckDPi > 10 And tmpCheckDPi < 801 Then
                Config.YDPI = tmpCheckDPi
            Else
                TextBoxYDPI.Text = Config.YDPI
            End If
        Else

            TextBoxYDPI.Text = Config.YDPI
        End If
        ' If the custom naming rule fails the check, no capture is requested.
        If CheckNameRule() = False Then
            If ComboBox语言.SelectedIndex = 0 Then
                MsgBox("自定义命名时,前缀或者后缀输入不能为空")
            ElseIf ComboBox语言.SelectedIndex = 1 Then
                MsgBox("自定義命名時,前綴或者後綴輸入不能為空")
            ElseIf ComboBox语言.SelectedIndex = 2 Then
                MsgBox("Prefix or suffix input can not be empty")
            End If
        Else
            ' SuitableSize runs first whenever JoinInMainCam is non-zero, even when isWiseShoot
            ' skips the capture request below.
            If JoinInMainCam <> 0 Then
                SuitableSize()
            End If
            ' In ID-card mode an existing SFZ_out.jpg ends the method without a capture. Otherwise
            ' deskew is forced on in both Config and the checkbox.
            If isSFZshoot = True Then
                If System.IO.File.Exists(My.Application.Info.DirectoryPath & "\SFZ_out.jpg") = True Then
                    Exit Sub
                Else
                    Config.是否纠偏 = True
                    If Me.CheckBox自动纠偏.Checked = False Then
                        Me.CheckBox自动纠偏.Checked = True
                    End If
                End If

            End If
            ' The capture request is raised only when isWiseShoot is False. Joined capture is
            ' flagged only when the main camera join is on and the second camera is open.
            If isWiseShoot = False Then
                If JoinInMainCam <> 0 And isOpenSecCam = True Then
                    isJoinTakePhoto = True
                End If
                '且逻辑，为真时获取数据
                If ColorCheckBox.Checked = True And GrayCheckBox.Checked = True And BlackCheckBox.Checked = True Then
                    colorCatch = 30
                    colorModel = 4
                    Config.颜色格式Index = 2
                ElseIf ColorCheckBox.Checked = True And GrayCheckBox.Checked = True Then
                    colorCatch = 20
                    colorModel = 3
                    Config.颜色格式Index = 1
                ElseIf ColorCheckBox.Checked = True And BlackCheckBox.Checked = True Then
                    colorCatch = 20
                    colorModel = 2
                    Config.颜色格式Index = 2
                ElseIf GrayCheckBox.Checked = True And BlackCheckBox.Checked = True Then
                    colorCatch = 20
                    colorModel = 1
                    Config.颜色格式Index = 2
                Else
                    If ColorCheckBox.Checked = True Then
                        Config.颜色格式Index = 0
                    ElseIf GrayCheckBox.Checked = True Then
                        Config.颜色格式Index = 1
                    ElseIf BlackCheckBox.Checked = True Then
                        Config.颜色格式Index = 2
                    Else
                        ColorCheckBox.Checked = True
                        Config.颜色格式Index = 0
                    End If
                    colorCatch = 0
                    colorModel = 0
                End If


                ' isGetBmp is set last, so the colour fields are already assigned when the capture
                ' request flag goes up.
                isGetBmp = True
            End If
        End If
    End Sub

    Private Sub ComboBoxOCR文件类型_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxOCR文件类型.SelectedIndexChanged
        ' The combo index is stored unchanged as the OCR output format index.
        Config.文件格式OCRIndex = Me.ComboBoxOCR文件类型.SelectedIndex
    End Sub

    Private Sub CheckBoxOCR保存图片_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxOCR保存图片.CheckedChanged
        ' OcrYunMai reads this flag, and 0 makes it delete the captured image after OCR.
        If CheckBoxOCR保存图片.Checked = True Then
            Config.OCR是否保存图片 = 1
        Else
            Config.OCR是否保存图片 = 0
        End If
    End Sub


End Class
