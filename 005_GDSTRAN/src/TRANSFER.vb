Option Strict Off
Option Explicit On
Imports Dravarel.MGDS
<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("GDSTRAN.Tests")>
Module TRANSFER

    'records of the transfer
    Structure extent_t
        Dim x1, y1, x2, y2 As Double
    End Structure
    Structure slice_t 'entries offset to offset + count - 1 of a shared list
        Dim offset, count As Integer
    End Structure
    Structure window_record_t
        Dim window_name As String
        Dim extent As extent_t
        Dim phases As slice_t
    End Structure
    Structure phase_record_t
        Dim drawing_index As Integer
        Dim drawing_status As PhStat
        Dim phase_visibility As Integer
        Dim forced_linestyle, forced_charstyle As String
        Dim modhue As Integer
        Dim inclusions, exclusions As slice_t
    End Structure
    Structure wildcard_record_t
        Dim wildcard As String
    End Structure
    Structure transfer_defn_t
        Dim entity_type As Integer '0 window
        Dim entity_name As String
    End Structure

    Public fileCount, strLen, dirLen, logfile, logfile_open As Integer
    Public window_list() As window_record_t
    Public window_list_count As Integer
    Public phase_list() As phase_record_t
    Public phase_list_count As Integer
    Public inclusion_list(), exclusion_list() As wildcard_record_t
    Public inclusion_list_count, exclusion_list_count As Integer
    Public transfer_defns() As transfer_defn_t
    Public transfer_defn_cnt As Integer
    Public expandable As Boolean
    Public mgds_sessionId(0) As Integer '0: any session
    Public td_path, td_file, project_file, aliasName, w_alias_name, w_alias_dir As String
    Public For_Import As Boolean

    'GDSTRAN project_file: exports the project for transfer
    <STAThread()> Sub Main()
        project_file = Environment.GetCommandLineArgs()(1)
        export_data()
    End Sub

    Sub debug_msg(ByVal level As Integer, ByVal text As String)
        If logfile_open = 1 Then PrintLine(logfile, Space(2 * (level - 1)) & text)
    End Sub

    'logs the reason and ends the run
    Sub transfer_abort(ByVal text As String)
        debug_msg(1, "Transfer aborted: " & text)
        End
    End Sub

    'export_data has closed the log
    Sub transfer_end()
        logfile_open = 0
    End Sub

    'called in a Catch, where Err holds the API error
    Sub conversation_error()
        transfer_abort(Err.Description)
    End Sub

    'out_name is in_name with every character outside 0-9, A-Z and a-z replaced by "_"
    Sub filter_name(ByRef out_name As String, ByVal in_name As String)
        out_name = ""
        For Each c As Char In in_name
            out_name = out_name & If(c Like "[0-9A-Za-z]", c, "_")
        Next
    End Sub
End Module
