Option Strict Off
Option Explicit On
Friend Class frmSaveAs
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	Public Sub New()
		MyBase.New()
		' The first dialog built becomes the default instance that DefInstance returns.
		If m_vb6FormDefInstance Is Nothing Then m_vb6FormDefInstance = Me
		InitializeComponent()
	End Sub
	Public WithEvents Text1 As System.Windows.Forms.TextBox
	Public WithEvents cmdOK As System.Windows.Forms.Button
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	Private Sub InitializeComponent()
		Me.Text1 = New System.Windows.Forms.TextBox
		Me.cmdOK = New System.Windows.Forms.Button
		Me.cmdCancel = New System.Windows.Forms.Button
		Me.Text1.SetBounds(12, 12, 236, 20)
		Me.cmdOK.SetBounds(92, 44, 75, 23)
		Me.cmdOK.Text = "OK"
		Me.cmdCancel.SetBounds(173, 44, 75, 23)
		Me.cmdCancel.Text = "Cancel"
		Me.AcceptButton = Me.cmdOK
		Me.CancelButton = Me.cmdCancel
		Me.ControlBox = False
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.ClientSize = New System.Drawing.Size(260, 79)
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.Text1, Me.cmdOK, Me.cmdCancel})
	End Sub
#End Region
#Region "Upgrade Support "
	Private Shared m_vb6FormDefInstance As frmSaveAs
	Public Shared Property DefInstance() As frmSaveAs
		Get
			' A disposed dialog is replaced by a new one, so callers going through DefInstance
			' never get a disposed form.
			If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
				m_vb6FormDefInstance = New frmSaveAs()
			End If
			DefInstance = m_vb6FormDefInstance
		End Get
		Set(ByVal Value As frmSaveAs)
			m_vb6FormDefInstance = Value
		End Set
	End Property
#End Region
	'the name is left in newname, "" when cancelled
	Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
		' The text is copied as typed. An empty box therefore leaves newname as "", just as Cancel
		' does, and whoever reads newname cannot tell the two apart.
		newname = Text1.Text
		Me.Close()
	End Sub
	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		' Cancel clears any name left in newname by an earlier OK.
		newname = ""
		Me.Close()
	End Sub
End Class
