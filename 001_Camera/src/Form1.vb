Option Strict Off
Option Explicit On
Imports Dravarel.MGDS
Friend Class Form1
	Inherits System.Windows.Forms.Form
	'the conversation with the running CAD session; held only while the modules work
	Public conv As New Conversation
#Region "Windows Form Designer generated code "
	Public Sub New()
		MyBase.New()
		' The first Form1 ever built becomes the shared default instance, so later DefInstance
		' reads return this same form instead of creating another.
		If m_vb6FormDefInstance Is Nothing Then m_vb6FormDefInstance = Me
		InitializeComponent()
	End Sub
	Public WithEvents cmdSave As System.Windows.Forms.Button
	Private Sub InitializeComponent()
		Me.cmdSave = New System.Windows.Forms.Button
		Me.cmdSave.SetBounds(12, 12, 120, 25)
		Me.cmdSave.Text = "Save Camera"
		Me.ClientSize = New System.Drawing.Size(144, 49)
		Me.Controls.Add(Me.cmdSave)
		Me.Text = "Camera"
	End Sub
#End Region
#Region "Upgrade Support "
	Private Shared m_vb6FormDefInstance As Form1
	Public Shared Property DefInstance() As Form1
		Get
			' A form that was closed and disposed is replaced, so DefInstance always hands back a
			' usable Form1.
			If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
				m_vb6FormDefInstance = New Form1()
			End If
			DefInstance = m_vb6FormDefInstance
		End Get
		Set(ByVal Value As Form1)
			m_vb6FormDefInstance = Value
		End Set
	End Property
#End Region
	Private Sub Form1_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		Try
			' Each handler opens the conversation and closes it in Finally, even when a call
			' throws ApiException, so it is held only while the handler runs.
			conv.Start()
			' The toolbar named tbName must exist before its cameraList combo can be inserted, and
			' GetCameraLayer runs only after both are in place.
			Cad.TBarCustomCreate(tbName, 0, "", 0, 0)
			Cad.TBarInsertControl(tbName, 0, "cameraList", TBar.StaticCombo, 150, 200, "", 0, 0, "Cameras", 0)
			GetCameraLayer()
		Catch ex As ApiException
			MsgBox(ex.Message, , "Camera")
			' If loading fails, the form closes, and with it a tool that cannot reach the CAD
			' session.
			Me.Close()
		Finally
			conv.Stop()
		End Try
	End Sub
	'places the temporary camera object at the eye of the current view, then saves it
	Private Sub cmdSave_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSave.Click
		Dim look As Cad.Vector
		Try
			conv.Start()
			' The temporary layer is created once and its link is kept in tempLayLink, so later
			' clicks reuse it while the link stays non-zero.
			If tempLayLink = 0 Then tempLayLink = Cad.CreateTempLayer(tempLayName)
			Cad.GetCurProjectionLOS(eyePos, look)
			' The temporary layer is made current first, so the camera object created next lands
			' on it at the eye position.
			Cad.CurLayLink(tempLayLink)
			Cad.CreateObject(camObjNameOpt, eyePos)
			tempObjLink = Cad.GetCurObjLink
			Cad.DeselectAll() 'SaveCamera takes the first selected object as the new camera
			SaveCamera()
		Catch ex As ApiException
			MsgBox(ex.Message, , "Camera")
		Finally
			conv.Stop()
		End Try
	End Sub
End Class
