<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmMain
    Inherits System.Windows.Forms.Form
#Region "Windows フォーム デザイナで生成されたコード "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'この呼び出しは Windows フォーム デザイナで必要です。
		InitializeComponent()
	End Sub
	'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Windows フォーム デザイナで必要です。
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents mnuExit As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuFile As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MainMenu1 As System.Windows.Forms.MenuStrip
	Public WithEvents cboLStyle As System.Windows.Forms.ComboBox
	Public WithEvents lblTLStyle As System.Windows.Forms.Label
	Public WithEvents fraStyle As System.Windows.Forms.GroupBox
	Public WithEvents MejiSizeTate As System.Windows.Forms.TextBox
	Public WithEvents MejiSizeYoko As System.Windows.Forms.TextBox
	Public WithEvents Label7 As System.Windows.Forms.Label
	Public WithEvents fraMejiSize As System.Windows.Forms.GroupBox
	Public WithEvents Sample As System.Windows.Forms.PictureBox
	Public WithEvents ObjNam As System.Windows.Forms.TextBox
	Public WithEvents Frame3D1 As System.Windows.Forms.GroupBox
	Public WithEvents TileEx As System.Windows.Forms.RadioButton
	Public WithEvents TileIn As System.Windows.Forms.RadioButton
	Public WithEvents Cancel As System.Windows.Forms.Button
	Public WithEvents ToCad As System.Windows.Forms.Button
	Public WithEvents Frame3D2 As System.Windows.Forms.GroupBox
	Public WithEvents MejiType As System.Windows.Forms.ComboBox
	Public WithEvents TileType As System.Windows.Forms.ComboBox
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents Label5 As System.Windows.Forms.Label
	Public WithEvents Frame3D3 As System.Windows.Forms.GroupBox
	Public WithEvents TileSizeTate As System.Windows.Forms.TextBox
	Public WithEvents TileSizeYoko As System.Windows.Forms.TextBox
	Public WithEvents Label9 As System.Windows.Forms.Label
	Public WithEvents fraTileSize As System.Windows.Forms.GroupBox
	Public WithEvents cadEvent As AxCadevmgrLib60.AxCadEvMgr60
	'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
	'Windows フォーム デザイナを使用して変更できます。  
	'コード エディタを使って変更しないでください。
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.MainMenu1 = New System.Windows.Forms.MenuStrip()
        Me.mnuFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuExit = New System.Windows.Forms.ToolStripMenuItem()
        Me.fraStyle = New System.Windows.Forms.GroupBox()
        Me.cboLStyle = New System.Windows.Forms.ComboBox()
        Me.lblTLStyle = New System.Windows.Forms.Label()
        Me.fraMejiSize = New System.Windows.Forms.GroupBox()
        Me.MejiSizeTate = New System.Windows.Forms.TextBox()
        Me.MejiSizeYoko = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Sample = New System.Windows.Forms.PictureBox()
        Me.Frame3D1 = New System.Windows.Forms.GroupBox()
        Me.ObjNam = New System.Windows.Forms.TextBox()
        Me.Frame3D2 = New System.Windows.Forms.GroupBox()
        Me.TileEx = New System.Windows.Forms.RadioButton()
        Me.TileIn = New System.Windows.Forms.RadioButton()
        Me.Cancel = New System.Windows.Forms.Button()
        Me.ToCad = New System.Windows.Forms.Button()
        Me.Frame3D3 = New System.Windows.Forms.GroupBox()
        Me.MejiType = New System.Windows.Forms.ComboBox()
        Me.TileType = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.fraTileSize = New System.Windows.Forms.GroupBox()
        Me.TileSizeTate = New System.Windows.Forms.TextBox()
        Me.TileSizeYoko = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.cadEvent = New AxCadevmgrLib60.AxCadEvMgr60()
        Me.MainMenu1.SuspendLayout()
        Me.fraStyle.SuspendLayout()
        Me.fraMejiSize.SuspendLayout()
        CType(Me.Sample, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Frame3D1.SuspendLayout()
        Me.Frame3D2.SuspendLayout()
        Me.Frame3D3.SuspendLayout()
        Me.fraTileSize.SuspendLayout()
        CType(Me.cadEvent, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MainMenu1
        '
        Me.MainMenu1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFile})
        Me.MainMenu1.Location = New System.Drawing.Point(0, 0)
        Me.MainMenu1.Name = "MainMenu1"
        Me.MainMenu1.Size = New System.Drawing.Size(256, 26)
        Me.MainMenu1.TabIndex = 6
        '
        'mnuFile
        '
        Me.mnuFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuExit})
        Me.mnuFile.Name = "mnuFile"
        Me.mnuFile.Size = New System.Drawing.Size(85, 22)
        Me.mnuFile.Text = "ファイル(&F)"
        '
        'mnuExit
        '
        Me.mnuExit.Name = "mnuExit"
        Me.mnuExit.Size = New System.Drawing.Size(152, 22)
        Me.mnuExit.Text = "終了(&X)"
        '
        'fraStyle
        '
        Me.fraStyle.BackColor = System.Drawing.SystemColors.Control
        Me.fraStyle.Controls.Add(Me.cboLStyle)
        Me.fraStyle.Controls.Add(Me.lblTLStyle)
        Me.fraStyle.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraStyle.Location = New System.Drawing.Point(8, 312)
        Me.fraStyle.Name = "fraStyle"
        Me.fraStyle.Padding = New System.Windows.Forms.Padding(0)
        Me.fraStyle.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraStyle.Size = New System.Drawing.Size(241, 41)
        Me.fraStyle.TabIndex = 4
        Me.fraStyle.TabStop = False
        Me.fraStyle.Text = "線種"
        '
        'cboLStyle
        '
        Me.cboLStyle.BackColor = System.Drawing.SystemColors.Window
        Me.cboLStyle.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboLStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboLStyle.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboLStyle.Location = New System.Drawing.Point(88, 14)
        Me.cboLStyle.Name = "cboLStyle"
        Me.cboLStyle.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboLStyle.Size = New System.Drawing.Size(97, 20)
        Me.cboLStyle.Sorted = True
        Me.cboLStyle.TabIndex = 1
        '
        'lblTLStyle
        '
        Me.lblTLStyle.BackColor = System.Drawing.SystemColors.Control
        Me.lblTLStyle.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblTLStyle.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblTLStyle.Location = New System.Drawing.Point(40, 18)
        Me.lblTLStyle.Name = "lblTLStyle"
        Me.lblTLStyle.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblTLStyle.Size = New System.Drawing.Size(41, 16)
        Me.lblTLStyle.TabIndex = 0
        Me.lblTLStyle.Text = "タイル"
        '
        'fraMejiSize
        '
        Me.fraMejiSize.BackColor = System.Drawing.SystemColors.Control
        Me.fraMejiSize.Controls.Add(Me.MejiSizeTate)
        Me.fraMejiSize.Controls.Add(Me.MejiSizeYoko)
        Me.fraMejiSize.Controls.Add(Me.Label7)
        Me.fraMejiSize.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraMejiSize.Location = New System.Drawing.Point(132, 256)
        Me.fraMejiSize.Name = "fraMejiSize"
        Me.fraMejiSize.Padding = New System.Windows.Forms.Padding(0)
        Me.fraMejiSize.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraMejiSize.Size = New System.Drawing.Size(117, 49)
        Me.fraMejiSize.TabIndex = 3
        Me.fraMejiSize.TabStop = False
        Me.fraMejiSize.Text = "目地サイズ"
        '
        'MejiSizeTate
        '
        Me.MejiSizeTate.AcceptsReturn = True
        Me.MejiSizeTate.BackColor = System.Drawing.SystemColors.Window
        Me.MejiSizeTate.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.MejiSizeTate.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.MejiSizeTate.ForeColor = System.Drawing.SystemColors.WindowText
        Me.MejiSizeTate.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.MejiSizeTate.Location = New System.Drawing.Point(8, 18)
        Me.MejiSizeTate.MaxLength = 0
        Me.MejiSizeTate.Name = "MejiSizeTate"
        Me.MejiSizeTate.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.MejiSizeTate.Size = New System.Drawing.Size(42, 20)
        Me.MejiSizeTate.TabIndex = 0
        Me.MejiSizeTate.Text = "Text1"
        '
        'MejiSizeYoko
        '
        Me.MejiSizeYoko.AcceptsReturn = True
        Me.MejiSizeYoko.BackColor = System.Drawing.SystemColors.Window
        Me.MejiSizeYoko.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.MejiSizeYoko.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.MejiSizeYoko.ForeColor = System.Drawing.SystemColors.WindowText
        Me.MejiSizeYoko.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.MejiSizeYoko.Location = New System.Drawing.Point(66, 18)
        Me.MejiSizeYoko.MaxLength = 0
        Me.MejiSizeYoko.Name = "MejiSizeYoko"
        Me.MejiSizeYoko.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.MejiSizeYoko.Size = New System.Drawing.Size(42, 20)
        Me.MejiSizeYoko.TabIndex = 2
        Me.MejiSizeYoko.Text = "Text2"
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.SystemColors.Control
        Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label7.Location = New System.Drawing.Point(51, 21)
        Me.Label7.Name = "Label7"
        Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label7.Size = New System.Drawing.Size(12, 12)
        Me.Label7.TabIndex = 1
        Me.Label7.Text = "×"
        '
        'Sample
        '
        Me.Sample.BackColor = System.Drawing.SystemColors.Window
        Me.Sample.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Sample.Cursor = System.Windows.Forms.Cursors.Default
        Me.Sample.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Sample.Location = New System.Drawing.Point(112, 144)
        Me.Sample.Name = "Sample"
        Me.Sample.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Sample.Size = New System.Drawing.Size(138, 105)
        Me.Sample.TabIndex = 15
        Me.Sample.TabStop = False
        '
        'Frame3D1
        '
        Me.Frame3D1.BackColor = System.Drawing.SystemColors.Control
        Me.Frame3D1.Controls.Add(Me.ObjNam)
        Me.Frame3D1.ForeColor = System.Drawing.Color.Black
        Me.Frame3D1.Location = New System.Drawing.Point(8, 32)
        Me.Frame3D1.Name = "Frame3D1"
        Me.Frame3D1.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame3D1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame3D1.Size = New System.Drawing.Size(241, 41)
        Me.Frame3D1.TabIndex = 7
        Me.Frame3D1.TabStop = False
        Me.Frame3D1.Text = "オブジェクト名"
        '
        'ObjNam
        '
        Me.ObjNam.AcceptsReturn = True
        Me.ObjNam.BackColor = System.Drawing.SystemColors.Window
        Me.ObjNam.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.ObjNam.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ObjNam.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ObjNam.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.ObjNam.Location = New System.Drawing.Point(8, 14)
        Me.ObjNam.MaxLength = 0
        Me.ObjNam.Name = "ObjNam"
        Me.ObjNam.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ObjNam.Size = New System.Drawing.Size(225, 20)
        Me.ObjNam.TabIndex = 0
        Me.ObjNam.TabStop = False
        '
        'Frame3D2
        '
        Me.Frame3D2.BackColor = System.Drawing.SystemColors.Control
        Me.Frame3D2.Controls.Add(Me.TileEx)
        Me.Frame3D2.Controls.Add(Me.TileIn)
        Me.Frame3D2.Controls.Add(Me.Cancel)
        Me.Frame3D2.Controls.Add(Me.ToCad)
        Me.Frame3D2.ForeColor = System.Drawing.Color.Black
        Me.Frame3D2.Location = New System.Drawing.Point(8, 80)
        Me.Frame3D2.Name = "Frame3D2"
        Me.Frame3D2.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame3D2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame3D2.Size = New System.Drawing.Size(241, 49)
        Me.Frame3D2.TabIndex = 0
        Me.Frame3D2.TabStop = False
        '
        'TileEx
        '
        Me.TileEx.BackColor = System.Drawing.SystemColors.Control
        Me.TileEx.Cursor = System.Windows.Forms.Cursors.Default
        Me.TileEx.ForeColor = System.Drawing.Color.Black
        Me.TileEx.Location = New System.Drawing.Point(8, 11)
        Me.TileEx.Name = "TileEx"
        Me.TileEx.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TileEx.Size = New System.Drawing.Size(76, 19)
        Me.TileEx.TabIndex = 0
        Me.TileEx.TabStop = True
        Me.TileEx.Text = "外装タイル"
        Me.TileEx.UseVisualStyleBackColor = False
        '
        'TileIn
        '
        Me.TileIn.BackColor = System.Drawing.SystemColors.Control
        Me.TileIn.Cursor = System.Windows.Forms.Cursors.Default
        Me.TileIn.ForeColor = System.Drawing.Color.Black
        Me.TileIn.Location = New System.Drawing.Point(8, 27)
        Me.TileIn.Name = "TileIn"
        Me.TileIn.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TileIn.Size = New System.Drawing.Size(76, 19)
        Me.TileIn.TabIndex = 1
        Me.TileIn.TabStop = True
        Me.TileIn.Text = "内装タイル"
        Me.TileIn.UseVisualStyleBackColor = False
        '
        'Cancel
        '
        Me.Cancel.BackColor = System.Drawing.SystemColors.Control
        Me.Cancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.Cancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Cancel.Location = New System.Drawing.Point(168, 18)
        Me.Cancel.Name = "Cancel"
        Me.Cancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Cancel.Size = New System.Drawing.Size(65, 20)
        Me.Cancel.TabIndex = 3
        Me.Cancel.Text = "中 止"
        Me.Cancel.UseVisualStyleBackColor = False
        '
        'ToCad
        '
        Me.ToCad.BackColor = System.Drawing.SystemColors.Control
        Me.ToCad.Cursor = System.Windows.Forms.Cursors.Default
        Me.ToCad.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ToCad.Location = New System.Drawing.Point(96, 18)
        Me.ToCad.Name = "ToCad"
        Me.ToCad.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ToCad.Size = New System.Drawing.Size(65, 20)
        Me.ToCad.TabIndex = 2
        Me.ToCad.Text = "作 図"
        Me.ToCad.UseVisualStyleBackColor = False
        '
        'Frame3D3
        '
        Me.Frame3D3.BackColor = System.Drawing.SystemColors.Control
        Me.Frame3D3.Controls.Add(Me.MejiType)
        Me.Frame3D3.Controls.Add(Me.TileType)
        Me.Frame3D3.Controls.Add(Me.Label2)
        Me.Frame3D3.Controls.Add(Me.Label5)
        Me.Frame3D3.ForeColor = System.Drawing.Color.Black
        Me.Frame3D3.Location = New System.Drawing.Point(8, 136)
        Me.Frame3D3.Name = "Frame3D3"
        Me.Frame3D3.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame3D3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame3D3.Size = New System.Drawing.Size(97, 113)
        Me.Frame3D3.TabIndex = 1
        Me.Frame3D3.TabStop = False
        Me.Frame3D3.Text = "種類"
        '
        'MejiType
        '
        Me.MejiType.BackColor = System.Drawing.SystemColors.Window
        Me.MejiType.Cursor = System.Windows.Forms.Cursors.Default
        Me.MejiType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.MejiType.ForeColor = System.Drawing.SystemColors.WindowText
        Me.MejiType.Location = New System.Drawing.Point(8, 80)
        Me.MejiType.Name = "MejiType"
        Me.MejiType.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.MejiType.Size = New System.Drawing.Size(81, 20)
        Me.MejiType.TabIndex = 3
        '
        'TileType
        '
        Me.TileType.BackColor = System.Drawing.SystemColors.Window
        Me.TileType.Cursor = System.Windows.Forms.Cursors.Default
        Me.TileType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.TileType.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TileType.Location = New System.Drawing.Point(8, 30)
        Me.TileType.Name = "TileType"
        Me.TileType.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TileType.Size = New System.Drawing.Size(81, 20)
        Me.TileType.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(8, 64)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(52, 12)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "タイル張り"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.BackColor = System.Drawing.SystemColors.Control
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label5.Location = New System.Drawing.Point(8, 16)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(32, 12)
        Me.Label5.TabIndex = 0
        Me.Label5.Text = "タイル"
        '
        'fraTileSize
        '
        Me.fraTileSize.BackColor = System.Drawing.SystemColors.Control
        Me.fraTileSize.Controls.Add(Me.TileSizeTate)
        Me.fraTileSize.Controls.Add(Me.TileSizeYoko)
        Me.fraTileSize.Controls.Add(Me.Label9)
        Me.fraTileSize.ForeColor = System.Drawing.Color.Black
        Me.fraTileSize.Location = New System.Drawing.Point(8, 256)
        Me.fraTileSize.Name = "fraTileSize"
        Me.fraTileSize.Padding = New System.Windows.Forms.Padding(0)
        Me.fraTileSize.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraTileSize.Size = New System.Drawing.Size(117, 49)
        Me.fraTileSize.TabIndex = 2
        Me.fraTileSize.TabStop = False
        Me.fraTileSize.Text = "タイルサイズ"
        '
        'TileSizeTate
        '
        Me.TileSizeTate.AcceptsReturn = True
        Me.TileSizeTate.BackColor = System.Drawing.SystemColors.Window
        Me.TileSizeTate.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TileSizeTate.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TileSizeTate.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TileSizeTate.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.TileSizeTate.Location = New System.Drawing.Point(8, 18)
        Me.TileSizeTate.MaxLength = 0
        Me.TileSizeTate.Name = "TileSizeTate"
        Me.TileSizeTate.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TileSizeTate.Size = New System.Drawing.Size(42, 20)
        Me.TileSizeTate.TabIndex = 0
        Me.TileSizeTate.Text = "Text1"
        '
        'TileSizeYoko
        '
        Me.TileSizeYoko.AcceptsReturn = True
        Me.TileSizeYoko.BackColor = System.Drawing.SystemColors.Window
        Me.TileSizeYoko.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TileSizeYoko.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TileSizeYoko.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TileSizeYoko.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.TileSizeYoko.Location = New System.Drawing.Point(66, 18)
        Me.TileSizeYoko.MaxLength = 0
        Me.TileSizeYoko.Name = "TileSizeYoko"
        Me.TileSizeYoko.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TileSizeYoko.Size = New System.Drawing.Size(42, 20)
        Me.TileSizeYoko.TabIndex = 2
        Me.TileSizeYoko.Text = "Text2"
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.SystemColors.Control
        Me.Label9.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label9.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label9.Location = New System.Drawing.Point(51, 21)
        Me.Label9.Name = "Label9"
        Me.Label9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label9.Size = New System.Drawing.Size(12, 12)
        Me.Label9.TabIndex = 1
        Me.Label9.Text = "×"
        '
        'cadEvent
        '
        Me.cadEvent.Enabled = True
        Me.cadEvent.Location = New System.Drawing.Point(8, 368)
        Me.cadEvent.Name = "cadEvent"
        Me.cadEvent.OcxState = CType(resources.GetObject("cadEvent.OcxState"), System.Windows.Forms.AxHost.State)
        Me.cadEvent.Size = New System.Drawing.Size(30, 30)
        Me.cadEvent.TabIndex = 5
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(256, 405)
        Me.Controls.Add(Me.fraStyle)
        Me.Controls.Add(Me.fraMejiSize)
        Me.Controls.Add(Me.Sample)
        Me.Controls.Add(Me.Frame3D1)
        Me.Controls.Add(Me.Frame3D2)
        Me.Controls.Add(Me.Frame3D3)
        Me.Controls.Add(Me.fraTileSize)
        Me.Controls.Add(Me.cadEvent)
        Me.Controls.Add(Me.MainMenu1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.ForeColor = System.Drawing.SystemColors.WindowText
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(146, 198)
        Me.MaximizeBox = False
        Me.Name = "frmMain"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "タイル"
        Me.MainMenu1.ResumeLayout(False)
        Me.MainMenu1.PerformLayout()
        Me.fraStyle.ResumeLayout(False)
        Me.fraMejiSize.ResumeLayout(False)
        Me.fraMejiSize.PerformLayout()
        CType(Me.Sample, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Frame3D1.ResumeLayout(False)
        Me.Frame3D1.PerformLayout()
        Me.Frame3D2.ResumeLayout(False)
        Me.Frame3D3.ResumeLayout(False)
        Me.Frame3D3.PerformLayout()
        Me.fraTileSize.ResumeLayout(False)
        Me.fraTileSize.PerformLayout()
        CType(Me.cadEvent, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region

End Class
