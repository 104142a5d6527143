Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>All tests share the one program window; the cameras are closed before the runner exits.</summary>
<CollectionDefinition("App")>
Public Class AppCollection
    Implements ICollectionFixture(Of AppFixture)
End Class

Public Class AppFixture
    Implements IDisposable

    Public Sub Dispose() Implements IDisposable.Dispose
        ' A camera thread that calls into the runtime while it shuts down aborts the process.
        Scan.Scan.CloseDeviceA()
        Scan.Scan.CloseDeviceB()
    End Sub
End Class

''' <summary>
''' Runs the program's main form on one UI thread with its own message loop, as the program does,
''' in a home folder of its own with the stand-in cameras reading the frames made here.
''' </summary>
Module App
    Friend Main As Scan.Scan
    Friend ReadOnly Frames As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), "frames")

    Sub Start()
        If Main IsNot Nothing Then Return
        Directory.CreateDirectory(Frames)
        Using page As New Bitmap(640, 480, Imaging.PixelFormat.Format24bppRgb)
            Using g = Graphics.FromImage(page)
                g.Clear(Color.FromArgb(40, 40, 40))
                g.FillRectangle(Brushes.White, 160, 120, 320, 240)
            End Using
            page.Save(Path.Combine(Frames, "a.bmp"), Imaging.ImageFormat.Bmp)
        End Using
        Environment.SetEnvironmentVariable("SCAN_CAMERA_DIR", Frames)
        Environment.SetEnvironmentVariable("SCAN_IDCARD", Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), "card.txt"))
        ' The cameras read the frame file again every 0.1 s, so a test can change the page.
        Environment.SetEnvironmentVariable("SCAN_CAMERA_SECONDS", "0.1")
        Dim ready As New ManualResetEvent(False)
        Dim ui As New Thread(Sub()
                                 Main = Scan.My.MyProject.Forms.Scan
                                 Main.Show()
                                 ready.Set()
                                 Application.Run()
                             End Sub)
        ui.SetApartmentState(ApartmentState.STA)
        ui.IsBackground = True
        ui.Start()
        ready.WaitOne()
    End Sub

    ''' <summary>Runs f on the UI thread and returns its result.</summary>
    Function OnUi(Of T)(ByVal f As Func(Of T)) As T
        Return CType(Main.Invoke(f), T)
    End Function

    Sub OnUi(ByVal a As Action)
        Main.Invoke(a)
    End Sub

    ''' <summary>Waits up to the given seconds for cond, checked on the UI thread.</summary>
    Function WaitFor(ByVal cond As Func(Of Boolean), Optional ByVal seconds As Integer = 20) As Boolean
        Dim until = DateTime.Now.AddSeconds(seconds)
        While DateTime.Now < until
            If OnUi(cond) Then Return True
            Thread.Sleep(100)
        End While
        Return False
    End Function
End Module
