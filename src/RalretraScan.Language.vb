' Relabels the form from a language file: Apply_Language reads the keys of the Language section of
' the file at strPath one by one through GetPrivateProfileString and writes each value into a
' control's Text or ToolTipText. Each read builds a fresh 256-space buffer, reads one key and
' assigns a value only when the call returns a nonzero count, so a key that is absent or empty
' keeps the control's current text. ComboBox语言 must already show the wanted language before the
' call, because index 2 swaps many file values for built-in English strings. Later reads overwrite
' earlier ones wherever two keys reach one control.
Imports System.IO
Imports Microsoft.Win32

Partial Public Class RalretraScan
    Inherits System.Windows.Forms.Form

	''' <summary>
	''' Takes the path of the language file. The reads run strictly top to bottom and nothing is
	''' undone on failure. If any block throws, for example when a full buffer reaches Strings.Left,
	''' the method stops there. Controls handled earlier keep their new text, and every later
	''' control keeps its old text.
	''' </summary>
	Sub Apply_Language(ByVal strPath As String)

		Dim strTmp As String
		' The buffer the API fills. It starts as Nothing, and LSet below turns it into 256 spaces
		' before the first read.
		Dim strOutBuff As String = Nothing
		' f holds the section name, s the key being read, and d the default that the API returns
		' when the key is absent.
		Dim f As String
		Dim s As String
		Dim d As String
        ' strTmp is copied from strPath before every read and never changes in between, so any
        ' block can be moved without changing which file is read.
        strTmp = strPath
        ' LSet pads its source to 256 characters, and a Nothing source counts as empty, so the
        ' result is 256 spaces. strOutBuff.Length then tells the API that it may write up to 256
        ' characters.
        strOutBuff = LSet(strOutBuff, 256)
        ' The section name is set only here, and every later read reuses it, so a block moved
        ' above this line would read with no section. With an empty default, a missing key or an
        ' empty value makes the call return 0.
        f = "Language" : s = "ButtonPDF" : d = ""
        ' The call returns the number of characters it copied, and If treats any nonzero count as
        ' True. For example, a stored value of PDF returns 3 and enters the block. A missing key
        ' returns 0 and leaves ButtonPDF as it was.
        If GetPrivateProfileString(f, s, d, strOutBuff, strOutBuff.Length, strTmp) Then

            ' The file value is cut out here, but it never reaches the button. The cut still
            ' throws on a full buffer, so this key's value must also stay shorter than the buffer.
            Dim strTest As String = Strings.Left(strOutBuff, InStr(strOutBuff, " ") - 1)

            ' The button text comes from built-in strings picked by the combo index, and the key
            ' only decides whether the switch happens at all. An index outside 0 to 2, such as -1
            ' when nothing is selected, matches no branch and keeps the old text.
            If ComboBox语言.SelectedIndex = 0 Then
                ButtonPDF.Text = "合并PDF"
            ElseIf ComboBox语言.SelectedIndex = 1 Then
                ButtonPDF.Text = "合併PDF"
            ElseIf ComboBox语言.SelectedIndex = 2 Then
                ButtonPDF.Text = "PDF"
            End If

        End If
        strTmp = strPath
        ' Clearing and padding again gives each read an all-space buffer. This way, characters
        ' left from the previous key's value cannot join the next value before its first space.
        strOutBuff = ""
        strOutBuff = LSet(strOutBuff, 256)
        ' Only the key changes from one read to the next. f and d keep the values set in the first
        ' block.
        s = "ButtonTIF" : d = ""
        If GetPrivateProfileString(f, s, d, strOutBuff, strOutBuff.Length, strTmp) Then

            ' As with ButtonPDF, this read only gates the change, and the combo index picks the
            ' built-in TIF text.
            Dim strTest As String = Strings.Left(strOutBuff, InStr(strOutBuff, " ") - 1)

            If ComboBox语言.SelectedIndex = 0 Then
                ButtonTIF.Text = "合并TIF"
            ElseIf ComboBox语言.SelectedIndex = 1 Then
                ButtonTIF.Text = "合併TIF"
            ElseIf ComboBox语言.SelectedIndex = 2 Then
                ButtonTIF.Text = "TIF"
            End If

        End If

        strTmp = strPath
        strOutBuff = ""
        strOutBuff = LSet(strOutBuff, 256)
        s = "ButtonLoad" : d = ""
        ' Unlike the other blocks, this one trims instead of cutting at the first space. A value
        ' such as Load file keeps both words, and a value that fills all 256 characters is taken
        ' whole instead of throwing.
        If GetPrivateProfileString(f, s, d, strOutBuff, strOutBuff.Length, strTmp) Then
            ' In the blocks below, Left up to the first space strips the padding from the buffer,
            ' but it also cuts the value at its own first space. For example, a value of
            ' "Auto focus" yields "Auto".
            ' The value must also be shorter than the buffer so that at least one padding space
            ' remains. If the buffer is full, InStr returns 0, the length passed to Left becomes
            ' -1, and Left throws an ArgumentException. Every block below extracts its text that
            ' way, so all of them share both rules.
            Dim strTest As String = strOutBuff.TrimEnd(" "c, Chr(0))
            ' ButtonLoad has no built-in text, so the file value, with the trailing padding
            ' removed, is used for every language index.
            ButtonLoad.Text = strTest
        End If

        strTmp = strPath
        strOutBuff = ""
        strOutBuff = LSet(strOutBuff, 256)
        s = "ToolStripButtonFocus" : d = ""
        ' ToolStripButtonFocus receives a tooltip rather than visible text, so the change appears
        ' only on hover.
        If GetPrivateProfileString(f, s, d, strOutBuff, strOutBuff.Length, strTmp) Then
            ' For index 2 the tooltip is the built-in English text, and the file is only checked
            ' for the key. For every other index, including -1, the file value up to its first
            ' space is used. Many blocks below follow this same pattern.
            If ComboBox语言.SelectedIndex = 2 Then
                ToolStripButtonFocus.ToolTipText = "Auto focus"
            Else
                ' Worked example: with Focus at the start of the padded buffer, InStr finds the
                ' first space at position 6, so Left takes 5 characters and returns Focus.
                Dim strTest As String = Strings.Left(strOutBuff, InStr(strOutBuff, " ") - 1)
                ToolStripButtonFocus.ToolTipText = strTest
            End If
        End If

        strTmp = strPath
        strOutBuff = ""
        strOutBuff = LSet(strOutBuff, 256)
        s = "ToolStripButton裁剪" : d = ""
        If GetPrivateProfileString(f, s, d, strOutBuff, strOutBuff.Length, strTmp) Then
            If ComboBox语言.SelectedIndex = 2 Then
                ' Same override pattern as the focus tooltip: English text for index 2, the file
                ' text otherwise.
                ToolStripButton裁剪.ToolTipText = "Manual cutting"
            Else
                Dim strTest As String = Strings.Left(strOutBuff, InStr(strOutBuff, " ") - 1)
                ToolStripButton裁剪.ToolTipText = strTest
            End If
        End If

        strTmp = strPath
        strOutBuff = ""
        strOutBuff = LSet(strOutBuff, 256)
        s = "ToolStripButton左旋" : d = ""
        If GetPrivateProfileString(f, s, d, strOutBuff, strOutBuff.Length, strTmp) Then
            If ComboBox语言.SelectedIndex = 2 Then
                ' The left and right rotate tooltips each have their own key and their own English
                ' text for index 2.
                ToolStripButton左旋.ToolTipText = "Left rotate"
            Else
                Dim strTest As String = Strings.Left(strOutBuff, InStr(strOutBuff, " ") - 1)
                ToolStripButton左旋.ToolTipText = strTest
            End If
        End If

        strTmp = strPath
        strOutBuff = ""
        strOutBuff = LSet(strOutBuff, 256)
        s = "ToolStripButton右旋" : d = ""
        If GetPrivateProfileString(f, s, d, strOutBuff, strOutBuff.Length, strTmp) Then
            If ComboBox语言.SelectedIndex = 2 Then
                ToolStripButton右旋.ToolTipText = "Right rotate"
            Else
                Dim strTest As String = Strings.Left(strOutBuff, InStr(strOutBuff, " ") - 1)
                ToolStripButton右旋.ToolTipText = strTest
            End If
        End If

        strTmp = strPath
        strOutBuff = ""
        strOutBuff = LSet(strOutBuff, 256)
        s = "ToolStripButton适合大小" : d = ""
        If GetPrivateProfileString(f, s, d, strOutBuff, strOutBuff.Length, strTmp) Then
            ' This block has no English override, so the file value is used for every index, 2
            ' included. The zoom and pixel tooltips that follow behave the same way.
            Dim strTest As String = Strings.Left(strOutBuff, InStr(strOutBuff, " ") - 1)
            ToolStripButton适合大小.ToolTipText = strTest
        End If

        strTmp = strPath
        strOutBuff = ""
        strOutBuff = LSet(strOutBuff, 256)
        s = "ToolStripButton缩小" : d = ""
        If GetPrivateProfileString(f, s, d, strOutBuff, strOutBuff.Length, strTmp) Then
            ' With a value such as Smaller, InStr returns 8 and Left returns the seven letters. A
            ' value of Zoom out would show only Zoom.
            Dim strTest As String = Strings.Left(strOutBuff, InStr(strOutBuff, " ") - 1)
            ToolStripButton缩小.ToolTipText = strTest
        End If

        strTmp = strPath
        strOutBuff = ""
        strOutBuff = LSet(strOutBuff, 256)
        s = "ToolStripButton放大" : d = ""
        If GetPrivateProfileString(f, s, d, strOutBuff, strOutBuff.Length, strTmp) Then
            Dim strTest As String = Strings.Left(strOutBuff, InStr(strOutBuff, " ") - 1)
            ToolStripButton放大.ToolTipText = strTest
        End If

        strTmp = strPath
        strOutBuff = ""
        strOutBuff = LSet(strOutBuff, 256)
        s = "ToolStripButton实际像素" : d = ""
        If GetPrivateProfileString(f, s, d, strOutBuff, strOutBuff.Length, strTmp) Then
            Dim strTest As String = Strings.Left(strOutBuff, InStr(strOutBuff, " ") - 1)
            ToolStripButton实际像素.ToolTipText = strTest
        End If

        strTmp = strPath
        strOutBuff = ""
        strOutBuff = LSet(strOutBuff, 256)
        s = "ToolStripButton全屏" : d = ""
        If GetPrivateProfileString(f, s, d, strOutBuff, strOutBuff.Length, strTmp) Then
            ' The full-screen tooltip follows the index 2 override pattern.
            If ComboBox语言.SelectedIndex = 2 Then
                ToolStripButton全屏.ToolTipText = "Full screen"
            Else
                Dim strTest As String = Strings.Left(strOutBuff, InStr(strOutBuff, " ") - 1)
                ToolStripButton全屏.ToolTipText = strTest
            End If
        End If

        strTmp = strPath
        strOutBuff = ""
        strOutBuff = LSet(strOutBuff, 256)
        s = "TabControl11" : d = ""
        ' The keys TabControl11 to TabControl14 map to tab pages by their last digit minus one.
        ' For example, TabControl13 sets TabPages(2).
        If GetPrivateProfileString(f, s, d, strOutBuff, strOutBuff.Length, strTmp) Then
            Dim strTest As String = Strings.Left(strOutBuff, InStr(strOutBuff, " ") - 1)
            ' TabPages(0) throws ArgumentOutOfRangeException when the tab control has no page at
            ' that position. The same holds for positions 1 to 3 below, so the tab control needs
            ' four pages whenever all four keys are in the file.
            TabControl1.TabPages(0).Text = strTest
        End If
        strTmp = strPath
        strOutBuff = ""
        strOutBuff = LSet(strOutBuff, 256)
        s = "TabControl12" : d = ""
        If GetPrivateProfileString(f, s, d, strOutBuff, strOutBuff.Length, strTmp) Then
            Dim strTest As String = Strings.Left(strOutBuff, InStr(strOutBuff, " ") - 1)
            TabControl1.TabPages(1).Text = strTest
        End If
        strTmp = strPath
        strOutBuff = ""
        strOutBuff = LSet(strOutBuff, 256)
        s = "TabControl13" : d = ""
        If GetPrivateProfileString(f, s, d, strOutBuff, strOutBuff.Length, strTmp) Then
            Dim strTest As String = Strings.Left(strOutBuff, InStr(strOutBuff, " ") - 1)
            TabControl1.TabPages(2).Text = strTest
        End If
        strTmp = strPath
        strOutBuff = ""
        strOutBuff = LSet(strOutBuff, 256)
        s = "TabControl14" : d = ""
        If GetPrivateProfileString(f, s, d, strOutBuff, strOutBuff.Length, strTmp) Then
            Dim strTest As String = Strings.Left(strOutBuff, InStr(strOutBuff, " ") - 1)
            TabControl1.TabPages(3).Text = strTest
        End If


        strTmp = strPath
        strOutBuff = ""
        strOutBuff = LSet(strOutBuff, 256)
        s = "GroupBox1" : d = ""
        ' For index 2 this group box shows the built-in Main camera text. For other indexes it
        ' shows the file value.
        If GetPrivateProfileString(f, s, d, strOutBuff, strOutBuff.Length, strTmp) Then

            If ComboBox语言.SelectedIndex = 2 Then
                GroupBox1.Text = "Main camera"
            Else
                Dim strTest As String = Strings.Left(strOutBuff, InStr(strOutBuff, " ") - 1)
                GroupBox1.Text = strTest
            End If
        End If

        strTmp = strPath
        strOutBuff = ""
        strOutBuff = LSet(strOutBuff, 256)
        s = "Label2" : d = ""
        ' Labels, check boxes and radio buttons read from here to the next group box use the file
        ' value for every index.
        If GetPrivateProfileString(f, s, d, strOutBuff, strOutBuff.Length, strTmp) Then
            Dim strTest As String = Strings.Left(strOutBuff, InStr(strOutBuff, " ") - 1)
            Label2.Text = strTest
        End If

        strTmp = strPath
        strOutBuff = ""
        strOutBuff = LSet(strOutBuff, 256)
        s = "Label3" : d = ""
        If GetPrivateProfileString(f, s, d, strOutBuff, strOutBuff.Length, strTmp) Then
            Dim strTest As String = Strings.Left(strOutBuff, InStr(strOutBuff, " ") - 1)
            Label3.Text = strTest
        End If

        strTmp = strPath
        strOutBuff = ""
        strOutBuff = LSet(strOutBuff, 256)
        s = "CheckBox自动纠偏" : d = ""
        If GetPrivateProfileString(f, s, d, strOutBuff, strOutBuff.Length, strTmp) Then
            Dim strTest As String = Strings.Left(strOutBuff, InStr(strOutBuff, " ") - 1)
            CheckBox自动纠偏.Text = strTest
        End If

        strTmp = strPath
        strOutBuff = ""
        strOutBuff = LSet(strOutBuff, 256)
        s = "RadioButton单图" : d = ""
        If GetPrivateProfileString(f, s, d, strOutBuff, strOutBuff.Length, strTmp) Then
            Dim strTest As String = Strings.Left(strOutBuff, InStr(strOutBuff, " ") - 1)
            RadioButton单图.Text = strTest
        End If

        strTmp = strPath
        strOutBuff = ""
        strOutBuff = LSet(strOutBuff, 256)
        s = "RadioButton多图" : d = ""
        If GetPrivateProfileString(f, s, d, strOutBuff, strOutBuff.Length, strTmp) Then
            Dim strTest As String = Strings.Left(strOutBuff, InStr(strOutBuff, " ") - 1)
            RadioButton多图.Text = strTest
        End If

        strTmp = strPath
        strOutBuff = ""
        strOutBuff = LSet(strOutBuff, 256)
        s = "CheckBox黑边补白" : d = ""
        If GetPrivateProfileString(f, s, d, strOutBuff, strOutBuff.Length, strTmp) Then
            Dim strTest As String = Strings.Left(strOutBuff, InStr(strOutBuff, " ") - 1)
            CheckBox黑边补白.Text = strTest
        End If

        strTmp = strPath
        strOutBuff = ""
        strOutBuff = LSet(strOutBuff, 256)
        s = "GroupBox2" : d = ""
        ' Group box for saving settings; its English text for index 2 is Save settings.
        If GetPrivateProfileString(f, s, d, strOutBuff, strOutBuff.Length, strTmp) Then
            If ComboBox语言.SelectedIndex = 2 Then
                GroupBox2.Text = "Save settings"
            Else
                Dim strTest As String = Strings.Left(strOutBuff, InStr(strOutBuff, " ") - 1)
                GroupBox2.Text = strTest
            End If
        End If

        strTmp = strPath
        strOutBuff = ""
        strOutBuff = LSet(strOutBuff, 256)
        s = "Label4" : d = ""
        ' One key labels two controls, and both get the same text. For index 2 that text is File
        ' type, otherwise the file value cut at its first space.
        If GetPrivateProfileString(f, s, d, strOutBuff, strOutBuff.Length, strTmp) Then
            If ComboBox语言.SelectedIndex = 2 Then
                Label4.Text = "File type"
                Label23.Text = "File type"
            Else
                Dim strTest As String = Strings.Left(strOutBuff, InStr(strOutBuff, " ") - 1)
                Label4.Text = strTest
                Label23.Text = strTest
            End If
        End If

        strTmp = strPath
        strOutBuff = ""
        strOutBuff = LSet(strOutBuff, 256)
        s = "Label5" : d = ""
        ' Only index 2 gets Color type. For other indexes the label reads the file value.
        If GetPrivateProfileString(f, s, d, strOutBuff, strOutBuff.Length, strTmp) Then
            If ComboBox语言.SelectedIndex = 2 Then
                Label5.Text = "Color type"
            Else
                Dim strTest As String = Strings.Left(strOutBuff, InStr(strOutBuff, " ") - 1)
                Label5.Text = strTest
            End If
        End If

        strTmp = strPath
        strOutBuff = ""
        strOutBuff = LSet(strOutBuff, 256)
        s = "Label1" : d = ""
        If GetPrivateProfileString(f, s, d, strOutBuff, strOutBuff.Length, strTmp) Then
            Dim strTest As String = Strings.Left(strOutBuff, InStr(strOutBuff, " ") - 1)
            Label1.Text = strTest
        End If

        strTmp = strPath
        strOutBuff = ""
        strOutBuff = LSet(strOutBuff, 256)
        s = "Button浏览" : d = ""
        ' The browse button takes the file value for every language, including index 2.
        If GetPrivateProfileString(f, s, d, strOutBuff, strOutBuff.Length, strTmp) Then
            Dim strTest As String = Strings.Left(strOutBuff, InStr(strOutBuff, " ") - 1)
            Button浏览.Text = strTest
        End If

        strTmp = strPath
        strOutBuff = ""
        strOutBuff = LSet(strOutBuff, 256)
        s = "GroupBox11" : d = ""
        ' For index 2 this group box shows Naming rules, otherwise the file value.
        If GetPrivateProfileString(f, s, d, strOutBuff, strOutBuff.Length, strTmp) Then
            If ComboBox语言.SelectedIndex = 2 Then
                GroupBox11.Text = "Naming rules"
            Else
                Dim strTest As String = Strings.Left(strOutBuff, InStr(strOutBuff, " ") - 1)
                GroupBox11.Text = strTest
            End If
        End If

        strTmp = strPath
        strOutBuff = ""
        strOutBuff = LSet(strOutBuff, 256)
        s = "RadioButton1" : d = ""
        ' The naming radio buttons are read in the order 1, 2, 4, 3, 8. Each writes only its own
        ' control, so the order has no effect on the result.
        If GetPrivateProfileString(f, s, d, strOutBuff, strOutBuff.Length, strTmp) Then
            Dim strTest As String = Strings.Left(strOutBuff, InStr(strOutBuff, " ") - 1)
            RadioButton1.Text = strTest
        End If

        strTmp = strPath
        strOutBuff = ""
        strOutBuff = LSet(strOutBuff, 256)
        s = "Label8" : d = ""
        If GetPrivateProfileString(f, s, d, strOutBuff, strOutBuff.Length, strTmp) Then
            Dim strTest As String = Strings.Left(strOutBuff, InStr(strOutBuff, " ") - 1)
            Label8.Text = strTest
        End If

        strTmp = strPath
        strOutBuff = ""
        strOutBuff = LSet(strOutBuff, 256)
        s = "RadioButton2" : d = ""
        If GetPrivateProfileString(f, s, d, strOutBuff, strOutBuff.Length, strTmp) Then
            Dim strTest As String = Strings.Left(strOutBuff, InStr(strOutBuff, " ") - 1)
            RadioButton2.Text = strTest
        End If

        strTmp = strPath
        strOutBuff = ""
        strOutBuff = LSet(strOutBuff, 256)
        s = "RadioButton4" : d = ""
        If GetPrivateProfileString(f, s, d, strOutBuff, strOutBuff.Length, strTmp) Then
            Dim strTest As String = Strings.Left(strOutBuff, InStr(strOutBuff, " ") - 1)
            RadioButton4.Text = strTest
        End If

        strTmp = strPath
        strOutBuff = ""
        strOutBuff = LSet(strOutBuff, 256)
        s = "RadioButton3" : d = ""
        If GetPrivateProfileString(f, s, d, strOutBuff, strOutBuff.Length, strTmp) Then
            Dim strTest As String = Strings.Left(strOutBuff, InStr(strOutBuff, " ") - 1)
            RadioButton3.Text = strTest
        End If

        strTmp = strPath
        strOutBuff = ""
        strOutBuff = LSet(strOutBuff, 256)
        s = "RadioButton8" : d = ""
        If GetPrivateProfileString(f, s, d, strOutBuff, strOutBuff.Length, strTmp) Then
            Dim strTest As String = Strings.Left(strOutBuff, InStr(strOutBuff, " ") - 1)
            RadioButton8.Text = strTest
        End If

        strTmp = strPath
        strOutBuff = ""
        strOutBuff = LSet(strOutBuff, 256)
        s = "RadioButton5" : d = ""
        If GetPrivateProfileString(f, s, d, strOutBuff, strOutBuff.Length, strTmp) Then
            ' RadioButton5 takes Time by folder for index 2. For the other indexes, a value with
            ' spaces is cut at its first space.
            If ComboBox语言.SelectedIndex = 2 Then
                RadioButton5.Text = "Time by folder"
            Else
                Dim strTest As String = Strings.Left(strOutBuff, InStr(strOutBuff, " ") - 1)
                RadioButton5.Text = strTest
            End If
        End If

        strTmp = strPath
        strOutBuff = ""
        strOutBuff = LSet(strOutBuff, 256)
        s = "GroupBox7" : d = ""
        ' The image merging group box follows the index 2 override pattern.
        If GetPrivateProfileString(f, s, d, strOutBuff, strOutBuff.Length, strTmp) Then
            If ComboBox语言.SelectedIndex = 2 Then
                GroupBox7.Text = "Image merging"
            Else
                Dim strTest As String = Strings.Left(strOutBuff, InStr(strOutBuff, " ") - 1)
                GroupBox7.Text = strTest
            End If
        End If

        strTmp = strPath
        strOutBuff = ""
        strOutBuff = LSet(strOutBuff, 256)
        s = "CheckBox图像合并" : d = ""
        If GetPrivateProfileString(f, s, d, strOutBuff, strOutBuff.Length, strTmp) Then
            Dim strTest As String = Strings.Left(strOutBuff, InStr(strOutBuff, " ") - 1)
            CheckBox图像合并.Text = strTest
        End If

        strTmp = strPath
        strOutBuff = ""
        strOutBuff = LSet(strOutBuff, 256)
        s = "Label10" : d = ""
        ' This key labels both Label10 and Label20, so after a successful read they show the same
        ' text. No separate key for Label20 is read in this method.
        If GetPrivateProfileString(f, s, d, strOutBuff, strOutBuff.Length, strTmp) Then
            Dim strTest As String = Strings.Left(strOutBuff, InStr(strOutBuff, " ") - 1)
            Label10.Text = strTest
            Label20.Text = strTest
        End If

        strTmp = strPath
        strOutBuff = ""
        strOutBuff = LSet(strOutBuff, 256)
        s = "CheckBox垂直" : d = ""
        ' CheckBox垂直 and RadioButton6 share this key's text, and CheckBox水平 and RadioButton7 share
        ' the next one.
        If GetPrivateProfileString(f, s, d, strOutBuff, strOutBuff.Length, strTmp) Then
            Dim strTest As String = Strings.Left(strOutBuff, InStr(strOutBuff, " ") - 1)
            CheckBox垂直.Text = strTest
            RadioButton6.Text = strTest
        End If

        strTmp = strPath
        strOutBuff = ""
        strOutBuff = LSet(strOutBuff, 256)
        s = "CheckBox水平" : d = ""
        If GetPrivateProfileString(f, s, d, strOutBuff, strOutBuff.Length, strTmp) Then
            Dim strTest As String = Strings.Left(strOutBuff, InStr(strOutBuff, " ") - 1)
            CheckBox水平.Text = strTest
            RadioButton7.Text = strTest
        End If

        strTmp = strPath
        strOutBuff = ""
        strOutBuff = LSet(strOutBuff, 256)
        s = "Label11" : d = ""
        ' Label11 and Label18 share this key, the same way Label10 and Label20 do.
        If GetPrivateProfileString(f, s, d, strOutBuff, strOutBuff.Length, strTmp) Then
            Dim strTest As String = Strings.Left(strOutBuff, InStr(strOutBuff, " ") - 1)
            Label11.Text = strTest
            Label18.Text = strTest
        End If

        strTmp = strPath
        strOutBuff = ""
        strOutBuff = LSet(strOutBuff, 256)
        s = "CheckBoxTwo" : d = ""
        If GetPrivateProfileString(f, s, d, strOutBuff, strOutBuff.Length, strTmp) Then
            Dim strTest As String = Strings.Left(strOutBuff, InStr(strOutBuff, " ") - 1)
            CheckBoxTwo.Text = strTest
        End If

        strTmp = strPath
        strOutBuff = ""
        strOutBuff = LSet(strOutBuff, 256)
        s = "CheckBoxFour" : d = ""
        If GetPrivateProfileString(f, s, d, strOutBuff, strOutBuff.Length, strTmp) Then
            Dim strTest As String = Strings.Left(strOutBuff, InStr(strOutBuff, " ") - 1)
            CheckBoxFour.Text = strTest
        End If

        strTmp = strPath
        strOutBuff = ""
        strOutBuff = LSet(strOutBuff, 256)
        ' The CheckBoxFour key is read again with a fresh buffer, and the control ends with the
        ' text from this second read.
        s = "CheckBoxFour" : d = ""
        If GetPrivateProfileString(f, s, d, strOutBuff, strOutBuff.Length, strTmp) Then
            Dim strTest As String = Strings.Left(strOutBuff, InStr(strOutBuff, " ") - 1)
            CheckBoxFour.Text = strTest
        End If

        strTmp = strPath
        strOutBuff = ""
        strOutBuff = LSet(strOutBuff, 256)
        s = "GroupBox6" : d = ""
        ' Group box text for the multi-page option; index 2 gets Multi page PDF.
        If GetPrivateProfileString(f, s, d, strOutBuff, strOutBuff.Length, strTmp) Then
            If ComboBox语言.SelectedIndex = 2 Then
                GroupBox6.Text = "Multi page PDF"
            Else
                Dim strTest As String = Strings.Left(strOutBuff, InStr(strOutBuff, " ") - 1)
                GroupBox6.Text = strTest
            End If
        End If

        strTmp = strPath
        strOutBuff = ""
        strOutBuff = LSet(strOutBuff, 256)
        s = "CheckBox多页PDF" : d = ""
        If GetPrivateProfileString(f, s, d, strOutBuff, strOutBuff.Length, strTmp) Then
            Dim strTest As String = Strings.Left(strOutBuff, InStr(strOutBuff, " ") - 1)
            CheckBox多页PDF.Text = strTest
        End If

        strTmp = strPath
        strOutBuff = ""
        strOutBuff = LSet(strOutBuff, 256)
        s = "CheckBox保留素材" : d = ""
        ' Index 2 gets Save material, and other indexes get the file value.
        If GetPrivateProfileString(f, s, d, strOutBuff, strOutBuff.Length, strTmp) Then
            If ComboBox语言.SelectedIndex = 2 Then
                CheckBox保留素材.Text = "Save material"
            Else
                Dim strTest As String = Strings.Left(strOutBuff, InStr(strOutBuff, " ") - 1)
                CheckBox保留素材.Text = strTest
            End If
        End If

        strTmp = strPath
        strOutBuff = ""
        strOutBuff = LSet(strOutBuff, 256)
        s = "GroupBox4" : d = ""
        ' Index 2 gets Image quality. Label16 and Label17 below use the file value for every
        ' index.
        If GetPrivateProfileString(f, s, d, strOutBuff, strOutBuff.Length, strTmp) Then
            If ComboBox语言.SelectedIndex = 2 Then
                GroupBox4.Text = "Image quality"
            Else
                Dim strTest As String = Strings.Left(strOutBuff, InStr(strOutBuff, " ") - 1)
                GroupBox4.Text = strTest
            End If
        End If

        strTmp = strPath
        strOutBuff = ""
        strOutBuff = LSet(strOutBuff, 256)
        s = "Label16" : d = ""
        If GetPrivateProfileString(f, s, d, strOutBuff, strOutBuff.Length, strTmp) Then
            Dim strTest As String = Strings.Left(strOutBuff, InStr(strOutBuff, " ") - 1)
            Label16.Text = strTest
        End If

        strTmp = strPath
        strOutBuff = ""
        strOutBuff = LSet(strOutBuff, 256)
        s = "Label17" : d = ""
        If GetPrivateProfileString(f, s, d, strOutBuff, strOutBuff.Length, strTmp) Then
            Dim strTest As String = Strings.Left(strOutBuff, InStr(strOutBuff, " ") - 1)
            Label17.Text = strTest
        End If



        strTmp = strPath
        strOutBuff = ""
        strOutBuff = LSet(strOutBuff, 256)
        s = "GroupBox3" : d = ""
        ' The image setting group box follows the override pattern. The controls after it, up to
        ' the watermark group, use file text except CheckBox自动曝光.
        If GetPrivateProfileString(f, s, d, strOutBuff, strOutBuff.Length, strTmp) Then
            If ComboBox语言.SelectedIndex = 2 Then
                GroupBox3.Text = "Image setting"
            Else
                Dim strTest As String = Strings.Left(strOutBuff, InStr(strOutBuff, " ") - 1)
                GroupBox3.Text = strTest
            End If
        End If

        strTmp = strPath
        strOutBuff = ""
        strOutBuff = LSet(strOutBuff, 256)
        s = "Label6" : d = ""
        If GetPrivateProfileString(f, s, d, strOutBuff, strOutBuff.Length, strTmp) Then
            Dim strTest As String = Strings.Left(strOutBuff, InStr(strOutBuff, " ") - 1)
            Label6.Text = strTest
        End If

        strTmp = strPath
        strOutBuff = ""
        strOutBuff = LSet(strOutBuff, 256)
        s = "Label7" : d = ""
        If GetPrivateProfileString(f, s, d, strOutBuff, strOutBuff.Length, strTmp) Then
            Dim strTest As String = Strings.Left(strOutBuff, InStr(strOutBuff, " ") - 1)
            Label7.Text = strTest
        End If

        strTmp = strPath
        strOutBuff = ""
        strOutBuff = LSet(strOutBuff, 256)
        s = "CheckBox自动曝光" : d = ""
        ' Index 2 gets Auto exposure, and other indexes get the file value.
        If GetPrivateProfileString(f, s, d, strOutBuff, strOutBuff.Length, strTmp) Then
            If ComboBox语言.SelectedIndex = 2 Then
                CheckBox自动曝光.Text = "Auto exposure"
            Else
                Dim strTest As String = Strings.Left(strOutBuff, InStr(strOutBuff, " ") - 1)
                CheckBox自动曝光.Text = strTest
            End If
        End If

        strTmp = strPath
        strOutBuff = ""
        strOutBuff = LSet(strOutBuff, 256)
        s = "Button默认" : d = ""
        If GetPrivateProfileString(f, s, d, strOutBuff, strOutBuff.Length, strTmp) Then
            Dim strTest As String = Strings.Left(strOutBuff, InStr(strOutBuff, " ") - 1)
            Button默认.Text = strTest
        End If

        strTmp = strPath
        strOutBuff = ""
        strOutBuff = LSet(strOutBuff, 256)
        s = "Button主图像设置" : d = ""
        If GetPrivateProfileString(f, s, d, strOutBuff, strOutBuff.Length, strTmp) Then
            Dim strTest As String = Strings.Left(strOutBuff, InStr(strOutBuff, " ") - 1)
            Button主图像设置.Text = strTest
        End If


        strTmp = strPath
        strOutBuff = ""
        strOutBuff = LSet(strOutBuff, 256)
        s = "GroupBox8" : d = ""
        ' Index 2 gets Watermark configuration. The watermark check box and button that follow
        ' always use the file value.
        If GetPrivateProfileString(f, s, d, strOutBuff, strOutBuff.Length, strTmp) Then
            If ComboBox语言.SelectedIndex = 2 Then
                GroupBox8.Text = "Watermark configuration"
            Else
                Dim strTest As String = Strings.Left(strOutBuff, InStr(strOutBuff, " ") - 1)
                GroupBox8.Text = strTest
            End If
        End If

        strTmp = strPath
        strOutBuff = ""
        strOutBuff = LSet(strOutBuff, 256)
        s = "CheckBox打水印" : d = ""
        If GetPrivateProfileString(f, s, d, strOutBuff, strOutBuff.Length, strTmp) Then
            Dim strTest As String = Strings.Left(strOutBuff, InStr(strOutBuff, " ") - 1)
            CheckBox打水印.Text = strTest
        End If

        strTmp = strPath
        strOutBuff = ""
        strOutBuff = LSet(strOutBuff, 256)
        s = "Button配水印" : d = ""
        If GetPrivateProfileString(f, s, d, strOutBuff, strOutBuff.Length, strTmp) Then
            Dim strTest As String = Strings.Left(strOutBuff, InStr(strOutBuff, " ") - 1)
            Button配水印.Text = strTest
        End If

        strTmp = strPath
        strOutBuff = ""
        strOutBuff = LSet(strOutBuff, 256)
        s = "GroupBox12" : d = ""
        ' GroupBox12 has no English override, so the file value is used for every index.
        If GetPrivateProfileString(f, s, d, strOutBuff, strOutBuff.Length, strTmp) Then
            Dim strTest As String = Strings.Left(strOutBuff, InStr(strOutBuff, " ") - 1)
            GroupBox12.Text = strTest
        End If

        strTmp = strPath
        strOutBuff = ""
        strOutBuff = LSet(strOutBuff, 256)
        s = "RadioButton缩放" : d = ""
        ' Index 2 gets Zoom print. The print button after it uses the file value for every index.
        If GetPrivateProfileString(f, s, d, strOutBuff, strOutBuff.Length, strTmp) Then
            If ComboBox语言.SelectedIndex = 2 Then
                RadioButton缩放.Text = "Zoom print"
            Else
                Dim strTest As String = Strings.Left(strOutBuff, InStr(strOutBuff, " ") - 1)
                RadioButton缩放.Text = strTest
            End If
        End If

        strTmp = strPath
        strOutBuff = ""
        strOutBuff = LSet(strOutBuff, 256)
        s = "Button打印" : d = ""
        If GetPrivateProfileString(f, s, d, strOutBuff, strOutBuff.Length, strTmp) Then
            Dim strTest As String = Strings.Left(strOutBuff, InStr(strOutBuff, " ") - 1)
            Button打印.Text = strTest
        End If

        strTmp = strPath
        strOutBuff = ""
        strOutBuff = LSet(strOutBuff, 256)
        s = "GroupBox5" : d = ""
        If GetPrivateProfileString(f, s, d, strOutBuff, strOutBuff.Length, strTmp) Then
            Dim strTest As String = Strings.Left(strOutBuff, InStr(strOutBuff, " ") - 1)
            GroupBox5.Text = strTest
        End If

        strTmp = strPath
        strOutBuff = ""
        strOutBuff = LSet(strOutBuff, 256)
        s = "CheckBoxPDF加密" : d = ""
        ' Index 2 gets PDF Encryption. Note that the file value would be cut after PDF, because of
        ' the space.
        If GetPrivateProfileString(f, s, d, strOutBuff, strOutBuff.Length, strTmp) Then
            If ComboBox语言.SelectedIndex = 2 Then
                CheckBoxPDF加密.Text = "PDF Encryption"
            Else
                Dim strTest As String = Strings.Left(strOutBuff, InStr(strOutBuff, " ") - 1)
                CheckBoxPDF加密.Text = strTest
            End If
        End If

        strTmp = strPath
        strOutBuff = ""
        strOutBuff = LSet(strOutBuff, 256)
        s = "CheckBoxSound" : d = ""
        If GetPrivateProfileString(f, s, d, strOutBuff, strOutBuff.Length, strTmp) Then
            Dim strTest As String = Strings.Left(strOutBuff, InStr(strOutBuff, " ") - 1)
            CheckBoxSound.Text = strTest
        End If

        strTmp = strPath
        strOutBuff = ""
        strOutBuff = LSet(strOutBuff, 256)
        s = "CheckBoxQR" : d = ""
        ' QR code applies only to index 2. For other indexes the file value is used.
        If GetPrivateProfileString(f, s, d, strOutBuff, strOutBuff.Length, strTmp) Then
            If ComboBox语言.SelectedIndex = 2 Then
                CheckBoxQR.Text = "QR code"
            Else
                Dim strTest As String = Strings.Left(strOutBuff, InStr(strOutBuff, " ") - 1)
                CheckBoxQR.Text = strTest
            End If
        End If

        strTmp = strPath
        strOutBuff = ""
        strOutBuff = LSet(strOutBuff, 256)
        s = "CheckBox去灰" : d = ""
        ' Index 2 gets Remove ash, and other indexes get the file value.
        If GetPrivateProfileString(f, s, d, strOutBuff, strOutBuff.Length, strTmp) Then
            If ComboBox语言.SelectedIndex = 2 Then
                CheckBox去灰.Text = "Remove ash"
            Else
                Dim strTest As String = Strings.Left(strOutBuff, InStr(strOutBuff, " ") - 1)
                CheckBox去灰.Text = strTest
            End If
        End If

        strTmp = strPath
        strOutBuff = ""
        strOutBuff = LSet(strOutBuff, 256)
        s = "GroupBox身份证" : d = ""
        ' Group box for the ID model option. The check box and spacing label after it use the file
        ' value for every index.
        If GetPrivateProfileString(f, s, d, strOutBuff, strOutBuff.Length, strTmp) Then
            If ComboBox语言.SelectedIndex = 2 Then
                GroupBox身份证.Text = "ID Model"
            Else
                Dim strTest As String = Strings.Left(strOutBuff, InStr(strOutBuff, " ") - 1)
                GroupBox身份证.Text = strTest
            End If
        End If

        strTmp = strPath
        strOutBuff = ""
        strOutBuff = LSet(strOutBuff, 256)
        s = "CheckBox身份证" : d = ""
        If GetPrivateProfileString(f, s, d, strOutBuff, strOutBuff.Length, strTmp) Then
            Dim strTest As String = Strings.Left(strOutBuff, InStr(strOutBuff, " ") - 1)
            CheckBox身份证.Text = strTest
        End If

        strTmp = strPath
        strOutBuff = ""
        strOutBuff = LSet(strOutBuff, 256)
        ' This key sets Label21 as well as Label身份证间隔. The Label21 key read further down assigns
        ' Label21 again, so when both keys exist, Label21 ends with the later value.
        s = "Label身份证间隔" : d = ""
        If GetPrivateProfileString(f, s, d, strOutBuff, strOutBuff.Length, strTmp) Then
            Dim strTest As String = Strings.Left(strOutBuff, InStr(strOutBuff, " ") - 1)
            Label身份证间隔.Text = strTest
            Label21.Text = strTest
        End If

        strTmp = strPath
        strOutBuff = ""
        strOutBuff = LSet(strOutBuff, 256)
        s = "GroupBox10" : d = ""
        ' The second camera group box gets Sub camera for index 2. Its check box, labels and snap
        ' button below use the file value.
        If GetPrivateProfileString(f, s, d, strOutBuff, strOutBuff.Length, strTmp) Then
            If ComboBox语言.SelectedIndex = 2 Then
                GroupBox10.Text = "Sub camera"
            Else
                Dim strTest As String = Strings.Left(strOutBuff, InStr(strOutBuff, " ") - 1)
                GroupBox10.Text = strTest
            End If
        End If

        strTmp = strPath
        strOutBuff = ""
        strOutBuff = LSet(strOutBuff, 256)
        s = "CheckBox打开副摄像头" : d = ""
        If GetPrivateProfileString(f, s, d, strOutBuff, strOutBuff.Length, strTmp) Then
            Dim strTest As String = Strings.Left(strOutBuff, InStr(strOutBuff, " ") - 1)
            CheckBox打开副摄像头.Text = strTest
        End If

        strTmp = strPath
        strOutBuff = ""
        strOutBuff = LSet(strOutBuff, 256)
        s = "Label13" : d = ""
        If GetPrivateProfileString(f, s, d, strOutBuff, strOutBuff.Length, strTmp) Then
            Dim strTest As String = Strings.Left(strOutBuff, InStr(strOutBuff, " ") - 1)
            Label13.Text = strTest
        End If

        strTmp = strPath
        strOutBuff = ""
        strOutBuff = LSet(strOutBuff, 256)
        s = "Label14" : d = ""
        If GetPrivateProfileString(f, s, d, strOutBuff, strOutBuff.Length, strTmp) Then
            Dim strTest As String = Strings.Left(strOutBuff, InStr(strOutBuff, " ") - 1)
            Label14.Text = strTest
        End If

        strTmp = strPath
        strOutBuff = ""
        strOutBuff = LSet(strOutBuff, 256)
        s = "Label19" : d = ""
        If GetPrivateProfileString(f, s, d, strOutBuff, strOutBuff.Length, strTmp) Then
            Dim strTest As String = Strings.Left(strOutBuff, InStr(strOutBuff, " ") - 1)
            Label19.Text = strTest
        End If

        strTmp = strPath
        strOutBuff = ""
        strOutBuff = LSet(strOutBuff, 256)
        s = "CheckBox与主画合并" : d = ""
        ' The three merge check boxes each have their own key and their own English text. For
        ' index 2, (V) and (H) tell two of them apart.
        If GetPrivateProfileString(f, s, d, strOutBuff, strOutBuff.Length, strTmp) Then
            If ComboBox语言.SelectedIndex = 2 Then
                CheckBox与主画合并.Text = "Merge with main"
            Else
                Dim strTest As String = Strings.Left(strOutBuff, InStr(strOutBuff, " ") - 1)
                CheckBox与主画合并.Text = strTest
            End If
        End If

        strTmp = strPath
        strOutBuff = ""
        strOutBuff = LSet(strOutBuff, 256)
        s = "CheckBox上下合并" : d = ""
        If GetPrivateProfileString(f, s, d, strOutBuff, strOutBuff.Length, strTmp) Then
            If ComboBox语言.SelectedIndex = 2 Then
                CheckBox上下合并.Text = "Merge with main(V)"
            Else
                Dim strTest As String = Strings.Left(strOutBuff, InStr(strOutBuff, " ") - 1)
                CheckBox上下合并.Text = strTest
            End If
        End If

        strTmp = strPath
        strOutBuff = ""
        strOutBuff = LSet(strOutBuff, 256)
        s = "CheckBox左右合并" : d = ""
        If GetPrivateProfileString(f, s, d, strOutBuff, strOutBuff.Length, strTmp) Then
            If ComboBox语言.SelectedIndex = 2 Then
                CheckBox左右合并.Text = "Merge with main(H)"
            Else
                Dim strTest As String = Strings.Left(strOutBuff, InStr(strOutBuff, " ") - 1)
                CheckBox左右合并.Text = strTest
            End If
        End If

        strTmp = strPath
        strOutBuff = ""
        strOutBuff = LSet(strOutBuff, 256)
        s = "Button副头拍照" : d = ""
        If GetPrivateProfileString(f, s, d, strOutBuff, strOutBuff.Length, strTmp) Then
            Dim strTest As String = Strings.Left(strOutBuff, InStr(strOutBuff, " ") - 1)
            Button副头拍照.Text = strTest
        End If

        strTmp = strPath
        strOutBuff = ""
        strOutBuff = LSet(strOutBuff, 256)
        s = "GroupBox17" : d = ""
        ' Index 2 gets Sub Image setting. The settings button and Label15 after it use the file
        ' value for every index.
        If GetPrivateProfileString(f, s, d, strOutBuff, strOutBuff.Length, strTmp) Then
            If ComboBox语言.SelectedIndex = 2 Then
                GroupBox17.Text = "Sub Image setting"
            Else
                Dim strTest As String = Strings.Left(strOutBuff, InStr(strOutBuff, " ") - 1)
                GroupBox17.Text = strTest
            End If
        End If

        strTmp = strPath
        strOutBuff = ""
        strOutBuff = LSet(strOutBuff, 256)
        s = "Button副头设置" : d = ""
        If GetPrivateProfileString(f, s, d, strOutBuff, strOutBuff.Length, strTmp) Then
            Dim strTest As String = Strings.Left(strOutBuff, InStr(strOutBuff, " ") - 1)
            Button副头设置.Text = strTest
        End If

        strTmp = strPath
        strOutBuff = ""
        strOutBuff = LSet(strOutBuff, 256)
        s = "Label15" : d = ""
        If GetPrivateProfileString(f, s, d, strOutBuff, strOutBuff.Length, strTmp) Then
            Dim strTest As String = Strings.Left(strOutBuff, InStr(strOutBuff, " ") - 1)
            Label15.Text = strTest
        End If

        strTmp = strPath
        strOutBuff = ""
        strOutBuff = LSet(strOutBuff, 256)
        ' The keys Coloroption, Grayoption and Blackoption label ColorCheckBox, GrayCheckBox and
        ' BlackCheckBox. The key names differ from the control names, so the file must use these
        ' key names.
        s = "Coloroption" : d = ""
        If GetPrivateProfileString(f, s, d, strOutBuff, strOutBuff.Length, strTmp) Then
            Dim strTest As String = Strings.Left(strOutBuff, InStr(strOutBuff, " ") - 1)
            ColorCheckBox.Text = strTest
        End If
        strTmp = strPath
        strOutBuff = ""
        strOutBuff = LSet(strOutBuff, 256)
        s = "Grayoption" : d = ""
        If GetPrivateProfileString(f, s, d, strOutBuff, strOutBuff.Length, strTmp) Then
            Dim strTest As String = Strings.Left(strOutBuff, InStr(strOutBuff, " ") - 1)
            GrayCheckBox.Text = strTest
        End If
        strTmp = strPath
        strOutBuff = ""
        strOutBuff = LSet(strOutBuff, 256)
        s = "Blackoption" : d = ""
        If GetPrivateProfileString(f, s, d, strOutBuff, strOutBuff.Length, strTmp) Then
            Dim strTest As String = Strings.Left(strOutBuff, InStr(strOutBuff, " ") - 1)
            BlackCheckBox.Text = strTest
        End If

        strTmp = strPath
        strOutBuff = ""
        strOutBuff = LSet(strOutBuff, 256)
        s = "Button主头拍照" : d = ""
        ' As with ButtonPDF, the file value is cut but not used, and the read only gates the
        ' change.
        If GetPrivateProfileString(f, s, d, strOutBuff, strOutBuff.Length, strTmp) Then
            Dim strTest As String = Strings.Left(strOutBuff, InStr(strOutBuff, " ") - 1)
            ' Button12 always gets the same built-in text as Button主头拍照. Indexes 0 and 1 share one
            ' string, and index 2 shows Snap.
            If ComboBox语言.SelectedIndex = 0 Then
                Button主头拍照.Text = "拍照"
                Button12.Text = "拍照"
            ElseIf ComboBox语言.SelectedIndex = 1 Then
                Button主头拍照.Text = "拍照"
                Button12.Text = "拍照"
            ElseIf ComboBox语言.SelectedIndex = 2 Then
                Button主头拍照.Text = "Snap"
                Button12.Text = "Snap"
            End If

        End If

        strTmp = strPath
        strOutBuff = ""
        strOutBuff = LSet(strOutBuff, 256)
        s = "Button连拍" : d = ""
        If GetPrivateProfileString(f, s, d, strOutBuff, strOutBuff.Length, strTmp) Then
            Dim strTest As String = Strings.Left(strOutBuff, InStr(strOutBuff, " ") - 1)

            ' Built-in text by index, as with the other snap button. Indexes 0 and 1 differ in one
            ' character, and index 2 shows WiseSnap.
            If ComboBox语言.SelectedIndex = 0 Then
                Button连拍.Text = "智能连拍"
            ElseIf ComboBox语言.SelectedIndex = 1 Then
                Button连拍.Text = "智能連拍"
            ElseIf ComboBox语言.SelectedIndex = 2 Then
                Button连拍.Text = "WiseSnap"
            End If
        End If

        strTmp = strPath
        strOutBuff = ""
        strOutBuff = LSet(strOutBuff, 256)
        s = "Button定时连拍" : d = ""
        If GetPrivateProfileString(f, s, d, strOutBuff, strOutBuff.Length, strTmp) Then
            Dim strTest As String = Strings.Left(strOutBuff, InStr(strOutBuff, " ") - 1)

            ' The timed snap button follows the same built-in pattern, with TimeSnap for index 2.
            If ComboBox语言.SelectedIndex = 0 Then
                Button定时连拍.Text = "定时连拍"
            ElseIf ComboBox语言.SelectedIndex = 1 Then
                Button定时连拍.Text = "定時連拍"
            ElseIf ComboBox语言.SelectedIndex = 2 Then
                Button定时连拍.Text = "TimeSnap"
            End If
        End If

        strTmp = strPath
        strOutBuff = ""
        strOutBuff = LSet(strOutBuff, 256)
        s = "ToolStripButton录像" : d = ""
        ' Both recording buttons get the value as visible Text, not as a tooltip, and both always
        ' get the same string.
        If GetPrivateProfileString(f, s, d, strOutBuff, strOutBuff.Length, strTmp) Then
            Dim strTest As String = Strings.Left(strOutBuff, InStr(strOutBuff, " ") - 1)
            ToolStripButton录像.Text = strTest
            ToolStripButton录像1.Text = strTest
        End If


        strTmp = strPath
        strOutBuff = ""
        strOutBuff = LSet(strOutBuff, 256)
        s = "ToolStripButton身份证" : d = ""
        ' The ID tool button gets its file value as a tooltip for every index.
        If GetPrivateProfileString(f, s, d, strOutBuff, strOutBuff.Length, strTmp) Then
            Dim strTest As String = Strings.Left(strOutBuff, InStr(strOutBuff, " ") - 1)
            ToolStripButton身份证.ToolTipText = strTest
        End If

        strTmp = strPath
        strOutBuff = ""
        strOutBuff = LSet(strOutBuff, 256)
        s = "GroupBox13" : d = ""
        ' GroupBox13, the manual merge button and Label22 all take file text for every index.
        If GetPrivateProfileString(f, s, d, strOutBuff, strOutBuff.Length, strTmp) Then
            Dim strTest As String = Strings.Left(strOutBuff, InStr(strOutBuff, " ") - 1)
            GroupBox13.Text = strTest
        End If

        strTmp = strPath
        strOutBuff = ""
        strOutBuff = LSet(strOutBuff, 256)
        s = "Button手动合并" : d = ""
        If GetPrivateProfileString(f, s, d, strOutBuff, strOutBuff.Length, strTmp) Then
            Dim strTest As String = Strings.Left(strOutBuff, InStr(strOutBuff, " ") - 1)
            Button手动合并.Text = strTest
        End If

        strTmp = strPath
        strOutBuff = ""
        strOutBuff = LSet(strOutBuff, 256)
        s = "Label22" : d = ""
        If GetPrivateProfileString(f, s, d, strOutBuff, strOutBuff.Length, strTmp) Then
            Dim strTest As String = Strings.Left(strOutBuff, InStr(strOutBuff, " ") - 1)
            Label22.Text = strTest
        End If

        strTmp = strPath
        strOutBuff = ""
        strOutBuff = LSet(strOutBuff, 256)
        s = "Label21" : d = ""
        ' This key writes Label21 after the ID spacing key already did. When both keys are
        ' present, this value is the one that stays.
        If GetPrivateProfileString(f, s, d, strOutBuff, strOutBuff.Length, strTmp) Then
            Dim strTest As String = Strings.Left(strOutBuff, InStr(strOutBuff, " ") - 1)
            Label21.Text = strTest
        End If


        strTmp = strPath
        strOutBuff = ""
        strOutBuff = LSet(strOutBuff, 256)
        s = "ToolStripSelectAll" : d = ""
        ' The menu keys from here on have short names such as ToolStripSelectAll, ToolStripDelete,
        ' ToolStripOpen, ToolStripCopy, ToolStripRename and ToolStripPo. These do not match the
        ' menu item names, so the file must use the key names.
        If GetPrivateProfileString(f, s, d, strOutBuff, strOutBuff.Length, strTmp) Then
            ' Only Select All has an English override among these menu items, besides
            ' ToolStripMenuItem2 further down.
            If ComboBox语言.SelectedIndex = 2 Then
                ToolStripMenuItem全选.Text = "Select All"
            Else
                Dim strTest As String = Strings.Left(strOutBuff, InStr(strOutBuff, " ") - 1)
                ToolStripMenuItem全选.Text = strTest
            End If
        End If

        strTmp = strPath
        strOutBuff = ""
        strOutBuff = LSet(strOutBuff, 256)
        ' The delete, open and copy menu items use the file value for every index.
        s = "ToolStripDelete" : d = ""
        If GetPrivateProfileString(f, s, d, strOutBuff, strOutBuff.Length, strTmp) Then
            Dim strTest As String = Strings.Left(strOutBuff, InStr(strOutBuff, " ") - 1)
            删除ToolStripMenuItem.Text = strTest
        End If

        strTmp = strPath
        strOutBuff = ""
        strOutBuff = LSet(strOutBuff, 256)
        s = "ToolStripOpen" : d = ""
        If GetPrivateProfileString(f, s, d, strOutBuff, strOutBuff.Length, strTmp) Then
            Dim strTest As String = Strings.Left(strOutBuff, InStr(strOutBuff, " ") - 1)
            打开ToolStripMenuItem.Text = strTest
        End If

        strTmp = strPath
        strOutBuff = ""
        strOutBuff = LSet(strOutBuff, 256)
        s = "ToolStripCopy" : d = ""
        If GetPrivateProfileString(f, s, d, strOutBuff, strOutBuff.Length, strTmp) Then
            Dim strTest As String = Strings.Left(strOutBuff, InStr(strOutBuff, " ") - 1)
            复制ToolStripMenuItem.Text = strTest
        End If

        strTmp = strPath
        strOutBuff = ""
        strOutBuff = LSet(strOutBuff, 256)
        s = "ToolStripMenuItem2" : d = ""
        If GetPrivateProfileString(f, s, d, strOutBuff, strOutBuff.Length, strTmp) Then
            ' Index 2 gets Print preview, and other indexes get the file value.
            If ComboBox语言.SelectedIndex = 2 Then
                ToolStripMenuItem2.Text = "Print preview"
            Else
                Dim strTest As String = Strings.Left(strOutBuff, InStr(strOutBuff, " ") - 1)
                ToolStripMenuItem2.Text = strTest
            End If
        End If

        strTmp = strPath
        strOutBuff = ""
        strOutBuff = LSet(strOutBuff, 256)
        s = "ToolStripMenuItem1" : d = ""
        If GetPrivateProfileString(f, s, d, strOutBuff, strOutBuff.Length, strTmp) Then
            Dim strTest As String = Strings.Left(strOutBuff, InStr(strOutBuff, " ") - 1)
            ToolStripMenuItem1.Text = strTest
        End If

        strTmp = strPath
        strOutBuff = ""
        strOutBuff = LSet(strOutBuff, 256)
        s = "ToolStripRename" : d = ""
        ' The rename and ToolStripPo items take the file text unchanged for every index.
        If GetPrivateProfileString(f, s, d, strOutBuff, strOutBuff.Length, strTmp) Then
            Dim strTest As String = Strings.Left(strOutBuff, InStr(strOutBuff, " ") - 1)
            重命名ToolStripMenuItem.Text = strTest
        End If

        strTmp = strPath
        strOutBuff = ""
        strOutBuff = LSet(strOutBuff, 256)
        s = "ToolStripPo" : d = ""
        If GetPrivateProfileString(f, s, d, strOutBuff, strOutBuff.Length, strTmp) Then
            Dim strTest As String = Strings.Left(strOutBuff, InStr(strOutBuff, " ") - 1)
            属性ToolStripMenuItem.Text = strTest
        End If


        strTmp = strPath
        strOutBuff = ""
        strOutBuff = LSet(strOutBuff, 256)
        s = "CheckBoxPDFName" : d = ""
        If GetPrivateProfileString(f, s, d, strOutBuff, strOutBuff.Length, strTmp) Then
            Dim strTest As String = Strings.Left(strOutBuff, InStr(strOutBuff, " ") - 1)
            CheckBoxPDFName.Text = strTest
        End If
        strTmp = strPath
        strOutBuff = ""
        strOutBuff = LSet(strOutBuff, 256)
        ' The CheckBoxOCR key labels CheckBoxOCR保存图片, whose name differs from the key.
        s = "CheckBoxOCR" : d = ""
        If GetPrivateProfileString(f, s, d, strOutBuff, strOutBuff.Length, strTmp) Then
            Dim strTest As String = Strings.Left(strOutBuff, InStr(strOutBuff, " ") - 1)
            CheckBoxOCR保存图片.Text = strTest

        End If
        strTmp = strPath
        strOutBuff = ""
        strOutBuff = LSet(strOutBuff, 256)
        s = "ButtonOCR" : d = ""
        If GetPrivateProfileString(f, s, d, strOutBuff, strOutBuff.Length, strTmp) Then
            Dim strTest As String = Strings.Left(strOutBuff, InStr(strOutBuff, " ") - 1)
            ButtonOCR.Text = strTest

        End If
        strTmp = strPath
        strOutBuff = ""
        strOutBuff = LSet(strOutBuff, 256)
        ' This is the last read. An exception here still leaves every earlier control relabelled,
        ' because each assignment is made on its own with no rollback.
        s = "LabelOcrTip" : d = ""
        If GetPrivateProfileString(f, s, d, strOutBuff, strOutBuff.Length, strTmp) Then
            Dim strTest As String = Strings.Left(strOutBuff, InStr(strOutBuff, " ") - 1)
            LabelOcrTip.Text = strTest

        End If
    End Sub
End Class
