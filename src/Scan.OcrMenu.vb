' Handles manual merging of selected images, drag reordering of the image list, a naming option
' and the start of OCR runs for the Scan form. ListView1 items carry display text and a file path
' in Name. ImageList1 holds their thumbnails in the same order, and reordering rebuilds both lists
' so that item i uses image i. The OCR handlers check the selection, derive an output path from
' the selected file's Name, and store it and the input in ocrSavePath and ocrImgPath. They then
' show WaitForm and start a worker thread that reads those fields, runs InitOcrFun, DiscernOcrFun
' and DeinitOcrFun, and reports back through Invoke.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices
Imports System.Threading
Imports Spire.Pdf
Imports Spire.Pdf.Graphics
Imports System.Linq
Imports System.Drawing
Imports System.Security.Permissions

Partial Public Class Scan
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Collects the paths of selected items whose displayed name ends in an image type. With two to
    ''' four of them it calls 手动合并图片垂直 with a gap and an oddnum of 1 or 2; otherwise it shows a
    ''' message in the language chosen by ComboBox语言. pdfPathList is a shared field, emptied first
    ''' so earlier selections do not carry over.
    ''' </summary>
    Private Sub Button手动合并_Click(sender As Object, e As EventArgs) Handles Button手动合并.Click
        Dim aa As ListViewItem

        pdfPathList.Clear()
        Dim Type As String = ""
        For Each aa In ListView1.SelectedItems
            ' The type is taken after the last "." of the displayed text, lowercased. Only bmp, jpg,
            ' png, tif and tiff qualify.
            Type = Mid(aa.Text, InStrRev(aa.Text, ".") + 1)
            Type = Type.ToLower()
            If Type = "bmp" Or Type = "jpg" Or Type = "png" Or Type = "tif" Or Type = "tiff" Then
                ' The extension check reads Text but the path added is Name, so both must describe
                ' the same file.
                pdfPathList.Add(aa.Name)
            End If
        Next

        ' Only qualifying images are counted. Selecting two images and a PDF still merges, while
        ' one image, or five or more, falls to the message branch.
        If pdfPathList.Count = 2 Or pdfPathList.Count = 3 Or pdfPathList.Count = 4 Then
            Dim oddnum As Integer = 1
            If RadioButton7.Checked = True Then
                ' RadioButton7 switches the oddnum argument from 1 to 2.
                oddnum = 2
            End If

            '新添加的间隔
            Dim space As Integer = 0
            ' An empty box means no gap. Text that is not an integer also gives no gap.
            If TextBox手动合并间隔.Text.Length > 0 Then
                Integer.TryParse(TextBox手动合并间隔.Text, space)
            End If
            手动合并图片垂直(pdfPathList.Count, pdfPathList, space, oddnum)
        Else

            ' An index outside 0 to 7 shows no message at all.
            If ComboBox语言.SelectedIndex = 0 Then
                MsgBox("请选中两张,三张或者四张图片")
            ElseIf ComboBox语言.SelectedIndex = 1 Then
                MsgBox("請選中兩張,三張或者四張圖片")
            ElseIf ComboBox语言.SelectedIndex = 2 Then
                MsgBox("Please select two,three or four pictures")
            ElseIf ComboBox语言.SelectedIndex = 3 Then
                MsgBox("二枚、三枚または四枚の写真を選んでください")
            ElseIf ComboBox语言.SelectedIndex = 4 Then
                MsgBox("Veuillez sélectionner deux, trois ou quatre images")
            ElseIf ComboBox语言.SelectedIndex = 5 Then
                MsgBox("Bitte zwei, drei oder vier Bilder auswählen")
            ElseIf ComboBox语言.SelectedIndex = 6 Then
                MsgBox("Si prega di selezionare due, tre o quattro immagini ")
            ElseIf ComboBox语言.SelectedIndex = 7 Then
                MsgBox("Seleccione dos, tres o cuatro imágenes")
            End If
        End If

        ' The selection is cleared on both branches, so the next merge starts from a fresh
        ' selection.
        ListView1.SelectedItems.Clear()
    End Sub

    ''' <summary>
    ''' Only ListViewItem data gets the Move effect; any other data leaves the effect unset, so the
    ''' drop is refused.
    ''' </summary>
    Private Sub ListView1_DragEnter(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles ListView1.DragEnter
        If e.Data.GetDataPresent(GetType(ListViewItem)) Then
            e.Effect = DragDropEffects.Move
        End If
    End Sub

    Private Sub ListView1_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles ListView1.ItemDrag
        If ListView1.SelectedItems.Count > 0 Then
            ' Only the first selected item is dragged, even when several are selected.
            ListView1.DoDragDrop(ListView1.SelectedItems(0), DragDropEffects.All)
        End If
    End Sub

    ''' <summary>
    ''' Moves the dragged item to the position of the item under the cursor. Both ListView1 and
    ''' ImageList1 are rebuilt so that item order and thumbnail order stay matched.
    ''' </summary>
    Private Sub ListView1_DragDrop(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles ListView1.DragDrop
        Dim lv As ListView

        If e.Data.GetDataPresent(GetType(ListViewItem)) = True Then
            lv = CType(sender, ListView)
            ' Drag coordinates arrive in screen space and must be converted to client coordinates
            ' before GetItemAt.
            Dim pt As Point = lv.PointToClient(New Point(e.X, e.Y))
            Dim x As Integer = pt.X
            Dim y As Integer = lv.PointToClient(New Point(e.X, e.Y)).Y

            If e.Data.GetDataPresent("System.Windows.Forms.ListViewItem", False) Then

                Dim lvi As ListViewItem
                lvi = e.Data.GetData("System.Windows.Forms.ListViewItem")

                Dim danqianitem As ListViewItem
                danqianitem = CType(sender, ListView).GetItemAt(x, y)
                ' Dropping on empty space, or on the item's own position, changes nothing.
                If danqianitem Is Nothing Then
                    Return
                End If
                Dim xianqian As Integer
                Dim danqian As Integer
                danqian = lvi.Index
                xianqian = danqianitem.Index

                If danqian = xianqian Then
                    Return
                End If
                Dim indexl As Integer = 0
                Dim lvi3 As ListViewItem

                Dim lvim As ListViewImageList
                ' tmpViewList snapshots the Name and Text of every item because ListView1.Clear
                ' below wipes them.
                tmpViewList.Clear()
                For indexl = 0 To ListView1.Items.Count - 1
                    lvi3 = ListView1.Items(indexl)
                    lvim.Name = lvi3.Name
                    lvim.Text = lvi3.Text
                    tmpViewList.Add(lvim)
                Next

                ' Bitmaps kept from the previous reorder are disposed before the list is refilled.
                For Each oldImg As Bitmap In tmpImgList
                    oldImg.Dispose()
                Next
                tmpImgList.Clear()
                ' Moving upward: the source is inserted at the target index, which pushes its old
                ' copy down to danqian+1, where it is removed. Example: with A B C D, dragging D
                ' (3) onto B (1) gives A D B C D, and removing index 4 leaves A D B C. The image
                ' loop adds D's thumbnail just before index 1, so the same shift applies.
                If danqian > xianqian Then
                    tmpViewList.Insert(xianqian, tmpViewList(danqian))
                    tmpViewList.RemoveAt(danqian + 1)
                    For indexl = 0 To ImageList1.Images.Count - 1
                        If indexl = xianqian Then
                            tmpImgList.Add(ImageList1.Images(danqian))
                        End If
                        tmpImgList.Add(ImageList1.Images(indexl))
                    Next
                    tmpImgList(danqian + 1).Dispose()
                    tmpImgList.RemoveAt(danqian + 1)
                Else
                    ' Moving downward: the source is inserted after the target, and its original
                    ' at danqian, still unshifted, is removed. Example: with A B C D, dragging A
                    ' (0) onto C (2) gives A B C A D, and removing index 0 leaves B C A D. The
                    ' image loop appends A's thumbnail right after C's.
                    tmpViewList.Insert(xianqian + 1, tmpViewList(danqian))
                    tmpViewList.RemoveAt(danqian)
                    For indexl = 0 To ImageList1.Images.Count - 1
                        tmpImgList.Add(ImageList1.Images(indexl))
                        If indexl = xianqian Then
                            tmpImgList.Add(ImageList1.Images(danqian))
                        End If
                    Next
                    tmpImgList(danqian).Dispose()
                    tmpImgList.RemoveAt(danqian)
                End If
                ' Both lists are emptied, then the images are added back in the new order before
                ' the items are re-added.
                ImageList1.Images.Clear()
                ListView1.Clear()
                For indexl = 0 To tmpImgList.Count - 1
                    ImageList1.Images.Add(tmpImgList(indexl))
                Next

                For indexl = 0 To tmpViewList.Count - 1
                    ' Each item's image index is the item count before it is added, i.e. its own
                    ' position. This relies on tmpImgList being built in the same order as
                    ' tmpViewList.
                    ListView1.Items.Add(tmpViewList(indexl).Text, ListView1.Items.Count)
                    ' Name restores the file path that other handlers read as the item's path.
                    ListView1.Items(ListView1.Items.Count - 1).Name = tmpViewList(indexl).Name
                    ListView1.Items(ListView1.Items.Count - 1).EnsureVisible()
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Checking RadioButton8 stores naming mode 6 in Config and unchecks RadioButton1 to
    ''' RadioButton5 by hand. Unchecking it leaves Config unchanged.
    ''' </summary>
    Private Sub RadioButton8_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton8.CheckedChanged
        If RadioButton8.Checked = True Then
            Config.命名方式 = 6
            RadioButton1.Checked = False
            RadioButton2.Checked = False
            RadioButton3.Checked = False
            RadioButton4.Checked = False
            RadioButton5.Checked = False
        End If
    End Sub

    Private Sub OCRToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles OCRToolStripMenuItem.Click
        ' A visible WaitForm means a run is in progress, so a second click is ignored without
        ' touching isOCRworking.
        If (WaitForm.Visible) Then Exit Sub
        Dim ocrPathInput As String
        ' isOCRworking is set before validation, so each rejection below resets it before exiting.
        isOCRworking = True
        If (ListView1.SelectedItems.Count <> 1) Then
            If ComboBox语言.SelectedIndex = 0 Then
                MsgBox("同时只能选择一张图片进行OCR识别")
            ElseIf ComboBox语言.SelectedIndex = 1 Then
                MsgBox("同時只能選擇一張圖片進行OCR識別")
            ElseIf ComboBox语言.SelectedIndex = 2 Then
                MsgBox("At the same time, only one image can be selected for OCR recognition")
            ElseIf ComboBox语言.SelectedIndex = 3 Then
                MsgBox("同時に1枚の写真だけを選んでOCRを識別することができます")
            ElseIf ComboBox语言.SelectedIndex = 4 Then
                MsgBox("En même temps, une seule image peut être sélectionnée pour la reconnaissance ocr")
            ElseIf ComboBox语言.SelectedIndex = 5 Then
                MsgBox("Gleichzeitig kann nur ein Bild für die OCR-Erkennung ausgewählt werden")
            ElseIf ComboBox语言.SelectedIndex = 6 Then
                MsgBox("Allo stesso tempo, solo una immagine può essere selezionata per il riconoscimento OCR ")
            ElseIf ComboBox语言.SelectedIndex = 7 Then
                MsgBox("Al mismo tiempo, sólo se puede seleccionar una imagen para el reconocimiento OCR")
            End If

            isOCRworking = False 'false
            Exit Sub
        End If
        If (CheckBox多页PDF.Checked) Then
            If ComboBox语言.SelectedIndex = 0 Then
                MsgBox("当前为多页PDF状态，如需预览请先停止多页PDF!")
            ElseIf ComboBox语言.SelectedIndex = 1 Then
                MsgBox("當前為多頁PDF狀態,如需預覽請先停止多頁PDF")
            ElseIf ComboBox语言.SelectedIndex = 2 Then
                MsgBox("Please stop PDF")
            ElseIf ComboBox语言.SelectedIndex = 3 Then
                MsgBox("現在は複数ページのPDF状態です。プレビューが必要なら、複数ページのPDFを停止してください")
            ElseIf ComboBox语言.SelectedIndex = 4 Then
                MsgBox("Actuellement, il s'agit d'un pdf Multi - pages. Pour prévisualiser, veuillez arrêter le PDF Multi - pages")
            ElseIf ComboBox语言.SelectedIndex = 5 Then
                MsgBox("Derzeit in mehrseitigem PDF-Status, wenn Sie eine Vorschau benötigen, stoppen Sie bitte Multi-Seite PDF zuerst")
            ElseIf ComboBox语言.SelectedIndex = 6 Then
                MsgBox("Si prega di fermare PDF ")
            ElseIf ComboBox语言.SelectedIndex = 7 Then
                MsgBox("Por favor, detenga PDF")
            End If

            isOCRworking = False
            Exit Sub
        End If

        Dim FileType = "", itemIndex As ListViewItem
        For Each itemIndex In ListView1.SelectedItems
            Dim savepathlist As String()
            ocrPathInput = itemIndex.Name
            Dim savepath As String = ""
            ' Splits Name on every ".", rejoins all but the last piece each followed by ".", then
            ' appends the extension chosen by Config.文件格式OCRIndex. Example: C:\scan\a.01.jpg gives
            ' pieces C:\scan\a, 01 and jpg, so savepath is C:\scan\a.01. and index 2 yields
            ' C:\scan\a.01.pdf.
            savepathlist = Split(ocrPathInput, ".")

            FileType = savepathlist(savepathlist.Length - 1)

            For i As Integer = 0 To savepathlist.Length - 2
                savepath = savepath + savepathlist(i) + "."
            Next

            ' An index outside 0 to 3 leaves ocrSavePath at whatever an earlier run set.
            If (Config.文件格式OCRIndex = 0) Then
                ocrSavePath = savepath + "txt"
            ElseIf (Config.文件格式OCRIndex = 1) Then
                ocrSavePath = savepath + "doc"
            ElseIf (Config.文件格式OCRIndex = 2) Then
                ocrSavePath = savepath + "pdf"
            ElseIf (Config.文件格式OCRIndex = 3) Then
                ocrSavePath = savepath + "xls"
            End If

            ' The shared fields are written before the PDF check, so a rejected PDF still leaves
            ' them pointing at it.
            ocrImgPath = ocrPathInput
        Next
        ' LCase makes the check case-insensitive, so PDF and pdf are both rejected.
        If LCase(FileType) = "pdf" Then
            If ComboBox语言.SelectedIndex = 0 Then
                MsgBox("拍照图片不能是PDF")
            ElseIf ComboBox语言.SelectedIndex = 1 Then
                MsgBox("拍照圖片不能是PDF")
            ElseIf ComboBox语言.SelectedIndex = 2 Then
                MsgBox("The photo cannot be pdf")
            ElseIf ComboBox语言.SelectedIndex = 3 Then
                MsgBox("写真を撮るのはPDFではいけません")
            ElseIf ComboBox语言.SelectedIndex = 4 Then
                MsgBox("L'image photographique ne peut pas être PDF")
            ElseIf ComboBox语言.SelectedIndex = 5 Then
                MsgBox("Fotos können nicht PDF sein")
            ElseIf ComboBox语言.SelectedIndex = 6 Then
                MsgBox("La foto non può essere pdf ")
            ElseIf ComboBox语言.SelectedIndex = 7 Then
                MsgBox("Las fotos no pueden estar en formato PDF")
            End If
            isOCRworking = False
            Exit Sub
        End If

        WaitForm.Show()
        ' Centres the wait form on the primary screen's working area. For a 1920-wide area and a
        ' 300-wide form, Left is 960 minus 150, which is 810.
        WaitForm.Left = (Screen.PrimaryScreen.WorkingArea.Width / 2) - (WaitForm.Width / 2)
        WaitForm.Top = (Screen.PrimaryScreen.WorkingArea.Height / 2) - (WaitForm.Height / 2)

        '  就是下面两行将原来的主线程改成了多线程
        Dim myThread2 As New Threading.Thread(AddressOf OcrDoData)
        ' The worker reads ocrSavePath and ocrImgPath, so both must be set before Start.
        myThread2.Start()

    End Sub

    ''' <summary>
    ''' Stores the checkbox state in Config as 1 or 0.
    ''' </summary>
    Private Sub CheckBoxPDFName_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxPDFName.CheckedChanged
        If CheckBoxPDFName.Checked = True Then
            Config.isPDFName = 1
        Else
            Config.isPDFName = 0
        End If
    End Sub

    ''' <summary>
    ''' Uses the same output-path derivation as the menu handler, but takes the extension index from
    ''' type, then starts OcrDoDataDeleteImg. It checks no selection, WaitForm or isOCRworking
    ''' state.
    ''' </summary>
    Private Sub OcrRisdu(ByVal name As String, ByVal type As Integer)
        Dim savepathlist As String()
        Dim savepath As String = ""
        savepathlist = Split(name, ".")

        For i As Integer = 0 To savepathlist.Length - 2
            savepath = savepath + savepathlist(i) + "."
        Next
        If (type = 0) Then
            ocrSavePath = savepath + "txt"
        ElseIf (type = 1) Then
            ocrSavePath = savepath + "doc"
        ElseIf (type = 2) Then
            ocrSavePath = savepath + "pdf"
        ElseIf (type = 3) Then
            ocrSavePath = savepath + "xls"
        End If

        ocrImgPath = name
        WaitForm.Show()
        WaitForm.Left = (Screen.PrimaryScreen.WorkingArea.Width / 2) - (WaitForm.Width / 2)
        WaitForm.Top = (Screen.PrimaryScreen.WorkingArea.Height / 2) - (WaitForm.Height / 2)

        '就是下面两行将原来的主线程改成了多线程
        Dim myThread2 As New Threading.Thread(AddressOf OcrDoDataDeleteImg)
        myThread2.Start()
    End Sub

    ''' <summary>
    ''' Runs on the worker thread. UI work goes through Invoke because WinForms controls may only be
    ''' touched from the thread that created them.
    ''' </summary>
    Private Sub OcrDoData()

        Dim initRe As Integer = InitOcrFun
        ' A zero result from InitOcrFun ends the thread here, after clearing the working flag and
        ' hiding the wait form, before recognition and before the UI callback.
        If initRe = 0 Then
            isOCRworking = False
            Invoke(New MethodInvoker(Sub() WaitForm.Hide()))
            Return
        End If

        ' isInitOcr is set only after InitOcrFun returns nonzero.
        isInitOcr = True

        ' The shared paths are copied to locals once, at the start of the run.
        Dim ocrPathoutput As String = ocrSavePath
        Dim ocrPathInput As String = ocrImgPath

        DiscernOcrFun(ocrPathInput, ocrPathoutput)

        DeinitOcrFun()
        isOCRworking = False
        ' Completion is reported by calling RefrehButton录像 on the UI thread with 5. WaitForm is
        ' not hidden directly on this path.
        Invoke(New ThreadUiRefrehButton录像(AddressOf RefrehButton录像), 5)
    End Sub

    ''' <summary>
    ''' Worker started by OcrRisdu. Unlike OcrDoData, a zero from InitOcrFun does not stop the run:
    ''' recognition and DeinitOcrFun still run, and only isInitOcr is left unset. Completion is
    ''' reported with 6 instead of 5.
    ''' </summary>
    Private Sub OcrDoDataDeleteImg()

        Dim initRe As Integer = InitOcrFun
        If initRe <> 0 Then
            isInitOcr = True
        End If

        Dim ocrPathoutput As String = ocrSavePath
        Dim ocrPathInput As String = ocrImgPath

        DiscernOcrFun(ocrPathInput, ocrPathoutput)
        DeinitOcrFun()
        isOCRworking = False
        Invoke(New ThreadUiRefrehButton录像(AddressOf RefrehButton录像), 6)
    End Sub

    ''' <summary>
    ''' Text-only OCR, guarded by isOCRworking instead of WaitForm. It returns without a message
    ''' when the selection count is not one, has no PDF-type check, and always writes a .txt beside
    ''' the image.
    ''' </summary>
    Private Sub TxtToolStripMenuItem_Click(sender As Object, e As EventArgs)
        If (isOCRworking) Then
            Exit Sub
        End If

        isOCRworking = True

        If (ListView1.SelectedItems.Count <> 1) Then
            isOCRworking = False
            Exit Sub
        End If
        If (CheckBox多页PDF.Checked) Then
            If ComboBox语言.SelectedIndex = 0 Then
                MsgBox("当前为多页PDF状态，如需预览请先停止多页PDF!")
            ElseIf ComboBox语言.SelectedIndex = 1 Then
                MsgBox("當前為多頁PDF狀態,如需預覽請先停止多頁PDF")
            ElseIf ComboBox语言.SelectedIndex = 2 Then
                MsgBox("Please stop PDF")
            ElseIf ComboBox语言.SelectedIndex = 3 Then
                MsgBox("現在は複数のページのPDF状態です。プレビューが必要なら、複数のページのPDFを停止してください!")
            ElseIf ComboBox语言.SelectedIndex = 4 Then
                MsgBox("Actuellement, il s'agit d'un état PDF Multi - pages. Pour prévisualiser, veuillez d'abord arrêter le PDF Multi - pages")
            ElseIf ComboBox语言.SelectedIndex = 5 Then
                MsgBox("Der aktuelle Status ist mehrseitiges PDF. Um eine Vorschau zu sehen, bitte mehrere Seiten PDF zuerst stoppen")
            ElseIf ComboBox语言.SelectedIndex = 6 Then
                MsgBox("Si prega di fermare PDF ")
            ElseIf ComboBox语言.SelectedIndex = 7 Then
                MsgBox("Por favor, detenga PDF")
            End If
            isOCRworking = False
            Exit Sub
        End If

        For Each itemIndex As ListViewItem In ListView1.SelectedItems
            Dim vv As String = itemIndex.Name
            Dim savepathlist As String()
            Dim savepath = ""
            savepathlist = Split(vv, ".")

            For i As Integer = 0 To savepathlist.Length - 2
                savepath = savepath + savepathlist(i) + "."
            Next

            ' The extension is always txt, whatever Config.文件格式OCRIndex holds.
            ocrSavePath = savepath + "txt"
            ocrImgPath = vv
        Next
        WaitForm.Show()
        WaitForm.Left = (Screen.PrimaryScreen.WorkingArea.Width / 2) - (WaitForm.Width / 2)
        WaitForm.Top = (Screen.PrimaryScreen.WorkingArea.Height / 2) - (WaitForm.Height / 2)

        ' Shares OcrDoData with the menu handler, so it also reports completion with 5.
        Dim myThread As New Threading.Thread(AddressOf OcrDoData)
        myThread.Start()
    End Sub
End Class
