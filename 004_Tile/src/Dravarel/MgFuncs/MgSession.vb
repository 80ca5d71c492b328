Imports Dravarel.MGDS
Imports Tile.Dravarel.MgFuncs.Win32API

Namespace Dravarel.MgFuncs

''' <summary>
''' MicroGDSとの制御関数群
''' </summary>
''' <remarks></remarks>
Public NotInheritable Class MgSession

#Region "変数定義"

  ''' <summary>
  ''' Timeout passed to Conversation.Start for every channel opened by ConvStart.
  ''' </summary>
  Private Const mg_timeout As Integer = 10000

  ''' <summary>
  ''' All state is held in Shared fields, so this instance carries none of its own.
  ''' </summary>
  Private Shared ReadOnly _instance As New MgSession

  Private Shared mg_sessionId As Integer = 0
  Private Shared mg_WindowHandle As IntPtr = IntPtr.Zero
  Private Shared mg_ThreadId As Integer = 0
  Private Shared mg_cv As New Conversation
  Private Shared mg_IsReady As Boolean = False

#End Region

#Region "コンストラクタ"

  ''' <summary>
  ''' Private so that Instance is the only instance.
  ''' </summary>
  Private Sub New()

  End Sub

#End Region

#Region "プロパティ"

  ''' <summary>
  ''' MgSessionの唯一のインスタンスを取得
  ''' </summary>
  ''' <value>唯一のインスタンス</value>
  ''' <returns>唯一のインスタンス</returns>
  ''' <remarks></remarks>
  Public Shared ReadOnly Property Instance() As MgSession
    Get
      Return _instance
    End Get
  End Property

  ''' <summary>
  ''' 接続しているセッションIDを取得します。
  ''' </summary>
  ''' <value>セッションID</value>
  ''' <returns>セッションID</returns>
  ''' <remarks></remarks>
  Public Shared ReadOnly Property SessionID() As Integer
    Get
      Return mg_sessionId
    End Get
  End Property


  ''' <summary>
  ''' 接続する準備ができているかを設定・取得します。
  ''' </summary>
  ''' <value>接続する準備ができているかのフラグ</value>
  ''' <returns>接続する準備ができているかのフラグ</returns>
  ''' <remarks></remarks>
  Public Shared Property IsReady() As Boolean
    Get
      Return mg_IsReady
    End Get
    Set(ByVal value As Boolean)
      mg_IsReady = value
    End Set
  End Property

#End Region

#Region "公開メソッド"

  ''' <summary>
  ''' 起動済みのセッションの数を返す。
  ''' </summary>
  ''' <returns>起動済みのセッション数</returns>
  ''' <remarks></remarks>
  Public Shared Function GetSessionCount() As Integer

    Return Cad.GetSessionCount()

  End Function

  ''' <summary>
  ''' 起動している MicroGDS のセッションを取得し、そのスレッドにアタッチする。
  ''' </summary>
  Public Shared Sub Initialize()

    ' Cleared first so that any exception thrown below leaves IsReady False.
    mg_IsReady = False

    Dim intRet As Integer
    Dim bolRet As Boolean


    '起動しているMicroGDSの数を取得する
    intRet = GetSessionCount()

    If intRet < 1 Then
      Throw New Exception("MicroGDSが起動されていません。")
    End If

    '起動しているMicroGDSのセッションIDを取得する。
    Dim Cid(1) As Integer
    ' Only one ID is requested and only Cid(0) is used, so with several sessions running just one
    ' is attached.
    intRet = Cad.GetSessionIDs(Cid, 1)

    If intRet = 0 Then
      Throw New Exception("初期化可能なMicroGDSがありません。")
    End If

    mg_sessionId = Cid(0)

    'Window,Threadをアタッチする。
    bolRet = MgSession.AttachToMicroGDS(mg_sessionId)

    If bolRet = False Then
      ' Reset so SessionID does not report a session that was never attached.
      mg_sessionId = 0
      Throw New Exception("MicroGDSのスレッドとアタッチできません。")
    End If

    ' Set only after the window handle and thread ID have both been stored by AttachToMicroGDS.
    mg_IsReady = True

  End Sub

  ''' <summary>
  ''' MicroGDS のスレッドからデタッチする。
  ''' </summary>
  ''' <remarks></remarks>
  Public Shared Sub Shutdown()

    DetachToMicroGDS()

    ' Cleared whatever DetachToMicroGDS returns.
    mg_IsReady = False

  End Sub

  ''' <summary>
  ''' MicroGDS のウィンドウをアクティブ化する。
  ''' </summary>
  ''' <returns> True
  '''           成功 False
  ''' 失敗</returns>
  ''' <remarks></remarks>
  Public Shared Function SetActiveMicroGDSWindow() As Boolean

    Return ActiveMgWindow(mg_WindowHandle)

  End Function

  ''' <summary>
  ''' 通信路をオープンする。
  ''' </summary>
  ''' <remarks></remarks>
  Public Shared Sub ConvStart()

    If mg_cv.Started = False Then
      ' Uses the session ID stored by Initialize; before Initialize it is 0. A channel that is
      ' already started is left as it is.
      mg_cv.Start(mg_sessionId, mg_timeout)
    End If

  End Sub

  ''' <summary>
  ''' 通信路をクローズする。
  ''' </summary>
  ''' <remarks></remarks>
  Public Shared Sub ConvStop()

    ' Stopping a channel that was never started is a no-op.
    If mg_cv.Started = True Then
      mg_cv.Stop()
    End If

  End Sub

#End Region

#Region "プライベートメソッド"

  ''' <summary>
  ''' ターゲットとなる MicroGDS のプロセス情報を取得してアタッチする。
  ''' </summary>
  ''' <param name="mgSessionID">MicroGDS のセッション ID</param>
  ''' <returns> True
  '''           成功 False
  ''' 失敗</returns>
  ''' <remarks></remarks>
  Private Shared Function AttachToMicroGDS(ByVal mgSessionID As Integer) As Boolean

    Dim bolRet As Boolean


    '指定されたセッション番号のMicroGDSに接続できるか確認する
    'WinAPIを使用してGDSの情報を取得
    Dim hWnd As New IntPtr
    Dim mgThreadId As Integer = 0

    bolRet = Win32API.GetMgProcessInfo(hWnd, mgThreadId, mgSessionID)

    If bolRet = False Then
      Return False
    End If


    'プロセスにアタッチする。
    bolRet = Win32API.AttachMgProcess(mgThreadId)

    If bolRet = False Then
      Return False
    End If

    ' Stored only after the attach succeeds; a zero handle or thread ID means no attachment.
    mg_WindowHandle = hWnd
    mg_ThreadId = mgThreadId

    Return True

  End Function

  ''' <summary>
  ''' MicroGDS のプロセスからデタッチする。
  ''' </summary>
  ''' <returns> True
  '''           成功 False
  ''' 失敗</returns>
  ''' <remarks></remarks>
  Private Shared Function DetachToMicroGDS() As Boolean

    Dim bolRet As Boolean

    '未接続の場合
    If mg_WindowHandle = IntPtr.Zero Or mg_ThreadId = 0 Then
      Return True
    End If

    'ウィンドウの確認をする
    bolRet = Win32API.IsExistMgWindow(mg_WindowHandle)

    'ハンドルが解放されている場合
    If bolRet = False Then
      Return True
    End If

    'プロセスからデタッチする。
    bolRet = Win32API.DetachMgProcess(mg_ThreadId)

    'Windowのハンドルとスレッド番号を消去する。
    mg_WindowHandle = IntPtr.Zero
    mg_ThreadId = 0

    Return bolRet

  End Function

#End Region

End Class

End Namespace

Namespace Dravarel.MgFuncs

''' <summary>
''' Win32APIを使った変換関連の機能
''' </summary>
''' <remarks></remarks>
Friend Class Win32API

  Private Declare Function EnumWindows Lib "user32.dll" _
(ByVal lpEnumFunc As EnumWindowsProc, ByVal lParam As Integer) As Integer

  Private Declare Function GetWindowThreadProcessId Lib "user32.dll" _
      (ByVal hWnd As IntPtr, ByRef lpdwProcessId As Integer) As Integer

  Private Declare Function GetWindowText Lib "user32.dll" _
      Alias "GetWindowTextA" (ByVal hWnd As IntPtr, _
      ByVal lpString As System.Text.StringBuilder, ByVal nMaxCount As Integer) As Integer

  Private Declare Function GetClassName Lib "user32.dll" _
      Alias "GetClassNameA" (ByVal hWnd As IntPtr, _
      ByVal lpClassName As System.Text.StringBuilder, ByVal nMaxCount As Integer) As Integer

  Private Declare Function GetCurrentThreadId Lib "kernel32.dll" () As Integer
  Private Declare Function AttachThreadInput Lib "user32.dll" _
       (ByVal idAttach As Integer, ByVal idAttachTo As Integer, _
      ByVal fAttach As Boolean) As Integer

  Public Delegate Function EnumWindowsProc(ByVal hWnd As IntPtr, _
                                       ByVal lParam As Integer) As Boolean
  Private Declare Function IsWindow Lib "user32.dll" _
                            (ByVal hWnd As IntPtr) As Integer

  Private Declare Function SetForegroundWindow Lib "user32.dll" _
                            (ByVal hWnd As IntPtr) As Integer


  'GDSのウィンドウハンドル
  Private Shared s_gdsWindowHandle As IntPtr = IntPtr.Zero
  'GDSのスレッド番号
  Private Shared s_gdsThreadId As Integer = 0


  '**************************************
  ' 公開メソッド
  '**************************************
  ''' <summary>
  ''' ターゲットとなる MicroGDS のプロセス情報を返す。
  ''' </summary>
  ''' <param name="mgHWnd">[i/o]
  ''' MicroGDS のウィンドウハンドルを返す。</param>
  ''' <param name="mgTId">[i/o]
  ''' MicroGDS のスレッド ID を返す。</param>
  ''' <param name="mgSessionID"> [in]
  ''' MicroGDS のセッション ID</param>
  ''' <returns> True
  '''           成功 False
  ''' 失敗</returns>
  ''' <remarks></remarks>
  Public Shared Function GetMgProcessInfo(ByRef mgHWnd As IntPtr, ByRef mgTId As Integer, _
                                                   ByVal mgSessionID As Integer) As Boolean

    ' Enumerate the top-level windows.
    ' For the window of the given process, obtain the window handle and thread ID.
    Dim renum As New EnumWindowsProc(AddressOf GetWindows)
    s_gdsWindowHandle = IntPtr.Zero
    s_gdsThreadId = 0

    ' 定義したコールバック関数にハンドルを渡す
    ' GetWindows関数がコールバック関数

    EnumWindows(renum, mgSessionID)

    'ウィンドウのハンドルが取得できない場合
    If s_gdsWindowHandle = IntPtr.Zero Or s_gdsThreadId = 0 Then
      mgHWnd = IntPtr.Zero
      mgTId = 0
      Return False
    Else
      mgHWnd = s_gdsWindowHandle
      mgTId = s_gdsThreadId
      Return True
    End If

  End Function

  ''' <summary>
  ''' ターゲットとなる MicroGDS のスレッドにアタッチする。
  ''' </summary>
  ''' <param name="mgTId"> [in]
  ''' MicroGDS のスレッド ID</param>
  ''' <returns> True
  '''           成功 False
  ''' 失敗</returns>
  ''' <remarks></remarks>
  Public Shared Function AttachMgProcess(ByVal mgTId As Integer) As Boolean

    Dim cThread As Integer
    Dim intRet As Integer

    cThread = GetCurrentThreadId()

    ' Attaching uses the calling thread's ID, so DetachMgProcess must be called from the same
    ' thread or it detaches a different pair.
    intRet = AttachThreadInput(cThread, mgTId, True)

    If intRet = 0 Then
      Return False
    End If

    Return True

  End Function

  ''' <summary>
  ''' ターゲットとなる MicroGDS のウィンドウが存在するかチェックする。
  ''' </summary>
  ''' <param name="mgHWnd">MicroGDS のウィンドウハンドル</param>
  ''' <returns> True
  '''           存在する False
  ''' 存在しない</returns>
  ''' <remarks></remarks>
  Public Shared Function IsExistMgWindow(ByVal mgHWnd As IntPtr) As Boolean

    Dim intRet As Integer

    intRet = IsWindow(mgHWnd)

    If intRet = 0 Then
      Return False
    Else
      Return True
    End If


  End Function

  ''' <summary>
  ''' ターゲットとなる MicroGDS のスレッドからデタッチする。
  ''' </summary>
  ''' <param name="mgTId"> [in]
  ''' MicroGDS のスレッド ID</param>
  ''' <returns> True
  '''           成功 False
  ''' 失敗</returns>
  ''' <remarks></remarks>
  Public Shared Function DetachMgProcess(ByVal mgTId As Integer) As Boolean

    Dim cThread As Integer
    Dim intRet As Integer

    cThread = GetCurrentThreadId()

    ' Passing False undoes the input sharing set up by AttachMgProcess for the current thread and
    ' mgTId.
    intRet = AttachThreadInput(cThread, mgTId, False)

    If intRet = 0 Then
      Return False
    End If

    Return True

  End Function

  ''' <summary>
  ''' MicroGDS のウィンドウをアクティブ化する。
  ''' </summary>
  ''' <param name="mgHWnd"> [in]
  ''' MicroGDS のウィンドウハンドル</param>
  ''' <returns> True
  '''           成功 False
  ''' 失敗</returns>
  ''' <remarks></remarks>
  Public Shared Function ActiveMgWindow(ByVal mgHWnd As IntPtr) As Boolean

    Dim intRet As Integer

    ' ウィンドウが存在する場合アクティブにする
    intRet = IsWindow(mgHWnd)

    If intRet = 0 Then
      Return False
    End If

    ' Returns 0 when Windows does not bring the window to the front; this is reported as failure.
    intRet = SetForegroundWindow(mgHWnd)
    If intRet = 0 Then
      Return False
    End If

    Return True

  End Function

  ''' <summary>
  ''' ウィンドウ情報を取得する
  ''' </summary>
  ''' <param name="hWnd">ウィンドウハンドル</param>
  ''' <param name="lParam">[in] 検索するプロセス ID</param>
  ''' <returns>列挙を続ける場合 True</returns>
  ''' <remarks></remarks>
  Private Shared Function GetWindows(ByVal hWnd As IntPtr, ByVal lParam As Integer) As Boolean

    Dim rc As Integer = -1
    Dim processId As Integer = Nothing
    Dim threadId As Integer = Nothing

    'Windowの処理
    Dim buffer As System.Text.StringBuilder = Nothing
    Dim sClass As System.Text.StringBuilder = Nothing

    'スレッドIDプロセスID
    threadId = GetWindowThreadProcessId(hWnd, processId)

    ' The value passed to EnumWindows as the session ID is compared with the process ID, so only
    ' windows of that process are examined.
    If processId.Equals(lParam) Then

      buffer = New System.Text.StringBuilder(256)
      ' Titles longer than the buffer are cut short, which still leaves the prefix for StartsWith.
      rc = GetWindowText(hWnd, buffer, 256)

      ' A zero length means the window has no title or the call failed; such windows are skipped
      ' and enumeration goes on.
      If rc = 0 Then
        'ウィンドウの文字列が取得できない。
      Else
        'クラスの取得
        sClass = New System.Text.StringBuilder(256)
        rc = GetClassName(hWnd, sClass, 256)

        If rc = 0 Then
          'クラスの文字列が取得できない。
        Else
          Dim strWindowsName As String

          strWindowsName = buffer.ToString
          'タイトルが MicroGDS で始まる場合、ハンドルとスレッド番号を保持する。
          If strWindowsName.StartsWith("MicroGDS") Then

            'MasterHandleを取得する
            s_gdsWindowHandle = hWnd
            s_gdsThreadId = threadId

            ' Returning False stops EnumWindows, so the first window of the process whose title
            ' starts with "MicroGDS" is the one kept.
            Return False
          End If

        End If

      End If
    End If

    Return True

  End Function

End Class
End Namespace
