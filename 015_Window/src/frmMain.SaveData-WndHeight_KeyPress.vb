' Saves the form's settings to a keyed text file, reacts to edits of the window type, count and
' input boxes, and draws the window into the CAD session through Dravarel.MGDS.Cad. State is held
' in form-level fields rather than passed as arguments. IconCount selects the panel type,
' strOpenList holds an opening side per column, Grid1 holds each column's type in row 1 and width
' in row 2, and ParamChanged is set to -1 by edits and back to 0 by SaveData. ToCad_Click reads
' the dimension boxes, asks for an origin and a direction point, then draws a plan or an elevation
' panel by panel, moving orgx past each panel and mullion. SingleGlass reads orgx, WWid, ExtraY
' and WHgt, so it only draws the right shape after ToCad_Click has set them for the current panel.
Option Strict Off
Option Explicit On
Imports Dravarel.MGDS.Cad
Imports Dravarel.MGDS
Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Friend Class frmMain
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' Writes the settings as Key=Value lines under a "[Window Library]" header to SaveFileName.
	''' The per-window keys get the column number appended, so two windows give Window Type1, Window
	''' Width1, Window Type2, Window Width2, plus Hinge Position keys for 片開 columns.
	''' </summary>
	Private Sub SaveData()
		
		Dim iChaFile As Short
		Dim nMaxWnd As Short
		
		' FreeFile returns a file number not currently open, so this handle does not collide with
		' other open files.
		iChaFile = FreeFile
		' OpenMode.Output creates the file or truncates an existing one, so each save replaces the
		' whole file.
		FileOpen(iChaFile, SaveFileName, OpenMode.Output)
        PrintLine(iChaFile, "[Window Library]")
        PrintLine(iChaFile, "Object Name=" & ObjNam.Text)
		' A single window always saves one column, whatever WndNo holds.
		If TanWnd.Checked Then
			nMaxWnd = 1
		Else
			nMaxWnd = CShort(Val(WndNo.Text))
		End If
        PrintLine(iChaFile, "Window Number=" & nMaxWnd)
		
		' nLoop is declared outside this method and is also the panel counter in ToCad_Click.
		' Str(3) gives " 3" with a leading space for the sign, and Trim removes it, so the key
		' becomes "Window Type3".
		For nLoop = 1 To nMaxWnd
			' Moving Row and Col changes Grid1's current cell, and it stays at row 2 of the last
			' saved column after the loop.
			Grid1.Row = 1
			Grid1.Col = nLoop
			
            PrintLine(iChaFile, "Window Type" & Trim(Str(nLoop)) & "=" & Grid1.Text)
			' A hinge line is written for each column whose own type (row 1, current here) is 片開.
			If Grid1.Text = "片開" Then
                ' strOpenList is indexed by the same column number, so its entries must line up
                ' with Grid1 columns.
                PrintLine(iChaFile, "Hinge Position" & Trim(Str(nLoop)) & "=" & strOpenList(nLoop))
			End If
			
			Grid1.Row = 2
            PrintLine(iChaFile, "Window Width" & Trim(Str(nLoop)) & "=" & Grid1.Text)
		Next 
        PrintLine(iChaFile, "Window Height=" & WndHeight.Text)
		' Jamb Thick is written only with Jamb=Yes, while Jamb Width is written in every case, and
		' Houdate only for a multi-window layout.
		If JambCheck.CheckState = System.Windows.Forms.CheckState.Checked Then
            PrintLine(iChaFile, "Jamb=Yes")
            PrintLine(iChaFile, "Jamb Thick=" & JambThick.Text)
		End If
        PrintLine(iChaFile, "Jamb Width=" & JambDepth.Text)
		If RenWnd.Checked Then
            PrintLine(iChaFile, "Houdate=" & Houdate.Text)
		End If
        FileClose(iChaFile)
		' Clears the changed flag that TanWnd_CheckedChanged and WindType_Click set to -1.
		ParamChanged = 0
	End Sub
	
	
	
	
	''' <summary>
	''' Draws one closed rectangle inset 50 on every side of the current panel. With orgx 0, WWid
	''' 800, ExtraY 0 and WHgt 1200, the corners run (50,50), (750,50), (750,1150), (50,1150) and
	''' back to the start.
	''' </summary>
	Private Sub SingleGlass()
		CadPoint.x = orgx + 50#
        CadPoint.y = ExtraY + 50.0#
        Global.Dravarel.MGDS.Cad.MoveTo(CadPoint)
		CadPoint.x = orgx + WWid - 50#
        Global.Dravarel.MGDS.Cad.LineTo(CadPoint)
		' Only y changes here, so x stays at the right inset edge and this segment is vertical.
		CadPoint.y = WHgt - 50#
        Global.Dravarel.MGDS.Cad.LineTo(CadPoint)
		CadPoint.x = orgx + 50#
        Global.Dravarel.MGDS.Cad.LineTo(CadPoint)
		CadPoint.y = ExtraY + 50#
        Global.Dravarel.MGDS.Cad.LineTo(CadPoint)
	End Sub
	
	''' <summary>
	''' Acts only when the single-window option becomes checked. It hides the count and mullion
	''' inputs, shrinks the form and resets the grid and total width.
	''' </summary>
	Private Sub TanWnd_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TanWnd.CheckedChanged
		
		' eventSender is typed as Object, so reading .Checked relies on the late binding that
		' Option Strict Off allows.
		If eventSender.Checked Then
            ParamChanged = -1
			WndNo.Visible = False
			Label6.Visible = False
			Label8.Visible = False
			Houdate.Visible = False
			' Works in twips. With a form height of 9000, FrameL.Top 6000 and FrameL.Height 2000,
			' the form is taller than 8000, so it becomes 9000 - 2000 - 100 = 6900 twips. A form
			' already no taller than the frame bottom is left as it is.
			If VB6.PixelsToTwipsY(Me.Height) > VB6.PixelsToTwipsY(FrameL.Top) + VB6.PixelsToTwipsY(FrameL.Height) Then
				Me.Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(Me.Height) - VB6.PixelsToTwipsY(FrameL.Height) - 100)
			End If
            Grid1.Col = 1
			' The handler is called directly with column and row index -1 rather than a real cell.
			grid_rensou_CellClick(grid_rensou, New System.Windows.Forms.DataGridViewCellEventArgs(-1, -1))
			TWWid = StrToDbl(WndWid.Text)
            ChangeObjName()
			Display.Refresh()
		End If
	End Sub
	
	''' <summary>
	''' Draws the configured window into the CAD session. It starts the session, checks the window
	''' name and styles, reads the dimensions, then prompts for an origin and a direction and draws
	''' a plan or an elevation as a new object. Every path ends at ExitP, which re-enables undo and
	''' the form.
	''' </summary>
	Private Sub ToCad_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ToCad.Click
		Dim MullionWid As Double
		Dim Bulge As Double
		Dim RectPoint As Global.Dravarel.MGDS.Cad.Vector
		Dim nVer As Integer
		Dim Unit1 As Integer
		Dim MidJamb As Double
		Dim OldName As String
		Dim SnapFlag As Global.Dravarel.MGDS.Snapped
		Dim Groupst, LineSt, ArgSt As String
		
		OldName = String.Empty
		Groupst = String.Empty
		LineSt = String.Empty
		' The form and FromCad stay disabled while the CAD prompts run, and only ExitP enables
		' them again.
		Enabled = False
		FromCad.Enabled = False
        Try
            Dravarel.MgFuncs.MgSession.ConvStart()
        Catch ex As Exception
            Enabled = True
            ifuncAppActivate()
            MessageBox.Show("MicroGDSを初期化できません。" & vbCrLf & ex.Message, _
                Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' Early failures jump straight to ExitP and skip the restore block at leave, because
            ' nothing has been changed yet.
            GoTo ExitP
        End Try
        Global.Dravarel.MGDS.Cad.UndoDisable()
        Try
            Global.Dravarel.MGDS.Cad.GetSetWndName(OldName)
        Catch ex As Exception
            Enabled = True
            ifuncAppActivate()
            MessageBox.Show("ウィンドウが設定されていません。" & vbCrLf & ex.Message, _
                Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            GoTo ExitP
        End Try
		If Not Dravarel.MgFuncs.MgCommon.ifuncCheckStyle() Then
            Enabled = True
			ifuncAppActivate()
            MessageBox.Show("線・文字スタイルの取り込みに失敗しました。", Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            GoTo ExitP
        End If
        Global.Dravarel.MGDS.Cad.UndoDisable()

		' Val reads the leading numeric part of the text, so empty or non-numeric text gives 0.
		WHgt = Val(WndHeight.Text)
		WWid = Val(WndWid.Text)
		JWid = Val(JambDepth.Text)
		JThick = Val(JambThick.Text)
		MullionWid = Val(Houdate.Text)
		' y1 equals MidJamb, so y1 - MidJamb is 0 for any jamb depth and y2 - MidJamb and Y3 -
		' MidJamb are +15 and -15. Plan symbols therefore sit on, or 15 either side of, the jamb's
		' centre line.
		y1 = JWid / 2#
		y2 = y1 + 15#
		Y3 = y1 - 15#
		
		
		' A single window, or a count of 1, uses WndWid as the total width. Otherwise the total
		' comes from the grid.
		If TanWnd.Checked Or StrToDbl(WndNo.Text) = 1# Then
			WTot = 1
			HTot = 0
            TWWid = Val(WndWid.Text)
		Else
			WTot = CShort(WndNo.Text)
			HTot = CShort(StrToDbl(WndNo.Text) - 1#)
			Grid1.Row = 2
			' With WndNo 3 this reads row 2 of column 4, the column after the last window.
			Grid1.Col = WTot + 1
			TWWid = Val(Grid1.Text)
		End If
		MidJamb = JWid * 0.5
		' The current units and line style are captured here and restored at leave. Drawing
		' meanwhile is done in mm.
		Unit1 = Global.Dravarel.MGDS.Cad.GetSetUnits(Groupst)
		Global.Dravarel.MGDS.Cad.GetSetLineStyle(LineSt)
		org.x = 0#
		org.y = 0#
		org.z = 0#
        ' org is all zeros and serves both as the origin and as a zero rotation, which resets the
        ' axes before each prompt.
        Global.Dravarel.MGDS.Cad.SetAxesOrg(org)
        Global.Dravarel.MGDS.Cad.SetAxesAngle(org)
        Global.Dravarel.MGDS.Cad.SetUnits("mm", Unit1)
        Do
            Global.Dravarel.MGDS.Cad.SetAxesOrg(org)
            Global.Dravarel.MGDS.Cad.SetAxesAngle(org)
            ArgSt = String.Empty
            ' The result decides the flow. Escape abandons the command, Quit repeats this prompt
            ' through the loop condition, Point moves on to the direction prompt, and any other
            ' result leaves the loop.
            SnapFlag = Global.Dravarel.MGDS.Cad.GetArg(HookPoint, ArgSt, "窓の原点を指示してください。")
            Select Case (SnapFlag)
                Case Global.Dravarel.MGDS.Snapped.Escape
                    GoTo leave
                ' No action is taken here, so SnapFlag stays Quit and the outer Loop While asks
                ' for the origin again.
                Case Global.Dravarel.MGDS.Snapped.Quit

                Case Global.Dravarel.MGDS.Snapped.Point
                    Do
                        Global.Dravarel.MGDS.Cad.SetAxesOrg(org)
                        Global.Dravarel.MGDS.Cad.SetAxesAngle(org)
                        ArgSt = String.Empty
                        SnapFlag = Global.Dravarel.MGDS.Cad.GetArg(WindowDir, ArgSt, "窓の方向を指示してください。")
                        Select Case (SnapFlag)
                            Case Global.Dravarel.MGDS.Snapped.Escape

                                ' Setting Quit before jumping to break03 makes the outer loop ask
                                ' for a new origin instead of ending the command.
                                SnapFlag = Global.Dravarel.MGDS.Snapped.Quit
                                GoTo break03
                            Case Global.Dravarel.MGDS.Snapped.Quit

                            Case Global.Dravarel.MGDS.Snapped.Point
                                Global.Dravarel.MGDS.Cad.SetAxesOrg(HookPoint)
                                ' The rotation comes from the vector from HookPoint to WindowDir,
                                ' passed to afuncs.Atan2 with the x difference first.
                                AxesRot.z = afuncs.Atan2((WindowDir.x - HookPoint.x), (WindowDir.y - HookPoint.y))
                                Global.Dravarel.MGDS.Cad.SetAxesAngle(AxesRot)
                                RectPoint.x = XOffWidth
                                RectPoint.y = YOffWidth
                                RectPoint.z = 0#
                                ' The X/Y offset is given in the rotated axes and converted to
                                ' normal coordinates, then becomes the origin. Drawing at (0,0)
                                ' therefore lands at the offset from the picked point.
                                Global.Dravarel.MGDS.Cad.ConvSetToNorm(RectPoint)
                                Global.Dravarel.MGDS.Cad.SetAxesOrg(RectPoint)
                                CadPoint.x = 0#
                                CadPoint.y = 0#
                                CadPoint.z = 0
                                ' Concatenating "" makes a Nothing text pass as an empty name.
                                Global.Dravarel.MGDS.Cad.CreateObject(ObjNam.Text & "", CadPoint)
                                If Plan.Checked Then
                                    ' Draw Plan of windows 1st
                                    CadPoint.y = -MidJamb
                                    ' With jambs, the outer width grows by a jamb on each side, so
                                    ' 1800 with JThick 30 becomes 1860.
                                    If JambCheck.CheckState = System.Windows.Forms.CheckState.Checked Then
                                        TWWid = TWWid + JThick * 2#
                                        WMid = WWid / 2#
                                    Else
                                        TWWid = TWWid
                                    End If
                                    ' Draws the outer outline twice. The style changes after each
                                    ' pass, so the second pass is drawn after MASK is set and
                                    ' everything after the loop after 実線01.
                                    For nVer = 1 To 2
                                        Global.Dravarel.MGDS.Cad.MoveTo(CadPoint)
                                        CadPoint.x = TWWid
                                        Global.Dravarel.MGDS.Cad.LineTo(CadPoint)
                                        CadPoint.y = JWid - MidJamb
                                        Global.Dravarel.MGDS.Cad.LineTo(CadPoint)
                                        CadPoint.x = 0
                                        Global.Dravarel.MGDS.Cad.LineTo(CadPoint)
                                        CadPoint.y = -MidJamb
                                        Global.Dravarel.MGDS.Cad.LineTo(CadPoint)
                                        If nVer = 1 Then
                                            Global.Dravarel.MGDS.Cad.SetLineStyle("MASK")
                                        Else
                                            Global.Dravarel.MGDS.Cad.SetLineStyle("実線01")
                                        End If
                                    Next nVer
                                    ' Panels start inside the left jamb, and TWWid drops back to
                                    ' the inner right edge, 1830 in the example above.
                                    If JambCheck.CheckState = System.Windows.Forms.CheckState.Checked Then
                                        CadPoint.x = JThick
                                        orgx = JThick
                                        TWWid = TWWid - JThick
                                    Else
                                        orgx = 0
                                    End If
                                    For nLoop = 1 To WTot
                                        ' With a multi-window layout, the width comes from row 2
                                        ' of whatever column Grid1 currently points to. Otherwise
                                        ' WWid keeps the value from WndWid.
                                        ReadGridText()
                                        If RenWnd.Checked Then
                                            Grid1.Row = 2
                                            WWid = Val(Grid1.Text)
                                        End If
                                        WMid = WWid / 2#
                                        x1 = orgx + WMid
                                        CadPoint.x = orgx
                                        CadPoint.y = -MidJamb
                                        ' Each panel gets its own rectangle only when there is
                                        ' more than one window. A single window relies on the
                                        ' outer outline.
                                        If RenWnd.Checked Or StrToDbl(WndNo.Text) > 1# Then
                                            Global.Dravarel.MGDS.Cad.MoveTo(CadPoint)
                                            CadPoint.x = orgx + WWid
                                            Global.Dravarel.MGDS.Cad.LineTo(CadPoint)
                                            CadPoint.y = JWid - MidJamb
                                            Global.Dravarel.MGDS.Cad.LineTo(CadPoint)
                                            CadPoint.x = orgx
                                            Global.Dravarel.MGDS.Cad.LineTo(CadPoint)
                                            CadPoint.y = -MidJamb
                                            Global.Dravarel.MGDS.Cad.LineTo(CadPoint)
                                        End If


                                        Select Case IconCount
                                            Case 1
                                                CadPoint.y = y2 - MidJamb
                                                Global.Dravarel.MGDS.Cad.MoveTo(CadPoint)
                                                CadPoint.x = x1 + 50#
                                                Global.Dravarel.MGDS.Cad.LineTo(CadPoint)
                                                CadPoint.x = x1 - 50#
                                                CadPoint.y = Y3 - MidJamb
                                                Global.Dravarel.MGDS.Cad.MoveTo(CadPoint)
                                                CadPoint.x = orgx + WWid
                                                Global.Dravarel.MGDS.Cad.LineTo(CadPoint)
                                                CadPoint.x = orgx + WMid
                                                CadPoint.y = -50# - MidJamb
                                                Global.Dravarel.MGDS.Cad.MoveTo(CadPoint)
                                                CadPoint.y = JWid + 50# - MidJamb
                                                Global.Dravarel.MGDS.Cad.LineTo(CadPoint)
                                            ' The two arcs use bulge magnitude tan(22.5°) ≈ 0.4142
                                            ' with opposite signs. They run to and from (x1,
                                            ' WMid), and a straight line joins the two arc ends
                                            ' along x1 from +WMid to -WMid.
                                            Case 2
                                                CadPoint.y = y1 - MidJamb
                                                Global.Dravarel.MGDS.Cad.MoveTo(CadPoint)
                                                CadPoint.x = x1
                                                CadPoint.y = WMid + y1 - MidJamb
                                                Bulge = -System.Math.Tan(22.5 / 180 * System.Math.PI)
                                                Global.Dravarel.MGDS.Cad.BulgeTo(Bulge, CadPoint)
                                                CadPoint.y = -WMid + y1 - MidJamb
                                                Global.Dravarel.MGDS.Cad.LineTo(CadPoint)
                                                CadPoint.x = orgx + WWid
                                                CadPoint.y = y1 - MidJamb
                                                Bulge = System.Math.Tan(22.5 / 180 * System.Math.PI)
                                                Global.Dravarel.MGDS.Cad.BulgeTo(Bulge, CadPoint)
                                                CadPoint.x = orgx
                                                Global.Dravarel.MGDS.Cad.LineTo(CadPoint)

                                            Case 3
                                                CadPoint.y = y1 - MidJamb
                                                Global.Dravarel.MGDS.Cad.MoveTo(CadPoint)
                                                CadPoint.x = orgx + WWid
                                                Global.Dravarel.MGDS.Cad.LineTo(CadPoint)
                                            ' The left half of the upper line uses the style
                                            ' already set, the right half uses 実線01 and the lower
                                            ' right half uses 点線01, then 実線01 is restored for
                                            ' later panels.
                                            Case 4
                                                CadPoint.y = y2 - MidJamb
                                                Global.Dravarel.MGDS.Cad.MoveTo(CadPoint)
                                                CadPoint.x = x1
                                                Global.Dravarel.MGDS.Cad.LineTo(CadPoint)
                                                Global.Dravarel.MGDS.Cad.SetLineStyle("実線01")
                                                Global.Dravarel.MGDS.Cad.MoveTo(CadPoint)
                                                CadPoint.x = orgx + WWid
                                                Global.Dravarel.MGDS.Cad.LineTo(CadPoint)
                                                Global.Dravarel.MGDS.Cad.SetLineStyle("点線01")
                                                CadPoint.x = x1
                                                CadPoint.y = Y3 - MidJamb
                                                Global.Dravarel.MGDS.Cad.MoveTo(CadPoint)
                                                CadPoint.x = orgx + WWid
                                                Global.Dravarel.MGDS.Cad.LineTo(CadPoint)
                                                Global.Dravarel.MGDS.Cad.SetLineStyle("実線01")
                                            ' "左" draws the leaf from the right end and its arc
                                            ' back to the left edge. Any other value, including
                                            ' the "右" that WindType_Click stores, mirrors it. The
                                            ' leaf reaches y = WWid, for example 800 for an
                                            ' 800-wide panel.
                                            Case 5
                                                If strOpenList(nLoop) = "左" Then
                                                    CadPoint.y = y1 - MidJamb
                                                    Global.Dravarel.MGDS.Cad.MoveTo(CadPoint)
                                                    CadPoint.x = orgx + WWid
                                                    Global.Dravarel.MGDS.Cad.LineTo(CadPoint)
                                                    CadPoint.x = orgx
                                                    CadPoint.y = WWid - MidJamb
                                                    Bulge = System.Math.Tan(22.5 / 180 * System.Math.PI)
                                                    Global.Dravarel.MGDS.Cad.BulgeTo(Bulge, CadPoint)
                                                    CadPoint.y = y1 - MidJamb
                                                    Global.Dravarel.MGDS.Cad.LineTo(CadPoint)
                                                Else
                                                    CadPoint.y = y1 - MidJamb
                                                    Global.Dravarel.MGDS.Cad.MoveTo(CadPoint)
                                                    CadPoint.x = orgx + WWid
                                                    CadPoint.y = WWid - MidJamb
                                                    Bulge = -System.Math.Tan(22.5 / 180 * System.Math.PI)
                                                    Global.Dravarel.MGDS.Cad.BulgeTo(Bulge, CadPoint)
                                                    CadPoint.y = y1 - MidJamb
                                                    Global.Dravarel.MGDS.Cad.LineTo(CadPoint)
                                                    CadPoint.x = orgx
                                                    Global.Dravarel.MGDS.Cad.LineTo(CadPoint)
                                                End If
                                        End Select
                                        ' Advances past the panel and one mullion. orgx 30, WWid
                                        ' 800 and mullion 50 give 880 for the next panel.
                                        orgx = orgx + WWid + MullionWid
                                        x1 = orgx + WMid
                                    Next nLoop
                                    ' Now draw elevation
                                Else
                                    ' With jambs, WHgt grows by one jamb. Height 1200 and JThick
                                    ' 30 make the outline top 1200 + 30 + 30 = 1260, leaving a 30
                                    ' border on all four sides. Without jambs, JThick is zeroed so
                                    ' the outline top is WHgt.
                                    If JambCheck.CheckState = System.Windows.Forms.CheckState.Checked Then
                                        TWWid = TWWid + JThick * 2#
                                        WMid = WWid / 2#
                                        WHgt = WHgt + JThick
                                    Else
                                        JThick = 0#
                                    End If
                                    For nVer = 1 To 2
                                        Global.Dravarel.MGDS.Cad.MoveTo(CadPoint)
                                        CadPoint.x = TWWid
                                        Global.Dravarel.MGDS.Cad.LineTo(CadPoint)
                                        CadPoint.y = WHgt + JThick
                                        Global.Dravarel.MGDS.Cad.LineTo(CadPoint)
                                        CadPoint.x = 0
                                        Global.Dravarel.MGDS.Cad.LineTo(CadPoint)
                                        CadPoint.y = 0
                                        Global.Dravarel.MGDS.Cad.LineTo(CadPoint)
                                        If nVer = 1 Then
                                            Global.Dravarel.MGDS.Cad.SetLineStyle("MASK")
                                        Else
                                            Global.Dravarel.MGDS.Cad.SetLineStyle("実線01")
                                        End If
                                    Next nVer
                                    ' Draws the inner frame from (JThick, JThick) to (TWWid -
                                    ' JThick, WHgt), which is (30,30) to (1830,1230) in the
                                    ' example. ExtraY lifts the panels and the glass insets off
                                    ' the bottom jamb.
                                    If JambCheck.CheckState = System.Windows.Forms.CheckState.Checked Then
                                        orgx = JThick
                                        ExtraY = JThick
                                        TWWid = TWWid - JThick
                                        CadPoint.x = orgx
                                        CadPoint.y = ExtraY
                                        Global.Dravarel.MGDS.Cad.MoveTo(CadPoint)
                                        CadPoint.x = TWWid
                                        Global.Dravarel.MGDS.Cad.LineTo(CadPoint)
                                        CadPoint.y = WHgt
                                        Global.Dravarel.MGDS.Cad.LineTo(CadPoint)
                                        CadPoint.x = orgx
                                        Global.Dravarel.MGDS.Cad.LineTo(CadPoint)
                                        CadPoint.y = ExtraY
                                        Global.Dravarel.MGDS.Cad.LineTo(CadPoint)
                                    Else
                                        orgx = 0
                                        ExtraY = 0
                                    End If
                                    For nLoop = 1 To WTot
                                        ReadGridText()
                                        If RenWnd.Checked Then
                                            Grid1.Row = 2
                                            WWid = Val(Grid1.Text)
                                        End If
                                        WMid = WWid / 2#
                                        x1 = orgx + WMid
                                        CadPoint.x = orgx
                                        CadPoint.y = ExtraY
                                        ' In elevation, the panel rectangle is drawn only for a
                                        ' multi-window layout, unlike the plan test, which also
                                        ' accepts a count above 1.
                                        If RenWnd.Checked Then
                                            Global.Dravarel.MGDS.Cad.MoveTo(CadPoint)
                                            CadPoint.x = orgx + WWid
                                            Global.Dravarel.MGDS.Cad.LineTo(CadPoint)
                                            CadPoint.y = WHgt
                                            Global.Dravarel.MGDS.Cad.LineTo(CadPoint)
                                            CadPoint.x = orgx
                                            Global.Dravarel.MGDS.Cad.LineTo(CadPoint)
                                            CadPoint.y = ExtraY
                                            Global.Dravarel.MGDS.Cad.LineTo(CadPoint)
                                        End If

                                        ' Cases 1 and 4 use DoubleGlass, case 3 uses plain
                                        ' SingleGlass, and cases 2 and 5 add dash-dot marks over
                                        ' SingleGlass.
                                        Select Case IconCount
                                            Case 1
                                                DoubleGlass()
                                            Case 2
                                                SingleGlass()
                                                ' The dash-dot diamond joins the midpoints of the
                                                ' bottom, right, top and left edges. With orgx 0,
                                                ' ExtraY 0, WWid 800 and WHgt 1200, these are
                                                ' (400,0), (800,600), (400,1200) and (0,600).
                                                Global.Dravarel.MGDS.Cad.SelectPrim()
                                                Global.Dravarel.MGDS.Cad.SetLineStyle("一点鎖線01")
                                                CadPoint.x = orgx + WMid
                                                CadPoint.y = ExtraY
                                                Global.Dravarel.MGDS.Cad.MoveTo(CadPoint)
                                                CadPoint.x = orgx + WWid
                                                CadPoint.y = WHgt / 2.0#
                                                Global.Dravarel.MGDS.Cad.LineTo(CadPoint)
                                                CadPoint.x = orgx + WMid
                                                CadPoint.y = WHgt
                                                Global.Dravarel.MGDS.Cad.LineTo(CadPoint)
                                                CadPoint.x = orgx
                                                CadPoint.y = WHgt / 2.0#
                                                Global.Dravarel.MGDS.Cad.LineTo(CadPoint)
                                                CadPoint.x = orgx + WMid
                                                CadPoint.y = ExtraY
                                                Global.Dravarel.MGDS.Cad.LineTo(CadPoint)
                                                Global.Dravarel.MGDS.Cad.SelectPrim()
                                                Global.Dravarel.MGDS.Cad.SetLineStyle("実線01")
                                            Case 3
                                                SingleGlass()
                                            Case 4
                                                DoubleGlass()
                                            Case 5
                                                SingleGlass()
                                                Global.Dravarel.MGDS.Cad.SelectPrim()
                                                Global.Dravarel.MGDS.Cad.SetLineStyle("一点鎖線01")
                                                ' Draws a V whose apex is at mid-height on the left
                                                ' for "左" and on the right otherwise, the same side
                                                ' test as the plan branch.
                                                If strOpenList(nLoop) = "左" Then
                                                    CadPoint.x = orgx + WWid
                                                    CadPoint.y = ExtraY
                                                    Global.Dravarel.MGDS.Cad.MoveTo(CadPoint)
                                                    CadPoint.x = orgx
                                                    CadPoint.y = WHgt / 2.0#
                                                    Global.Dravarel.MGDS.Cad.LineTo(CadPoint)
                                                    CadPoint.x = orgx + WWid
                                                    CadPoint.y = WHgt
                                                    Global.Dravarel.MGDS.Cad.LineTo(CadPoint)
                                                Else
                                                    CadPoint.x = orgx
                                                    CadPoint.y = ExtraY
                                                    Global.Dravarel.MGDS.Cad.MoveTo(CadPoint)
                                                    CadPoint.x = orgx + WWid
                                                    CadPoint.y = WHgt / 2.0#
                                                    Global.Dravarel.MGDS.Cad.LineTo(CadPoint)
                                                    CadPoint.x = orgx
                                                    CadPoint.y = WHgt
                                                    Global.Dravarel.MGDS.Cad.LineTo(CadPoint)
                                                End If
                                                Global.Dravarel.MGDS.Cad.SelectPrim()
                                                Global.Dravarel.MGDS.Cad.SetLineStyle("実線01")
                                        End Select
                                        orgx = orgx + WWid + MullionWid
                                        x1 = orgx + WMid
                                    Next nLoop
                                End If
                                ' Now Attribute Data
                                AttData()
                                ' Drawing is complete, so this leaves the direction loop.
                                Exit Do
                        End Select
                    Loop While SnapFlag = Global.Dravarel.MGDS.Snapped.Quit
                    ' Reached only after the direction loop ends, so the origin prompt is not
                    ' repeated.
                    Exit Do
            End Select
' Target of the Escape jump from the direction prompt. The loop condition then sees Quit and
' prompts for the origin again.
break03:
        Loop While (SnapFlag = Global.Dravarel.MGDS.Snapped.Quit)
' Restores the axes, line style and units captured before drawing, on both escape and success.
leave:
        Global.Dravarel.MGDS.Cad.SelectPrim()
        Global.Dravarel.MGDS.Cad.SetAxesOrg(org)
        Global.Dravarel.MGDS.Cad.SetAxesAngle(org)
        Global.Dravarel.MGDS.Cad.SetLineStyle(LineSt)
        Global.Dravarel.MGDS.Cad.SetUnits(Groupst, Unit1)
' Every exit passes here, so undo is re-enabled, the session is stopped and the form and FromCad
' become usable again.
ExitP:
        Global.Dravarel.MGDS.Cad.UndoEnable()
		Dravarel.MgFuncs.MgSession.ConvStop()
		Enabled = True
		ifuncAppActivate()
		FromCad.Enabled = True
	End Sub

    '------------------------------------------------------------
	' X Offset
	'------------------------------------------------------------
    Private Sub txtXOff_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtXOff.Enter
        ' Selects the whole text on focus so typing replaces the value.
        With txtXOff
            .SelectionStart = 0
            .SelectionLength = Len(.Text)
        End With
    End Sub

    Private Sub txtXOff_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtXOff.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' Enter or Tab runs the Leave handler at once, which refreshes the preview without waiting
        ' for focus to move.
        If KeyAscii = 13 Or KeyAscii = 9 Then
            Call txtXOff_Leave(txtXOff, New System.EventArgs())
        End If
        ' The filter receives the key code, and the possibly changed code is written back to the
        ' event.
        Dravarel.MgFuncs.MgCommon.AllowNegativeReal(txtXOff, KeyAscii)
        eventArgs.KeyChar = Chr(KeyAscii)
        ' A code of 0 after the filter marks the key handled, so the TextBox does not insert it.
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub txtXOff_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtXOff.Leave
        ' Only redraws the preview. The text itself is not parsed here.
        Display.Refresh()
    End Sub

    '------------------------------------------------------------
    ' Y Offset
    '------------------------------------------------------------
    Private Sub txtYOff_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtYOff.Enter
        With txtYOff
            .SelectionStart = 0
            .SelectionLength = Len(.Text)
        End With
    End Sub

    ''' <summary>
    ''' Same filtering as the X offset box, applied to txtYOff.
    ''' </summary>
    Private Sub txtYOff_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtYOff.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            Call txtYOff_Leave(txtYOff, New System.EventArgs())
        End If
        Dravarel.MgFuncs.MgCommon.AllowNegativeReal(txtYOff, KeyAscii)
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub txtYOff_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtYOff.Leave
        Display.Refresh()
    End Sub

    '------------------------------------------------------------
	' Window Definitions
	'------------------------------------------------------------
	Private Sub WindType_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles WindType.Click
		Dim CurIconCount As Short
		
		' Marks the settings as changed until the next SaveData.
		ParamChanged = -1
		If RenWnd.Checked Then
			ClickGrid()
		End If
		' Cycles through the five panel types. From 5, the next click wraps to 1.
		IconCount = IconCount + 1
		If IconCount > 5 Then
			IconCount = 1
		End If
        ' IconBox and WText are indexed by IconCount, so both need entries 1 to 5.
        WindType.Image = IconBox(IconCount).Image
		strWindName = WText(IconCount).Text
        ChangeObjName()
		' IconCount is put back after the Select, so a change made to it while the option controls
		' are updated does not carry over.
		CurIconCount = IconCount
		Select Case IconCount
			Case 1
				OPenType(0).Visible = False
				OPenType(1).Visible = False
				lblTTurimoto.Visible = False
			Case 2
				OPenType(0).Visible = False
				OPenType(1).Visible = False
				lblTTurimoto.Visible = False
			Case 3
				OPenType(0).Visible = False
				OPenType(1).Visible = False
				lblTTurimoto.Visible = False
			Case 4
				OPenType(0).Visible = False
				OPenType(1).Visible = False
				lblTTurimoto.Visible = False
			' Only type 5 shows the opening-side options, and it defaults to OPenType(1) with
			' DrawCount 1.
			Case 5
				OPenType(0).Visible = True
				OPenType(1).Visible = True
				lblTTurimoto.Visible = True
				DrawCount = 1
				OPenType(1).Checked = True
		End Select
		IconCount = CurIconCount
		
		If TanWnd.Checked Then
			WNameCall()
		End If
		' Writes the chosen type name into row 1 of the current column, the row SaveData reads as
		' Window Type.
		Grid1.Col = lngCurGrid
		Grid1.Row = 1
		Grid1.Text = strWindName
		' Type 5 starts with "右", which ToCad_Click draws with the non-"左" branch. All other types
		' clear the side.
		If IconCount = 5 Then
			strOpenList(lngCurGrid) = "右"
		Else
			strOpenList(lngCurGrid) = ""
		End If
		Display.Refresh()
	End Sub
	''' <summary>
	''' Maps IconCount 1 to 5 to a short code in WName. Any other value leaves WName unchanged.
	''' </summary>
	Private Sub WNameCall()
		If IconCount = 1 Then
			WName = "SLI"
		End If
		If IconCount = 2 Then
			WName = "ROT"
		End If
		If IconCount = 3 Then
			WName = "FIX"
		End If
		If IconCount = 4 Then
			WName = "VSL"
		End If
		If IconCount = 5 Then
			WName = "CAS"
		End If
	End Sub
    '------------------------------------------------------------
    ' Window Height
    '------------------------------------------------------------

    Private Sub WndHeight_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles WndHeight.Enter
        Dim TextLength As Integer

        ' Keeps the numeric value before editing in WndHeightOld, with empty text giving 0.
        WndHeightOld = Val(Trim(WndHeight.Text))
        TextLength = Len(Trim(WndHeight.Text))
        With WndHeight
            .SelectionStart = 0
            .SelectionLength = TextLength
        End With
    End Sub

    Private Sub WndHeight_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles WndHeight.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        ' Only Enter triggers the Leave handler here. Tab is not checked, unlike in the offset
        ' boxes.
        If KeyAscii = 13 Then
            Call WndHeight_Leave(WndHeight, New System.EventArgs())
        End If
        ' The positive-only filter is used for height, while the offsets use the negative-allowing
        ' one.
        Dravarel.MgFuncs.MgCommon.AllowPositiveReal(WndHeight, KeyAscii)
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

End Class
