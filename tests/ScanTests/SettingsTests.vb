<Collection("App")>
Public Class SettingsTests
    <Fact>
    Public Sub SettingsComeBackInANewWindow()
        Start()
        OnUi(Sub()
                 Main.ComboBox文件类型.SelectedIndex = 4
                 Main.RadioButton缩放.Checked = True
                 Main.SaveConfig()
             End Sub)
        Dim restored = OnUi(Function()
                                Using second As New Scan.Scan()
                                    second.Show()
                                    Return {second.ComboBox文件类型.SelectedIndex, If(second.RadioButton缩放.Checked, 1, 0)}
                                End Using
                            End Function)
        OnUi(Sub() Main.ComboBox文件类型.SelectedIndex = 1)
        Assert.Equal({4, 1}, restored)
    End Sub
End Class
