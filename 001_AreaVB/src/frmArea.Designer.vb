Partial Class frmArea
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
    Friend WithEvents lstBoxAreas As System.Windows.Forms.ListBox
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.lstBoxAreas = New System.Windows.Forms.ListBox
        Me.SuspendLayout()
        '
        'lstBoxAreas
        '
        Me.lstBoxAreas.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstBoxAreas.ItemHeight = 12
        Me.lstBoxAreas.Name = "lstBoxAreas"
        Me.lstBoxAreas.Size = New System.Drawing.Size(292, 172)
        Me.lstBoxAreas.TabIndex = 1
        '
        'frmArea
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.ClientSize = New System.Drawing.Size(292, 173)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.lstBoxAreas})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "frmArea"
        Me.Text = "図形のプロパティ"
        Me.ResumeLayout(False)

    End Sub

End Class
