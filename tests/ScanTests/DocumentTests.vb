''' <summary>The image list and what it makes: rename/delete, PDF, TIFF, multi-page PDF, password, merge.</summary>
<Collection("App")>
Public Class DocumentTests
    Private Shared ReadOnly Folder As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), "in")

    ''' <summary>Writes a picture of one colour in the format its extension names.</summary>
    Private Shared Function Picture(ByVal name As String, ByVal c As Color, Optional ByVal w As Integer = 300, Optional ByVal h As Integer = 400) As String
        Directory.CreateDirectory(Folder)
        Dim file = Path.Combine(Folder, name)
        Dim fmt = New Dictionary(Of String, Imaging.ImageFormat) From {{".png", Imaging.ImageFormat.Png}, {".bmp", Imaging.ImageFormat.Bmp}, {".tiff", Imaging.ImageFormat.Tiff}, {".jpg", Imaging.ImageFormat.Jpeg}}(Path.GetExtension(name))
        Using bm As New Bitmap(w, h, Imaging.PixelFormat.Format24bppRgb), g = Graphics.FromImage(bm)
            g.Clear(c)
            bm.Save(file, fmt)
        End Using
        Return file
    End Function

    ''' <summary>
    ''' Runs act on the UI thread. Each modal window it opens meanwhile is answered there: the file
    ''' dialog and InputPassword get reply, anything else (message boxes) is closed. Returns the
    ''' kinds of window shown.
    ''' </summary>
    Friend Shared Function Answering(ByVal act As Action, Optional ByVal reply As String = "") As List(Of String)
        Dim shown As New List(Of String)
        Dim busy = True
        Dim answer As Action = Sub()
                                   For Each f In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.Modal AndAlso x.Visible).ToList()
                                       shown.Add(f.GetType().Name)
                                       Dim box = f.Controls.OfType(Of ComboBox)().FirstOrDefault(Function(x) x.DropDownStyle = ComboBoxStyle.DropDown)
                                       If TypeOf f Is Scan.InputPassword Then
                                           CType(f, Scan.InputPassword).TextBox1.Text = reply
                                           CType(f, Scan.InputPassword).Button确定.PerformClick()
                                       ElseIf box IsNot Nothing Then
                                           box.Text = reply
                                           f.Controls.OfType(Of Button)().First(Function(b) b.Text = "Open").PerformClick()
                                       Else
                                           f.Close()
                                       End If
                                   Next
                               End Sub
        Dim watcher As New Threading.Thread(Sub()
                                                While busy
                                                    Threading.Thread.Sleep(200)
                                                    Main.Invoke(answer)
                                                End While
                                            End Sub)
        watcher.Start()
        OnUi(act)
        busy = False
        watcher.Join()
        Return shown
    End Function

    ''' <summary>Adds the files to the list through ButtonLoad and its open dialog (which ticks 保留素材: put back).</summary>
    Private Shared Sub Load(ByVal ParamArray files() As String)
        Dim keep = OnUi(Function() Main.CheckBox保留素材.Checked)
        Answering(Sub() Main.ButtonLoad.PerformClick(), String.Join(" ", files.Select(Function(f) """" & f & """")))
        OnUi(Sub() Main.CheckBox保留素材.Checked = keep)
    End Sub

    Private Shared Sub SelectOnly(ByVal ParamArray files() As String)
        OnUi(Sub()
                 For Each item As ListViewItem In Main.ListView1.Items
                     item.Selected = files.Contains(item.Name)
                 Next
             End Sub)
    End Sub

    ''' <summary>Runs act and returns the files of that extension it added to the save folder.</summary>
    Private Shared Function Written(ByVal ext As String, ByVal act As Action) As String()
        Dim dir = OnUi(Function() Main.TextBox文件目录.Text).Replace("\", "/")
        Dim before = Directory.GetFiles(dir, "*" & ext)
        act()
        Return Directory.GetFiles(dir, "*" & ext).Except(before).ToArray()
    End Function

    ''' <summary>Mono's list view edits a label in a text box of its own; leaving the box ends the edit.</summary>
    Private Shared Sub TypeLabel(ByVal text As String)
        Dim flags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
        Dim items = GetType(ListView).GetField("item_control", flags).GetValue(Main.ListView1)
        CType(items.GetType().GetField("edit_text_box", flags).GetValue(items), TextBox).Text = text
        Main.TextBox命名.Focus()
    End Sub

    Private Shared Function Names() As String()
        Return OnUi(Function() Main.ListView1.Items.Cast(Of ListViewItem)().Select(Function(i) i.Name).ToArray())
    End Function

    ''' <summary>Pages of the PDF, read by PDFsharp (with the password given).</summary>
    Private Shared Function Pages(ByVal pdf As String, Optional ByVal password As String = Nothing) As Integer
        Return PdfSharp.Pdf.IO.PdfReader.Open(pdf, password, PdfSharp.Pdf.IO.PdfDocumentOpenMode.Import).PageCount
    End Function

    ''' <summary>The colour (R, G or B) in the middle of each page, rendered by pdftoppm.</summary>
    Private Shared Function PageColours(ByVal pdf As String) As String
        Dim prefix = Path.Combine(Folder, Path.GetRandomFileName())
        Process.Start(New ProcessStartInfo("pdftoppm", "-r 10 -png """ & pdf & """ " & prefix) With {.UseShellExecute = False}).WaitForExit()
        Return String.Concat(Directory.GetFiles(Folder, Path.GetFileName(prefix) & "*.png").OrderBy(Function(f) f).Select(Function(f) Hue(f, -1, -1)))
    End Function

    ''' <summary>R, G, B or W (white) at x, y of the image file (-1: the middle).</summary>
    Private Shared Function Hue(ByVal file As String, ByVal x As Integer, ByVal y As Integer) As String
        Using bm As New Bitmap(file)
            Dim c = bm.GetPixel(If(x < 0, bm.Width \ 2, x), If(y < 0, bm.Height \ 2, y))
            Return If(c.R > 200 AndAlso c.G > 200 AndAlso c.B > 200, "W", If(c.R > c.G AndAlso c.R > c.B, "R", If(c.G > c.B, "G", "B")))
        End Using
    End Function

    <Fact>
    Public Sub RenameAndDeleteChangeTheFileAndTheList()
        Start()
        Dim a = Picture("j11a.jpg", Color.Red), b = Picture("j11b.tiff", Color.Blue)
        Load(a, b)
        Assert.Contains(b, Names())
        ' With both selected, the first one is renamed.
        SelectOnly(a, b)
        OnUi(Sub()
                 Main.重命名ToolStripMenuItem.PerformClick()
                 TypeLabel("j11c.jpg")
             End Sub)
        Dim c = Path.Combine(Folder, "j11c.jpg")
        Assert.True(File.Exists(c) And Not File.Exists(a) And File.Exists(b))
        Assert.Contains(c, Names())
        Assert.Equal("j11c.jpg", OnUi(Function() Main.ListView1.Items(c).Text))
        SelectOnly(c)
        OnUi(Sub() Main.删除ToolStripMenuItem.PerformClick())
        Assert.False(File.Exists(c))
        Assert.DoesNotContain(c, Names())
    End Sub

    <Fact>
    Public Sub DraggingAnItemMovesItWithItsThumbnail()
        Start()
        Dim r = Picture("drag-r.png", Color.Red), g = Picture("drag-g.png", Color.Green), b = Picture("drag-b.png", Color.Blue)
        Load(r, g, b)
        Dim n = OnUi(Function() Main.ListView1.Items.Count) - 3
        Dim drop = Sub(source As Integer, target As Integer)
                       OnUi(Sub()
                                Dim lv = Main.ListView1
                                Dim at = lv.PointToScreen(lv.Items(target).Bounds.Location + New Size(5, 5))
                                GetType(Scan.Scan).GetMethod("ListView1_DragDrop", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Main,
                                    {lv, New DragEventArgs(New DataObject(lv.Items(source)), 0, at.X, at.Y, DragDropEffects.All, DragDropEffects.Move)})
                            End Sub)
                   End Sub
        Dim colour = Function(c As Color) If(c.R > 200, "R", If(c.G > 100, "G", "B"))
        Dim thumbs = Function() OnUi(Function() String.Concat(Enumerable.Range(n, Main.ImageList1.Images.Count - n).Select(Function(i) colour(CType(Main.ImageList1.Images(i), Bitmap).GetPixel(50, 37)))))
        drop(n + 2, n)
        Assert.Equal({b, r, g}, Names().Skip(n))
        Assert.Equal("BRG", thumbs())
        drop(n, n + 2)
        Assert.Equal({r, g, b}, Names().Skip(n))
        Assert.Equal("RGB", thumbs())
        ' after a delete, which rebuilds the lists as well
        SelectOnly(r)
        OnUi(Sub() Main.删除ToolStripMenuItem.PerformClick())
        drop(n + 1, n)
        Assert.Equal({b, g}, Names().Skip(n))
        Assert.Equal("BG", thumbs())
    End Sub

    <Fact>
    Public Sub RenameToAnExistingNameChangesNothing()
        Start()
        Dim a = Picture("clash-a.png", Color.Red), b = Picture("clash-b.png", Color.Blue)
        Load(a, b)
        SelectOnly(a)
        Dim shown = Answering(Sub()
                                  Main.重命名ToolStripMenuItem.PerformClick()
                                  TypeLabel("clash-b.png")
                              End Sub)
        Assert.Equal({"MessageBoxForm"}, shown)
        Assert.Equal("R", Hue(a, -1, -1))
        Assert.Equal("B", Hue(b, -1, -1))
        ' The next move of the mouse over the list ends the refusal and shows the old name.
        OnUi(Sub() GetType(Control).GetMethod("OnMouseMove", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Main.ListView1, {New MouseEventArgs(MouseButtons.None, 0, 1, 1, 0)}))
        Assert.Equal("clash-a.png", OnUi(Function() Main.ListView1.Items(a).Text))
    End Sub

    <Fact>
    Public Sub PdfHasOnePagePerImageInListOrderAndTifIsWritten()
        Start()
        ' List order green, red, blue: the pages follow it, not the file names.
        Dim files = {Picture("j12b.tiff", Color.Lime), Picture("j12a.jpg", Color.Red), Picture("j12c.bmp", Color.Blue)}
        Load(files)
        ' The first image opens the TIFF. libgdiplus has no Image.SaveAdd, so the others are missing.
        SelectOnly(files)
        Dim tif = Written(".tiff", Sub() OnUi(Sub() Main.ButtonTIF.PerformClick()))
        Assert.Single(tif)
        Assert.Equal("G", Hue(tif(0), -1, -1))
        OnUi(Sub() Main.CheckBoxPDFName.Checked = False)
        SelectOnly(files)
        Dim pdf = Written(".pdf", Sub() Answering(Sub() Main.ButtonPDF.PerformClick()))
        Assert.Single(pdf)
        Assert.Equal(3, Pages(pdf(0)))
        Assert.Equal("GRB", PageColours(pdf(0)))
    End Sub

    <Fact>
    Public Sub NothingSelectedWritesNothingAndSaysSo()
        Start()
        SelectOnly()
        Dim shown As New List(Of String)
        Assert.Empty(Written(".pdf", Sub() shown.AddRange(Answering(Sub() Main.ButtonPDF.PerformClick()))))
        Assert.Empty(Written(".tiff", Sub() shown.AddRange(Answering(Sub() Main.ButtonTIF.PerformClick()))))
        Assert.Equal({"MessageBoxForm", "MessageBoxForm"}, shown)
    End Sub

    ''' <summary>
    ''' Takes the photos during one multi-page PDF run, with the file type (index) and 保留素材 given,
    ''' waiting for each in the list, and returns the PDFs written.
    ''' </summary>
    Private Shared Function MultiPageRun(ByVal type As Integer, ByVal kept As Boolean, ByVal photos As Integer) As String()
        Start()
        Assert.True(WaitFor(Function() Main.xxptr <> IntPtr.Zero), "no frame")
        Dim keep = OnUi(Function() Main.CheckBox保留素材.Checked)
        Return Written(".pdf", Sub()
                                   OnUi(Sub()
                                            Main.CheckBoxPDFName.Checked = False
                                            Main.ComboBox文件类型.SelectedIndex = type
                                            Main.CheckBox保留素材.Checked = kept
                                            Main.CheckBox多页PDF.Checked = True
                                        End Sub)
                                   For page = 1 To photos
                                       Dim count As Integer = OnUi(Function() Main.ListView1.Items.Count)
                                       Dim added As Integer = If(page = 1, 1, 0) + If(kept, 1, 0)
                                       Dim n = page
                                       OnUi(Sub() Main.Button主头拍照.PerformClick())
                                       Assert.True(WaitFor(Function() Main.Label12.Text = CStr(n) And Main.ListView1.Items.Count >= count + added), "page " & n)
                                   Next
                                   OnUi(Sub()
                                            Main.CheckBox多页PDF.Checked = False
                                            Main.CheckBox保留素材.Checked = keep
                                            Main.ComboBox文件类型.SelectedIndex = 1
                                        End Sub)
                               End Sub)
    End Function

    <Fact>
    Public Sub MultiPagePdfCollectsThePhotosTakenWhileOn()
        Dim pdf = MultiPageRun(1, False, 2)
        Assert.Single(pdf)
        Assert.Equal(2, Pages(pdf(0)))
        Assert.Contains(pdf(0), Names().Select(Function(n) n.Replace("\", "/")))
        ' On and off without a photo: nothing is written or encrypted, no password is asked.
        OnUi(Sub() Main.CheckBoxPDF加密.Checked = True)
        Dim shown = Answering(Sub()
                                  Main.CheckBox多页PDF.Checked = True
                                  Main.CheckBox多页PDF.Checked = False
                              End Sub)
        OnUi(Sub() Main.CheckBoxPDF加密.Checked = False)
        Assert.Empty(shown)
        Assert.Equal(2, Pages(pdf(0)))
    End Sub

    <Fact>
    Public Sub MultiPagePdfAndTheKeptPdfPhotosEachHoldTheirPages()
        Assert.Equal({1, 1, 1, 3}, MultiPageRun(3, True, 3).Select(Function(f) Pages(f)).OrderBy(Function(n) n))
    End Sub

    <Fact>
    Public Sub EncryptedPdfOpensOnlyWithItsPassword()
        Start()
        Dim a = Picture("j14.jpg", Color.Red)
        Load(a)
        OnUi(Sub()
                 Main.CheckBoxPDFName.Checked = False
                 Main.CheckBoxPDF加密.Checked = True
             End Sub)
        SelectOnly(a)
        Dim shown As New List(Of String)
        Dim pdf = Written(".pdf", Sub() shown = Answering(Sub() Main.ButtonPDF.PerformClick(), "s3cret"))
        OnUi(Sub() Main.CheckBoxPDF加密.Checked = False)
        Assert.Equal("InputPassword", shown(0))
        Assert.ThrowsAny(Of Exception)(Sub() Pages(pdf(0)))
        Assert.ThrowsAny(Of Exception)(Sub() Pages(pdf(0), "wrong"))
        ' No password built into the program opens it either.
        Assert.ThrowsAny(Of Exception)(Sub() Pages(pdf(0), "e-iceblue"))
        Assert.Equal(1, Pages(pdf(0), "s3cret"))
    End Sub

    <Fact>
    Public Sub ManualMergeStacksOrPlacesSideBySideWithTheGap()
        Start()
        Dim a = Picture("j15a.png", Color.Red, 300, 400), b = Picture("j15b.tiff", Color.Blue, 200, 100)
        Load(a, b)
        OnUi(Sub()
                 Main.TabControl1.SelectedTab = Main.TabPage3
                 Main.ComboBox文件类型.SelectedIndex = 4
                 Main.TextBox手动合并间隔.Text = "10"
             End Sub)
        ' Size and colours (at x, y pairs) of the image the merge button writes.
        Dim merge = Function(sideBySide As Boolean, xy As Integer()) As String
                        OnUi(Sub() If sideBySide Then Main.RadioButton7.Checked = True Else Main.RadioButton6.Checked = True)
                        SelectOnly(a, b)
                        Dim file = Written(".png", Sub() Answering(Sub() Main.Button手动合并.PerformClick()))(0)
                        Using img = Image.FromFile(file)
                            Return img.Width & "x" & img.Height & " " & String.Concat(Enumerable.Range(0, xy.Length \ 2).Select(Function(i) Hue(file, xy(2 * i), xy(2 * i + 1))))
                        End Using
                    End Function
        ' The narrower image is centred below the first, the shorter one beside it, after the gap.
        Dim down = merge(False, {150, 200, 150, 405, 150, 460, 20, 460})
        Threading.Thread.Sleep(20) ' the names are times to the hundredth of a second
        Dim across = merge(True, {150, 200, 305, 200, 400, 200, 400, 20})
        OnUi(Sub()
                 Main.RadioButton6.Checked = True
                 Main.TextBox手动合并间隔.Text = ""
                 Main.ComboBox文件类型.SelectedIndex = 1
                 Main.TabControl1.SelectedTab = Main.TabPage1
             End Sub)
        Assert.Equal("300x510 RWBW", down)
        Assert.Equal("510x400 RWBW", across)
    End Sub
End Class
