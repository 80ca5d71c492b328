' Windows Forms handlers for a window-library editor backed by the MicroGDS CAD session.
' Per-window type, hinge side and width live in Grid1: row 0 holds headers, row 1 the type, row 2
' the width, columns 1..n the windows, and column n+1 a 合計 total when windows are ganged. Hinge
' sides are kept in strOpenList, indexed by the same column numbers. Windows are loaded either
' from a picked CAD object's attributes (FromCad_Click then GetAttData) or from a .mwn INI file
' (mnuOpen_Click). Both paths end by simulating a click on grid_rensou column -1, which selects
' column 1 and refreshes the icon and hinge controls. Edits set ParamChanged, which the open and
' save commands consult.
Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Text
Imports Microsoft.VisualBasic.Compatibility.VB6
Imports Window.Dravarel
Imports Window.Dravarel.MgFuncs
Imports Dravarel.MGDS

Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form

    Private Sub FromCad_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles FromCad.Click

        Dim strObjectMnem As String = String.Empty
        Dim ptResult As Cad.Vector
        Dim realPnt As Snapped
        Dim intpntnum As Integer
        Dim Result As Short
        Dim TempWndName As String = String.Empty
        Dim strprompt As String
        Dim TempWndKind As String = String.Empty
        ' Both the form and the ToCad button stay disabled while the user picks in the CAD window;
        ' every exit path jumps to subexit, which re-enables them.
        Me.Enabled = False
        ToCad.Enabled = False
        Try
            MgSession.ConvStart()
        Catch exp As Exception
            Me.Enabled = True
            Call ifuncAppActivate()
            MessageBox.Show("MicroGDSを初期化できません。" & vbCrLf & exp.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            GoTo subexit
        End Try

        ' Undo stays off for the whole pick session; subexit turns it back on and stops the
        ' conversation even when an earlier step failed.
        Cad.UndoDisable()

        Try
            ' The name of the window set up in the CAD session is read only as a check: if none is
            ' available the call throws and the command ends.
            Cad.GetSetWndName(TempWndName)
        Catch ex As Exception
            Me.Enabled = True
            Call ifuncAppActivate()
            MessageBox.Show("ウィンドウが設定されていません。" & vbCrLf & ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            GoTo subexit
        End Try

        Cad.SelectObject()

        While True
            Try
                strprompt = String.Empty
                ' A failed GetArg is retried by restarting the loop. Any result other than a real
                ' point, such as the user cancelling the pick, leaves through subexit.
                realPnt = Cad.GetArg(ptResult, strprompt, "窓を指示してください。", Snap.GNone)
            Catch
                Continue While
            End Try

            If realPnt = Snapped.RealPoint Then

                Call Cad.GetMnemonics(strObjectMnem)
                ' An object is accepted only if its mnemonic list contains R*WN, the attribute
                ' GetAttData reads first.
                intpntnum = InStr(strObjectMnem, "R*WN")

                If intpntnum > 0 Then
                    Call Cad.GetAttVal("R*WN", TempWndKind)
                    ' An empty R*WN value makes funcDefineMnem run before the attribute is read a
                    ' second time.
                    If TempWndKind = "" Then
                        funcDefineMnem()
                        Call Cad.GetAttVal("R*WN", TempWndKind)
                    End If

                    Exit While '見つかった場合にループ脱出
                Else
                    Me.Enabled = True
                    Call ifuncAppActivate()
                    ' The form is disabled again so that the retry prompt is the only interactive
                    ' window until the user answers.
                    Me.Enabled = False
                    Result = MessageBox.Show("このオブジェクトは必要なデータを持っていません。" & vbCrLf & "再度窓を指示しますか？", Application.ProductName, MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                    If Result = vbNo Then
                        GoTo subexit
                    End If
                End If
            Else
                GoTo subexit
            End If
        End While

        Call GetAttData()
        ' Column index -1 maps to Grid1 column 1 in grid_rensou_CellClick, so the first window
        ' becomes current after loading.
        grid_rensou_CellClick(grid_rensou, New System.Windows.Forms.DataGridViewCellEventArgs(-1, -1))
        Display.Refresh()
        Cad.SelectPrim()

subexit:
        Cad.UndoEnable()
        MgSession.ConvStop()
        Me.Enabled = True
        ToCad.Enabled = True
        Call ifuncAppActivate()
    End Sub

    ''' <summary>
    ''' Copies the selected CAD object's attributes into the form. When R*WN starts with a digit,
    ''' that number is the count of ganged windows. Otherwise R*WN holds a single window's type.
    ''' </summary>
    Private Sub GetAttData()
        Dim WndCat As String = String.Empty
        Dim WndKind As String
        Dim HoudateD As String
        Dim WndHeightD As String
        Dim WndWidth As String
        Dim JambThickD As String
        Dim JambWidthD As String
        Dim att_temp As String = String.Empty
        Dim strKey As String
        Dim shtPos As Short
        Dim UnitWidth As String
        Dim shtWinNo As Short

        WndKind = String.Empty
        HoudateD = String.Empty
        WndHeightD = String.Empty
        WndWidth = String.Empty
        JambThickD = String.Empty
        JambWidthD = String.Empty

        Call Cad.GetAttVal("R*WN", WndCat)

        ' For example, R*WN of "3" gives three window columns (1..3) plus total column 4, so
        ' Grid1.Cols becomes 5 and strOpenList gets indexes 0..3.
        If IsNumeric(Strings.Left(WndCat, 1)) Then
            ' If RenWnd was not already checked, this raises RenWnd_CheckedChanged, which lays out
            ' the grid from the old WndNo value; the lines below then rebuild it with the
            ' attribute's count.
            RenWnd.Checked = True
            WndNo.Text = CStr(Val(WndCat))
            shtWinNo = CShort(Val(WndNo.Text))
            Grid1.Cols = shtWinNo + 2

            strOpenList = New String(shtWinNo) {}
            For nLoop = 1 To CInt(WndNo.Text)
                Grid1.ColWidth(nLoop) = 600
                Grid1.FixedAlignment(nLoop) = 2

                Grid1.Row = 0
                Grid1.Col = nLoop
                Grid1.ColAlignment(nLoop) = 2

                Grid1.Text = Str(nLoop)


                Grid1.Row = 1
                Grid1.Col = nLoop
                ' Attribute keys are zero-based while grid columns are one-based: column 1 reads
                ' R*W0, column 2 reads R*W1.
                strKey = "R*W" & Trim(Str(nLoop - 1))
                Call Cad.GetAttVal(strKey, att_temp)
                ' A leading 右 or 左 marks a hinged window. Its type becomes 片開 and the side is kept
                ' in strOpenList for that column.
                WndKind = Strings.Left(att_temp, 2)
                If Strings.Left(WndKind, 1) = "右" Then
                    WndKind = "片開"
                    strOpenList(nLoop) = "右"
                ElseIf Strings.Left(WndKind, 1) = "左" Then
                    WndKind = "片開"
                    strOpenList(nLoop) = "左"
                End If
                ' Width is the text after the first colon, so "右x:900" yields type 片開, hinge 右 and
                ' width 900. With no colon InStr returns 0 and the whole value is taken.
                shtPos = InStr(att_temp, ":")
                UnitWidth = Mid(att_temp, shtPos + 1)

                Grid1.Text = Trim(WndKind)

                Grid1.Row = 2
                Grid1.Text = Trim(UnitWidth)
            Next

            Grid1.Row = 0
            Grid1.Col = shtWinNo + 1
            Grid1.ColWidth(shtWinNo + 1) = 700
            Grid1.Text = "合計"
            Grid1.FixedAlignment(shtWinNo + 1) = 2

            Grid1.Row = 1
            ' The total column has no type. Row 2 is left current so that ChangeTotal can write
            ' the total into it.
            Grid1.Text = ""
            Grid1.Row = 2
            Call Cad.GetAttVal("R*HD", HoudateD)

            Houdate.Text = HoudateD
            ChangeTotal()
            Grid1.ColAlignment(shtWinNo + 1) = 2

        Else
            Grid1.Col = 1
            Grid1.Row = 1
            ' For a single window, strOpenList is not reallocated here, so index 1 must already
            ' exist from an earlier grid layout.
            If Strings.Left(WndCat, 1) = "右" Or Strings.Left(WndCat, 1) = "左" Then
                Grid1.Text = "片開"
                strOpenList(1) = Strings.Left(WndCat, 1)
            Else
                Grid1.Text = Strings.Left(WndCat, 2)
                strOpenList(1) = ""
            End If

            Call Cad.GetAttVal("R*WW", WndWidth)

            Grid1.Row = 2
            Grid1.Text = Trim(WndWidth)
            ' TWWid holds the single window's width directly, because no ChangeTotal runs on this
            ' path.
            TWWid = StrToDbl(WndWidth)

            TanWnd.Checked = True

        End If
        ' Height and jamb values are shared by all windows and are read the same way for single
        ' and ganged objects.
        Grid1.Col = 1
        Call Cad.GetAttVal("R*WH", WndHeightD)
        Call Cad.GetAttVal("R*JT", JambThickD)
        Call Cad.GetAttVal("R*JW", JambWidthD)

        WndHeight.Text = Trim(WndHeightD)
        JambThick.Text = Trim(JambThickD)
        JambDepth.Text = Trim(JambWidthD)

    End Sub

    Private Sub grid_rensou_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles grid_rensou.CellClick

        '列番号
        If e.ColumnIndex > -1 Then
            ' DataGridView columns start at 0 and Grid1 window columns at 1, so clicked column 0
            ' selects Grid1 column 1.
            Grid1.Col = e.ColumnIndex + 1 '列位置は１から始まる
        Else
            Grid1.Col = 1
        End If

        ' Clicks on the total column (WndNo + 1) or beyond are ignored, so lngCurGrid always names
        ' a window column.
        If Grid1.Col >= Val(WndNo.Text) + 1 Then Exit Sub
        lngCurGrid = Grid1.Col

        Call ClickGrid()

        ' IconCount is set by ClickGrid. The value 5 matches 片開 in ReadGridText, the only type
        ' that shows the hinge-side choice.
        WindType.Image = IconBox(IconCount).Image

        If IconCount = 5 Then
            OPenType(0).Visible = True
            OPenType(1).Visible = True
            lblTTurimoto.Visible = True
        Else
            OPenType(0).Visible = False
            OPenType(1).Visible = False
            lblTTurimoto.Visible = False
        End If

    End Sub

    Private Sub Houdate_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Houdate.Enter
        Dim SelLen As Integer

        ' The value on entry is stored so that Houdate_Leave can skip unchanged input and restore
        ' it when the new input is rejected.
        HoudateOld = Val(Trim(Houdate.Text))
        SelLen = Len(Trim(Houdate.Text))
        Houdate.SelectionStart = 0
        Houdate.SelectionLength = SelLen

    End Sub

    Private Sub Houdate_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Houdate.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' Pressing Enter validates at once by running the Leave handler; the key is then still
        ' passed to the character filter.
        If KeyAscii = 13 Then Houdate_Leave(Houdate, New System.EventArgs())
        ' AllowPositiveReal may clear KeyAscii to 0, and a zero key is marked handled so the
        ' character is never inserted.
        Call MgFuncs.MgCommon.AllowPositiveReal(Houdate, KeyAscii)
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub Houdate_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Houdate.Leave

        ' Unchanged values cause no recalculation and do not mark the parameters as changed.
        If HoudateOld = StrToDbl(Houdate.Text) Then Exit Sub

        ' Zero, negative or empty input is rejected. The old value is restored and the text is
        ' reselected so the user can type over it.
        If Val(Houdate.Text) <= 0 Or Houdate.Text = "" Then
            Call ifuncAppActivate()
            MessageBox.Show("入力値が誤っています。", Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Houdate.Text = HoudateOld
            Houdate.Focus()
            Call Houdate_Enter(Houdate, New System.EventArgs())
            Exit Sub
        End If
        ' Only accepted values update the total, set the changed flag and repaint the preview.
        Call ChangeTotal()
        ParamChanged = True
        Display.Refresh()
    End Sub

    Private Sub IconBox_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles IconBox.Click
        Dim Index As Short = IconBox.GetIndex(eventSender)
        Display.Refresh()
    End Sub

    Private Sub JambCheck_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles JambCheck.CheckStateChanged

        ParamChanged = True

        If JambCheck.CheckState = System.Windows.Forms.CheckState.Checked Then
            ' The label is drawn in the enabled colour while the jamb thickness box is usable and
            ' in grey while it is disabled.
            Label7.ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000008)
            JambThick.Enabled = True
        Else
            Label7.ForeColor = System.Drawing.ColorTranslator.FromOle(&H808080)
            JambThick.Enabled = False
        End If
        Display.Refresh()
    End Sub

    Private Sub JambThick_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles JambThick.Enter
        Dim SelLen As Integer

        ' Same enter, validate and restore pattern as Houdate, without recalculating the total.
        JambThickOld = Val(Trim(JambThick.Text))
        SelLen = Len(Trim(JambThick.Text))
        JambThick.SelectionStart = 0
        JambThick.SelectionLength = SelLen

    End Sub

    Private Sub JambThick_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles JambThick.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then JambThick_Leave(JambThick, New System.EventArgs())
        Call MgFuncs.MgCommon.AllowPositiveReal(JambThick, KeyAscii)
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub JambThick_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles JambThick.Leave

        If JambThickOld = StrToDbl(JambThick.Text) Then Exit Sub
        If Val(JambThick.Text) <= 0 Or JambThick.Text = "" Then
            Call ifuncAppActivate()
            MessageBox.Show("入力値が誤っています。", Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            JambThick.Text = JambThickOld
            JambThick.Focus()
            Call JambThick_Enter(JambThick, New System.EventArgs())
            Exit Sub
        End If
        ParamChanged = True
        Display.Refresh()

    End Sub

    Private Sub JambDepth_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles JambDepth.Enter
        Dim SelLen As Integer

        ' The jamb depth box keeps its previous value in JambWidOld, and its value is stored under
        ' the file key Jamb Width and the attribute R*JW.
        JambWidOld = Val(Trim(JambDepth.Text))
        SelLen = Len(Trim(JambDepth.Text))
        JambDepth.SelectionStart = 0
        JambDepth.SelectionLength = SelLen

    End Sub

    Private Sub JambDepth_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles JambDepth.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then JambDepth_Leave(JambDepth, New System.EventArgs())
        Call MgFuncs.MgCommon.AllowPositiveReal(JambDepth, KeyAscii)
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub JambDepth_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles JambDepth.Leave
        If JambWidOld = StrToDbl(JambDepth.Text) Then Exit Sub
        If Val(JambDepth.Text) <= 0 Or JambDepth.Text = "" Then
            Call ifuncAppActivate()
            MessageBox.Show("入力値が誤っています。", Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            JambDepth.Text = JambWidOld
            JambDepth.Focus()
            Call JambDepth_Enter(JambDepth, New System.EventArgs())
            Exit Sub
        End If
        ParamChanged = True
        Display.Refresh()
    End Sub

    Public Sub mnuExit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuExit.Click
        ' Ends the message loop of the current thread and does not ask about unsaved parameters.
        Application.ExitThread()
    End Sub

    Public Sub mnuOpen_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuOpen.Click
        Dim Result As DialogResult
        Dim strKey As String
        Dim nBuffer As StringBuilder
        Dim nSize As Short
        Dim nPosition As Short
        Dim nWndCount As Short
        Dim OpenWin As OpenFileDialog
        Dim dummy As Short

        ' With unsaved changes, Cancel aborts the open. Yes saves first, and blnCmdFlag is left
        ' False by mnuSaveAs_Click when its dialog is cancelled, which also aborts the open.
        If ParamChanged Then
            Call ifuncAppActivate()
            Result = MessageBox.Show("変更されたパラメータが保存されていません。" & vbCrLf & "パラメータを保存しますか？", Application.ProductName, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
            If Result = vbCancel Then
                GoTo subexit
            ElseIf Result = vbYes Then
                Call mnuSave_Click(mnuSave, New System.EventArgs())
                If blnCmdFlag = False Then
                    GoTo subexit
                End If
            End If
        End If

        Try
            MgSession.ConvStart()
        Catch exp As Exception
            Call ifuncAppActivate()
            MessageBox.Show("MicroGDSを初期化できません。" & vbCrLf & exp.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End Try

        ' The current CAD project's folder becomes the dialog's starting folder; without a project
        ' the program's own folder is used.
        Call Cad.GetSetData(project) 'カレントプロジェクトの情報を入手
        If Len(project) > 0 Then
            CurPrjDir = System.IO.Path.GetDirectoryName(project)
        Else
            CurPrjDir = System.Windows.Forms.Application.StartupPath '初期値としてプログラムの取得位置を取得
        End If

        MgSession.ConvStop()

        OpenWin = New OpenFileDialog
        OpenWin.Title = "窓ライブラリを開く"
        OpenWin.DefaultExt = "mwn"
        OpenWin.InitialDirectory = CurPrjDir
        OpenWin.Filter = "窓ライブラリ(*.mwn)|*.mwn"
        OpenWin.ShowReadOnly = False
        OpenWin.FileName = "*.mwn"
        Result = OpenWin.ShowDialog()
        If Result = System.Windows.Forms.DialogResult.OK Then
            SaveFileName = OpenWin.FileName
        Else
            blnCmdFlag = False
            GoTo subexit
        End If

        nSize = 255
        nBuffer = New StringBuilder(nSize)

        ' The file is read as an INI file, with every key in the Window Library section and values
        ' limited to a 255-character buffer.
        dummy = CShort(GetPrivateProfileString("Window Library", "Object Name", "", nBuffer, nSize, SaveFileName))
        ObjNam.Text = nBuffer.ToString

        dummy = CShort(GetPrivateProfileString("Window Library", "Window Number", "0", nBuffer, nSize, SaveFileName))
        ' A count of 1 selects the single-window layout; any other count, including the default 0,
        ' selects ganged windows.
        nWndCount = CShort(nBuffer.ToString)
        If nWndCount = 1 Then
            TanWnd.Checked = True
            TanWnd_CheckedChanged(TanWnd, New System.EventArgs())
        Else
            RenWnd.Checked = True
            ' WndNo is set before the explicit handler call so that the grid is rebuilt with the
            ' file's window count, even if checking RenWnd already raised the handler with the old
            ' count.
            WndNo.Text = CStr(nWndCount)
            RenWnd_CheckedChanged(RenWnd, New System.EventArgs())
        End If


        For nLoop = 1 To nWndCount
            strKey = "Window Type" & Trim(Str(nLoop))

            dummy = CShort(GetPrivateProfileString("Window Library", strKey, "", nBuffer, nSize, SaveFileName))
            Grid1.Row = 1
            Grid1.Col = nLoop
            Grid1.Text = nBuffer.ToString

            strKey = "Hinge Position" & Trim(Str(nLoop))
            dummy = CShort(GetPrivateProfileString("Window Library", strKey, "", nBuffer, nSize, SaveFileName))
            ' A hinge position is stored only for 片開 windows; other types leave their strOpenList
            ' entry as the grid layout set it.
            If Grid1.Text = "片開" Then
                strOpenList(nLoop) = nBuffer.ToString
            End If


            strKey = "Window Width" & Trim(Str(nLoop))
            dummy = CShort(GetPrivateProfileString("Window Library", strKey, "0", nBuffer, nSize, SaveFileName))
            Grid1.Row = 2
            ' Widths are passed through CShort, so each stored value must convert to a 16-bit
            ' integer or the conversion throws.
            Grid1.Text = CStr(CShort(nBuffer.ToString))

        Next nLoop

        dummy = CShort(GetPrivateProfileString("Window Library", "Window Height", "0", nBuffer, nSize, SaveFileName))
        WndHeight.Text = CStr(CShort(nBuffer.ToString))

        dummy = CShort(GetPrivateProfileString("Window Library", "Jamb Thick", "0", nBuffer, nSize, SaveFileName))
        JambThick.Text = CStr(CShort(nBuffer.ToString))

        dummy = CShort(GetPrivateProfileString("Window Library", "Jamb Width", "0", nBuffer, nSize, SaveFileName))
        JambDepth.Text = CStr(CShort(nBuffer.ToString))

        dummy = CShort(GetPrivateProfileString("Window Library", "Houdate", "0", nBuffer, nSize, SaveFileName))
        nPosition = CShort(nBuffer.ToString)

        ' A stored Houdate of zero or less leaves the current Houdate text unchanged.
        If nPosition > 0 Then
            Houdate.Text = CStr(nPosition)
        End If

        ' A single window's width is its own (as in WndWid_Leave); ganged windows are totalled.
        If nWndCount = 1 Then TWWid = StrToDbl(Grid1.Text) Else Call ChangeTotal()
        Grid1.Col = 1

        Call grid_rensou_CellClick(grid_rensou, New System.Windows.Forms.DataGridViewCellEventArgs(-1, -1))
        Display.Refresh()

        ' Loading the values, including setting ObjNam.Text, sets ParamChanged through the change
        ' handlers, so the flag is cleared last to mark the form as matching the file.
        ParamChanged = 0

subexit:
        Exit Sub

    End Sub

    Public Sub mnuSave_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuSave.Click
        ' blnCmdFlag starts True so that callers see success unless the Save As dialog is
        ' cancelled.
        blnCmdFlag = True
        If SaveFileName = "" Then
            Call mnuSaveAs_Click(mnuSaveAs, New System.EventArgs())
        ElseIf ParamChanged Then
            Call SaveData()
        End If
    End Sub
    Public Sub mnuSaveAs_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuSaveAs.Click
        Dim SaveWin As SaveFileDialog
        Dim SaveFile As String
        Dim Result As DialogResult

        Try
            MgSession.ConvStart()
        Catch exp As Exception

            Call ifuncAppActivate()
            MessageBox.Show("MicroGDSを初期化できません。" & vbCrLf & exp.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End Try

        Call Cad.GetSetData(project) 'カレントプロジェクトの情報を入手
        If Len(project) > 0 Then
            CurPrjDir = System.IO.Path.GetDirectoryName(project)
        Else
            CurPrjDir = System.Windows.Forms.Application.StartupPath '初期値としてプログラムの取得位置を取得
        End If

        MgSession.ConvStop()

        'ファイルを取得（保存名・パスを指定）
        SaveWin = New SaveFileDialog
        SaveWin.Title = "窓ライブラリの保存"
        SaveWin.DefaultExt = "mwn"
        SaveWin.InitialDirectory = CurPrjDir
        SaveWin.Filter = "窓ライブラリ(*.mwn)|*.mwn"
        SaveWin.OverwritePrompt = True

        SaveFile = String.Empty

        ' The dialog is shown again until the chosen name has a non-empty base name; for example
        ' ".mwn" gives an empty base name and is asked again.
        While True
            SaveWin.FileName = "*.mwn"
            Result = SaveWin.ShowDialog()
            If Result <> System.Windows.Forms.DialogResult.OK Then
                blnCmdFlag = False
                Exit Sub
            Else
                SaveFile = Path.GetFileNameWithoutExtension(SaveWin.FileName)
                If SaveFile.Length > 0 Then
                    Exit While
                End If
            End If
        End While

        Dim directory As String = Path.GetDirectoryName(SaveWin.FileName)
        ' The extension is always forced to .mwn, so choosing plan.txt writes plan.mwn in the same
        ' folder.
        SaveFileName = Path.Combine(directory, SaveFile & ".mwn")

        Call SaveData()

    End Sub

    Private Sub ObjNam_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ObjNam.TextChanged

        ' Programmatic changes such as loading a file also mark the parameters as changed.
        ParamChanged = True

    End Sub

    Private Sub OPenType_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OPenType.CheckedChanged

        ' Both radio buttons raise this event when the choice changes, and only the one becoming
        ' checked does any work.
        If eventSender.Checked Then
            Dim Index As Short = OPenType.GetIndex(eventSender)
            ParamChanged = True
            If OPenType(0).Checked Then
                ' The hinge side applies to the window column last selected through
                ' grid_rensou_CellClick.
                strOpenList(lngCurGrid) = "左"
            Else
                strOpenList(lngCurGrid) = "右"
            End If
            ' When DrawCount is already zero the preview is repainted twice; otherwise DrawCount
            ' is reset to zero before one repaint.
            If DrawCount = 0 Then Display.Refresh()
            DrawCount = 0
            Display.Refresh()
        End If
    End Sub
    Private Sub Plan_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Plan.CheckedChanged
        If eventSender.Checked Then
            If Plan.Checked = True Then
                ' Only the checked button acts, setting PLEL before the object name is rebuilt and
                ' the preview repainted.
                PLEL = "PLAN"
            End If
            Call ChangeObjName()
            Display.Refresh()

        End If
    End Sub

    ''' <summary>
    ''' Maps the type text in row 1 of column nLoop to an icon number: 回転 2, 固定 3, 片引 4, 片開 5,
    ''' anything else 1. The shared nLoop must be set by the caller first.
    ''' </summary>
    Private Sub ReadGridText()

        Grid1.Row = 1
        Grid1.Col = nLoop
        If Grid1.Text = "回転" Then
            IconCount = 2
        ElseIf Grid1.Text = "固定" Then
            IconCount = 3
        ElseIf Grid1.Text = "片引" Then
            IconCount = 4
        ElseIf Grid1.Text = "片開" Then
            IconCount = 5
        Else 'As 両開き（引き）
            IconCount = 1
        End If

    End Sub

    Private Sub RenWnd_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles RenWnd.CheckedChanged

        ' Runs only when ganged windows become selected, including the explicit calls from
        ' mnuOpen_Click.
        If eventSender.Checked Then

            Dim nCol As Integer
            Dim nWndCount As Short
            Dim WidthTotal As Double

            ParamChanged = True
            WndNo.Visible = True
            Label6.Visible = True '運動のタイトル表示
            Label8.Visible = True
            Houdate.Visible = True

            WName = "REN"

            ' If the form's bottom edge is above FrameL's bottom, the form grows by FrameL's
            ' height plus 100 twips so the frame is visible.
            If PixelsToTwipsY(Me.Height) < PixelsToTwipsY(FrameL.Top) + PixelsToTwipsY(FrameL.Height) Then
                Me.Height = TwipsToPixelsY(PixelsToTwipsY(Me.Height) + PixelsToTwipsY(FrameL.Height) + 100)
            End If

            ' Every window column starts as a copy of the current type strWindName and width
            ' WndWid. With WndNo 3 and width 800, columns 1 to 3 each show 800.
            nWndCount = CShort(Val(WndNo.Text))
            Grid1.Cols = nWndCount + 2

            strOpenList = New String(nWndCount) {}
            For nCol = 1 To nWndCount
                Grid1.ColWidth(nCol) = 600
                Grid1.FixedAlignment(nCol) = 2

                Grid1.Row = 0
                Grid1.Col = nCol
                Grid1.ColAlignment(nCol) = 2

                Grid1.Text = Str(nCol)


                Grid1.Row = 1
                Grid1.Text = strWindName
                ' New 片開 columns take their hinge side from the option buttons: 右 when OPenType(1)
                ' is checked, otherwise 左.
                If Grid1.Text = "片開" Then
                    If OPenType(1).Checked Then
                        strOpenList(nCol) = "右"

                    Else
                        strOpenList(nCol) = "左"
                    End If
                End If

                Grid1.Row = 2
                Grid1.Text = WndWid.Text
                WidthTotal = WidthTotal + StrToDbl(WndWid.Text)

            Next

            Grid1.Row = 0
            Grid1.Col = nWndCount + 1
            Grid1.ColWidth(nWndCount + 1) = 700
            Grid1.Text = "合計"
            ' After the loop nCol equals nWndCount + 1, so these alignment calls format the total
            ' column.
            Grid1.FixedAlignment(nCol) = 2

            Grid1.Row = 1
            Grid1.Text = ""
            Grid1.Row = 2
            ChangeTotal()
            Grid1.ColAlignment(nCol) = 2

            ' WndLCount keeps the window count of the current grid layout.
            WndLCount = CShort(WndNo.Text)

            Call ChangeObjName()
            Display.Refresh()

        End If

    End Sub

End Class
