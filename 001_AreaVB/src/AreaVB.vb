' Holds polygons as lists of integer points and counts the whole-pixel points inside each. Area
' keeps its vertices in click order and draws them as a closed outline. CalcArea scans the
' outline's bounding box and asks IsInside about every integer point; IsInside casts a ray to the
' left and counts edge crossings. When the scan ends, CalcArea stores the count, sets the done
' flag and raises CalcComplete with a CalculatedEventArgs carrying it. Until then GetArea returns
' 0 and IsDone returns False.
Option Explicit On 

''' <summary>
''' Carries a finished count to CalcComplete handlers; PolyArea returns the value given to the
''' constructor.
''' </summary>
Public Class CalculatedEventArgs
    Inherits EventArgs
    Public Sub New(ByVal calculatedArea As Integer)
        MyBase.New()
        Me.calculatedArea = calculatedArea
    End Sub
    Public ReadOnly Property PolyArea() As Integer
        Get
            Return calculatedArea
        End Get
    End Property
    Protected calculatedArea As Integer
End Class
'
' Class Area
' Draw()
'
<Serializable()> Public Class Area
    Public Sub New()
    End Sub
    Public Sub New(ByVal x As Integer, ByVal y As Integer)
        AddPoint(x, y)
    End Sub
    ''' <summary>
    ''' Returns the live vertex list rather than a copy, so points added later appear in it; frmMain
    ''' serializes these lists when saving.
    ''' </summary>
    Public Function XYs() As ArrayList
        Return XYList
    End Function
    Public ReadOnly Property IsDone() As Boolean
        Get
            Return done
        End Get
    End Property
    Public Function AddPoint(ByVal x As Integer, ByVal y As Integer) As Integer
        XYList.Add(New Point(x, y))
        Return XYList.Count
    End Function 'AddPoint
    Public Function GetPoints() As Integer
        Return XYList.Count
    End Function
    Private XYList As New ArrayList
    Private theArea As Integer = 0
    Private done As Boolean = False
    Public Delegate Sub CalculatedEventHandler(ByVal sender As Object, ByVal e As CalculatedEventArgs)
    Public Event CalcComplete As CalculatedEventHandler
    ''' <summary>
    ''' Handlers receive Me as sender whatever is passed in, and e must be a CalculatedEventArgs to
    ''' match the event's delegate.
    ''' </summary>
    Protected Overridable Sub OnCalcComplete(ByVal sender As Object, ByVal e As EventArgs)
        RaiseEvent CalcComplete(Me, e)
    End Sub

    Public Sub Draw(ByVal g As Graphics, ByVal pen As Pen)
        Dim pt() As Point
        Dim i As Integer
        Dim enumerator As IEnumerator
        Dim vcount As Integer
        vcount = XYList.Count
        ' Fewer than two vertices give no outline; DrawPolygon joins the last point back to the
        ' first.
        If vcount < 2 Then
            Exit Sub
        End If
        ReDim pt(vcount - 1)
        enumerator = XYList.GetEnumerator
        i = 0
        Do While enumerator.MoveNext
            pt(i) = enumerator.Current
            i = i + 1
        Loop
        g.DrawPolygon(pen, pt)
    End Sub ' Draw
    Public Function GetArea() As Integer
        Return theArea
    End Function
    Public Sub CalcArea()
        Dim ev As CalculatedEventArgs
        Dim enumerator As IEnumerator
        Dim xmax As Integer, ymax As Integer, xmin As Integer, ymin As Integer

        Dim dt As DateTime = DateTime.Now

        xmin = System.Int32.MaxValue
        ymin = System.Int32.MaxValue
        xmax = 0
        ymax = 0
        enumerator = XYList.GetEnumerator
        Do While enumerator.MoveNext
            Dim pt As Point = enumerator.Current
            If pt.X > xmax Then xmax = pt.X
            If pt.X < xmin Then xmin = pt.X
            If pt.Y > ymax Then ymax = pt.Y
            If pt.Y < ymin Then ymin = pt.Y
        Loop

        theArea = 0
        ' Scans every integer point of the inclusive box. For the square (0,0),(4,0),(4,4),(0,4)
        ' that is 25 points, but points found on an edge make IsInside return False, so only the
        ' 3-by-3 interior counts, giving 9.
        For xc As Integer = xmin To xmax
            For yc As Integer = ymin To ymax
                If IsInside(xc, yc) Then
                    theArea = theArea + 1
                End If
            Next
        Next

        Dim dt2 As New DateTime(DateTime.Now.Ticks - dt.Ticks)
        Debug.WriteLine("計算時間（秒）=" + dt2.Second.ToString + "." + dt2.Millisecond.ToString)

        ' Set before raising the event, so a handler that lists the areas already sees IsDone as
        ' True.
        done = True
        ev = New CalculatedEventArgs(theArea)
        OnCalcComplete(Me, ev)
    End Sub
    ' 点 (xc,yc) が多角型の内部にあれば true を返す
    Public Sub swap(ByRef v1 As Integer, ByRef v2 As Integer)
        Dim t As Integer
        t = v2
        v2 = v1
        v1 = t
    End Sub
    ''' <summary>
    ''' Copies the vertices to an array, then treats each vertex and the next one, with the last
    ''' wrapping back to the first, as one edge.
    ''' </summary>
    Public Function IsInside(ByVal xc As Integer, ByVal yc As Integer) As Boolean
        Dim pt() As Point
        Dim i As Integer
        Dim enumerator As IEnumerator
        Dim vcount As Integer
        vcount = XYList.Count
        ReDim pt(vcount - 1)
        enumerator = XYList.GetEnumerator
        i = 0
        Do While enumerator.MoveNext
            pt(i) = enumerator.Current
            i = i + 1
        Loop
        Dim ret As Boolean
        Dim count As Integer
        count = 0
        ret = False
        For j As Integer = 0 To vcount - 1
            Dim xstart As Integer, ystart As Integer, xend As Integer, yend As Integer
            xstart = pt(j).X
            ystart = pt(j).Y
            If j = vcount - 1 Then
                xend = pt(0).X
            Else
                xend = pt(j + 1).X
            End If
            If j = vcount - 1 Then
                yend = pt(0).Y
            Else
                yend = pt(j + 1).Y
            End If
            'IF        v-----------------------< ΔＰＡＢ
            If yend = ystart Then
                ' A point lying on a horizontal edge is on the boundary.
                If yc = ystart And Math.Min(xstart, xend) <= xc And xc <= Math.Max(xstart, xend) Then
                    Return False
                End If
                Continue For
            End If

            ' Orders the edge so ystart < yend, which lets the range test below keep ystart <= yc
            ' < yend.
            If ystart > yend Then
                swap(xstart, xend)
                swap(ystart, yend)
            End If
            ' Tested after the endpoints are reordered, so a vertex on row yc that the outline
            ' passes through counts once, and a top or bottom vertex twice or not at all.
            If yc = yend Then
                Continue For
            End If
            '          v--------v--------------< ΔＰＡＢ（入ったり出たり、この辺の場合があることを考慮好きる）
            '          Ｐ        Ｂ   Ａ---------<
            'IF        v--------v----------------------< ΔＰＡＢ（入ったり、出たりすることを考慮していない）
            'IF        Ａ        Ｂ--------------<
            If yc < ystart Or yend < yc Then
                Continue For
            End If

            ' Swapping both coordinates keeps the same segment but puts its smaller x first; the
            ' crossing lies between xstart and xend, so a point left of xstart cannot have it on
            ' its left.
            If xstart > xend Then
                swap(xstart, xend)
                swap(ystart, yend)
            End If
            '            vP--------------------< ΔＰＡＢ
            'Ａ----------v--------------------<
            If xc < xstart Then
                Continue For
            End If
            ' 点yc を左から端まで移動させた時の交点の x 座標を求める
            Dim xpos As Integer
            ' Interpolates the edge's x on row yc; '/' yields a Double, which is rounded on
            ' assignment. For (0,0)-(4,8) and yc = 2, xpos = 4*2/8+0 = 1.
            xpos = (((xend - xstart) * (yc - ystart)) / (yend - ystart)) + xstart
            ' 交点と xc の位置関係を調べる
            If xpos = xc Then
                ' A point exactly on a sloped or vertical edge is counted as outside.
                Return False
            Else
                If xpos < xc Then
                    count = count + 1
                End If
            End If
        Next

        ' xc が交点の数が奇数の時奇数
        If (count Mod 2) = 0 Then
            ' Odd crossings mean inside. For the square, point (2,2) meets only the left edge at
            ' x=0, so count is 1 and the point is inside.
            ret = False
        Else
            ret = True
        End If

        Return ret
    End Function
End Class
