' Lists each shape's area in a window owned by frmMain. Load places the window beside its owner,
' so Owner must be set before it is shown. DispAreas reads the owner's theAreas and shows one
' 1-based line per shape: its count once IsDone is True, otherwise a pending label.
Partial Public Class frmArea

    Public Sub New()
        MyBase.New()

        'この呼び出しは Windows フォーム デザイナで必要です。
        InitializeComponent()

    End Sub

    Private Sub frmArea_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        lstBoxAreas.Items.Clear()
        Me.Left = Me.Owner.Left + Me.Owner.Width
        Me.Top = Me.Owner.Top
    End Sub
    Public Sub ListClear()
        lstBoxAreas.Items.Clear()
    End Sub
    Public Sub DispAreas()
        Dim enumerator As IEnumerator
        Dim index As Integer
        Dim str As String

        Dim mainForm As frmMain
        mainForm = CType(Me.Owner, frmMain)
        ' With no shapes the list is left as it is; InitDraw clears it through ListClear.
        If mainForm.theAreas.Count < 1 Then
            Exit Sub
        End If

        enumerator = mainForm.theAreas.GetEnumerator
        index = -1
        lstBoxAreas.Items.Clear()
        Do While enumerator.MoveNext
            index = index + 1
            Dim theArea As Area
            theArea = enumerator.Current

            str = (index + 1).ToString & "番目の図形の面積="
            If theArea.IsDone Then
                lstBoxAreas.Items.Add(str + theArea.GetArea.ToString)
            Else
                lstBoxAreas.Items.Add(str + "計算中")
            End If
        Loop
    End Sub 'DispAreas
End Class
