Imports Dravarel.MGDS

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Camera as Form1 joins it, on the CAD stand-in: each test gives the session a drawing of its own
''' ($CADSTUB_DRAWING), starts Form1, clicks Save Camera and answers the name dialogs; the stand-in
''' writes the drawing back when Form1 stops the conversation.
''' </summary>
Public Class CameraTests
    Implements IDisposable

    ''' <summary>
    ''' This is a minimal drawing with a window, a zoom, phase 1 and layer 1 and no camera layer.
    ''' Tests append their own phase and layer lines after it.
    ''' </summary>
    Private Const Plan As String = "window 2 Plan" & vbLf & "zoom 0 600 1000 0" & vbLf & "phase 1 1 1 0 Plan" & vbLf & "layer 1 Plan" & vbLf
    ''' <summary>
    ''' Each test instance gets its own file, so no test reads another's drawing.
    ''' </summary>
    Private ReadOnly dwg As String = Path.Combine(Path.GetTempPath(), "camera-" & Guid.NewGuid().ToString("N") & ".man")
    Private ReadOnly asked As New List(Of String)   'caption|offered name of each dialog
    ''' <summary>
    ''' Answer consumes one entry for each dialog shown, in order.
    ''' </summary>
    Private ReadOnly answers As New Queue(Of String) 'Nothing cancels, "" takes the offered name

    Public Sub New()
        ' The variable is set before Form1 is shown, so the session opens this test's drawing.
        Environment.SetEnvironmentVariable("CADSTUB_DRAWING", dwg)
        ' Module fields outlive each test, so the temporary layer link and the camera list are
        ' reset to make every test start as a fresh run.
        tempLayLink = 0
        camList = ""
        ' The handler hangs on the shared default dialog, so every showing of the name dialog is
        ' answered automatically.
        AddHandler frmSaveAs.DefInstance.VisibleChanged, AddressOf Answer
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        RemoveHandler frmSaveAs.DefInstance.VisibleChanged, AddressOf Answer
        ' Closing the shown Form1 disposes it, so the next test's DefInstance builds a new form
        ' and runs Load again.
        Form1.DefInstance.Close()
        File.Delete(dwg)
    End Sub

    Private Sub Answer(sender As Object, e As EventArgs)
        Dim d = frmSaveAs.DefInstance
        ' VisibleChanged fires on hiding too; only the showing is answered.
        If Not d.Visible Then Return
        ' The entry records the dialog's caption and its pre-filled name as "caption|name", for
        ' example "Save Camera As|Camera4".
        asked.Add(d.Text & "|" & d.Text1.Text)
        ' If a dialog appears with no answer queued, Dequeue throws and the test fails.
        Dim a = answers.Dequeue()
        ' The click is posted rather than made during the Visible change, so it runs once the
        ' dialog's message loop is up.
        d.BeginInvoke(Sub()
                          ' Nothing presses Cancel, "" keeps the offered name, and any other text
                          ' replaces it before OK.
                          If a Is Nothing Then d.cmdCancel.PerformClick() : Return
                          If a <> "" Then d.Text1.Text = a
                          d.cmdOK.PerformClick()
                      End Sub)
    End Sub

    'starts Camera on the drawing, saves once per answer set, returns the written-out drawing
    Private Function Run(drawing As String, ParamArray saves()() As String) As String()
        File.WriteAllText(dwg, drawing)
        ' Show raises Load, which connects to the session and sets up the camera toolbar before
        ' any click.
        Form1.DefInstance.Show()
        For Each s In saves
            For Each a In s
                answers.Enqueue(a)
            Next
            ' Each answer set is queued in full before its click, so every dialog that click
            ' raises finds its answer.
            Form1.DefInstance.cmdSave.PerformClick()
        Next
        ' An answer left over means fewer dialogs appeared than the test expected.
        Assert.Empty(answers)
        Return File.ReadAllLines(dwg)
    End Function

    <Fact>
    Public Sub SavesTheViewAsANumberedCameraOnANewCameraLayer()
        ' Plan has no camera layer, so the first save asks for a layer name ("Cameras") and then
        ' for a camera name, where "" accepts the offered Camera1.
        Dim d = Run(Plan, {"Cameras", ""})
        Assert.Equal({"Camera Layer Name|Camera", "Save Camera As|Camera1"}, asked)
        Assert.Equal({"R*Proj", "R*ProjEx", "L*Camera"}, d.Where(Function(l) l.StartsWith("astyle <")).Select(Function(l) l.Split("'"c)(1)))
        ' The list begins at the layer line ending in " Cameras"; the lines after it are that
        ' layer's attributes and objects.
        Dim cams = d.SkipWhile(Function(l) Not l.StartsWith("layer ") Or Not l.EndsWith(" Cameras")).ToList()
        Assert.Equal({"att L*Camera 2", "object 1 Camera1:"}, cams.Skip(1).Take(2))
        Assert.StartsWith("att R*Proj <Projection Window='Plan'>", cams(3))
        ' The second word of the layer line is the new layer's link, which the phase line must
        ' name.
        Assert.Contains("phase 2 " & cams(0).Split(" "c)(1) & " 4 1 Camera objects on a Non-plot phase ", d)
        Assert.Contains("phaseopt ScreenOnly Yes", d)
        ' Names are separated by "\n". The object is stored as "Camera1:", but the list shows it
        ' without the trailing colon, as EnableToolbars strips it.
        Assert.Contains("tbar Camera cameraList 1 -1 \nCamera1", d)
    End Sub

    <Fact>
    Public Sub FindsTheCameraLayerAndShowsTheCameraList()
        ' A layer whose phase carries L*Camera is taken as the camera layer; no save is made.
        Dim d = Run(Plan & "phase 2 5 4 1 Cams" & vbLf & "layer 5 Cams" & vbLf & "att L*Camera 4" & vbLf)
        Assert.True(haveCamDoc)
        Assert.Equal(5, camLayLink)
        Assert.Equal(2, camPhaseNum)
        Assert.Contains("tbar Camera (toolbar) 1 -1 ", d)
        Assert.Contains("tbar Camera cameraList 1 -1 ", d)
    End Sub

    <Fact>
    Public Sub WithoutADrawingWindowTheCameraPanelIsHiddenAndEmptied()
        ' The stale value shows that EnableToolbars empties the list when there is no drawing
        ' window.
        camList = "old"
        Dim d = Run("layer 1 Plan" & vbLf)
        Assert.False(haveCamDoc)
        Assert.Contains("tbar Camera (toolbar) 0 -1 ", d)
        Assert.Contains("tbar Camera cameraList 0 -1 ", d)
    End Sub

    <Fact>
    Public Sub AnExistingCameraLayerGoesOnNumberingAndTheListGrows()
        ' L*Camera 4 makes Camera4 the next offered name. The save renamed "Garden" still advances
        ' the counter, so two saves leave it at 6.
        Dim d = Run(Plan & "phase 2 5 4 1 Cams" & vbLf & "layer 5 Cams" & vbLf & "att L*Camera 4" & vbLf, {""}, {"Garden"})
        Assert.Equal({"Save Camera As|Camera4", "Save Camera As|Camera5"}, asked)
        Assert.Contains("att L*Camera 6", d)
        Assert.Contains("object 1 Camera4:", d)
        Assert.Contains("object 2 Garden:", d)
        Assert.Contains("tbar Camera cameraList 1 -1 \nCamera4\nGarden", d)
    End Sub

    <Fact>
    Public Sub AtStartTheListHoldsTheCamerasAlreadyOnTheCameraLayer()
        Dim d = Plan & "phase 2 5 4 1 Cams" & vbLf & "layer 5 Cams" & vbLf & "att L*Camera 3" & vbLf & "object 1 North View:" & vbLf & "object 2 Camera2:" & vbLf
        ' The first run only loads, so the list shows the layer's existing objects with their
        ' trailing colons removed.
        Assert.Contains("tbar Camera cameraList 1 -1 \nNorth View\nCamera2", Run(d))
        Assert.Contains("tbar Camera cameraList 1 -1 \nNorth View\nCamera2\nCamera3", Run(d, {""})) 'Form1 still runs: one save more
    End Sub

    <Fact>
    Public Sub ACancelledNameSavesNothing()
        ' Cancelling the name dialog must leave the counter at 4 and create no object.
        Dim d = Run(Plan & "phase 2 5 4 1 Cams" & vbLf & "layer 5 Cams" & vbLf & "att L*Camera 4" & vbLf, New String() {Nothing})
        Assert.Equal({"Save Camera As|Camera4"}, asked)
        Assert.Contains("att L*Camera 4", d)
        Assert.DoesNotContain(d, Function(l) l.StartsWith("object "))
        ' The conversation is stopped again even though the save was abandoned.
        Assert.False(Form1.DefInstance.conv.Started)
    End Sub

    <Fact>
    Public Sub ACancelledLayerNameCreatesNoLayer()
        ' Cancelling the layer-name dialog ends the save before any camera-name dialog opens.
        Dim d = Run(Plan, New String() {Nothing})
        Assert.Equal({"Camera Layer Name|Camera"}, asked)
        Assert.Equal({"layer 1 Plan"}, d.Where(Function(l) l.StartsWith("layer ")))
    End Sub

    <Fact>
    Public Sub ALongProjectionIsSplitAcrossRProjAndRProjEx()
        ' A 760-character window name makes the projection text too long for R*Proj alone.
        Dim name = New String("W"c, 760)
        Dim d = Run(Plan.Replace("window 2 Plan", "window 2 " & name), {"Cameras", ""})
        ' The Substring calls skip the prefixes "att R*Proj " (11 characters) and "att R*ProjEx "
        ' (13), and the stored two-character \n sequences become real line breaks.
        Dim proj = d.First(Function(l) l.StartsWith("att R*Proj ")).Substring(11).Replace("\n", vbLf)
        Dim projEx = d.First(Function(l) l.StartsWith("att R*ProjEx ")).Substring(13).Replace("\n", vbLf)
        Dim lines = (proj & projEx).Split(CChar(vbLf)).Length
        ' The test expects R*Proj to hold 799 stored characters with every break written as the
        ' two characters \n. With 4 lines (3 breaks), for example, the decoded R*Proj is 796 long.
        Assert.Equal(799 - (lines - 1), proj.Length)
        Assert.StartsWith("<Projection Window='" & name & "'>", proj & projEx)
        Assert.EndsWith("</Projection>", projEx)
    End Sub
End Class
