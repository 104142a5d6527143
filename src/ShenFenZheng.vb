''' <summary>
''' Shows an ID-card copy prompt and hands control back to the Scan form through that form's default
''' instance. The prompt text is chosen from Scan's language combo box. Pressing Enter raises
''' Scan.isGetBmp. Closing the dialog unchecks Scan's ID-card checkbox and copies Scan.上一次纠边 into
''' both myMainCam.isJiuPian and Config.是否纠偏.
''' </summary>
Public Class ShenFenZheng


    Public Sub New()

        '此调用是设计器所必需的。
        InitializeComponent()

        ' Must run after InitializeComponent, because it writes to the title and label that
        ' InitializeComponent creates.
        SetLanguage()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Private Sub SetLanguage()
        ' Indexes 0 to 7 each set a title and prompt; any other index, including -1 when nothing
        ' is selected, leaves the designer text unchanged.
        If Scan.ComboBox语言.SelectedIndex = 0 Then
            Text = "身份证复印"
            Label身份证.Text = "请拍摄身份证正面"
        ElseIf Scan.ComboBox语言.SelectedIndex = 1 Then
            Text = "身份證複印"
            Label身份证.Text = "請拍攝身份證正面"
        ElseIf Scan.ComboBox语言.SelectedIndex = 2 Then
            Text = "ID Card Copy"
            Label身份证.Text = "The front side"
        ElseIf Scan.ComboBox语言.SelectedIndex = 3 Then
            Text = "身分証のコピー"
            Label身份证.Text = "身分証の正面を撮影してください"
        ElseIf Scan.ComboBox语言.SelectedIndex = 4 Then
            Text = "Copie de la carte d'identité"
            Label身份证.Text = "Veuillez prendre une photo du recto de votre carte d'identité"
        ElseIf Scan.ComboBox语言.SelectedIndex = 5 Then
            Text = "ID Karte kopieren"
            Label身份证.Text = "Bitte fotografieren Sie die Vorderseite Ihres Personalausweises"
        ElseIf Scan.ComboBox语言.SelectedIndex = 6 Then
            Text = "Copia carta d'identità"
            Label身份证.Text = "Il lato anteriore "
        ElseIf Scan.ComboBox语言.SelectedIndex = 7 Then
            Text = "Copia de la tarjeta de identidad"
            Label身份证.Text = "Fachada"
        End If
    End Sub

    Private Sub Scan_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' Key value 13 is Enter; this only sets the flag and never clears it.
        If e.KeyValue = 13 Then
            Scan.isGetBmp = True
        End If

    End Sub

    Private Sub ShenFenZheng_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Scan.CheckBox身份证.Checked = False
        ' Both fields are written from the same source, so the camera state and the saved config
        ' agree after the dialog closes.
        Scan.myMainCam.isJiuPian = Scan.上一次纠边
        Scan.Config.是否纠偏 = Scan.上一次纠边

    End Sub
End Class
