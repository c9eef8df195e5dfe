''' <summary>
''' Tests the clock window by showing it, driving its menus and buttons, and pumping messages until
''' the expected state appears. Private state is read by reflection: the timer thread field and the
''' text field of the message box. The ten-second timer test redirects file descriptor 2 to a temp
''' file through libc dup and dup2, so the beep lines written there can be counted. It restores the
''' descriptor before asserting.
''' </summary>
Public Class ClockTests

    Declare Function dup Lib "libc" (ByVal fd As Integer) As Integer
    Declare Function dup2 Lib "libc" (ByVal fd As Integer, ByVal fd2 As Integer) As Integer

    Shared Sub Pump(ByVal until As Func(Of Boolean), Optional ByVal ms As Integer = 5000)
        Dim sw As Stopwatch = Stopwatch.StartNew()
        Do Until until()
            Assert.True(sw.ElapsedMilliseconds < ms, "timed out")
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop
    End Sub

    Shared Sub Wait(ByVal ms As Integer)
        Dim sw As Stopwatch = Stopwatch.StartNew()
        ' Waits the given time while still pumping messages; the extra second of timeout keeps
        ' Pump's own assertion from firing first.
        Pump(Function() sw.ElapsedMilliseconds >= ms, ms + 1000)
    End Sub

    Shared Function Thread(ByVal frm As frmMain) As Threading.Thread
        ' Returns Nothing when the window holds no timer thread; the tests wait for that value to
        ' know the thread has ended.
        Return GetType(frmMain).GetField("threadobj", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(frm)
    End Function

    Shared Function Show() As frmMain
        Dim frm As New frmMain
        frm.Show()
        Return frm
    End Function

    <Fact>
    Public Sub TickPaintsFaceAndShowsTime()
        Dim frm As frmMain = Show()
        frm.statBar.Text = ""
        ' Clearing the text first makes the wait end only on a fresh update; the shown time must
        ' fall within the last two seconds.
        Pump(Function() frm.statBar.Text <> "")
        Assert.InRange(DateTime.Parse(frm.statBar.Text), DateTime.Now.AddSeconds(-2), DateTime.Now)
        ' The hands start at the centre; the twelve o'clock mark spans 95%-100% of the radius above it.
        Dim pict As PictureBox = frm.pictBox
        Dim bmp As New Bitmap(pict.Width, pict.Height)
        pict.DrawToBitmap(bmp, New Rectangle(0, 0, pict.Width, pict.Height))
        Dim cx As Integer = pict.Width \ 2, cy As Integer = pict.Height \ 2
        Assert.Equal(Color.Black.ToArgb(), bmp.GetPixel(cx, cy).ToArgb())
        ' For a 200x200 box, cx = cy = 100 and the point checked is 100 × 0.9 × 0.97 ≈ 87 pixels
        ' above centre, at (100, 13), inside the mark.
        Assert.Equal(Color.Black.ToArgb(), bmp.GetPixel(cx, cy - CInt(Math.Min(cx, cy) * 0.9 * 0.97)).ToArgb())
        frm.Close()
    End Sub

    <Fact>
    Public Sub TenSecondTimerBeepsAndReports()
        Dim log As String = IO.Path.GetTempFileName()
        ' The original stderr descriptor is kept so that dup2 can put it back.
        Dim saved As Integer = dup(2)
        Dim frm As frmMain = Show()
        Using file As New IO.FileStream(log, IO.FileMode.Create)
            dup2(CInt(file.SafeFileHandle.DangerousGetHandle()), 2)
            frm.mnuTimeThread.PerformClick()
            Pump(Function() frm.statBar.Text.EndsWith("(10秒ﾀｲﾏｰ実行中)"))
            Dim box As Form = Nothing
            Pump(Function()
                     box = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.GetType().Name = "MessageBoxForm")
                     Return box IsNot Nothing
                 End Function, 15000)
            ' Restored before the asserts so that any later output goes to the real stderr again.
            dup2(saved, 2)
            Assert.Equal("10秒経過しました。", box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(box))
            ' Invoke runs Close on the thread that created the box.
            box.Invoke(New Action(AddressOf box.Close))
        End Using
        Pump(Function() Thread(frm) Is Nothing)
        Wait(1100)
        Assert.False(frm.statBar.Text.EndsWith("(10秒ﾀｲﾏｰ実行中)"))
        Dim beeps() As String = IO.File.ReadAllLines(log).Where(Function(l) l.StartsWith("Beep(")).ToArray()
        ' Expects nine short 440 Hz beeps followed by one long 880 Hz beep, and nothing else
        ' starting with Beep(.
        Assert.Equal(Enumerable.Repeat("Beep(440, 100)", 9).Concat({"Beep(880, 1000)"}), beeps)
        frm.Close()
    End Sub

    <Fact>
    Public Sub StopwatchStartsStopsAndClears()
        Dim frm As frmMain = Show()
        frm.mnuTimeForm.PerformClick()
        Dim sw As frmStpWatch = Application.OpenForms.OfType(Of frmStpWatch)().Last()
        Dim shown As Func(Of TimeSpan) = Function() TimeSpan.ParseExact(sw.label1.Text, "mm\:ss\.fff", Nothing)
        Assert.Equal("00:00.000", sw.label1.Text)
        sw.btnOnOff.PerformClick()
        Wait(300)
        ' Clear stays disabled while the watch runs and is enabled again once it stops.
        Assert.False(sw.btnClear.Enabled)
        sw.btnOnOff.PerformClick()
        Dim stopped As String = sw.label1.Text
        ' After 300 ms of pumping, the reading must lie between 200 ms and 2 s to allow for timing
        ' slack; 200 ms later it must not have moved.
        Assert.InRange(shown(), TimeSpan.FromMilliseconds(200), TimeSpan.FromSeconds(2))
        Wait(200)
        Assert.Equal(stopped, sw.label1.Text)
        Assert.True(sw.btnClear.Enabled)
        sw.btnClear.PerformClick()
        Assert.Equal("00:00.000", sw.label1.Text)
        ' Start counts from its own click, not from the Clear before it.
        Wait(600)
        sw.btnOnOff.PerformClick()
        Pump(Function() sw.label1.Text <> "00:00.000")
        ' A reading under 500 ms proves the 600 ms spent before Start was not counted.
        Assert.True(shown() < TimeSpan.FromMilliseconds(500), sw.label1.Text)
        sw.Close()
        frm.Close()
    End Sub

    <Fact>
    Public Sub ExitClosesAndEndsTimerThread()
        Dim frm As frmMain = Show()
        frm.mnuTimeThread.PerformClick()
        Dim timer As Threading.Thread = Thread(frm)
        Assert.True(timer.IsAlive)
        frm.mnuFileExit.PerformClick()
        Assert.True(frm.IsDisposed)
        ' IsAlive is checked straight after Exit with no pumping, so the thread must be gone by
        ' the time PerformClick returns.
        Assert.False(timer.IsAlive)
    End Sub
End Class
