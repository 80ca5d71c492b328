Partial Class frmMain
    Inherits System.Windows.Forms.Form
#Region "Windows フォーム デザイナで生成されたコード "
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.MainMenu1 = New System.Windows.Forms.MenuStrip
        Me.mnuFile = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuOpen = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSave = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSaveAs = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuDummy = New System.Windows.Forms.ToolStripSeparator
        Me.mnuExit = New System.Windows.Forms.ToolStripMenuItem
        Me.frmOffset = New System.Windows.Forms.GroupBox
        Me.txtYOff = New System.Windows.Forms.TextBox
        Me.txtXOff = New System.Windows.Forms.TextBox
        Me.lblTXOff = New System.Windows.Forms.Label
        Me.lblTYOff = New System.Windows.Forms.Label
        Me._WText_5 = New System.Windows.Forms.TextBox
        Me._WText_4 = New System.Windows.Forms.TextBox
        Me._WText_3 = New System.Windows.Forms.TextBox
        Me._WText_2 = New System.Windows.Forms.TextBox
        Me._WText_1 = New System.Windows.Forms.TextBox
        Me.Frame3D1 = New System.Windows.Forms.GroupBox
        Me.ObjNam = New System.Windows.Forms.TextBox
        Me.Frame3D2 = New System.Windows.Forms.GroupBox
        Me.WindType = New System.Windows.Forms.PictureBox
        Me.ToCad = New System.Windows.Forms.Button
        Me.FromCad = New System.Windows.Forms.Button
        Me.Label5 = New System.Windows.Forms.Label
        Me.Frame3D4 = New System.Windows.Forms.GroupBox
        Me.WndWid = New System.Windows.Forms.TextBox
        Me.WndHeight = New System.Windows.Forms.TextBox
        Me._OPenType_0 = New System.Windows.Forms.RadioButton
        Me._OPenType_1 = New System.Windows.Forms.RadioButton
        Me.lblTTurimoto = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Frame3D3 = New System.Windows.Forms.GroupBox
        Me.WndNo = New System.Windows.Forms.TextBox
        Me.RenWnd = New System.Windows.Forms.RadioButton
        Me.TanWnd = New System.Windows.Forms.RadioButton
        Me.Label6 = New System.Windows.Forms.Label
        Me.Display = New System.Windows.Forms.PictureBox
        Me.Frame3D7 = New System.Windows.Forms.GroupBox
        Me.Elev = New System.Windows.Forms.RadioButton
        Me.Plan = New System.Windows.Forms.RadioButton
        Me.FrameD = New System.Windows.Forms.GroupBox
        Me.Houdate = New System.Windows.Forms.TextBox
        Me.JambDepth = New System.Windows.Forms.TextBox
        Me.JambThick = New System.Windows.Forms.TextBox
        Me.JambCheck = New System.Windows.Forms.CheckBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.FrameL = New System.Windows.Forms.GroupBox
        Me.grid_rensou = New System.Windows.Forms.DataGridView
        Me.cadEvent = New AxCadevmgrLib60.AxCadEvMgr60
        Me._IconBox_5 = New System.Windows.Forms.PictureBox
        Me._IconBox_4 = New System.Windows.Forms.PictureBox
        Me._IconBox_3 = New System.Windows.Forms.PictureBox
        Me._IconBox_2 = New System.Windows.Forms.PictureBox
        Me._IconBox_1 = New System.Windows.Forms.PictureBox
        Me.IconBox = New Microsoft.VisualBasic.Compatibility.VB6.PictureBoxArray(Me.components)
        Me.OPenType = New Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray(Me.components)
        Me.WText = New Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray(Me.components)
        Me.MainMenu1.SuspendLayout()
        Me.frmOffset.SuspendLayout()
        Me.Frame3D1.SuspendLayout()
        Me.Frame3D2.SuspendLayout()
        CType(Me.WindType, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Frame3D4.SuspendLayout()
        Me.Frame3D3.SuspendLayout()
        CType(Me.Display, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Frame3D7.SuspendLayout()
        Me.FrameD.SuspendLayout()
        Me.FrameL.SuspendLayout()
        CType(Me.grid_rensou, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cadEvent, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._IconBox_5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._IconBox_4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._IconBox_3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._IconBox_2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._IconBox_1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.IconBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.OPenType, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.WText, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MainMenu1
        '
        Me.MainMenu1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFile})
        Me.MainMenu1.Location = New System.Drawing.Point(0, 0)
        Me.MainMenu1.Name = "MainMenu1"
        Me.MainMenu1.Size = New System.Drawing.Size(256, 26)
        Me.MainMenu1.TabIndex = 12
        '
        'mnuFile
        '
        Me.mnuFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuOpen, Me.mnuSave, Me.mnuSaveAs, Me.mnuDummy, Me.mnuExit})
        Me.mnuFile.Name = "mnuFile"
        Me.mnuFile.Size = New System.Drawing.Size(85, 22)
        Me.mnuFile.Text = "ファイル(&F)"
        '
        'mnuOpen
        '
        Me.mnuOpen.Name = "mnuOpen"
        Me.mnuOpen.Size = New System.Drawing.Size(202, 22)
        Me.mnuOpen.Text = "開く(&O)..."
        '
        'mnuSave
        '
        Me.mnuSave.Name = "mnuSave"
        Me.mnuSave.Size = New System.Drawing.Size(202, 22)
        Me.mnuSave.Text = "保存(&S)"
        '
        'mnuSaveAs
        '
        Me.mnuSaveAs.Name = "mnuSaveAs"
        Me.mnuSaveAs.Size = New System.Drawing.Size(202, 22)
        Me.mnuSaveAs.Text = "名前を付けて保存(&A)..."
        '
        'mnuDummy
        '
        Me.mnuDummy.Name = "mnuDummy"
        Me.mnuDummy.Size = New System.Drawing.Size(199, 6)
        '
        'mnuExit
        '
        Me.mnuExit.Name = "mnuExit"
        Me.mnuExit.Size = New System.Drawing.Size(202, 22)
        Me.mnuExit.Text = "終了(&X)"
        '
        'frmOffset
        '
        Me.frmOffset.BackColor = System.Drawing.SystemColors.Control
        Me.frmOffset.Controls.Add(Me.txtYOff)
        Me.frmOffset.Controls.Add(Me.txtXOff)
        Me.frmOffset.Controls.Add(Me.lblTXOff)
        Me.frmOffset.Controls.Add(Me.lblTYOff)
        Me.frmOffset.ForeColor = System.Drawing.SystemColors.ControlText
        Me.frmOffset.Location = New System.Drawing.Point(112, 280)
        Me.frmOffset.Name = "frmOffset"
        Me.frmOffset.Padding = New System.Windows.Forms.Padding(0)
        Me.frmOffset.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.frmOffset.Size = New System.Drawing.Size(137, 67)
        Me.frmOffset.TabIndex = 3
        Me.frmOffset.TabStop = False
        Me.frmOffset.Text = "配置オフセット"
        '
        'txtYOff
        '
        Me.txtYOff.AcceptsReturn = True
        Me.txtYOff.BackColor = System.Drawing.SystemColors.Window
        Me.txtYOff.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtYOff.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtYOff.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtYOff.Location = New System.Drawing.Point(56, 40)
        Me.txtYOff.MaxLength = 0
        Me.txtYOff.Name = "txtYOff"
        Me.txtYOff.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtYOff.Size = New System.Drawing.Size(43, 20)
        Me.txtYOff.TabIndex = 3
        Me.txtYOff.Text = "0"
        '
        'txtXOff
        '
        Me.txtXOff.AcceptsReturn = True
        Me.txtXOff.BackColor = System.Drawing.SystemColors.Window
        Me.txtXOff.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtXOff.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtXOff.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtXOff.Location = New System.Drawing.Point(56, 16)
        Me.txtXOff.MaxLength = 0
        Me.txtXOff.Name = "txtXOff"
        Me.txtXOff.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtXOff.Size = New System.Drawing.Size(43, 20)
        Me.txtXOff.TabIndex = 1
        Me.txtXOff.Text = "0"
        '
        'lblTXOff
        '
        Me.lblTXOff.BackColor = System.Drawing.SystemColors.Control
        Me.lblTXOff.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblTXOff.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblTXOff.Location = New System.Drawing.Point(16, 20)
        Me.lblTXOff.Name = "lblTXOff"
        Me.lblTXOff.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblTXOff.Size = New System.Drawing.Size(38, 11)
        Me.lblTXOff.TabIndex = 0
        Me.lblTXOff.Text = "X方向"
        '
        'lblTYOff
        '
        Me.lblTYOff.BackColor = System.Drawing.SystemColors.Control
        Me.lblTYOff.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblTYOff.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblTYOff.Location = New System.Drawing.Point(16, 44)
        Me.lblTYOff.Name = "lblTYOff"
        Me.lblTYOff.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblTYOff.Size = New System.Drawing.Size(38, 11)
        Me.lblTYOff.TabIndex = 2
        Me.lblTYOff.Text = "Y方向"
        '
        '_WText_5
        '
        Me._WText_5.AcceptsReturn = True
        Me._WText_5.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me._WText_5.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me._WText_5.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.WText.SetIndex(Me._WText_5, CType(5, Short))
        Me._WText_5.ForeColor = System.Drawing.SystemColors.WindowText
        Me._WText_5.Location = New System.Drawing.Point(190, 552)
        Me._WText_5.MaxLength = 0
        Me._WText_5.Name = "_WText_5"
        Me._WText_5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._WText_5.Size = New System.Drawing.Size(29, 12)
        Me._WText_5.TabIndex = 11
        Me._WText_5.Text = "片開"
        '
        '_WText_4
        '
        Me._WText_4.AcceptsReturn = True
        Me._WText_4.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me._WText_4.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me._WText_4.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.WText.SetIndex(Me._WText_4, CType(4, Short))
        Me._WText_4.ForeColor = System.Drawing.SystemColors.WindowText
        Me._WText_4.Location = New System.Drawing.Point(154, 552)
        Me._WText_4.MaxLength = 0
        Me._WText_4.Name = "_WText_4"
        Me._WText_4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._WText_4.Size = New System.Drawing.Size(29, 12)
        Me._WText_4.TabIndex = 10
        Me._WText_4.Text = "片引"
        '
        '_WText_3
        '
        Me._WText_3.AcceptsReturn = True
        Me._WText_3.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me._WText_3.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me._WText_3.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.WText.SetIndex(Me._WText_3, CType(3, Short))
        Me._WText_3.ForeColor = System.Drawing.SystemColors.WindowText
        Me._WText_3.Location = New System.Drawing.Point(120, 552)
        Me._WText_3.MaxLength = 0
        Me._WText_3.Name = "_WText_3"
        Me._WText_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._WText_3.Size = New System.Drawing.Size(29, 12)
        Me._WText_3.TabIndex = 9
        Me._WText_3.Text = "固定"
        '
        '_WText_2
        '
        Me._WText_2.AcceptsReturn = True
        Me._WText_2.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me._WText_2.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me._WText_2.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.WText.SetIndex(Me._WText_2, CType(2, Short))
        Me._WText_2.ForeColor = System.Drawing.SystemColors.WindowText
        Me._WText_2.Location = New System.Drawing.Point(82, 552)
        Me._WText_2.MaxLength = 0
        Me._WText_2.Name = "_WText_2"
        Me._WText_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._WText_2.Size = New System.Drawing.Size(29, 12)
        Me._WText_2.TabIndex = 8
        Me._WText_2.Text = "回転"
        '
        '_WText_1
        '
        Me._WText_1.AcceptsReturn = True
        Me._WText_1.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me._WText_1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me._WText_1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.WText.SetIndex(Me._WText_1, CType(1, Short))
        Me._WText_1.ForeColor = System.Drawing.Color.Black
        Me._WText_1.Location = New System.Drawing.Point(48, 552)
        Me._WText_1.MaxLength = 0
        Me._WText_1.Name = "_WText_1"
        Me._WText_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._WText_1.Size = New System.Drawing.Size(29, 12)
        Me._WText_1.TabIndex = 7
        Me._WText_1.Text = "引違"
        '
        'Frame3D1
        '
        Me.Frame3D1.BackColor = System.Drawing.SystemColors.Control
        Me.Frame3D1.Controls.Add(Me.ObjNam)
        Me.Frame3D1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame3D1.Location = New System.Drawing.Point(8, 32)
        Me.Frame3D1.Name = "Frame3D1"
        Me.Frame3D1.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame3D1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame3D1.Size = New System.Drawing.Size(241, 41)
        Me.Frame3D1.TabIndex = 13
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
        Me.ObjNam.ScrollBars = System.Windows.Forms.ScrollBars.Horizontal
        Me.ObjNam.Size = New System.Drawing.Size(225, 20)
        Me.ObjNam.TabIndex = 0
        Me.ObjNam.TabStop = False
        Me.ObjNam.Text = "WINDOW:"
        Me.ObjNam.WordWrap = False
        '
        'Frame3D2
        '
        Me.Frame3D2.BackColor = System.Drawing.SystemColors.Control
        Me.Frame3D2.Controls.Add(Me.WindType)
        Me.Frame3D2.Controls.Add(Me.ToCad)
        Me.Frame3D2.Controls.Add(Me.FromCad)
        Me.Frame3D2.Controls.Add(Me.Label5)
        Me.Frame3D2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame3D2.Location = New System.Drawing.Point(8, 80)
        Me.Frame3D2.Name = "Frame3D2"
        Me.Frame3D2.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame3D2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame3D2.Size = New System.Drawing.Size(241, 49)
        Me.Frame3D2.TabIndex = 14
        Me.Frame3D2.TabStop = False
        '
        'WindType
        '
        Me.WindType.BackColor = System.Drawing.SystemColors.Window
        Me.WindType.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.WindType.Cursor = System.Windows.Forms.Cursors.Default
        Me.WindType.ForeColor = System.Drawing.SystemColors.WindowText
        Me.WindType.Location = New System.Drawing.Point(56, 11)
        Me.WindType.Name = "WindType"
        Me.WindType.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.WindType.Size = New System.Drawing.Size(34, 34)
        Me.WindType.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.WindType.TabIndex = 19
        Me.WindType.TabStop = False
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
        Me.ToCad.TabIndex = 1
        Me.ToCad.Text = "作  図"
        Me.ToCad.UseVisualStyleBackColor = False
        '
        'FromCad
        '
        Me.FromCad.BackColor = System.Drawing.SystemColors.Control
        Me.FromCad.Cursor = System.Windows.Forms.Cursors.Default
        Me.FromCad.ForeColor = System.Drawing.SystemColors.ControlText
        Me.FromCad.Location = New System.Drawing.Point(168, 18)
        Me.FromCad.Name = "FromCad"
        Me.FromCad.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FromCad.Size = New System.Drawing.Size(65, 20)
        Me.FromCad.TabIndex = 2
        Me.FromCad.Text = "読取り"
        Me.FromCad.UseVisualStyleBackColor = False
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.BackColor = System.Drawing.SystemColors.Control
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label5.Location = New System.Drawing.Point(8, 22)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(41, 12)
        Me.Label5.TabIndex = 0
        Me.Label5.Text = "窓種類"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Frame3D4
        '
        Me.Frame3D4.BackColor = System.Drawing.SystemColors.Control
        Me.Frame3D4.Controls.Add(Me.WndWid)
        Me.Frame3D4.Controls.Add(Me.WndHeight)
        Me.Frame3D4.Controls.Add(Me._OPenType_0)
        Me.Frame3D4.Controls.Add(Me._OPenType_1)
        Me.Frame3D4.Controls.Add(Me.lblTTurimoto)
        Me.Frame3D4.Controls.Add(Me.Label3)
        Me.Frame3D4.Controls.Add(Me.Label2)
        Me.Frame3D4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame3D4.Location = New System.Drawing.Point(8, 136)
        Me.Frame3D4.Name = "Frame3D4"
        Me.Frame3D4.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame3D4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame3D4.Size = New System.Drawing.Size(97, 98)
        Me.Frame3D4.TabIndex = 0
        Me.Frame3D4.TabStop = False
        Me.Frame3D4.Text = "窓"
        '
        'WndWid
        '
        Me.WndWid.AcceptsReturn = True
        Me.WndWid.BackColor = System.Drawing.SystemColors.Window
        Me.WndWid.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.WndWid.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.WndWid.ForeColor = System.Drawing.SystemColors.WindowText
        Me.WndWid.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.WndWid.Location = New System.Drawing.Point(48, 40)
        Me.WndWid.MaxLength = 0
        Me.WndWid.Name = "WndWid"
        Me.WndWid.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.WndWid.Size = New System.Drawing.Size(43, 20)
        Me.WndWid.TabIndex = 3
        Me.WndWid.Text = "WndWid"
        '
        'WndHeight
        '
        Me.WndHeight.AcceptsReturn = True
        Me.WndHeight.BackColor = System.Drawing.SystemColors.Window
        Me.WndHeight.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.WndHeight.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.WndHeight.ForeColor = System.Drawing.SystemColors.WindowText
        Me.WndHeight.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.WndHeight.Location = New System.Drawing.Point(48, 16)
        Me.WndHeight.MaxLength = 0
        Me.WndHeight.Name = "WndHeight"
        Me.WndHeight.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.WndHeight.Size = New System.Drawing.Size(43, 20)
        Me.WndHeight.TabIndex = 1
        Me.WndHeight.Text = "WndHeight"
        '
        '_OPenType_0
        '
        Me._OPenType_0.BackColor = System.Drawing.SystemColors.Control
        Me._OPenType_0.Cursor = System.Windows.Forms.Cursors.Default
        Me.OPenType.SetIndex(Me._OPenType_0, CType(0, Short))
        Me._OPenType_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._OPenType_0.Location = New System.Drawing.Point(48, 63)
        Me._OPenType_0.Name = "_OPenType_0"
        Me._OPenType_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._OPenType_0.Size = New System.Drawing.Size(33, 16)
        Me._OPenType_0.TabIndex = 5
        Me._OPenType_0.TabStop = True
        Me._OPenType_0.Text = "左"
        Me._OPenType_0.UseVisualStyleBackColor = False
        '
        '_OPenType_1
        '
        Me._OPenType_1.BackColor = System.Drawing.SystemColors.Control
        Me._OPenType_1.Checked = True
        Me._OPenType_1.Cursor = System.Windows.Forms.Cursors.Default
        Me.OPenType.SetIndex(Me._OPenType_1, CType(1, Short))
        Me._OPenType_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._OPenType_1.Location = New System.Drawing.Point(48, 79)
        Me._OPenType_1.Name = "_OPenType_1"
        Me._OPenType_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._OPenType_1.Size = New System.Drawing.Size(33, 16)
        Me._OPenType_1.TabIndex = 6
        Me._OPenType_1.TabStop = True
        Me._OPenType_1.Text = "右"
        Me._OPenType_1.UseVisualStyleBackColor = False
        '
        'lblTTurimoto
        '
        Me.lblTTurimoto.AutoSize = True
        Me.lblTTurimoto.BackColor = System.Drawing.SystemColors.Control
        Me.lblTTurimoto.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblTTurimoto.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblTTurimoto.Location = New System.Drawing.Point(8, 71)
        Me.lblTTurimoto.Name = "lblTTurimoto"
        Me.lblTTurimoto.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblTTurimoto.Size = New System.Drawing.Size(29, 12)
        Me.lblTTurimoto.TabIndex = 4
        Me.lblTTurimoto.Text = "吊元"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(8, 20)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(29, 12)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "窓高"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(8, 44)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(29, 12)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "窓幅"
        '
        'Frame3D3
        '
        Me.Frame3D3.BackColor = System.Drawing.SystemColors.Control
        Me.Frame3D3.Controls.Add(Me.WndNo)
        Me.Frame3D3.Controls.Add(Me.RenWnd)
        Me.Frame3D3.Controls.Add(Me.TanWnd)
        Me.Frame3D3.Controls.Add(Me.Label6)
        Me.Frame3D3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame3D3.Location = New System.Drawing.Point(112, 352)
        Me.Frame3D3.Name = "Frame3D3"
        Me.Frame3D3.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame3D3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame3D3.Size = New System.Drawing.Size(137, 58)
        Me.Frame3D3.TabIndex = 4
        Me.Frame3D3.TabStop = False
        Me.Frame3D3.Text = "形式"
        '
        'WndNo
        '
        Me.WndNo.AcceptsReturn = True
        Me.WndNo.BackColor = System.Drawing.SystemColors.Window
        Me.WndNo.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.WndNo.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.WndNo.ForeColor = System.Drawing.SystemColors.WindowText
        Me.WndNo.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.WndNo.Location = New System.Drawing.Point(80, 32)
        Me.WndNo.MaxLength = 0
        Me.WndNo.Name = "WndNo"
        Me.WndNo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.WndNo.Size = New System.Drawing.Size(44, 20)
        Me.WndNo.TabIndex = 3
        Me.WndNo.Text = "WndNo"
        '
        'RenWnd
        '
        Me.RenWnd.BackColor = System.Drawing.SystemColors.Control
        Me.RenWnd.Cursor = System.Windows.Forms.Cursors.Default
        Me.RenWnd.ForeColor = System.Drawing.SystemColors.ControlText
        Me.RenWnd.Location = New System.Drawing.Point(16, 32)
        Me.RenWnd.Name = "RenWnd"
        Me.RenWnd.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RenWnd.Size = New System.Drawing.Size(51, 16)
        Me.RenWnd.TabIndex = 2
        Me.RenWnd.TabStop = True
        Me.RenWnd.Text = "連窓"
        Me.RenWnd.UseVisualStyleBackColor = False
        '
        'TanWnd
        '
        Me.TanWnd.BackColor = System.Drawing.SystemColors.Control
        Me.TanWnd.Checked = True
        Me.TanWnd.Cursor = System.Windows.Forms.Cursors.Default
        Me.TanWnd.ForeColor = System.Drawing.SystemColors.ControlText
        Me.TanWnd.Location = New System.Drawing.Point(16, 16)
        Me.TanWnd.Name = "TanWnd"
        Me.TanWnd.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TanWnd.Size = New System.Drawing.Size(51, 16)
        Me.TanWnd.TabIndex = 0
        Me.TanWnd.TabStop = True
        Me.TanWnd.Text = "単窓"
        Me.TanWnd.UseVisualStyleBackColor = False
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.SystemColors.Control
        Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label6.Location = New System.Drawing.Point(80, 16)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label6.Size = New System.Drawing.Size(29, 13)
        Me.Label6.TabIndex = 1
        Me.Label6.Text = "窓数"
        '
        'Display
        '
        Me.Display.BackColor = System.Drawing.SystemColors.Window
        Me.Display.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Display.Cursor = System.Windows.Forms.Cursors.Default
        Me.Display.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Display.Location = New System.Drawing.Point(112, 138)
        Me.Display.Name = "Display"
        Me.Display.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Display.Size = New System.Drawing.Size(137, 137)
        Me.Display.TabIndex = 20
        Me.Display.TabStop = False
        '
        'Frame3D7
        '
        Me.Frame3D7.BackColor = System.Drawing.SystemColors.Control
        Me.Frame3D7.Controls.Add(Me.Elev)
        Me.Frame3D7.Controls.Add(Me.Plan)
        Me.Frame3D7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame3D7.Location = New System.Drawing.Point(8, 352)
        Me.Frame3D7.Name = "Frame3D7"
        Me.Frame3D7.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame3D7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame3D7.Size = New System.Drawing.Size(97, 58)
        Me.Frame3D7.TabIndex = 2
        Me.Frame3D7.TabStop = False
        Me.Frame3D7.Text = "図面種別"
        '
        'Elev
        '
        Me.Elev.BackColor = System.Drawing.SystemColors.Control
        Me.Elev.Cursor = System.Windows.Forms.Cursors.Default
        Me.Elev.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Elev.Location = New System.Drawing.Point(16, 32)
        Me.Elev.Name = "Elev"
        Me.Elev.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Elev.Size = New System.Drawing.Size(57, 16)
        Me.Elev.TabIndex = 1
        Me.Elev.TabStop = True
        Me.Elev.Text = "立面図"
        Me.Elev.UseVisualStyleBackColor = False
        '
        'Plan
        '
        Me.Plan.BackColor = System.Drawing.SystemColors.Control
        Me.Plan.Checked = True
        Me.Plan.Cursor = System.Windows.Forms.Cursors.Default
        Me.Plan.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Plan.Location = New System.Drawing.Point(16, 16)
        Me.Plan.Name = "Plan"
        Me.Plan.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Plan.Size = New System.Drawing.Size(57, 16)
        Me.Plan.TabIndex = 0
        Me.Plan.TabStop = True
        Me.Plan.Text = "平面図"
        Me.Plan.UseVisualStyleBackColor = False
        '
        'FrameD
        '
        Me.FrameD.BackColor = System.Drawing.SystemColors.Control
        Me.FrameD.Controls.Add(Me.Houdate)
        Me.FrameD.Controls.Add(Me.JambDepth)
        Me.FrameD.Controls.Add(Me.JambThick)
        Me.FrameD.Controls.Add(Me.JambCheck)
        Me.FrameD.Controls.Add(Me.Label7)
        Me.FrameD.Controls.Add(Me.Label4)
        Me.FrameD.Controls.Add(Me.Label8)
        Me.FrameD.ForeColor = System.Drawing.SystemColors.ControlText
        Me.FrameD.Location = New System.Drawing.Point(8, 240)
        Me.FrameD.Name = "FrameD"
        Me.FrameD.Padding = New System.Windows.Forms.Padding(0)
        Me.FrameD.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FrameD.Size = New System.Drawing.Size(97, 107)
        Me.FrameD.TabIndex = 1
        Me.FrameD.TabStop = False
        Me.FrameD.Text = "枠"
        '
        'Houdate
        '
        Me.Houdate.AcceptsReturn = True
        Me.Houdate.BackColor = System.Drawing.SystemColors.Window
        Me.Houdate.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Houdate.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Houdate.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Houdate.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.Houdate.Location = New System.Drawing.Point(48, 80)
        Me.Houdate.MaxLength = 0
        Me.Houdate.Name = "Houdate"
        Me.Houdate.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Houdate.Size = New System.Drawing.Size(43, 20)
        Me.Houdate.TabIndex = 6
        Me.Houdate.Text = "Houdate"
        Me.Houdate.Visible = False
        '
        'JambDepth
        '
        Me.JambDepth.AcceptsReturn = True
        Me.JambDepth.BackColor = System.Drawing.SystemColors.Window
        Me.JambDepth.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.JambDepth.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.JambDepth.ForeColor = System.Drawing.SystemColors.WindowText
        Me.JambDepth.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.JambDepth.Location = New System.Drawing.Point(48, 56)
        Me.JambDepth.MaxLength = 0
        Me.JambDepth.Name = "JambDepth"
        Me.JambDepth.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.JambDepth.Size = New System.Drawing.Size(43, 20)
        Me.JambDepth.TabIndex = 4
        Me.JambDepth.Text = "JambWid"
        '
        'JambThick
        '
        Me.JambThick.AcceptsReturn = True
        Me.JambThick.BackColor = System.Drawing.SystemColors.Window
        Me.JambThick.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.JambThick.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.JambThick.ForeColor = System.Drawing.SystemColors.WindowText
        Me.JambThick.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.JambThick.Location = New System.Drawing.Point(48, 32)
        Me.JambThick.MaxLength = 0
        Me.JambThick.Name = "JambThick"
        Me.JambThick.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.JambThick.Size = New System.Drawing.Size(43, 20)
        Me.JambThick.TabIndex = 2
        Me.JambThick.Text = "JambThick"
        '
        'JambCheck
        '
        Me.JambCheck.BackColor = System.Drawing.SystemColors.Control
        Me.JambCheck.Checked = True
        Me.JambCheck.CheckState = System.Windows.Forms.CheckState.Checked
        Me.JambCheck.Cursor = System.Windows.Forms.Cursors.Default
        Me.JambCheck.ForeColor = System.Drawing.SystemColors.ControlText
        Me.JambCheck.Location = New System.Drawing.Point(24, 12)
        Me.JambCheck.Name = "JambCheck"
        Me.JambCheck.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.JambCheck.Size = New System.Drawing.Size(37, 20)
        Me.JambCheck.TabIndex = 0
        Me.JambCheck.Text = "枠"
        Me.JambCheck.UseVisualStyleBackColor = False
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.BackColor = System.Drawing.SystemColors.Control
        Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label7.Location = New System.Drawing.Point(8, 36)
        Me.Label7.Name = "Label7"
        Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label7.Size = New System.Drawing.Size(41, 12)
        Me.Label7.TabIndex = 1
        Me.Label7.Text = "枠見付"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4.Location = New System.Drawing.Point(8, 60)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(40, 12)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "見込み"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.BackColor = System.Drawing.SystemColors.Control
        Me.Label8.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label8.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label8.Location = New System.Drawing.Point(8, 84)
        Me.Label8.Name = "Label8"
        Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label8.Size = New System.Drawing.Size(29, 12)
        Me.Label8.TabIndex = 5
        Me.Label8.Text = "方立"
        Me.Label8.Visible = False
        '
        'FrameL
        '
        Me.FrameL.BackColor = System.Drawing.SystemColors.Control
        Me.FrameL.Controls.Add(Me.grid_rensou)
        Me.FrameL.ForeColor = System.Drawing.SystemColors.ControlText
        Me.FrameL.Location = New System.Drawing.Point(8, 416)
        Me.FrameL.Name = "FrameL"
        Me.FrameL.Padding = New System.Windows.Forms.Padding(0)
        Me.FrameL.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FrameL.Size = New System.Drawing.Size(241, 89)
        Me.FrameL.TabIndex = 5
        Me.FrameL.TabStop = False
        Me.FrameL.Text = "連窓リスト"
        '
        'grid_rensou
        '
        Me.grid_rensou.AccessibleRole = System.Windows.Forms.AccessibleRole.TitleBar
        Me.grid_rensou.AllowUserToAddRows = False
        Me.grid_rensou.AllowUserToDeleteRows = False
        Me.grid_rensou.AllowUserToResizeRows = False
        Me.grid_rensou.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grid_rensou.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.grid_rensou.Location = New System.Drawing.Point(8, 14)
        Me.grid_rensou.MultiSelect = False
        Me.grid_rensou.Name = "grid_rensou"
        Me.grid_rensou.ReadOnly = True
        Me.grid_rensou.RowTemplate.Height = 21
        Me.grid_rensou.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.grid_rensou.Size = New System.Drawing.Size(225, 70)
        Me.grid_rensou.TabIndex = 0
        '
        'cadEvent
        '
        Me.cadEvent.Enabled = True
        Me.cadEvent.Location = New System.Drawing.Point(8, 520)
        Me.cadEvent.Name = "cadEvent"
        Me.cadEvent.OcxState = CType(resources.GetObject("cadEvent.OcxState"), System.Windows.Forms.AxHost.State)
        Me.cadEvent.Size = New System.Drawing.Size(30, 30)
        Me.cadEvent.TabIndex = 6
        '
        '_IconBox_5
        '
        Me._IconBox_5.Cursor = System.Windows.Forms.Cursors.Default
        Me._IconBox_5.Image = CType(resources.GetObject("_IconBox_5.Image"), System.Drawing.Image)
        Me.IconBox.SetIndex(Me._IconBox_5, CType(5, Short))
        Me._IconBox_5.Location = New System.Drawing.Point(188, 520)
        Me._IconBox_5.Name = "_IconBox_5"
        Me._IconBox_5.Size = New System.Drawing.Size(32, 32)
        Me._IconBox_5.TabIndex = 42
        Me._IconBox_5.TabStop = False
        '
        '_IconBox_4
        '
        Me._IconBox_4.Cursor = System.Windows.Forms.Cursors.Default
        Me._IconBox_4.Image = CType(resources.GetObject("_IconBox_4.Image"), System.Drawing.Image)
        Me.IconBox.SetIndex(Me._IconBox_4, CType(4, Short))
        Me._IconBox_4.Location = New System.Drawing.Point(152, 520)
        Me._IconBox_4.Name = "_IconBox_4"
        Me._IconBox_4.Size = New System.Drawing.Size(32, 32)
        Me._IconBox_4.TabIndex = 43
        Me._IconBox_4.TabStop = False
        '
        '_IconBox_3
        '
        Me._IconBox_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._IconBox_3.Image = CType(resources.GetObject("_IconBox_3.Image"), System.Drawing.Image)
        Me.IconBox.SetIndex(Me._IconBox_3, CType(3, Short))
        Me._IconBox_3.Location = New System.Drawing.Point(116, 520)
        Me._IconBox_3.Name = "_IconBox_3"
        Me._IconBox_3.Size = New System.Drawing.Size(32, 32)
        Me._IconBox_3.TabIndex = 44
        Me._IconBox_3.TabStop = False
        '
        '_IconBox_2
        '
        Me._IconBox_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._IconBox_2.Image = CType(resources.GetObject("_IconBox_2.Image"), System.Drawing.Image)
        Me.IconBox.SetIndex(Me._IconBox_2, CType(2, Short))
        Me._IconBox_2.Location = New System.Drawing.Point(80, 520)
        Me._IconBox_2.Name = "_IconBox_2"
        Me._IconBox_2.Size = New System.Drawing.Size(32, 32)
        Me._IconBox_2.TabIndex = 45
        Me._IconBox_2.TabStop = False
        '
        '_IconBox_1
        '
        Me._IconBox_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._IconBox_1.Image = CType(resources.GetObject("_IconBox_1.Image"), System.Drawing.Image)
        Me.IconBox.SetIndex(Me._IconBox_1, CType(1, Short))
        Me._IconBox_1.Location = New System.Drawing.Point(44, 520)
        Me._IconBox_1.Name = "_IconBox_1"
        Me._IconBox_1.Size = New System.Drawing.Size(32, 32)
        Me._IconBox_1.TabIndex = 46
        Me._IconBox_1.TabStop = False
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(256, 573)
        Me.Controls.Add(Me.frmOffset)
        Me.Controls.Add(Me._WText_5)
        Me.Controls.Add(Me._WText_4)
        Me.Controls.Add(Me._WText_3)
        Me.Controls.Add(Me._WText_2)
        Me.Controls.Add(Me._WText_1)
        Me.Controls.Add(Me.Frame3D1)
        Me.Controls.Add(Me.Frame3D2)
        Me.Controls.Add(Me.Frame3D4)
        Me.Controls.Add(Me.Frame3D3)
        Me.Controls.Add(Me.Display)
        Me.Controls.Add(Me.Frame3D7)
        Me.Controls.Add(Me.FrameD)
        Me.Controls.Add(Me.FrameL)
        Me.Controls.Add(Me.cadEvent)
        Me.Controls.Add(Me._IconBox_5)
        Me.Controls.Add(Me._IconBox_4)
        Me.Controls.Add(Me._IconBox_3)
        Me.Controls.Add(Me._IconBox_2)
        Me.Controls.Add(Me._IconBox_1)
        Me.Controls.Add(Me.MainMenu1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.ForeColor = System.Drawing.Color.Black
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(259, 81)
        Me.MaximizeBox = False
        Me.Name = "frmMain"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "窓"
        Me.MainMenu1.ResumeLayout(False)
        Me.MainMenu1.PerformLayout()
        Me.frmOffset.ResumeLayout(False)
        Me.frmOffset.PerformLayout()
        Me.Frame3D1.ResumeLayout(False)
        Me.Frame3D1.PerformLayout()
        Me.Frame3D2.ResumeLayout(False)
        Me.Frame3D2.PerformLayout()
        CType(Me.WindType, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Frame3D4.ResumeLayout(False)
        Me.Frame3D4.PerformLayout()
        Me.Frame3D3.ResumeLayout(False)
        Me.Frame3D3.PerformLayout()
        CType(Me.Display, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Frame3D7.ResumeLayout(False)
        Me.FrameD.ResumeLayout(False)
        Me.FrameD.PerformLayout()
        Me.FrameL.ResumeLayout(False)
        CType(Me.grid_rensou, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cadEvent, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._IconBox_5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._IconBox_4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._IconBox_3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._IconBox_2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._IconBox_1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.IconBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.OPenType, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.WText, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region
End Class
