Imports System.IO

Imports System.Security.Permissions

Imports Microsoft.VisualBasic.FileIO

Imports Spire.Pdf


Imports System.Drawing.Imaging
Imports System.Drawing.Printing
Imports System.Drawing.Drawing2D

Partial Public Class Scan
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reads each caption from the "Language" section of the INI file at strPath and applies it to
    ''' the form. Every key follows the same steps: reset a 256-space buffer, call
    ''' GetPrivateProfileString with an empty default, then drop the trailing padding. A
    ''' file that lacks some keys updates only the controls it names; the rest keep whatever text
    ''' they already had.
    ''' </summary>
    Sub Apply_Language(ByVal strPath As String) '更改语言
        ' Running the method twice with the same file and the same ComboBox语言 selection gives the
        ' same captions. Each block sets its controls from the file and that selection alone, not
        ' from what earlier blocks left behind, apart from the shared Label21.
        Dim KeyName As String
        ' ss is the fixed-size buffer the API writes into. It is rebuilt for every key rather than
        ' reused as the previous call left it.
        Dim ss As String
        ' Only ss is written by the API call. lpReturnedString receives the trimmed caption,
        ' KeyString is the default handed to the API, and path is the file name handed to it.
        Dim lpReturnedString, sectionName, KeyString, path As String

        ' All keys are read from this one section name, so every language file must use a section
        ' called "Language".
        sectionName = "Language"
        ' path is set to strPath here and reassigned to the same value before every key, so every
        ' read in the method targets one file. If that file does not exist, every call returns 0
        ' and no caption changes. A name without a folder is looked up by the API in the Windows
        ' directory.
        path = strPath


        '主窗口
        ss = ""
        ' Each block below runs the same steps with a different KeyName: set path, clear ss, set
        ' the key and an empty default, pad to 256, read, then trim and assign. ButtonPDF is the
        ' first key.
        KeyName = "ButtonPDF"
        KeyString = ""
        ' ss is emptied and padded back to 256 spaces before every call because the API writes
        ' only over the front of the buffer. Without this, the tail of the previous, longer value
        ' would stay ahead of the padding and end up in this caption. For example, reading "Tab"
        ' after "Settings" would leave "ings" ahead of the padding.
        ss = LSet(ss, 256)
        ' Len(ss) is 256, the buffer size handed to the API. The return value is the count of
        ' characters copied, so 0 means the key is missing, the value is empty or the file could
        ' not be read, because the default KeyString is "". In each of those cases the control
        ' keeps its current text.
        If GetPrivateProfileString(sectionName, KeyName, KeyString, ss, Len(ss), path) <> 0 Then
            ' The trailing padding and the NUL that ends the value are dropped, so a value such as
            ' "Save settings" shows whole.
            lpReturnedString = ss.TrimEnd(" "c, Chr(0))
            ' ButtonPDF has no fixed English text, so under every selected language its caption
            ' comes straight from the file.
            ButtonPDF.Text = lpReturnedString
        End If


        '''''''''''''''''''''''''''''''''''''''''''''''''''''''
        path = strPath
        ss = ""
        ' The ButtonTIF block repeats the ButtonPDF steps exactly; only the key and the target
        ' control differ.
        KeyName = "ButtonTIF"
        KeyString = ""
        ss = LSet(ss, 256)
        ' A value longer than 255 characters is cut to its first 255, and the call returns 255,
        ' because the last of the 256 slots holds the NUL. The caption then shows the cut text
        ' rather than nothing.
        If GetPrivateProfileString(sectionName, KeyName, KeyString, ss, Len(ss), path) <> 0 Then
            ' For a value of "PDF" the buffer comes back as the 3 characters, one NUL and 252
            ' spaces (3 + 1 + 252 = 256). TrimEnd strips the 252 spaces, then the NUL, and leaves
            ' "PDF".
            lpReturnedString = ss.TrimEnd(" "c, Chr(0))
            ButtonTIF.Text = lpReturnedString
        End If

        '''''''''''''''''''''''''''''''''''''''''''''''''''
        path = strPath
        ss = ""
        ' ButtonLoad follows the same plain pattern as the two buttons above, with no language
        ' test.
        KeyName = "ButtonLoad"
        KeyString = ""
        ss = LSet(ss, 256)
        If GetPrivateProfileString(sectionName, KeyName, KeyString, ss, Len(ss), path) <> 0 Then
            ' TrimEnd also removes spaces that belong to the value itself, so a caption written in
            ' the file with trailing blanks shows without them.
            lpReturnedString = ss.TrimEnd(" "c, Chr(0))
            ButtonLoad.Text = lpReturnedString
        End If

        '''''''''''''''''''''''''''''''''''''''''''''''''''''
        path = strPath
        ss = ""
        ' For tool strip buttons the caption is written to ToolTipText; their Text is left as it
        ' is.
        KeyName = "ToolStripButtonFocus"
        KeyString = ""
        ss = LSet(ss, 256)
        ' For ToolStripButtonFocus the call still runs with English selected. In that branch the
        ' value read is ignored, and only the nonzero return decides whether the fixed tooltip is
        ' applied.
        If GetPrivateProfileString(sectionName, KeyName, KeyString, ss, Len(ss), path) <> 0 Then


            ' Index 2 of ComboBox语言 is English, whose tooltip is fixed in code here. The fixed
            ' text is still applied only when the key exists in the file; without the key, the
            ' tooltip is not changed in any language.
            If Me.ComboBox语言.SelectedIndex = 2 Then
                ' SelectedIndex is read afresh in each block, so ComboBox语言 must already show the
                ' new choice before this method runs. Any other index, including -1 when nothing
                ' is selected, takes the file value.
                ToolStripButtonFocus.ToolTipText = "Auto focus"
            Else


                ' In the non-English branch the trim happens only here, after the language test,
                ' so nothing from the buffer is used when the fixed text is chosen.
                lpReturnedString = ss.TrimEnd(" "c, Chr(0))
                ToolStripButtonFocus.ToolTipText = lpReturnedString
            End If
        End If


        '''''''''''''''''''''''''''''''''''''''''''''''''''''
        path = strPath
        ss = ""
        ' ToolStripButton裁剪 is handled like ToolStripButtonFocus: the caption goes to the tooltip
        ' only, and index 2 gets a fixed tooltip.
        KeyName = "ToolStripButton裁剪"
        KeyString = ""
        ss = LSet(ss, 256)
        If GetPrivateProfileString(sectionName, KeyName, KeyString, ss, Len(ss), path) <> 0 Then

            If Me.ComboBox语言.SelectedIndex = 2 Then
                ' Whenever index 2 is selected and the key exists, "Manual cutting" replaces
                ' whatever text the file holds for this key.
                ToolStripButton裁剪.ToolTipText = "Manual cutting"
            Else
                lpReturnedString = ss.TrimEnd(" "c, Chr(0))
                ToolStripButton裁剪.ToolTipText = lpReturnedString
            End If
        End If

        '''''''''''''''''''''''''''''''''''''''''''''''''''''
        path = strPath
        ss = ""
        ' ToolStripButton左旋 and ToolStripButton右旋 are read as two separate keys, so each tooltip
        ' can be set on its own in the file.
        KeyName = "ToolStripButton左旋"
        KeyString = ""
        ss = LSet(ss, 256)
        If GetPrivateProfileString(sectionName, KeyName, KeyString, ss, Len(ss), path) <> 0 Then
            If Me.ComboBox语言.SelectedIndex = 2 Then
                ' The fixed tooltips for the two rotate buttons differ only in their first word,
                ' "Left" against "Right". Changing one does not change the other.
                ToolStripButton左旋.ToolTipText = "Left rotate"
            Else
                lpReturnedString = ss.TrimEnd(" "c, Chr(0))
                ToolStripButton左旋.ToolTipText = lpReturnedString
            End If
        End If


        '''''''''''''''''''''''''''''''''''''''''''''''''''''
        path = strPath
        ss = ""
        KeyName = "ToolStripButton右旋"
        KeyString = ""
        ss = LSet(ss, 256)
        If GetPrivateProfileString(sectionName, KeyName, KeyString, ss, Len(ss), path) <> 0 Then
            If Me.ComboBox语言.SelectedIndex = 2 Then
                ToolStripButton右旋.ToolTipText = "Right rotate"
            Else
                lpReturnedString = ss.TrimEnd(" "c, Chr(0))
                ' Outside index 2, the 右旋 tooltip is the trimmed file value, exactly as for 左旋
                ' above.
                ToolStripButton右旋.ToolTipText = lpReturnedString
            End If
        End If

        '''''''''''''''''''''''''''''''''''''''''''''''''''''
        path = strPath
        ss = ""
        ' ToolStripButton适合大小 starts a run of tool strip keys, through ToolStripButton实际像素, that
        ' take the file value under every selected language.
        KeyName = "ToolStripButton适合大小"
        KeyString = ""
        ss = LSet(ss, 256)
        If GetPrivateProfileString(sectionName, KeyName, KeyString, ss, Len(ss), path) <> 0 Then
            lpReturnedString = ss.TrimEnd(" "c, Chr(0))
            ' There is no English override for this key.
            ToolStripButton适合大小.ToolTipText = lpReturnedString
        End If

        '''''''''''''''''''''''''''''''''''''''''''''''''''''
        path = strPath
        ss = ""
        ' ToolStripButton缩小 also sets only ToolTipText, so the button's Text keeps whatever the
        ' designer gave it.
        KeyName = "ToolStripButton缩小"
        KeyString = ""
        ss = LSet(ss, 256)
        If GetPrivateProfileString(sectionName, KeyName, KeyString, ss, Len(ss), path) <> 0 Then
            lpReturnedString = ss.TrimEnd(" "c, Chr(0))
            ToolStripButton缩小.ToolTipText = lpReturnedString
        End If

        '''''''''''''''''''''''''''''''''''''''''''''''''''''
        path = strPath
        ss = ""
        ' ToolStripButton放大 is the counterpart of ToolStripButton缩小 and is read as its own key in
        ' the same way.
        KeyName = "ToolStripButton放大"
        KeyString = ""
        ss = LSet(ss, 256)
        If GetPrivateProfileString(sectionName, KeyName, KeyString, ss, Len(ss), path) <> 0 Then
            lpReturnedString = ss.TrimEnd(" "c, Chr(0))
            ToolStripButton放大.ToolTipText = lpReturnedString
        End If
        '''''''''''''''''''''''''''''''''''''''''''''''''''''
        path = strPath
        ss = ""
        ' ToolStripButton实际像素 is the last tooltip key without fixed English text before
        ' ToolStripButton全屏.
        KeyName = "ToolStripButton实际像素"
        KeyString = ""
        ss = LSet(ss, 256)
        If GetPrivateProfileString(sectionName, KeyName, KeyString, ss, Len(ss), path) <> 0 Then
            lpReturnedString = ss.TrimEnd(" "c, Chr(0))
            ToolStripButton实际像素.ToolTipText = lpReturnedString
        End If

        '''''''''''''''''''''''''''''''''''''''''''''''''''''
        path = strPath
        ss = ""
        KeyName = "ToolStripButton全屏"
        KeyString = ""
        ss = LSet(ss, 256)
        If GetPrivateProfileString(sectionName, KeyName, KeyString, ss, Len(ss), path) <> 0 Then

            ' Under index 2, ToolStripButton全屏 gets the fixed tooltip "Full screen", like the
            ' other overridden tool strip buttons.
            If Me.ComboBox语言.SelectedIndex = 2 Then
                ToolStripButton全屏.ToolTipText = "Full screen"
            Else
                lpReturnedString = ss.TrimEnd(" "c, Chr(0))
                ToolStripButton全屏.ToolTipText = lpReturnedString
            End If
        End If
        '''''''''''''''''''''''''''''''''''''''''''''''''
        path = strPath
        ss = ""
        ' The last digit of each TabControl key, 1 to 3, is one more than the page index it sets.
        ' For example, TabControl12 sets page index 1, the second tab.
        KeyName = "TabControl11"
        KeyString = ""
        ss = LSet(ss, 256)
        If GetPrivateProfileString(sectionName, KeyName, KeyString, ss, Len(ss), path) <> 0 Then
            lpReturnedString = ss.TrimEnd(" "c, Chr(0))
            ' The keys TabControl11, TabControl12 and TabControl13 map to pages 0, 1 and 2 by
            ' position. Reordering the pages changes which tab gets which caption. Item(n) throws
            ' if the control has fewer pages than that.
            TabControl1.TabPages.Item(0).Text = lpReturnedString
        End If

        path = strPath
        ss = ""
        KeyName = "TabControl12"
        KeyString = ""
        ss = LSet(ss, 256)
        If GetPrivateProfileString(sectionName, KeyName, KeyString, ss, Len(ss), path) <> 0 Then
            lpReturnedString = ss.TrimEnd(" "c, Chr(0))
            ' Page index 1 is set only from this key. Without the key, the second tab keeps its
            ' current caption.
            TabControl1.TabPages.Item(1).Text = lpReturnedString
        End If

        path = strPath
        ss = ""
        KeyName = "TabControl13"
        KeyString = ""
        ss = LSet(ss, 256)
        If GetPrivateProfileString(sectionName, KeyName, KeyString, ss, Len(ss), path) <> 0 Then
            lpReturnedString = ss.TrimEnd(" "c, Chr(0))
            ' Page index 2 is the third tab. A fourth page, index 3, is renamed only from the
            ' Button副头设置 block further down.
            TabControl1.TabPages.Item(2).Text = lpReturnedString
        End If

        '''''''''''''''''''''''''''''''''''''''''''''''''''''
        path = strPath
        ss = ""
        ' GroupBox1 is the first group box with fixed English text. The block has the same shape
        ' as the tool strip override blocks but writes Text instead of ToolTipText.
        KeyName = "GroupBox1"
        KeyString = ""
        ss = LSet(ss, 256)
        If GetPrivateProfileString(sectionName, KeyName, KeyString, ss, Len(ss), path) <> 0 Then

            ' The English group box caption is fixed here, but only when the "GroupBox1" key
            ' exists in the file.
            If Me.ComboBox语言.SelectedIndex = 2 Then
                Me.GroupBox1.Text = "Main camera"
            Else
                lpReturnedString = ss.TrimEnd(" "c, Chr(0))
                Me.GroupBox1.Text = lpReturnedString
            End If
        End If
        '''''''''''''''''''''''''''''''''''''''''''''''''''''
        path = strPath
        ss = ""
        ' Label2 and Label3 have no language test, so they take the file value under every
        ' selection.
        KeyName = "Label2"
        KeyString = ""
        ss = LSet(ss, 256)
        If GetPrivateProfileString(sectionName, KeyName, KeyString, ss, Len(ss), path) <> 0 Then
            lpReturnedString = ss.TrimEnd(" "c, Chr(0))
            Label2.Text = lpReturnedString
        End If
        '''''''''''''''''''''''''''''''''''''''''''''''''''''
        path = strPath
        ss = ""
        KeyName = "Label3"
        KeyString = ""
        ss = LSet(ss, 256)
        If GetPrivateProfileString(sectionName, KeyName, KeyString, ss, Len(ss), path) <> 0 Then
            lpReturnedString = ss.TrimEnd(" "c, Chr(0))
            ' Label3 is read from its own key, independent of Label2; either can be missing
            ' without affecting the other.
            Label3.Text = lpReturnedString
        End If
        '''''''''''''''''''''''''''''''''''''''''''''''''''''
        path = strPath
        ss = ""
        ' CheckBox自动纠偏 takes its Text directly from the key of the same name.
        KeyName = "CheckBox自动纠偏"
        KeyString = ""
        ss = LSet(ss, 256)
        If GetPrivateProfileString(sectionName, KeyName, KeyString, ss, Len(ss), path) <> 0 Then
            lpReturnedString = ss.TrimEnd(" "c, Chr(0))
            CheckBox自动纠偏.Text = lpReturnedString
        End If

        ''''''''''''''''''''''''''''''''''''''''''''''''''''''
        path = strPath
        ss = ""
        ' RadioButton单图 and RadioButton多图 are read as two keys, so the two options can carry
        ' unrelated captions from the file.
        KeyName = "RadioButton单图"
        KeyString = ""
        ss = LSet(ss, 256)
        If GetPrivateProfileString(sectionName, KeyName, KeyString, ss, Len(ss), path) <> 0 Then
            lpReturnedString = ss.TrimEnd(" "c, Chr(0))
            RadioButton单图.Text = lpReturnedString
        End If

        '''''''''''''''''''''''''''''''''''''''''''''''''''
        path = strPath
        ss = ""
        KeyName = "RadioButton多图"
        KeyString = ""
        ss = LSet(ss, 256)
        If GetPrivateProfileString(sectionName, KeyName, KeyString, ss, Len(ss), path) <> 0 Then
            lpReturnedString = ss.TrimEnd(" "c, Chr(0))
            RadioButton多图.Text = lpReturnedString
        End If
        ''''''''''''''''''''''''''''''''''''''''''''''
        path = strPath
        ss = ""
        ' CheckBox黑边补白 follows the plain pattern and has no fixed English text.
        KeyName = "CheckBox黑边补白"
        KeyString = ""
        ss = LSet(ss, 256)
        If GetPrivateProfileString(sectionName, KeyName, KeyString, ss, Len(ss), path) <> 0 Then
            lpReturnedString = ss.TrimEnd(" "c, Chr(0))
            CheckBox黑边补白.Text = lpReturnedString
        End If

        '''''''''''''''''''''''''''''''''''''''''''''''''''
        path = strPath
        ss = ""
        ' Like GroupBox1, GroupBox2 uses a fixed caption under index 2, and the file value
        ' otherwise.
        KeyName = "GroupBox2"
        KeyString = ""
        ss = LSet(ss, 256)
        If GetPrivateProfileString(sectionName, KeyName, KeyString, ss, Len(ss), path) <> 0 Then

            If Me.ComboBox语言.SelectedIndex = 2 Then
                Me.GroupBox2.Text = "Save settings"
            Else
                lpReturnedString = ss.TrimEnd(" "c, Chr(0))
                Me.GroupBox2.Text = lpReturnedString
            End If
        End If

        ''''''''''''''''''''''''''''''''''''''''''''''''''
        path = strPath
        ss = ""
        ' One key, Label4, drives two labels, in both the English and the file branch.
        KeyName = "Label4"
        KeyString = ""
        ss = LSet(ss, 256)
        If GetPrivateProfileString(sectionName, KeyName, KeyString, ss, Len(ss), path) <> 0 Then
            ' With English selected, both labels get the fixed "File type".
            If Me.ComboBox语言.SelectedIndex = 2 Then
                Label4.Text = "File type"
                ' Label23 shows the same caption as Label4 in both branches. There is no separate
                ' key for Label23, so it cannot be translated on its own.
                Label23.Text = "File type"

            Else
                lpReturnedString = ss.TrimEnd(" "c, Chr(0))
                Label4.Text = lpReturnedString
                ' In the file branch the same trimmed string goes to Label4 and Label23, so a
                ' single edit in the file moves both captions.
                Label23.Text = lpReturnedString
            End If

        End If

        '''''''''''''''''''''''''''''''''''''''''''
        path = strPath
        ss = ""
        ' Label5 has a fixed English caption but, unlike Label4, it updates only itself.
        KeyName = "Label5"
        KeyString = ""
        ss = LSet(ss, 256)
        If GetPrivateProfileString(sectionName, KeyName, KeyString, ss, Len(ss), path) <> 0 Then


            If Me.ComboBox语言.SelectedIndex = 2 Then
                Label5.Text = "Color type"

            Else
                lpReturnedString = ss.TrimEnd(" "c, Chr(0))
                Label5.Text = lpReturnedString
            End If
        End If



        '''''''''''''''''''''''''''''''''''''''''''''''''''
        path = strPath
        ss = ""
        ' Label1 follows the plain pattern with its own key and no language test.
        KeyName = "Label1"
        KeyString = ""
        ss = LSet(ss, 256)
        If GetPrivateProfileString(sectionName, KeyName, KeyString, ss, Len(ss), path) <> 0 Then
            lpReturnedString = ss.TrimEnd(" "c, Chr(0))
            Label1.Text = lpReturnedString
        End If
        ''''''''''''''''''''''''''''''''''
        path = strPath
        ss = ""
        ' Button浏览 takes its Text from the key of the same name under every selection.
        KeyName = "Button浏览"
        KeyString = ""
        ss = LSet(ss, 256)
        If GetPrivateProfileString(sectionName, KeyName, KeyString, ss, Len(ss), path) <> 0 Then
            lpReturnedString = ss.TrimEnd(" "c, Chr(0))
            Button浏览.Text = lpReturnedString
        End If
        ''''''''''''''''''''''''''''''''''''''''''''''''''''
        path = strPath
        ss = ""
        ' GroupBox11 gets the fixed caption "Naming rules" under index 2 and the file value
        ' otherwise.
        KeyName = "GroupBox11"
        KeyString = ""
        ss = LSet(ss, 256)
        If GetPrivateProfileString(sectionName, KeyName, KeyString, ss, Len(ss), path) <> 0 Then

            If Me.ComboBox语言.SelectedIndex = 2 Then
                Me.GroupBox11.Text = "Naming rules"
            Else
                lpReturnedString = ss.TrimEnd(" "c, Chr(0))
                Me.GroupBox11.Text = lpReturnedString
            End If
        End If
        '''''''''''''''''''''''''''''''''''''''''''''''''''
        path = strPath
        ss = ""
        ' RadioButton1, Label8, RadioButton2, RadioButton4, RadioButton3 and RadioButton8 are read
        ' in this order, not numeric order. Each key sets a different control, so the order has no
        ' effect on the result.
        KeyName = "RadioButton1"
        KeyString = ""
        ss = LSet(ss, 256)
        If GetPrivateProfileString(sectionName, KeyName, KeyString, ss, Len(ss), path) <> 0 Then
            lpReturnedString = ss.TrimEnd(" "c, Chr(0))
            RadioButton1.Text = lpReturnedString
        End If
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        path = strPath
        ss = ""
        KeyName = "Label8"
        KeyString = ""
        ss = LSet(ss, 256)
        If GetPrivateProfileString(sectionName, KeyName, KeyString, ss, Len(ss), path) <> 0 Then
            lpReturnedString = ss.TrimEnd(" "c, Chr(0))
            ' Label8 sits among the radio buttons in the read order, but it is handled exactly
            ' like every other plain label.
            Label8.Text = lpReturnedString
        End If

        '''''''''''''''''''''''''''''''''''''''''''
        path = strPath
        ss = ""
        KeyName = "RadioButton2"
        KeyString = ""
        ss = LSet(ss, 256)
        If GetPrivateProfileString(sectionName, KeyName, KeyString, ss, Len(ss), path) <> 0 Then
            lpReturnedString = ss.TrimEnd(" "c, Chr(0))
            RadioButton2.Text = lpReturnedString
        End If

        ''''''''''''''''''''''''''''''''''''''
        path = strPath
        ss = ""
        KeyName = "RadioButton4"
        KeyString = ""
        ss = LSet(ss, 256)
        If GetPrivateProfileString(sectionName, KeyName, KeyString, ss, Len(ss), path) <> 0 Then
            lpReturnedString = ss.TrimEnd(" "c, Chr(0))
            ' RadioButton4 is read before RadioButton3. Swapping these two blocks would change
            ' nothing, because neither writes to the other's control.
            RadioButton4.Text = lpReturnedString
        End If
        ''''''''''''''''''''''''''''''''''
        path = strPath
        ss = ""
        KeyName = "RadioButton3"
        KeyString = ""
        ss = LSet(ss, 256)
        If GetPrivateProfileString(sectionName, KeyName, KeyString, ss, Len(ss), path) <> 0 Then
            lpReturnedString = ss.TrimEnd(" "c, Chr(0))
            RadioButton3.Text = lpReturnedString
        End If

        '''''''''''''''''''''''''''''''''''''
        path = strPath
        ss = ""
        KeyName = "RadioButton8"
        KeyString = ""
        ss = LSet(ss, 256)
        If GetPrivateProfileString(sectionName, KeyName, KeyString, ss, Len(ss), path) <> 0 Then
            lpReturnedString = ss.TrimEnd(" "c, Chr(0))
            RadioButton8.Text = lpReturnedString
        End If

        '''''''''''''''''''''''''''''''''''''''''''''''
        path = strPath
        ss = ""
        ' RadioButton5 is the only radio button in this group of keys with a fixed English
        ' caption.
        KeyName = "RadioButton5"
        KeyString = ""
        ss = LSet(ss, 256)
        If GetPrivateProfileString(sectionName, KeyName, KeyString, ss, Len(ss), path) <> 0 Then


            If Me.ComboBox语言.SelectedIndex = 2 Then
                ' The English caption is fixed in code.
                Me.RadioButton5.Text = "Time by folder"
            Else


                lpReturnedString = ss.TrimEnd(" "c, Chr(0))
                Me.RadioButton5.Text = lpReturnedString
            End If
        End If


        '''''''''''''''''''''''''''''''''''''''''''''''''''''
        path = strPath
        ss = ""
        ' GroupBox7 gets "Image merging" under index 2. Its contents, read next, take their
        ' captions from the file under every selection.
        KeyName = "GroupBox7"
        KeyString = ""
        ss = LSet(ss, 256)
        If GetPrivateProfileString(sectionName, KeyName, KeyString, ss, Len(ss), path) <> 0 Then

            If Me.ComboBox语言.SelectedIndex = 2 Then
                Me.GroupBox7.Text = "Image merging"
            Else
                lpReturnedString = ss.TrimEnd(" "c, Chr(0))
                Me.GroupBox7.Text = lpReturnedString
            End If
        End If


        '''''''''''''''''''''''''''''''''''''''''''''''''''''


        path = strPath
        ss = ""
        ' CheckBox图像合并 has no language test, so under English it still shows the file text.
        KeyName = "CheckBox图像合并"
        KeyString = ""
        ss = LSet(ss, 256)
        If GetPrivateProfileString(sectionName, KeyName, KeyString, ss, Len(ss), path) <> 0 Then
            lpReturnedString = ss.TrimEnd(" "c, Chr(0))
            CheckBox图像合并.Text = lpReturnedString
        End If


        '''''''''''''''''''''''''''''''''''''''''''''''''''''
        path = strPath
        ss = ""
        ' One key, Label10, sets both Label10 and Label20, and only when the key is present.
        KeyName = "Label10"
        KeyString = ""
        ss = LSet(ss, 256)
        If GetPrivateProfileString(sectionName, KeyName, KeyString, ss, Len(ss), path) <> 0 Then
            lpReturnedString = ss.TrimEnd(" "c, Chr(0))
            Label10.Text = lpReturnedString
            ' Label20 shares Label10's caption and has no key of its own.
            Label20.Text = lpReturnedString
        End If


        '''''''''''''''''''''''''''''''''''''''''''''


        path = strPath
        ss = ""
        ' The CheckBox垂直 value also goes to RadioButton6. To give the two controls different
        ' captions, a second key and block would be needed.
        KeyName = "CheckBox垂直"
        KeyString = ""
        ss = LSet(ss, 256)
        If GetPrivateProfileString(sectionName, KeyName, KeyString, ss, Len(ss), path) <> 0 Then
            lpReturnedString = ss.TrimEnd(" "c, Chr(0))

            CheckBox垂直.Text = lpReturnedString
            ' RadioButton6 reuses the CheckBox垂直 caption; there is no separate key for it.
            RadioButton6.Text = lpReturnedString


        End If

        path = strPath
        ss = ""
        ' CheckBox水平 mirrors CheckBox垂直, sharing its value with RadioButton7 in the same way.
        KeyName = "CheckBox水平"
        KeyString = ""
        ss = LSet(ss, 256)
        If GetPrivateProfileString(sectionName, KeyName, KeyString, ss, Len(ss), path) <> 0 Then
            lpReturnedString = ss.TrimEnd(" "c, Chr(0))

            CheckBox水平.Text = lpReturnedString
            ' RadioButton7 reuses the CheckBox水平 caption; there is no separate key for it.
            RadioButton7.Text = lpReturnedString

        End If
        ''''''''''''''''''''''''''''''''''
        path = strPath
        ss = ""
        ' One key, Label11, drives Label11 and Label18 together.
        KeyName = "Label11"
        KeyString = ""
        ss = LSet(ss, 256)
        If GetPrivateProfileString(sectionName, KeyName, KeyString, ss, Len(ss), path) <> 0 Then
            lpReturnedString = ss.TrimEnd(" "c, Chr(0))
            Label11.Text = lpReturnedString
            ' Label18 shares Label11's caption and has no key of its own.
            Label18.Text = lpReturnedString
        End If

        '''''''''''''''''''''''''''''''''''

        path = strPath
        ss = ""
        ' CheckBoxTwo and CheckBoxFour have no language test; their keys follow the control names
        ' exactly.
        KeyName = "CheckBoxTwo"
        KeyString = ""
        ss = LSet(ss, 256)
        If GetPrivateProfileString(sectionName, KeyName, KeyString, ss, Len(ss), path) <> 0 Then
            lpReturnedString = ss.TrimEnd(" "c, Chr(0))
            CheckBoxTwo.Text = lpReturnedString
        End If

        '''''''''''''''''''''''''''''''''''''''
        path = strPath
        ss = ""
        KeyName = "CheckBoxFour"
        KeyString = ""
        ss = LSet(ss, 256)
        If GetPrivateProfileString(sectionName, KeyName, KeyString, ss, Len(ss), path) <> 0 Then
            lpReturnedString = ss.TrimEnd(" "c, Chr(0))
            CheckBoxFour.Text = lpReturnedString
        End If


        path = strPath
        ss = ""
        KeyName = "CheckBoxFour"
        KeyString = ""
        ss = LSet(ss, 256)
        If GetPrivateProfileString(sectionName, KeyName, KeyString, ss, Len(ss), path) <> 0 Then
            lpReturnedString = ss.TrimEnd(" "c, Chr(0))
            CheckBoxFour.Text = lpReturnedString
        End If

        '''''''''''''''''''''''''''''''''''''''''''''''''''
        path = strPath
        ss = ""
        ' GroupBox6 shows "Multi page PDF" under index 2.
        KeyName = "GroupBox6"
        KeyString = ""
        ss = LSet(ss, 256)
        If GetPrivateProfileString(sectionName, KeyName, KeyString, ss, Len(ss), path) <> 0 Then
            If Me.ComboBox语言.SelectedIndex = 2 Then
                Me.GroupBox6.Text = "Multi page PDF"
            Else
                lpReturnedString = ss.TrimEnd(" "c, Chr(0))
                Me.GroupBox6.Text = lpReturnedString
            End If
        End If
        '''''''''''''''''''''''''''''''''''''''''''''''''''''
        path = strPath
        ss = ""
        ' CheckBox多页PDF has no override, so under English its text comes from the file while
        ' GroupBox6 above shows the fixed caption. The two captions can therefore come from
        ' different sources.
        KeyName = "CheckBox多页PDF"
        KeyString = ""
        ss = LSet(ss, 256)
        If GetPrivateProfileString(sectionName, KeyName, KeyString, ss, Len(ss), path) <> 0 Then
            lpReturnedString = ss.TrimEnd(" "c, Chr(0))
            CheckBox多页PDF.Text = lpReturnedString
        End If

        '''''''''''''''''''''''''''''''''
        path = strPath
        ss = ""
        ' CheckBox保留素材 gets "Save material" under index 2 and the file value otherwise.
        KeyName = "CheckBox保留素材"
        KeyString = ""
        ss = LSet(ss, 256)
        If GetPrivateProfileString(sectionName, KeyName, KeyString, ss, Len(ss), path) <> 0 Then

            If Me.ComboBox语言.SelectedIndex = 2 Then
                Me.CheckBox保留素材.Text = "Save material"
            Else

                lpReturnedString = ss.TrimEnd(" "c, Chr(0))
                Me.CheckBox保留素材.Text = lpReturnedString

            End If
        End If


        '''''''''''''''''''''''''''''''''''''''''''''''''''''
        path = strPath
        ss = ""
        ' GroupBox4 uses a fixed English caption, but the labels read after it do not.
        KeyName = "GroupBox4"
        KeyString = ""
        ss = LSet(ss, 256)
        If GetPrivateProfileString(sectionName, KeyName, KeyString, ss, Len(ss), path) <> 0 Then

            If Me.ComboBox语言.SelectedIndex = 2 Then
                Me.GroupBox4.Text = "Image quality"
            Else
                lpReturnedString = ss.TrimEnd(" "c, Chr(0))
                Me.GroupBox4.Text = lpReturnedString
            End If
        End If
        '''''''''''''''''''''''''''''''''''''''
        path = strPath
        ss = ""
        ' Label16, Label17 and Label24 follow the plain pattern, each with its own key and no
        ' language test.
        KeyName = "Label16"
        KeyString = ""
        ss = LSet(ss, 256)
        If GetPrivateProfileString(sectionName, KeyName, KeyString, ss, Len(ss), path) <> 0 Then
            lpReturnedString = ss.TrimEnd(" "c, Chr(0))
            Label16.Text = lpReturnedString
        End If
        ''''''''''''''''''''''''''''''''''''''
        path = strPath
        ss = ""
        KeyName = "Label17"
        KeyString = ""
        ss = LSet(ss, 256)
        If GetPrivateProfileString(sectionName, KeyName, KeyString, ss, Len(ss), path) <> 0 Then
            lpReturnedString = ss.TrimEnd(" "c, Chr(0))
            Label17.Text = lpReturnedString
        End If

        path = strPath
        ss = ""
        KeyName = "Label24"
        KeyString = ""
        ss = LSet(ss, 256)
        If GetPrivateProfileString(sectionName, KeyName, KeyString, ss, Len(ss), path) <> 0 Then
            lpReturnedString = ss.TrimEnd(" "c, Chr(0))
            Label24.Text = lpReturnedString
        End If
        '''''''''''''''''''''''''''''''''''''''''
        path = strPath
        ss = ""
        ' GroupBox3 shows "Image setting" under index 2. Label6 and Label7, read next, take the
        ' file value under every selection.
        KeyName = "GroupBox3"
        KeyString = ""
        ss = LSet(ss, 256)
        If GetPrivateProfileString(sectionName, KeyName, KeyString, ss, Len(ss), path) <> 0 Then

            If Me.ComboBox语言.SelectedIndex = 2 Then
                Me.GroupBox3.Text = "Image setting"
            Else
                lpReturnedString = ss.TrimEnd(" "c, Chr(0))
                Me.GroupBox3.Text = lpReturnedString
            End If
        End If
        ''''''''''''''''''''''''''''''''''''''''
        path = strPath
        ss = ""
        ' Label6 and Label7 are separate keys, with no shared captions between them.
        KeyName = "Label6"
        KeyString = ""
        ss = LSet(ss, 256)
        If GetPrivateProfileString(sectionName, KeyName, KeyString, ss, Len(ss), path) <> 0 Then
            lpReturnedString = ss.TrimEnd(" "c, Chr(0))
            Label6.Text = lpReturnedString
        End If
        '''''''''''''''''''''''''''''''''
        path = strPath
        ss = ""
        KeyName = "Label7"
        KeyString = ""
        ss = LSet(ss, 256)
        If GetPrivateProfileString(sectionName, KeyName, KeyString, ss, Len(ss), path) <> 0 Then
            lpReturnedString = ss.TrimEnd(" "c, Chr(0))
            Label7.Text = lpReturnedString
        End If

        '''''''''''''''''''''''''''''''''''
        path = strPath
        ss = ""
        ' CheckBox自动曝光 gets "Auto exposure" under index 2 and the trimmed file value otherwise.
        KeyName = "CheckBox自动曝光"
        KeyString = ""
        ss = LSet(ss, 256)
        If GetPrivateProfileString(sectionName, KeyName, KeyString, ss, Len(ss), path) <> 0 Then
            If Me.ComboBox语言.SelectedIndex = 2 Then
                Me.CheckBox自动曝光.Text = "Auto exposure"
            Else

                lpReturnedString = ss.TrimEnd(" "c, Chr(0))
                Me.CheckBox自动曝光.Text = lpReturnedString
            End If
        End If
        ''''''''''''''''''''''''''''''''''''''''''''''''
        path = strPath
        ss = ""
        ' Button默认 and Button主图像设置 follow the plain pattern and are read as two separate keys.
        KeyName = "Button默认"
        KeyString = ""
        ss = LSet(ss, 256)
        If GetPrivateProfileString(sectionName, KeyName, KeyString, ss, Len(ss), path) <> 0 Then
            lpReturnedString = ss.TrimEnd(" "c, Chr(0))
            Button默认.Text = lpReturnedString
        End If
        '''''''''''''''''''''''
        path = strPath
        ss = ""
        KeyName = "Button主图像设置"
        KeyString = ""
        ss = LSet(ss, 256)
        If GetPrivateProfileString(sectionName, KeyName, KeyString, ss, Len(ss), path) <> 0 Then
            lpReturnedString = ss.TrimEnd(" "c, Chr(0))
            Button主图像设置.Text = lpReturnedString
        End If
        '''''''''''''''''''''''''''''''''''''''''''
        path = strPath
        ss = ""
        ' GroupBox8 gets "Watermark configuration" under index 2. Its contents, CheckBox打水印 and
        ' Button配水印, take the file value under every selection.
        KeyName = "GroupBox8"
        KeyString = ""
        ss = LSet(ss, 256)
        If GetPrivateProfileString(sectionName, KeyName, KeyString, ss, Len(ss), path) <> 0 Then

            If Me.ComboBox语言.SelectedIndex = 2 Then
                Me.GroupBox8.Text = "Watermark configuration"
            Else

                lpReturnedString = ss.TrimEnd(" "c, Chr(0))
                Me.GroupBox8.Text = lpReturnedString
            End If
        End If
        ''''''''''''''''''''''''''''''''''''''''''''
        path = strPath
        ss = ""
        ' CheckBox打水印 and Button配水印 are two independent keys.
        KeyName = "CheckBox打水印"
        KeyString = ""
        ss = LSet(ss, 256)
        If GetPrivateProfileString(sectionName, KeyName, KeyString, ss, Len(ss), path) <> 0 Then
            lpReturnedString = ss.TrimEnd(" "c, Chr(0))
            CheckBox打水印.Text = lpReturnedString
        End If
        '''''''''''''''''''''''''''''''''''''''''
        path = strPath
        ss = ""
        KeyName = "Button配水印"
        KeyString = ""
        ss = LSet(ss, 256)
        If GetPrivateProfileString(sectionName, KeyName, KeyString, ss, Len(ss), path) <> 0 Then
            lpReturnedString = ss.TrimEnd(" "c, Chr(0))
            Button配水印.Text = lpReturnedString
        End If

        '''''''''''''''''''''''''''''''''''
        path = strPath
        ss = ""
        ' Unlike most group boxes in this method, GroupBox12 has no language test, so under
        ' English it takes the file text.
        KeyName = "GroupBox12"
        KeyString = ""
        ss = LSet(ss, 256)
        If GetPrivateProfileString(sectionName, KeyName, KeyString, ss, Len(ss), path) <> 0 Then
            lpReturnedString = ss.TrimEnd(" "c, Chr(0))
            GroupBox12.Text = lpReturnedString
        End If
        '''''''''''''''''''''''''''''''''''''''''''
        path = strPath
        ss = ""
        ' RadioButton缩放 gets "Zoom print" under index 2.
        KeyName = "RadioButton缩放"
        KeyString = ""
        ss = LSet(ss, 256)
        If GetPrivateProfileString(sectionName, KeyName, KeyString, ss, Len(ss), path) <> 0 Then


            If Me.ComboBox语言.SelectedIndex = 2 Then
                Me.RadioButton缩放.Text = "Zoom print"
            Else
                lpReturnedString = ss.TrimEnd(" "c, Chr(0))
                Me.RadioButton缩放.Text = lpReturnedString
            End If
        End If
        ''''''''''''''''''''
        path = strPath
        ss = ""
        ' Button打印 follows the plain pattern.
        KeyName = "Button打印"
        KeyString = ""
        ss = LSet(ss, 256)
        If GetPrivateProfileString(sectionName, KeyName, KeyString, ss, Len(ss), path) <> 0 Then
            lpReturnedString = ss.TrimEnd(" "c, Chr(0))
            Button打印.Text = lpReturnedString
        End If

        '''''''''''''''''''''''''''''''''''
        path = strPath
        ss = ""
        ' GroupBox5 also has no fixed English caption and always takes the file value when the key
        ' exists.
        KeyName = "GroupBox5"
        KeyString = ""
        ss = LSet(ss, 256)
        If GetPrivateProfileString(sectionName, KeyName, KeyString, ss, Len(ss), path) <> 0 Then
            lpReturnedString = ss.TrimEnd(" "c, Chr(0))
            GroupBox5.Text = lpReturnedString
        End If

        '''''''''''''''''''''''''''''''''''''
        path = strPath
        ss = ""
        KeyName = "CheckBoxPDF加密"
        KeyString = ""
        ss = LSet(ss, 256)
        If GetPrivateProfileString(sectionName, KeyName, KeyString, ss, Len(ss), path) <> 0 Then


            If Me.ComboBox语言.SelectedIndex = 2 Then
                ' The fixed English caption is applied only when the "CheckBoxPDF加密" key is
                ' present in the file.
                Me.CheckBoxPDF加密.Text = "PDF Encryption"

            Else


                lpReturnedString = ss.TrimEnd(" "c, Chr(0))
                Me.CheckBoxPDF加密.Text = lpReturnedString
            End If
        End If
        '''''''''''''''''''''''''''''''''''''
        path = strPath
        ss = ""
        ' CheckBoxSound has no language test; it is written through Me but is otherwise the same
        ' as the plain blocks.
        KeyName = "CheckBoxSound"
        KeyString = ""
        ss = LSet(ss, 256)
        If GetPrivateProfileString(sectionName, KeyName, KeyString, ss, Len(ss), path) <> 0 Then
            lpReturnedString = ss.TrimEnd(" "c, Chr(0))
            Me.CheckBoxSound.Text = lpReturnedString
        End If
        '''''''''''''''''''''''''''''''''''''
        path = strPath
        ss = ""
        ' CheckBoxQR gets the fixed "QR code" under index 2.
        KeyName = "CheckBoxQR"
        KeyString = ""
        ss = LSet(ss, 256)
        If GetPrivateProfileString(sectionName, KeyName, KeyString, ss, Len(ss), path) <> 0 Then

            If Me.ComboBox语言.SelectedIndex = 2 Then
                Me.CheckBoxQR.Text = "QR code"

            Else

                lpReturnedString = ss.TrimEnd(" "c, Chr(0))
                Me.CheckBoxQR.Text = lpReturnedString
            End If
        End If


        '''''''''''''''''''''''''''''''''''''''''''''''''''''
        path = strPath
        ss = ""
        ' CheckBox去灰 gets its fixed English caption under index 2, and the file value under any
        ' other selection.
        KeyName = "CheckBox去灰"
        KeyString = ""
        ss = LSet(ss, 256)
        If GetPrivateProfileString(sectionName, KeyName, KeyString, ss, Len(ss), path) <> 0 Then


            If Me.ComboBox语言.SelectedIndex = 2 Then
                Me.CheckBox去灰.Text = "Remove ash"

            Else

                lpReturnedString = ss.TrimEnd(" "c, Chr(0))
                Me.CheckBox去灰.Text = lpReturnedString
            End If
        End If


        '''''''''''''''''''''''''''''''''''''''''
        path = strPath
        ss = ""
        ' GroupBox身份证 gets "ID Model" under index 2, while CheckBox身份证, read next, has no
        ' override.
        KeyName = "GroupBox身份证"
        KeyString = ""
        ss = LSet(ss, 256)
        If GetPrivateProfileString(sectionName, KeyName, KeyString, ss, Len(ss), path) <> 0 Then

            If Me.ComboBox语言.SelectedIndex = 2 Then
                Me.GroupBox身份证.Text = "ID Model"
            Else
                lpReturnedString = ss.TrimEnd(" "c, Chr(0))
                Me.GroupBox身份证.Text = lpReturnedString
            End If
        End If


        '''''''''''''''''''''''''''''''''''''''''
        path = strPath
        ss = ""
        KeyName = "CheckBox身份证"
        KeyString = ""
        ss = LSet(ss, 256)
        If GetPrivateProfileString(sectionName, KeyName, KeyString, ss, Len(ss), path) <> 0 Then
            lpReturnedString = ss.TrimEnd(" "c, Chr(0))
            CheckBox身份证.Text = lpReturnedString
        End If


        '''''''''''''''''''''''''''''''''''''''''''''''''''''
        path = strPath
        ss = ""
        ' Label身份证间隔 is the first of two blocks that write Label21. If only this key exists,
        ' Label21 shows the same text as Label身份证间隔.
        KeyName = "Label身份证间隔"
        KeyString = ""
        ss = LSet(ss, 256)
        If GetPrivateProfileString(sectionName, KeyName, KeyString, ss, Len(ss), path) <> 0 Then
            lpReturnedString = ss.TrimEnd(" "c, Chr(0))
            Label身份证间隔.Text = lpReturnedString
            ' Label21 first receives the Label身份证间隔 caption. The separate "Label21" key read
            ' further down overwrites it when present, so the order of these two blocks decides
            ' which text Label21 ends up with.
            Label21.Text = lpReturnedString
        End If


        '''''''''''''''''''''''''''''''''''''''''''''''''''''
        path = strPath
        ss = ""
        ' GroupBox10 gets "Sub camera" under index 2; the controls read after it take file values.
        KeyName = "GroupBox10"
        KeyString = ""
        ss = LSet(ss, 256)
        If GetPrivateProfileString(sectionName, KeyName, KeyString, ss, Len(ss), path) <> 0 Then

            If Me.ComboBox语言.SelectedIndex = 2 Then
                Me.GroupBox10.Text = "Sub camera"
            Else
                lpReturnedString = ss.TrimEnd(" "c, Chr(0))
                Me.GroupBox10.Text = lpReturnedString
            End If
        End If

        '''''''''''''''''''''''''''''''''''''''''''''''''''''''

        path = strPath
        ss = ""
        ' CheckBox打开副摄像头 follows the plain pattern with a key matching its control name.
        KeyName = "CheckBox打开副摄像头"
        KeyString = ""
        ss = LSet(ss, 256)
        If GetPrivateProfileString(sectionName, KeyName, KeyString, ss, Len(ss), path) <> 0 Then
            lpReturnedString = ss.TrimEnd(" "c, Chr(0))
            CheckBox打开副摄像头.Text = lpReturnedString
        End If
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''
        path = strPath
        ss = ""
        ' Label13, Label14 and Label19 are plain keys, each setting one label.
        KeyName = "Label13"
        KeyString = ""
        ss = LSet(ss, 256)
        If GetPrivateProfileString(sectionName, KeyName, KeyString, ss, Len(ss), path) <> 0 Then
            lpReturnedString = ss.TrimEnd(" "c, Chr(0))
            Label13.Text = lpReturnedString
        End If
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        path = strPath
        ss = ""
        KeyName = "Label14"
        KeyString = ""
        ss = LSet(ss, 256)
        If GetPrivateProfileString(sectionName, KeyName, KeyString, ss, Len(ss), path) <> 0 Then
            lpReturnedString = ss.TrimEnd(" "c, Chr(0))
            Label14.Text = lpReturnedString
        End If
        '''''''''''''''''''''''''''''''''''''''''''''''''''''
        path = strPath
        ss = ""
        KeyName = "Label19"
        KeyString = ""
        ss = LSet(ss, 256)
        If GetPrivateProfileString(sectionName, KeyName, KeyString, ss, Len(ss), path) <> 0 Then
            lpReturnedString = ss.TrimEnd(" "c, Chr(0))
            Label19.Text = lpReturnedString
        End If


        ''''''''''''''''''''''''''''''''''''''''''''''''
        path = strPath
        ss = ""
        ' CheckBox与主画合并 gets "Merge with main" under index 2. The two direction variants below add
        ' a suffix to the same base text.
        KeyName = "CheckBox与主画合并"
        KeyString = ""
        ss = LSet(ss, 256)
        If GetPrivateProfileString(sectionName, KeyName, KeyString, ss, Len(ss), path) <> 0 Then

            If Me.ComboBox语言.SelectedIndex = 2 Then
                Me.CheckBox与主画合并.Text = "Merge with main"
            Else
                lpReturnedString = ss.TrimEnd(" "c, Chr(0))
                Me.CheckBox与主画合并.Text = lpReturnedString
            End If
        End If
        '''''''''''''''''''''''''''''''''''
        path = strPath
        ss = ""
        ' CheckBox上下合并 and CheckBox左右合并 are separate keys, so the file can word the two directions
        ' differently.
        KeyName = "CheckBox上下合并"
        KeyString = ""
        ss = LSet(ss, 256)
        If GetPrivateProfileString(sectionName, KeyName, KeyString, ss, Len(ss), path) <> 0 Then
            If Me.ComboBox语言.SelectedIndex = 2 Then
                ' The fixed English captions for the two merge directions differ only in the "(V)"
                ' and "(H)" suffix.
                Me.CheckBox上下合并.Text = "Merge with main(V)"
            Else
                lpReturnedString = ss.TrimEnd(" "c, Chr(0))
                Me.CheckBox上下合并.Text = lpReturnedString
            End If
        End If
        ''''''''''''''''''''''''''''''''''''''''
        path = strPath
        ss = ""
        KeyName = "CheckBox左右合并"
        KeyString = ""
        ss = LSet(ss, 256)
        If GetPrivateProfileString(sectionName, KeyName, KeyString, ss, Len(ss), path) <> 0 Then

            If Me.ComboBox语言.SelectedIndex = 2 Then
                ' Fixed English text for the horizontal merge option; the key must still exist for
                ' it to be applied.
                Me.CheckBox左右合并.Text = "Merge with main(H)"

            Else
                lpReturnedString = ss.TrimEnd(" "c, Chr(0))
                Me.CheckBox左右合并.Text = lpReturnedString
            End If
        End If
        ''''''''''''''''''''''''''''''''''''
        path = strPath
        ss = ""
        ' Button副头拍照 follows the plain pattern.
        KeyName = "Button副头拍照"
        KeyString = ""
        ss = LSet(ss, 256)
        If GetPrivateProfileString(sectionName, KeyName, KeyString, ss, Len(ss), path) <> 0 Then
            lpReturnedString = ss.TrimEnd(" "c, Chr(0))
            Button副头拍照.Text = lpReturnedString
        End If
        '''''''''''''''''''''''''''''''''''''''''''''''
        path = strPath
        ss = ""
        ' GroupBox17 gets "Sub Image setting" under index 2 and the file value otherwise.
        KeyName = "GroupBox17"
        KeyString = ""
        ss = LSet(ss, 256)
        If GetPrivateProfileString(sectionName, KeyName, KeyString, ss, Len(ss), path) <> 0 Then

            If Me.ComboBox语言.SelectedIndex = 2 Then
                Me.GroupBox17.Text = "Sub Image setting"
            Else
                lpReturnedString = ss.TrimEnd(" "c, Chr(0))
                Me.GroupBox17.Text = lpReturnedString
            End If
        End If

        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        path = strPath
        ss = ""
        ' Page 3 is renamed only inside the key-present branch. With isUseOcrFun set but no
        ' Button副头设置 key in the file, page 3 keeps its current text.
        KeyName = "Button副头设置"
        KeyString = ""
        ss = LSet(ss, 256)
        If GetPrivateProfileString(sectionName, KeyName, KeyString, ss, Len(ss), path) <> 0 Then
            lpReturnedString = ss.TrimEnd(" "c, Chr(0))
            Button副头设置.Text = lpReturnedString
            ' isUseOcrFun controls only whether tab page 3 is renamed; Button副头设置 gets the caption
            ' either way.
            If isUseOcrFun Then
                ' Tab page 3 takes the same caption as Button副头设置, and only when isUseOcrFun is
                ' set; otherwise that page keeps its text. TabPages(3) requires at least four
                ' pages to be present.
                Me.TabControl1.TabPages(3).Text = lpReturnedString
            End If
        End If
        ''''''''''''''''''''''''''''''''''''''''''''
        path = strPath
        ss = ""
        ' Label15 follows the plain pattern.
        KeyName = "Label15"
        KeyString = ""
        ss = LSet(ss, 256)
        If GetPrivateProfileString(sectionName, KeyName, KeyString, ss, Len(ss), path) <> 0 Then
            lpReturnedString = ss.TrimEnd(" "c, Chr(0))
            Label15.Text = lpReturnedString
        End If

        ''''''''''''''''''''''''''''''''''''''''''''
        path = strPath
        ss = ""
        ' The INI key names are fixed by the language files and do not always match the control.
        ' Here "Coloroption" drives ColorCheckBox, so renaming a control must not change the key
        ' string.
        KeyName = "Coloroption"
        KeyString = ""
        ss = LSet(ss, 256)
        If GetPrivateProfileString(sectionName, KeyName, KeyString, ss, Len(ss), path) <> 0 Then
            lpReturnedString = ss.TrimEnd(" "c, Chr(0))

            ' ColorCheckBox takes the Coloroption value under every selection.
            Me.ColorCheckBox.Text = lpReturnedString

        End If
        '''''''''''''''''''''''''

        path = strPath
        ss = ""
        ' The key "Grayoption" drives GrayCheckBox.
        KeyName = "Grayoption"
        KeyString = ""
        ss = LSet(ss, 256)
        If GetPrivateProfileString(sectionName, KeyName, KeyString, ss, Len(ss), path) <> 0 Then
            lpReturnedString = ss.TrimEnd(" "c, Chr(0))

            ' Coloroption, Grayoption and Blackoption are three separate keys, so each check box
            ' can be set or left alone independently.
            Me.GrayCheckBox.Text = lpReturnedString
        End If
        '''''''''''''''''''''''''''''''''''''''''''
        path = strPath
        ss = ""
        ' The key "Blackoption" drives BlackCheckBox.
        KeyName = "Blackoption"
        KeyString = ""
        ss = LSet(ss, 256)
        If GetPrivateProfileString(sectionName, KeyName, KeyString, ss, Len(ss), path) <> 0 Then
            lpReturnedString = ss.TrimEnd(" "c, Chr(0))

            Me.BlackCheckBox.Text = lpReturnedString
        End If


        path = strPath
        ss = ""
        ' One key, Button主头拍照, drives both Button主头拍照 and Button12.
        KeyName = "Button主头拍照"
        KeyString = ""
        ss = LSet(ss, 256)
        If GetPrivateProfileString(sectionName, KeyName, KeyString, ss, Len(ss), path) <> 0 Then
            lpReturnedString = ss.TrimEnd(" "c, Chr(0))
            Button主头拍照.Text = lpReturnedString
            ' Button12 carries the same caption as Button主头拍照 and has no key of its own.
            Button12.Text = lpReturnedString
        End If
        path = strPath
        ss = ""
        ' Button连拍 and Button定时连拍 are read as separate keys, even though both are buttons in the
        ' same pattern.
        KeyName = "Button连拍"
        KeyString = ""
        ss = LSet(ss, 256)
        If GetPrivateProfileString(sectionName, KeyName, KeyString, ss, Len(ss), path) <> 0 Then
            lpReturnedString = ss.TrimEnd(" "c, Chr(0))
            Button连拍.Text = lpReturnedString
        End If

        '''''''''''''''''''''''''''''''''''
        path = strPath
        ss = ""
        KeyName = "Button定时连拍"
        KeyString = ""
        ss = LSet(ss, 256)
        If GetPrivateProfileString(sectionName, KeyName, KeyString, ss, Len(ss), path) <> 0 Then
            lpReturnedString = ss.TrimEnd(" "c, Chr(0))
            Button定时连拍.Text = lpReturnedString
        End If

        '''''''''''''''''''''''''''''''''''''''''''''''''''
        path = strPath
        ss = ""
        KeyName = "ToolStripButton录像"
        KeyString = ""
        ss = LSet(ss, 256)
        If GetPrivateProfileString(sectionName, KeyName, KeyString, ss, Len(ss), path) <> 0 Then
            lpReturnedString = ss.TrimEnd(" "c, Chr(0))
            ' Unlike the other tool strip buttons in this method, 录像 and 录像1 get Text rather than
            ' ToolTipText. Both share the one key.
            ToolStripButton录像.Text = lpReturnedString
            ToolStripButton录像1.Text = lpReturnedString
        End If

        '''''''''''''''''''''''''''''''''''''''''''''''''
        path = strPath
        ss = ""
        ' ToolStripButton身份证 has no fixed English tooltip, so under index 2 it still takes the
        ' file value.
        KeyName = "ToolStripButton身份证"
        KeyString = ""
        ss = LSet(ss, 256)
        If GetPrivateProfileString(sectionName, KeyName, KeyString, ss, Len(ss), path) <> 0 Then
            lpReturnedString = ss.TrimEnd(" "c, Chr(0))
            ' For this tool strip button the caption goes into ToolTipText, as for the zoom and
            ' rotate buttons above.
            ToolStripButton身份证.ToolTipText = lpReturnedString
        End If

        '''''''''''''''''''''''''''''''''''''''''''''''''''''
        path = strPath
        ss = ""
        ' GroupBox13 takes the file value under every selection.
        KeyName = "GroupBox13"
        KeyString = ""
        ss = LSet(ss, 256)
        If GetPrivateProfileString(sectionName, KeyName, KeyString, ss, Len(ss), path) <> 0 Then
            lpReturnedString = ss.TrimEnd(" "c, Chr(0))
            Me.GroupBox13.Text = lpReturnedString
        End If
        ''''''''''''''''''''''''''''''''''''''
        path = strPath
        ss = ""
        ' The key string here is spelled with a lower-case "box", as the control name is. The file
        ' must use that exact key for this block to apply.
        KeyName = "Checkbox镜像拍摄"
        KeyString = ""
        ss = LSet(ss, 256)
        If GetPrivateProfileString(sectionName, KeyName, KeyString, ss, Len(ss), path) <> 0 Then
            lpReturnedString = ss.TrimEnd(" "c, Chr(0))

            Me.Checkbox镜像拍摄.Text = lpReturnedString


        End If
        ''''''''''''''''''''''''''
        path = strPath
        ss = ""
        ' Button手动合并 follows the plain pattern.
        KeyName = "Button手动合并"
        KeyString = ""
        ss = LSet(ss, 256)
        If GetPrivateProfileString(sectionName, KeyName, KeyString, ss, Len(ss), path) <> 0 Then
            lpReturnedString = ss.TrimEnd(" "c, Chr(0))
            Button手动合并.Text = lpReturnedString

        End If

        '''''''''''''''''''''''''''''''''''''''''''
        path = strPath
        ss = ""
        ' Label22 is a plain key, read just before the Label21 key that can override the shared
        ' caption.
        KeyName = "Label22"
        KeyString = ""
        ss = LSet(ss, 256)
        If GetPrivateProfileString(sectionName, KeyName, KeyString, ss, Len(ss), path) <> 0 Then
            lpReturnedString = ss.TrimEnd(" "c, Chr(0))
            Label22.Text = lpReturnedString
        End If

        path = strPath
        ss = ""
        ' With neither the Label身份证间隔 key nor the Label21 key present, Label21 keeps its current
        ' text.
        KeyName = "Label21"
        KeyString = ""
        ss = LSet(ss, 256)
        If GetPrivateProfileString(sectionName, KeyName, KeyString, ss, Len(ss), path) <> 0 Then
            lpReturnedString = ss.TrimEnd(" "c, Chr(0))
            ' This block runs after the Label身份证间隔 block. A "Label21" key in the file therefore
            ' wins over the caption shared from Label身份证间隔.
            Label21.Text = lpReturnedString
        End If
        ''''''''''''''''''''''''''''''''''''''''''''
        path = strPath
        ss = ""
        ' The key "ToolStripSelectAll" drives ToolStripMenuItem全选; the English text is fixed in
        ' code.
        KeyName = "ToolStripSelectAll"
        KeyString = ""
        ss = LSet(ss, 256)
        If GetPrivateProfileString(sectionName, KeyName, KeyString, ss, Len(ss), path) <> 0 Then


            If Me.ComboBox语言.SelectedIndex = 2 Then
                ' Under index 2, ToolStripMenuItem全选 shows "Select All" whatever the
                ' ToolStripSelectAll value is.
                Me.ToolStripMenuItem全选.Text = "Select All"
            Else
                lpReturnedString = ss.TrimEnd(" "c, Chr(0))
                Me.ToolStripMenuItem全选.Text = lpReturnedString
            End If
        End If


        '''''''''''''''''''''''''''''''''''''''''
        path = strPath
        ss = ""
        ' The context menu keys (ToolStripDelete, ToolStripOpen, ToolStripCopy, ToolStripRename,
        ' ToolStripPo) are short names. Each sets the Text of the matching menu item in the next
        ' lines.
        KeyName = "ToolStripDelete"
        KeyString = ""
        ss = LSet(ss, 256)
        If GetPrivateProfileString(sectionName, KeyName, KeyString, ss, Len(ss), path) <> 0 Then
            lpReturnedString = ss.TrimEnd(" "c, Chr(0))
            删除ToolStripMenuItem.Text = lpReturnedString
        End If

        '''''''''''''''''''''''''''''''
        path = strPath
        ss = ""
        ' ToolStripOpen sets the Text of the open menu item, with no language test.
        KeyName = "ToolStripOpen"
        KeyString = ""
        ss = LSet(ss, 256)
        If GetPrivateProfileString(sectionName, KeyName, KeyString, ss, Len(ss), path) <> 0 Then
            lpReturnedString = ss.TrimEnd(" "c, Chr(0))
            打开ToolStripMenuItem.Text = lpReturnedString
        End If
        '''''''''''''''''''''''''''''''''''''
        path = strPath
        ss = ""
        ' ToolStripCopy follows the same plain pattern.
        KeyName = "ToolStripCopy"
        KeyString = ""
        ss = LSet(ss, 256)
        If GetPrivateProfileString(sectionName, KeyName, KeyString, ss, Len(ss), path) <> 0 Then
            lpReturnedString = ss.TrimEnd(" "c, Chr(0))
            复制ToolStripMenuItem.Text = lpReturnedString
        End If
        '''''''''''''''''''''''''''''''''''''''''''''''''''''
        path = strPath
        ss = ""
        ' The ToolStripMenuItem2 key matches its control name exactly, unlike the short ToolStrip
        ' keys around it.
        KeyName = "ToolStripMenuItem2"
        KeyString = ""
        ss = LSet(ss, 256)
        If GetPrivateProfileString(sectionName, KeyName, KeyString, ss, Len(ss), path) <> 0 Then


            ' With English selected, the menu item gets "Print preview"; any other language takes
            ' the INI value.
            If Me.ComboBox语言.SelectedIndex = 2 Then
                Me.ToolStripMenuItem2.Text = "Print preview"
            Else

                lpReturnedString = ss.TrimEnd(" "c, Chr(0))
                Me.ToolStripMenuItem2.Text = lpReturnedString
            End If
        End If

        '''''''''''''''''''''''''''''''''''''''''''''''''
        path = strPath
        ss = ""
        ' ToolStripMenuItem1 has no fixed English text, while ToolStripMenuItem2 above has one.
        KeyName = "ToolStripMenuItem1"
        KeyString = ""
        ss = LSet(ss, 256)
        If GetPrivateProfileString(sectionName, KeyName, KeyString, ss, Len(ss), path) <> 0 Then
            lpReturnedString = ss.TrimEnd(" "c, Chr(0))
            ToolStripMenuItem1.Text = lpReturnedString
        End If
        '''''''''''''''''''''''''''''''''''''''''''
        path = strPath
        ss = ""
        ' ToolStripRename and ToolStripPo are the last two short menu keys. Each sets one menu
        ' item's Text.
        KeyName = "ToolStripRename"
        KeyString = ""
        ss = LSet(ss, 256)
        If GetPrivateProfileString(sectionName, KeyName, KeyString, ss, Len(ss), path) <> 0 Then
            lpReturnedString = ss.TrimEnd(" "c, Chr(0))
            重命名ToolStripMenuItem.Text = lpReturnedString
        End If
        '''''''''''''''''''''''''''''''''''''''''''
        path = strPath
        ss = ""
        KeyName = "ToolStripPo"
        KeyString = ""
        ss = LSet(ss, 256)
        If GetPrivateProfileString(sectionName, KeyName, KeyString, ss, Len(ss), path) <> 0 Then
            lpReturnedString = ss.TrimEnd(" "c, Chr(0))
            属性ToolStripMenuItem.Text = lpReturnedString
        End If


        ''''''''''''''''''''''''''''''''''''''''''''''''''''

        path = strPath
        ss = ""
        ' CheckBoxPDFName follows the plain pattern and has no language test.
        KeyName = "CheckBoxPDFName"
        KeyString = ""
        ss = LSet(ss, 256)
        If GetPrivateProfileString(sectionName, KeyName, KeyString, ss, Len(ss), path) <> 0 Then
            lpReturnedString = ss.TrimEnd(" "c, Chr(0))
            Me.CheckBoxPDFName.Text = lpReturnedString
        End If


        '''''''''''''''''''''''''''''''''''''''''''''''''''''
        path = strPath
        ss = ""
        ' The key "CheckBoxOCR" drives CheckBoxOCR保存图片, not a control of the same name.
        KeyName = "CheckBoxOCR"
        KeyString = ""
        ss = LSet(ss, 256)
        If GetPrivateProfileString(sectionName, KeyName, KeyString, ss, Len(ss), path) <> 0 Then
            lpReturnedString = ss.TrimEnd(" "c, Chr(0))
            Me.CheckBoxOCR保存图片.Text = lpReturnedString
        End If


        ''''''''''''''''''''''''''''''''''''''''
        path = strPath
        ss = ""
        ' ButtonOCR takes its caption from the key of the same name.
        KeyName = "ButtonOCR"
        KeyString = ""
        ss = LSet(ss, 256)
        If GetPrivateProfileString(sectionName, KeyName, KeyString, ss, Len(ss), path) <> 0 Then
            lpReturnedString = ss.TrimEnd(" "c, Chr(0))
            Me.ButtonOCR.Text = lpReturnedString
        End If
        '''''''''''''''''''''''''''''''''''''''''''''''''''''
        path = strPath
        ss = ""
        ' GroupBox19 takes the file value under every selection.
        KeyName = "GroupBox19"
        KeyString = ""
        ss = LSet(ss, 256)
        If GetPrivateProfileString(sectionName, KeyName, KeyString, ss, Len(ss), path) <> 0 Then
            lpReturnedString = ss.TrimEnd(" "c, Chr(0))
            Me.GroupBox19.Text = lpReturnedString
        End If

        ''''''''''''''''''''''''''''''''''''''''

        path = strPath
        ss = ""
        ' The CheckBox_Zhanping keys keep the underscores and capitals of the control names. A key
        ' written with different spelling in the file is simply not found, and the control keeps
        ' its text.
        KeyName = "CheckBox_ZhanpingStart"
        KeyString = ""
        ss = LSet(ss, 256)
        If GetPrivateProfileString(sectionName, KeyName, KeyString, ss, Len(ss), path) <> 0 Then
            lpReturnedString = ss.TrimEnd(" "c, Chr(0))
            CheckBox_ZhanpingStart.Text = lpReturnedString
        End If

        ''''''''''''''''''''''''''''''''''''

        path = strPath
        ss = ""
        ' CheckBox_ZhanpingFinger follows the plain pattern.
        KeyName = "CheckBox_ZhanpingFinger"
        KeyString = ""
        ss = LSet(ss, 256)
        If GetPrivateProfileString(sectionName, KeyName, KeyString, ss, Len(ss), path) <> 0 Then
            lpReturnedString = ss.TrimEnd(" "c, Chr(0))
            CheckBox_ZhanpingFinger.Text = lpReturnedString
        End If

        '''''''''''''''''''''''''''''''''''


        path = strPath
        ss = ""
        ' CheckBox_ZhanpingQubian follows the plain pattern.
        KeyName = "CheckBox_ZhanpingQubian"
        KeyString = ""
        ss = LSet(ss, 256)
        If GetPrivateProfileString(sectionName, KeyName, KeyString, ss, Len(ss), path) <> 0 Then
            lpReturnedString = ss.TrimEnd(" "c, Chr(0))
            CheckBox_ZhanpingQubian.Text = lpReturnedString
        End If

        '''''''''''''''''''''''''''''''''''''''''''''''''''

        path = strPath
        ss = ""
        ' CheckBox_FingerDouble follows the plain pattern.
        KeyName = "CheckBox_FingerDouble"
        KeyString = ""
        ss = LSet(ss, 256)
        If GetPrivateProfileString(sectionName, KeyName, KeyString, ss, Len(ss), path) <> 0 Then
            lpReturnedString = ss.TrimEnd(" "c, Chr(0))
            CheckBox_FingerDouble.Text = lpReturnedString
        End If

        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

        path = strPath
        ss = ""
        ' Label25 follows the plain pattern.
        KeyName = "Label25"
        KeyString = ""
        ss = LSet(ss, 256)
        If GetPrivateProfileString(sectionName, KeyName, KeyString, ss, Len(ss), path) <> 0 Then
            lpReturnedString = ss.TrimEnd(" "c, Chr(0))
            Label25.Text = lpReturnedString
        End If

        ''''''''''''''''''''''''''''''''''''''''''''''''''''''
        path = strPath
        ss = ""
        ' This key starts with a lower-case "zhanping", matching its control, unlike the
        ' capitalised CheckBox_Zhanping keys above.
        KeyName = "CheckBox_zhanpingQuD"
        KeyString = ""
        ss = LSet(ss, 256)
        If GetPrivateProfileString(sectionName, KeyName, KeyString, ss, Len(ss), path) <> 0 Then
            lpReturnedString = ss.TrimEnd(" "c, Chr(0))
            CheckBox_zhanpingQuD.Text = lpReturnedString
        End If


        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        path = strPath
        ss = ""
        ' This is the last key. Nothing needs closing afterwards, because each API call reads the
        ' file by name on its own.
        KeyName = "CheckBox_zhanpingBW"
        KeyString = ""
        ss = LSet(ss, 256)
        If GetPrivateProfileString(sectionName, KeyName, KeyString, ss, Len(ss), path) <> 0 Then
            lpReturnedString = ss.TrimEnd(" "c, Chr(0))
            CheckBox_zhanpingBW.Text = lpReturnedString
        End If

        '''''''''''''''''''''''''''''''''''''''''''''''''


    End Sub
End Class
