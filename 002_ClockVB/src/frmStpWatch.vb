''' <summary>
''' Implements a stopwatch: one toggle button starts or stops a 10 ms timer, and each tick shows the
''' time elapsed since dtStart as mm:ss.fff in label1. bStart records whether timing is running, and
''' starting resets dtStart to now, so a restart after stopping counts from zero rather than
''' resuming. Clear is enabled only while stopped and resets both dtStart and the display. The tick
''' pads each field with leading zeros and keeps the rightmost two or three digits, so 5 minutes, 7
''' seconds and 42 ms shows as 05:07.042; minutes wrap after 59 because TimeSpan.Minutes excludes
''' hours.
''' </summary>
Public Class frmStpWatch

    Public Sub New()
        MyBase.New()

        '	この呼び出しは Windows フォーム デザイナで必要です。
        InitializeComponent()

        '	InitializeComponent() 呼び出しの後で初期化を追加
    End Sub

    Private bStart As Boolean = False
    Private dtStart As DateTime
    Private Sub frmStpWatch_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        '	最初にスタートに設定
        Me.btnOnOff.Text = "ｽﾀｰﾄ(&S)"
        '	ストップボタンが押されない状態にする
        bStart = False
        Me.label1.Text = "00:00.000"
        '	初期の開始時刻の設定
        Me.dtStart = DateTime.Now
        Me.btnClear.Enabled = False

    End Sub

    Private Sub btnOnOff_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOnOff.Click
        If bStart = True Then
            '	スタートに設定
            Me.btnOnOff.Text = "ｽﾀｰﾄ(&S)"
            timer1.Enabled = False
            bStart = False
            Me.btnClear.Enabled = True
        Else
            '	ストップに設定
            Me.btnOnOff.Text = "ｽﾄｯﾌﾟ(&S)"
            Me.btnClear.Enabled = False
            Me.dtStart = DateTime.Now
            timer1.Interval = 10
            timer1.Enabled = True
            bStart = True
        End If
    End Sub
    Private Sub btnClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClear.Click
        '	初期の開始時刻の設定
        Me.dtStart = DateTime.Now
        Me.label1.Text = "00:00.000"
    End Sub

    Private Sub timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles timer1.Tick
        '	現在時刻の識別
        Dim tmpNow As New DateTime()
        '	現在時刻の取得
        tmpNow = DateTime.Now

        '	単位時間（ミリ秒）の取得
        Dim tmpspan As TimeSpan = tmpNow.Subtract(dtStart)

        '	単位時間を分、秒、ミリ秒に分割、編集して取得
        Dim min As String = "00" & tmpspan.Minutes.ToString.Trim
        min = min.Substring(min.Length - 2, 2)
        Dim sec As String = "00" & tmpspan.Seconds.ToString.Trim
        sec = sec.Substring(sec.Length - 2, 2)
        Dim ms As String = "000" & tmpspan.Milliseconds.ToString.Trim
        ms = ms.Substring(ms.Length - 3, 3)
        '	分、秒、ミリ秒をまとめて表示
        Me.label1.Text = min & ":" & sec & "." & ms
    End Sub
End Class
