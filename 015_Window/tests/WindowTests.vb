Imports Window.Dravarel.MgFuncs

''' <summary>
''' Window's jobs through frmMain's own code, on the CAD stand-in (stubs/cad): each test
''' gives the session a drawing and the user's picks, as README.md's start does.
''' </summary>
Public Class WindowTests
    ''' <summary>A plan window on one layer, with the line and character styles 作図 checks for.</summary>
    Private Shared ReadOnly Plan As String =
        String.Join(vbLf, From s In {"片矢印線01", "実線01", "BLANK", "一点鎖線01", "点線01", "FABT50", "MASK", "ポイント01"} Select "lstyle " & s) & vbLf &
        String.Join(vbLf, From s In {"明朝35", "明朝50", "ゴシック25", "ゴシック50"} Select "cstyle " & s) & vbLf &
        "window 2 平面" & vbLf & "units 0 mm" & vbLf & "phase 1 1 1 0 窓" & vbLf & "layer 1 窓" & vbLf
    ''' <summary>
    ''' xUnit makes a new class instance for each test, so each test gets its own folder for its
    ''' drawing, picks and files.
    ''' </summary>
    Private dir As String = Path.Combine(Path.GetTempPath(), "WindowTests-" & Guid.NewGuid().ToString("N"))
    ''' <summary>Answers the form's dialogs (made by Start, on the form's thread).</summary>
    Private dlg As Dialogs

    ''' <summary>Starts the form on a session holding drawing, with picks for its GetArg calls.</summary>
    Private Function Start(drawing As String, ParamArray picks() As String) As frmMain
        ' Show runs the form's Load, and DoEvents lets the messages that queued run before the
        ' test reads the form.
        Dim f = Prepare(drawing, picks)
        f.Show()
        Application.DoEvents()
        Return f
    End Function

    ''' <summary>
    ''' The session finds its drawing and picks through these two environment variables, so they are
    ''' set before the form is built. The drawing file also receives the form's writes, which
    ''' Drawing reads back.
    ''' </summary>
    Private Function Prepare(drawing As String, ParamArray picks() As String) As frmMain
        Directory.CreateDirectory(dir)
        File.WriteAllText(Path.Combine(dir, "d.man"), drawing)
        File.WriteAllLines(Path.Combine(dir, "p.picks"), picks)
        Environment.SetEnvironmentVariable("CADSTUB_DRAWING", Path.Combine(dir, "d.man"))
        Environment.SetEnvironmentVariable("CADSTUB_PICKS", Path.Combine(dir, "p.picks"))
        ' Made on the Ui thread, so the polling timer ticks in the same message loop as the form's
        ' modal dialogs and can answer them.
        dlg = New Dialogs()
        Dim f As New frmMain()
        ' The dialog answerer lives as long as the form and stops polling when the form is
        ' disposed.
        AddHandler f.Disposed, Sub() dlg.Dispose()
        Return f
    End Function

    Private Function Drawing() As String
        Return File.ReadAllText(Path.Combine(dir, "d.man"))
    End Function

    ''' <summary>
    ''' col and row are 1-based here; the DataGridView indexer takes the column first, both 0-based.
    ''' </summary>
    Private Shared Function Cell(f As frmMain, col As Integer, row As Integer) As String
        Return CStr(CType(Field(f, "_grid_rensou"), DataGridView)(col - 1, row - 1).Value)
    End Function

    ''' <summary>
    ''' Width and count are set before RenWnd is checked, so the ganged panes take these values.
    ''' </summary>
    Private Shared Sub Ganged(f As frmMain, n As Integer, width As String)
        f.WndWid.Text = width
        f.WndNo.Text = CStr(n)
        f.RenWnd.Checked = True
    End Sub

    ''' <summary>
    ''' Runs the box's Enter and Leave handlers around the edit, as a user tabbing in and out would,
    ''' so the form's Leave check handles the new text.
    ''' </summary>
    Private Shared Sub Leave(f As frmMain, box As String, text As String)
        Invoke(f, box & "_Enter", Nothing, EventArgs.Empty)
        CallByName(f, box, CallType.Get).Text = text
        Invoke(f, box & "_Leave", Nothing, EventArgs.Empty)
    End Sub

    <Fact>
    Public Sub StartConnectsAndDeclaresTheMnemonics()
        Run(Sub()
                Dim f = Start(Plan)
                Try
                    ' The session is ready once Load has run, and its id is this test process's
                    ' id.
                    Assert.True(MgSession.IsReady)
                    Assert.Equal(Process.GetCurrentProcess().Id, MgSession.SessionID)
                    Assert.Equal("WINDOW:SLI:1600:1250:PLAN", f.ObjNam.Text)
                    ' Each R* mnemonic, from R*WN through the pane keys R*W0 to R*W9, is declared
                    ' in the drawing when the form starts.
                    For Each m In {"R*WN", "R*WW", "R*WH", "R*JW", "R*JT", "R*HD", "R*W0", "R*W9"}
                        Assert.Contains("Name='" & m & "'", Drawing())
                    Next
                Finally
                    f.Close()
                End Try
            End Sub)
    End Sub

    <Fact>
    Public Sub PreviewFollowsTheChoices()
        Run(Sub()
                Dim f = Start(Plan)
                Try
                    f.RenWnd.Checked = True
                    ' Three panes of the default 1600 plus two mullions of 70 give 4940.
                    Assert.Equal("WINDOW:REN:4940:1250:PLAN", f.ObjNam.Text)
                    Assert.Equal("4940", Cell(f, 4, 2))
                    f.Elev.Checked = True
                    Assert.Equal("WINDOW:REN:4940:1250:ELEV", f.ObjNam.Text)
                    ' Four type clicks from SLI reach 片開, which shows the hinge buttons with the
                    ' right hinge checked.
                    For i = 1 To 4
                        Invoke(f, "WindType_Click", Nothing, EventArgs.Empty)
                    Next
                    Assert.Equal("片開", Cell(f, 1, 1))
                    Assert.True(f._OPenType_1.Checked AndAlso f._OPenType_1.Visible)
                    f._OPenType_0.Checked = True
                    Assert.Equal("左", CType(Field(f, "strOpenList"), String())(1))
                    ' Counts the pixel columns that hold any pixel below half brightness; more
                    ' than half of the width must be dark.
                    Using b As New Drawing.Bitmap(f.Display.Width, f.Display.Height)
                        f.Display.DrawToBitmap(b, New Drawing.Rectangle(0, 0, b.Width, b.Height))
                        Dim dark = Enumerable.Range(0, b.Width).Count(Function(x) Enumerable.Range(0, b.Height).Any(Function(y) b.GetPixel(x, y).GetBrightness() < 0.5))
                        Assert.True(dark > b.Width \ 2, "the elevation is drawn across the preview")
                    End Using
                Finally
                    f.Close()
                End Try
            End Sub)
    End Sub

    <Fact>
    Public Sub DrawMakesTheWindowObjectWithItsAttributes()
        Run(Sub()
                ' A start point and a second pick straight up in +y.
                Dim f = Start(Plan, "point 1000 500", "point 1000 1500")
                Try
                    f.ToCad.PerformClick()
                    Dim d = Drawing()
                    Assert.Contains("object 1 WINDOW:SLI:1600:1250:PLAN", d)
                    For Each a In {"R*WN 引違窓", "R*WW 1600", "R*WH 1250", "R*JW 70", "R*JT 30"}
                        Assert.Contains("att " & a & vbLf, d)
                    Next
                    ' Picked towards +y: the frame's far end (1660 along, 35 to the right) is at (1035, 2160).
                    Assert.Contains("pt 1035 2160 0", d)
                    ' After drawing, the form is enabled again and can read.
                    Assert.True(f.Enabled AndAlso f.FromCad.Enabled)
                    Assert.Empty(dlg.Messages)
                Finally
                    f.Close()
                End Try
            End Sub)
    End Sub

    <Fact>
    Public Sub ReadFillsTheFormFromThePickedWindow()
        ' A three-pane object: 3 × 800 + 2 × 70 = 2540, with height 1100, R*JW 100 and R*JT 40.
        Dim obj = "object 1 WINDOW:REN:2540:1100:PLAN" & vbLf & "att R*WN 3連窓" & vbLf & "att R*HD 70" & vbLf &
                  "att R*W0 左開 : 800" & vbLf & "att R*W1 固定 : 800" & vbLf & "att R*W2 引違 : 800" & vbLf &
                  "att R*WW 2540" & vbLf & "att R*WH 1100" & vbLf & "att R*JW 100" & vbLf & "att R*JT 40" & vbLf &
                  "prim 実線01" & vbLf & "pt 0 0 0" & vbLf & "pt 2600 0 0" & vbLf
        Run(Sub()
                Dim f = Start(Plan & obj, "point 1000 0")
                Try
                    f.FromCad.PerformClick()
                    Assert.True(f.RenWnd.Checked)
                    Assert.Equal("3", f.WndNo.Text)
                    Assert.Equal({"片開", "固定", "引違"}, {Cell(f, 1, 1), Cell(f, 2, 1), Cell(f, 3, 1)})
                    Assert.Equal("左", CType(Field(f, "strOpenList"), String())(1))
                    Assert.Equal("2540", Cell(f, 4, 2))
                    ' R*JT fills JambThick, R*JW fills JambDepth and R*HD fills Houdate.
                    Assert.Equal({"1100", "40", "100", "70"}, {f.WndHeight.Text, f.JambThick.Text, f.JambDepth.Text, f.Houdate.Text})
                    Assert.Equal("WINDOW:REN:2540:1100:PLAN", f.ObjNam.Text)
                Finally
                    f.Close()
                End Try
            End Sub)
    End Sub

    <Fact>
    Public Sub SaveAsThenOpenBringsTheSetBack()
        Run(Sub()
                Dim f = Start(Plan)
                Dim mwn = Path.Combine(dir, "set.mwn")
                Try
                    dlg.FileName = mwn
                    dlg.Answer = DialogResult.No
                    ' 2 × 900 + 70 = 1870.
                    Ganged(f, 2, "900")
                    f.mnuSaveAs_Click(Nothing, EventArgs.Empty)
                    Assert.Contains("Window Width2=900", File.ReadAllLines(mwn))
                    f.TanWnd.Checked = True
                    ' This height change, made after the save, is the one the open asks about;
                    ' answering No drops it, so the opened set brings back 1250.
                    f.WndHeight.Text = "700"
                    f.mnuOpen_Click(Nothing, EventArgs.Empty)
                    Assert.Single(dlg.Messages)   ' the unsaved change, not saved (No)
                    Assert.True(f.RenWnd.Checked)
                    Assert.Equal({"1250", "900", "1870"}, {f.WndHeight.Text, Cell(f, 2, 2), Cell(f, 3, 2)})
                    Assert.Equal("WINDOW:REN:1870:1250:PLAN", f.ObjNam.Text)
                Finally
                    f.Close()
                End Try
            End Sub)
    End Sub

    <Fact>
    Public Sub ExitEndsTheSession()
        Run(Sub()
                ' As the program runs: the form's message loop, ended by the menu's 終了.
                Dim f = Prepare(Plan)
                ' BeginInvoke delays the exit until Application.Run is pumping, so mnuExit_Click
                ' runs inside the loop as a menu click would.
                AddHandler f.Shown, Sub() f.BeginInvoke(New Action(Sub() f.mnuExit_Click(Nothing, EventArgs.Empty)))
                Assert.True(RunEnds(f))
            End Sub)
    End Sub
End Class
