' Saves the current view as a named camera object on a camera layer and keeps the view's
' projection XML in text attributes. SaveCamera declares the attribute styles it needs if they are
' missing. It then finds or creates the camera layer and asks for a camera name, and an empty name
' cancels the save. It names the first selected object, stores the next camera number and the
' split projection, hides the camera phase and adds the name to the toolbar list.
Imports Dravarel.MGDS
Module mSaveCamera
    Public Sub SaveCamera()
        Dim lnNumber As Integer
        Dim objNum As String
        Dim oldDoctype As String = ""
        Dim oldAttrstyle As String = ""
        objNum = ""
        Try
            Cad.SelectObject()
            Cad.UndoSetMarker()
            Dim iLength, iPos, iTotal As Integer

            ' Only a failure to read R*Proj causes all three styles to be declared, so an existing
            ' R*Proj is taken to mean R*ProjEx and L*Camera exist too.
            Try
                'Retrieve R*Proj attribute
                Cad.GetXMLAttrstyle(oldAttrstyle, "R*Proj")
            Catch oEx As ApiException
                'Not found so declare R*Proj textstring style
                Cad.GetXMLDoctype(oldDoctype, "TextMnemonic")
                oldAttrstyle = oldDoctype & "<TextMnemonic" & " Name='R*Proj' Prompt='Camera values' MaxLines='65535'/>"
                Cad.SetXMLAttrstyle(oldAttrstyle)

                'Declare R*ProjEx attribute
                Cad.GetXMLDoctype(oldDoctype, "TextMnemonic")
                oldAttrstyle = oldDoctype & "<TextMnemonic" & " Name='R*ProjEx' Prompt='Camera values' MaxLines='65535'/>"
                Cad.SetXMLAttrstyle(oldAttrstyle)

                'Declare L*Camera attribute
                Cad.GetXMLDoctype(oldDoctype, "IntegerMnemonic")
                oldAttrstyle = oldDoctype & "<IntegerMnemonic" & " Name='L*Camera' Prompt='Next Camera number' MaxNumList='1'" & _
                    " Min='1' Max='5000' ShowThousands='false'/>"
                Cad.SetXMLAttrstyle(oldAttrstyle)
            End Try

            'Make sure we are on the layer 0 hittable phase
            Cad.CurPhaseNum(-2)
            Cad.CurPhase("state", "hittable")

            'Get camera layer
            Cad.CurLayLink(tempLayLink)
            ' These links are remembered so the same object can be made current again after the
            ' naming dialogs.
            Cad.CurObjLink(tempObjLink)
            Cad.CurObjMove(False, eyePos, eyePos, 0.05, 0.0)

            'Does Camera layer exist; ; if not create one
            ' return false if cancel on the create layer screen
            If GetCameraLayer() = False Then
                Exit Sub
            End If


            ' A zero link means no camera layer exists yet, and an empty layer name from the
            ' dialog cancels the whole save.
            If camLayLink = 0 Then
                frmSaveAs.DefInstance.Text = "Camera Layer Name"
                frmSaveAs.DefInstance.Text1.Text = tempLayName
                frmSaveAs.DefInstance.ShowDialog()
                camLayName = newname
                If camLayName = "" Then
                    Form1.DefInstance.conv.Stop()
                    Exit Sub
                End If
                Cad.CreateLayer(camLayName)
                camLayLink = Cad.GetCurLayLink
                Cad.CurPhaseNum(nxt)
                ' camPhaseNum keeps this phase so it can be made current and hidden after the
                ' camera is stored.
                camPhaseNum = nxt
                Cad.CurPhase("ScreenOnly", "Yes")
                Cad.CurPhase("Label", "Camera objects on a Non-plot phase ")
                Call EnableToolbars(2)
            End If
            Cad.CurLayLink(camLayLink)

            'update camera number
            Try
                ' Any read failure is swallowed. An empty value starts numbering at 1, and Val
                ' turns non-numeric text into 0.
                Cad.GetAttVal("L*Camera", objNum)
            Catch
            Finally
                If objNum = "" Then
                    CameraNumber = 1
                Else
                    CameraNumber = Val(objNum)
                End If
            End Try

            'Object Name
            camObjName = camObjNameOpt & CameraNumber
            frmSaveAs.DefInstance.Text = "Save Camera As"
            frmSaveAs.DefInstance.Text1.Text = camObjName
            frmSaveAs.DefInstance.ShowDialog()

            camObjName = newname

            If camObjName = "" Then
                Cad.Echo("Cancelled")
                Form1.DefInstance.conv.Stop()
                Exit Sub
            End If
            'Increment Camera Number
            CameraNumber = CameraNumber + 1
            Cad.SelectObject()
            Cad.CurObject(tempLayLink, tempObjLink)
            Cad.SelectAdd()
            Cad.CurLayLink(camLayLink)
            Call Cad.SelectionGet(False)
            Call Cad.GetObjSelections(1, CameraPair)
            ' The first selected pair's layer and object links become the current object that
            ' receives the name and the attributes.
            Cad.CurObject(CameraPair(0).llink, CameraPair(0).vlink)

            If InStr(camObjName, ":") = 0 And InStr(camObjName, ";") = 0 Then
                Cad.CurObjName(camObjName & ":") 'if zero ":" append colon so object will be hittable
            Else
                Cad.CurObjName(camObjName)
            End If

            Cad.AttVal("L*Camera", CameraNumber)

            ' Store current projection
            Cad.GetXMLCurProjection(oldAttrstyle)
            ' The loop runs once per line, so iLength ends as the line-feed count plus one, and
            ' R*Proj gets 799 minus that count in characters. With 10 line feeds iLength becomes
            ' 11 and then 789, so R*Proj holds characters 1 to 789 and R*ProjEx holds the rest,
            ' which is empty for shorter text.
            iTotal = Len(oldAttrstyle)
            iLength = 0
            iPos = 0
            Do
                iPos = InStr(iPos + 1, oldAttrstyle, vbLf)
                iLength = iLength + 1
            Loop While iPos <> 0
            iLength = 799 - (iLength - 1)
            Cad.AttVal("R*Proj", Mid(oldAttrstyle, 1, iLength))
            Cad.AttVal("R*ProjEx", Mid(oldAttrstyle, iLength + 1))


            Call Cad.SelectObject()
            Call Cad.CurPhaseNum(camPhaseNum)
            Cad.CurPhase("state", "editable")

            Cad.SetLayer(camLayLink)
            Cad.CurPhase("state", "invisible")

            'Add new item to the Toolbar
            Cad.TBarEnableItem(tbName, "cameraList", True)
            ' List entries are separated by a line feed, and a current selection of -1 leaves no
            ' camera chosen.
            camList = camList & Chr(10) & camObjName
            Cad.TBarSetItemText(tbName, "cameraList", camList)
            Cad.TBarGetListCount(lnNumber, tbName, "cameraList")
            Cad.TBarSetListCurSel(tbName, "cameraList", -1)

        Catch oEx As ApiException
            rv = MsgBox(oEx.Message, , "Camera")
        Catch ex As Exception
            rv = MsgBox(ex.Message, , "Camera")
        Finally
        End Try
    End Sub

End Module
