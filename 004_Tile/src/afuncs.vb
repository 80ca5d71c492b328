' Holds module-wide state and helpers for tile layout. It defines numbered constants for layout
' patterns, tile shapes, exterior size table slots and interior or exterior flags. It also
' declares public variables shared across the program and small vector and comparison helpers.
' ifuncPrimToBlock turns the current CAD primitive into a Block2D, the type that TileSeg collects.
Imports System.Collections.Generic
Imports System.Windows.Forms
Imports Dravarel.MGDS
Imports Dravarel.MGDS.Cad
Imports Ifxlib.Geometry
Imports Ifxlib.Geometry.MGDS
Module afuncs

    Public Structure PVector
        Public X As Double  'X座標
        Public Y As Double  'Y座標
    End Structure

    Public Const TOOSI As Short = 0      '通芯
    Public Const YABURE As Short = 1     '矢割
    Public Const SIHAN As Short = 2      '四半
    Public Const TATEIMO As Short = 3       '縦芋
    Public Const TATEMABUMI As Short = 4       '縦間深
    Public Const TATEBARICHIDORI As Short = 5 '縦バリ(地取り)
    Public Const YAHAZUBARI As Short = 6       '矢筈バリ

    ' タイル割付形状の定義
    Public Const KOGUCHIHIRA As Short = 0      '小口平
    Public Const BORDER As Short = 1             'ボーダー
    Public Const NICHOUGAKE As Short = 2       '二丁掛け
    Public Const SANCHOUGAKE As Short = 3      '三町掛け
    Public Const YONCHOUGAKE As Short = 4      '四町掛け
    Public Const E_FREESIZE As Short = 5             '自由寸法

    ' タイルサイズテーブルのインデックス定義（外装）
    Public Const K75 As Short = 0                    '７５ＯＵＴ
    Public Const K100 As Short = 1             '１００ＯＵＴ
    Public Const K150 As Short = 2             '１５０ＯＵＴ
    Public Const I_FREESIZE As Short = 3             '自由寸法

    ' 内外装フラグ
    Public Const EXTERIOR As Short = 0               '外装
    Public Const INTERIOR As Short = 1               '内装

    ' タイルサイズのテキストテーブル
    Public TileSizeText(2, 6) As String

    ' タイル位置
    Public cvTilePos As Cad.Vector
    ' 単位
    Public unit As String

    ' ステータス
    Public status As Short

    ' タイル割り付け（ライン情報）
    Public TileSeg As New List(Of Block2D)


    ' タイル画像の初期化成功のあとにタイル寸法を取得する状態か？
    ' GDS_DRAWはタイルの描画（配置）後のフラグ
    ' True=1 False=0
    Public Const GDS_DRAW As Short = 1
    Public Const GDS_CANCEL As Short = 0


    ''' <summary>
    ''' Declared without a size, so it is Nothing until it is ReDim'd.
    ''' </summary>
    Public ObjLinkNum() As Cad.ObjPair
    Public ObjNum As Short
    Public PrimNum As Short
    Public ObjectName As String


    Public Const D_SAMPLE As Short = 0
    Public Const D_GDS As Short = 1
    Public Const D_SEG As Short = 2

    Public UnRedraw As Short = 0
    Public verp() As Cad.Vector     ' ブロックの頂点集合

    Public TileSizeTateOld As Double
    Public TileSizeYokoOld As Double

    Public MejiSizeTateOld As Double
    Public MejiSizeYokoOld As Double

    ''' <summary>
    ''' 現在のブロックデータから16節点データを作成する
    ''' </summary>
    ''' <returns></returns>
    Public Function ifuncPrimToBlock() As Block2D
        ifuncPrimToBlock = Nothing

        'ターゲット点取得
        Dim num As Integer = GetCurPriNP()

        ' Returns Nothing when the current primitive reports no points.
        If num < 1 Then
            Exit Function
        End If
        Dim g As Path2D

        'ブロック情報取得
        g = GeomMGDS.PrimitiveToPath()

        '反時計回りに設定
        If g.Area < 0 Then
            ' A negative signed area means clockwise order, so reversing makes the path
            ' counterclockwise before Normalize and wrapping in Block2D.
            g.Reverse()
        End If
        g.Normalize()

        ifuncPrimToBlock = New Block2D(g)
    End Function

    ''' <summary>
    ''' Only pv is written; X and Y are read even though they are passed ByRef.
    ''' </summary>
    Public Sub PVectorSet(ByRef pv As PVector, ByRef X As Double, ByRef Y As Double)
        pv.X = X
        pv.Y = Y
    End Sub

    ''' <summary>
    ''' Writes all three components into v; X, Y and Z are only read.
    ''' </summary>
    Public Sub VectorSet(ByRef v As Cad.Vector, ByRef X As Double, ByRef Y As Double, ByRef Z As Double)
        v.x = X
        v.y = Y
        v.z = Z
    End Sub

    ''' <summary>
    ''' Returns a2 on a tie or when either value is NaN, since the comparison is then False.
    ''' </summary>
    Public Function RetMax(ByRef a1 As Double, ByRef a2 As Double) As Double
        If a1 > a2 Then
            RetMax = a1
        Else
            RetMax = a2
        End If
    End Function
End Module
