''' <summary>
''' Switches the language combo to English and then to Chinese, reading five captions after each
''' switch. Each set of captions is compared with the values that the shipped .ini file holds for
''' the same keys.
''' </summary>
<Collection("App")>
Public Class LanguageTests
    <Fact>
    Public Sub EnglishCaptionsComeFromItsFileAndChineseOnesBack()
        Start()
        ' These keys pair by position with the captions array below, so both must keep the same
        ' order.
        Dim keys = {"ButtonLoad", "Label6", "TabControl12", "ToolStripButton放大", "ToolStripDelete"}
        Dim captions = Function() OnUi(Function() {Main.ButtonLoad.Text, Main.Label6.Text, Main.TabControl1.TabPages(1).Text,
                                                   Main.ToolStripButton放大.ToolTipText, Main.删除ToolStripMenuItem.Text})
        OnUi(Sub() Main.ComboBox语言.SelectedIndex = 2)
        Dim english = captions()
        OnUi(Sub() Main.ComboBox语言.SelectedIndex = 0)
        Dim chinese = captions()
        Assert.Equal(File("English.ini", keys), english)
        Assert.Equal(File("Chinese.ini", keys), chinese)
    End Sub

    Private Shared ReadOnly Shipped As String = Path.Combine(Path.GetDirectoryName(GetType(Scan.Scan).Assembly.Location), "Language")

    ''' <summary>The values of keys in the language file shipped beside Scan.exe.</summary>
    Private Shared Function File(ByVal name As String, ByVal keys As String()) As String()
        Dim lines = IO.File.ReadAllLines(Path.Combine(Shipped, name))
        ' The first line starting with "key=" wins, and Substring drops the key and the '=' sign.
        ' For example, "Label6=abc" gives "abc". A missing key makes First throw.
        Return keys.Select(Function(k) lines.First(Function(l) l.StartsWith(k & "=")).Substring(k.Length + 1)).ToArray()
    End Function
End Class
