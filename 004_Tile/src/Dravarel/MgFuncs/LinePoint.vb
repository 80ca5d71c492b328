' Collects integer points for drawing on a Graphics surface and renders them as a polyline, an
' axis-aligned rectangle, an arc, a pie or a circle. NewPoint and NewPointStep start a fresh list,
' and Add and AddStep extend it. The Step variants offset from the last coordinates passed in,
' which LastX and LastY keep unrounded. AddArc stores a radius and angles apart from the list, and
' the arc, pie and ellipse methods take the first point as the centre. An instance built with a
' Pen serves the Draw methods, and one built with a HatchBrush serves FillRectangle.
Option Strict On
Option Explicit On

Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Graphics

Namespace Dravarel.MgFuncs
Public Class LinePoint
    Private curGraphics As Graphics
    Private curPen As Pen
    Private curBrush As HatchBrush
    Private poslist As New List(Of Point)
    ''' <summary>
    ''' LastX and LastY hold the last coordinates as Single, before rounding, so chained relative
    ''' steps do not pick up rounding from the stored points.
    ''' </summary>
    Private LastX As Single = 0
    Private LastY As Single = 0

    ''' <summary>
    ''' Set only by AddArc; startAngle is in degrees and endAngle holds the sweep, not the end
    ''' angle.
    ''' </summary>
    Private radius As Single
    Private startAngle As Single
    Private endAngle As Single

    '-------------------------------------------------------------
    ' ポイントリストのクラス作成
    '-------------------------------------------------------------
    Public Sub New(ByVal g As Graphics, ByVal pen As Pen)
        curGraphics = g
        curPen = pen
    End Sub
    ''' <summary>
    ''' With this constructor curPen stays Nothing, so only FillRectangle has what it needs.
    ''' </summary>
    Public Sub New(ByVal g As Graphics, ByVal brush As HatchBrush)
        curGraphics = g
        curBrush = brush
    End Sub

    '-------------------------------------------------------------
    ' 一点新規追加  新規ポイントリスト作成
    '-------------------------------------------------------------
    Public Sub NewPoint(ByVal x As Single, ByVal y As Single)
        Me.poslist.Clear()
        LastX = 0
        LastY = 0
        Me.Add(x, y)
    End Sub

    '-------------------------------------------------------------
    ' 一点相対追加  新規ポイントリスト作成
    '-------------------------------------------------------------
    Public Sub NewPointStep(ByVal x As Single, ByVal y As Single)
        ' LastX + x is evaluated before NewPoint clears the list and zeroes LastX and LastY, so
        ' the new list starts at an offset from the previous last point; for example, a last point
        ' of (10,20) and a step of (5,-5) start a new list at (15,15).
        Me.NewPoint(LastX + x, LastY + y)
    End Sub

    '-------------------------------------------------------------
    ' 一点絶対追加  既存ポイントリストに書き加える
    '-------------------------------------------------------------
    Public Sub Add(ByVal x As Single, ByVal y As Single)
        ' CType to Integer rounds to nearest with ties to even, so 2.5 becomes 2 and 3.5 becomes
        ' 4, while LastX and LastY keep the exact values.
        Dim pt As New Point(CType(x, Integer), CType(y, Integer))
        Me.poslist.Add(pt)
        LastX = x
        LastY = y
    End Sub

    '-------------------------------------------------------------
    ' 一点相対追加  既存ポイントリストに書き加える
    '-------------------------------------------------------------
    Public Sub AddStep(ByVal x As Single, ByVal y As Single)
        Me.Add(LastX + x, LastY + y)
    End Sub

    '-------------------------------------------------------------
    ' アークの情報追加  円弧はポイントリスト内では表現できない
    '-------------------------------------------------------------
    Public Sub AddArc(ByVal r As Single, ByVal start_rad As Single, ByVal end_rad As Single)
        radius = r
        ' Radians become degrees, and endAngle becomes the sweep from start to end as DrawArc and
        ' DrawPie expect; for example, a start of π/2 and an end of π give a start of 90 and a
        ' sweep of 90.
        startAngle = CType((start_rad * 180 / Math.PI), Single)
        endAngle = CType(((end_rad * 180 / Math.PI) - startAngle), Single)
    End Sub

    '-------------------------------------------------------------
    ' ポイント配列化
    '-------------------------------------------------------------
    Public Function ToArray() As Point()
        ToArray = poslist.ToArray
    End Function

    '-------------------------------------------------------------
    ' 線描画
    '-------------------------------------------------------------
    Public Sub DrawLines()
        Me.curGraphics.DrawLines(Me.curPen, Me.poslist.ToArray)
    End Sub
    '-------------------------------------------------------------
    ' 四角線描画
    '-------------------------------------------------------------
    Public Sub DrawRectangle()
        ' Uses only the first two points as opposite corners and needs at least two. The
        ' comparisons put the smaller coordinate in x or y, so width and height are never
        ' negative; for example, (30,5) and (10,40) give x 10, y 5, width 20 and height 35.
        Dim x, y, width, height As Single

        If poslist(0).X < poslist(1).X Then
            x = poslist(0).X
            width = CType((poslist(1).X - x), Single)
        Else
            x = poslist(1).X
            width = CType((poslist(0).X - x), Single)
        End If
        If poslist(0).Y < poslist(1).Y Then
            y = poslist(0).Y
            height = CType((poslist(1).Y - y), Single)
        Else
            y = poslist(1).Y
            height = CType((poslist(0).Y - y), Single)
        End If
        Me.curGraphics.DrawRectangle(curPen, x, y, width, height)
    End Sub

    '-------------------------------------------------------------
    ' 四角形塗りつぶし
    '-------------------------------------------------------------
    Public Sub FillRectangle()
        ' Uses the same corner ordering as DrawRectangle, filled with the HatchBrush from the
        ' second constructor.
        Dim x, y, width, height As Single

        If poslist(0).X < poslist(1).X Then
            x = poslist(0).X
            width = CType((poslist(1).X - x), Single)
        Else
            x = poslist(1).X
            width = CType((poslist(0).X - x), Single)
        End If
        If poslist(0).Y < poslist(1).Y Then
            y = poslist(0).Y
            height = CType((poslist(1).Y - y), Single)
        Else
            y = poslist(1).Y
            height = CType((poslist(0).Y - y), Single)
        End If
        Me.curGraphics.FillRectangle(curBrush, x, y, width, height)
    End Sub

    '-------------------------------------------------------------
    ' 円弧描画
    '-------------------------------------------------------------
    Public Sub DrawArc()
        Dim x, y As Single
        ' The first point is the centre, and the square from centre minus radius with side
        ' 2·radius bounds the circle; for example, centre (100,50) and radius 20 give
        ' (80,30,40,40).
        x = Me.poslist(0).X
        y = Me.poslist(0).Y
        Me.curGraphics.DrawArc(Me.curPen, x - radius, y - radius, radius * 2, radius * 2, startAngle, endAngle)
    End Sub
    '-------------------------------------------------------------
    ' 閉鎖円弧描画
    '-------------------------------------------------------------
    Public Sub DrawCloseArc()
        Dim x, y As Single
        x = Me.poslist(0).X
        y = Me.poslist(0).Y
        ' DrawPie joins both arc ends to the centre, closing the shape.
        Me.curGraphics.DrawPie(Me.curPen, x - radius, y - radius, radius * 2, radius * 2, startAngle, endAngle)
    End Sub

    '-------------------------------------------------------------
    ' 楕円描画
    '-------------------------------------------------------------
    Public Sub DrawEllipse()
        Dim x, y As Single
        x = Me.poslist(0).X
        y = Me.poslist(0).Y
        ' Ignores the stored angles and draws the full circle of the AddArc radius.
        Me.curGraphics.DrawEllipse(Me.curPen, x - radius, y - radius, radius * 2, radius * 2)
    End Sub

End Class
End Namespace
