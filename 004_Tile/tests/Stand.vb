Imports Dravarel.MGDS

''' <summary>
''' The CAD stand-in under the tests, set up as a user starts Tile: a drawing ($CADSTUB_DRAWING)
''' with the styles Tile needs (its DefStyle.man is looked for beside the test runner, so none is
''' found), a window and three closed outlines on one shown layer, and a picks file ($CADSTUB_PICKS)
''' that each run appends its picks to. The session keeps its drawing in memory and writes it back
''' when a conversation stops; Drawn reads that file.
''' </summary>
Friend Module Stand
    Public ReadOnly Dir As String = Path.Combine(Path.GetTempPath(), "tile-tests-" & Process.GetCurrentProcess().Id)
    Public ReadOnly DrawingFile As String = Path.Combine(Dir, "tiles.man")
    Private ReadOnly PicksFile As String = Path.Combine(Dir, "tiles.picks")

    ''' <summary>The 1000 x 600 rectangle, the L (2000..3000 x 0..300 with 2000..2500 x 300..600) and the 70 x 70 square.</summary>
    Public Sub Start()
        If File.Exists(DrawingFile) Then Return
        Directory.CreateDirectory(Dir)
        File.WriteAllText(DrawingFile, String.Join(vbLf,
            "lstyle 実線01", "lstyle 点線01", "lstyle 片矢印線01", "lstyle BLANK", "lstyle 一点鎖線01", "lstyle FABT50", "lstyle MASK", "lstyle ポイント01",
            "cstyle 明朝35", "cstyle 明朝50", "cstyle ゴシック25", "cstyle ゴシック50", "window 2 平面", "units 1 mm", "phase 1 1 1 0 壁", "layer 1 壁",
            "object 1 矩形", "prim 実線01", "pt 0 0 0", "pt 1000 0 0", "pt 1000 600 0", "pt 0 600 0", "pt 0 0 0",
            "object 2 L", "prim 実線01", "pt 2000 0 0", "pt 3000 0 0", "pt 3000 300 0", "pt 2500 300 0", "pt 2500 600 0", "pt 2000 600 0", "pt 2000 0 0",
            "object 3 小矩形", "prim 実線01", "pt 5000 0 0", "pt 5070 0 0", "pt 5070 70 0", "pt 5000 70 0", "pt 5000 0 0", ""))
        File.WriteAllText(PicksFile, "")
        Environment.SetEnvironmentVariable("CADSTUB_DRAWING", DrawingFile)
        Environment.SetEnvironmentVariable("CADSTUB_PICKS", PicksFile)
    End Sub

    ''' <summary>Queues the next picks (each "point X Y" or "quit"), exactly as many as the run asks.</summary>
    Public Sub Picks(ParamArray lines() As String)
        File.AppendAllText(PicksFile, String.Join(vbLf, lines) & vbLf)
    End Sub

    ''' <summary>The objects of the written-out drawing: link, name and their primitives' points.</summary>
    Public Function Drawn() As List(Of (Link As Integer, Name As String, Prims As List(Of List(Of Cad.Vector))))
        Dim objs As New List(Of (Link As Integer, Name As String, Prims As List(Of List(Of Cad.Vector))))
        For Each line In File.ReadAllLines(DrawingFile)
            Dim w = line.Split(" "c)
            Select Case w(0)
                Case "object" : objs.Add((CInt(w(1)), w(2), New List(Of List(Of Cad.Vector))))
                Case "prim" : objs.Last().Prims.Add(New List(Of Cad.Vector))
                Case "pt" : objs.Last().Prims.Last().Add(New Cad.Vector(Val(w(1)), Val(w(2)), Val(w(3))))
            End Select
        Next
        Return objs
    End Function

    Public Function Links() As List(Of Integer)
        Return Drawn().Select(Function(o) o.Link).ToList()
    End Function

    ''' <summary>Signed area of a closed run of points.</summary>
    Public Function Area(p As List(Of Cad.Vector)) As Double
        Dim a As Double = 0
        For i = 0 To p.Count - 2
            a += p(i).x * p(i + 1).y - p(i + 1).x * p(i).y
        Next
        Return a / 2
    End Function

    ''' <summary>Length of [lo, hi] covered by tiles of width w laid every period from start.</summary>
    Public Function Cover(lo As Double, hi As Double, start As Double, period As Double, w As Double) As Double
        Dim s = start - Math.Ceiling((start - lo) / period) * period - period
        Dim c As Double = 0
        While s < hi
            c += Math.Max(0, Math.Min(hi, s + w) - Math.Max(lo, s))
            s += period
        End While
        Return c
    End Function
End Module
