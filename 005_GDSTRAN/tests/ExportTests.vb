Imports Dravarel.MGDS

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' GDSTRAN's export as its start runs it (project_file, then export_data) on the CAD stand-in with
''' the example project, the dialogs answered as a user would: the target job.tdf, the alias Plans,
''' the layers Site Plan and Roof, the window GROUND, binary. Then the layers once more as ASCII.
''' </summary>
Public Class Exported
    ''' <summary>
    ''' The GUID in "N" format makes a fresh, hyphen-free folder for each fixture, so runs never
    ''' share output files.
    ''' </summary>
    Public ReadOnly Out As String = Path.Combine(Path.GetTempPath(), "gdstran-" & Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' The trailing separator is needed because td_path is joined to a file name by plain
    ''' concatenation, as td_path &amp; td_file below.
    ''' </summary>
    Public ReadOnly Ascii As String = Path.Combine(Out, "ascii") & Path.DirectorySeparatorChar
    ''' <summary>
    ''' The timer ticks every 50 ms while a dialog stays open, so each form is remembered here and
    ''' answered only once.
    ''' </summary>
    Private ReadOnly answered As New HashSet(Of Form)

    Public Sub New()
        Directory.CreateDirectory(Ascii)
        Dim cwd = Environment.CurrentDirectory
        Environment.SetEnvironmentVariable("CADSTUB_DRAWING", Path.Combine(Out, "session.man"))
        Environment.SetEnvironmentVariable("CADSTUB_PROJECT", Path.GetFullPath("example/site.prj"))
        ' Tick is raised by the message loop, which keeps running inside the dialogs export_data
        ' opens, so the blocking export can still be answered.
        Using t As New Timer With {.Interval = 50}
            AddHandler t.Tick, AddressOf Answer
            t.Start()
            project_file = Path.GetFullPath("example/site.prj")
            export_data()
        End Using
        ' The current directory is saved and put back so that relative paths such as
        ' example/site.prj still resolve afterwards.
        Environment.CurrentDirectory = cwd
        ' The second pass reuses the selections left on GDSExportFrm's default instance, now with
        ' ASCII checked and td_path pointing at Ascii.
        td_path = Ascii
        GDSExportFrm.DefInstance.AsciiExportChk.Checked = True
        Using conv As New Conversation
            ' export_layers is called directly here, inside a Conversation that the Using block
            ' closes afterwards.
            conv.Start(0, 30000)
            export_layers()
        End Using
    End Sub

    Private Sub Answer(sender As Object, e As EventArgs)
        ' ToList copies the open forms first, because PerformClick closes forms and would change
        ' Application.OpenForms during the loop.
        For Each f In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.Visible AndAlso Not answered.Contains(x)).ToList()
            answered.Add(f)
            If f.Text = "Create Transfer Definition File" Then
                ' The editable file-name box is the ComboBox with DropDown style.
                f.Controls.OfType(Of ComboBox)().First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = Path.Combine(Out, "job.tdf")
                f.Controls.OfType(Of Button)().First(Function(b) b.Text = "Save").PerformClick()
            ElseIf f Is AliasForm.DefInstance Then
                ' Selecting "Plans" makes SelectedIndex > -1, so cmdOK_Click copies it into
                ' aliasName.
                AliasForm.DefInstance.alias_list.SelectedItem = "Plans"
                AliasForm.DefInstance.cmdOK.PerformClick()
            ElseIf f Is GDSExportFrm.DefInstance Then
                With GDSExportFrm.DefInstance
                    ' IndexOf gives -1 for a missing name, and SetSelected(-1) throws, so a
                    ' renamed layer fails the fixture here.
                    .LayerExportList.SetSelected(.LayerExportList.Items.IndexOf("Site Plan"), True)
                    .LayerExportList.SetSelected(.LayerExportList.Items.IndexOf("Roof"), True)
                    .WindowExportList.SetSelected(.WindowExportList.Items.IndexOf("GROUND"), True)
                    .cmdOK.PerformClick()
                End With
            End If
        Next
    End Sub

    Public Function Lines(name As String) As String()
        ' Each line is trimmed, so indentation in the output files does not affect the
        ' comparisons.
        Return File.ReadAllLines(Path.Combine(Out, name)).Select(Function(l) l.Trim()).ToArray()
    End Function
End Class

Public Class ExportTests
    Implements IClassFixture(Of Exported)
    ''' <summary>
    ''' This is the one fixture shared by every test in the class, so the export runs only once.
    ''' </summary>
    Private ReadOnly x As Exported

    Public Sub New(x As Exported)
        Me.x = x
    End Sub

    <Fact>
    Public Sub ExportsTheChosenLayersAndWindowsWithTheirTransferDefinition()
        Assert.Equal({"DRAWING Site Plan SITE", "DRAWING Ground Floor GF", "DRAWING Roof MicroGDS Export", "WINDOW GROUND"}, x.Lines("job.tdf"))
        ' Ordinal order puts "GROUND.wdf" before "Ground_Floor.bif" because 'R' (0x52) sorts below
        ' 'r' (0x72), whatever the culture.
        Assert.Equal({"GROUND.wdf", "Ground_Floor.bif", "Roof.bif", "Site_Plan.bif", "job.log", "job.tdf", "session.man"},
                     Directory.GetFiles(x.Out).Select(AddressOf Path.GetFileName).OrderBy(Function(n) n, StringComparer.Ordinal))
        Assert.Contains("object 1 Ridge", x.Lines("Roof.bif"))
        Dim log = x.Lines("job.log")
        Assert.Contains("Selected Window alias is Plans", log)
        Assert.Contains("Exporting layer Ground Floor", log)
        ' The transfer definition file is written last, so its log line closes the log.
        Assert.Equal("Creating transfer definiton file job.tdf", log.Last())
    End Sub

    <Fact>
    Public Sub ALayerWithoutLDFIsGivenIt()
        Assert.Contains("DRAWING Roof MicroGDS Export", x.Lines("job.tdf"))
        Assert.Contains("DRAWING Site Plan SITE", x.Lines("job.tdf"))
    End Sub

    <Fact>
    Public Sub AsciiExportWritesAifFiles()
        Assert.Equal({"Ground_Floor.aif", "Roof.aif", "Site_Plan.aif"},
                     Directory.GetFiles(x.Ascii).Select(AddressOf Path.GetFileName).OrderBy(Function(n) n, StringComparer.Ordinal))
        ' The ASCII file for Roof has the same trimmed lines as its binary file.
        Assert.Equal(x.Lines("Roof.bif"), x.Lines("ascii/Roof.aif"))
    End Sub

    <Fact>
    Public Sub TheWindowFileHoldsTheExtentAndEachPhasesStatusVisibilityStylesColourAndWildcards()
        Dim w = x.Lines("GROUND.wdf")
        ' Split on a single space leaves empty fields where spaces repeat, and Where drops them.
        Assert.Equal({"0", "1500", "2000", "0"}, w(0).Split(" "c).Where(Function(s) s <> ""))
        ' Phase 1 takes 11 lines: the ninth, "2", matches the two wildcard lines after it. So
        ' Skip(12) passes the extent line and this block to reach phase 2.
        Assert.Equal({"1", "Ground Floor GF", "E", "V", "Solid", "<none>", "-1", "5", "2", "EXCLUDE OBJECT  Door*", "INCLUDE OBJECT W*"}, w.Skip(1).Take(11))
        Assert.Equal({"2", "Site Plan SITE", "H", "V", "<none>", "<none>", "-1", "-1", "0"}, w.Skip(12).Take(9))
        'the last: phase 4, linked to no layer, is left out
        Assert.Equal({"3", "Roof MicroGDS Export", "B", "I", "<none>", "<none>", "-1", "7", "0"}, w.Skip(21))
    End Sub

    'after the export (the fixture), so that its layer list holds no layer the project lacks
    <Fact>
    Public Sub LayersAreKeptByNameAndLinkFoundAndMarkedByLink()
        ' Adding the same name and link again returns the first index, even with a different third
        ' value. A new link gets the next index.
        Dim i = add_layer("Plan-1 A", 41, "A")
        Assert.Equal(i, add_layer("Plan-1 A", 41, "B"))
        Dim j = add_layer("Plan-1 A", 42, "")
        Assert.Equal(i + 1, j)
        Assert.Equal(j, find_layer(42))
        Assert.Equal(-1, find_layer(-7))
        ' After mark_layer(42), the written line for Plan-1 A carries project_file, and no line
        ' carries the "A" given with link 41.
        mark_layer(42)
        td_path = Path.GetTempPath()
        td_file = "gdstran-" & Guid.NewGuid().ToString("N") & ".tdf"
        project_file = "site.prj"
        write_td_file()
        ' The path is td_path & td_file, so td_path must end in a separator; GetTempPath's result
        ' does.
        Dim tdf = File.ReadAllLines(td_path & td_file)
        File.Delete(td_path & td_file)
        Assert.Contains("DRAWING Plan-1 A site.prj", tdf)
        Assert.DoesNotContain("DRAWING Plan-1 A A", tdf)
    End Sub
End Class
