''' <summary>
''' Records the main camera at 640*480 through the VideoRecord form for about three seconds, stops
''' by answering No to the question that follows, then inspects the AVI with ffprobe and ffmpeg: its
''' size, a frame count from 8 to 20, and a first frame close to Frames/a.bmp. The former resolution
''' comes back in Finally, and the folder is deleted at the end.
''' </summary>
<Collection("App")>
Public Class VideoTests
    Private Shared Function Run(ByVal exe As String, ByVal args As String) As String
        Dim info As New Diagnostics.ProcessStartInfo(exe, args) With {.UseShellExecute = False, .RedirectStandardOutput = True}
        Using p As Diagnostics.Process = Diagnostics.Process.Start(info)
            ' Reading all output before WaitForExit keeps a full output pipe from blocking the
            ' child process while the test waits on it.
            Dim output As String = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            Return output.Trim()
        End Using
    End Function

    <Fact>
    Public Sub RecordButtonRecordsTheCameraUntilStopped()
        Start()
        Assert.True(WaitFor(Function() Main.xxptr <> IntPtr.Zero), "no frame")
        Dim folder As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "scan-video")).FullName
        Dim clip As String = Path.Combine(folder, "clip.avi")
        Dim resolution As Integer = OnUi(Function() Main.ComboBox主头分辨率.SelectedIndex)
        OnUi(Sub() Main.ComboBox主头分辨率.SelectedIndex = Main.ComboBox主头分辨率.FindStringExact("640*480"))
        Try
            ' Recording is refused for 3 s after the camera is opened again.
            Threading.Thread.Sleep(4000)
            OnUi(Sub() Main.ToolStripButton录像.PerformClick())
            OnUi(Sub()
                     Dim form = Scan.My.MyProject.Forms.VideoRecord
                     form.TextBox路径.Text = folder
                     form.TextBox文件名.Text = "clip"
                     form.Button开始.PerformClick()
                 End Sub)
            Threading.Thread.Sleep(3000)
            ' Stopping asks whether to open the folder: answered No.
            Dim question As Form = Nothing
            ' BeginInvoke posts the click instead of waiting on it, because the click brings up a
            ' modal question that would block a synchronous UI call until answered; the question
            ' is then found among the open forms.
            Main.BeginInvoke(New Action(Sub() Main.ToolStripButton录像.PerformClick()))
            Assert.True(WaitFor(Function()
                                    For Each f As Form In Application.OpenForms
                                        If f.Modal Then question = f
                                    Next
                                    Return question IsNot Nothing
                                End Function, 5), "no question after stopping")
            ' Setting DialogResult on a modal form closes it with that answer.
            OnUi(Sub() question.DialogResult = DialogResult.No)
        Finally
            OnUi(Sub() Main.ComboBox主头分辨率.SelectedIndex = resolution)
        End Try

        Threading.Thread.Sleep(1000)
        Dim probe() As String = Run("ffprobe", "-v error -count_frames -show_entries stream=width,height,nb_read_frames -of csv=p=0 """ & clip & """").Split(","c)
        Assert.Equal({"640", "480"}, {probe(0), probe(1)})
        Assert.InRange(CInt(probe(2)), 8, 20)
        Dim first As String = Path.Combine(folder, "first.bmp")
        Run("ffmpeg", "-v error -y -i """ & clip & """ -frames:v 1 """ & first & """")
        Using frame As New Bitmap(Path.Combine(Frames, "a.bmp")), shot As New Bitmap(first)
            Dim diff As Integer = 0
            ' Every 8th pixel on both axes gives 60 rows by 80 columns, 4800 samples; a green
            ' difference totalling 9600 averages 2, inside the allowed 0 to 4.
            For y As Integer = 0 To 479 Step 8
                For x As Integer = 0 To 639 Step 8
                    diff += Math.Abs(CInt(frame.GetPixel(x, y).G) - shot.GetPixel(x, y).G)
                Next
            Next
            Assert.InRange(diff / (60 * 80), 0, 4)
        End Using
        Directory.Delete(folder, True)
    End Sub
End Class
