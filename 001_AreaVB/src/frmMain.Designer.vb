Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'Form はコンポーネント一覧をクリーンアップするために dispose をオーバーライドします。
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    Friend WithEvents saveFileDlg As System.Windows.Forms.SaveFileDialog
    Friend WithEvents statBar As System.Windows.Forms.StatusBar
    Friend WithEvents mnuFileSaveAs As System.Windows.Forms.MenuItem
    Friend WithEvents pictBox As System.Windows.Forms.PictureBox
    Friend WithEvents mnuFileOpen As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFileSpacer As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFileExit As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFileNew As System.Windows.Forms.MenuItem
    Friend WithEvents openFileDlg As System.Windows.Forms.OpenFileDialog
    Friend WithEvents mainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents mnuFile As System.Windows.Forms.MenuItem
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.saveFileDlg = New System.Windows.Forms.SaveFileDialog
        Me.statBar = New System.Windows.Forms.StatusBar
        Me.mnuFileSaveAs = New System.Windows.Forms.MenuItem
        Me.mnuFileSpacer = New System.Windows.Forms.MenuItem
        Me.pictBox = New System.Windows.Forms.PictureBox
        Me.mnuFileOpen = New System.Windows.Forms.MenuItem
        Me.mnuFileExit = New System.Windows.Forms.MenuItem
        Me.mnuFileNew = New System.Windows.Forms.MenuItem
        Me.mainMenu1 = New System.Windows.Forms.MainMenu
        Me.mnuFile = New System.Windows.Forms.MenuItem
        Me.openFileDlg = New System.Windows.Forms.OpenFileDialog
        Me.SuspendLayout()
        '
        'saveFileDlg
        '
        Me.saveFileDlg.FileName = "doc1"
        '
        'statBar
        '
        Me.statBar.Location = New System.Drawing.Point(0, 253)
        Me.statBar.Name = "statBar"
        Me.statBar.Size = New System.Drawing.Size(492, 24)
        Me.statBar.TabIndex = 2
        Me.statBar.Text = "statBar"
        '
        'mnuFileSaveAs
        '
        Me.mnuFileSaveAs.Index = 2
        Me.mnuFileSaveAs.Text = "保存(&S)..."
        '
        'mnuFileSpacer
        '
        Me.mnuFileSpacer.Index = 3
        Me.mnuFileSpacer.Text = "-"
        '
        'pictBox
        '
        Me.pictBox.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pictBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pictBox.Name = "pictBox"
        Me.pictBox.Size = New System.Drawing.Size(492, 277)
        Me.pictBox.TabIndex = 3
        Me.pictBox.TabStop = False
        '
        'mnuFileOpen
        '
        Me.mnuFileOpen.Index = 1
        Me.mnuFileOpen.Text = "開く(&O)..."
        '
        'mnuFileExit
        '
        Me.mnuFileExit.Index = 4
        Me.mnuFileExit.Text = "終了(&X)"
        '
        'mnuFileNew
        '
        Me.mnuFileNew.Index = 0
        Me.mnuFileNew.Text = "新規作成(&N)"
        '
        'mainMenu1
        '
        Me.mainMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuFile})
        '
        'mnuFile
        '
        Me.mnuFile.Index = 0
        Me.mnuFile.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuFileNew, Me.mnuFileOpen, Me.mnuFileSaveAs, Me.mnuFileSpacer, Me.mnuFileExit})
        Me.mnuFile.Text = "ﾌｧｲﾙ(&F)"
        '
        'frmMain
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.ClientSize = New System.Drawing.Size(492, 277)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.statBar, Me.pictBox})
        Me.Menu = Me.mainMenu1
        Me.Name = "frmMain"
        Me.Text = "AreaVB"
        Me.ResumeLayout(False)

    End Sub

End Class
