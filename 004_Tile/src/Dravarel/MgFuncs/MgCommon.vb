' Provides shared helpers for a CAD drawing session. It checks that required line and character
' styles exist and imports objects from a style file when they do not. It also lists registered
' styles, filters key presses in numeric input boxes and offers two string utilities. The class is
' a singleton with a private constructor, but every member is Shared, so callers can use it
' without Instance. ifuncCheckStyle carries the ordering rules: it saves the session's selection
' mode, styles and current layer and object links, runs the checks, may load DefStyle.man, and
' restores what it saved before returning.
Imports System.Collections.Generic
Imports Dravarel.MGDS
Imports Dravarel.MGDS.Cad
Imports MGDS = Dravarel.MGDS
Imports System.Windows.Forms
Imports System.IO

Namespace Dravarel.MgFuncs
Public NotInheritable Class MgCommon
    '----------------------------
    ' 定数、メンバー変数
    '----------------------------
    Public Const LSTYLE_ARROW As String = "片矢印線01"
    Public Const LSTYLE_LA As String = "実線01"
    Public Const LSTYLE_BLANK As String = "BLANK"
    Public Const LSTYLE_CHAIN As String = "一点鎖線01"
    Public Const LSTYLE_DOTA As String = "点線01"
    Public Const LSTYLE_FILL As String = "FABT50"
    Public Const LSTYLE_MASK As String = "MASK"
    Public Const LSTYLE_POINT As String = "ポイント01"

    Public Const CSTYLE_MIN35 As String = "明朝35"
    Public Const CSTYLE_MIN50 As String = "明朝50"
    Public Const CSTYLE_GOT25 As String = "ゴシック25"
    Public Const CSTYLE_GOT50 As String = "ゴシック50"

    Private Shared ReadOnly _instance As New MgCommon()
    ''' <summary>
    ''' Line styles are checked in two groups of four; if the first group fails, the second group
    ''' and the character group are skipped.
    ''' </summary>
    Private Shared arrayLine1 As String() = New String() {LSTYLE_ARROW, LSTYLE_LA, LSTYLE_BLANK, LSTYLE_CHAIN}
    Private Shared arrayLine2 As String() = New String() {LSTYLE_DOTA, LSTYLE_FILL, LSTYLE_MASK, LSTYLE_POINT}
    Private Shared arrayChar As String() = New String() {CSTYLE_MIN35, CSTYLE_MIN50, CSTYLE_GOT25, CSTYLE_GOT50}

    Private Sub New()

    End Sub

    '----------------------------
    ' プロパティ
    '----------------------------
    Public Shared ReadOnly Property Instance() As MgCommon
        Get
            Return _instance
        End Get
    End Property

    '-------------------------------------------------------
    '　線種・文字スタイル確認    
    '-------------------------------------------------------
    Public Shared Function ifuncCheckStyle() As Boolean
        ' Returns True when every listed style is found, or when a lookup fails and all objects
        ' gathered from DefStyle.man are processed without an exception. Returns False when the
        ' file is missing, holds no matching attribute objects, or any object raises.
        Dim condition As New List(Of Cad.ObjPair)
        Dim ret As Boolean
        ' Starts True so that a full pass of the checks returns True without touching the style
        ' file.
        Dim stat As [Boolean] = True  ' 標準スタイルにDefStyle.man が登録されているかどうか
        ' オリジナルの選択モード保持用
        Dim selSyle As MGDS.SelectionMode = GetSelectMode()
        Dim lstyle As String = String.Empty
        Dim cstyle As String = String.Empty
        ' 現在の作図レイヤー退避用
        Dim lay_link As Integer
        ' 現在の作図オブジェクト退避用
        Dim obj_link As Integer
        ' Values captured here are written back at the end with SetLineStyle and SetCharStyle, and
        ' the layer and object links are reinstated after objects are imported. The checks
        ' themselves run in object selection mode.
        GetSetLineStyle(lstyle)
        GetSetCharStyle(cstyle)
        lay_link = GetCurLayLink()
        obj_link = GetCurObjLink()
        Dim pathName As String

        '色々仕様の関係上、線・文字スタイルは分けてチェックする

        ' まず、線色・文字色を選択モードにしている
        SelectObject()
        Dim linetype As Boolean = True

        ' 片矢印線01
        ' 実線01
        ' BLANK
        ' 一点鎖線01
        linetype = funcCheckLStyle(arrayLine1)
        ' GoTo skips the later groups, so linetype is False on arrival at EndCheck exactly when
        ' some group failed.
        If linetype = False Then
            GoTo EndCheck
        End If
        ' 点線01
        ' FABT50
        ' MASK
        ' ポイント01
        linetype = funcCheckLStyle(arrayLine2)
        If linetype = False Then
            GoTo EndCheck
        End If

        ' 明朝35
        ' 明朝50
        ' ゴシック25
        ' ゴシック50
        linetype = funcCheckCStyle(arrayChar)


EndCheck:

        '--
        'スタイル定義ファイル内オブジェクトのチェック
        If linetype = False Then

            'DefStyle.manファイルの存在確認
            pathName = Application.StartupPath + "\DefStyle.man"

            'DefStyle.manファイルの存在確認
            If Not File.Exists(pathName) Then
                ' The startup folder is tried first, then this sibling folder; an empty path marks
                ' neither as present.
                pathName = Application.StartupPath + "\..\標準スタイル登録\DefStyle.man"
                If Not File.Exists(pathName) Then
                    pathName = String.Empty
                End If
            End If

            If pathName <> String.Empty Then
                Dim man_file As Integer

                ' CF is initialised before the file is opened and shut down after it, even when
                ' opening returns a negative handle.
                CF.Initialise()
                man_file = CF.OpenManFile(pathName)
                If man_file >= 0 Then
                    Dim atname As String
                    Dim atkey As Integer
                    Dim atpattern As String
                    Dim atlink As Integer

                    ' フレームを選択
                    atname = "*"
                    atpattern = "**"
                    ' The wildcard name and pattern gather every attribute object in the file.
                    ' Each key and link pair is kept so the file can be closed before the objects
                    ' are processed.
                    ret = CF.FindFirstObject(man_file, FindObject.Attribute, atname, atkey, atpattern, atlink)

                    While ret <> False
                        condition.Add(New Cad.ObjPair(atkey, atlink))    ' 選択したものを後で削除
                        ret = CF.FindNextObject(man_file, atname, atkey, atpattern, atlink)
                    End While

                    CF.CloseManFile(man_file)
                End If
                CF.Shutdown()

                stat = True
                If condition.Count > 0 Then
                    For i As Integer = 0 To condition.Count - 1
                        With condition(i)
                            Try 'ExtSpaltObjectの実行
                                ' Each pair goes to ExtSplatObject with the file path, and the
                                ' current selection is then deleted. One failure sets stat to
                                ' False, but the loop still processes the remaining pairs.
                                Cad.ExtSplatObject(pathName, .llink, .vlink)
                                DeleteSelection()
                            Catch ex As Exception
                                stat = False
                            End Try
                        End With
                    Next i
                    condition.Clear()
                    ' Links are restored only when positive, so a zero link saved at the start is
                    ' not written back.
                    If lay_link > 0 Then
                        CurLayLink(lay_link)
                    End If
                    If obj_link > 0 Then
                        CurObjLink(obj_link)
                    End If
                Else
                    stat = False
                End If
            Else
                stat = False
            End If
        End If

        ' オリジナルの選択モード復元
        If selSyle = MGDS.SelectionMode.BREP Then
            ' BREP means object selection was active at the start; any other saved mode is
            ' restored as primitive selection.
            SelectObject()
        Else
            SelectPrim()
        End If

        ' オリジナルの線・文字スタイルに戻す
        SetLineStyle(lstyle)
        SetCharStyle(cstyle)

        ifuncCheckStyle = stat
    End Function


    '--------------------------------------------------------
    '　コンボボックスに文字列リストを追加
    '--------------------------------------------------------
    Public Shared Sub ifuncAddListToCombo(ByRef ctl As ComboBox, ByRef strList As List(Of String))

        ' Appends after any items already in the box; nothing is cleared.
        For idx As Integer = 0 To strList.Count - 1
            ctl.Items.Add(strList(idx))
        Next idx
    End Sub

    '-------------------------------------------------------
    '    アトリビュートスタイルのリストを取得する
    '-------------------------------------------------------
    Public Shared Function ifuncGetAttribStyleList(ByRef strList As String()) As Integer
        ' Grows strList by one element per style found and returns the count; for example, three
        ' attribute styles give a three-element array and 3. With no styles, strList is left as
        ' passed in and 0 is returned.
        Dim stat As [Boolean]  ' 状態
        Dim StyleName As String = String.Empty   ' 登録してあるスタイル名称の保持情報コピー先
        Dim num As Integer = 0   ' 戻り変数

        stat = StyleScan(Style.Attribute, StyleName)
        While stat
            ReDim Preserve strList(num)
            strList(num) = StyleName
            num += 1
            stat = StyleScanNext(Style.Attribute, StyleName)
        End While


        Return num
    End Function
    '---------------------------------------------------------------
    '　文字スタイル取得（リストでもたせておく）
    '---------------------------------------------------------------
    Public Shared Function ifuncGetCharStyleList() As List(Of String)
        Dim stat As Boolean  ' 状態
        Dim styleName As String = String.Empty   ' 登録してある線カラー名称の保持情報コピー先
        Dim retValue As New List(Of String)

        retValue.Clear()
        ' StyleScan fetches the first name and StyleScanNext fetches the rest until one returns
        ' False; the list is empty when no style is registered.
        stat = StyleScan(Style.Character, styleName)
        While stat = True
            retValue.Add(styleName)
            stat = StyleScanNext(Style.Character, styleName)
        End While

        ifuncGetCharStyleList = retValue
    End Function
    '---------------------------------------------------------------
    '　線種スタイル取得（リストでもたせておく）
    '---------------------------------------------------------------
    Public Shared Function ifuncGetLineStyleList() As List(Of String)
        Dim stat As Boolean  ' 状態
        Dim styleName As String = String.Empty   ' 登録してある線カラー名称の保持情報コピー先
        Dim retValue As New List(Of String)

        retValue.Clear()
        ' Uses the same scan as the character style list, over line styles.
        stat = StyleScan(Style.Line, styleName)
        While stat = True
            retValue.Add(styleName)
            stat = StyleScanNext(Style.Line, styleName)
        End While

        ifuncGetLineStyleList = retValue
    End Function

    '-------------------------------------------------------
    '　文字スタイルのチェック　
    '-------------------------------------------------------
    Private Shared Function funcCheckCStyle(ByVal arrayStyle As String()) As Boolean
        Dim MgList = String.Empty
        Dim retStat = False

        ' A style counts as present when GetXMLCharstyle returns without raising. The first
        ' exception ends the function with its default False, and an empty array yields True.
        For idx = 0 To arrayStyle.Length - 1
            Try
                GetXMLCharstyle(MgList, arrayStyle(idx))
            Catch
                Exit Function
            End Try
        Next

        retStat = True

        funcCheckCStyle = retStat
    End Function
    '-------------------------------------------------------
    '　線種のチェック
    '-------------------------------------------------------
    Private Shared Function funcCheckLStyle(ByVal arrayStyle As String()) As Boolean
        Dim MgList = String.Empty
        Dim retStat = False

        ' Follows the same rule as funcCheckCStyle, using GetXMLLineStyle.
        For idx = 0 To arrayStyle.Length - 1
            Try
                GetXMLLineStyle(MgList, arrayStyle(idx))
            Catch
                Exit Function
            End Try
        Next

        retStat = True

        funcCheckLStyle = retStat
    End Function

    '-------------------------------------------------------
    '　文字入力処理０～９、小数点、バックスペースチェック
    '    概要：論理的に可能な入力のみ画面の指定エリアにセットする
    '  要素：プログラムコントロール(Form,CheckBox,ComboBox等)
    '  要素：キーコード（消費型）
    '-------------------------------------------------------
    ''
    ''' 0～9？'8'?エンター？小数点？入力カーソルが文字列の先頭でない場合（メインへ渡し）
    ''' 
    ''' Param name="prog" 
    ''' Param name="ka" 
    '''  Chr(8)：BackSpace Chr(46)：[.]  Chr(45)：[-] 
    Public Shared Sub AllowPositiveReal(ByRef prog As Control, ByRef ka As Short)

        ' ka is the character code from a key-press handler, and setting it to 0 rejects the key.
        ' Digits 48–57, backspace and '.' pass. A second '.' is refused when the text already
        ' holds one; for example, with "1.5" already typed, '.' becomes 0.
        If ((ka < 48) Or (57 < ka)) And (ka <> 8) And (ka <> 46) Then
            ' 0～9？'8'?エンター？小数点？入力カーソルが文字列の先頭でない場合
            ka = 0
        ElseIf ka = 46 And InStr(prog.Text, ".") <> 0 Then
            ka = 0
        End If
    End Sub

    ''' <summary>
    ''' Allows only digits and backspace.
    ''' </summary>
    Public Shared Sub AllowPositiveInteger(ByRef prog As Control, ByRef ka As Short)

        If ((ka < 48) Or (57 < ka)) And (ka <> 8) Then
            ' 0～9？'8'?エンター？小数点？入力カーソルが文字列の先頭でない場合
            ka = 0
        End If
    End Sub


    ''' <summary>
    ''' Adds '-' to the real-number rules, accepted only with the caret at position 0; '.' is
    ''' refused when the text already contains one.
    ''' </summary>
    Public Shared Sub AllowNegativeReal(ByRef prog As TextBox, ByRef ka As Short)

        If ((ka < 48) Or (57 < ka)) And (ka <> 8) And (ka <> 46) And (ka <> 45) Then
            ' 0～9？'8'?エンター？小数点？入力カーソルが文字列の先頭でない場合
            ka = 0

        ElseIf ka = 45 And prog.SelectionStart <> 0 Then
            '入力カーソルが文字列の先頭？[-]か
            ka = 0

        ElseIf ka = 46 And InStr(prog.Text, Chr(ka)) <> 0 Then
            ka = 0

        End If
    End Sub

    '------------------------------------------------------------
    '　文字列の前後に付いているダブルクォートを削除する
    '------------------------------------------------------------
    ''' <summary>
    ''' 文字列の前後に付いているダブルクォートを削除する
    ''' </summary>
    ''' <param name="Buff">変換する文字列</param>
    ''' <returns>ダブルクォートを削除された文字列</returns>
    ''' <remarks></remarks>
    Public Shared Function CutQuotate(ByRef Buff As String) As String
        ' Removes every double quote anywhere in Buff, not only at the ends, by copying the other
        ' characters one at a time; for example, a"b"c gives abc. Buff itself is not changed, and
        ' an empty or Nothing string gives an empty result.
        Dim Wcnt As Integer      ' 文字列カウンタ
        Dim CutBuf As String                   ' 作業用文字列
        Dim Wlen As Integer             ' 文字列長
        Dim RetBuf As String            ' 戻り値用バッファ


        RetBuf = ""
        Wlen = Len(Buff)
        For Wcnt = 1 To Wlen
            CutBuf = Mid(Buff, Wcnt, 1)
            If CutBuf <> """" Then
                RetBuf = RetBuf & CutBuf
            End If
        Next Wcnt
        CutQuotate = RetBuf

    End Function

    '----------------------------------------------------
    '　任意の文字列を取り出す。
    '----------------------------------------------------
    Public Shared Function IfxStrCutAway(ByRef InputString As String, ByRef KeyString As String, ByRef KeyStringIndex As Short, ByRef OutputString As String) As Integer


        ' KeyPosition(n) holds the position of the n-th occurrence of KeyString, starting at index
        ' 1; the slot after the last match is left at 0.
        Dim KeyPosition() As Integer
        Dim MaxLen As Integer           'InputString長
        Dim FindPosition As Integer  '指定文字発見位置
        Dim SearchStart As Integer   '文字列検索開始位置
        Dim findcount As Integer    '指定文字検出数
        ' Any runtime error jumps to EndError, so the function then returns 0 and leaves
        ' OutputString unchanged.
        On Error GoTo EndError
        MaxLen = Len(InputString) '渡された文字列長を取得
        SearchStart = 1
        findcount = 0
        ' Each pass grows the array, then searches from one past the previous match; InStr returns
        ' 0 when nothing more matches, which ends the loop.
        Do
            findcount = findcount + 1
            ReDim Preserve KeyPosition(findcount)
            FindPosition = InStr(SearchStart, InputString, KeyString) '指定文字の位置を検出
            If FindPosition < SearchStart Then
                Exit Do
            End If
            KeyPosition(findcount) = FindPosition
            SearchStart = FindPosition + 1
        Loop Until SearchStart > MaxLen
        ' Keeps the text before the KeyStringIndex-th match. For example, "ab,cd,ef" with ","
        ' finds 3 and 6, and index 2 gives "ab,cd". Index 0 or 3 reaches a 0 slot and index 4 is
        ' out of range, and both end in the error path.
        OutputString = Left(InputString, KeyPosition(KeyStringIndex) - 1)
        ' -1 signals success.
        Return (-1)

EndError:

        Exit Function
    End Function


End Class

End Namespace
