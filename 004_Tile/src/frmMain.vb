' Implements a tile-layout tool window. The user picks an exterior or interior tile preset (or
' types free sizes), joint widths and a joint pattern, and sees a scaled preview in Sample. On
' ToCad, the user picks a closed primitive and a base point in the CAD drawing, and tiles are laid
' into that shape. Display_Tile finds a start position and hands off to one Tile_* routine per
' pattern; each routine emits rectangles through Draw_Rectangle, which paints the preview, draws
' CAD lines, or collects Block2D outlines in TileSeg. ToCad_Click clips the collected outlines to
' the picked shape and writes them out; the shared flags UnRedraw (suppress repaint) and status (0
' means cancel) coordinate the event handlers with the long drawing loops.
Imports Dravarel.MGDS
Imports Dravarel.MGDS.Cad
Imports Ifxlib.Geometry
Imports Ifxlib.Geometry.MGDS

Friend Class frmMain

    ''' <summary>
    ''' Reads the current primitive's 3D extent and returns it as an ordered 2D box, sorting each
    ''' axis so x1 &lt;= x2 and y1 &lt;= y2 whatever order the two corners came in; z is dropped.
    ''' ToCad_Click hands the result to Display_Tile as the area to fill, and its start search and
    ''' end tests expect min to be the lower corner.
    ''' </summary>
    Private Sub IfxGetCurPriExtent(ByRef x1 As Double, ByRef y1 As Double, ByRef x2 As Double, ByRef y2 As Double)
        Dim p1, p2 As Cad.Vector

        GetCurPri3DExtent(p1, p2)

        If p1.x < p2.x Then
            x1 = p1.x
            x2 = p2.x
        Else
            x1 = p2.x
            x2 = p1.x
        End If
        If p1.y < p2.y Then
            y1 = p1.y
            y2 = p2.y
        Else
            y1 = p2.y
            y2 = p1.y
        End If
    End Sub

    ''' <summary>
    ''' Setting status to 0 is the cancel signal: every Tile_* loop and the primitive-writing loop
    ''' in ToCad_Click poll it after DoEvents, and ToCad_Click then deletes the objects it created.
    ''' The button is enabled only while ToCad_Click is generating tiles.
    ''' </summary>
    Private Sub Cancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Cancel.Click
        status = 0
    End Sub


    ''' <summary>
    ''' Opens a new CAD object to receive further primitives. The links of the object being closed
    ''' are first re-read into its ObjLinkNum slot, and after creation the new object's links go
    ''' into the next slot. ObjLinkNum is used from index 1, and the cancel path in ToCad_Click
    ''' walks 1 To ObjNum to delete each object. PrimNum restarts at 0 for the 4096-primitive limit
    ''' in Draw_Rectangle.
    ''' </summary>
    Private Sub ChangeObject()
        ' On the first call ObjNum is 0 and there is no earlier object whose links need
        ' refreshing.
        If ObjNum Then
            ObjLinkNum(ObjNum).llink = Cad.GetSetLayLink
            ObjLinkNum(ObjNum).vlink = Cad.GetSetObjLink
        End If
        Cad.CreateObject(ObjectName, cvTilePos)
        ObjNum = ObjNum + 1
        ' Preserve keeps the links already recorded for earlier objects, which the cancel clean-up
        ' needs.
        ReDim Preserve ObjLinkNum(ObjNum)
        ObjLinkNum(ObjNum).llink = Cad.GetSetLayLink
        ObjLinkNum(ObjNum).vlink = Cad.GetSetObjLink
        PrimNum = 0
    End Sub

    ''' <summary>
    ''' Fills the four size boxes with the preset for the selected TileType entry; the free-size
    ''' entry leaves whatever the user typed.
    ''' </summary>
    Private Sub ChangeTileSize()
        ' A Boolean True converts to -1 and False to 0, so Checked + 1 gives 0 for exterior and 1
        ' for interior, the same row numbering SetObjectName uses for TileSizeText. The Case
        ' values must match the item order built in ChangeTileType.
        If TileEx.Checked + 1 = EXTERIOR Then
            Select Case TileType.SelectedIndex
                Case KOGUCHIHIRA
                    TileSizeTate.Text = "108.0"
                    TileSizeYoko.Text = "60.0"
                    MejiSizeTate.Text = "8.0"
                    MejiSizeYoko.Text = "8.0"
                Case BORDER
                    TileSizeTate.Text = "227.0"
                    TileSizeYoko.Text = "30.0"
                    MejiSizeTate.Text = "10.0"
                    MejiSizeYoko.Text = "10.0"
                Case NICHOUGAKE
                    TileSizeTate.Text = "227.0"
                    TileSizeYoko.Text = "60.0"
                    MejiSizeTate.Text = "10.0"
                    MejiSizeYoko.Text = "10.0"
                Case SANCHOUGAKE
                    TileSizeTate.Text = "227.0"
                    TileSizeYoko.Text = "90.0"
                    MejiSizeTate.Text = "10.0"
                    MejiSizeYoko.Text = "10.0"
                Case YONCHOUGAKE
                    TileSizeTate.Text = "227.0"
                    TileSizeYoko.Text = "120.0"
                    MejiSizeTate.Text = "10.0"
                    MejiSizeYoko.Text = "10.0"
                Case E_FREESIZE
                    'フリー設定
            End Select
        Else
            Select Case TileType.SelectedIndex
                Case K75
                    TileSizeTate.Text = "73.2"
                    TileSizeYoko.Text = "73.2"
                    MejiSizeTate.Text = "1.8"
                    MejiSizeYoko.Text = "1.8"
                Case K100
                    TileSizeTate.Text = "97.7"
                    TileSizeYoko.Text = "97.7"
                    MejiSizeTate.Text = "2.3"
                    MejiSizeYoko.Text = "2.3"
                Case K150
                    TileSizeTate.Text = "148.0"
                    TileSizeYoko.Text = "148.0"
                    MejiSizeTate.Text = "2.0"
                    MejiSizeYoko.Text = "2.0"
                Case I_FREESIZE
                    'フリー設定
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the TileType list for the checked radio button and selects a default; that
    ''' selection raises TileType_SelectedIndexChanged, which fills the sizes and the object name.
    ''' </summary>
    Private Sub ChangeTileType()
        Dim i As Integer

        ' The For bound is read once, so removing item 0 that many times empties the list.
        For i = 1 To TileType.Items.Count
            TileType.Items.RemoveAt(0)
        Next
        ' Item positions are the indices ChangeTileSize switches on and the column of
        ' TileSizeText, so the entries must stay in this order with the free-size entry last.
        If TileEx.Checked Then
            TileType.Items.Insert(0, "小口平")
            TileType.Items.Insert(1, "ボーダー")
            TileType.Items.Insert(2, "二丁掛")
            TileType.Items.Insert(3, "三丁掛")
            TileType.Items.Insert(4, "四丁掛")
            TileType.Items.Insert(5, "・・・")
        Else
            If TileIn.Checked Then
                TileType.Items.Insert(0, "75mm角")
                TileType.Items.Insert(1, "100mm角")
                TileType.Items.Insert(2, "150mm角")
                TileType.Items.Insert(3, "・・・")
            End If
        End If
        ' Exterior defaults to KOGUCHIHIRA and interior to K100.
        If TileEx.Checked Then
            TileType.SelectedIndex = KOGUCHIHIRA
        Else
            TileType.SelectedIndex = K100
        End If
    End Sub

    ''' <summary>
    ''' Lays tiles of the current sizes and joint pattern over the box min..max, with the pattern
    ''' anchored on cvS, and passes the box and sizes to the matching Tile_* routine. d selects the
    ''' output: D_SAMPLE paints on g, D_SEG collects outlines in TileSeg, D_GDS draws CAD lines. min
    ''' and max are ByRef, so the widening for YAHAZUBARI reaches the caller's vectors.
    ''' </summary>
    Private Sub Display_Tile(ByRef d As Short, ByRef min As Cad.Vector, ByRef max As Cad.Vector, ByRef cvS As Cad.Vector, ByVal g As System.Drawing.Graphics)
        '//---------------------------------------------------------------------------
        Dim t, m As PVector
        Dim p1, p2 As Cad.Vector

        ' Handlers set UnRedraw to 1 while they change several controls, so no half-updated
        ' preview is drawn.
        If UnRedraw = 1 Then Exit Sub
        ' Val returns 0 for empty or non-numeric text; the Leave handlers restore the previous
        ' tile size when the new one is 0.
        t.X = Val(TileSizeTate.Text)
        t.Y = Val(TileSizeYoko.Text)
        m.X = Val(MejiSizeTate.Text)
        m.Y = Val(MejiSizeYoko.Text)
        ' The preview is scaled so that one tile plus joint along X measures 300 units. Example:
        ' K100 gives 97.7 + 2.3 = 100 and r = 3, so tiles become 293.1 and joints 6.9, and the
        ' 2040-wide preview area holds about seven columns.
        If d = D_SAMPLE Then
            Dim r As Double
            r = 300 / (t.X + m.X)
            t.X = t.X * r
            t.Y = t.Y * r
            m.X = m.X * r
            m.Y = m.Y * r
        End If
        ' SIHAN takes both tile sides and both joints from the vertical boxes, and YAHAZUBARI
        ' takes only the joints from them, matching what MejiType_SelectedIndexChanged puts in the
        ' disabled boxes.
        If Val(CStr(MejiType.SelectedIndex)) = SIHAN Then
            t.Y = t.X
            m.Y = m.X
        End If
        If Val(CStr(MejiType.SelectedIndex)) = YAHAZUBARI Then
            m.Y = m.X
        End If
        ' Rotated YAHAZUBARI tiles would leave the corners of the box uncovered, so the box grows
        ' on every side by 2·cos45°·max(t.X, t.Y). Example: tiles 100 by 50 widen each side by
        ' about 141.4.
        If Val(CStr(MejiType.SelectedIndex)) = YAHAZUBARI Then
            min.x = min.x - 2 * Math.Cos(45 * Math.PI / 180) * RetMax(t.X, t.Y)
            min.y = min.y - 2 * Math.Cos(45 * Math.PI / 180) * RetMax(t.X, t.Y)
            max.x = max.x + 2 * Math.Cos(45 * Math.PI / 180) * RetMax(t.X, t.Y)
            max.y = max.y + 2 * Math.Cos(45 * Math.PI / 180) * RetMax(t.X, t.Y)
        End If
        ' Both start-search loops step back from cvS by one pattern repeat along the axis until
        ' the start is at or below min, so the pattern stays aligned to the base point while still
        ' covering the box's lower edge. A zero step would never finish; the zero-size check in
        ' Sample_Paint keeps the preview from reaching that case. Example, preview with TOOSI and
        ' K100: Y starts at 1545 and steps back by 300 six times to -255.
        p1.x = cvS.x
        '//--------------------------------------
        '// Ｘ軸方向のスタート位置を探す
        '//--------------------------------------
        While p1.x > min.x
            ' Diagonal patterns repeat every 2·cos45°·(t.X + m.X) across, the width of one diamond
            ' plus its joint. Upright patterns use the tile height t.Y + m.Y as their horizontal
            ' step, and TATEBARICHIDORI steps two columns because odd columns are offset.
            Select Case Val(CStr(MejiType.SelectedIndex))
                Case SIHAN, YAHAZUBARI
                    p1.x = p1.x - 2 * Math.Cos(45 * Math.PI / 180) * (t.X + m.X)
                Case TATEBARICHIDORI
                    p1.x = p1.x - 2 * (t.Y + m.Y)
                Case TATEIMO, TATEMABUMI
                    p1.x = p1.x - (t.Y + m.Y)
                Case Else
                    p1.x = p1.x - (t.X + m.X)
            End Select
        End While
        p1.y = cvS.y
        '//--------------------------------------
        '// Ｙ軸方向のスタート位置を探す
        '//--------------------------------------
        While p1.y > min.y
            ' YABURE and TATEMABUMI step two rows because only every second row starts with a half
            ' tile, so the stagger repeats after two rows; upright patterns step by the tile
            ' length t.X + m.X.
            Select Case Val(CStr(MejiType.SelectedIndex))
                Case SIHAN, YAHAZUBARI
                    p1.y = p1.y - 2 * Math.Cos(45 * Math.PI / 180) * (t.Y + m.Y)
                Case YABURE
                    p1.y = p1.y - 2 * (t.Y + m.Y)
                Case TATEBARICHIDORI, TATEIMO
                    p1.y = p1.y - (t.X + m.X)
                Case TATEMABUMI
                    p1.y = p1.y - 2 * (t.X + m.X)
                Case Else
                    p1.y = p1.y - (t.Y + m.Y)
            End Select
        End While
        ' p2 is the far corner each Tile_* routine uses in its stop tests; p1 is the start corner
        ' found above.
        VectorSet(p2, max.x, max.y, 0)
        Select Case Val(CStr(MejiType.SelectedIndex))
            Case TOOSI
                Tile_TOOSHI(d, p1, p2, t, m, g)
            Case YABURE
                Tile_YABURE(d, p1, p2, t, m, g)
            Case SIHAN
                Tile_SIHAN(d, p1, p2, t, m, g)
            Case TATEIMO
                Tile_TATEIMO(d, p1, p2, t, m, g)
            Case TATEMABUMI  '縦張り馬踏み
                Tile_TATEMABUMI(d, p1, p2, t, m, g)
            Case TATEBARICHIDORI
                Tile_TATEBARICHIDORI(d, p1, p2, t, m, g)
            Case YAHAZUBARI
                Tile_YAHAZUBARI(d, p1, p2, t, m, g)
        End Select
    End Sub

    ''' <summary>
    ''' Outputs one quadrilateral given by cv(1)..cv(4), with cv(0) unused, in mode d. D_GDS draws a
    ''' closed outline in the open CAD object and, after 4096 of them, opens a new object through
    ''' ChangeObject. D_SEG adds a closed five-point Block2D to TileSeg for ToCad_Click to clip and
    ''' write later. Any other value paints on g with a one-pixel black pen.
    ''' </summary>
    Private Sub Draw_Rectangle(ByRef d As Short, ByRef cv() As Cad.Vector, ByVal g As Graphics)
        '//---------------------------------------------------------------------------
        Dim i As Short
        Dim Follow As Dravarel.MgFuncs.LinePoint

        If d = D_GDS Then
            Cad.MoveTo(cv(1))
            For i = 2 To 4
                Cad.LineTo(cv(i))
            Next
            Cad.LineTo(cv(1))
            PrimNum = PrimNum + 1
            If PrimNum > 4096 And d = D_GDS Then
                ChangeObject()
            End If
        ElseIf d = D_SEG Then
            Dim pnts As New List(Of Vector2D)
            pnts.Add(New Vector2D(cv(1).x, cv(1).y))
            For i = 2 To 4
                pnts.Add(New Vector2D(cv(i).x, cv(i).y))
            Next
            ' The first point is appended again so the block is closed before Normalize.
            pnts.Add(New Vector2D(cv(1).x, cv(1).y))
            Dim blk As Block2D = New Block2D(pnts.ToArray)
            blk.Normalize()
            TileSeg.Add(blk)
        Else
            Dim ppen As New System.Drawing.Pen(Color.Black, 1)

            Follow = New Dravarel.MgFuncs.LinePoint(g, ppen)
            ' The polyline starts at cv(4) and then visits cv(1) to cv(4), so the last segment
            ' closes the outline.
            Follow.NewPoint(cv(4).x, cv(4).y)
            For i = 1 To 4
                Follow.Add(cv(i).x, cv(i).y)
            Next
            Follow.DrawLines()
            ppen.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Named mutex kept in a field for the form's lifetime; owning it marks this instance as the
    ''' running one.
    ''' </summary>
    Private _Mutex As Threading.Mutex

    ''' <summary>
    ''' Startup runs in a fixed order. A second instance with the same process name exits at once.
    ''' Then the session is initialised, conversion is started and an open drawing window is
    ''' required; each of these failures shows a message and ends the thread. Conversion runs only
    ''' while the line styles are read and is stopped again below; ToCad_Click restarts it for its
    ''' own work.
    ''' </summary>
    Private Sub frmMain_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        _Mutex = New Threading.Mutex(False, "Dravarel:Tool" & Diagnostics.Process.GetCurrentProcess.ProcessName)

        ' A zero timeout makes WaitOne return False immediately when another instance already owns
        ' the mutex, instead of blocking.
        If _Mutex.WaitOne(0, False) = False Then
            System.Windows.Forms.Application.ExitThread()
            Exit Sub
        End If

        InitForm()
        Try
            Dravarel.MgFuncs.MgSession.Initialize()
        Catch eX As Exception
            MessageBox.Show(eX.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Hand)
            Application.ExitThread()
            Exit Sub
        End Try
        Try
            ' MicroGDSと変換を開始する
            Dravarel.MgFuncs.MgSession.ConvStart()
        Catch eX As Exception
            MessageBox.Show("MicroGDSを初期化できません。" & vbCrLf & eX.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Hand)
            Application.ExitThread()
            Exit Sub
        End Try
        Try
            GetSetWndHandle()
        Catch eX As Exception
            MessageBox.Show("図面が開かれていません。", Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Hand)
            Dravarel.MgFuncs.MgSession.ConvStop()
            Application.ExitThread()
            Exit Sub
        End Try

        Dim LineStyle As String = String.Empty
        Dim sblist As List(Of String) = Nothing

        ' Row 0 holds the exterior names and row 1 the interior names, indexed by
        ' TileType.SelectedIndex in SetObjectName; the column order matches the TileType lists in
        ' ChangeTileType.
        TileSizeText(0, 0) = "KOGUCHI"
        TileSizeText(0, 1) = "BORDER"
        TileSizeText(0, 2) = "2CHOU"
        TileSizeText(0, 3) = "3CHOU"
        TileSizeText(0, 4) = "4CHOU"
        TileSizeText(0, 5) = "OTHER"
        TileSizeText(1, 0) = "75KAKU"
        TileSizeText(1, 1) = "100KAKU"
        TileSizeText(1, 2) = "150KAKU"
        TileSizeText(1, 3) = "OTHER"
        ToCad.Enabled = True
        Cancel.Enabled = False
        status = 1
        ' The combo is filled only when line styles are returned; it then shows the drawing's
        ' current style, which ToCad_Click applies while drawing and restores afterwards.
        sblist = Dravarel.MgFuncs.MgCommon.ifuncGetLineStyleList
        If sblist.Count > 0 Then
            Cad.GetSetLineStyle(LineStyle)
            Dravarel.MgFuncs.MgCommon.ifuncAddListToCombo(cboLStyle, sblist)
            cboLStyle.Text = LineStyle
            sblist.Clear()
        End If
        Dravarel.MgFuncs.MgSession.ConvStop()
        ' Checking TileIn, then building the TileType list, sizes, joint-pattern list and object
        ' name, gives the startup state. SetMejiType inserts without clearing, so it must run only
        ' once.
        TileIn.Checked = True
        UnRedraw = False
        ChangeTileType()
        ChangeTileSize()
        SetMejiType()
        SetObjectName()
        '画面を表示していませんが以下の判定を行う場合はVisibleプロパティをTrueに設定
        cadEvent.Visible = False
        AddHandler cadEvent.MgdsClose, AddressOf cadEvent_MgdsClose
        cadEvent.EV_MgdsClose = True
        cadEvent.SessionID = Dravarel.MgFuncs.MgSession.SessionID
        cadEvent.Initialize = True

    End Sub

    ''' <summary>
    ''' The event control is switched off before the session shuts down.
    ''' </summary>
    Private Sub frmMain_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        cadEvent.Initialize = False
        Dravarel.MgFuncs.MgSession.Shutdown()
    End Sub

    Private Sub cadEvent_MgdsClose(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cadEvent.MgdsClose
        System.Windows.Forms.Application.ExitThread()
    End Sub

	''' <summary>
	''' Places the window at the top-left and makes it fixed-size with only a minimise box. The
	''' height shrinks by the hidden event control's height plus 16 so that area is not shown.
	''' </summary>
	Private Sub InitForm()
		Me.Location = New Point(0, 0)
        Me.Text = System.Windows.Forms.Application.ProductName
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
		Me.MaximizeBox = False
		Me.MinimizeBox = True
		Me.Height = Me.Height - (Me.cadEvent.Height + 16)
	End Sub

    ''' <summary>
    ''' Remembers the value on entry so the Leave handler repaints only when it changed, and selects
    ''' the whole text so typing replaces it.
    ''' </summary>
    Private Sub MejiSizeTate_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MejiSizeTate.Enter
        Dim length As Short

        MejiSizeTateOld = Val(Trim(MejiSizeTate.Text))
        length = Len(Trim(MejiSizeTate.Text))

        With MejiSizeTate
            .SelectionStart = 0
            .SelectionLength = length
        End With
    End Sub

    ''' <summary>
    ''' Enter (13) applies the value at once through the Leave handler. After AllowPositiveReal
    ''' filters the key, a KeyAscii of 0 marks it handled so it is not typed. A digit or backspace
    ''' means the user is entering a custom size, so TileType switches to the free entry, with
    ''' UnRedraw blocking the repaint that selection change would trigger.
    ''' </summary>
    Private Sub MejiSizeTate_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles MejiSizeTate.KeyPress
        Dim KeyAscii As Short

        KeyAscii = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then MejiSizeTate_Leave(MejiSizeTate, New System.EventArgs())
        Dravarel.MgFuncs.MgCommon.AllowPositiveReal(MejiSizeTate, KeyAscii)
        If KeyAscii = 8 Or (KeyAscii >= 48 And KeyAscii <= 57) Then
            UnRedraw = 1
            SetTileStyleFree()
            UnRedraw = 0
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' SIHAN and YAHAZUBARI keep the horizontal joint disabled and equal to the vertical one, so
    ''' the value is copied across here.
    ''' </summary>
    Private Sub MejiSizeTate_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MejiSizeTate.Leave
        If MejiType.SelectedIndex = SIHAN Or MejiType.SelectedIndex = YAHAZUBARI Then
            MejiSizeYoko.Text = MejiSizeTate.Text
        End If
        If MejiSizeTateOld <> Val(MejiSizeTate.Text) Then
            Sample.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' Same role as MejiSizeTate_Enter, for the horizontal joint.
    ''' </summary>
    Private Sub MejiSizeYoko_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MejiSizeYoko.Enter
        Dim length As Short

        MejiSizeYokoOld = Val(Trim(MejiSizeYoko.Text))
        length = Len(Trim(MejiSizeYoko.Text))

        With MejiSizeYoko
            .SelectionStart = 0
            .SelectionLength = length
        End With
    End Sub
    ''' <summary>
    ''' Same filtering as MejiSizeTate_KeyPress; Enter always runs the Leave handler.
    ''' </summary>
    Private Sub MejiSizeYoko_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles MejiSizeYoko.KeyPress
        Dim KeyAscii As Short

        KeyAscii = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then MejiSizeYoko_Leave(MejiSizeYoko, New System.EventArgs())
        Dravarel.MgFuncs.MgCommon.AllowPositiveReal(MejiSizeYoko, KeyAscii)
        If KeyAscii = 8 Or (KeyAscii >= 48 And KeyAscii <= 57) Then
            UnRedraw = 1
            SetTileStyleFree()
            UnRedraw = 0
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Repaints only when the value differs from the one stored on Enter; joints get no zero check
    ''' here, but Sample_Paint skips drawing when any size is 0.
    ''' </summary>
    Private Sub MejiSizeYoko_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MejiSizeYoko.Leave
        If MejiSizeYokoOld <> Val(MejiSizeYoko.Text) Then
            Sample.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' SIHAN needs square tiles and equal joints, so the horizontal boxes mirror the vertical ones
    ''' and are disabled; YAHAZUBARI ties only the joints, and other patterns free both boxes.
    ''' </summary>
    Private Sub MejiType_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MejiType.SelectedIndexChanged
        Select Case MejiType.SelectedIndex
            Case SIHAN
                TileSizeYoko.Text = TileSizeTate.Text
                MejiSizeYoko.Text = MejiSizeTate.Text
                TileSizeYoko.Enabled = False
                MejiSizeYoko.Enabled = False
            Case YAHAZUBARI
                MejiSizeYoko.Text = MejiSizeTate.Text
                TileSizeYoko.Enabled = True
                MejiSizeYoko.Enabled = False
            Case Else
                TileSizeYoko.Enabled = True
                MejiSizeYoko.Enabled = True
        End Select
        Sample.Refresh()
    End Sub

    Public Sub mnuExit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuExit.Click
        System.Windows.Forms.Application.ExitThread()
    End Sub

    Private Sub Sample_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Sample.Click
        Sample.Refresh()
    End Sub

    ''' <summary>
    ''' Paints the preview. The drawing area is 2040 by 1545 units, scaled so that 1570 units fill
    ''' the control's height, with the pattern anchored at (min.x, max.y). Drawing is skipped while
    ''' UnRedraw is 1 or when any size is 0.
    ''' </summary>
    Private Sub Sample_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Sample.Paint
        '//---------------------------------------------------------------------------
        Dim g As Graphics
        Dim pnt As Cad.Vector
        Dim min, max As Cad.Vector

        If UnRedraw = 1 Then Exit Sub
        If Val(TileSizeTate.Text) = 0 Or Val(TileSizeYoko.Text) = 0 Or Val(MejiSizeTate.Text) = 0 _
        Or Val(MejiSizeYoko.Text) = 0 Then Exit Sub
        g = e.Graphics
        g.Clear(Color.White)
        g.ScaleTransform(Sample.Height / 1570, Sample.Height / 1570)
        VectorSet(min, 0, 0, 0)
        VectorSet(max, 2040, 1545, 0)
        VectorSet(pnt, min.x, max.y, min.z)
        Call Display_Tile(D_SAMPLE, min, max, pnt, g)
        UnRedraw = 0
    End Sub

    ''' <summary>
    ''' The insertion order defines the index compared with TOOSI, YABURE, SIHAN, TATEIMO,
    ''' TATEMABUMI, TATEBARICHIDORI and YAHAZUBARI elsewhere, so it must agree with those constants.
    ''' Selecting index 0 raises MejiType_SelectedIndexChanged.
    ''' </summary>
    Private Sub SetMejiType()
        With MejiType
            .Items.Insert(0, "通し")
            .Items.Insert(1, "破れ")
            .Items.Insert(2, "四半")
            .Items.Insert(3, "縦芋")
            .Items.Insert(4, "縦馬踏み")
            .Items.Insert(5, "縦張り千鳥")
            .Items.Insert(6, "やはず張り")
            .SelectedIndex = 0
        End With
    End Sub

    ''' <summary>
    ''' Builds the default CAD object name from TileSizeText, using row 0 for exterior and 1 for
    ''' interior. Example: interior with the second entry selected gives row 1, column 1, so the
    ''' name is TILE:100KAKU.
    ''' </summary>
    Private Sub SetObjectName()
        ObjNam.Text = "TILE:" & TileSizeText(TileEx.Checked + 1, TileType.SelectedIndex)
    End Sub

    ''' <summary>
    ''' Selects the free-size entry for the current tile class; ChangeTileSize has no preset for
    ''' that entry, so the typed sizes stay.
    ''' </summary>
    Private Sub SetTileStyleFree()
		If TileEx.Checked Then
			TileType.SelectedIndex = E_FREESIZE
		Else
			TileType.SelectedIndex = I_FREESIZE
		End If
	End Sub

    ''' <summary>
    ''' Lays diamonds. t and m are scaled by cos45°, so t.X is a tile's horizontal half-diagonal and
    ''' each diamond spans 2·t.X across; cv(1) is the left corner, cv(2) the corner at greater y,
    ''' cv(3) the right and cv(4) the remaining corner. Neighbours are 2·m.X apart, rows rise by t.Y
    ''' + m.Y, and odd rows shift by t.X + m.X into the gaps. Example: side 100 and joint 2 give t.X
    ''' 70.71 and a pitch of 144.25. t, m and p0 are ByRef and changed for the caller.
    ''' </summary>
    Private Sub Tile_SIHAN(ByRef d As Short, ByRef p0 As Cad.Vector, ByRef p9 As Cad.Vector, ByRef t As PVector, ByRef m As PVector, ByVal g As System.Drawing.Graphics)
        '//---------------------------------------------------------------------------
        '//--------------------------------------
        '// 四半のときは、タイル・目地サイズを補正する
        '//--------------------------------------
        Dim cv(4) As Cad.Vector
        Dim i As Short

        i = 0
        PVectorSet(t, t.X * Math.Cos(45 * Math.PI / 180), t.Y * Math.Cos(45 * Math.PI / 180))
        PVectorSet(m, m.X * Math.Cos(45 * Math.PI / 180), m.Y * Math.Cos(45 * Math.PI / 180))
        ' With p0.x moved left by 2·m.X and cv(3) a further diamond and joint to the left, the
        ' first diamond starts one full pitch left of the incoming p0.x, covering the left edge.
        p0.x = p0.x - 2 * m.X
        VectorSet(cv(3), p0.x - 2 * t.X - 2 * m.X, p0.y, 0)
        Do
            System.Windows.Forms.Application.DoEvents()
            If status = 0 Then Exit Do
            '//--------------------------------------
            '// 四半の描画
            '//--------------------------------------
            VectorSet(cv(1), cv(3).x + 2 * m.X, cv(3).y, 0)
            VectorSet(cv(2), cv(1).x + t.X, cv(1).y + t.Y, 0)
            VectorSet(cv(3), cv(2).x + t.X, cv(2).y - t.Y, 0)
            VectorSet(cv(4), cv(3).x - t.X, cv(3).y - t.Y, 0)
            Draw_Rectangle(d, cv, g)
            ' A row ends once the next diamond would start at or beyond p9.x. The stop test uses
            ' cv(1).y, the centre height of the row just drawn, so drawing ends when that row's
            ' centre is within 2·m.Y of p9.y.
            If cv(3).x + 2 * m.X >= p9.x Then
                i = i + 1
                ' i - Int(i / 2) * 2 is i mod 2: even rows start at the base position, and odd
                ' rows start half a pitch further right.
                cv(3).x = p0.x + (t.X + m.X) * (i - Int(i / 2) * 2) - 2 * t.X - 2 * m.X
                cv(3).y = i * (t.Y + m.Y) + p0.y
                If cv(1).y + 2 * m.Y >= p9.y Then
                    Exit Do
                End If
            End If
        Loop
    End Sub

    ''' <summary>
    ''' Lays tiles in columns: each tile is t.Y wide and t.X tall, stacked upward with joint m.X,
    ''' and columns are spaced t.Y + m.Y apart. Even columns start at p0.y with a full tile; odd
    ''' columns start with a tile t.X/2 - m.X/2 tall, so their joints fall midway between their
    ''' neighbours'. NEXTTILE stacks a tile on the last one, and NEXTROW draws a tile at the cv(1)
    ''' already set.
    ''' </summary>
    Private Sub Tile_TATEBARICHIDORI(ByRef d As Short, ByRef p0 As Cad.Vector, ByRef p9 As Cad.Vector, ByRef t As PVector, ByRef m As PVector, ByVal g As System.Drawing.Graphics)
        '//---------------------------------------------------------------------------
        Dim i As Short
        Dim cv(4) As Cad.Vector

        i = 0
        cv(4).x = p0.x
        ' Starting one joint below p0.y makes the first tile's bottom land on p0.y after NEXTTILE
        ' adds m.X.
        cv(4).y = p0.y - m.X
        Do
            System.Windows.Forms.Application.DoEvents()
NEXTTILE:
            VectorSet(cv(1), cv(4).x, cv(4).y + m.X, 0)
NEXTROW:
            If status = 0 Then Exit Do
            VectorSet(cv(2), cv(1).x + t.Y, cv(1).y, 0)
            VectorSet(cv(3), cv(2).x, cv(2).y + t.X, 0)
            VectorSet(cv(4), cv(1).x, cv(3).y, 0)
            Draw_Rectangle(d, cv, g)
            ' When a column reaches p9.y, a next column is started only while this column's right
            ' edge plus the joint is at or before p9.x; otherwise drawing ends.
            If cv(3).y + m.X >= p9.y Then
                If cv(2).x + m.Y <= p9.x Then
                    i = i + 1
                    VectorSet(cv(1), p0.x + (t.Y + m.Y) * i, p0.y, 0)
                    If (i - Int(i / 2) * 2) = 0 Then
                        GoTo NEXTROW
                    Else
                        VectorSet(cv(2), cv(1).x + t.Y, cv(1).y, 0)
                        ' After the half tile, the Until test is false unless the area is shorter
                        ' than the half tile, so the next pass stacks full tiles on top of it.
                        VectorSet(cv(3), cv(2).x, cv(2).y + t.X / 2 - m.X / 2, 0)
                        VectorSet(cv(4), cv(1).x, cv(3).y, 0)
                        Draw_Rectangle(d, cv, g)
                    End If
                Else
                    Exit Do
                End If
            Else
                GoTo NEXTTILE
            End If
        Loop Until cv(3).y + m.X >= p9.y
    End Sub

    ''' <summary>
    ''' Same row-by-row scheme as Tile_TOOSHI with each tile upright: t.Y wide with horizontal joint
    ''' m.Y and t.X tall with vertical joint m.X. cv(2) carries the right edge of the last tile, and
    ''' each new row restarts at p0.x - m.Y one row pitch higher.
    ''' </summary>
    Private Sub Tile_TATEIMO(ByRef d As Short, ByRef p0 As Cad.Vector, ByRef p9 As Cad.Vector, ByRef t As PVector, ByRef m As PVector, ByVal g As System.Drawing.Graphics)
        '//---------------------------------------------------------------------------
        Dim i As Short
        Dim cv(4) As Cad.Vector

        i = 0
        VectorSet(cv(2), p0.x - m.Y, p0.y, 0)
        Do
            System.Windows.Forms.Application.DoEvents()
            If status = 0 Then Exit Do
            VectorSet(cv(1), cv(2).x + m.Y, cv(2).y, 0)
            VectorSet(cv(2), cv(1).x + t.Y, cv(1).y, 0)
            VectorSet(cv(3), cv(2).x, cv(2).y + t.X, 0)
            VectorSet(cv(4), cv(1).x, cv(3).y, 0)
            Draw_Rectangle(d, cv, g)
            If cv(3).x + m.Y >= p9.x Then
                i = i + 1
                VectorSet(cv(2), p0.x - m.Y, p0.y + (t.X + m.X) * i, 0)
            End If
        Loop Until cv(2).y + m.X >= p9.y
    End Sub

    ''' <summary>
    ''' Upright tiles in a staggered bond. Width and height, and the two joints, are swapped first
    ''' so the rest can follow Tile_YABURE; t and m are ByRef, so the caller's values are swapped as
    ''' well. Odd rows open with a tile t.X/2 - m.X/2 wide, which shifts their joints by half a
    ''' pitch.
    ''' </summary>
    Private Sub Tile_TATEMABUMI(ByRef d As Short, ByRef p0 As Cad.Vector, ByRef p9 As Cad.Vector, ByRef t As PVector, ByRef m As PVector, ByVal g As System.Drawing.Graphics)
        '//---------------------------------------------------------------------------
        Dim i As Short
        Dim cv(4) As Cad.Vector
        Dim r As Double

        i = 0
        r = t.X
        t.X = t.Y
        t.Y = r
        r = m.X
        m.X = m.Y
        m.Y = r
        VectorSet(cv(2), p0.x - m.X, p0.y, 0)
        Do
            System.Windows.Forms.Application.DoEvents()
            If status = 0 Then Exit Do
            VectorSet(cv(1), cv(2).x + m.X, cv(2).y, 0)
            VectorSet(cv(2), cv(1).x + t.X, cv(1).y, 0)
            VectorSet(cv(3), cv(2).x, cv(2).y + t.Y, 0)
            VectorSet(cv(4), cv(1).x, cv(3).y, 0)
            Draw_Rectangle(d, cv, g)
            If cv(3).x + m.X >= p9.x Then
                ' Drawing stops before a new row when the finished row reaches p9.y; the later
                ' test stops after an odd row's half tile.
                If cv(3).y >= p9.y Then Exit Do
                i = i + 1
                VectorSet(cv(2), p0.x - m.X, p0.y + (t.Y + m.Y) * i, 0)
                If (i - Int(i / 2) * 2) Then
                    VectorSet(cv(1), cv(2).x + m.X, cv(2).y, 0)
                    VectorSet(cv(2), cv(1).x + t.X / 2 - m.X / 2, cv(1).y, 0)
                    VectorSet(cv(3), cv(2).x, cv(2).y + t.Y, 0)
                    VectorSet(cv(4), cv(1).x, cv(3).y, 0)
                    Draw_Rectangle(d, cv, g)
                End If
                If cv(2).y + m.Y >= p9.y Then Exit Do
            End If
        Loop
    End Sub

    ''' <summary>
    ''' Plain grid of tiles t.X by t.Y with joint m.X across and m.Y up, laid row by row from p0
    ''' until past p9. Starting cv(2) at p0.x - m.X puts the first tile exactly on p0.x. Example: t
    ''' 100 by 100, m 2 and p0.x 0 give tiles starting at 0, 102 and 204, with rows 102 apart.
    ''' </summary>
    Private Sub Tile_TOOSHI(ByRef d As Short, ByRef p0 As Cad.Vector, ByRef p9 As Cad.Vector, ByRef t As PVector, ByRef m As PVector, ByVal g As System.Drawing.Graphics)
        '//---------------------------------------------------------------------------
        Dim i As Short
        Dim cv(4) As Cad.Vector

        i = 0
        VectorSet(cv(2), p0.x - m.X, p0.y, 0)
        Do
            System.Windows.Forms.Application.DoEvents()
            If status = 0 Then Exit Do
            VectorSet(cv(1), cv(2).x + m.X, cv(2).y, 0)
            VectorSet(cv(2), cv(1).x + t.X, cv(1).y, 0)
            VectorSet(cv(3), cv(2).x, cv(2).y + t.Y, 0)
            VectorSet(cv(4), cv(1).x, cv(3).y, 0)
            Draw_Rectangle(d, cv, g)
            ' The last tile of a row may overrun p9.x; ToCad_Click later cuts such tiles back to
            ' the picked shape.
            If cv(3).x + m.X >= p9.x Then
                i = i + 1
                VectorSet(cv(2), p0.x - m.X, p0.y + (t.Y + m.Y) * i, 0)
            End If
        Loop Until cv(2).y + m.Y >= p9.y
    End Sub

    ''' <summary>
    ''' Running bond: like Tile_TOOSHI, except every odd row opens with a tile t.X/2 - m.X/2 wide,
    ''' so the following full tiles start half a pitch along. Example: t.X 100 and m.X 2 give a
    ''' 49-wide half tile, and the next tile starts at 51, half of the 102 pitch.
    ''' </summary>
    Private Sub Tile_YABURE(ByRef d As Short, ByRef p0 As Cad.Vector, ByRef p9 As Cad.Vector, ByRef t As PVector, ByRef m As PVector, ByVal g As System.Drawing.Graphics)
        '//---------------------------------------------------------------------------
        Dim i As Short
        Dim cv(4) As Cad.Vector

        i = 0
        VectorSet(cv(2), p0.x - m.X, p0.y, 0)
        Do
            System.Windows.Forms.Application.DoEvents()
            If status = 0 Then Exit Do
            VectorSet(cv(1), cv(2).x + m.X, cv(2).y, 0)
            VectorSet(cv(2), cv(1).x + t.X, cv(1).y, 0)
            VectorSet(cv(3), cv(2).x, cv(2).y + t.Y, 0)
            VectorSet(cv(4), cv(1).x, cv(3).y, 0)
            Draw_Rectangle(d, cv, g)
            If cv(3).x + m.X >= p9.x Then
                If cv(3).y + m.Y >= p9.y Then Exit Do
                i = i + 1
                VectorSet(cv(2), p0.x - m.X, p0.y + (t.Y + m.Y) * i, 0)
                ' A nonzero i - Int(i / 2) * 2 marks an odd row; cv(2) is left on the half tile's
                ' right edge, so the row carries on after it.
                If (i - Int(i / 2) * 2) Then
                    VectorSet(cv(1), cv(2).x + m.X, cv(2).y, 0)
                    VectorSet(cv(2), cv(1).x + t.X / 2 - m.X / 2, cv(1).y, 0)
                    VectorSet(cv(3), cv(2).x, cv(2).y + t.Y, 0)
                    VectorSet(cv(4), cv(1).x, cv(3).y, 0)
                    Draw_Rectangle(d, cv, g)
                End If
            End If
        Loop Until cv(2).y + m.Y >= p9.y
    End Sub

    ''' <summary>
    ''' Lays pairs of 45°-rotated rectangles: each pass draws one with sides t.Y then t.X and, one
    ''' joint further along, one with sides t.X then t.Y, so neighbours alternate direction. t and m
    ''' are scaled by cos45° first, so steps along the diagonals become equal x and y offsets; both
    ''' are ByRef and stay scaled for the caller. Rows step by 2·(t.Y + m.Y) in y.
    ''' </summary>
    Private Sub Tile_YAHAZUBARI(ByRef d As Short, ByRef p0 As Cad.Vector, ByRef p9 As Cad.Vector, ByRef t As PVector, ByRef m As PVector, ByVal g As System.Drawing.Graphics)
        '//---------------------------------------------------------------------------
        Dim i As Short
        Dim cv(4) As Cad.Vector

        i = 0
        PVectorSet(t, t.X * Math.Cos(45 * Math.PI / 180), t.Y * Math.Cos(45 * Math.PI / 180))
        PVectorSet(m, m.X * Math.Cos(45 * Math.PI / 180), m.Y * Math.Cos(45 * Math.PI / 180))
        VectorSet(cv(2), p0.x + t.Y - m.X, p0.y - t.Y - m.Y, 0)
        Do
            System.Windows.Forms.Application.DoEvents()
            If status = 0 Then Exit Do
            VectorSet(cv(1), cv(2).x - t.Y + t.X + m.X, cv(2).y + t.Y + t.X + m.Y, 0)
            VectorSet(cv(2), cv(1).x + t.Y, cv(1).y - t.Y, 0)
            VectorSet(cv(3), cv(2).x - t.X, cv(2).y - t.X, 0)
            VectorSet(cv(4), cv(3).x - t.Y, cv(3).y + t.Y, 0)
            Draw_Rectangle(d, cv, g)
            VectorSet(cv(1), cv(2).x + m.X, cv(2).y - m.Y, 0)
            VectorSet(cv(2), cv(1).x + t.X, cv(1).y - t.X, 0)
            VectorSet(cv(3), cv(2).x - t.Y, cv(2).y - t.Y, 0)
            VectorSet(cv(4), cv(3).x - t.X, cv(3).y + t.X, 0)
            Draw_Rectangle(d, cv, g)
            ' A row ends when the second rectangle's cv(3) plus two joints reaches p9.x, and
            ' drawing ends once that rectangle's cv(4) is within 2·m.Y of p9.y.
            If cv(3).x + 2 * m.X >= p9.x Then
                i = i + 1
                VectorSet(cv(2), p0.x + t.Y - m.X, p0.y + 2 * i * (t.Y + m.Y) - t.Y - m.Y, 0)
                If cv(4).y + 2 * m.Y >= p9.y Then Exit Do
            End If
        Loop
    End Sub

    ''' <summary>
    ''' Both radio buttons raise CheckedChanged when the choice moves, so only the newly checked one
    ''' rebuilds. UnRedraw stays 1 through the list and size changes so the selection events they
    ''' raise do not repaint, and one refresh follows at the end.
    ''' </summary>
    Private Sub TileEx_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TileEx.CheckedChanged
        If eventSender.Checked Then
            UnRedraw = 1
            ChangeTileType()
            UnRedraw = 1
            ChangeTileSize()
            Select Case MejiType.SelectedIndex
                Case SIHAN
                    UnRedraw = 1
                    TileSizeYoko.Text = TileSizeTate.Text
                    UnRedraw = 1
                    MejiSizeYoko.Text = MejiSizeTate.Text
                Case YAHAZUBARI
                    UnRedraw = 1
                    MejiSizeYoko.Text = MejiSizeTate.Text
            End Select
            UnRedraw = 0
            Sample.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' Interior counterpart of TileEx_CheckedChanged, with the same UnRedraw guarding.
    ''' </summary>
    Private Sub TileIn_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TileIn.CheckedChanged
        If eventSender.Checked Then
            UnRedraw = 1
            ChangeTileType()
            UnRedraw = 1
            ChangeTileSize()
            Select Case MejiType.SelectedIndex
                Case SIHAN
                    UnRedraw = 1
                    TileSizeYoko.Text = TileSizeTate.Text
                    UnRedraw = 1
                    MejiSizeYoko.Text = MejiSizeTate.Text
                Case YAHAZUBARI
                    UnRedraw = 1
                    MejiSizeYoko.Text = MejiSizeTate.Text
            End Select
            UnRedraw = 0
            Sample.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' Stores the value for the change test and for restoring after an invalid entry.
    ''' </summary>
    Private Sub TileSizeTate_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TileSizeTate.Enter
        Dim length As Short

        TileSizeTateOld = Val(Trim(TileSizeTate.Text))
        length = Len(Trim(TileSizeTate.Text))

        With TileSizeTate
            .SelectionStart = 0
            .SelectionLength = length
        End With
    End Sub

    ''' <summary>
    ''' Unlike the joint boxes, Enter runs the Leave handler only when the value has changed since
    ''' entry.
    ''' </summary>
    Private Sub TileSizeTate_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles TileSizeTate.KeyPress
        Dim KeyAscii As Short

        KeyAscii = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 And (TileSizeTateOld <> Val(Trim(TileSizeTate.Text))) Then TileSizeTate_Leave(TileSizeTate, New System.EventArgs())
        Dravarel.MgFuncs.MgCommon.AllowPositiveReal(TileSizeTate, KeyAscii)
        If KeyAscii = 8 Or (KeyAscii >= 48 And KeyAscii <= 57) Then
            UnRedraw = 1
            SetTileStyleFree()
            UnRedraw = 0
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' A zero or unreadable size is rejected: a message is shown, the stored value is put back, and
    ''' focus returns to the box with its text selected again. For SIHAN, the horizontal size
    ''' follows the vertical one.
    ''' </summary>
    Private Sub TileSizeTate_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TileSizeTate.Leave
        If Val(TileSizeTate.Text) = 0 Or TileSizeTate.Text = "" Then
            ifuncAppActivate()
            MessageBox.Show("入力値が誤っています。", Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Hand)
            TileSizeTate.Text = TileSizeTateOld
            TileSizeTate.Focus()
            TileSizeTate_Enter(TileSizeTate, New System.EventArgs())
        Else
            If MejiType.SelectedIndex = SIHAN Then
                TileSizeYoko.Text = TileSizeTate.Text
            End If
            If TileSizeTateOld <> Val(TileSizeTate.Text) Then
                Sample.Refresh()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same role as TileSizeTate_Enter, for the horizontal size.
    ''' </summary>
    Private Sub TileSizeYoko_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TileSizeYoko.Enter
        Dim length As Short

        TileSizeYokoOld = Val(Trim(TileSizeYoko.Text))
        length = Len(Trim(TileSizeYoko.Text))

        With TileSizeYoko
            .SelectionStart = 0
            .SelectionLength = length
        End With
    End Sub
    Private Sub TileSizeYoko_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles TileSizeYoko.KeyPress
        Dim KeyAscii As Short

        KeyAscii = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 And (TileSizeYokoOld <> Val(Trim(TileSizeYoko.Text))) Then TileSizeYoko_Leave(TileSizeYoko, New System.EventArgs())
        Dravarel.MgFuncs.MgCommon.AllowPositiveReal(TileSizeYoko, KeyAscii)
        If KeyAscii = 8 Or (KeyAscii >= 48 And KeyAscii <= 57) Then
            UnRedraw = 1
            SetTileStyleFree()
            UnRedraw = 0
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Same validation as TileSizeTate_Leave, without the SIHAN copy because this box is disabled
    ''' for SIHAN.
    ''' </summary>
    Private Sub TileSizeYoko_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TileSizeYoko.Leave
        If Val(TileSizeYoko.Text) = 0 Or TileSizeYoko.Text = "" Then
            ifuncAppActivate()
            MessageBox.Show("入力値が誤っています。", Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Hand)
            TileSizeYoko.Text = TileSizeYokoOld
            TileSizeYoko.Focus()
            TileSizeYoko_Enter(TileSizeYoko, New System.EventArgs())
        Else
            If TileSizeYokoOld <> Val(TileSizeYoko.Text) Then
                Sample.Refresh()
            End If
        End If
    End Sub

    Private Sub TileType_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TileType.SelectedIndexChanged
        ' A preset writes its sizes, renames the object and redraws. The free entry leaves the
        ' typed sizes as they are. Mono's list raises this with no entry while ChangeTileType
        ' empties it (Windows does not); there is nothing to show then.
        If TileType.SelectedIndex < 0 Then Exit Sub
        ChangeTileSize()
        SetObjectName()
        Sample.Refresh()
    End Sub

    ''' <summary>
    ''' Lays tiles into the CAD drawing. It starts a conversion, has the user pick a closed
    ''' primitive and a base point, generates outlines over the primitive's extent through
    ''' Display_Tile in D_SEG mode, clips them to the primitive and writes them out. Every exit
    ''' after ConvStart goes through ENDPROC, which restores selection, units, line style and undo
    ''' and stops the conversion. The form is disabled during the picks and re-enabled with Cancel
    ''' active during generation.
    ''' </summary>
    Private Sub ToCad_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ToCad.Click
        Dim sParam As String = String.Empty
        Dim CurDelimit As Integer
        Dim LineStyle As String = String.Empty
        Dim PriBlock As Block2D
        Dim TileSegs As New List(Of Block2D)
        Dim p0, p1, center, curpos As Cad.Vector
        Dim u As Integer
        Dim snapd As Snapped
        Dim prompt As String

        ' ObjNum and PrimNum restart so ChangeObject and the cancel clean-up see only this run's
        ' objects.
        ObjNum = 0
        PrimNum = 0
        ToCad.Enabled = False
        Me.Enabled = False
        status = 1

        Try
            Dravarel.MgFuncs.MgSession.ConvStart()
        Catch eX As Exception
            Me.Enabled = True
            ifuncAppActivate()
            MessageBox.Show("MicroGDSを初期化できません。" & vbCrLf & eX.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Hand)
            ToCad.Enabled = True
            Cancel.Enabled = False
            Exit Sub
        End Try
        UndoDisable()
		'//--------------------------------------
		'// 全てを選択解除
		'// 線形を記憶
		'// 線形を設定
		'//--------------------------------------
        DeselectAll()
        ' The current style is kept in LineStyle so ENDPROC can put it back after drawing with the
        ' chosen style.
        Cad.GetSetLineStyle(LineStyle)
        Cad.SetLineStyle(cboLStyle.Text)
        Try
            Cad.GetSetWndName(sParam)
        Catch eX As Exception
            Me.Enabled = True
            ifuncAppActivate()
            MessageBox.Show("ウィンドウが設定されていません。" & vbCrLf & eX.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Hand)
            GoTo ENDPROC
        End Try
        '//--------------------------------------
        '// 線・文字のスタイルを取り込みパラメータを設定する
        '//--------------------------------------
        If Not (Dravarel.MgFuncs.MgCommon.ifuncCheckStyle()) Then
            Me.Enabled = True
            ifuncAppActivate()
            MessageBox.Show("線・文字スタイルの取り込みに失敗しました。", Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Hand)
            GoTo ENDPROC
        End If
        UndoDisable()
        '//--------------------------------------
        '// Get the current units.
        '// Set the required units.
        '//--------------------------------------
        u = Cad.GetSetUnits(unit)
        Cad.SetUnits("mm", u)
        ' GetArg is retried until it returns without an exception; a quit, data or error result
        ' then leaves through ENDPROC.
        Do
            Try
                prompt = String.Empty
                snapd = Cad.GetArg(curpos, prompt, "タイルを割り付ける閉じたプリミティブを指示してください。", Snap.iELE)
            Catch
                Continue Do
            End Try
            Exit Do
        Loop
        If snapd = Snapped.iQUIT Or snapd = Snapped.iDATA Or snapd = Snapped.iERROR Then
            status = 1
            DeselectAll()
            GoTo ENDPROC
        End If
        '//--------------------------------------
        '// タイルを割り付けるプリミティブを選択する
        '// プリミティブを取り出す
        '// プリミティブのサイズを読み取る
        '//--------------------------------------
        Cad.SelectPrim()
        Cad.SelectAdd()
        ' The sorted extent becomes the fill box, and PriBlock is the outline used later for
        ' clipping.
        IfxGetCurPriExtent(p0.x, p0.y, p1.x, p1.y)
        Try
            PriBlock = ifuncPrimToBlock()
        Catch eX As Exception
            ifuncAppActivate()
            MessageBox.Show(eX.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Hand)
            Err.Clear()
            GoTo ENDPROC
        End Try
        prompt = String.Empty
        Try
            ' Unlike the first pick, an exception here counts as an error and ends the command.
            snapd = Cad.GetArg(cvTilePos, prompt, "タイルを割り付ける基準点を指示してください。", Snap.iAUTO)
        Catch
            snapd = Snapped.iERROR
        End Try
        If snapd = Snapped.iQUIT Or snapd = Snapped.iDATA Or snapd = Snapped.iERROR Then
            status = 1
            DeselectAll()
            GoTo ENDPROC
        End If
        ' The name is read after the picks, so edits made to it before clicking are used for the
        ' objects.
        ObjectName = ObjNam.Text

        Me.Enabled = True
        ToCad.Enabled = False
        Cancel.Enabled = True
        ifuncAppActivate()
        '//--------------------------------------
        '// 共通リストの初期化
        '//--------------------------------------
        TileSeg.Clear()
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        ' p0 and p1 are passed ByRef, so for YAHAZUBARI they come back widened.
        Call Display_Tile(D_SEG, p0, p1, cvTilePos, Nothing)
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        '//--------------------------------------
        '// プリミティブの外にはみ出た部分をカットして
        '// 元の形状をトレース
        '//--------------------------------------
        If TileSeg.Count > 0 And (Not status = 0) Then

            Dim ply As New Polygon2D(PriBlock)

            ' Each outline is copied, cut to the part inside the picked polygon and stored back.
            ' If clipping throws, the slot becomes Nothing and is skipped when writing.
            For index As Integer = 0 To TileSeg.Count - 1
                Dim tblk As Block2D
                Try
                    tblk = New Block2D(TileSeg.Item(index))
                    ply.SnipDeleteOutside(tblk)
                    tblk.Normalize()
                    TileSeg.Item(index) = tblk
                Catch
                    TileSeg.Item(index) = Nothing
                End Try
            Next
            CurDelimit = 0
            center.z = 0
            For index As Integer = 0 To TileSeg.Count - 1
                System.Windows.Forms.Application.DoEvents()
                If status = 0 Then
                    Exit For
                End If

                ' Outlines go into CAD objects of at most 4096 each, with a new object opening at
                ' index 0, 4096, 8192 and so on. Example: 10000 outlines give three objects
                ' holding 4096, 4096 and 1808.
                If index Mod 4096 = 0 Then
                    ChangeObject()
                End If

                If TileSeg.Item(index) IsNot Nothing Then
                    GeomMGDS.BlockToPrimitives(TileSeg.Item(index))
                End If

            Next
        End If
        If TileSeg.Count > 0 Then
            TileSeg.Clear()
        End If
        '//--------------------------------------
        '// 中止のときは、作られたオブジェクトを取り消す
        '//--------------------------------------
        If status = 0 Then
            For col As Integer = 1 To ObjNum
                SelectObject()
                CurObject(ObjLinkNum(col).llink, ObjLinkNum(col).vlink)
                SelectAdd()
                DeleteSelection()
            Next
            status = 1
        End If
' Shared exit for success, cancel and the error branches above; it undoes every state change made
' after ConvStart.
ENDPROC:
        SelectPrim()
        If unit <> "" Then
            Cad.SetUnits(unit, u)
        End If
        DeselectAll()
        Cad.SetLineStyle(LineStyle)
        UndoEnable()

        Dravarel.MgFuncs.MgSession.ConvStop()

        Me.Enabled = True
        ifuncAppActivate()
		ToCad.Enabled = True
		Cancel.Enabled = False
    End Sub


    ''' <summary>
    ''' Brings the form to the front after CAD interaction; any exception from Activate is ignored.
    ''' </summary>
    Private Sub ifuncAppActivate()
        Try
            Activate()
        Catch
        End Try
    End Sub

End Class
