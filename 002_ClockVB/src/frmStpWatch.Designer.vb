Partial Class frmStpWatch
    Inherits System.Windows.Forms.Form

#Region " Windows フォーム デザイナで生成されたコード "

    '	Windows フォーム デザイナで必要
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
    Friend WithEvents btnClear As System.Windows.Forms.Button
    Friend WithEvents timer1 As System.Windows.Forms.Timer
    Friend WithEvents label1 As System.Windows.Forms.Label
    Friend WithEvents btnOnOff As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.btnClear = New System.Windows.Forms.Button
        Me.label1 = New System.Windows.Forms.Label
        Me.timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.btnOnOff = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'btnClear
        '
        Me.btnClear.Location = New System.Drawing.Point(200, 4)
        Me.btnClear.Name = "btnClear"
        Me.btnClear.Size = New System.Drawing.Size(84, 24)
        Me.btnClear.TabIndex = 5
        Me.btnClear.Text = "ｸﾘｱ(&C)"
        '
        'label1
        '
        Me.label1.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.label1.Location = New System.Drawing.Point(8, 4)
        Me.label1.Name = "label1"
        Me.label1.Size = New System.Drawing.Size(92, 24)
        Me.label1.TabIndex = 4
        Me.label1.Text = "label1"
        '
        'btnOnOff
        '
        Me.btnOnOff.Location = New System.Drawing.Point(108, 4)
        Me.btnOnOff.Name = "btnOnOff"
        Me.btnOnOff.Size = New System.Drawing.Size(84, 24)
        Me.btnOnOff.TabIndex = 3
        Me.btnOnOff.Text = "btnOnOff"
        '
        'frmStpWatch
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.ClientSize = New System.Drawing.Size(292, 31)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.label1, Me.btnOnOff, Me.btnClear})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.MinimizeBox = False
        Me.Name = "frmStpWatch"
        Me.Text = "ｽﾄｯﾌﾟｳｫｯﾁ"
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
