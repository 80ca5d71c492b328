Option Strict Off
Option Explicit On
Imports Dravarel.MGDS
<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("Camera.Tests")>
Module mCamera
    'state shared by Form1, frmSaveAs, GetCameraLayer and SaveCamera
    Public nxt, rv, camLayLink, camPhaseNum, CameraNumber, tempLayLink, tempObjLink As Integer
    Public haveCamDoc As Boolean
    Public eyePos As Cad.Vector
    Public CameraPair(0) As Cad.ObjPair
    Public camLayName As String = ""
    Public tempLayName As String = "Camera"
    Public newname As String = ""
    Public camObjName As String = ""
    Public camObjNameOpt As String = "Camera"
    Public camList As String = ""
    Public tbName As String = "Camera"

    ''' <summary>
    ''' 0: no camera drawing, the camera list is emptied and the panel hidden; 2: the camera panel
    ''' is shown with its list enabled, holding the camera layer's cameras as SaveCamera lists them
    ''' (without the ":" it appends to their object names).
    ''' </summary>
    Public Sub EnableToolbars(ByVal mode As Integer)
        Dim objName As String = ""
        Dim lo As Cad.Vector
        camList = ""
        If mode = 2 AndAlso Cad.ObjectScanLayer(camLayLink, "", "*", 0, lo, lo) Then
            Do
                Cad.GetCurObjName(objName)
                If objName Like "*:" And InStr(objName, ":") = Len(objName) And InStr(objName, ";") = 0 Then objName = Left(objName, Len(objName) - 1)
                camList = camList & Chr(10) & objName
            Loop While Cad.ObjectNext()
        End If
        Cad.TBarVisible(tbName, mode = 2)
        Cad.TBarEnableItem(tbName, "cameraList", mode = 2)
        Cad.TBarSetItemText(tbName, "cameraList", camList)
    End Sub
End Module
