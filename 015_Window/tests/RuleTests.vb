''' <summary>The rules Window's jobs rest on: object naming, the attribute write/read round trip,
''' the .mwn keys, ganged-window widths and the numeric boxes.</summary>
Partial Public Class WindowTests

    ''' <summary>
    ''' Clicks row 0 of the 1-based column col in the ganged grid, which makes that pane the one the
    ''' type and width boxes act on; the handler gets Nothing as its sender.
    ''' </summary>
    Private Shared Sub PickColumn(f As frmMain, col As Integer)
        Invoke(f, "grid_rensou_CellClick", Nothing, New DataGridViewCellEventArgs(col - 1, 0))
    End Sub

    ''' <summary>
    ''' Each WindType_Click moves the selected pane one step along the type cycle. The assertions
    ''' below show the cycle runs SLI, ROT, FIX, VSL, CAS and back to SLI, so four clicks from the
    ''' default SLI give CAS (片開) and two give FIX (固定).
    ''' </summary>
    Private Shared Sub NextType(f As frmMain, times As Integer)
        For i = 1 To times
            Invoke(f, "WindType_Click", Nothing, EventArgs.Empty)
        Next
    End Sub

    <Fact>
    Public Sub ObjectNameCarriesTypeWholeSizesAndView()
        ' A single 900 by 800 window object drawn from x 0 to x 900; the pick at point 400 0 lands
        ' on its line, so FromCad finds this object.
        Dim single900 = "object 1 WINDOW:FIX:900:800:PLAN" & vbLf & "att R*WN 固定窓" & vbLf & "att R*WW 900" & vbLf &
                        "att R*WH 800" & vbLf & "att R*JW 70" & vbLf & "prim 実線01" & vbLf & "pt 0 0 0" & vbLf & "pt 900 0 0" & vbLf
        Run(Sub()
                Dim f = Start(Plan & single900, "point 400 0")
                Try
                    ' 1250.9 shows as 1250 in the name, so only the height's whole part enters it,
                    ' while the width stays at the default 1600.
                    Leave(f, "WndHeight", "1250.9")
                    Assert.Equal("WINDOW:SLI:1600:1250:PLAN", f.ObjNam.Text)
                    Dim names As New List(Of String)
                    ' Five clicks walk the whole cycle once and end back on the starting SLI.
                    For i = 1 To 5
                        NextType(f, 1)
                        names.Add(f.ObjNam.Text.Split(":"c)(1))
                    Next
                    Assert.Equal({"ROT", "FIX", "VSL", "CAS", "SLI"}, names)
                    ' Once ganged, the name's type reads REN whatever the selected pane's type is,
                    ' and 4940 is 3 × 1600 plus two mullions of 70.
                    f.RenWnd.Checked = True
                    NextType(f, 1)
                    f.Elev.Checked = True
                    Assert.Equal("WINDOW:REN:4940:1250:ELEV", f.ObjNam.Text)
                    f.TanWnd.Checked = True
                    f.Plan.Checked = True
                    f.FromCad.PerformClick()   ' a single window read back names its own width
                    Assert.Equal("WINDOW:FIX:900:800:PLAN", f.ObjNam.Text)
                Finally
                    f.Close()
                End Try
            End Sub)
    End Sub

    <Fact>
    Public Sub GangedWindowAttributesReadBackAsWritten()
        Run(Sub()
                Dim f = Start(Plan, "point 0 0", "point 100 0", "point 40 0")
                Try
                    ' Expected total: 800 + 900 + 700 = 2400, plus two mullions of 70, gives the
                    ' 2540 written as R*WW.
                    Ganged(f, 3, "800")
                    ' From SLI, four clicks reach 片開, whose default right hinge is written as 右開.
                    PickColumn(f, 1) : NextType(f, 4)                          ' 片開, right hinge
                    ' Checking _OPenType_0 puts pane 2 on the left hinge, written as 左開.
                    PickColumn(f, 2) : NextType(f, 4) : f._OPenType_0.Checked = True : Leave(f, "WndWid", "900")
                    PickColumn(f, 3) : NextType(f, 2) : Leave(f, "WndWid", "700")  ' 固定
                    f.ToCad.PerformClick()
                    For Each a In {"R*WN 3連窓", "R*W0 右開 : 800", "R*W1 左開 : 900", "R*W2 固定 : 700", "R*HD 70", "R*WW 2540"}
                        Assert.Contains("att " & a & vbLf, Drawing())
                    Next
                    ' Unganging the form before the read shows that RenWnd is set again from the
                    ' object's data.
                    f.TanWnd.Checked = True
                    f.FromCad.PerformClick()
                    Assert.True(f.RenWnd.Checked)
                    ' Row 1 holds the pane types and row 2 their widths, with the ganged total in
                    ' the column after the last pane.
                    Assert.Equal({"片開", "片開", "固定", "2540"}, {Cell(f, 1, 1), Cell(f, 2, 1), Cell(f, 3, 1), Cell(f, 4, 2)})
                    ' strOpenList is indexed from 1 per pane, so Skip(1).Take(2) yields the hinges
                    ' of panes 1 and 2.
                    Assert.Equal({"右", "左"}, CType(Field(f, "strOpenList"), String()).Skip(1).Take(2))
                    Assert.Equal({"800", "900", "700"}, {Cell(f, 1, 2), Cell(f, 2, 2), Cell(f, 3, 2)})
                Finally
                    f.Close()
                End Try
            End Sub)
    End Sub

    <Fact>
    Public Sub ReadTotalsTheUnitsWithThePickedWindowsMullion()
        Run(Sub()
                Dim f = Start(Plan, "point 0 0", "point 100 0", "point 40 0", "point 0 2000", "point 100 2000")
                Try
                    ' Three panes of 800 with a mullion of 50 give 2400 + 2 × 50 = 2500 for R*WW.
                    Ganged(f, 3, "800")
                    Leave(f, "Houdate", "50")
                    f.ToCad.PerformClick()
                    ' With the form's mullion at 70 when reading, the read must take 50 from the
                    ' object's R*HD; using the form's value would total 2540 instead of 2500.
                    Leave(f, "Houdate", "70")
                    f.FromCad.PerformClick()
                    Assert.Equal({"50", "2500"}, {f.Houdate.Text, Cell(f, 4, 2)})
                    f.ToCad.PerformClick()   ' drawn again as read
                    ' The first draw and the redraw after the read each carry 2500, so exactly two
                    ' lines match.
                    Assert.Equal(2, Drawing().Split(CChar(vbLf)).Count(Function(l) l = "att R*WW 2500"))
                Finally
                    f.Close()
                End Try
            End Sub)
    End Sub

    <Fact>
    Public Sub ReadRefusesAnObjectWithoutWindowData()
        ' An object with no R* attributes, placed so the pick at 400 0 lands on it.
        Dim wall = "object 1 壁" & vbLf & "prim 実線01" & vbLf & "pt 0 0 0" & vbLf & "pt 900 0 0" & vbLf
        Run(Sub()
                Dim f = Start(Plan & wall, "point 400 0")
                Try
                    ' No declines the offer to pick again, so the read stops after the one
                    ' message.
                    dlg.Answer = DialogResult.No
                    f.FromCad.PerformClick()
                    Assert.Equal({"このオブジェクトは必要なデータを持っていません。" & vbCrLf & "再度窓を指示しますか？"}, dlg.Messages)
                    Assert.True(f.TanWnd.Checked AndAlso f.Enabled AndAlso f.ToCad.Enabled)
                    ' The refused object's 900 by 800 never reaches the form, which keeps its
                    ' defaults.
                    Assert.Equal("WINDOW:SLI:1600:1250:PLAN", f.ObjNam.Text)
                Finally
                    f.Close()
                End Try
            End Sub)
    End Sub

    <Fact>
    Public Sub ToolEndsWhenTheSessionEnds()
        Run(Sub()
                Dim f = Prepare(Plan)
                ' Clearing CADSTUB_DRAWING once the form is shown takes the session's drawing away
                ' while the loop runs; RunEnds gives False if the form still stands 5 s later.
                AddHandler f.Shown, Sub() Environment.SetEnvironmentVariable("CADSTUB_DRAWING", Nothing)
                Assert.True(RunEnds(f))   ' the event manager reports the session closed
            End Sub)
    End Sub

    <Fact>
    Public Sub MwnKeysFollowTheFormAndMissingOnesKeepItsValues()
        Run(Sub()
                Dim f = Start(Plan)
                Dim mwn = Path.Combine(dir, "one.mwn")
                Try
                    ' The file has no keys for jamb thickness or mullion; the values expected
                    ' below show JambThick at 0 and Houdate keeping the form's 70.
                    File.WriteAllLines(mwn, {"[Window Library]", "Object Name=x", "Window Number=1", "Window Type1=片開",
                                             "Hinge Position1=左", "Window Width1=850", "Window Height=1000", "Jamb Width=60"})
                    dlg.FileName = mwn
                    ' Dialogs puts mwn into the open dialog's file box and presses Open for it.
                    f.mnuOpen_Click(Nothing, EventArgs.Empty)
                    Assert.Equal("WINDOW:CAS:850:1000:PLAN", f.ObjNam.Text)
                    Assert.Equal({"850", "60", "0", "70"}, {f.WndWid.Text, f.JambDepth.Text, f.JambThick.Text, f.Houdate.Text})
                    Assert.Equal("左", CType(Field(f, "strOpenList"), String())(1))
                    ' Unchecking JambCheck does not drop Jamb Width from the save, which writes
                    ' back the same eight lines, now with the form's own name as Object Name.
                    f.JambCheck.Checked = False
                    dlg.FileName = Path.Combine(dir, "two.mwn")
                    f.mnuSaveAs_Click(Nothing, EventArgs.Empty)
                    Assert.Equal({"[Window Library]", "Object Name=WINDOW:CAS:850:1000:PLAN", "Window Number=1", "Window Type1=片開",
                                  "Hinge Position1=左", "Window Width1=850", "Window Height=1000", "Jamb Width=60"},
                                 File.ReadAllLines(dlg.FileName))
                    ' Neither the open nor the save raised a message box.
                    Assert.Empty(dlg.Messages)
                Finally
                    f.Close()
                End Try
            End Sub)
    End Sub

    <Fact>
    Public Sub SaveKeepsTheHingeOfAColumnNotSelected()
        Run(Sub()
                Dim f = Start(Plan)
                Try
                    dlg.FileName = Path.Combine(dir, "set.mwn")
                    Ganged(f, 3, "800")
                    ' Pane 1 is left as a left-hinged 片開 and pane 2 is selected last, so the save
                    ' has to keep pane 1's hinge without that pane's hinge buttons showing.
                    PickColumn(f, 1) : NextType(f, 4) : f._OPenType_0.Checked = True   ' 片開, left hinge
                    PickColumn(f, 2) : NextType(f, 1)                                   ' 回転, selected
                    f.mnuSaveAs_Click(Nothing, EventArgs.Empty)
                    ' Opening the file just saved replaces the form's state with what was written.
                    f.mnuOpen_Click(Nothing, EventArgs.Empty)
                    Assert.Equal({"片開", "左"}, {Cell(f, 1, 1), CType(Field(f, "strOpenList"), String())(1)})
                    Leave(f, "WndNo", "4")   ' a pane added keeps the others' hinges
                    Assert.Equal("左", CType(Field(f, "strOpenList"), String())(1))
                Finally
                    f.Close()
                End Try
            End Sub)
    End Sub

    <Fact>
    Public Sub GangedTotalIsUnitsPlusMullions()
        Run(Sub()
                Dim f = Start(Plan)
                Try
                    Ganged(f, 3, "800")
                    ' 3 × 800 + 2 × 70 = 2540, shown in the column after the third pane.
                    Assert.Equal("2540", Cell(f, 4, 2))
                    Leave(f, "Houdate", "100")
                    ' With a mullion of 100: 2400 + 2 × 100 = 2600.
                    Assert.Equal("2600", Cell(f, 4, 2))
                    Leave(f, "WndNo", "4")
                    ' A fourth pane takes the others' 800, so column 4 now holds 800 and the total
                    ' moves to column 5: 4 × 800 + 3 × 100 = 3500.
                    Assert.Equal({"800", "3500"}, {Cell(f, 4, 2), Cell(f, 5, 2)})
                    PickColumn(f, 2)
                    ' Pane 2 narrowed to 500 and the count dropped to two give 800 + 500 + 100 =
                    ' 1400, which the name carries too.
                    Leave(f, "WndWid", "500")
                    Leave(f, "WndNo", "2")
                    Assert.Equal("1400", Cell(f, 3, 2))
                    Assert.Equal("WINDOW:REN:1400:1250:PLAN", f.ObjNam.Text)
                Finally
                    f.Close()
                End Try
            End Sub)
    End Sub

    <Fact>
    Public Sub NumericBoxesRefuseWrongInput()
        Run(Sub()
                Dim f = Start(Plan)
                Try
                    ' Key is True when the handler leaves Handled False, so the letter is refused
                    ' and the digit taken.
                    Assert.False(Key(f, "WndWid", "a"c))
                    Assert.True(Key(f, "WndWid", "5"c))
                    f.JambThick.Text = "30.5"
                    ' The decimal point rule checks only the box being typed in: a point already
                    ' in WndHeight does not block one in JambThick.
                    Assert.False(Key(f, "JambThick", "."c))   ' a second point in its own box
                    f.JambThick.Text = "30"
                    f.WndHeight.Text = "1250.5"
                    Assert.True(Key(f, "JambThick", "."c))
                    f.txtXOff.Text = "12"
                    f.txtXOff.SelectionStart = 2
                    ' A minus is taken only with the caret at the start of the box.
                    Assert.False(Key(f, "txtXOff", "-"c))
                    f.txtXOff.SelectionStart = 0
                    Assert.True(Key(f, "txtXOff", "-"c))
                    f.RenWnd.Checked = True
                    ' Each refused entry raises one message and puts the box back to its previous
                    ' value, so the count stays 3 and the width 1600.
                    Leave(f, "WndNo", "11")
                    Leave(f, "WndNo", "abc")
                    Leave(f, "WndWid", "")
                    Assert.Equal({"連窓数は10以下です。", "入力値が誤っています。", "入力値が誤っています。"}, dlg.Messages)
                    Assert.Equal({"3", "1600"}, {f.WndNo.Text, f.WndWid.Text})
                    Leave(f, "WndNo", "2a")   ' a letter after the count, which the key handler lets through: read as 2
                    ' 2 × 1600 + 70 = 3270.
                    Assert.Equal("WINDOW:REN:3270:1250:PLAN", f.ObjNam.Text)
                Finally
                    f.Close()
                End Try
            End Sub)
    End Sub
End Class
