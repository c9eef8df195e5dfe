' Runs the main window, where shapes are drawn with the mouse and then counted. Left clicks build
' an Area in theAreas, and a right click closes it and runs CalcArea on a new thread. CalcComplete
' is caught through the WithEvents field CurrentArea and updates the status bar and the list in
' the owned frmArea. Paint redraws every shape, Save As writes each shape's point list with
' BinaryFormatter, and Open reads such a file back and counts every shape again. Load creates
' theAreas and AreaForm before calling InitDraw, which uses both.
Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary

Partial Public Class frmMain

    Public Sub New()
        MyBase.New()

        'この呼び出しは Windows フォーム デザイナで必要です。
        InitializeComponent()

        'InitializeComponent() 呼び出しの後で初期化を追加します。
        AddHandler pictBox.MouseDown, AddressOf pictBox_MouseDown
        AddHandler mnuFileOpen.Click, AddressOf mnuFileOpen_Click
    End Sub

    <STAThread()> Public Shared Sub Main()
        Application.Run(New frmMain)
    End Sub


    ''' <summary>
    ''' Reassigning this field moves the CalcComplete handler to the new Area, so a shape replaced
    ''' before its count ends no longer reaches OnCalcComplete.
    ''' </summary>
    Private WithEvents CurrentArea As Area
    Public theAreas As ArrayList
    ''' <summary>
    ''' 0 when no shape is open, 1 while vertices are being added.
    ''' </summary>
    Private MouseStatus As Integer = 0
    ''' <summary>
    ''' The last vertex placed; RubberPoint is the far end of the rubber-band line drawn from it.
    ''' </summary>
    Private StartPoint As Point
    Private RubberPoint As Point
    Private CurFileName As String
    Const FileFilter As String = "vbsデータファイル(*.vbd)|*.vbd|すべて(*.*)|*.*"
    Const DefaultExtension As String = "vbd"

    Private AreaForm As frmArea = Nothing

    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        theAreas = New ArrayList
        statBar.Text = ""

        ' Adjust this value if desired.
        Me.Left = 50

        ' Owner is set before Show because frmArea's Load positions the window from its owner.
        AreaForm = New frmArea
        ' AreaFormがmodalでない時は、上記呼び出し時にownerの指定が必要である
        AreaForm.Owner = Me
        ' 図形のプロパティウィンドウを表示する
        AreaForm.Show()

        Me.Activate()
        InitDraw()
    End Sub 'frmMain_Load

    Private Sub mnuFileExit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFileExit.Click
        ' Quit the application.
        Me.Close()
    End Sub 'mnuFileExit_Click

    ''' <summary>
    ''' Runs on the thread that called CalcArea.
    ''' </summary>
    Private Sub OnCalcComplete(ByVal sender As Object, ByVal e As CalculatedEventArgs) Handles CurrentArea.CalcComplete
        statBar.Text = "計算完了"
        AreaForm.DispAreas()
    End Sub
    Private Sub pictBox_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pictBox.Paint
        Dim enumerator As IEnumerator
        Dim theArea As Area
        If theAreas.Count < 1 Then
            Exit Sub
        End If
        enumerator = theAreas.GetEnumerator
        ' Shapes with fewer than two vertices draw nothing, since Area.Draw exits early.
        Do While enumerator.MoveNext
            theArea = enumerator.Current
            Dim pen As New Pen(Color.Black) ' 色は適当に
            theArea.Draw(e.Graphics, pen)
            pen.Dispose()
        Loop
    End Sub
    Private Sub pictBox_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pictBox.MouseMove
        If MouseStatus = 0 Then
            Exit Sub
        End If
        Dim g As Graphics
        g = pictBox.CreateGraphics

        ' Erase the previous line.
        Dim backPen As New Pen(pictBox.BackColor, 1)
        ' Redraws the previous segment in the background colour to erase it before the new white
        ' one is drawn.
        g.DrawLine(backPen, StartPoint, RubberPoint)

        ' Draw the new line.
        RubberPoint = New Point(e.X, e.Y)
        Dim rubberPen As New Pen(Color.White, 1)
        g.DrawLine(rubberPen, StartPoint, RubberPoint)
        rubberPen.Dispose()
        backPen.Dispose()
        g.Dispose()
    End Sub
    Private Sub AreaVB_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        ' Once the list window is disposed, it is not shown again.
        If AreaForm.IsDisposed Then
            '閉じたあと再表示しようとしたよう時やメモリーエラー時、
            '通常はキャッチされないエラーがスローされるようなので、
            'if文で事前に対処します
            Exit Sub
        End If
        If AreaForm.Visible = False Then
            AreaForm.Show()
            Me.Activate()
        End If
    End Sub
    Private Sub mnuFileNew_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFileNew.Click
        ' 初期化
        InitDraw()
    End Sub
    ''' <summary>
    ''' Also resets MouseStatus, so an unfinished shape is dropped with the rest; Refresh repaints
    ''' the now empty picture.
    ''' </summary>
    Private Sub InitDraw()
        theAreas.Clear()
        pictBox.Refresh()
        MouseStatus = 0
        AreaForm.ListClear()
    End Sub
    ' Save the shapes to a file.
    Private Sub mnuFileSaveAs_Click(ByVal sender As Object, _
        ByVal e As System.EventArgs) Handles mnuFileSaveAs.Click
        ' Display the Save As dialog.
        saveFileDlg.Filter = FileFilter
        saveFileDlg.DefaultExt = DefaultExtension

        If saveFileDlg.ShowDialog(Me) = DialogResult.OK Then
            ' Create a list of points.
            Dim enumerator As IEnumerator

            ' The file holds an ArrayList of the shapes' own point lists, one per shape, which
            ' Open reads back.
            enumerator = theAreas.GetEnumerator
            Dim pointList As New ArrayList
            Do While enumerator.MoveNext
                Dim theArea As Area
                theArea = enumerator.Current
                pointList.Add(theArea.XYs)
            Loop

            ' Save the file.
            CurFileName = saveFileDlg.FileName
            Dim stream As FileStream
            stream = File.Create(CurFileName)

            Dim serializer As BinaryFormatter
            serializer = New BinaryFormatter
            serializer.Serialize(stream, pointList)
            stream.Close()
            stream = Nothing
            Me.Text = "AreaVB - " & CurFileName
        End If
    End Sub 'mnuFileSaveAs_Click
    ' Left clicks add vertices; a right click closes the shape and counts it on its own thread.
    Private Sub pictBox_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim pt As New Point(e.X, e.Y)
        If e.Button = MouseButtons.Left Then
            ' The first left click starts a new Area at that point and lists it as pending; later
            ' clicks add a vertex and draw a fixed black edge from the previous one.
            If MouseStatus = 0 Then
                CurrentArea = New Area(e.X, e.Y)
                theAreas.Add(CurrentArea)
                MouseStatus = 1
                AreaForm.DispAreas()
            Else
                CurrentArea.AddPoint(e.X, e.Y)
                Dim g As Graphics
                g = pictBox.CreateGraphics
                Dim pen As New Pen(Color.Black)
                g.DrawLine(pen, StartPoint, pt)
                pen.Dispose()
                g.Dispose()
            End If
            ' Both points move to the new vertex so the next rubber-band line starts there.
            StartPoint = pt
            RubberPoint = pt
        ElseIf e.Button = MouseButtons.Right And MouseStatus <> 0 Then
            ' Needs an open shape; Refresh repaints it as closed and wipes the rubber-band line
            ' before the count starts.
            MouseStatus = 0
            pictBox.Refresh()
            statBar.Text = "計算開始"
            ' Each shape gets its own thread, bound to that Area instance.
            Dim t As New System.Threading.Thread(AddressOf CurrentArea.CalcArea)
            t.Start()
        End If
    End Sub
    ' Load shapes saved by Save As and count each on its own thread.
    Private Sub mnuFileOpen_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        openFileDlg.Filter = FileFilter
        openFileDlg.DefaultExt = DefaultExtension

        If openFileDlg.ShowDialog(Me) = DialogResult.OK Then
            ' Existing shapes are cleared before the file is read.
            InitDraw()
            CurFileName = openFileDlg.FileName
            Dim stream As FileStream
            stream = File.Open(CurFileName, FileMode.Open)

            Dim serializer As BinaryFormatter
            serializer = New BinaryFormatter
            Dim pointList As ArrayList
            Try
                pointList = serializer.Deserialize(stream)
            Catch ex As Exception
                ' A damaged or foreign file is reported, and its stream closed.
                stream.Close()
                MessageBox.Show("ファイルを読み込めません: " & ex.Message)
                Exit Sub
            End Try
            stream.Close()
            stream = Nothing
            Me.Text = "AreaVB - " & CurFileName

            Dim enumerator As IEnumerator
            enumerator = pointList.GetEnumerator
            Do While enumerator.MoveNext
                CurrentArea = New Area
                ' Each element must be an enumerable of Points, as Save As writes them.
                For Each pt As Point In enumerator.Current
                    CurrentArea.AddPoint(pt.X, pt.Y)
                Next
                theAreas.Add(CurrentArea)
                statBar.Text = "計算開始"
                ' Started before CurrentArea moves on to the next shape, so the handler stays
                ' attached only to the most recent one.
                Dim t As New System.Threading.Thread(AddressOf CurrentArea.CalcArea)
                t.Start()
            Loop
            pictBox.Refresh()
            ' Quick counts finish within 100 ms per shape before the list is shown.
            System.Threading.Thread.Sleep(100 * theAreas.Count)
            ' Shapes not yet counted show the pending label; a later completion of the last loaded
            ' shape refreshes the list through OnCalcComplete.
            AreaForm.DispAreas()
        End If
    End Sub 'mnuFileOpen_Click
End Class
