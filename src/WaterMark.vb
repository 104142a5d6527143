''' <summary>
''' Editor of Scan.mWaterMark, the settings ConfigWaterMark draws with. Load shows the current
''' values; OK writes them back into Scan.mWaterMark and saves them with Scan.SaveConfig.
''' </summary>
Public Class WaterMark

    '窗体加载
    Private Sub WaterMark_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        TextBox水印内容.Text = Scan.mWaterMark.水印内容
        SetIndex(ComboBox字体, Scan.mWaterMark.字体Index)
        SetIndex(ComboBox颜色, Scan.mWaterMark.colorIndex)
        SetValue(NumericUpDown大小, Scan.mWaterMark.fontsize)
        SetValue(NumericUpDown不透明度, Scan.mWaterMark.alpa)
        SetValue(NumericUpDown偏移X, Scan.mWaterMark.offsetX)
        SetValue(NumericUpDown偏移Y, Scan.mWaterMark.offsetY)
        SetValue(NumericUpDown角度, Scan.mWaterMark.angle)
        SetValue(NumericUpDown行距, Scan.mWaterMark.watermarkrowspacing)
        CheckBox全屏水印.Checked = (Scan.mWaterMark.全屏水印 <> 0)
        CheckBox添加时间.Checked = Scan.mWaterMark.isAddTime
    End Sub

    '确定
    Private Sub Button确定_Click(sender As Object, e As EventArgs) Handles Button确定.Click
        Scan.mWaterMark.水印内容 = TextBox水印内容.Text
        Scan.mWaterMark.字体Index = ComboBox字体.SelectedIndex
        Scan.mWaterMark.colorIndex = ComboBox颜色.SelectedIndex
        Scan.mWaterMark.fontsize = CInt(NumericUpDown大小.Value)
        Scan.mWaterMark.alpa = CInt(NumericUpDown不透明度.Value)
        Scan.mWaterMark.offsetX = CInt(NumericUpDown偏移X.Value)
        Scan.mWaterMark.offsetY = CInt(NumericUpDown偏移Y.Value)
        Scan.mWaterMark.angle = CInt(NumericUpDown角度.Value)
        Scan.mWaterMark.watermarkrowspacing = CInt(NumericUpDown行距.Value)
        If CheckBox全屏水印.Checked Then
            Scan.mWaterMark.全屏水印 = 1
        Else
            Scan.mWaterMark.全屏水印 = 0
        End If
        Scan.mWaterMark.isAddTime = CheckBox添加时间.Checked
        Scan.SaveConfig()
        Me.Close()
    End Sub

    '取消
    Private Sub Button取消_Click(sender As Object, e As EventArgs) Handles Button取消.Click
        Me.Close()
    End Sub

    ' A stored value outside the box's range is shown at the nearest end (setting Value outside
    ' Minimum..Maximum throws).
    Private Sub SetValue(ByVal box As NumericUpDown, ByVal value As Integer)
        box.Value = Math.Max(box.Minimum, Math.Min(box.Maximum, CDec(value)))
    End Sub

    ' An index the list does not have selects the first entry.
    Private Sub SetIndex(ByVal box As ComboBox, ByVal index As Integer)
        If index >= 0 And index < box.Items.Count Then
            box.SelectedIndex = index
        Else
            box.SelectedIndex = 0
        End If
    End Sub
End Class
