' Validates the main form's window height, pane count and pane width boxes when focus leaves them.
' Bad input brings the form forward, shows an error box and restores the last accepted value,
' while a good value updates the grid and then runs ChangeObjName and Display.Refresh. Each Enter
' handler stores the field's accepted value and selects its text, and each Leave handler first
' compares the current text with that value, so a Leave with no edit does nothing. GridAgent maps
' 1-based Row/Col positions, with 0 meaning a header, onto a DataGridView; MgSession and Win32API
' share static state to find a CAD session's window, attach to its thread and run conversations
' with it, and the Resources module lazily loads three bitmaps.
Option Strict Off
Option Explicit On

Imports Window.Dravarel.MgFuncs

Partial Friend Class frmMain
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Accepts a new window height or rolls the box back; unlike the width and pane-count handlers
	''' it writes no grid cells and only rebuilds object names and repaints.
	''' </summary>
	Private Sub WndHeight_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles WndHeight.Leave
		
		' WndHeightOld is compared with the parsed text, so leaving the box unedited skips
		' validation and the repaint; text that does not parse counts as 0 here.
		If WndHeightOld = StrToDbl(WndHeight.Text) Then Exit Sub
		
		' Val reads leading digits, so "abc" gives 0 and "-5" gives -5, both rejected; "12abc"
		' gives 12 and passes, although StrToDbl reads it as 0.
		If Val(WndHeight.Text) <= 0 Or WndHeight.Text = "" Then
			' Brings this form forward first so the error box opens over it.
			ifuncAppActivate()
            MessageBox.Show("入力値が誤っています。", Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
			WndHeight.Text = CStr(WndHeightOld)
			
			' Sends focus back to the box and runs its Enter handler directly, matching the width
			' and pane-count handlers.
			WndHeight.Focus()
			WndHeight_Enter(WndHeight, New System.EventArgs())
			Exit Sub
		End If
		
		ChangeObjName()
		Display.Refresh()
	End Sub
	
	''' <summary>
	''' Records the current count as the value WndNo_Leave compares against and rolls back to, then
	''' selects the trimmed text so typing replaces it.
	''' </summary>
	Private Sub WndNo_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles WndNo.Enter
		WndNoOld = Val(Trim(WndNo.Text))
		Dim SelLen As Integer = Len(Trim(WndNo.Text))
		WndNo.SelectionStart = 0
		WndNo.SelectionLength = SelLen
	End Sub
	
	Private Sub WndNo_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles WndNo.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		' Enter (code 13) applies the count at once instead of waiting for focus to leave.
		If KeyAscii = 13 Then
			WndNo_Leave(WndNo, New System.EventArgs())
		End If
		If KeyAscii = 13 Then
			WndNo_Leave(WndNo, New System.EventArgs())
		End If
		' KeyChar is written back from KeyAscii, and a code of 0 marks the key handled so the box
		' drops it.
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	
	''' <summary>
	''' Validates the pane count (1 to 10), resizes the grid to one column per pane plus a total
	''' column, fills any new pane columns with defaults, recomputes the total and records the count
	''' as accepted.
	''' </summary>
	Private Sub WndNo_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles WndNo.Leave
		
		If WndNoOld = StrToDbl(WndNo.Text) Then Exit Sub
		
        ' "12" is above 10 and is rolled back with the pane-limit message; "0", "-2", "abc" and ""
        ' give Val 0 or less and take the general error branch.
        If Val(WndNo.Text) > 10 Then
            ' Restore the last accepted value (before the message: the preview repaints from it),
            ' return focus, and rerun Enter so the old value is stored again and the text is selected.
            WndNo.Text = CStr(WndNoOld)
            ifuncAppActivate()
            MessageBox.Show("連窓数は10以下です。", Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)

            WndNo.Focus()
            WndNo_Enter(WndNo, New System.EventArgs())
            Exit Sub

        ElseIf Val(WndNo.Text) <= 0 Or WndNo.Text = "" Then
            WndNo.Text = CStr(WndNoOld)
            ifuncAppActivate()
            MessageBox.Show("入力値が誤っています。", Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)

            WndNo.Focus()
            WndNo_Enter(WndNo, New System.EventArgs())
            Exit Sub
        End If
		
		' CShort rounds to even, so "3.6" becomes 4 and "2.5" becomes 2; the box is rewritten with
		' the whole number so later reads agree with wc.
		Dim wc As Short = CShort(Val(WndNo.Text))
		WndNo.Text = CStr(wc)
		
		' Two more columns than panes: with wc = 3, Cols is 5, panes use columns 1 to 3 and the
		' total goes in column 4 (wc + 1).
		Grid1.Cols = wc + 2
        ' Preserve keeps every existing pane's open side. Indices run from 0 to wc, and panes
        ' use 1 to wc; only newly added panes get a side below.
        ReDim Preserve strOpenList(wc)
				
		'現在のセル位置より小さい場合
		If StrToDbl(WndNo.Text) < lngCurGrid Then
			' lngCurGrid would point past the last pane, so it is clamped to the new last pane and
			' the grid_rensou click handler is run with (-1, -1) cell arguments.
			lngCurGrid = CInt(WndNo.Text)
			grid_rensou_CellClick(grid_rensou, New DataGridViewCellEventArgs(-1, -1))
			
		Else 
			
			Dim i As Integer
			' In this branch only a larger count adds columns: going from WndLCount = 2 to wc = 5
			' fills panes 3, 4 and 5.
			If WndLCount < wc Then
				For i = WndLCount + 1 To wc
					' Each new pane column gets width 600, alignment code 2 and its pane number as
					' the row 0 text.
					Grid1.ColWidth(i) = 600
					Grid1.FixedAlignment(i) = 2
					Grid1.Row = 0
					Grid1.Col = i
					Grid1.ColAlignment(i) = 2
					Grid1.Text = Str(i)
					Grid1.Row = 1
					' Row 1 holds the window type name; it is read back and, when it equals the
					' "片開" literal, the pane's side comes from the OPenType options: index 1
					' checked gives "右", otherwise "左". Other types leave the slot Nothing as
					' ReDim made it.
					Grid1.Text = strWindName
					If Grid1.Text = "片開" Then
						If OPenType(1).Checked = True Then
							strOpenList(i) = "右"
						Else
							strOpenList(i) = "左"
						End If
					End If
					Grid1.Row = 2
					' New panes start with the width currently in WndWid.
					Grid1.Text = WndWid.Text
				Next 
			End If
		End If
		Dim WndLDif As Short = CShort(wc - WndLCount)
		' The column after the last pane (wc + 1) is rebuilt on every accepted count as the total
		' column: header "合計", width 700, empty type row.
		Grid1.Row = 0
		Grid1.Col = wc + 1
		Grid1.ColWidth(wc + 1) = 700
		Grid1.Text = "合計"
		Grid1.FixedAlignment(wc + 1) = 2
		Grid1.Row = 1
		Grid1.Text = ""
		Grid1.Row = 2
		' Row is 2 and Col is wc + 1 when ChangeTotal runs.
		ChangeTotal()
		Grid1.ColAlignment(wc + 1) = 2
		
		' Updated only after the columns are built, because the fill loop uses the old value to
		' find which columns are new.
		WndLCount = CShort(Val(WndNo.Text))
		
		
		ChangeObjName()
		Display.Refresh()
		
		' Storing the accepted count last means a later Leave without an edit exits at the first
		' check.
		WndNoOld = StrToDbl(WndNo.Text)
	End Sub
	
	Private Sub WndWid_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles WndWid.Enter
		WndWidOld = Val(Trim(WndWid.Text))
		Dim SelLen As Integer = Len(Trim(WndWid.Text))
		WndWid.SelectionStart = 0
		WndWid.SelectionLength = SelLen
	End Sub
	
    ''' <summary>
    ''' Enter (13) applies the width immediately; every key also goes through AllowPositiveReal.
    ''' </summary>
    Private Sub WndWid_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles WndWid.KeyPress
		
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Then
			WndWid_Leave(WndWid, New System.EventArgs())
		End If
		' If AllowPositiveReal leaves KeyAscii at 0, the key is marked handled below and is
		' dropped.
		MgCommon.AllowPositiveReal(WndWid, KeyAscii)
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
		
	End Sub
	
	''' <summary>
	''' Validates the width and writes it to row 2 of column lngCurGrid; the total is recomputed
	''' unless TanWnd is checked, in which case the value is kept in TWWid instead.
	''' </summary>
	Private Sub WndWid_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles WndWid.Leave
		
		If WndWidOld = StrToDbl(WndWid.Text) Then Exit Sub
		
		If Val(WndWid.Text) <= 0 Or WndWid.Text = "" Then
			ifuncAppActivate()
            MessageBox.Show("入力値が誤っています。", Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
			
			WndWid.Text = CStr(WndWidOld)
			
			WndWid.Focus()
			WndWid_Enter(WndWid, New System.EventArgs())
			Exit Sub
		End If
		
		Grid1.Col = lngCurGrid
		Grid1.Row = 2
		Grid1.Text = WndWid.Text
		
		If TanWnd.Checked = True Then
			TWWid = StrToDbl(WndWid.Text)
		Else
			ChangeTotal()
		End If
		
		ChangeObjName()
		Display.Refresh()
		
	End Sub
	
	''' <summary>
	''' Parses text as Double, returning 0 for Nothing, blank or unparsable text instead of
	''' throwing: " 12.5 " gives 12.5, "abc" gives 0.
	''' </summary>
	Private Function StrToDbl(ByVal str As String) As Double
		
		Dim d As Double = 0.0
		If Not str Is Nothing Then
			Dim t As String = str.Trim
			If t <> String.Empty Then
				Try
					d = Convert.ToDouble(t)
				Catch
				End Try
			End If
		End If
		Return d
	End Function
	
	
	''' <summary>
	''' Activates this form, ignoring any exception the call raises.
	''' </summary>
	Private Sub ifuncAppActivate()
        Try
            Activate()
        Catch
        End Try
	End Sub
	
	
	
	''' <summary>
	''' Gives a DataGridView cursor-style access: set Row and Col, then read or write Text.
	''' Positions are 1-based and position 0 addresses a header.
	''' </summary>
	Private Class GridAgent
		Public gv As DataGridView
		Public Row As Integer
		Public Col As Integer
		Public Sub New(ByVal dgv As DataGridView)
			gv = dgv
		End Sub
		Public Property Text() As String
			Get
				' Reads the data cell at (Col - 1, Row - 1); header positions are handled only by
				' the setter.
				Return gv(Col - 1, Row - 1).Value.ToString
			End Get
			Set(ByVal Value As String)
				' Col 0 writes the header of data row Row - 1, otherwise Row 0 writes the header
				' text of column Col - 1, and any other pair writes the cell; Row 0, Col 3 sets
				' the third column's header.
				Dim c As Integer = Col - 1
				Dim r As Integer = Row - 1
				If c < 0 Then
					gv.Rows(r).HeaderCell.Value = Value
				ElseIf r < 0 Then
					gv.Columns(c).HeaderText = Value
				Else
					gv(c, r).Value = Value
				End If
			End Set
		End Property
		''' <summary>
		''' The count includes the header position: Cols = 5 gives 4 data columns, addressed as Col
		''' 1 to 4.
		''' </summary>
		Public WriteOnly Property Cols() As Integer
			Set(ByVal Value As Integer)
				gv.ColumnCount = Value - 1
			End Set
		End Property
		''' <summary>
		''' Same offset for rows: Rows = 4 gives 3 data rows.
		''' </summary>
		Public WriteOnly Property Rows() As Integer
			Set(ByVal Value As Integer)
				gv.RowCount = Value - 1
			End Set
		End Property
		''' <summary>
		''' Widths are divided by 10 for the row header and by 15 for data columns, rounded by CInt:
		''' 600 gives 40 pixels, 700 gives 47 (46.67 rounded). Data columns are also made
		''' unsortable.
		''' </summary>
		Public WriteOnly Property ColWidth(ByVal col As Integer) As Integer
			Set(ByVal width As Integer)
				Dim c As Integer = col - 1
				If c < 0 Then
					gv.RowHeadersWidth = CInt(width / 10)
				Else
					gv.Columns(c).Width = CInt(width / 15)
					gv.Columns(c).SortMode = DataGridViewColumnSortMode.NotSortable
				End If
			End Set
		End Property
		''' <summary>
		''' Only code 2 is accepted and maps to bottom-left; any other code throws. Col 0 sets the
		''' row headers' default style, other columns their cells' default style.
		''' </summary>
		Public WriteOnly Property FixedAlignment(ByVal col As Integer) As Integer
			Set(ByVal align As Integer)
				Dim c As Integer = col - 1
				If align = 2 Then
					If c < 0 Then
						gv.RowHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomLeft
					Else
						gv.Columns(c).DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomLeft
					End If
				Else
					Throw New Exception("判定できないアライメント")
				End If
			End Set
		End Property
		''' <summary>
		''' Behaves exactly like FixedAlignment, writing the same style on the same column.
		''' </summary>
		Public WriteOnly Property ColAlignment(ByVal col As Integer) As Integer
			Set(ByVal align As Integer)
				Dim c As Integer = col - 1
				If align = 2 Then
					If c < 0 Then
						gv.RowHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomLeft
					Else
						gv.Columns(c).DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomLeft
					End If
				Else
					Throw New Exception("判定できないアライメント")
				End If
			End Set
		End Property
	End Class
	
End Class


Namespace Dravarel
    Namespace MgFuncs
        ''' <summary>
        ''' Holds one process-wide link to a running CAD session; all state is Shared and the
        ''' private constructor leaves Instance as the only object. ConvStart and
        ''' SetActiveMicroGDSWindow use the session id and window handle that Initialize stores, and
        ''' Shutdown undoes the thread attachment.
        ''' </summary>
        Public NotInheritable Class MgSession
            Private Sub New()
            End Sub
            ' Start MicroGDS Conversation Timeout = 10秒
            Private Const mg_timeout As Integer = 10000
            Private Shared ReadOnly _instance As New MgSession()
            Private Shared mg_sessionId As Integer = 0
            Private Shared mg_WindowHandle As System.IntPtr = IntPtr.Zero
            Private Shared mg_ThreadId As Integer = 0
            ''' <summary>
            ''' One shared conversation; ConvStart and ConvStop test its Started flag, so repeated
            ''' calls do not start or stop it twice.
            ''' </summary>
            Private Shared mg_cv As New Global.Dravarel.MGDS.Conversation()
            ''' <summary>
            ''' False until Initialize finishes every step, and again after Shutdown; the public
            ''' setter lets callers change it as well.
            ''' </summary>
            Private Shared mg_IsReady As Boolean = False

            Public Shared ReadOnly Property Instance() As MgSession
                Get
                    Return _instance
                End Get
            End Property

            Public Shared ReadOnly Property SessionID() As Integer
                Get
                    Return mg_sessionId
                End Get
            End Property

            Public Shared Property IsReady() As Boolean
                Get
                    Return mg_IsReady
                End Get
                Set
                    mg_IsReady = Value
                End Set
            End Property

            'MicroGDSの起動数を返す
            Public Shared Function GetSessionCount() As Integer
                GetSessionCount = Global.Dravarel.MGDS.Cad.GetSessionCount()
            End Function

            'MicroGDS セッション初期化/スレッドアタッチ
            Public Shared Sub Initialize()
                ' Cleared first so a call that throws leaves the session marked not ready.
                mg_IsReady = False
                Dim n As Integer
                Dim ret As Boolean
                '現在実行中のMicroGDSの数を調べる
                n = GetSessionCount()
                If n < 1 Then
                    Throw New Exception("MicroGDSが起動されていません。")
                End If
                ' MicroGDSのコンテキストを取得
                Dim ids(1) As Integer
                ' Asks for at most one id; only ids(0) is used, so with several sessions running
                ' the first one reported is attached.
                n = Global.Dravarel.MGDS.Cad.GetSessionIDs(ids, 1)
                If n = 0 Then
                    Throw New Exception("初期化可能なMicroGDSがありません。")
                End If
                mg_sessionId = ids(0)
                ' MicroGDSのスレッドとアタッチ
                ret = AttachToMicroGDS(mg_sessionId)
                ' On attach failure the stored id is reset to 0 before throwing.
                If ret = False Then
                    mg_sessionId = 0
                    Throw New Exception("MicroGDSのスレッドとアタッチできません。")
                End If
                mg_IsReady = True
            End Sub

            'MicroGDS セッション終了/スレッドデタッチ
            Public Shared Sub Shutdown()
                ' MicroGDSのスレッドからデタッチする
                DetachToMicroGDS()
                ' Marked not ready whatever the detach returned, since that result is ignored.
                mg_IsReady = False
            End Sub

            'MicroGDS Windowをアクティブにする
            Public Shared Function SetActiveMicroGDSWindow() As Boolean
                ' False when no handle is stored or its window no longer exists, otherwise the
                ' result of bringing it to the foreground.
                SetActiveMicroGDSWindow = Win32API.ActiveMgWindow(mg_WindowHandle)
            End Function

            'MicroGDSに対してGDSに対し、スクリプトやmgxを実行指示をする
            Public Shared Sub ConvStart()
                ' Starts with the stored session id and the timeout only when no conversation is
                ' running.
                If mg_cv.Started = False Then
                    mg_cv.Start(mg_sessionId, mg_timeout)
                End If
            End Sub

            'MicroGDSに対する要求を終了する
            Public Shared Sub ConvStop()
                If mg_cv.Started = True Then
                    mg_cv.Stop()
                End If
            End Sub

            ''' <summary>
            ''' Finds the session's window and thread, then attaches this thread's input to that
            ''' thread; handle and thread id are stored only when both steps succeed.
            ''' </summary>
            Private Shared Function AttachToMicroGDS(ByVal mgSessionID As Integer) As Boolean
                Dim AhWnd As IntPtr
                Dim nTid As Integer
                Dim ret As Boolean
                AhWnd = IntPtr.Zero
                nTid = 0
                ret = Win32API.GetMgProcessInfo(AhWnd, nTid, mgSessionID)
                If ret = False Then
                    Return False
                End If
                ret = Win32API.AttachMgProcess(nTid)
                If ret = False Then
                    Return False
                End If
                mg_WindowHandle = AhWnd
                mg_ThreadId = nTid
                Return True
            End Function

            Private Shared Function DetachToMicroGDS() As Boolean
                Dim ret As Boolean
                ' Nothing to undo when no attach is recorded or the window is already gone; both
                ' cases report True without calling AttachThreadInput.
                If mg_WindowHandle = IntPtr.Zero Or mg_ThreadId = 0 Then
                    Return True
                End If
                ret = Win32API.IsExistMgWindow(mg_WindowHandle)
                If ret = False Then
                    Return True
                End If
                ret = Win32API.DetachMgProcess(mg_ThreadId)
                ' Cleared whatever the detach returned, so a later call returns True at once.
                mg_WindowHandle = IntPtr.Zero
                mg_ThreadId = 0
                Return ret
            End Function
        End Class

        ''' <summary>
        ''' Thin wrappers over user32 and kernel32 calls; the window search passes its result from
        ''' the EnumWindows callback back through the two shared fields below.
        ''' </summary>
        Class Win32API

            Private Shared s_gdsWindowHandle As IntPtr = IntPtr.Zero
            Private Shared s_gdsThreadId As Integer = 0

            'GetMgProcessInfo関連
            Private Declare Function EnumWindows Lib "user32.dll" (ByVal lpEnumFunc As EnumWindowsProc, ByVal lParam As Integer) As Integer
            Private Declare Function GetWindowThreadProcessId Lib "user32.dll" (ByVal hWnd As IntPtr, ByRef lpdwProcessId As Integer) As Integer
            Private Declare Function GetWindowText Lib "user32.dll" Alias "GetWindowTextA" (ByVal hWnd As IntPtr, ByVal lpString As System.Text.StringBuilder, ByVal nMaxCount As Integer) As Integer
            Private Declare Function GetClassName Lib "user32.dll" Alias "GetClassNameA" (ByVal hWnd As IntPtr, ByVal lpClassName As System.Text.StringBuilder, ByVal nMaxCount As Integer) As Integer
            Delegate Function EnumWindowsProc(ByVal hWnd As IntPtr, ByVal lParam As Integer) As Boolean
            'AttachMgProcess,DetachMgProcess関連
            Private Declare Function GetCurrentThreadId Lib "kernel32.dll" Alias "GetCurrentThreadId" () As Integer
            Private Declare Function AttachThreadInput Lib "user32.dll" Alias "AttachThreadInput" (ByVal idAttach As Integer, ByVal idAttachTo As Integer, ByVal fAttach As Boolean) As Integer
            'IsExistMgWindow関連
            Private Declare Function IsWindow Lib "user32.dll" Alias "IsWindow" (ByVal hWnd As IntPtr) As Integer
            'ActiveMgWindow関連
            Private Declare Function SetForegroundWindow Lib "user32.dll" Alias "SetForegroundWindow" (ByVal hWnd As IntPtr) As Integer

            ''' <summary>
            ''' Enumerates top-level windows and returns the first one GetWindows accepts, with its
            ''' thread id; with no match it returns False and zeroed outputs.
            ''' </summary>
            Public Shared Function GetMgProcessInfo(ByRef mgHWnd As IntPtr, ByRef mgTId As Integer, ByVal mgSessionID As Integer) As Boolean
                Dim lpEWP As EnumWindowsProc
                Dim ret As Integer
                Dim lParam As Integer
                lpEWP = AddressOf GetWindows 'コールバック関数
                ' The session id travels as lParam and is matched against each window's owning
                ' process id.
                lParam = mgSessionID
                ' Reset before enumerating so a result from an earlier search cannot be returned.
                s_gdsWindowHandle = IntPtr.Zero
                s_gdsThreadId = 0
                ' Success is judged only by whether the callback filled the shared fields, not by
                ' this return value.
                ret = EnumWindows(lpEWP, lParam)
                If s_gdsWindowHandle = IntPtr.Zero Or s_gdsThreadId = 0 Then
                    mgHWnd = System.IntPtr.Zero
                    mgTId = 0
                    Return False
                End If
                mgHWnd = s_gdsWindowHandle
                mgTId = s_gdsThreadId
                Return True
            End Function

            ''' <summary>
            ''' Attaches the calling thread's input to the given thread; AttachThreadInput returns 0
            ''' on failure, mapped to False.
            ''' </summary>
            Public Shared Function AttachMgProcess(ByVal mgTId As Integer) As Boolean
                Dim idAttachTo As Integer
                Dim fAttach As Boolean
                Dim ret As Integer
                idAttachTo = GetCurrentThreadId()
                fAttach = True
                ret = AttachThreadInput(idAttachTo, mgTId, fAttach)
                If ret = 0 Then
                    Return False
                End If
                Return True
            End Function

            Public Shared Function IsExistMgWindow(ByVal mgHWnd As IntPtr) As Boolean
                Dim ret As Integer
                ret = IsWindow(mgHWnd)
                If ret = 0 Then
                    Return False
                End If
                Return True
            End Function

            ''' <summary>
            ''' Same call as AttachMgProcess with fAttach False, which removes the attachment.
            ''' </summary>
            Public Shared Function DetachMgProcess(ByVal mgTId As Integer) As Boolean
                Dim idAttachTo As Integer
                Dim fAttach As Boolean
                Dim ret As Integer
                idAttachTo = GetCurrentThreadId()
                fAttach = False
                ret = AttachThreadInput(idAttachTo, mgTId, fAttach)
                If ret = 0 Then
                    Return False
                End If
                Return True
            End Function

            ''' <summary>
            ''' Checks the handle still names a window before asking for foreground; either call
            ''' returning 0 gives False.
            ''' </summary>
            Public Shared Function ActiveMgWindow(ByVal mgHWnd As IntPtr) As Boolean
                Dim ret As Integer
                ret = IsWindow(mgHWnd)
                If ret = 0 Then
                    Return False
                End If
                ret = SetForegroundWindow(mgHWnd)
                If ret = 0 Then
                    Return False
                End If
                Return True
            End Function

            ''' <summary>
            ''' Returning True continues the enumeration and False stops it, so the first matching
            ''' window ends the search.
            ''' </summary>
            Private Shared Function GetWindows(ByVal hWnd As IntPtr, ByVal lParam As Integer) As Boolean
                Dim ret As Integer = -1
                Dim id As Integer = 0
                Dim tid As Integer = 0

                Dim ws As System.Text.StringBuilder = Nothing
                Dim cs As System.Text.StringBuilder = Nothing
                ' Returns the thread id and fills id with the owning process id.
                tid = GetWindowThreadProcessId(hWnd, id)
                If id.Equals(lParam) Then
                    ws = New System.Text.StringBuilder(256)
                    ret = GetWindowText(hWnd, ws, ws.Capacity)
                    ' A window with an empty title (length 0), or whose class name cannot be read,
                    ' is skipped.
                    If ret Then
                        cs = New System.Text.StringBuilder(256)
                        ret = GetClassName(hWnd, cs, cs.Capacity)
                        If ret Then
                            Dim s As String = ws.ToString
                            ' Only titles starting with this prefix count; the class name is read
                            ' but not compared.
                            If s.StartsWith("MicroGDS") Then
                                s_gdsWindowHandle = hWnd
                                s_gdsThreadId = tid
                                Return False
                            End If
                        End If
                    End If
                End If
                Return True
            End Function

        End Class
    End Namespace
End Namespace

Namespace My.Resources
    
    '''<summary>
    '''  ローカライズされた文字列などを検索するための、厳密に型指定されたリソース クラスです。
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "2.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>  _
    Friend Module Resources
        
        ''' <summary>
        ''' Created on first use of ResourceManager and reused afterwards.
        ''' </summary>
        Private resourceMan As Global.System.Resources.ResourceManager
        
        Private resourceCulture As Global.System.Globalization.CultureInfo
        
        '''<summary>
        '''  このクラスで使用されているキャッシュされた ResourceManager インスタンスを返します。
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    ' Looks up the "Window.Resources" base name in this assembly.
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("Window.Resources", GetType(Resources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property
        
        '''<summary>
        '''  このリソース・クラスを使用してすべてのリソースを検索するための、厳密に型指定されたリソース クラスをオーバーライドします。
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                ' Nothing by default, in which case lookups use the current UI culture.
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property
        
        '''<summary>
        '''  型 System.Drawing.Bitmap のローカライズされたリソースを検索します。
        '''</summary>
        Friend ReadOnly Property bmp1() As System.Drawing.Bitmap
            Get
                ' GetObject returns Nothing for a missing name, and the cast then yields Nothing
                ' rather than throwing.
                Dim obj As Object = ResourceManager.GetObject("bmp1", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  型 System.Drawing.Bitmap のローカライズされたリソースを検索します。
        '''</summary>
        Friend ReadOnly Property bmp2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("bmp2", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  型 System.Drawing.Bitmap のローカライズされたリソースを検索します。
        '''</summary>
        Friend ReadOnly Property bmp3() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("bmp3", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
