Partial Module basOASISValidate

    ''' <summary>
    ''' Adds one finding to loc_OASIS_error_set. The item's errorstring reads as
    ''' "TYPE: name - message (description) [location]".
    ''' </summary>
    Public Sub Build_Error_Collection(ByVal locname As String, ByVal locindex As Integer, ByVal locmessage As String, _
                                      ByVal loctype As String, ByRef loc_OASIS_error_set As Collection, _
                                      Optional ByVal loclocation As String = Nothing, Optional ByVal locdescription As String = Nothing)
        ' Each call adds a new clsOASISError, and nothing looks for an entry that already has the
        ' same name and message, so repeated calls give repeated findings. errorvarname keeps only
        ' the trimmed name, while errorstring carries the full text that is built below.
        Dim newerror As New clsOASISError
        newerror.errorvarname = Trim(locname)
        newerror.errortype = loctype
        newerror.errorstring = loctype & ": " & Trim(locname) & " - " & locmessage
        ' Trim turns a Nothing description or location into an empty string, so the Optional
        ' defaults leave out the parenthesised and bracketed parts. For example, name "M0090",
        ' message "x", type "ERROR" and location "M0090 & M0030" give "ERROR: M0090 - x [M0090 &
        ' M0030]".
        If Trim(locdescription) <> vbNullString Then
            newerror.errorstring = newerror.errorstring & " (" & Trim(locdescription) & ")"
        End If
        ' The location is left out when it matches the name. For DateCheck with a TODAY label, the
        ' location text and the filing name are the same trimmed label, so those findings carry no
        ' bracket.
        If Trim(loclocation) <> vbNullString And Trim(loclocation) <> Trim(locname) Then
            newerror.errorstring = newerror.errorstring & " [" & Trim(loclocation) & "]"
        End If
        ' Items are added without a key, so the collection keeps them in the order the checks
        ' found them.
        loc_OASIS_error_set.Add(newerror)
    End Sub

    ' Layout versions 1.30 to 1.60 make the checks of 1.10 and 1.20: Errorcheck_110_OASIS takes the
    ' M0090 window from locversion_cd2 and applies the skips of Initialize_130_Skips.
    Public Sub Errorcheck_130_OASIS(ByVal locdatastring As String, ByRef loc_OASIS_error_set As Collection, ByVal AcrossAssessments As Boolean, ByVal importing As Boolean, ByVal currentpatient As String, ByVal locversion_cd1 As String, ByVal locversion_cd2 As String, ByVal icd9mdbcheck As Boolean, ByVal dataentry_mode As Boolean, ByVal ExcludeM0160 As Boolean, ByRef OASIS_vars As Collection, ByVal ProcessExtract As Boolean, ByVal IgnoreExtraData As Boolean, ByVal ICD9Conn As String, ByVal ModuleDataConn As String, ByVal CorrectionReason As String, ByVal CurrentQID As String)
        ' All arguments, including the ByRef error set and OASIS_vars, are passed through
        ' unchanged. Findings therefore land in the caller's own collection.
        Errorcheck_110_OASIS(locdatastring, loc_OASIS_error_set, AcrossAssessments, importing, currentpatient, locversion_cd1, locversion_cd2, icd9mdbcheck, dataentry_mode, ExcludeM0160, OASIS_vars, ProcessExtract, IgnoreExtraData, ICD9Conn, ModuleDataConn, CorrectionReason, CurrentQID)
    End Sub

    ''' <summary>
    ''' Forwards in the same way as Errorcheck_130_OASIS. The 1.50 and 1.60 entry points below do
    ''' the same.
    ''' </summary>
    Public Sub Errorcheck_140_OASIS(ByVal locdatastring As String, ByRef loc_OASIS_error_set As Collection, ByVal AcrossAssessments As Boolean, ByVal importing As Boolean, ByVal currentpatient As String, ByVal locversion_cd1 As String, ByVal locversion_cd2 As String, ByVal icd9mdbcheck As Boolean, ByVal dataentry_mode As Boolean, ByVal ExcludeM0160 As Boolean, ByRef OASIS_vars As Collection, ByVal ProcessExtract As Boolean, ByVal IgnoreExtraData As Boolean, ByVal ICD9Conn As String, ByVal ModuleDataConn As String, ByVal CorrectionReason As String, ByVal CurrentQID As String)
        Errorcheck_110_OASIS(locdatastring, loc_OASIS_error_set, AcrossAssessments, importing, currentpatient, locversion_cd1, locversion_cd2, icd9mdbcheck, dataentry_mode, ExcludeM0160, OASIS_vars, ProcessExtract, IgnoreExtraData, ICD9Conn, ModuleDataConn, CorrectionReason, CurrentQID)
    End Sub

    Public Sub Errorcheck_150_OASIS(ByVal locdatastring As String, ByRef loc_OASIS_error_set As Collection, ByVal AcrossAssessments As Boolean, ByVal importing As Boolean, ByVal currentpatient As String, ByVal locversion_cd1 As String, ByVal locversion_cd2 As String, ByVal icd9mdbcheck As Boolean, ByVal dataentry_mode As Boolean, ByVal ExcludeM0160 As Boolean, ByRef OASIS_vars As Collection, ByVal ProcessExtract As Boolean, ByVal IgnoreExtraData As Boolean, ByVal ICD9Conn As String, ByVal ModuleDataConn As String, ByVal CorrectionReason As String, ByVal CurrentQID As String)
        Errorcheck_110_OASIS(locdatastring, loc_OASIS_error_set, AcrossAssessments, importing, currentpatient, locversion_cd1, locversion_cd2, icd9mdbcheck, dataentry_mode, ExcludeM0160, OASIS_vars, ProcessExtract, IgnoreExtraData, ICD9Conn, ModuleDataConn, CorrectionReason, CurrentQID)
    End Sub

    Public Sub Errorcheck_160_OASIS(ByVal locdatastring As String, ByRef loc_OASIS_error_set As Collection, ByVal AcrossAssessments As Boolean, ByVal importing As Boolean, ByVal currentpatient As String, ByVal locversion_cd1 As String, ByVal locversion_cd2 As String, ByVal icd9mdbcheck As Boolean, ByVal dataentry_mode As Boolean, ByVal ExcludeM0160 As Boolean, ByRef OASIS_vars As Collection, ByVal ProcessExtract As Boolean, ByVal IgnoreExtraData As Boolean, ByVal ICD9Conn As String, ByVal ModuleDataConn As String, ByVal CorrectionReason As String, ByVal CurrentQID As String)
        Errorcheck_110_OASIS(locdatastring, loc_OASIS_error_set, AcrossAssessments, importing, currentpatient, locversion_cd1, locversion_cd2, icd9mdbcheck, dataentry_mode, ExcludeM0160, OASIS_vars, ProcessExtract, IgnoreExtraData, ICD9Conn, ModuleDataConn, CorrectionReason, CurrentQID)
    End Sub

    Public Sub Errorcheck_OASIS_Header_Record(ByVal locdatastring As String, ByRef loc_OASIS_error_set As Collection, ByVal HeaderVars As Collection)
        ' Passing a record count of 0 turns off the TOT_REC comparison, so a header record is only
        ' checked for TOT_REC's digit format.
        Errorcheck_Header_Trailer(locdatastring, loc_OASIS_error_set, HeaderVars, OASISHEADER, 0)
    End Sub

    ''' <summary>
    ''' Checks a Z1 record. TOT_REC is compared with loc_record_count only when a count is given
    ''' (greater than 0).
    ''' </summary>
    Public Sub Errorcheck_OASIS_Trailer_Record(ByVal loc_record_count As Integer, ByVal locdatastring As String, ByRef loc_OASIS_error_set As Collection, ByVal TrailerVars As Collection)
        Errorcheck_Header_Trailer(locdatastring, loc_OASIS_error_set, TrailerVars, OASISTRAILER, loc_record_count)
    End Sub

    ''' <summary>
    ''' Checks an A1 or Z1 record against its layout: the length, the record id, the end
    ''' characters, then each item: FILLER items must be blank, all others filled and upper case,
    ''' _DT items valid yyyymmdd dates, and TOT_REC a zero-filled count of the file's records.
    ''' </summary>
    Private Sub Errorcheck_Header_Trailer(ByVal locdatastring As String, ByRef loc_OASIS_error_set As Collection, ByVal locvars As Collection, ByVal locrec_id As String, ByVal loc_record_count As Integer)
        Dim item As clsHeaderTrailer
        Dim datastring As String

        On Error GoTo ErrHandl

        ' A wrong length is recorded as FATAL, but the item checks still run. Mid returns a
        ' shorter or empty string for positions past the end, so a short record also reports
        ' blank, REC_ID or end-character findings for the missing items.
        If Len(locdatastring) <> OASISSTRINGLENGTH_CRLF Then
            Build_Error_Collection("OASIS_STRING", -1, "The " & locrec_id & " record is not " & Trim(Str(OASISSTRINGLENGTH_CRLF)) & " bytes in length.", "FATAL", loc_OASIS_error_set)
        End If

        ' Items are visited in the layout collection's order, and findings follow that order.
        ' start_pos is used as Mid's 1-based position, and HHAlen is the width taken.
        For Each item In locvars
            datastring = Mid(locdatastring, item.start_pos, item.HHAlen)
            Select Case item.Location
                Case "REC_ID"
                    If datastring <> locrec_id Then
                        Build_Error_Collection(item.Location, -1, "The record id must be " & locrec_id & " (" & datastring & ")", "FATAL", loc_OASIS_error_set)
                    End If
                Case "DATA_END"
                    If datastring <> "%" Then
                        Build_Error_Collection("OASIS_STRING", -1, "The DATA_END value must be %.", "FATAL", loc_OASIS_error_set)
                    End If
                Case "CRG_RTN"
                    If datastring <> vbCr Then
                        Build_Error_Collection("OASIS_STRING", -1, "The CRG_RTN value must be a carriage return.", "FATAL", loc_OASIS_error_set)
                    End If
                Case "LN_FD"
                    If datastring <> vbLf Then
                        Build_Error_Collection("OASIS_STRING", -1, "The LN_FD value must be a line feed.", "FATAL", loc_OASIS_error_set)
                    End If
                Case "TOT_REC"
                    ' Like with HHAlen "#" characters needs exactly that many digits. With HHAlen
                    ' 6, "000042" passes but "42    " does not, and Val("000042") gives 42 for the
                    ' count comparison.
                    If Not datastring Like StrDup(item.HHAlen, "#") Then
                        Build_Error_Collection(item.Location, -1, "The total record count must be " & Trim(Str(item.HHAlen)) & " digits, zero-filled (" & datastring & ")", "FATAL", loc_OASIS_error_set)
                    ElseIf loc_record_count > 0 And Val(datastring) <> loc_record_count Then
                        Build_Error_Collection(item.Location, -1, "The total record count (" & datastring & ") does not match the " & Trim(Str(loc_record_count)) & " records in the file", "FATAL", loc_OASIS_error_set)
                    End If
                Case Else
                    ' "FILLER" and "_DT" are matched anywhere in the item name. For any other
                    ' name, only the first failing rule is reported: blank, then upper case, then
                    ' date. IsUpperCase compares the value with its ToUpper form, so digits,
                    ' blanks and punctuation pass.
                    If InStr(item.Location, "FILLER") > 0 Then
                        If Trim(datastring) <> vbNullString Then
                            Build_Error_Collection(item.Location, -1, "The value should be blank (" & Trim(datastring) & ")", "ERROR", loc_OASIS_error_set)
                        End If
                    ElseIf Trim(datastring) = vbNullString Then
                        Build_Error_Collection(item.Location, -1, "The value should not be blank", "ERROR", loc_OASIS_error_set)
                    ElseIf Not IsUpperCase(datastring) Then
                        Build_Error_Collection(item.Location, -1, "The value should be upper case (" & Trim(datastring) & ")", "ERROR", loc_OASIS_error_set)
                    ElseIf InStr(item.Location, "_DT") > 0 And Not (datastring Like "########" And IsDate(Mid(datastring, 5, 2) & "/" & Mid(datastring, 7, 2) & "/" & Mid(datastring, 1, 4))) Then
                        Build_Error_Collection(item.Location, -1, "Invalid Date (" & datastring & ")", "ERROR", loc_OASIS_error_set)
                    End If
            End Select
        Next

        Exit Sub

ErrHandl:
        ' Any runtime error ends the whole check after the message box. Items not yet visited go
        ' unchecked, and no entry records the error in loc_OASIS_error_set.
        MsgBox("Error in Errorcheck_Header_Trailer:  " & Err.Description)
    End Sub

End Module
