''' <summary>
''' Modal prompt for the user password of an encrypted PDF. PdfEncrypt uses whatever PasswordStr
''' holds afterwards: Cancel and the title-bar close leave "".
''' </summary>
Public Class InputPassword

    Public PasswordStr As String = ""

    '显示时清空
    Private Sub InputPassword_VisibleChanged(sender As Object, e As EventArgs) Handles MyBase.VisibleChanged
        If Me.Visible Then
            Me.DialogResult = System.Windows.Forms.DialogResult.None
            PasswordStr = ""
            TextBox1.Text = ""
            Me.ActiveControl = TextBox1
        End If
    End Sub

    '确定 (also Enter, through AcceptButton)
    Private Sub Button确定_Click(sender As Object, e As EventArgs) Handles Button确定.Click
        PasswordStr = TextBox1.Text
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    '取消 (also Esc, through CancelButton)
    Private Sub Button取消_Click(sender As Object, e As EventArgs) Handles Button取消.Click
        PasswordStr = ""
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
End Class
