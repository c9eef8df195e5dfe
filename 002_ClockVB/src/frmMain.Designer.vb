Partial Class frmMain
    Inherits System.Windows.Forms.Form

#Region " Windows フォーム デザイナで生成されたコード "

    Friend WithEvents timer1 As System.Windows.Forms.Timer
    '	Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    '	Windows フォーム デザイナで必要
    '	この手順は Windows フォーム デザイナを使用して変更できます。
    '	コード エディタを使って変更しないでください。
    Friend WithEvents pictBox As System.Windows.Forms.PictureBox
    Friend WithEvents mnuTimeThread As System.Windows.Forms.MenuItem
    Friend WithEvents mnuTime As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFileExit As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFile As System.Windows.Forms.MenuItem
    Friend WithEvents mainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents mnuTimeForm As System.Windows.Forms.MenuItem
    Friend WithEvents statBar As System.Windows.Forms.StatusBar
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.statBar = New System.Windows.Forms.StatusBar
        Me.mnuTimeForm = New System.Windows.Forms.MenuItem
        Me.mainMenu1 = New System.Windows.Forms.MainMenu
        Me.mnuFile = New System.Windows.Forms.MenuItem
        Me.mnuFileExit = New System.Windows.Forms.MenuItem
        Me.mnuTime = New System.Windows.Forms.MenuItem
        Me.mnuTimeThread = New System.Windows.Forms.MenuItem
        Me.pictBox = New System.Windows.Forms.PictureBox
        Me.timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.SuspendLayout()
        '
        'statBar
        '
        Me.statBar.Location = New System.Drawing.Point(0, 225)
        Me.statBar.Name = "statBar"
        Me.statBar.Size = New System.Drawing.Size(296, 16)
        Me.statBar.TabIndex = 3
        Me.statBar.Text = "statBar"
        '
        'mnuTimeForm
        '
        Me.mnuTimeForm.Index = 1
        Me.mnuTimeForm.Text = "ｽﾄｯﾌﾟｳｫｯﾁ(&S)"
        '
        'mainMenu1
        '
        Me.mainMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuFile, Me.mnuTime})
        '
        'mnuFile
        '
        Me.mnuFile.Index = 0
        Me.mnuFile.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuFileExit})
        Me.mnuFile.Text = "ﾌｧｲﾙ(&F)"
        '
        'mnuFileExit
        '
        Me.mnuFileExit.Index = 0
        Me.mnuFileExit.Text = "終了(&X)"
        '
        'mnuTime
        '
        Me.mnuTime.Index = 1
        Me.mnuTime.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuTimeThread, Me.mnuTimeForm})
        Me.mnuTime.Text = "計時(&S)"
        '
        'mnuTimeThread
        '
        Me.mnuTimeThread.Index = 0
        Me.mnuTimeThread.Text = "10秒ﾀｲﾏｰ(&T)"
        '
        'pictBox
        '
        Me.pictBox.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pictBox.Name = "pictBox"
        Me.pictBox.Size = New System.Drawing.Size(292, 224)
        Me.pictBox.TabIndex = 2
        Me.pictBox.TabStop = False
        '
        'frmMain
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.ClientSize = New System.Drawing.Size(296, 241)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.statBar, Me.pictBox})
        Me.Menu = Me.mainMenu1
        Me.Name = "frmMain"
        Me.Text = "ClockVB"
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
