Option Strict Off
Option Explicit On
Friend Class GDSExportFrm
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	Public Sub New()
		MyBase.New()
		' The first GDSExportFrm constructed becomes the default instance that DefInstance returns
		' until it is disposed or replaced.
		If m_vb6FormDefInstance Is Nothing Then m_vb6FormDefInstance = Me
		InitializeComponent()
	End Sub
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents Label2 As System.Windows.Forms.Label
	''' <summary>
	''' Both lists use MultiExtended, so several layers and several windows can be chosen at once.
	''' </summary>
	Public WithEvents LayerExportList As System.Windows.Forms.ListBox
	Public WithEvents WindowExportList As System.Windows.Forms.ListBox
	Public WithEvents AsciiExportChk As System.Windows.Forms.CheckBox
	Public WithEvents cmdOK As System.Windows.Forms.Button
	Private Sub InitializeComponent()
		Me.Label1 = New System.Windows.Forms.Label
		Me.Label2 = New System.Windows.Forms.Label
		Me.LayerExportList = New System.Windows.Forms.ListBox
		Me.WindowExportList = New System.Windows.Forms.ListBox
		Me.AsciiExportChk = New System.Windows.Forms.CheckBox
		Me.cmdOK = New System.Windows.Forms.Button
		Me.Label1.SetBounds(8, 8, 200, 16)
		Me.Label1.Text = "Layers"
		Me.Label2.SetBounds(216, 8, 200, 16)
		Me.Label2.Text = "Windows"
		Me.LayerExportList.SetBounds(8, 28, 200, 200)
		Me.LayerExportList.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
		Me.WindowExportList.SetBounds(216, 28, 200, 200)
		Me.WindowExportList.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
		Me.AsciiExportChk.SetBounds(8, 236, 200, 23)
		Me.AsciiExportChk.Text = "ASCII export"
		Me.cmdOK.SetBounds(341, 236, 75, 23)
		Me.cmdOK.Text = "OK"
		Me.AcceptButton = Me.cmdOK
		Me.ClientSize = New System.Drawing.Size(424, 267)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.Text = "Export"
		Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label1, Me.Label2, Me.LayerExportList, Me.WindowExportList, Me.AsciiExportChk, Me.cmdOK})
	End Sub
#End Region
#Region "Upgrade Support "
	Private Shared m_vb6FormDefInstance As GDSExportFrm
	Public Shared Property DefInstance() As GDSExportFrm
		Get
			If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
				m_vb6FormDefInstance = New GDSExportFrm()
			End If
			DefInstance = m_vb6FormDefInstance
		End Get
		Set(ByVal Value As GDSExportFrm)
			m_vb6FormDefInstance = Value
		End Set
	End Property
#End Region
	Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
		' OK records nothing itself. The choices stay in the two lists and the ASCII box, where
		' they are read from the controls.
		Me.Close()
	End Sub
End Class
