' Builds and previews a window drawing from form inputs. The grid holds one column per sash: row 1
' is the sash type and row 2 its width, and column 0 holds the row labels. SetParameter turns the
' text boxes and the grid into shared fields (WTot, lngType, dblWidth, LWidth, FrmWidth, offsets),
' and Display_Paint draws a plan or elevation from those fields. AttData writes the same inputs
' out through AttVal, and ChangeObjName rebuilds the object name from WName, TWWid, the height and
' PLEL. Fields such as TWWid, nLoop, orgx and the Grid1 cursor are shared between methods, so each
' method resets Col/Row before it reads.
Option Strict Off
Option Explicit On

Imports Dravarel.MGDS.Cad
Imports Window.Dravarel.MgFuncs
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports System.Drawing
Imports System.Runtime.InteropServices

Partial Friend Class frmMain
	Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Raw grid control. Load wraps it in Grid1, and every other method goes through Grid1.
    ''' </summary>
    Private WithEvents grid_rensou As System.Windows.Forms.DataGridView
    ''' <summary>
    ''' Named mutex held for the form's lifetime. Its name comes from the process name, so a second
    ''' copy of the same executable finds it already owned.
    ''' </summary>
    Private hMutex As Threading.Mutex

    ''' <summary>
    ''' Each window setting is written as an attribute. The single-window and ganged branches build
    ''' the width and name differently, and both end by writing height, width and name.
    ''' </summary>
    Private Sub AttData()
        Dim window_name As String = String.Empty
        ' Jamb depth is always written, but jamb thickness only when the jamb box is checked.
        AttVal("R*JW", JambDepth.Text)
        If Me.JambCheck.CheckState = CheckState.Checked Then AttVal("R*JT", JambThick.Text)

        ' Single-window path, taken when TanWnd is checked or the count is 1. The total width
        ' comes straight from WndWid, and the name comes from IconCount. An IconCount outside 1 to
        ' 5 leaves the name empty.
        If TanWnd.Checked = True Or StrToDbl(WndNo.Text) = 1 Then
            TWWid = StrToDbl(WndWid.Text)
            Select Case IconCount
            Case 1
                window_name = "引違窓"
            Case 2
                window_name = "回転窓"
            Case 3
                window_name = "固定窓"
            Case 4
                window_name = "片引窓"
            Case 5
                window_name = "開窓"
                ' For "片開" the name is prefixed with the direction stored for the first sash, e.g.
                ' "左" gives "左開窓".
                window_name = strOpenList(1) & window_name
            End Select
        Else
            ' Ganged path. The total is the running TWWid less JThick, and the name is the count
            ' followed by "連窓", e.g. "3連窓".
            TWWid = TWWid - JThick
            window_name = WndNo.Text & "連窓"
            ' Str puts a leading space before positive numbers, and Trim removes it, so 70 is
            ' written as "70".
            AttVal("R*HD", Trim(Str(StrToDbl(Houdate.Text))))
            ' Walks the sash columns from the last down to 1. Column n goes to attribute R*W(n-1),
            ' so three sashes write R*W2, R*W1 and R*W0.
            nLoop = CInt(WndNo.Text)
            While nLoop >= 1
                Grid1.Row = 1
                Grid1.Col = nLoop
                Dim window_type As String
                ' For "片開" the stored left/right prefix replaces the grid text, giving e.g. "左開".
                If Grid1.Text = "片開" Then
                    ' 左片開きか右片開きかを見る
                    window_type = strOpenList(nLoop) & "開"
                Else
                    window_type = Grid1.Text
                End If
                Grid1.Row = 2
                Dim window_width = Grid1.Text
                ' The value reads "type : width", e.g. "固定 : 800".
                AttVal("R*W" & Trim(Str(nLoop - 1)), window_type & " : " & window_width)
                nLoop = nLoop - 1
            End While
        End If
        AttVal("R*WH", WndHeight.Text)
        AttVal("R*WW", Trim(Str(TWWid)))
        AttVal("R*WN", window_name)
    End Sub

    '窓寸法変更時のサブルーチン
    Private Sub ChangeObjName()
        ' Int floors the numbers before formatting. With WName "SLI", TWWid 1600.7, height "1250"
        ' and PLEL "PLAN", the result is "WINDOW:SLI:1600:1250:PLAN".
        ObjNam.Text = "WINDOW:" & WName & ":" & Trim(Str(Int(TWWid))) & ":" & Trim(Str(Int(StrToDbl(WndHeight.Text)))) & ":" & PLEL
    End Sub

    '全幅求める
    Private Sub ChangeTotal()
        ' Sums the row-2 widths of all sash columns, then adds one mullion width per gap between
        ' sashes.
        TWWid = 0
        For nLoop = 1 To CInt(WndNo.Text)
            Grid1.Row = 2
            Grid1.Col = nLoop
            ' Val reads only a leading number, so an empty or non-numeric cell adds 0.
            TWWid = TWWid + Val(Grid1.Text)
        Next
        Grid1.Col = StrToDbl(WndNo.Text) + 1
        ' The total goes into the column after the last sash. Widths 600, 800 and 600 with Houdate
        ' 70 give 2000 + 70 × 2 = 2140.
        Grid1.Text = TWWid + Val(Houdate.Text) * (StrToDbl(WndNo.Text) - 1)
        ' Both fields are read back from the grid text, so they match the value shown there.
        TWWid = StrToDbl(Grid1.Text)
        WndLTotal = StrToDbl(Grid1.Text)
    End Sub

    'パラメータのセット
    Private Sub SetParameter()
        ' Each text box is parsed into a field, and a blank box becomes 0 instead of being passed
        ' to StrToDbl.
        Dim wTmp As String
        wTmp = Trim(WndWid.Text)
        If wTmp <> "" Then
            LLWidth = StrToDbl(wTmp)
        Else
            LLWidth = 0
        End If
        wTmp = Trim(WndHeight.Text)
        If wTmp <> "" Then
            HWidth = StrToDbl(wTmp)
        Else
            HWidth = 0
        End If
        wTmp = Trim(JambDepth.Text)
        If wTmp <> "" Then
            WakuDepth = StrToDbl(wTmp)
        Else
            WakuDepth = 0
        End If
        wTmp = Trim(JambThick.Text)
        If wTmp <> "" Then
            WakuWidth = StrToDbl(wTmp)
        Else
            WakuWidth = 0
        End If
        ' Single-window mode forces one sash. Otherwise the count is taken from WndNo, converted
        ' implicitly because Option Strict is off.
        If TanWnd.Checked = True Then
            WTot = 1
            blnIsRensou = False
        Else
            WTot = WndNo.Text
            blnIsRensou = True
        End If
        ' The mullion width is refreshed only in ganged mode. With one sash it is never added to
        ' LWidth, because the loop adds it only from the second sash on.
        If blnIsRensou = True Then
            wTmp = Trim(Houdate.Text)
            If wTmp <> "" Then
                HouWidth = StrToDbl(wTmp)
            Else
                HouWidth = 0
            End If
        End If
        ' ReDim takes an upper bound, so indices 0 to WTot exist. Only 1 to WTot are filled.
        ReDim lngType(WTot)
        ReDim dblWidth(WTot)
        Dim hxx As Double
        hxx = WakuDepth * 0.5
        Dim buf_width As Double = 50
        Dim nx As Integer
        ' Set true only for a lone "片開" sash. Display_Paint then sizes the plan height to the
        ' swing arc.
        blnIsOnlyKataBiraki = False '2002/05/31
        LWidth = 0 '2002/07/14
        ' LWidth becomes the sash widths plus the mullions between them. For 600, 800 and 600 with
        ' a 70 mullion it is 2140, and FrmWidth with 30 jambs is 2200.
        For nx = 1 To WTot
            If nx > 1 Then LWidth = LWidth + HouWidth '2002/07/14
            With Grid1
                .Col = nx
                .Row = 2
                dblWidth(nx) = StrToDbl(.Text)
                .Row = 1
                ' Type text that matches no case leaves lngType at 0 from the ReDim. Display_Paint
                ' then draws no symbol for that sash.
                Select Case .Text
                    Case "引違"
                        lngType(nx) = 1
                    Case "回転"
                        lngType(nx) = 2
                    Case "固定"
                        lngType(nx) = 3
                    Case "片引"
                        lngType(nx) = 4
                    Case "片開"
                        lngType(nx) = 5
                        If WTot = 1 Then blnIsOnlyKataBiraki = True '2002/05/31
                End Select
            End With
            LWidth = LWidth + dblWidth(nx)
        Next
        FrmWidth = LWidth + WakuWidth * 2
        wTmp = Trim(txtXOff.Text)
        If wTmp <> "" Then
            XOffWidth = StrToDbl(wTmp)
        Else
            XOffWidth = 0
        End If
        wTmp = Trim(txtYOff.Text)
        If wTmp <> "" Then
            YOffWidth = StrToDbl(wTmp)
        Else
            YOffWidth = 0
        End If
        Call ChangeObjName() '2002/05/31
    End Sub

    Private Sub ClickGrid()
        ' lngCurGrid is the selected sash column. Its width goes into WndWid and its type text
        ' into strWindName.
        Grid1.Col = lngCurGrid

        Grid1.Row = 2
        WndWid.Text = Grid1.Text
        Grid1.Row = 1
        strWindName = Grid1.Text  '2002/11/05

        Call ChangeObjName() '2002/05/28
        ' Maps the type text to IconCount 1 to 5. Unmatched text leaves IconCount unchanged.
        If Grid1.Text = "引違" Then IconCount = 1
        If Grid1.Text = "回転" Then IconCount = 2
        If Grid1.Text = "固定" Then IconCount = 3
        If Grid1.Text = "片引" Then IconCount = 4
        If Grid1.Text = "片開" Then
            IconCount = 5
            DrawCount = 1
            ' Mirrors the stored direction in the radio buttons: OPenType(0) for "左", OPenType(1)
            ' for anything else.
            If strOpenList(lngCurGrid) = "左" Then
                OPenType(0).Checked = True
            Else
                OPenType(1).Checked = True
            End If
        End If

        ' An empty type cell skips the name refresh.
        If Grid1.Text = "" Then
        Else
            If TanWnd.Checked = True Then Call WNameCall()

            Call ChangeObjName() '2002/05/28
        End If
    End Sub

    Private Sub Display_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Display.Click
        Display.Refresh() 'ADD 2010/01/27
    End Sub

    Private Sub Display_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Display.Paint
        ' Parameters are recomputed on every paint, so the preview always follows the current text
        ' boxes and grid.
        Call SetParameter()
        ' With the jamb unchecked, the jamb width is zeroed and the frame width becomes the bare
        ' window width.
        If Me.JambCheck.CheckState = CheckState.Unchecked Then
            WakuWidth = 0
            FrmWidth = LWidth
        End If

        Dim BoxWidth As Double
        Dim CloseWidth As Double
        Dim g As System.Drawing.Graphics
        g = e.Graphics

        Dim hxx As Double
        ' Half the jamb depth is the plan centre line. The arcs and the fixed-sash line are drawn
        ' on it.
        hxx = WakuDepth * 0.5
        g.Clear(Color.White)

        Dim OnPage As Double
        Dim OfXX As Double
        Dim OfYY As Double

        '左端を求める
        If -XOffWidth < 0 Then
            '左端オフセットがマイナスならば
            OfXX = XOffWidth
            ' The view's horizontal extent must cover both the frame and the insertion marker at
            ' -XOffWidth. A negative offset becomes a left margin OfXX.
            OnPage = FrmWidth
        Else
            OfXX = 0
            If -XOffWidth < FrmWidth Then
                OnPage = FrmWidth
            Else
                ' A marker right of the frame stretches the page to it. With FrmWidth 2200 and
                ' XOffWidth -3000, OnPage becomes 3000.
                OnPage = -XOffWidth
            End If
        End If

        '上端を求める
        Dim OnHeight As Double
        ' In plan, the vertical span is derived from the horizontal span so the thin plan strip
        ' sits in the middle of a square view.
        If Plan.Checked = True Then
            If blnIsOnlyKataBiraki = True Then
                ' A lone casement swings a quarter arc whose radius is its width, so the view
                ' height must reach LLWidth.
                OnHeight = LLWidth
                OfYY = -hxx
            Else
                OnHeight = (OfXX + OnPage) * 0.5 + hxx
                OfYY = (OfXX + OnPage) * 0.5 - hxx
            End If
        Else
            ' In elevation, the vertical span is just the window height.
            OnHeight = HWidth
            OfYY = 0
        End If
        If -YOffWidth < 0 Then
            '上端オフセットがマイナスならば
            If YOffWidth > OfYY Then OfYY = YOffWidth
        Else
            ' Extends the height when the marker lies above the window.
            If -YOffWidth > OnHeight Then OnHeight = -YOffWidth
        End If

        '幅と高さを合わせる
        If OnHeight + OfYY > OfXX + OnPage Then
            ' Both spans are made equal so the square view keeps the drawing's proportions. A 2200
            ' width and 1250 height become 2200 by 2200.
            OnPage = -OfXX + OnHeight + OfYY
        Else
            OnHeight = -OfYY + OfXX + OnPage
        End If

        Dim BwLeft As Double
        ' Leaves a margin of 10% of the frame width on every side.
        BwLeft = FrmWidth * 0.1

        ' Moves the origin to the bottom edge and flips y, so y grows upward as in the CAD
        ' drawing. Both axes scale by Display.Height, so the drawing fills a square of that size.
        g.TranslateTransform(0, Display.Height)
        g.ScaleTransform(Display.Height / (OfXX + OnPage + BwLeft * 2), -Display.Height / (OfYY + OnHeight + BwLeft * 2))
        ' Shifts past the margin and any negative offset, so model (0,0) is the frame's outer
        ' corner.
        g.TranslateTransform(BwLeft + OfXX, BwLeft + OfYY)
        Dim pn As New Pen(Color.Black, 1)
        Dim d As New Dravarel.MgFuncs.LinePoint(g, pn)
        Dim I_pn, H_pn, K_pn As Pen

        If Plan.Checked = True Then
            '外枠
            d.NewPoint(WakuWidth, 0)
            ' Plan outline between the jambs: width LWidth, depth WakuDepth.
            d.AddStep(LWidth, WakuDepth)
            d.DrawRectangle()
            'ジャムば
            If Me.JambCheck.CheckState = CheckState.Checked Then
                ' Jamb blocks at both ends. The right one is drawn leftward from FrmWidth.
                d.NewPoint(0, 0)
                d.AddStep(WakuWidth, WakuDepth)
                d.DrawRectangle()
                d.NewPoint(FrmWidth, 0)
                d.AddStep(-WakuWidth, WakuDepth)
                d.DrawRectangle()
            End If
            'ここからが窓の集合
            orgx = WakuWidth
            ' orgx advances by each sash width plus one mullion, so each sash starts where the
            ' previous mullion ends.
            For nLoop = 1 To WTot
                ' A fresh helper on the solid pen for each sash, since some cases below replace d
                ' with a dashed-pen helper.
                d = New Dravarel.MgFuncs.LinePoint(g, pn)
                BoxWidth = dblWidth(nLoop)
                CloseWidth = BoxWidth * 0.5
                ' Only ganged windows outline each sash; a single window already has the frame
                ' outline.
                If blnIsRensou = True Then
                    d.NewPoint(orgx, 0)
                    d.AddStep(BoxWidth, WakuDepth)
                    d.DrawRectangle()
                End If
                Dim o_y1, o_y2 As Double
                ' Two sash tracks at two thirds and one third of the depth. A depth of 70 gives
                ' about 46.7 and 23.3.
                o_y1 = (WakuDepth * 2 / 3)
                o_y2 = (WakuDepth / 3)
                Select Case lngType(nLoop)
                    Case 1 '"引違"
                        d.NewPoint(orgx, o_y1)
                        ' Each sliding panel line runs 50 past the centre, so the two overlap by
                        ' 100. The vertical line marks the meeting point and extends 50 beyond
                        ' each face.
                        d.AddStep(CloseWidth + 50, 0)
                        d.DrawLines()
                        d.NewPoint(orgx + BoxWidth, o_y2)
                        d.AddStep(-CloseWidth - 50, 0)
                        d.DrawLines()
                        d.NewPoint(orgx + CloseWidth, -50)
                        d.AddStep(0, WakuDepth + 100)
                        d.DrawLines()
                    Case 2 '"回転"
                        d.NewPoint(orgx + CloseWidth, hxx)
                        ' Two quarter arcs of radius half the width, centred on the sash midpoint.
                        ' They show the pivot sweep on opposite sides.
                        d.AddArc(CloseWidth, Math.PI * 0.5, Math.PI)
                        d.DrawCloseArc()
                        d.NewPoint(orgx + CloseWidth, hxx)
                        d.AddArc(CloseWidth, Math.PI * 1.5, Math.PI * 2)
                        d.DrawCloseArc()
                    Case 3 '"固定"
                        d.NewPoint(orgx, hxx)
                        d.AddStep(BoxWidth, 0)
                        d.DrawLines()
                    Case 4 '"片引"
                        d.NewPoint(orgx, o_y1)
                        d.AddStep(CloseWidth + 50, 0)
                        d.DrawLines()
                        d.NewPoint(orgx + BoxWidth, o_y2)
                        d.AddStep(-CloseWidth - 50, 0)
                        d.DrawLines()
                        I_pn = New Pen(Color.Black, 1)
                        ' Dotted line along the front track from near the right end back to the
                        ' centre, showing how far the sash travels.
                        I_pn.DashStyle = Drawing2D.DashStyle.Dot
                        I_pn.DashPattern = New Single() {40, 40}
                        d = New Dravarel.MgFuncs.LinePoint(g, I_pn)
                        d.NewPoint(orgx + BoxWidth - 100, o_y1)
                        d.Add(orgx + CloseWidth, o_y1)
                        d.DrawLines()
                        I_pn.Dispose()
                    Case 5 '"片開" 
                        ' A quarter arc of radius equal to the sash width, hinged at the left edge
                        ' for "左" and at the right edge otherwise.
                        If strOpenList(nLoop) = "左" Then
                            d.NewPoint(orgx, hxx)
                            d.AddArc(BoxWidth, 0, Math.PI * 0.5)
                            d.DrawCloseArc()
                        Else
                            d.NewPoint(orgx + BoxWidth, hxx)
                            d.AddArc(BoxWidth, Math.PI * 0.5, Math.PI)
                            d.DrawCloseArc()
                        End If
                End Select
                orgx = orgx + BoxWidth + HouWidth
            Next nLoop
            '回旋位置
            Dim r_pn As New Pen(Color.Red, 1)
            ' Red marker at the insertion point. In plan it is lifted by hxx, because the offsets
            ' are measured from the centre line.
            d = New Dravarel.MgFuncs.LinePoint(g, r_pn)
            d.NewPoint(-XOffWidth, hxx - YOffWidth)
            d.AddArc(20, 0, 0)
            d.DrawEllipse()
            r_pn.Dispose()
        Else
            ' Elevation opening starts inside the jamb on both axes. The optional outer rectangle
            ' adds a jamb width on all four sides.
            d.NewPoint(WakuWidth, WakuWidth)
            d.AddStep(LWidth, HWidth)
            d.DrawRectangle()
            If Me.JambCheck.CheckState = CheckState.Checked Then
                '2002/05/28
                d.NewPoint(0, 0)
                d.AddStep(LWidth + (WakuWidth * 2), HWidth + (WakuWidth * 2))
                d.DrawRectangle()
            End If

            '窓の集合
            orgx = WakuWidth
            For nLoop = 1 To WTot
                d = New Dravarel.MgFuncs.LinePoint(g, pn)
                BoxWidth = dblWidth(nLoop)
                CloseWidth = BoxWidth * 0.5
                If blnIsRensou = True Then
                    d.NewPoint(orgx, WakuWidth)
                    d.AddStep(BoxWidth, HWidth)
                    d.DrawRectangle()
                End If
                Select Case lngType(nLoop)
                    Case 1  '"引違"
                        ' Two panes inset 50 with a 50 gap at the centre. For BoxWidth 1600, the
                        ' left pane spans 50 to 775, the meeting line is at 775, and the right
                        ' pane spans 825 to 1550.
                        d.NewPoint(orgx + 50, WakuWidth + 50)
                        d.AddStep(CloseWidth - 75, HWidth - 100)
                        d.DrawRectangle()
                        d.NewPoint(orgx + CloseWidth - 25, WakuWidth)  'CHG 2002/05/28
                        d.AddStep(0, HWidth)
                        d.DrawLines()
                        d.NewPoint(orgx + CloseWidth + 25, WakuWidth + 50) 'CHG  2002/05/28
                        d.AddStep(CloseWidth - 75, HWidth - 100)
                        d.DrawRectangle()
                        ' Arrow lines at mid-height show the sliding direction.
                        d.NewPoint(orgx + 100 + (CloseWidth * 0.5), WakuWidth + 50 + (HWidth * 0.5))
                        d.AddStep(-100, -50)
                        d.AddStep(CloseWidth, 0)
                        d.AddStep(-100, -50)
                        d.DrawLines()

                    Case 2  '"回転"
                        d.NewPoint(orgx + 50, WakuWidth + 50)
                        d.AddStep(BoxWidth - 100, HWidth - 100)
                        d.DrawRectangle()
                        K_pn = New Pen(Color.Black, 1)
                        K_pn.DashStyle = Drawing2D.DashStyle.DashDotDot
                        K_pn.DashPattern = New Single() {160, 80, 40, 80}
                        '一点鎖線
                        d = New Dravarel.MgFuncs.LinePoint(g, K_pn)
                        d.NewPoint(orgx + CloseWidth, WakuWidth)
                        d.AddStep(CloseWidth, HWidth * 0.5)
                        d.AddStep(-CloseWidth, HWidth * 0.5)
                        d.AddStep(-CloseWidth, -HWidth * 0.5)
                        d.AddStep(CloseWidth, -HWidth * 0.5)
                        d.DrawLines()
                        K_pn.Dispose()

                    Case 3  '"固定"
                        d.NewPoint(orgx + 50, WakuWidth + 50)
                        d.AddStep(BoxWidth - 100, HWidth - 100)
                        d.DrawRectangle()
                    Case 4  '"片引"
                        d.NewPoint(orgx + 50, WakuWidth + 50)
                        d.AddStep(CloseWidth - 75, HWidth - 100)
                        d.DrawRectangle()
                        d.NewPoint(orgx + CloseWidth - 25, WakuWidth)
                        d.AddStep(0, HWidth)
                        d.DrawLines()
                        d.NewPoint(orgx + CloseWidth + 25, WakuWidth + 50)
                        d.AddStep(CloseWidth - 75, HWidth - 100)
                        d.DrawRectangle()
                        ' Short arrow in the left half showing the single sliding direction.
                        d.NewPoint(orgx + CloseWidth / 3, WakuWidth + HWidth * 0.5)
                        d.AddStep(CloseWidth / 3, 0)
                        d.AddStep(-100, 50)
                        d.DrawLines()
                    Case 5  '"片開"
                        d.NewPoint(orgx + 50, WakuWidth + 50)
                        d.AddStep(BoxWidth - 100, HWidth - 100)
                        d.DrawRectangle()
                        H_pn = New Pen(Color.Black, 1)
                        H_pn.DashStyle = Drawing2D.DashStyle.DashDotDot
                        H_pn.DashPattern = New Single() {160, 80, 40, 80}
                        d = New Dravarel.MgFuncs.LinePoint(g, H_pn)
                        ' Dash-dot V whose point lies on the hinge side: for "左" it runs from the
                        ' right corners to the left mid-point, otherwise the mirror.
                        If strOpenList(nLoop) = "左" Then
                            d.NewPoint(orgx + BoxWidth, WakuWidth)
                            d.AddStep(-BoxWidth, HWidth * 0.5)
                            d.AddStep(BoxWidth, HWidth * 0.5)
                            d.DrawLines()
                        Else
                            d.NewPoint(orgx, WakuWidth)
                            d.AddStep(BoxWidth, HWidth * 0.5)
                            d.AddStep(-BoxWidth, HWidth * 0.5)
                            d.DrawLines()
                        End If
                        H_pn.Dispose()
                End Select
                orgx = orgx + BoxWidth + HouWidth
            Next
            '回旋位置
            Dim r_pn As New Pen(Color.Red, 1)
            d = New Dravarel.MgFuncs.LinePoint(g, r_pn)
            ' In elevation the marker sits at the raw offsets from the outer corner.
            d.NewPoint(-XOffWidth, -YOffWidth)
            d.AddArc(20, 0, 0)
            d.DrawEllipse()
            r_pn.Dispose()
        End If
        pn.Dispose()

        'ここまで座標つかみ

        Grid1.Col = lngCurGrid
        ' SetParameter moved the grid cursor, so it is put back on the current sash's type cell.
        Grid1.Row = 1
    End Sub

    Private Sub DoubleGlass()
        ' Draws a two-pane sliding sash in CAD with MoveTo/LineTo. It reads orgx, x1, ExtraY, WHgt
        ' and WWid, which the caller must set first. Panes are inset 50, and x1 is the meeting
        ' point, with a 25 gap each side.
        CadPoint.x = orgx + 50 'CHG 2002/05/16
        CadPoint.y = ExtraY + 50 'CHG 2002/05/16
        MoveTo(CadPoint)
        CadPoint.x = x1 - 25 'CHG 2002/05/16
        LineTo(CadPoint)
        CadPoint.y = WHgt - 50 'CHG 2002/05/31
        LineTo(CadPoint)
        CadPoint.x = orgx + 50 'CHG 2002/05/31
        LineTo(CadPoint)
        CadPoint.y = ExtraY + 50 'CHG 2002/05/31
        LineTo(CadPoint)
        '2枚目
        CadPoint.x = x1 - 25
        ' Meeting line at x1 - 25, running the full height from ExtraY to WHgt.
        CadPoint.y = ExtraY
        MoveTo(CadPoint)
        CadPoint.y = WHgt 'CHG 2002/05/31
        LineTo(CadPoint)
        'CAD座標計算
        CadPoint.x = x1 + 25
        CadPoint.y = ExtraY + 50
        MoveTo(CadPoint)
        CadPoint.x = orgx + WWid - 50
        LineTo(CadPoint)
        CadPoint.y = WHgt - 50
        LineTo(CadPoint)
        CadPoint.x = x1 + 25
        LineTo(CadPoint)
        CadPoint.y = ExtraY + 50
        LineTo(CadPoint)


    End Sub

    Private Sub Elev_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Elev.CheckedChanged
        ' CheckedChanged fires on uncheck too, so only the checked event acts. eventSender.Checked
        ' is late-bound under Option Strict Off.
        If eventSender.Checked Then

            If Elev.Checked = True Then
                PLEL = "ELEV"
            End If
            Call ChangeObjName()
            Display.Refresh() 'ADD 2010/01/27
        End If
    End Sub

    Private Sub frmMain_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        '多重起動抑止対応
        hMutex = New Threading.Mutex(False, "Dravarel:Tool" & Process.GetCurrentProcess.ProcessName)
        ' WaitOne with a zero timeout returns at once. False means another instance already owns
        ' the mutex, so this one quits.
        If hMutex.WaitOne(0, False) = False Then
            Application.ExitThread()
        Else
            Call InitForm() 'ADD 2002/05/31

            Try
                ' Startup order: session initialise, conversion start, then window handle lookup.
                ' A failure at any step shows a message and ends the thread.
                Window.Dravarel.MgFuncs.MgSession.Initialize() 'ADD 2002/07/01
            Catch ex As Exception
                'ADD 2003/01/08
                MessageBox.Show(ex.Message, Application.ProductName, _
                    MessageBoxButtons.OK, MessageBoxIcon.Error)
                Application.ExitThread()
                Exit Sub
            End Try

            Try
                Window.Dravarel.MgFuncs.MgSession.ConvStart() 'ADD 2002/07/01
            Catch ex As Exception
                'ADD 2003/01/08
                MessageBox.Show("MicroGDSを初期化できません。" & vbCrLf & ex.Message, _
                    Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Application.ExitThread()
                Exit Sub
            End Try

            Try
                GetSetWndHandle()
            Catch ex As Exception
                'ADD 2003/01/08
                MessageBox.Show("図面が開かれていません。", Application.ProductName, _
                    MessageBoxButtons.OK, MessageBoxIcon.Error)
                ' Conversion has already started by this step, so it is stopped before exiting.
                Window.Dravarel.MgFuncs.MgSession.ConvStop()
                Application.ExitThread()
                Exit Sub
            End Try

            ' Grid1 must exist before any column or row setting below.
            Grid1 = New GridAgent(Me.grid_rensou)

            'ADD START 2002/05/31
            grid_rensou.RowTemplate.Height = Math.Max(16, grid_rensou.Font.Height + 6) ' rows as high as the font needs (Mono draws no text in a row too low)

            ' Two columns (labels plus one sash) and three rows, with row 0 as the header.
            Grid1.Cols = 2
            Grid1.Rows = 3
            Grid1.ColWidth(1) = 600
            Grid1.ColAlignment(1) = 2   '2003/06/20
            Dim gg As Integer
            ' Icons and labels are indexed 1 to 5, matching the IconCount values.
            For gg = 1 To 5
                IconBox(gg).Visible = False
                WText(gg).Visible = False
            Next gg
            'ADD END   2002/05/31

            'アイコンカウント
            IconCount = 1

            'フレームフラグ
            FrmFlg = 0

            'ジャムば厚入力可能
            JambThick.Enabled = True

            '窓高さデフォルト値
            WndHeight.Text = 1250       'ADD 1999/12/09

            '窓幅デフォルト値
            WndWid.Text = 1600          'ADD 1999/10/04
            ' Seeded to match the default WndWid, so the first object name shows 1600.
            TWWid = 1600 'ADD 2002/07/13

            '窓数入力
            WndNo.Text = 3

            '見込入力
            JambDepth.Text = 70

            'ジャムば厚入力
            JambThick.Text = 30

            '方立入力
            Houdate.Text = 70

            'オブジェクトネーム変更関数の説明が出る
            WName = "SLI" 'この変数は窓の種類を表す（消すな！）
            ' PLEL is the last part of the object name and switches between "PLAN" and "ELEV".
            PLEL = "PLAN" '窓の高さを表す（消すな！）

            '窓種類、窓幅を表示
            WindType.Image = IconBox(IconCount).Image

            WndNo.Visible = False
            Label6.Visible = False

            ' Upper bound 1 gives two slots, 0 and 1. AttData reads slot 1 for a single casement.
            ReDim strOpenList(1)     'ADD 1999/01/08 左片開き、右片開きの配列をデフォルト２コ取る
            strWindName = WText(IconCount).Text     'CHG 1999/01/08   窓種類名

            Call ChangeObjName() '2002/05/28 オブジェクトネーム表示

            OPenType(0).Visible = False
            OPenType(1).Visible = False
            lblTTurimoto.Visible = False

            DrawCount = 1 'ADD 2002/06/03

            '窓寸法入力ルーチン

            Grid1.Col = 0
            ' Column 0 holds the row labels, and column 1 holds the first sash's type and width.
            Grid1.Row = 1
            Grid1.ColWidth(0) = 530
            Grid1.FixedAlignment(0) = 2 '2002/05/16
            Grid1.Text = "窓種類" '2002/05/16

            Grid1.Col = 1
            Grid1.Text = strWindName 'CHG 2002/05/16
            Grid1.Col = 0
            Grid1.Row = 2
            Grid1.Text = "窓幅"
            Grid1.Col = 1
            Grid1.Text = WndWid.Text

            Call ChangeObjName() '2002/05/28 オブジェクトネーム表示

            'オブジェクトネーム表示
            ParamChanged = 0

            '点サイズ調整
            Dim RangeX As Double
            ' RangeX comes back ByRef. At 100 or more the jamb is unchecked by default.
            Call GetSetAxesScale(RangeX)
            If RangeX >= 100 Then
                JambCheck.CheckState = CheckState.Unchecked
            End If

            'CADコントロール用変数定義
            Call afuncs.funcDefineMnem()
            ' Conversion is stopped again once setup is done, then the preview is painted.
            MgSession.ConvStop() 'ADD 2002/07/01

            Me.Display.Refresh() 'ADD 2010/01/27

            ' The first sash column is the current one.
            lngCurGrid = 1 'ADD 2002/05/28

            cadEvent.Visible = False

            ' イメージ状課変化イベント取得設定
            AddHandler cadEvent.MgdsClose, AddressOf cadEvent_MgdsClose

            ' Event options and the session ID are set before Initialize is switched on.
            cadEvent.EV_MgdsClose = True
            cadEvent.SessionID = Dravarel.MgFuncs.MgSession.SessionID
            cadEvent.Initialize = True
        End If
    End Sub

    Private Sub frmMain_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Drops the per-sash arrays, disables CAD event delivery and shuts the session down.
        lngType = Nothing
        dblWidth = Nothing
        cadEvent.Initialize = False
        Window.Dravarel.MgFuncs.MgSession.Shutdown()
    End Sub

    ''' <summary>
    ''' When the CAD side closes, the tool ends its own thread with it.
    ''' </summary>
    Private Sub cadEvent_MgdsClose(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles cadEvent.MgdsClose
        'ADD 2002/07/01
        Application.ExitThread()
    End Sub

    'ADD START 2002/05/31
    Private Sub InitForm()
        ' Pinned to the top-left with a fixed border and no maximise button.
        Me.Location = New Point(0, 0) ' ADD 2002/05/27
        Me.Text = Application.ProductName
        Me.FormBorderStyle = Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = True
        ' Shrinks the form by the heights of cadEvent and FrameL plus 16 and 22 pixels, cutting
        ' off the area those controls occupy.
        Me.Height -= (Me.cadEvent.Height + 16 + Me.FrameL.Height + 22)
    End Sub
    'ADD END   2002/05/31
End Class
