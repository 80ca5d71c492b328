Imports System.Drawing
Imports Dravarel.MGDS
Imports Ifxlib.Geometry

''' <summary>Tile's jobs through frmMain on the CAD stand-in, then the rules they rest on.</summary>
Public Class TileTests

    Private Shared Function Open() As frmMain
        ' The drawing and picks file are written only once per process, so all tests share one
        ' drawing that grows with each run.
        Stand.Start()
        Dim f As New frmMain
        f.Show()
        ' Messages posted while the form came up are handled before the test inspects it.
        Application.DoEvents()
        Return f
    End Function

    Private Shared Sub Close(f As frmMain)
        ' A form the tool already closed itself is left alone.
        If Not f.IsDisposed Then f.Close() : f.Dispose()
    End Sub

    ''' <summary>Presses 作図 with the two picks queued; the TILE objects the run added.</summary>
    Private Shared Function Draw(f As frmMain, ParamArray picks() As String) As List(Of (Link As Integer, Name As String, Prims As List(Of List(Of Cad.Vector))))
        ' Picks are queued before the click because the run reads them while it is working.
        Stand.Picks(picks)
        ' Links already present, such as the three outlines and tiles from earlier tests in the
        ' same drawing, are recorded so that only this run's objects are returned.
        Dim before = Stand.Links()
        f.ToCad.PerformClick()
        Return Stand.Drawn().Where(Function(o) o.Name.StartsWith("TILE:") AndAlso Not before.Contains(o.Link)).ToList()
    End Function

    Private Shared Function Preview(f As frmMain) As Bitmap
        ' The preview is painted onto an off-screen bitmap by passing Sample and paint arguments
        ' covering the whole bitmap to Sample_Paint.
        Dim bmp As New Bitmap(f.Sample.Width, f.Sample.Height)
        Using g = Graphics.FromImage(bmp)
            Invoke(f, "Sample_Paint", f.Sample, New PaintEventArgs(g, New Rectangle(Point.Empty, bmp.Size)))
        End Using
        Return bmp
    End Function

    Private Shared Function Dark(b As Bitmap) As Integer
        Dim n = 0
        For x = 0 To b.Width - 1
            For y = 0 To b.Height - 1
                ' A new Bitmap starts transparent black (R = 0), so pixels Sample_Paint never
                ' touches count as dark too; the tests only compare counts or require them to be
                ' above zero.
                If b.GetPixel(x, y).R < 128 Then n += 1
            Next
        Next
        Return n
    End Function

    <Fact>
    Public Sub StartConnectsAndListsTheLineStyles()
        Ui.Run(Sub()
                   Dim f = Open()
                   Try
                       Assert.True(f.Visible)
                       Assert.Contains("点線01", f.cboLStyle.Items.Cast(Of String)())
                       Assert.Equal("実線01", f.cboLStyle.Text)
                       Assert.Equal("TILE:100KAKU", f.ObjNam.Text)
                       ' The test expects the event link to carry this process's id as the session
                       ' id.
                       Assert.Equal(Process.GetCurrentProcess().Id, f.cadEvent.SessionID)
                   Finally
                       Close(f)
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub WithoutACadSessionTheToolSaysSoAndEnds()
        Ui.Run(Sub()
                   Stand.Start()
                   ' Without the drawing variable there is no session to reach. The form runs
                   ' under Application.Run, as in the program, so the test can see whether the
                   ' tool ends its own thread.
                   Environment.SetEnvironmentVariable("CADSTUB_DRAWING", Nothing)
                   Dim late = False
                   Dim f As New frmMain
                   ' If the tool hangs, the guard closes the form after 10 s and sets late, which
                   ' fails the test instead of blocking it.
                   Dim guard As New Timer With {.Interval = 10000}
                   AddHandler guard.Tick, Sub()
                                              late = True
                                              f.Close()
                                          End Sub
                   Try
                       Using d As New Dialogs
                           guard.Start()
                           Application.Run(f)    ' as the program runs it; ends when the tool ends its thread
                           Assert.Equal({"MicroGDSが起動されていません。"}, d.Messages)
                           Assert.False(late)
                       End Using
                   Finally
                       guard.Dispose()
                       ' The drawing variable is restored even on failure, so later tests still
                       ' reach the session.
                       Environment.SetEnvironmentVariable("CADSTUB_DRAWING", Stand.DrawingFile)
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub PreviewFollowsKindAndPattern()
        Ui.Run(Sub()
                   Dim f = Open()
                   Try
                       ' Exterior tiles default to the first kind: 108 by 60 with 8 joints.
                       f.TileEx.Checked = True
                       Assert.Equal(6, f.TileType.Items.Count)
                       Assert.Equal({"108.0", "60.0", "8.0", "8.0"}, {f.TileSizeTate.Text, f.TileSizeYoko.Text, f.MejiSizeTate.Text, f.MejiSizeYoko.Text})
                       Assert.Equal("TILE:KOGUCHI", f.ObjNam.Text)
                       Dim plain = Preview(f)
                       ' The square pattern disables the second size box and makes it follow the
                       ' first (108.0).
                       f.MejiType.SelectedIndex = 2    ' 四半: square tiles
                       Assert.False(f.TileSizeYoko.Enabled)
                       Assert.Equal("108.0", f.TileSizeYoko.Text)
                       Dim diamonds = Preview(f)
                       Assert.True(Dark(plain) > 0 AndAlso Dark(diamonds) > 0)
                       ' Changing the pattern must change the painted preview.
                       Assert.NotEqual(Dark(plain), Dark(diamonds))
                   Finally
                       Close(f)
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub DrawLaysTilesClippedToTheRectangle()
        Ui.Run(Sub()
                   Dim f = Open()
                   Try
                       ' 100mm角: 97.7 tiles with 2.3 joints from the base point (50, 30)
                       Dim objs = Draw(f, "point 500 -1", "point 50 30")
                       Assert.Equal("TILE:100KAKU", objs.Single().Name)
                       Dim tiles = objs.Single().Prims
                       ' With a period of 97.7 + 2.3 = 100 from x = 50, columns start at -50, 50,
                       ' …, 950, which gives 11 columns meeting 0..1000. Rows start at -70, 30, …,
                       ' 530, which gives 7 rows meeting 0..600.
                       Assert.Equal(11 * 7, tiles.Count)
                       Assert.All(tiles.SelectMany(Function(p) p), Sub(v) Assert.True(v.x >= -0.000001 AndAlso v.x <= 1000.000001 AndAlso v.y >= -0.000001 AndAlso v.y <= 600.000001))
                       ' Clipped tiles are compared through total area. Cover gives 47.7 + 9 ×
                       ' 97.7 + 50 = 977 across and 27.7 + 5 × 97.7 + 70 = 586.2 up, so the area
                       ' is 572717.4 to 3 places; Area is signed, so the tiles must run
                       ' counter-clockwise.
                       Assert.Equal(Cover(0, 1000, 50, 100, 97.7) * Cover(0, 600, 30, 100, 97.7), tiles.Sum(Function(p) Area(p)), 3)
                       ' The draw button must be usable again after the run.
                       Assert.True(f.ToCad.Enabled)
                   Finally
                       Close(f)
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub CancelDeletesWhatTheRunMade()
        Ui.Run(Sub()
                   Dim f = Open()
                   ' The 1 ms timer presses Cancel as soon as the run enables it. The 0.9 tiles
                   ' over the 70 × 70 square make a run of several thousand tiles, long enough to
                   ' be caught.
                   Dim clicker As New Timer With {.Interval = 1}
                   AddHandler clicker.Tick, Sub() If f.Cancel.Enabled Then f.Cancel.PerformClick()
                   Try
                       f.TileSizeTate.Text = "0.9" : f.TileSizeYoko.Text = "0.9" : f.MejiSizeTate.Text = "0.1" : f.MejiSizeYoko.Text = "0.1"
                       clicker.Start()
                       ' No new TILE object survives, so whatever the run had already created was
                       ' deleted.
                       Assert.Empty(Draw(f, "point 5035 -1", "point 5000 0"))
                       Assert.True(f.ToCad.Enabled)
                       Assert.False(f.Cancel.Enabled)
                   Finally
                       clicker.Dispose()
                       Close(f)
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub QuitAtThePickDrawsNothing()
        Ui.Run(Sub()
                   Dim f = Open()
                   Try
                       Using d As New Dialogs
                           ' Only "quit" is queued, so the run ends at its first pick, quietly and
                           ' without drawing.
                           Assert.Empty(Draw(f, "quit"))
                           Assert.Empty(d.Messages)
                       End Using
                       Assert.True(f.ToCad.Enabled)
                   Finally
                       Close(f)
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub ExitFromTheMenuAndWhenTheCadProgramCloses()
        Ui.Run(Sub()
                   Dim f = Open()
                   ' Exit from the menu must dispose the form.
                   f.mnuExit.PerformClick()
                   Application.DoEvents()
                   Assert.True(f.IsDisposed)
                   f = Open()
                   ' With the drawing variable cleared, the session looks gone. The loop pumps
                   ' messages every 20 ms for up to 5 s while waiting for the tool to close
                   ' itself.
                   Environment.SetEnvironmentVariable("CADSTUB_DRAWING", Nothing)
                   Try
                       Dim until = DateTime.Now.AddSeconds(5)
                       While Not f.IsDisposed AndAlso DateTime.Now < until
                           Application.DoEvents()
                           Threading.Thread.Sleep(20)
                       End While
                       Assert.True(f.IsDisposed)
                   Finally
                       ' The drawing variable is restored before later tests run.
                       Environment.SetEnvironmentVariable("CADSTUB_DRAWING", Stand.DrawingFile)
                       Close(f)
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub TileSizesFollowTheKind()
        Ui.Run(Sub()
                   Dim f = Open()
                   Try
                       ' Each tuple holds: exterior or interior, kind index, first size, second
                       ' size, joint for both boxes, and object-name suffix.
                       Dim kinds = {(True, 0, "108.0", "60.0", "8.0", "KOGUCHI"), (True, 1, "227.0", "30.0", "10.0", "BORDER"),
                                    (True, 2, "227.0", "60.0", "10.0", "2CHOU"), (True, 3, "227.0", "90.0", "10.0", "3CHOU"),
                                    (True, 4, "227.0", "120.0", "10.0", "4CHOU"), (False, 0, "73.2", "73.2", "1.8", "75KAKU"),
                                    (False, 1, "97.7", "97.7", "2.3", "100KAKU"), (False, 2, "148.0", "148.0", "2.0", "150KAKU")}
                       For Each k In kinds
                           If k.Item1 Then f.TileEx.Checked = True Else f.TileIn.Checked = True
                           f.TileType.SelectedIndex = k.Item2
                           Assert.Equal({k.Item3, k.Item4, k.Item5, k.Item5, "TILE:" & k.Item6},
                                        {f.TileSizeTate.Text, f.TileSizeYoko.Text, f.MejiSizeTate.Text, f.MejiSizeYoko.Text, f.ObjNam.Text})
                       Next
                       ' the free entry keeps what was typed
                       f.TileSizeTate.Text = "33.0"
                       ' For interior tiles, index 3 is the free entry. It keeps the typed 33.0
                       ' and names the object TILE:OTHER.
                       f.TileType.SelectedIndex = 3
                       Assert.Equal({"33.0", "TILE:OTHER"}, {f.TileSizeTate.Text, f.ObjNam.Text})
                   Finally
                       Close(f)
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub SizeBoxesTakeOnlyPositiveNumbers()
        Ui.Run(Sub()
                   Dim f = Open()
                   Try
                       ' The test expects a minus sign, a letter and a second decimal point to be
                       ' refused and a digit to be accepted.
                       Assert.False(Key(f, "TileSizeTate", "-"c))
                       Assert.False(Key(f, "MejiSizeYoko", "a"c))
                       f.TileSizeYoko.Text = "1.5"
                       Assert.False(Key(f, "TileSizeYoko", "."c))
                       Assert.True(Key(f, "TileSizeTate", "5"c))
                       ' Typing a size switches the kind list to its free entry.
                       Assert.Equal("・・・", f.TileType.Text)    ' a typed size is a free size
                       For Each wrong In {"", "abc", "0"}
                           Using d As New Dialogs
                               f.TileSizeTate.Text = "97.7"
                               ' Enter records 97.7 as the value to fall back on. An empty,
                               ' non-numeric or zero entry must then raise exactly one message on
                               ' Leave and bring 97.7 back.
                               Invoke(f, "TileSizeTate_Enter", Nothing, EventArgs.Empty)
                               f.TileSizeTate.Text = wrong
                               Invoke(f, "TileSizeTate_Leave", Nothing, EventArgs.Empty)
                               Assert.Equal({"入力値が誤っています。"}, d.Messages)
                               Assert.Equal("97.7", f.TileSizeTate.Text)
                           End Using
                       Next
                   Finally
                       Close(f)
                   End Try
               End Sub)
    End Sub

    ''' <summary>
    ''' Each joint pattern over a 1000 x 800 box with 二丁掛 (227 x 60, joints 10): the tiles have the
    ''' pattern's sizes, keep a joint apart and leave no point of the box farther than a joint from a tile.
    ''' </summary>
    <Fact>
    Public Sub JointPatternsLayTheirTilesAJointApart()
        Ui.Run(Sub()
                   Dim f = Open()
                   Try
                       f.TileEx.Checked = True
                       f.TileType.SelectedIndex = 2
                       ' The expected sizes per pattern are listed largest first, as strings. A
                       ' half tile is (227 - 10) / 2 = 108.5 long, and 25 is (60 - 10) / 2.
                       Dim sides = {"60x227", "60x227 60x108.5", "227x227", "60x227", "60x227 25x227", "60x227 60x108.5", "60x227"}
                       For pattern = 0 To 6
                           f.MejiType.SelectedIndex = pattern
                           ' The square pattern left the second size at 227, so it is set back to
                           ' 60 for every other pattern.
                           If pattern <> 2 Then f.TileSizeYoko.Text = "60.0"    ' 四半 made it square
                           ' TileSeg is cleared so that only this call's tiles are collected.
                           TileSeg.Clear()
                           ' Display_Tile lays tiles over the box from (0, 0) to (1000, 800),
                           ' starting at the origin.
                           Invoke(f, "Display_Tile", CShort(2), New Cad.Vector(0, 0, 0), New Cad.Vector(1000, 800, 0), New Cad.Vector(0, 0, 0), Nothing)
                           ' Each tile must be a single path, taken as its polygon.
                           Dim tiles = TileSeg.Select(Function(b) b.Paths.Single().Points).ToList()
                           Assert.Equal(sides(pattern), String.Join(" ", tiles.Select(AddressOf Size).Distinct().OrderByDescending(Function(s) s)))
                           For i = 0 To tiles.Count - 1
                               For j = i + 1 To tiles.Count - 1
                                   ' Every pair of tiles is checked, so the joint must hold
                                   ' between all tiles and not only neighbours.
                                   Assert.True(Gap(tiles(i), tiles(j)) >= 10 - 0.000001, $"pattern {pattern}: tiles {i} and {j} closer than a joint")
                               Next
                           Next
                           ' The grid samples the box every 20 units, from 10 to 990 across and 10
                           ' to 790 up.
                           For x = 10 To 990 Step 20
                               For y = 10 To 790 Step 20
                                   Dim p As New Vector2D(x, y)
                                   ' The point is wrapped as a one-point polygon. Inside never
                                   ' finds a polygon inside it, and its only edge has zero length,
                                   ' so Gap reduces to the point's distance to the tile, or 0 when
                                   ' the point lies within the tile.
                                   Assert.True(tiles.Min(Function(t) Gap({p}.ToList(), t)) <= 10.000001, $"pattern {pattern}: ({x}, {y}) is far from every tile")
                               Next
                           Next
                       Next
                   Finally
                       Close(f)
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub TilesAreClippedToAnLShapedOutline()
        Ui.Run(Sub()
                   Dim f = Open()
                   Try
                       ' 100mm角 from (2030, 40) over the L: 2000..3000 x 0..300 and 2000..2500 x 300..600
                       Dim tiles = Draw(f, "point 2500 -1", "point 2030 40").Single().Prims
                       ' Each vertex must fall either in the lower bar (x up to 3000, y up to 300)
                       ' or in the upper left part (x up to 2500, y up to 600).
                       Assert.All(tiles.SelectMany(Function(p) p), Sub(v) Assert.True(v.x >= 1999.999999 AndAlso v.y >= -0.000001 AndAlso
                                                                                       (v.x <= 3000.000001 AndAlso v.y <= 300.000001 OrElse v.x <= 2500.000001 AndAlso v.y <= 600.000001)))
                       ' The L is split into two rectangles, and each rectangle's area is a
                       ' product of per-axis cover from the base point (2030, 40).
                       Dim expected = Cover(2000, 3000, 2030, 100, 97.7) * Cover(0, 300, 40, 100, 97.7) + Cover(2000, 2500, 2030, 100, 97.7) * Cover(300, 600, 40, 100, 97.7)
                       Assert.Equal(expected, tiles.Sum(Function(p) Area(p)), 3)
                   Finally
                       Close(f)
                   End Try
               End Sub)
    End Sub

    <Fact>
    Public Sub EveryObjectHoldsAtMost4096Tiles()
        Ui.Run(Sub()
                   Dim f = Open()
                   Try
                       f.TileSizeTate.Text = "0.9" : f.TileSizeYoko.Text = "0.9" : f.MejiSizeTate.Text = "0.1" : f.MejiSizeYoko.Text = "0.1"
                       ' A 0.9 tile plus a 0.1 joint gives a period of 1, so about 70 × 70 tiles
                       ' fall on the square. The first object fills up at 4096 and the rest go
                       ' into a second object.
                       Dim objs = Draw(f, "point 5035 -1", "point 5000 0")
                       Assert.Equal(2, objs.Count)
                       Assert.Equal(4096, objs(0).Prims.Count)
                       ' The second object holds 70² - 4096 = 804 to 71² - 4096 = 945 tiles, since
                       ' partial tiles at the edges may add a row and a column.
                       Assert.InRange(objs(1).Prims.Count, 70 * 70 - 4096, 71 * 71 - 4096)
                   Finally
                       Close(f)
                   End Try
               End Sub)
    End Sub

    ''' <summary>A rectangle's sides, shorter first, as "60x227".</summary>
    Private Shared Function Size(p As List(Of Vector2D)) As String
        ' Only the first three vertices are used, and rounding to 3 places makes a side like 108.5
        ' print without noise.
        Dim a = Math.Round(Dist(p(0), p(1)), 3), b = Math.Round(Dist(p(1), p(2)), 3)
        Return $"{Math.Min(a, b)}x{Math.Max(a, b)}"
    End Function

    Private Shared Function Dist(a As Vector2D, b As Vector2D) As Double
        Return Math.Sqrt((a.X - b.X) ^ 2 + (a.Y - b.Y) ^ 2)
    End Function

    Private Shared Function Cross(a As Vector2D, b As Vector2D, c As Vector2D) As Double
        Return (b.X - a.X) * (c.Y - a.Y) - (b.Y - a.Y) * (c.X - a.X)
    End Function

    Private Shared Function SegDist(p As Vector2D, a As Vector2D, b As Vector2D) As Double
        Dim l = (b.X - a.X) ^ 2 + (b.Y - a.Y) ^ 2
        ' The projection parameter is clamped to [0, 1] so the nearest point stays on the segment.
        ' A zero-length segment uses t = 0, which is the distance to a.
        Dim t = If(l > 0, Math.Max(0, Math.Min(1, ((p.X - a.X) * (b.X - a.X) + (p.Y - a.Y) * (b.Y - a.Y)) / l)), 0)
        Return Dist(p, New Vector2D(a.X + t * (b.X - a.X), a.Y + t * (b.Y - a.Y)))
    End Function

    ''' <summary>Distance between two convex counter-clockwise polygons (a single point is one too); 0 when they meet.</summary>
    Private Shared Function Gap(a As List(Of Vector2D), b As List(Of Vector2D)) As Double
        ' If either polygon holds a vertex of the other, they overlap and the gap is 0.
        If a.Any(Function(p) Inside(p, b)) OrElse b.Any(Function(p) Inside(p, a)) Then Return 0
        Dim d = Double.MaxValue
        For i = 0 To a.Count - 1
            For j = 0 To b.Count - 1
                Dim a1 = a(i), a2 = a((i + 1) Mod a.Count), b1 = b(j), b2 = b((j + 1) Mod b.Count)
                ' The segments cross properly when each one's end points lie strictly on opposite
                ' sides of the other.
                If Cross(a1, a2, b1) * Cross(a1, a2, b2) < 0 AndAlso Cross(b1, b2, a1) * Cross(b1, b2, a2) < 0 Then Return 0
                ' For segments that do not cross, the nearest pair always involves an end point,
                ' so four point-to-segment distances are enough.
                d = Math.Min(d, Math.Min(Math.Min(SegDist(a1, b1, b2), SegDist(a2, b1, b2)), Math.Min(SegDist(b1, a1, a2), SegDist(b2, a1, a2))))
            Next
        Next
        Return d
    End Function

    Private Shared Function Inside(p As Vector2D, poly As List(Of Vector2D)) As Boolean
        ' With fewer than three points there is no area, so nothing lies inside.
        If poly.Count < 3 Then Return False
        For i = 0 To poly.Count - 1
            ' The point must be strictly left of every edge, which assumes counter-clockwise
            ' order. A point on an edge counts as outside and is caught by the segment distances
            ' as 0.
            If Cross(poly(i), poly((i + 1) Mod poly.Count), p) <= 0.000001 Then Return False
        Next
        Return True
    End Function
End Class
