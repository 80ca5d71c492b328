Option Strict Off
Option Explicit On
Friend Class AliasForm
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	Public Sub New()
		MyBase.New()
		' The first AliasForm constructed becomes the shared default instance, so DefInstance
		' afterwards hands back this same form rather than a new one.
		If m_vb6FormDefInstance Is Nothing Then m_vb6FormDefInstance = Me
		InitializeComponent()
	End Sub
	Public WithEvents Frame1 As System.Windows.Forms.GroupBox
	Public WithEvents alias_list As System.Windows.Forms.ListBox
	Public WithEvents cmdOK As System.Windows.Forms.Button
	Private Sub InitializeComponent()
		Me.Frame1 = New System.Windows.Forms.GroupBox
		Me.alias_list = New System.Windows.Forms.ListBox
		Me.cmdOK = New System.Windows.Forms.Button
		Me.Frame1.SetBounds(8, 8, 264, 180)
		Me.alias_list.SetBounds(8, 20, 248, 150)
		Me.Frame1.Controls.Add(Me.alias_list)
		Me.cmdOK.SetBounds(197, 196, 75, 23)
		Me.cmdOK.Text = "OK"
		Me.AcceptButton = Me.cmdOK
		Me.ClientSize = New System.Drawing.Size(280, 227)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.Frame1, Me.cmdOK})
	End Sub
#End Region
#Region "Upgrade Support "
	Private Shared m_vb6FormDefInstance As AliasForm
	Public Shared Property DefInstance() As AliasForm
		Get
			' A new form is built when none is held or the held one is disposed, so a reference
			' that outlived its window is replaced instead of reused.
			If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
				m_vb6FormDefInstance = New AliasForm()
			End If
			DefInstance = m_vb6FormDefInstance
		End Get
		Set(ByVal Value As AliasForm)
			m_vb6FormDefInstance = Value
		End Set
	End Property
#End Region
	'the selected alias becomes aliasName; with none selected aliasName stays as it was
	Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
		If alias_list.SelectedIndex > -1 Then aliasName = alias_list.Text
		Me.Close()
	End Sub
End Class
