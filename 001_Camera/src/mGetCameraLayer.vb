' Walks the document's phases from 1 upward looking for the first layer with a Camera attribute,
' saving its layer link and phase number in shared fields. The toolbars switch to mode 2 on
' success, or to mode 0 if an API error stops the search.
Option Strict Off
Option Explicit On
Imports Dravarel.MGDS

Module mGetCameraLayer
    Public Function GetCameraLayer() As Boolean
        Dim attVal As String
        Dim layName As String
        layName = ""
        attVal = ""
        ' Resetting the shared results means a search that finds nothing leaves link and phase at
        ' 0.
        nxt = 1
        camLayLink = 0
        camPhaseNum = 0
        haveCamDoc = False
        Try
            'get the first phase
            If Cad.CurPhaseNum(nxt) Then
                Do
                    'get the laylink for the current phase
                    Cad.CurLayLink(Cad.GetCurPhaseLink)
                    Cad.GetCurLayName(layName)
                    Try
                        ' Layers without the attribute throw here; the empty Catch skips them.
                        Cad.GetAttVal("L*Camera", attVal)
                        Cad.GetCurLayName(camLayName)
                        'get the laylink for the camera layer
                        rv = Cad.GetCurLayLink
                        If rv > 0 Then
                            camLayLink = Cad.GetCurLayLink
                            camPhaseNum = nxt
                            'make the panel visible and disable other tool items.
                            EnableToolbars(2)
                            Exit Do
                        End If
                    Catch
                    Finally
                        ' This also runs on Exit Do, so nxt ends one past camPhaseNum.
                        nxt = nxt + 1 'check the next phase
                    End Try
                Loop While Cad.CurPhaseNum(nxt)
            End If
            ' Reached even when no camera layer exists, so True means only that a document was
            ' searched.
            haveCamDoc = True
        Catch mgdsAPIex As ApiException
            ' A missing document fails silently; other API errors are shown.
            If mgdsAPIex.ErrorOccurred(AppErrorType.MGDS, AppError.RequiresDocument) Then
            Else
                rv = MsgBox(mgdsAPIex.Message, MsgBoxStyle.OkOnly, "Camera")
            End If
        Finally
            If Not haveCamDoc Then EnableToolbars(0)
        End Try
        GetCameraLayer = haveCamDoc
    End Function

End Module
