' Builds in-memory field layouts for a fixed-width record from a module dictionary database.
' Build_OASIS_Vars turns a spec version string into a table suffix and queries that version's
' table joined to MASTER in export order. It makes one clsOASISVar per row with running start and
' end positions, keyed in the collection by trimmed form location. For the "200" layout it then
' calls Build_OASIS_Checklist_Vars, which repeats the same per-row mapping into a second
' collection, limited to MASTER.EDITTYPE = 2 rows and ordered by sort_id. Both routines replace
' the caller's collections through ByRef, and on error they dispose the dataset and show a message
' box instead of raising.
#Region "Imports"

Imports System
Imports System.Data
Imports Microsoft.VisualBasic
Imports OASIS_Validation.Transaction
Imports OASIS_Validation.DateConverter
Imports OASIS_Validation.states
Imports FENVAVEL

#End Region

Partial Module basOASISValidate

#Region "Declarations"

#Region "Constants"

    '';OASIS VALIDATION CONSTANTS

    Private Const OASISSTRINGLENGTH = 1446 ': Define record length.
    ''' <summary>
    ''' The CRLF length is the record length plus two characters for the carriage return and line
    ''' feed: 1446 + 2 = 1448.
    ''' </summary>
    Private Const OASISSTRINGLENGTH_CRLF = 1448 ': Define record length (with crlf)

    Private Const OASISHEADER = "A1"
    Private Const OASISTRAILER = "Z1"
    Private Const OASISBODY = "B1"
    Private Const OASISINACTIVATION = "X1"
    Private Const OASISMaxAge = 140 '//max age allowed by OASIS specs

#End Region

#End Region 'DECLARATIONS

#Region "Build OASIS Variables From Module Dictionary"

    ''' <summary>
    ''' Fills OASIS_vars with every dictionary field for the version and, for the "200" layout only,
    ''' fills OASIS_Checklist_vars; locModuleDictConn is passed straight to OpenRecordset.
    ''' </summary>
    Public Sub Build_OASIS_Vars(ByVal locModuleDictConn As String, _
                                ByVal loc_spec_ver As String, _
                                ByRef OASIS_vars As Collection, _
                                ByRef OASIS_Checklist_vars As Collection)

        'build OASIS variable collection from module dictionary
        '1. this may be run for either the 2.00 format or 1.60 format
        '2. we don't need to worry about ASSESSMENT CODE field here, it should always
        '   exist once (not repeat like checklist)

        On Error GoTo Err_BuildOASISVars

        Dim sort_id As Integer
        Dim thisField As clsOASISVar
        Dim rset As DataSet
        Dim intI As Integer
        Dim r As Integer
        Dim start_pos As Integer

        '##2.1.0.0 - for OASIS 2.00 data dictionaries
        Select Case loc_spec_ver
            ' Matching is exact text, so a value such as "2.00", "01.04" or an empty string falls
            ' to Case Else and selects table HHA200; "01.10" and "01.20" share table HHA120.
            Case "02.00"
                loc_spec_ver = "200"
            Case "01.60"
                loc_spec_ver = "160"
            Case "01.50"
                loc_spec_ver = "150"
            Case "01.40"
                loc_spec_ver = "140"
            Case "01.30"
                loc_spec_ver = "130"
            Case "01.20", "01.10"
                loc_spec_ver = "120"
            Case "1.04"
                loc_spec_ver = "104"
            Case Else
                loc_spec_ver = "200"
        End Select

        ' For "01.60" this reads HHA160 joined to MASTER on FIELDNAME, ordered by export_order;
        ' rows are then read from the table named "BASE" in the returned DataSet.
        rset = OpenRecordset("SELECT * FROM HHA" & loc_spec_ver & _
                            " INNER JOIN MASTER ON HHA" & loc_spec_ver & _
                            ".FIELDNAME = MASTER.FIELDNAME" & _
                            " ORDER BY hha" & loc_spec_ver & ".export_order;", locModuleDictConn)

        ' Any collection the caller passed in is dropped and a fresh one is built, so repeated
        ' calls never accumulate fields.
        OASIS_vars = Nothing
        OASIS_vars = New Collection

        ' Positions are one-based and cumulative: a first field of length 2 spans 1 to 2, and the
        ' next field starts at 3.
        start_pos = 1
        sort_id = 1

        With rset.Tables("BASE")
            For r = 0 To .Rows.Count - 1
                With .Rows(r)

                    thisField = New clsOASISVar
                    thisField.ExportOrder = sort_id                'Export Order
                    thisField.StartPos = start_pos               'Starting position in OASIS Text
                    ' Val turns a non-numeric field_len into 0, which gives EndPos = StartPos - 1,
                    ' an empty span.
                    thisField.EndPos = start_pos + Val(.Item("field_len")) - 1    'Ending position in OASIS Text
                    thisField.Length = .Item("field_len")          'Length of variable
                    If loc_spec_ver = "200" Then
                        ' sort_id is scaled down by 100, so 1250 becomes 12.5; for other versions
                        ' LogicalOrder keeps whatever default clsOASISVar gives it.
                        thisField.LogicalOrder = .Item("sort_id") / 100
                    End If
                    thisField.Location = UCase(.Item("form_location") & "")               'Location of OASIS item in Paper Form
                    thisField.Form_Desc = UCase(.Item("Description") & "")           'Description of variable'Item 20 in dictionary

                    thisField.HHAlen = Val(.Item("field_len"))      'HHA item length
                    thisField.Range = .Item("field_range") & ""       'range of values from dictionary
                    thisField.Fld_Type = .Item("field_info_type") & "" 'C = char  D = date  N = numeric
                    thisField.Tag = .Item("tag") & ""                 'Tag
                    thisField.FieldTitle = UCase(.Item("FieldTitle") & "") 'description of variable

                    thisField.FieldValue = .Item("fieldvalue") & ""
                    If Len(Trim(.Item("fieldvalue") & "")) <= 50 Then
                        thisField.FieldValue = .Item("fieldvalue") & ""
                    End If
                    thisField.Fieldname = UCase(.Item("master.fieldname") & "")  'Column name
                    ' Appending "" turns a database null into an empty string, so any value other
                    ' than "1", null included, gives False.
                    If (.Item("enforce_blank") & "") = "1" Then
                        thisField.EnforceBlank = True
                    Else
                        thisField.EnforceBlank = False
                    End If
                    If (.Item("Optional") & "") = "1" Then
                        thisField.IsOptional = True
                    Else
                        thisField.IsOptional = False
                    End If

                    ' Joins the trimmed values of columns RFA01 to RFA10 with no separator, giving
                    ' one character run per field; Trim is needed because Str(1) yields " 1".
                    thisField.SkipOnRFA = Nothing
                    For intI = 1 To 10
                        If intI < 10 Then
                            thisField.SkipOnRFA = thisField.SkipOnRFA & Trim(.Item("RFA0" & Trim(Str(intI))) & "")
                        Else
                            thisField.SkipOnRFA = thisField.SkipOnRFA & Trim(.Item("RFA" & Trim(Str(intI))) & "")
                        End If
                    Next intI
                    ' A null or blank checklist count is stored as 0 instead of failing the
                    ' conversion.
                    If Trim(.Item("ChecklistCnt") & "") = "" Then
                        thisField.ChecklistCnt = 0
                    Else
                        thisField.ChecklistCnt = .Item("ChecklistCnt")
                    End If
                    ' A COUNT field always gets EditType 7, overriding the dictionary's edittype
                    ' column.
                    If Trim(.Item("field_info_type") & "") = "COUNT" Then
                        thisField.EditType = 7
                    Else
                        thisField.EditType = .Item("edittype") & ""
                    End If
                    thisField.PCFile = .Item("PCFile") & ""

                    ' Two rows with the same trimmed location raise a duplicate key error, which
                    ' jumps to the handler and leaves this collection partly built and the
                    ' checklist collection unbuilt.
                    OASIS_vars.Add(thisField, Trim(thisField.Location))             'Add object into collection
                    ' The next field starts right after this one, so field order in the query
                    ' decides every position.
                    start_pos = start_pos + thisField.HHAlen

                    thisField = Nothing
                    sort_id = sort_id + 1
                End With
            Next r
        End With 'rset.Tables("BASE")
        rset.Dispose()


        '/* ************************************************************************************************ */
        '/* ************************************************************************************************ */
        '/* SET-UP OF OASIS_CHECKLIST_VARS COLLECTION                                                        */
        '/* ************************************************************************************************ */
        '/* ************************************************************************************************ */

        If (loc_spec_ver = "200") Then
            ' loc_spec_ver is already normalized here, so "02.00" and any unrecognized version
            ' both reach this call; the callee maps "200" through its Else branch back to "200".
            Call Build_OASIS_Checklist_Vars(locModuleDictConn, loc_spec_ver, OASIS_Checklist_vars)
        Else
            ' For older versions the checklist collection is set to Nothing, so callers must test
            ' for Nothing before using it.
            OASIS_Checklist_vars = Nothing
        End If

        Exit Sub

' The error is reported but not raised again, so the caller gets back whatever was built before
' the failure.
Err_BuildOASISVars:

        If rset IsNot Nothing Then rset.Dispose()
        MsgBox("Error in sub Build_OASIS_Vars:  " & Err.Description)

    End Sub

    ''' <summary>
    ''' Builds a collection of only the checklist-type dictionary fields, using the same version
    ''' mapping and per-row field setup as Build_OASIS_Vars.
    ''' </summary>
    Public Sub Build_OASIS_Checklist_Vars(ByVal locModuleDictConn As String, _
                                          ByVal loc_spec_ver As String, _
                                          ByRef OASIS_vars As Collection)

        On Error GoTo Err_BuildOASISVars_Checklist

        Dim sort_id As Integer
        Dim thisField As clsOASISVar
        Dim rset As DataSet
        Dim intI As Integer
        Dim r As Integer
        Dim start_pos As Integer

        '##2.1.0.0 - for OASIS 2.00 data dictionaries
        Select Case loc_spec_ver
            Case "02.00"
                loc_spec_ver = "200"
            Case "01.60"
                loc_spec_ver = "160"
            Case "01.50"
                loc_spec_ver = "150"
            Case "01.40"
                loc_spec_ver = "140"
            Case "01.30"
                loc_spec_ver = "130"
            Case "01.20", "01.10"
                loc_spec_ver = "120"
            Case "1.04"
                loc_spec_ver = "104"
            Case Else
                loc_spec_ver = "200"
        End Select

        ' Only MASTER rows with EDITTYPE = 2 are read, ordered by sort_id and not by export_order
        ' as in the full build.
        rset = OpenRecordset("SELECT * FROM HHA" & loc_spec_ver & _
                            " INNER JOIN MASTER ON HHA" & loc_spec_ver & _
                            ".FIELDNAME = MASTER.FIELDNAME" & _
                            " WHERE MASTER.EDITTYPE = 2" & _
                            " ORDER BY hha" & loc_spec_ver & ".sort_id;", locModuleDictConn)

        ' The caller's collection is replaced here too, so when Build_OASIS_Vars calls this
        ' routine its OASIS_Checklist_vars argument is rebuilt from scratch.
        OASIS_vars = Nothing
        OASIS_vars = New Collection

        ' StartPos and EndPos count from 1 across the checklist rows alone, so they are positions
        ' within this subset and not within the full record.
        start_pos = 1
        sort_id = 1

        With rset.Tables("BASE")
            For r = 0 To .Rows.Count - 1
                With .Rows(r)

                    thisField = New clsOASISVar
                    thisField.ExportOrder = sort_id                'Export Order
                    thisField.StartPos = start_pos               'Starting position in OASIS Text
                    thisField.EndPos = start_pos + Val(.Item("field_len")) - 1    'Ending position in OASIS Text
                    thisField.Length = .Item("field_len")          'Length of variable
                    If loc_spec_ver = "200" Then
                        thisField.LogicalOrder = .Item("sort_id") / 100
                    End If

                    thisField.Location = UCase(.Item("form_location") & "")               'Location of OASIS item in Paper Form
                    thisField.Form_Desc = UCase(.Item("Description") & "")           'Description of variable'Item 20 in dictionary

                    thisField.HHAlen = Val(.Item("field_len"))      'HHA item length
                    thisField.Range = .Item("field_range") & ""       'range of values from dictionary
                    thisField.Fld_Type = .Item("field_info_type") & "" 'C = char  D = date  N = numeric
                    thisField.Tag = .Item("tag") & ""                 'Tag
                    thisField.FieldTitle = UCase(.Item("FieldTitle") & "") 'description of variable

                    thisField.FieldValue = .Item("fieldvalue") & ""
                    If Len(Trim(.Item("fieldvalue") & "")) <= 50 Then
                        thisField.FieldValue = .Item("fieldvalue") & ""
                    End If
                    thisField.Fieldname = UCase(.Item("master.fieldname") & "")  'Column name
                    If (.Item("enforce_blank") & "") = "1" Then
                        thisField.EnforceBlank = True
                    Else
                        thisField.EnforceBlank = False
                    End If
                    If (.Item("Optional") & "") = "1" Then
                        thisField.IsOptional = True
                    Else
                        thisField.IsOptional = False
                    End If

                    thisField.SkipOnRFA = Nothing
                    For intI = 1 To 10
                        If intI < 10 Then
                            thisField.SkipOnRFA = thisField.SkipOnRFA & Trim(.Item("RFA0" & Trim(Str(intI))) & "")
                        Else
                            thisField.SkipOnRFA = thisField.SkipOnRFA & Trim(.Item("RFA" & Trim(Str(intI))) & "")
                        End If
                    Next intI

                    If Trim(.Item("ChecklistCnt") & "") = "" Then
                        thisField.ChecklistCnt = 0
                    Else
                        thisField.ChecklistCnt = .Item("ChecklistCnt")
                    End If
                    ' A COUNT row still becomes EditType 7 even though the query selected it by
                    ' EDITTYPE 2.
                    If Trim(.Item("field_info_type") & "") = "COUNT" Then
                        thisField.EditType = 7
                    Else
                        thisField.EditType = .Item("edittype") & ""
                    End If
                    thisField.PCFile = .Item("PCFile") & ""

                    ' As in the full build, a repeated trimmed location raises an error and stops
                    ' the loop.
                    OASIS_vars.Add(thisField, Trim(thisField.Location))             'Add object into collection
                    start_pos = start_pos + thisField.HHAlen

                    thisField = Nothing
                    sort_id = sort_id + 1
                End With
            Next r
        End With 'rset.Tables("BASE")
        rset.Dispose()

        Exit Sub

' The dataset is disposed and a message shown; the partly filled collection stays with the caller
' and Build_OASIS_Vars continues as if the call had succeeded.
Err_BuildOASISVars_Checklist:

        If rset IsNot Nothing Then rset.Dispose()
        MsgBox("Error in sub Build_OASIS_Checklist_Vars:  " & Err.Description)

    End Sub

#End Region 'BUILD OASIS VARIABLES FROM MODULE DICTIONARY

End Module
