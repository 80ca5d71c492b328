Option Strict Off
Option Explicit On
Friend Class StatusForm
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	Public Sub New()
		MyBase.New()
		' The first StatusForm built becomes the default instance, so DefInstance and New share
		' one form.
		If m_vb6FormDefInstance Is Nothing Then m_vb6FormDefInstance = Me
		InitializeComponent()
	End Sub
	Public WithEvents SelectTDF As System.Windows.Forms.SaveFileDialog
	Private Sub InitializeComponent()
		Me.SelectTDF = New System.Windows.Forms.SaveFileDialog
		Me.Text = "GDS Transfer"
	End Sub
#End Region
#Region "Upgrade Support "
	Private Shared m_vb6FormDefInstance As StatusForm
	Public Shared Property DefInstance() As StatusForm
		Get
			' A disposed or missing default instance is rebuilt on the next read, so callers never
			' get a disposed form from DefInstance.
			If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
				m_vb6FormDefInstance = New StatusForm()
			End If
			DefInstance = m_vb6FormDefInstance
		End Get
		Set(ByVal Value As StatusForm)
			m_vb6FormDefInstance = Value
		End Set
	End Property
#End Region
End Class
