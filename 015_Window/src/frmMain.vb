Option Strict Off
Option Explicit On
Imports Dravarel.MGDS.Cad
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Friend Class frmMain
	Inherits System.Windows.Forms.Form

	<System.Diagnostics.DebuggerNonUserCode()> _
	Public Sub New()
		MyBase.New()
		InitializeComponent()
	End Sub

	'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
	<System.Diagnostics.DebuggerNonUserCode()> _
	Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		' Owned components are disposed only on the explicit Dispose path, because on the
		' finalizer path other managed objects may already have been finalized.
		If Disposing Then
			' The Nothing check lets Dispose run even if components was never assigned.
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		' The base form releases its own handle and child controls on both paths, so it is called
		' last and unconditionally.
		MyBase.Dispose(Disposing)
	End Sub

	'Windows フォーム デザイナで必要です。
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	''' <summary>
	''' Assigning a new object to a WithEvents field detaches its Handles methods from the old
	''' object and attaches them to the new one.
	''' </summary>
	Public WithEvents mnuOpen As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents mnuSave As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents mnuSaveAs As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents mnuDummy As System.Windows.Forms.ToolStripSeparator
	Public WithEvents mnuExit As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents mnuFile As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents MainMenu1 As System.Windows.Forms.MenuStrip
	Public WithEvents txtYOff As System.Windows.Forms.TextBox
	Public WithEvents txtXOff As System.Windows.Forms.TextBox
	Public WithEvents lblTXOff As System.Windows.Forms.Label
	Public WithEvents lblTYOff As System.Windows.Forms.Label
	Public WithEvents frmOffset As System.Windows.Forms.GroupBox
	Public WithEvents _WText_5 As System.Windows.Forms.TextBox
	Public WithEvents _WText_4 As System.Windows.Forms.TextBox
	Public WithEvents _WText_3 As System.Windows.Forms.TextBox
	Public WithEvents _WText_2 As System.Windows.Forms.TextBox
	Public WithEvents _WText_1 As System.Windows.Forms.TextBox
	Public WithEvents ObjNam As System.Windows.Forms.TextBox
	Public WithEvents Frame3D1 As System.Windows.Forms.GroupBox
	Public WithEvents WindType As System.Windows.Forms.PictureBox
	Public WithEvents ToCad As System.Windows.Forms.Button
	Public WithEvents FromCad As System.Windows.Forms.Button
	Public WithEvents Label5 As System.Windows.Forms.Label
	Public WithEvents Frame3D2 As System.Windows.Forms.GroupBox
	Public WithEvents WndWid As System.Windows.Forms.TextBox
	Public WithEvents WndHeight As System.Windows.Forms.TextBox
	Public WithEvents _OPenType_0 As System.Windows.Forms.RadioButton
	Public WithEvents _OPenType_1 As System.Windows.Forms.RadioButton
	Public WithEvents lblTTurimoto As System.Windows.Forms.Label
	Public WithEvents Label3 As System.Windows.Forms.Label
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents Frame3D4 As System.Windows.Forms.GroupBox
	Public WithEvents WndNo As System.Windows.Forms.TextBox
	Public WithEvents RenWnd As System.Windows.Forms.RadioButton
	Public WithEvents TanWnd As System.Windows.Forms.RadioButton
	Public WithEvents Label6 As System.Windows.Forms.Label
	Public WithEvents Frame3D3 As System.Windows.Forms.GroupBox
	Public WithEvents Display As System.Windows.Forms.PictureBox
	Public WithEvents Elev As System.Windows.Forms.RadioButton
	Public WithEvents Plan As System.Windows.Forms.RadioButton
	Public WithEvents Frame3D7 As System.Windows.Forms.GroupBox

	''' <summary>
	''' Field initializers run before the constructor body, so grid_rensou is still Nothing here
	''' because InitializeComponent has not yet created any control.
	''' </summary>
	Dim Grid1 As New GridAgent(Nothing)
	
	Private WName As String 'Window Name
	Private PLEL As String 'Floor level of window
	Private IconCount As Short 'Number of displayed icons
	
	''' <summary>
	''' These Short counters hold at most 32767, and going past that raises an overflow exception
	''' when integer overflow checks are on, which is the default.
	''' </summary>
	Private DrawCount As Short 'Number of drawn window lines
	Private WndLCount As Short 'Number of window lines
	Private WndLTotal As Double 'Sum of window line legths
	
	
	Private WTot As Short 'Number of unit in width of plan line section
	Private HTot As Short 'Number of line in height of elevation line section
	
	Private nLoop As Short 'Loop counter
	''' <summary>
	''' Test this with &lt;&gt;0, not = True, since a VB True stored in a Short is -1.
	''' </summary>
	Private FrmFlg As Short 'Formation flag TRUE<>0:Rendered-FALSE=o:tangent
	
	Private orgx As Double 'Origine Coordinates
	Private orgy As Double 'Origine Coordinates
	Private TWWid As Double 'Window width
	
	Dim CadPoint As Vector
	Dim org As Vector
	Dim AxesRot As Vector
	Dim HookPoint As Vector
	Dim WindowDir As Vector
	
	Private WHgt As Double 'Window height
	Private WWid As Double 'Window width
	Private JWid As Double 'Jamb width
	Private WMid As Double 'Jamb Depth
	
	Private JThick As Double 'Jamb thickness
	Private ExtraX As Double 'Extra add width for Jamb width
	Private ExtraY As Double 'Extra add height for Jamb height
	
	Private x1 As Double 'X coodianate temporary holder
	Private y1 As Double 'Y coodianate temporary holder
	Private y2 As Double 'Y2 coodianate temporary holder
	Private Y3 As Double 'Y3 coodianate temporary holder
	Private SaveFileName As String 'Save output file name
	Private ParamChanged As Short
	
	
	Private project As String
	Private CurPrjDir As String
	Private WakuDepth As Double
	Private WakuWidth As Double
	Private XOffWidth As Double
	Private YOffWidth As Double
	Private HouWidth As Double
	Private LLWidth As Double
	Private LWidth As Double
	Private FrmWidth As Double
	Private HWidth As Double
	Private strOpenList() As String 'Hinge side (左/右) of each unit, by grid column
	Private lngType() As Integer 'Unit type 1-5 of each unit, by grid column
	Private dblWidth() As Double 'Width of each unit, by grid column
	Private blnIsRensou, blnIsOnlyKataBiraki, blnCmdFlag As Boolean
	Private lngCurGrid As Integer 'Grid column picked last
	Private strWindName As String 'Unit type name of the picked column
	Private WndNoOld, WndWidOld, WndHeightOld, JambWidOld, JambThickOld, HoudateOld As Double
	
	''' <summary>
	''' A Declare without Unicode or Auto marshals strings as ANSI. The StringBuilder must have a
	''' capacity of at least nSize characters. The return value is the count of characters copied,
	''' without the terminating null.
	''' </summary>
	Public Declare Function GetPrivateProfileString Lib "KERNEL32.DLL" (ByVal lpAppName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As System.Text.StringBuilder, ByVal nSize As Integer, ByVal lpFileName As String) As Integer
End Class
