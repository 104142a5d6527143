''' <summary>
''' Sets file type, scaling, colour boxes and naming text on the main window, saves them with
''' SaveConfig, and checks that a new Scan.Scan window opens with the same values, an emptied name
''' included.
''' </summary>
<Collection("App")>
Public Class SettingsTests
    <Fact>
    Public Sub SettingsComeBackInANewWindow()
        Start()
        OnUi(Sub()
                 Main.ComboBox文件类型.SelectedIndex = 4
                 Main.RadioButton缩放.Checked = True
                 Main.GrayCheckBox.Checked = True
                 Main.ColorCheckBox.Checked = False
                 Main.TextBox命名.Text = ""
                 Main.SaveConfig()
             End Sub)
        Dim restored = OnUi(Function()
                                ' Show raises the form's Load event before its controls are read;
                                ' Using disposes the window once the values are copied out.
                                Using second As New Scan.Scan()
                                    second.Show()
                                    Return {CStr(second.ComboBox文件类型.SelectedIndex), CStr(second.RadioButton缩放.Checked), CStr(second.GrayCheckBox.Checked), CStr(second.ColorCheckBox.Checked), second.TextBox命名.Text}
                                End Using
                            End Function)
        OnUi(Sub()
                 Main.ComboBox文件类型.SelectedIndex = 1
                 Main.ColorCheckBox.Checked = True
                 Main.GrayCheckBox.Checked = False
                 Main.TextBox命名.Text = "IMG"
             End Sub)
        ' Asserting after the reset keeps a mismatch from leaving the main window with these
        ' settings.
        Assert.Equal({"4", "True", "True", "False", ""}, restored)
    End Sub
End Class
