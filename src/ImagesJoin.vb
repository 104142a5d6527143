''' <summary>
''' Top-most window beside the main form while merge shooting is on: Scan puts the latest shot in
''' PictureBox1 and the shot count (then "done") in Label1.
''' </summary>
Public Class ImagesJoin

    Public Sub New()

        '此调用是设计器所必需的。
        InitializeComponent()

        ' Runs after InitializeComponent so the chosen language replaces the designer's Chinese
        ' text.
        SetLanguage()

    End Sub

    Private Sub SetLanguage()
        ' 0 Simplified Chinese (designer text), 1 Traditional Chinese, any other language English.
        If Scan.ComboBox语言.SelectedIndex = 1 Then
            Text = "圖像合併"
        ElseIf Scan.ComboBox语言.SelectedIndex >= 2 Then
            Text = "Image Merge"
        End If
    End Sub

    Private Sub ImagesJoin_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' 13 is Enter: requests one shot, as in ShenFenZheng; other keys do nothing.
        If e.KeyValue = 13 Then
            Scan.isGetBmp = True
        End If
    End Sub

    Private Sub ImagesJoin_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' Closing the window ends merge shooting; when the box is already clear nothing happens.
        Scan.CheckBox图像合并.Checked = False
    End Sub
End Class
