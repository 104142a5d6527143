''' <summary>
''' Runs a small control window for automatic burst shooting, which is driven by the Scan form's
''' 智能连拍 timer. Start, Pause and Stop switch Scan.startWiseShoot and that timer on and off. They
''' also enable and disable this window's buttons so only valid next actions are offered. isStop
''' holds the paused state and count holds the counter shown in Label2. The expanded panel writes
''' exposure, sensitivity and difference values straight into Scan's fields and mirrors them onto
''' Scan's controls and Config. On load, captions follow Scan's language index, and on close the
''' timer stops and Scan's controls are re-enabled.
''' </summary>
Public Class WiseShoot

    '关闭
    Private Sub Button关闭_Click(sender As Object, e As EventArgs) Handles Button关闭.Click
        ' This button can only be pressed while detection is stopped, because Start disables it;
        ' closing by any route still passes through FormClosing, which switches the timer off.
        Me.Close()
    End Sub

    '开始检测
    Private Sub Button开始_Click(sender As Object, e As EventArgs) Handles Button开始.Click
        ' Both the flag and Scan's timer are switched on here, and Stop and the close handler
        ' clear both, so any new way of ending detection must clear both too.
        Scan.startWiseShoot = True
        Scan.Timer智能连拍.Enabled = True
        ' Start and Close are disabled and Pause and Stop are enabled, so while detection runs the
        ' only ways out are pausing, stopping or the window's own close box.
        Button开始.Enabled = False
        Button关闭.Enabled = False
        Button暂停.Enabled = True
        Button停止.Enabled = True
        Label3.Visible = True
    End Sub

    '停止检测
    Private Sub Button停止_Click(sender As Object, e As EventArgs) Handles Button停止.Click
        Scan.startWiseShoot = False
        ' If detection was paused, the pause state is cleared and the Pause caption restored for
        ' the current language, so the next run starts unpaused and its first Pause press pauses
        ' again. An index outside 0 to 7 leaves the caption unchanged.
        If isStop = True Then
            isStop = False
            If Scan.ComboBox语言.SelectedIndex = 0 Then
                Button暂停.Text = "暂停"
            ElseIf Scan.ComboBox语言.SelectedIndex = 1 Then
                Button暂停.Text = "暫停"
            ElseIf Scan.ComboBox语言.SelectedIndex = 2 Then
                Button暂停.Text = "Pause"
            ElseIf Scan.ComboBox语言.SelectedIndex = 3 Then
                Button暂停.Text = "ポーズ"
            ElseIf Scan.ComboBox语言.SelectedIndex = 4 Then
                Button暂停.Text = "Pause"
            ElseIf Scan.ComboBox语言.SelectedIndex = 5 Then
                Button暂停.Text = "Pause"
            ElseIf Scan.ComboBox语言.SelectedIndex = 6 Then
                Button暂停.Text = "Pausa"
            ElseIf Scan.ComboBox语言.SelectedIndex = 7 Then
                Button暂停.Text = "Pausa"
            End If
        End If
        Scan.startWiseShoot = False
        ' The timer is switched off even if a pause had already disabled it, and the buttons
        ' return to the idle layout that Start reversed.
        Scan.Timer智能连拍.Enabled = False
        Button开始.Enabled = True
        Button关闭.Enabled = True
        Button暂停.Enabled = False
        Button停止.Enabled = False
        Label3.Visible = False
        ' The counter is zeroed here and on load, so each run counts from zero; Label2 receives it
        ' through an implicit conversion to text.
        count = 0
        Label2.Text = count
    End Sub

    '检测暂停
    Private Sub Button暂停_Click(sender As Object, e As EventArgs) Handles Button暂停.Click
        ' isStop toggles on each press: the first press pauses detection and shows the Continue
        ' caption, the next resumes it and restores Pause.
        Scan.Timer智能连拍.Enabled = isStop
        ' The timer was set from the old isStop before the flip. Running (False) disables the
        ' timer and becomes paused; paused (True) re-enables it and becomes running.
        If isStop = True Then
            isStop = False
            If Scan.ComboBox语言.SelectedIndex = 0 Then
                Button暂停.Text = "暂停"
            ElseIf Scan.ComboBox语言.SelectedIndex = 1 Then
                Button暂停.Text = "暫停"
            ElseIf Scan.ComboBox语言.SelectedIndex = 2 Then
                Button暂停.Text = "Pause"
            ElseIf Scan.ComboBox语言.SelectedIndex = 3 Then
                Button暂停.Text = "ポーズ"
            ElseIf Scan.ComboBox语言.SelectedIndex = 4 Then
                Button暂停.Text = "Pause"
            ElseIf Scan.ComboBox语言.SelectedIndex = 5 Then
                Button暂停.Text = "Pause"
            ElseIf Scan.ComboBox语言.SelectedIndex = 6 Then
                Button暂停.Text = "Pausa"
            ElseIf Scan.ComboBox语言.SelectedIndex = 7 Then
                Button暂停.Text = "Pausa"
            End If
        Else
            isStop = True
            If Scan.ComboBox语言.SelectedIndex = 0 Then
                Button暂停.Text = "继续"
            ElseIf Scan.ComboBox语言.SelectedIndex = 1 Then
                Button暂停.Text = "繼續"
            ElseIf Scan.ComboBox语言.SelectedIndex = 2 Then
                Button暂停.Text = "Continue"
            ElseIf Scan.ComboBox语言.SelectedIndex = 3 Then
                Button暂停.Text = "続行"
            ElseIf Scan.ComboBox语言.SelectedIndex = 4 Then
                Button暂停.Text = "Continue"
            ElseIf Scan.ComboBox语言.SelectedIndex = 5 Then
                Button暂停.Text = "Weiter"
            ElseIf Scan.ComboBox语言.SelectedIndex = 6 Then
                Button暂停.Text = "Continuare"
            ElseIf Scan.ComboBox语言.SelectedIndex = 7 Then
                Button暂停.Text = "Continuar"
            End If
        End If
    End Sub

    '自动曝光选择
    Private Sub CheckBox1_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox1.CheckedChanged
        ' Mirrors the box into Scan.Config and Scan's own automatic exposure box. Setting that box
        ' raises its CheckedChanged only when its value actually changes. Load also runs this
        ' handler when it sets CheckBox1 to a different value.
        If CheckBox1.Checked = False Then
            Scan.Config.是否自动曝光 = False
            Scan.CheckBox自动曝光.Checked = False
        Else
            Scan.Config.是否自动曝光 = True
            Scan.CheckBox自动曝光.Checked = True
        End If
    End Sub

    '控件可用
    Public Sub control_enable()
        ' Turns Scan's capture and setting controls back on; FormClosing calls this so they are
        ' usable again once this window is gone.
        Scan.ComboBox主摄像头.Enabled = True
        Scan.ComboBox主头分辨率.Enabled = True
        Scan.ComboBox文件类型.Enabled = True
        Scan.TrackBar亮度.Enabled = True
        Scan.TrackBar曝光.Enabled = True
        Scan.CheckBox自动曝光.Enabled = True
        Scan.Button主图像设置.Enabled = True
        Scan.CheckBox图像合并.Enabled = True
        Scan.CheckBox垂直.Enabled = True
        Scan.CheckBox水平.Enabled = True
        Scan.CheckBox打水印.Enabled = True
        Scan.Button配水印.Enabled = True
        Scan.Button定时连拍.Enabled = True
        Scan.Button主头拍照.Enabled = True
        Scan.Button连拍.Enabled = True
        Scan.Button浏览.Enabled = True
        Scan.Button默认.Enabled = True
    End Sub

    '曝光调节
    Private Sub TrackBar1_Scroll(sender As Object, e As EventArgs) Handles TrackBar1.Scroll
        ' Ignored while the main camera is closed, so the slider then changes nothing. Otherwise
        ' the value goes to the camera, Config and Scan's exposure slider and label, keeping both
        ' windows in step. Scan's slider range must contain the value, or setting its Value
        ' throws; that programmatic change does not raise Scroll there.
        If Scan.isOpenMainCam = True Then
            Scan.CAM_CtlSetA(4, TrackBar1.Value, 0)
            Label9.Text = TrackBar1.Value
            Scan.Config.曝光值 = TrackBar1.Value
            Scan.TrackBar曝光.Value = TrackBar1.Value
            Scan.Label曝光.Text = TrackBar1.Value
        End If
    End Sub

    '灵敏度调节
    Private Sub TrackBar灵敏度_Scroll(sender As Object, e As EventArgs) Handles TrackBar灵敏度.Scroll
        ' Stored in Scan's field whether or not the camera is open, and echoed in Label7.
        Scan.RangeValue = TrackBar灵敏度.Value
        Label7.Text = TrackBar灵敏度.Value
    End Sub

    '相差度调节
    Private Sub TrackBar相差度_Scroll(sender As Object, e As EventArgs) Handles TrackBar相差度.Scroll
        ' Stored in Scan's field with no camera check, and echoed in Label6.
        Scan.xcValue = TrackBar相差度.Value
        Label6.Text = TrackBar相差度.Value
    End Sub

    '窗体关闭
    Private Sub WiseShoot_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing, Me.FormClosing
        ' Runs however the window closes, including the close box during detection. Both flags are
        ' cleared and the timer stopped before Scan's controls are re-enabled.
        Scan.isWiseShoot = False
        Scan.startWiseShoot = False
        Scan.Timer智能连拍.Enabled = False
        control_enable()
    End Sub

    '窗体加载
    Private Sub WiseShoot_Load(sender As Object, e As EventArgs) Handles MyBase.Load, Me.Load
        Dim r As Rectangle = Screen.PrimaryScreen.WorkingArea
        ' Centres the form in the primary screen's working area; the division gives a Double that
        ' is rounded when stored. For example, a working height of 1040 and a form height of 180
        ' give Top 430.
        Me.Top = ((r.Height - Me.Height) / 2)
        Dim r2 As Rectangle = Screen.PrimaryScreen.WorkingArea
        Me.Left = ((r2.Width - Me.Width) / 2)
        count = 0
        ' Starts collapsed, so the first More press shows GroupBox1 and grows the form to 459.
        isShowMore = False

        '语言
        If Scan.ComboBox语言.SelectedIndex = 0 Then
            'Text
            Me.Text = "智能连拍"

            'Label
            Label1.Text = "已拍张数："
            ' Each branch sets the same controls for one value of Scan's language index. The
            ' indexes are 0 simplified Chinese, 1 traditional Chinese, 2 English, 3 Japanese, 4
            ' French, 5 German, 6 Italian and 7 Spanish; any other index keeps the designer texts.
            Label3.Text = "检测中..."

            'Button
            Button开始.Text = "开始"
            ' The Pause caption set in each branch should match the string the Pause and Stop
            ' handlers write for the same index.
            Button暂停.Text = "暂停"
            Button停止.Text = "停止"
            Button关闭.Text = "关闭"
            Button1.Text = "更多"

            'GroupBox
            GroupBox1.Text = "参数调节"

            'Checkbox
            CheckBox1.Text = "自动调节"

            'lable
            Label8.Text = "亮度调节"
            Label4.Text = "相差度"
            Label5.Text = "灵敏度"
        ElseIf Scan.ComboBox语言.SelectedIndex = 1 Then
            'Text
            Me.Text = "智能連拍"

            'Label
            Label1.Text = "已拍張數："
            Label3.Text = "檢測中..."

            'Button
            Button开始.Text = "開始"
            Button暂停.Text = "暫停"
            Button停止.Text = "停止"
            Button关闭.Text = "關閉"
            Button1.Text = "更多"

            'GroupBox
            GroupBox1.Text = "參數調節"

            'Checkbox
            CheckBox1.Text = "自動調節"

            'lable
            Label8.Text = "亮度調節"
            Label4.Text = "相差度"
            Label5.Text = "靈敏度"
        ElseIf Scan.ComboBox语言.SelectedIndex = 2 Then
            'Text
            Me.Text = "WiseSnap"

            'Label
            Label1.Text = "Num："
            Label3.Text = "Waiting..."

            'Button
            Button开始.Text = "Start"
            Button暂停.Text = "Pause"
            Button停止.Text = "Stop"
            Button关闭.Text = "Close"
            Button1.Text = "More"

            'GroupBox
            GroupBox1.Text = "Parameter adjustment"

            'Checkbox
            CheckBox1.Text = "Automatic"

            'lable
            Label8.Text = "Luminance"
            Label4.Text = "Difference"
            Label5.Text = "Sensitivity"
        ElseIf Scan.ComboBox语言.SelectedIndex = 3 Then
            'Text
            Me.Text = "インテリジェント連写"

            'Label
            Label1.Text = "撮影済み枚数："
            Label3.Text = "検出中..."

            'Button
            Button开始.Text = "開始"
            Button暂停.Text = "一時停止"
            Button停止.Text = "停止"
            Button关闭.Text = "閉じる"
            Button1.Text = "詳細"

            'GroupBox
            GroupBox1.Text = "パラメータ調整"

            'Checkbox
            CheckBox1.Text = "自動調節"

            'lable
            Label8.Text = "明るさ調節"
            Label4.Text = "位相差"
            Label5.Text = "感度"
        ElseIf Scan.ComboBox语言.SelectedIndex = 4 Then
            'Text
            Me.Text = "Snapshot intelligent "

            'Label
            Label1.Text = "No："
            Label3.Text = "Attendez..."

            'Button
            Button开始.Text = "Point de départ"
            Button暂停.Text = "Pause"
            Button停止.Text = "Bas les pattes"
            Button关闭.Text = "Fermer"
            Button1.Text = "Plus"

            'GroupBox
            GroupBox1.Text = "Ajustement des paramètres "

            'Checkbox
            CheckBox1.Text = "Automatique"

            'Label
            Label8.Text = "Luminosité"
            Label4.Text = "Différence"
            Label5.Text = "Sensible"
        ElseIf Scan.ComboBox语言.SelectedIndex = 5 Then
            'Text
            Me.Text = "WiseSnap"

            'Label
            Label1.Text = "Num："
            Label3.Text = "Warten..."

            'Button
            Button开始.Text = "Start"
            Button暂停.Text = "Pause"
            Button停止.Text = "Stopp"
            Button关闭.Text = "Schließen"
            Button1.Text = "Mehr"

            'GroupBox
            GroupBox1.Text = "Einstellung der Parameter"

            'Checkbox
            CheckBox1.Text = "Automatisch"

            'Label
            Label8.Text = "Helligkeit"
            Label4.Text = "Unterschiede"
            Label5.Text = "Sensitivität"
        ElseIf Scan.ComboBox语言.SelectedIndex = 6 Then
            'Text
            Me.Text = "WiseSnap "

            'Label
            Label1.Text = "Numero："
            Label3.Text = "Aspettare..."

            'Button
            Button开始.Text = "Inizio"
            Button暂停.Text = "Pausa"
            Button停止.Text = "Fermati"
            Button关闭.Text = "Chiudi"
            Button1.Text = "Ancora"

            'GroupBox
            GroupBox1.Text = "Regolazione dei parametri "

            'Checkbox
            CheckBox1.Text = "Automatico"

            'Label
            Label8.Text = "Luminanza"
            Label4.Text = "Differenza"
            Label5.Text = "Sensibilità"
        ElseIf Scan.ComboBox语言.SelectedIndex = 7 Then
            'Text
            Me.Text = "WiseSnap"

            'Label
            Label1.Text = "Número："
            Label3.Text = "Espera..."

            'Button
            Button开始.Text = "Punto de partida"
            Button暂停.Text = "Pausa"
            Button停止.Text = "Deténgase"
            Button关闭.Text = "Cerrar"
            Button1.Text = "Más"

            'GroupBox
            GroupBox1.Text = "Ajuste de parámetros"

            'Checkbox
            CheckBox1.Text = "Automático"

            'Label
            Label8.Text = "Brillo"
            Label4.Text = "Diferencia"
            Label5.Text = "Sensibilidad"
        End If

        '主头操作
        If Scan.isOpenMainCam = True Then
            ' Slider and box are set up only when the main camera is open; otherwise they keep
            ' their designer values. Manual mode pushes the stored exposure to the camera first,
            ' while automatic mode leaves the camera alone.
            If Scan.Config.是否自动曝光 = False Then
                Scan.CAM_CtlSetA(4, Scan.Config.曝光值, 0) '设置手动曝光
                ' Minimum and Maximum are set before Value because a TrackBar throws on a Value
                ' outside its range; Config.曝光值 must still lie within Scan's limits.
                TrackBar1.Minimum = Scan.曝光最小值 '设置滑动条最小值
                TrackBar1.Maximum = Scan.曝光最大值 '设置滑动条最大值
                TrackBar1.Value = Scan.Config.曝光值
                Label9.Text = Scan.Config.曝光值
                ' If this differs from the designer value, it raises CheckedChanged, which writes
                ' the same mode back to Config and Scan's box.
                CheckBox1.Checked = False
            Else
                TrackBar1.Minimum = Scan.曝光最小值 '设置滑动条最小值
                TrackBar1.Maximum = Scan.曝光最大值 '设置滑动条最大值
                TrackBar1.Value = Scan.Config.曝光值
                Label9.Text = Scan.Config.曝光值
                CheckBox1.Checked = True
            End If
        End If
    End Sub
    ''' <summary>
    ''' True while GroupBox1 is shown and the form is at its tall height.
    ''' </summary>
    Private isShowMore As Boolean
    '显示更多设置
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' Toggles between a collapsed height of 180 with the parameter group hidden and an
        ' expanded height of 459 with it shown.
        If isShowMore = True Then
            isShowMore = False
            GroupBox1.Visible = False
            Me.Height = 180
        Else
            isShowMore = True
            GroupBox1.Visible = True
            Me.Height = 459
        End If
    End Sub


End Class
