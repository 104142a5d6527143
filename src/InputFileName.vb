''' <summary>
''' Modal prompt for a file name (naming mode 4 and the multi-page PDF name). The default
''' instance keeps FileNameStr after it closes, because callers reuse the last name while
''' WiseShoot or TimingShot is visible. "" means no name: Cancel and the title-bar close leave "".
''' </summary>
Public Class InputFileName

    Public FileNameStr As String = ""

    '显示时清空
    Private Sub InputFileName_VisibleChanged(sender As Object, e As EventArgs) Handles MyBase.VisibleChanged
        If Me.Visible Then
            Me.DialogResult = System.Windows.Forms.DialogResult.None
            FileNameStr = ""
            TextBox1.Text = ""
            Label1.Text = "请输入文件名："
            Label1.ForeColor = SystemColors.ControlText
            Me.ActiveControl = TextBox1
        End If
    End Sub

    '确定 (also Enter, through AcceptButton)
    Private Sub Button确定_Click(sender As Object, e As EventArgs) Handles Button确定.Click
        Dim name As String = TextBox1.Text.Trim()
        ' A file name may not hold any of \ / : * ? " < > |: the dialog says so in Label1 and stays
        ' open. (No MsgBox: one owned by this undisposed default instance makes Mono's finalizers
        ' fail when the program ends.)
        If name.IndexOfAny("\/:*?""<>|".ToCharArray()) >= 0 Then
            Label1.Text = "文件名不能包含 \ / : * ? "" < > |"
            Label1.ForeColor = Color.Red
            TextBox1.Focus()
            Exit Sub
        End If
        FileNameStr = name
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    '取消 (also Esc, through CancelButton)
    Private Sub Button取消_Click(sender As Object, e As EventArgs) Handles Button取消.Click
        FileNameStr = ""
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
End Class
