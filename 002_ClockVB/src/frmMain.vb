''' <summary>
''' Draws an analog clock in pictBox, repainted once a second by timer1, with the current date and
''' time in the status bar. From the menu it launches either a ten-second beep countdown on a worker
''' thread or a stopwatch window. The worker thread is held in threadobj: the paint handler reads it
''' to add a running label to the status text, the timer tick tears it down once it has finished,
''' and OnClosing aborts and joins it when the form closes.
''' </summary>
Public Class frmMain

    ''' <summary>
    ''' The thread menu item has no Handles clause, so its click handler is attached here, after
    ''' InitializeComponent has created the menu item.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        '	この呼び出しは Windows フォーム デザイナで必要です。
        InitializeComponent()

        '	InitializeComponent() 呼び出しの後で初期化を追加
        AddHandler mnuTimeThread.Click, AddressOf mnuTimeThread_Click
    End Sub

    Private counter As Counter
    Private threadobj As System.Threading.Thread = Nothing
    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        '	最初に帰られる色、太さ、座標などを決定せずに描画（ペイント）処理を行う

        '	背景色を白に設定
        Me.pictBox.BackColor = Color.White
        timer1.Interval = 1000
        timer1.Enabled = True
        statBar.Text = ""
    End Sub

    Private Sub pictBox_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pictBox.Paint
        '　複数オブジェクト・フォームを使用する場合は
        '	描画対象となるグラフィックス・オブジェクトを置く
        Dim g As Graphics = e.Graphics

        Dim CenterX As Integer = CInt(pictBox.Width / 2)
        Dim CenterY As Integer = CInt(pictBox.Height / 2)

        ' The radius is 90% of the smaller half-dimension so the dial fits; a 400×300 box gives
        ' centre (200,150) and R = 135.
        Dim R As Double = CenterY * 0.9
        If CenterY > CenterX Then
            R = CenterX * 0.9
        End If

        Dim penLine As Pen
        Dim penMinute As Pen
        Dim penHour As Pen

        penLine = New Pen(Color.Black, 1.0F)
        penMinute = New Pen(Color.Black, 2.0F)
        penHour = New Pen(Color.Black, 3.0F)

        Dim X1 As Integer
        Dim Y1 As Integer
        Dim x2 As Integer
        Dim Y2 As Integer

        For i As Integer = 0 To 11

            ' Each tick runs from 0.95R to R along angle 2πi/12, and Y subtracts the cosine
            ' because screen Y grows downward.
            X1 = CInt(CenterX + R * 0.95 * Math.Sin(2 * Math.PI * i / 12))
            Y1 = CInt(CenterY - R * 0.95 * Math.Cos(2 * Math.PI * i / 12))
            x2 = CInt(CenterX + R * Math.Sin(2 * Math.PI * i / 12))
            Y2 = CInt(CenterY - R * Math.Cos(2 * Math.PI * i / 12))
            ' i = 0, 3, 6 and 9 are the 12, 3, 6 and 9 o'clock marks, drawn thicker.
            If i Mod 3 = 0 Then
                g.DrawLine(penHour, X1, Y1, x2, Y2)
            Else
                g.DrawLine(penLine, X1, Y1, x2, Y2)
            End If
        Next i

        Dim curTime As New DateTime()

        '	現在の時刻を取得
        curTime = DateTime.Now

        '	現在の日時をステータス・バーに表示 
        statBar.Text = curTime.ToString()

        '	計時スレッドが計時中なら「計時中」表示
        If Not IsNothing(threadobj) Then
            If threadobj.IsAlive Then
                statBar.Text = curTime.ToString() + "(10秒ﾀｲﾏｰ実行中)"
            End If
        End If

        '	秒の取得
        Dim Second As Integer = curTime.Second

        '	分の取得
        Dim Minute As Integer = curTime.Minute

        '	時の取得
        Dim Hour As Integer = curTime.Hour

        '	時針の角度を計算
        Dim radHour As Double = 2 * Math.PI * (Hour + Minute / 60) / 12

        '	時針の始点の座標を計算
        Dim x3 As Integer = CInt(Int(CenterX + R * 0.5 * Math.Sin(radHour)))
        ' At 3:30 radHour = 2π·3.5/12, just past the 3 o'clock direction, and the hand reaches
        ' half the radius.
        Dim y3 As Integer = CInt(Int(CenterY - R * 0.5 * Math.Cos(radHour)))

        '	時針の終点からの直線を描く
        g.DrawLine(penHour, CenterX, CenterY, x3, y3)

        '	分針の角度を計算
        Dim radMin As Double = 2 * Math.PI * (Minute + Second / 60) / 60

        '	分針の始点の座標を計算
        Dim x4 As Integer = CInt(Int(CenterX + R * 0.7 * Math.Sin(radMin)))
        ' The minute angle includes the seconds fraction, so at 10:15:30 the hand points at 15.5
        ' minutes, at 0.7R.
        Dim y4 As Integer = CInt(Int(CenterY - R * 0.7 * Math.Cos(radMin)))

        '	分針の終点からの直線を描く
        g.DrawLine(penMinute, CenterX, CenterY, x4, y4)

        '	秒針の角度を計算
        Dim radSecond As Double = 2 * Math.PI * Second / 60

        '	秒針の始点の座標を計算
        Dim x5 As Integer = CInt(Int(CenterX + R * 0.85 * Math.Sin(radSecond)))
        Dim y5 As Integer = CInt(Int(CenterY - R * 0.85 * Math.Cos(radSecond)))

        '	秒針の終点からの直線を描く
        g.DrawLine(penLine, CenterX, CenterY, x5, y5)
        penLine.Dispose()
        penMinute.Dispose()
        penHour.Dispose()

    End Sub

    Private Sub timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles timer1.Tick

        ' Invalidate followed by Update repaints synchronously, which also refreshes the status
        ' bar text set in the paint handler.
        pictBox.Invalidate()
        pictBox.Update()

        '	計時スレッドが「終了」していたら後始末
        If Not IsNothing(threadobj) Then
            ' A thread that has returned from Count is no longer alive; clearing threadobj lets
            ' later paints drop the running label.
            If Not threadobj.IsAlive Then
                threadobj.Abort()
                threadobj.Join()
                threadobj = Nothing
            End If
        End If

    End Sub

    Private Sub mnuTimeThread_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        '	10秒タイマーを別スレッドで起動
        counter = New Counter
        threadobj = New System.Threading.Thread(AddressOf counter.Count)
        threadobj.Start()

    End Sub

    Private Sub mnuTimeForm_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTimeForm.Click

        '	ストップ・ウオッチ・フォームを起動
        Dim stpWatch As New frmStpWatch
        stpWatch.Show()

    End Sub


    Private Sub mnuFileExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileExit.Click

        Me.Close()

    End Sub

    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)

        If Not IsNothing(threadobj) Then
            ' Join waits until the worker has stopped before the form finishes closing.
            threadobj.Abort()
            threadobj.Join()
            threadobj = Nothing
        End If

    End Sub


End Class
