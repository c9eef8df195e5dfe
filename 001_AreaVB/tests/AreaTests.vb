''' <summary>
''' Drives the area window through its real event paths with no user input. Mouse raises the picture
''' box's protected mouse-down handler by reflection, and Draw uses it to place and close a shape.
''' Dialog answers a file dialog from a timer, and Pump runs the message loop until a condition
''' holds or five seconds pass. Results are read back from theAreas, the list box of the first owned
''' form, the status bar and the title. Everything runs on the thread that showed the form, since
''' DoEvents only pumps that thread's messages.
''' </summary>
Public Class AreaTests

    Shared Sub Pump(ByVal until As Func(Of Boolean))
        Dim sw As Stopwatch = Stopwatch.StartNew()
        Do Until until()
            ' The assertion fails the test once five seconds have passed; the 10 ms sleep keeps
            ' the loop from spinning.
            Assert.True(sw.ElapsedMilliseconds < 5000, "timed out")
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop
    End Sub

    Shared Function Rows(ByVal frm As frmMain) As String()
        ' Takes the results window to be the form's first owned form and returns its list box rows
        ' as text.
        Return CType(frm.OwnedForms(0), frmArea).lstBoxAreas.Items.Cast(Of String)().ToArray()
    End Function

    Shared Sub Mouse(ByVal frm As frmMain, ByVal button As MouseButtons, ByVal x As Integer, ByVal y As Integer)
        ' OnMouseDown is protected, so it is called through reflection; this raises the same
        ' MouseDown handlers a real click would, with a click count of 1.
        GetType(Control).GetMethod("OnMouseDown", BindingFlags.NonPublic Or BindingFlags.Instance) _
            .Invoke(frm.pictBox, New Object() {New MouseEventArgs(button, 1, x, y, 0)})
    End Sub

    ' Left clicks at each point, a right click to close, then waits for the count to be listed.
    Shared Sub Draw(ByVal frm As frmMain, ByVal ParamArray xy() As Integer)
        For i As Integer = 0 To xy.Length - 1 Step 2
            Mouse(frm, MouseButtons.Left, xy(i), xy(i + 1))
        Next
        Mouse(frm, MouseButtons.Right, 0, 0)
        ' The count is read after the right click, so n includes the shape just closed; the wait
        ' ends when its row exists and no longer ends with 計算中.
        Dim n As Integer = frm.theAreas.Count
        Pump(Function() Rows(frm).Length = n AndAlso Not Rows(frm)(n - 1).EndsWith("計算中"))
    End Sub

    ' Answers the next file dialog from inside its modal loop: the file name, or Cancel for Nothing.
    Shared Sub Dialog(ByVal item As MenuItem, ByVal file As String)
        ' The timer must start before PerformClick, which does not return until the modal dialog
        ' closes; its ticks still fire inside that dialog's message loop.
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick, Sub()
                                   ' The dialog is taken to be the last open form that is neither
                                   ' the main nor the results window; the timer stops at the first
                                   ' one found, so only one dialog is answered.
                                   Dim dlg As Form = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(f) Not (TypeOf f Is frmMain OrElse TypeOf f Is frmArea))
                                   If dlg Is Nothing Then Exit Sub
                                   timer.Stop()
                                   If file Is Nothing Then
                                       dlg.CancelButton.PerformClick()
                                   Else
                                       ' Relies on the file name box holding focus when the dialog
                                       ' opens.
                                       dlg.ActiveControl.Text = file
                                       dlg.AcceptButton.PerformClick()
                                   End If
                               End Sub
        timer.Start()
        item.PerformClick()
    End Sub

    Shared Function Show() As frmMain
        Dim frm As New frmMain
        frm.Show()
        Return frm
    End Function

    ' Triangle (20,20),(30,20),(20,30): rows 21..29 hold 8+7+...+0 = 36 points; the square
    ' holds 9x9. Points on the edges, the top and bottom rows included, are not counted.
    Shared ReadOnly Counted() As String = {"1番目の図形の面積=36", "2番目の図形の面積=81"}

    Shared Sub DrawTwo(ByVal frm As frmMain)
        Mouse(frm, MouseButtons.Left, 20, 20)
        ' A single left click already adds a row, which shows 計算中 until the shape is closed.
        Assert.Equal(New String() {"1番目の図形の面積=計算中"}, Rows(frm))
        Draw(frm, 30, 20, 20, 30)
        Draw(frm, 50, 20, 60, 20, 60, 30, 50, 30)
    End Sub

    <Fact>
    Public Sub DrawnShapesAreCountedAndListed()
        Dim frm As frmMain = Show()
        DrawTwo(frm)
        Assert.Equal(New Object() {New Point(50, 20), New Point(60, 20), New Point(60, 30), New Point(50, 30)},
                     CType(frm.theAreas(1), Area).XYs.Cast(Of Object)())
        Assert.Equal(Counted, Rows(frm))
        Assert.Equal("計算完了", frm.statBar.Text)
        frm.Close()
    End Sub

    <Fact>
    Public Sub NewClearsShapesAndList()
        Dim frm As frmMain = Show()
        Draw(frm, 20, 20, 30, 20, 20, 30)
        frm.mnuFileNew.PerformClick()
        Assert.Empty(frm.theAreas)
        Assert.Empty(Rows(frm))
        frm.Close()
    End Sub

    <Fact>
    Public Sub SaveAsThenOpenBringsShapesBack()
        Dim frm As frmMain = Show()
        DrawTwo(frm)
        Dim file As String = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString() & ".vbd")
        Dialog(frm.mnuFileSaveAs, file)
        Assert.Equal("AreaVB - " & file, frm.Text)
        frm.mnuFileNew.PerformClick()
        ' Clearing the title makes the next assertion prove that Open set it again.
        frm.Text = ""
        Dialog(frm.mnuFileOpen, file)
        Assert.Equal("AreaVB - " & file, frm.Text)
        ' Each shape comes back with its vertex count: three for the triangle, four for the
        ' square.
        Assert.Equal(New Integer() {3, 4}, frm.theAreas.Cast(Of Area)().Select(Function(a) a.GetPoints()))
        ' The areas are counted again after loading, so the rows are polled until both are back
        ' and the status bar reports completion.
        Pump(Function() frm.statBar.Text = "計算完了" AndAlso Rows(frm).SequenceEqual(Counted))
        frm.Close()
    End Sub

    <Fact>
    Public Sub CancelInADialogChangesNothing()
        Dim frm As frmMain = Show()
        Draw(frm, 20, 20, 30, 20, 20, 30)
        Dialog(frm.mnuFileSaveAs, Nothing)
        Dialog(frm.mnuFileOpen, Nothing)
        ' Both cancels leave the untitled title, the single shape and its row unchanged.
        Assert.Equal("AreaVB", frm.Text)
        Assert.Single(frm.theAreas)
        Assert.Equal(New String() {"1番目の図形の面積=36"}, Rows(frm))
        frm.Close()
    End Sub

    <Fact>
    Public Sub ExitClosesTheWindow()
        Dim frm As frmMain = Show()
        frm.mnuFileExit.PerformClick()
        ' No pumping is done, so Exit must dispose the form before PerformClick returns.
        Assert.True(frm.IsDisposed)
    End Sub

    ' Edge (0,0)-(10,4) crosses row 3 at 7.5, rounded to 8, and row 1 at 2.5, rounded to even 2.
    <Fact>
    Public Sub CrossingIsRoundedToEven()
        Dim triangle As New Area(0, 0)
        triangle.AddPoint(10, 4)
        triangle.AddPoint(0, 4)
        Assert.True(triangle.IsInside(7, 3))
        Assert.False(triangle.IsInside(2, 1))
    End Sub

    ' Row 5 passes through two vertices, each crossed once; beside the top vertex both edges
    ' cross the row and beside the bottom one neither does, so those points stay outside.
    <Fact>
    Public Sub VerticesOnTheRowAreCountedByTheirKind()
        Dim diamond As New Area(5, 0)
        diamond.AddPoint(10, 5)
        diamond.AddPoint(5, 10)
        diamond.AddPoint(0, 5)
        Assert.True(diamond.IsInside(5, 5))
        Assert.False(diamond.IsInside(7, 0))
        Assert.False(diamond.IsInside(7, 10))
    End Sub
End Class
