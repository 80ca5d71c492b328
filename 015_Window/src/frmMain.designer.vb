Partial Class frmMain
	Inherits System.Windows.Forms.Form
	Public WithEvents Houdate As System.Windows.Forms.TextBox
	Public WithEvents JambDepth As System.Windows.Forms.TextBox
	Public WithEvents JambThick As System.Windows.Forms.TextBox
	Public WithEvents JambCheck As System.Windows.Forms.CheckBox
	Public WithEvents Label7 As System.Windows.Forms.Label
	Public WithEvents Label4 As System.Windows.Forms.Label
	Public WithEvents Label8 As System.Windows.Forms.Label
	Public WithEvents FrameD As System.Windows.Forms.GroupBox
	Public WithEvents FrameL As System.Windows.Forms.GroupBox
	Public WithEvents cadEvent As AxCadevmgrLib60.AxCadEvMgr60
	Public WithEvents _IconBox_5 As System.Windows.Forms.PictureBox
	Public WithEvents _IconBox_4 As System.Windows.Forms.PictureBox
	Public WithEvents _IconBox_3 As System.Windows.Forms.PictureBox
	Public WithEvents _IconBox_2 As System.Windows.Forms.PictureBox
	Public WithEvents _IconBox_1 As System.Windows.Forms.PictureBox
	Public WithEvents IconBox As Microsoft.VisualBasic.Compatibility.VB6.PictureBoxArray
	Public WithEvents OPenType As Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray
	Public WithEvents WText As Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray
End Class
