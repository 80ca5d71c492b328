Imports Dravarel.MGDS
Imports Dravarel.MGDS.Cad
Module EXPORT

    'define local structures
    Structure layer_record_t
        Dim layer_name As String 'as in mgds layer name
        Dim f_name As String 'fortran name as in tdf
        Dim layer_number As Integer 'link number in current proj file
        Dim att_val As String 'attribute value, if any
        Dim forExport As Boolean 'is layer selected for export?
    End Structure

    'local variables
    Private layer_list() As layer_record_t
    Private layer_list_count As Integer


    ''' <summary>
    ''' Returns the index of the entry with this exact name and link number, adding one if none
    ''' exists. f_name is the name with every character outside 0-9, A-Z and a-z replaced by "_", so
    ''' "Site Plan-1" becomes "Site_Plan_1". It is used as the exported layer file name.
    ''' </summary>
    Function add_layer(ByRef layer_name As String, ByRef layer_number As Integer, ByRef att_val As String) As Integer
        '=====================================================================================
        'find and return index of layer in layer list
        'if no layer with the same name and number is there, the layer is added
        '=====================================================================================
        Dim t_name As String = ""
        Dim i As Integer

        For i = 1 To Len(layer_name)
            Dim a As Integer = Asc(Mid(layer_name, i, 1))
            If (a >= 48 And a <= 57) Or (a >= 65 And a <= 90) Or (a >= 97 And a <= 122) Then
                t_name = t_name + Chr(a)
            Else
                t_name = t_name + "_"
            End If
        Next i

        For i = 0 To layer_list_count - 1
            If layer_list(i).layer_name = layer_name And layer_list(i).layer_number = layer_number Then
                add_layer = i 'layer found so exit with its position
                Exit Function
            End If
        Next i

        'layer is not there so we need to add it
        ReDim Preserve layer_list(layer_list_count + 1)
        layer_list(layer_list_count).layer_name = layer_name
        layer_list(layer_list_count).f_name = t_name
        layer_list(layer_list_count).layer_number = layer_number
        layer_list(layer_list_count).att_val = att_val
        ' New layers start unmarked; mark_layer or mark_layer_for_export sets the flag later.
        layer_list(layer_list_count).forExport = False

        add_layer = layer_list_count
        layer_list_count = layer_list_count + 1
    End Function
    ''' <summary>
    ''' Lists every .WND file at or below Window_Alias in the export dialog, relative to w_alias_dir
    ''' and without extension. Window_Alias must end in "\", and the working directory is changed
    ''' into it.
    ''' </summary>
    Sub BuildWndListWorker(ByRef Window_Alias As String)
        '===================================================================
        'Recursive procedure to produce a list of files for a given alias
        '===================================================================

        Dim i As Integer
        Dim temp_wndName As String
        Dim temp_wd() As String = {""}
        Dim dir_count As Integer
        Dim test1 As String
        Dim test_name As String

        'goto new subdirectory
        ChDir(Window_Alias)

        'get filenames for all window files in the current directory
        '-------------------------------------------------------
        test1 = Window_Alias & "*.WND"
        test_name = Dir(test1)

        'increment file count if current record is a file or a subdirectory
        '-------------------------------------------------------
        Do While test_name <> ""

            If test_name <> "." And test_name <> ".." Then
                fileCount = fileCount + 1
            End If

            'get filename and trim off file extension
            '-------------------------------------------------------
            temp_wndName = Window_Alias & test_name
            '-----------------------------------------------------

            strLen = Len(temp_wndName)
            'strip off .wnd from end of temp_wndName
            '-----------------------------------------------------
            strLen = strLen - 3
            'strip off (alias - vsn dirLen) from window name
            '------------------------------------------------------
            strLen = strLen - dirLen

            'strip off preceding window alias name from temp_wndName
            '-----------------------------------------------------

            GDSExportFrm.DefInstance.WindowExportList.Items.Add(Mid$(temp_wndName, dirLen, strLen))

            test_name = Dir()
        Loop

        'draw down window tree structure
        '-------------------------------------------------------------------

        'test for subdirectories
        If expandable <> 0 Then
            ' Subdirectories are walked only when the alias lookup set expandable to nonzero.
            dir_count = 0

            test1 = Window_Alias & "*.*"
            test_name = Dir(test1, vbDirectory)

            'draw rest of directory structure
            '-------------------------------------------------------------------

            Do While test_name <> ""
                If test_name <> "." And test_name <> ".." Then

                    ' Dir with vbDirectory also returns plain files, so the attribute test keeps
                    ' directories only.
                    If (GetAttr(Window_Alias & test_name) And vbDirectory) = _
                     vbDirectory Then
                        dir_count = dir_count + 1
                        ReDim Preserve temp_wd(dir_count)
                        'Window Name ?
                        temp_wd(dir_count - 1) = test_name
                    End If
                End If
                test_name = Dir()
            Loop

            For i = 0 To dir_count - 1
                temp_wndName = Window_Alias & temp_wd(i) & "\"

                ' Dir keeps one shared enumeration, so recursing inside the directory loop would
                ' reset it. Subdirectory names are collected into temp_wd first and only walked
                ' here, once that enumeration has finished.
                BuildWndListWorker(temp_wndName)

                ' The recursive call changed into the subdirectory, so step back up before the
                ' next one.
                ChDir("..")
            Next i

        End If
    End Sub
    ''' <summary>
    ''' The order matters. The log is opened first, and the selection fills layer_list, window_list
    ''' and the export marks that later steps read. The transfer definition is written last.
    ''' conv.Stop runs in Finally even after an ApiException.
    ''' </summary>
    Sub export_data()
        '==================================================================================
        'top level function for controlling output of export data
        '==================================================================================

        select_transfer_dir()

        'Import conversation from MicroGDS
        Dim conv As New Conversation

        Try
            conv.Start(mgds_sessionId(0), 30000)

            'select entities to be exported
            select_export_entities()

            'export the layers
            export_layers()

            'export selectable windows and their data
            export_windows()

            'write out tranfer data file
            write_td_file()
        Catch e As ApiException
            transfer_abort(e.Message)
        Finally

            conv.Stop()
        End Try

        ' The log opened by select_transfer_dir is closed only after the conversation has stopped.
        FileClose(logfile)
        transfer_end()

    End Sub
    ''' <summary>
    ''' Exports each marked layer on its own through a temporary window in millimetres at scale 1.
    ''' The layer is linked, zoomed to extents, written to td_path plus its f_name, then removed.
    ''' The extension is ".bif" when AsciiExportChk is unchecked, otherwise ".aif".
    ''' </summary>
    Sub export_layers()
        '============================================================================
        ' Exports all layers to *.bif or *.aif
        '============================================================================
        Dim file_ext As String
        If GDSExportFrm.DefInstance.AsciiExportChk.CheckState = 0 Then
            file_ext = ".bif"
        Else
            file_ext = ".aif"
        End If
        debug_msg(1, "Exporting selected layers as " & file_ext & " files.")

        debug_msg(2, "Creating temporary window")

        Try
            CreateWnd()
            SetUnits("mm", 2)
            SetAxesScale(1.0)

            Dim layer_item As Integer
            Dim maxx As Double
            Dim maxy As Double
            Dim minx As Double
            Dim miny As Double

            'Begin processing layers
            For layer_item = 0 To layer_list_count - 1
                If layer_list(layer_item).forExport = True Then

                    debug_msg(2, "Exporting layer " & layer_list(layer_item).layer_name)

                    'attach the layer into the window
                    CreateLinkedLayer(layer_list(layer_item).layer_number, 1)
                    'zoom to extents so whole drawing is exported
                    'maybe another time we can zoom to the window extents
                    ZoomExtents()
                    GetZoomArea(minx, miny, maxx, maxy)
                    ' export the layer as bif file
                    ExportView(td_path & layer_list(layer_item).f_name & file_ext, "")

                    ' Removing the layer after its export keeps it out of the next layer's file.
                    DeleteLayer(layer_list(layer_item).layer_number, 2)
                End If
            Next layer_item

            'delete the temporary window by saving to nowhere
            debug_msg(1, "Deleting temporary window")

            WindowArrange(Arrange.arToolManager)
            CloseWindow(1)
        Catch e As ApiException
            conversation_error()
        End Try

    End Sub
    Sub export_windows()
        'for each "marked" window
        'open it and extract list of phases and attributes
        'send this data to text file
        '---------------------------------------------------------

        Dim i As Integer
        Dim windowFile As Integer
        Dim window_name As String = ""

        For i = 0 To window_list_count - 1

            debug_msg(1, "Exporting window definition " & window_list(i).window_name)

            'write window limits to window file
            windowFile = FreeFile()
            filter_name(window_name, window_list(i).window_name)
            FileOpen(windowFile, td_path & window_name & ".wdf", OpenMode.Output)
            ' Because of the order used in scan_window, this line reads min x, max y, max x, min
            ' y.
            PrintLine(windowFile, window_list(i).extent.x1, window_list(i).extent.y1, _
             window_list(i).extent.x2, window_list(i).extent.y2)

            Dim j, id As Integer
            Dim layer_item As Integer

            'write all phases to window file
            For j = 0 To window_list(i).phases.count - 1

                ' The phases of window i occupy phase_list from phases.offset for phases.count
                ' entries.
                id = j + window_list(i).phases.offset

                'a phase linked to no layer has no drawing to name, so it is not written
                If find_layer(phase_list(id).drawing_index) < 0 Then Continue For

                'write phase details to window file
                PrintLine(windowFile, j + 1)

                'find phase layer number from index
                layer_item = find_layer(phase_list(id).drawing_index)

                'write name to window file
                If layer_list(layer_item).att_val <> "" Then
                    PrintLine(windowFile, layer_list(layer_item).layer_name _
                    & " " & layer_list(layer_item).att_val)
                Else
                    PrintLine(windowFile, layer_list(layer_item).layer_name _
                    & " " & project_file)
                End If


                'status
                Select Case phase_list(id).drawing_status
                    Case PhStat.phStat_Editable
                        PrintLine(windowFile, "E")
                    Case PhStat.phStat_Hidden
                        PrintLine(windowFile, "H")
                    ' Any status other than editable or hidden is written as "B".
                    Case Else
                        PrintLine(windowFile, "B")
                End Select
                If phase_list(id).phase_visibility = 0 Then
                    PrintLine(windowFile, "I")
                Else
                    PrintLine(windowFile, "V")
                End If

                'write linestyle
                If phase_list(id).forced_linestyle <> "" Then
                    PrintLine(windowFile, phase_list(id).forced_linestyle)
                Else
                    PrintLine(windowFile, "<none>")
                End If

                'write fontstyle
                If phase_list(id).forced_charstyle <> "" Then
                    PrintLine(windowFile, phase_list(id).forced_charstyle)
                Else
                    PrintLine(windowFile, "<none>")
                End If

                'line width modification
                PrintLine(windowFile, -1)
                'Old hue
                PrintLine(windowFile, phase_list(id).modhue)
                'number of records
                PrintLine(windowFile, phase_list(id).exclusions.count + _
                 phase_list(id).inclusions.count)

                For layer_item = phase_list(id).exclusions.offset To _
                    phase_list(id).exclusions.offset + _
                    phase_list(id).exclusions.count - 1

                    'ex records
                    PrintLine(windowFile, "EXCLUDE OBJECT " & _
                    exclusion_list(layer_item).wildcard)
                Next layer_item

                For layer_item = phase_list(id).inclusions.offset To _
                    phase_list(id).inclusions.offset + _
                    phase_list(id).inclusions.count - 1

                    'in records
                    PrintLine(windowFile, "INCLUDE OBJECT " & inclusion_list(layer_item).wildcard)
                Next layer_item

            Next j

            'close window file
            FileClose(windowFile)
        Next i

    End Sub
    ''' <summary>
    ''' With no match, such as 0 from an unlinked phase, the function returns -1.
    ''' </summary>
    Function find_layer(ByRef layer_number As Integer) As Integer
        'return index of layer in layer_list from link number in active store
        Dim i As Integer
        find_layer = -1
        For i = 0 To layer_list_count - 1
            If layer_list(i).layer_number = layer_number Then
                find_layer = i
                Exit For
            End If
        Next i
    End Function
    Sub mark_layer(ByRef layer_number As Integer)
        '=======================================================================================
        'find layer name using layer number and mark it correctly
        '=======================================================================================
        Dim i As Integer

        For i = 0 To layer_list_count - 1
            ' Only the first entry with this link number is marked. A number with no entry, such
            ' as 0 from an unlinked phase, marks nothing.
            If layer_list(i).layer_number = layer_number Then
                'found matching number so mark it
                layer_list(i).forExport = True
                Exit For
            End If
        Next i
    End Sub
    Sub mark_layer_for_export(ByRef layer_name As String)
        '=======================================================================================
        'find layer name using layer name and mark it correctly
        '=======================================================================================
        Dim i As Integer

        For i = 0 To layer_list_count - 1
            ' Only the first layer with this name is marked. Layers with the same name but another
            ' link number stay unmarked unless a scanned window links them.
            If layer_list(i).layer_name = layer_name Then
                'found matching name so mark it
                layer_list(i).forExport = True
                debug_msg(2, "Marked layer " & layer_name & " for export")
                Exit For
            End If
        Next i
    End Sub
    Sub scan_window(ByRef window_name As String)
        '==========================================================================================
        'check that window is suitable for export.
        'y - open window and read off phase parameters
        '==========================================================================================

        Dim lstyle As String = ""
        Dim cstyle As String = ""
        Dim temp_string As String = ""
        Dim strings As String = ""
        Dim inclusion As String = ""
        Dim pos As Integer
        Dim modhue As Integer
        Dim status As PhStat

        'this procedure makes the target disk the current disk
        'after the call, it will need to be "changed" back to the current directory
        'within code as the environment of the currently open disks are different

        debug_msg(2, "Adding window " & window_name & " to tdf structure")

        Try
            OpenWnd(w_alias_dir & window_name & ".wnd", False)       'open window into active store
            SetWndName(w_alias_dir & window_name & ".wnd")

            ' Only the last path component is kept, so "S\B" becomes "B". The window was already
            ' opened with the full relative name above; the stored name, the .wdf file and the
            ' WINDOW entry carry no subdirectory.
            If InStr(1, window_name, "\") Then
                strLen = (InStr(1, LCase(window_name), "\"))

                'remove UNIX directory and window name to leave VMS directory sub directory structure
                Do While strLen

                    window_name = Mid(window_name, (strLen + 1))
                    strLen = (InStr(1, LCase(window_name), "\"))

                Loop
            End If

            'check window is not 3D.
            'If 3D and no 2d data, 0 items extracted. Complication
            Select Case GetSetWndDimension()
                ' Only 2D windows are recorded. Each gets both a transfer definition entry and a
                ' window_list entry.
                Case WndDimension.wdTwoDim
                    ReDim Preserve transfer_defns(transfer_defn_cnt + 1)
                    'window definition entry in transfer definition
                    transfer_defns(transfer_defn_cnt).entity_type = 0
                    transfer_defns(transfer_defn_cnt).entity_name = window_name
                    transfer_defn_cnt = transfer_defn_cnt + 1

                    ReDim Preserve window_list(window_list_count + 1)

                    SetUnits("mm", 2)
                    SetAxesScale(1.0)
                    'in windoes_list we only really want to store change flag, name and
                    'extent. Everything else can be discarded
                    window_list(window_list_count).window_name = window_name 'save window name
                    Dim minx, miny, maxx, maxy As Double
                    GetZoomArea(minx, maxy, maxx, miny)
                    window_list(window_list_count).extent.x1 = minx     'store window extentn data
                    ' y1 takes maxy and y2 takes miny, so the extents are stored top-left first.
                    window_list(window_list_count).extent.y1 = maxy
                    window_list(window_list_count).extent.x2 = maxx
                    window_list(window_list_count).extent.y2 = miny

                    'store phase data for current window

                    window_list(window_list_count).phases.offset = phase_list_count 'set count offset

                    Dim phase_item As Integer = 1
                    Do While CurPhaseNum(phase_item) 'Return true if {Phase}N is defined in the current window
                        'store the information for current phase
                        GetCurPhaseName(temp_string) 'Phase name not important

                        ReDim Preserve phase_list(phase_list_count + 1)
                        phase_list(phase_list_count).drawing_index = GetCurPhaseLink() 'Returns the link number if {Phase}N has been LINKED or OWNED by the current window
                        'otherwise it returns 0
                        mark_layer(phase_list(phase_list_count).drawing_index)
                        status = GetCurPhaseStatus() 'return current status of {Phase}N

                        ' Invisible is recorded as background with visibility 0, so export_windows
                        ' writes "B" followed by "I".
                        If status = PhStat.phStat_Invisible Then 'Item is present but invisible
                            phase_list(phase_list_count).drawing_status = PhStat.phStat_Background 'is invisible a superset of hidden/background ?
                            phase_list(phase_list_count).phase_visibility = 0
                        Else
                            'status = hidden / background
                            phase_list(phase_list_count).drawing_status = status
                            phase_list(phase_list_count).phase_visibility = 1
                        End If

                        GetCurPhaseLStyle(lstyle)
                        GetCurPhaseCStyle(cstyle)
                        phase_list(phase_list_count).forced_linestyle = lstyle
                        phase_list(phase_list_count).forced_charstyle = cstyle

                        modhue = GetCurPhaseColour()

                        ' A colour equal to the phase number Mod 30 is stored as -1. For example,
                        ' phase 31 with colour 1 gives -1, and phase 30 is compared against 0.
                        If modhue = phase_item Mod 30 Then
                            phase_list(phase_list_count).modhue = -1
                        Else
                            phase_list(phase_list_count).modhue = modhue
                        End If

                        phase_list(phase_list_count).inclusions.offset = inclusion_list_count
                        phase_list(phase_list_count).exclusions.offset = exclusion_list_count

                        GetCurPhaseInc(inclusion) 'Get current {Phase}N inclusion string

                        ' The appended vbCrLf ends the last line so the loop also picks it up. An
                        ' empty string gives pos = 1 and no records.
                        inclusion = inclusion & vbCrLf
                        pos = InStr(inclusion, vbCrLf)
                        ' pos = 1 means an empty line, so parsing stops at the first blank line or
                        ' at the end.
                        Do While pos > 1
                            strings = Left$(inclusion, (pos - 1))
                            inclusion = Mid(inclusion, (pos + 2))
                            pos = InStr(inclusion, vbCrLf)
                            'only include statements in construct so we will not export
                            'statements
                            '   Put statements into Import file - as far as MicroGDS is concerned we are just
                            'converting Exec statements into MicroGDS statements

                            If Left$(strings, 3) = "NOT" Then
                                ' Lines starting with "NOT" become exclusions with those three
                                ' characters removed, so "NOT A*" is stored as " A*".
                                ReDim Preserve exclusion_list(exclusion_list_count + 1)
                                exclusion_list(exclusion_list_count).wildcard = Mid(strings, 4)
                                exclusion_list_count = exclusion_list_count + 1
                            Else
                                ReDim Preserve inclusion_list(inclusion_list_count + 1)
                                inclusion_list(inclusion_list_count).wildcard = strings
                                inclusion_list_count = inclusion_list_count + 1
                            End If
                        Loop

                        ' The counts are how far the shared lists grew since the offsets were
                        ' taken. Each phase therefore owns the slice from offset to offset + count
                        ' - 1.
                        phase_list(phase_list_count).exclusions.count = exclusion_list_count - _
                            phase_list(phase_list_count).exclusions.offset
                        phase_list(phase_list_count).inclusions.count = inclusion_list_count - _
                            phase_list(phase_list_count).inclusions.offset
                        phase_list_count = phase_list_count + 1
                        phase_item = phase_item + 1
                    Loop

                    'store phase pointers in windows

                    'close window created from cadlink
                    WindowArrange(Arrange.arToolManager) 'Arrange windows / Tool Manager
                    CloseWindow(1) 'Close current window

                    'keep track of number of phases
                    window_list(window_list_count).phases.count = phase_list_count - _
                        window_list(window_list_count).phases.offset

                    window_list_count = window_list_count + 1
                Case WndDimension.wd3Dim
                    '3D window ignored
                    debug_msg(2, "Ignoring window " & window_name & " - 3D view")
                    WindowArrange(Arrange.arToolManager)
                    CloseWindow(1)
            End Select
        Catch e As ApiException
            conversation_error()
        End Try
    End Sub
    Sub select_export_entities()
        '========================================================================
        'for export, all windows and layers are selectable
        'so we just get a complete list of layers and windows
        'the real work of setting up a list of windows in each alias,
        'marking a list of layers which must be exported is done in
        'scan_window, currently aliases are ignored - all windows are
        'output into the top level directory
        '========================================================================
        debug_msg(1, "Initialising export selection dialog")
        debug_msg(2, "Scanning for windows")
        Dim temp_result As Integer
        Dim layer_index As Integer
        Dim temp_string As String = ""
        Dim temp2_string As String = ""

        'scan windows in each selected alias and apply this recursively down the tree
        select_export_alias(project_file)
        'fudge count of window files needed for recursive procedure
        fileCount = 0
        ' dirLen is used by BuildWndListWorker to cut the alias prefix and the ".WND" extension.
        ' Example: with w_alias_dir "C:\W\" dirLen is 6; "C:\W\S\B.WND" has length 12, strLen
        ' becomes 12 - 3 - 6 = 3, and Mid from position 6 gives "S\B".
        dirLen = Len(w_alias_dir) + 1

        BuildWndListWorker(w_alias_dir)

        ' BuildWndListWorker left the working directory inside w_alias_dir; this steps back out.
        ChDir("..")

        debug_msg(2, "Scanning for layers")

        debug_msg(2, "Creating temporary window")

        Try
            CreateWnd() 'open window into active store
            WindowArrange(Arrange.arDesktop)

            CF.Initialise()

            temp_result = CF.FindFirstPrjLayer(project_file, "*", Nothing, Nothing)

            ' The loop runs while the enumeration returns a layer link number above 0.
            Do While temp_result > 0
                CreateLinkedLayer(temp_result, 1)      'load layer into active store
                'temp_result is now the layer number
                'take ownership of layer to allow it to be deleted from current store
                OwnLayer(temp_result)
                GetCurLayName(temp_string) 'return name of current layer
                CurPhaseNum(1) 'find index associated with {phase} 1
                CurPhaseStatus(PhStat.phStat_Editable) 'set {phase} to editable

                ' Check to see if this is a DoNotExportLayer
                Try
                    GetAttVal("L*DF", temp2_string)
                Catch e_layer_dnf As ApiException
                    ' When the layer has no L*DF attribute, it is given the value "MicroGDS
                    ' Export" and read back. That value then becomes att_val.
                    If e_layer_dnf.ErrorOccurred(AppErrorType.atGeneral, AppError.aeAttNotDef) = True Then
                        AttVal("L*DF", "MicroGDS Export")
                        GetAttVal("L*DF", temp2_string)
                    End If
                Finally
                    'temp2_string is now the attribute value of the layer
                    layer_index = add_layer(temp_string, temp_result, temp2_string) 'returns layer index
                    GDSExportFrm.DefInstance.LayerExportList.Items.Add(temp_string)
                    DeleteLayer(temp_result, 2) 'remove from store
                    temp_result = CF.FindNextPrjLayer()
                End Try
            Loop

            CF.Shutdown()

            debug_msg(1, "Deleting temporary window")

            WindowArrange(Arrange.arToolManager)
            CloseWindow(1)

            Dim wnd_item As Integer
            Dim layer_item As Integer

            ' The dialog is shown only after the temporary window is closed. The selected layers
            ' are then matched by name and the selected windows are scanned.
            GDSExportFrm.DefInstance.ShowDialog()

            For layer_item = 0 To GDSExportFrm.DefInstance.LayerExportList.SelectedItems.Count - 1
                If GDSExportFrm.DefInstance.LayerExportList.SelectedIndex > -1 Then
                    temp_string = GDSExportFrm.DefInstance.LayerExportList.SelectedItems(layer_item).ToString
                    mark_layer_for_export(temp_string)
                End If
            Next layer_item

            For wnd_item = 0 To GDSExportFrm.DefInstance.WindowExportList.SelectedItems.Count - 1

                If GDSExportFrm.DefInstance.WindowExportList.SelectedIndex > -1 Then
                    temp2_string = GDSExportFrm.DefInstance.WindowExportList.SelectedItems(wnd_item).ToString
                    scan_window(temp2_string)
                End If
            Next wnd_item

        Catch e As ApiException
            conversation_error()
        End Try

    End Sub
    ''' <summary>
    ''' Shows the TDF dialog and opens the log beside the chosen file. For "C:\Out\Job.tdf", td_file
    ''' is "Job.tdf", td_path is "C:\Out\" and the log is "C:\Out\Job.log". The log name stops at
    ''' the first ".", so "Job.v2.tdf" logs to "Job.log".
    ''' </summary>
    Sub select_transfer_dir()
        '==============================================================================================
        ' Select the directory to export data to.
        ' Copy information from the TDF HEADER section to the destination file.
        '==============================================================================================
        logfile = FreeFile()
        ' An error while showing the dialog also jumps to no_tdf.
        On Error GoTo no_tdf
        With StatusForm.DefInstance.SelectTDF
            If For_Import = True Then .CheckFileExists = True Else .CheckFileExists = False
            .DefaultExt = "tdf"
            .CheckPathExists = True
            .FileName = ""
            .Title = "Create Transfer Definition File"
            .Filter = "Transfer Definition Files (*.tdf)|*.tdf"
            .FilterIndex = 1
            .ShowDialog()
        End With
        On Error GoTo 0

        ' Cancel leaves FileName empty, which skips both branches and falls through to no_tdf.
        td_file = StatusForm.DefInstance.SelectTDF.FileName
        'check that user has not selected "cancel" in dialog
        'which would have set td_file to ""
        If td_file <> "" Then

            td_file = Mid$(td_file, InStrRev(td_file, IO.Path.DirectorySeparatorChar) + 1)
            td_path = StatusForm.DefInstance.SelectTDF.FileName
            'check that user has not selected "cancel" in dialog
            'which would have set td_file to ""
            If td_path <> "" Then

                td_path = Mid$(td_path, 1, InStrRev(td_path, IO.Path.DirectorySeparatorChar))

                'open logfile associated with transfer definition file
                FileOpen(logfile, td_path & Left$(td_file, InStr(td_file, ".") - 1) & ".log", OpenMode.Output)
                logfile_open = 1

                'write information into logfile
                debug_msg(2, "Exporting to transfer definition file " & td_path & td_file)
                ' Leaving here means no_tdf runs only on cancel or a dialog error.
                Exit Sub
            End If
        End If
no_tdf:
        debug_msg(1, "User pressed Cancel when asked to select a TDF - Exiting...")
        MsgBox("No transfer definition file selected", MsgBoxStyle.Exclamation, "GDS Transfer")
        transfer_abort("No transfer definition file selected")
        Exit Sub

    End Sub
    ''' <summary>
    ''' Writes a DRAWING line for each marked layer, then a WINDOW line for each 2D window in scan
    ''' order. Entity types 1 and 2 add nothing.
    ''' </summary>
    Sub write_td_file()
        '=========================================================================
        'output list of layers, windows, includes and excludes into td file
        '=========================================================================
        Dim transfile As Integer
        Dim i As Integer

        debug_msg(1, "Creating transfer definiton file " & td_file)

        transfile = FreeFile()

        FileOpen(transfile, td_path & td_file, OpenMode.Output)

        For i = 0 To layer_list_count - 1
            If layer_list(i).forExport = True Then
                If layer_list(i).att_val <> "" Then
                    PrintLine(transfile, "DRAWING " & layer_list(i).layer_name _
                    & " " & layer_list(i).att_val)
                Else
                    PrintLine(transfile, "DRAWING " & layer_list(i).layer_name _
                    & " " & project_file)
                End If
            End If
        Next i

        For i = 0 To transfer_defn_cnt - 1

            Select Case transfer_defns(i).entity_type
                Case 0
                    PrintLine(transfile, "WINDOW " & transfer_defns(i).entity_name)
                Case 1
                Case 2
            End Select

        Next i

        FileClose(transfile)
    End Sub
    ''' <summary>
    ''' Lists the project's window aliases in AliasForm. After the dialog, it resolves aliasName to
    ''' an absolute directory in w_alias_dir. The lookup also sets expandable, which decides whether
    ''' BuildWndListWorker descends into subdirectories.
    ''' </summary>
    Sub select_export_alias(ByRef project_file As String)
        '===============================================================================================
        'open input file
        '===============================================================================================

        Dim windowAlias As Integer
        Dim temp_alias As String
        Dim aliasStore As Integer

        temp_alias = ""


        debug_msg(1, "Selected project is " & project_file)

        'open the selected file and get a list of all aliases
        aliasStore = CF.DBOpen(project_file)
        windowAlias = CF.QAliasOpen(aliasStore, True, "*", Global.Dravarel.MGDS.AliasName.anWindow)

        If CF.QAliasHasCurrentRecord(windowAlias) Then
            Do
                CF.QAliasGetName(windowAlias, aliasName)

                CF.DBAliasDeref(aliasStore, aliasName, Global.Dravarel.MGDS.AliasName.anWindow, expandable, temp_alias)

                AliasForm.DefInstance.alias_list.Items.Add(aliasName)

            Loop While CF.QAliasMoveNext(windowAlias)

        End If

        AliasForm.DefInstance.Text = "Window Alias Names"
        AliasForm.DefInstance.Frame1.Text = "Select an alias to export Windows from"

        AliasForm.DefInstance.Enabled = True
        AliasForm.DefInstance.ShowDialog()

        CF.DBAliasDeref(aliasStore, aliasName, Global.Dravarel.MGDS.AliasName.anWindow, expandable, temp_alias)

        w_alias_name = aliasName

        CF.DBMakeAbsolute(aliasStore, temp_alias, w_alias_dir)
        ' The trailing "\" lets callers append file names and patterns directly.
        w_alias_dir = w_alias_dir & "\"

        CF.QAliasClose(windowAlias)
        debug_msg(2, "Selected Window alias is " & w_alias_name)
        debug_msg(2, "Alias physical location is " & w_alias_dir)
        CF.DBClose(aliasStore)
    End Sub

End Module
