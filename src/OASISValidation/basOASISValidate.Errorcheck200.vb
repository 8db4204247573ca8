Partial Module basOASISValidate

    ''' <summary>
    ''' Checks one layout version 2.00 record (form C-072009). The checks are driven by the
    ''' dictionary: what is active or skipped comes from the RFA columns, an _NA, _UK or
    ''' _UNKNOWN flag that is 1 skips the item before it, and checklists are judged on
    ''' OASISChecklistVars in their logical order.
    ''' </summary>
    Public Sub Errorcheck_200_OASIS(ByVal locdatastring As String, ByRef loc_OASIS_error_set As Collection, ByVal AcrossAssessments As Boolean, ByVal importing As Boolean, ByVal currentpatient As String, ByVal locversion_cd1 As String, ByVal locversion_cd2 As String, ByVal icd9mdbcheck As Boolean, ByVal dataentry_mode As Boolean, ByVal ExcludeM0160 As Boolean, ByRef OASIS_vars As Collection, ByVal ProcessExtract As Boolean, ByVal IgnoreExtraData As Boolean, ByVal ICD9Conn As String, ByVal ModuleDataConn As String, ByVal CorrectionReason As String, ByVal CurrentQID As String, ByRef OASISChecklistVars As Collection)
        Dim x As Integer
        Dim b As Integer
        Dim thisField As clsOASISVar
        Dim datastring As String
        Dim asmt_reason As String
        Dim flagpair As Boolean
        Dim CheckList As String = Nothing
        Dim CheckClear As String
        Dim AllowedValues As String
        Dim holddates As New Collection
        Dim rstmp As DataSet = Nothing
        Dim endchars() As String = {"DATA_END", "%", "CRG_RTN", vbCr, "LN_FD", vbLf}
        Dim datepairs() As String = {"M0066_PAT_BIRTH_DT", "M0030_START_CARE_DT", "M0066_PAT_BIRTH_DT", "M0090_INFO_COMPLETED_DT", _
            "M0030_START_CARE_DT", "M0032_ROC_DT", "M0030_START_CARE_DT", "M0090_INFO_COMPLETED_DT", "M0032_ROC_DT", "M0090_INFO_COMPLETED_DT", _
            "M1005_INP_DISCHARGE_DT", "M0090_INFO_COMPLETED_DT", _
            "M0030_START_CARE_DT", "M0903_LAST_HOME_VISIT", "M0903_LAST_HOME_VISIT", "M0906_DC_TRAN_DTH_DT", "M0090_INFO_COMPLETED_DT", "LOCK_DATE"}

        On Error GoTo Errorcheck_200_OASIS_Err

        ' The string is parsed into OASIS_vars before anything reads a field's Data, so every
        ' later lookup by field name depends on this call running first.
        Build_OASIS_Rset_Data_From_String(locdatastring, OASIS_vars)
        asmt_reason = Trim(OASIS_vars("M0100_ASSMT_REASON").Data)

        ' A wrong length is reported as FATAL, but checking goes on, so one call can collect many
        ' errors in loc_OASIS_error_set instead of stopping at the first.
        If Len(locdatastring) <> OASISSTRINGLENGTH_CRLF Then
            Build_Error_Collection("OASIS_STRING", -1, "The OASIS data string is not " & Trim(Str(OASISSTRINGLENGTH_CRLF)) & " bytes in length.", "FATAL", loc_OASIS_error_set)
        End If
        ' The endchars array holds field name and expected character in turns: x=0 checks that
        ' DATA_END holds "%", x=2 that CRG_RTN holds vbCr, and x=4 that LN_FD holds vbLf. Each
        ' check reads one character at that field's StartPos.
        For x = 0 To UBound(endchars) Step 2
            If Mid(locdatastring, OASIS_vars(endchars(x)).StartPos, 1) <> endchars(x + 1) Then
                Build_Error_Collection("OASIS_STRING", -1, "The " & endchars(x) & " value is not the end of record character.", "FATAL", loc_OASIS_error_set)
            End If
        Next x
        ' The reason must be exactly two digits from 01 to 10, so "1" or "11" fails. The later
        ' DAYDIFF5 check compares it as the text "01".
        If Not (asmt_reason Like "##" AndAlso Val(asmt_reason) >= 1 AndAlso Val(asmt_reason) <= 10) Then
            Build_Error_Collection("M0100_ASSMT_REASON", -1, "The M0100 reason for assessment value is invalid", "FATAL", loc_OASIS_error_set)
        End If
        datastring = OASIS_vars("M0090_INFO_COMPLETED_DT").Data
        ' Comparing the raw yyyymmdd text works as a date order because both sides are eight
        ' digits, so "20091231" < "20100101" holds as text. Values that are not eight digits are
        ' left to the date check in the main loop.
        If datastring Like "########" AndAlso datastring < "20100101" Then
            Build_Error_Collection("M0090_INFO_COMPLETED_DT", -1, "The M0090_INFO_COMPLETED_DT date must be on or after 01/01/2010 for a 2.00 assessment.", "FATAL", loc_OASIS_error_set)
        End If

        ' A not applicable or unknown flag of 1 skips the item it follows, as M0032_ROC_DT_NA does
        ' for M0032_ROC_DT.
        For x = 2 To OASIS_vars.Count - 2
            thisField = OASIS_vars(x)
            If IsFlagPair(thisField, OASIS_vars(x - 1)) And Trim(thisField.Data) = "1" Then
                OASIS_vars(x - 1).SkipMe = "Y"
            End If
        Next x
        ' The checklist collection is built only after the skip marks are set; the checklist loop
        ' below relies on SkipMe to pass over skipped checklists.
        Build_OASIS_Checklist_Rset_Data_From_String(locdatastring, OASIS_vars, OASISChecklistVars)

        For x = 1 To OASIS_vars.Count - 2
            thisField = OASIS_vars(x)
            ' ICD fields keep their leading space, because the format test below requires it, as
            ' in " 250.01". Every other field is trimmed on both sides.
            If InStr(thisField.Fieldname, "_ICD") > 0 Then
                datastring = RTrim(thisField.Data)
            Else
                datastring = Trim(thisField.Data)
            End If
            ' AndAlso keeps x=1 from reading OASIS_vars(0).
            flagpair = x > 1 AndAlso IsFlagPair(thisField, OASIS_vars(x - 1))

            ' The length is measured after trimming, so padding in the fixed-width record does not
            ' count against HHAlen.
            If Len(datastring) > thisField.HHAlen Then
                Build_Error_Collection(thisField.Location, x, "The length of the data is too long for this field", "ERROR", loc_OASIS_error_set, thisField.Location, thisField.Form_Desc)
            End If

            If datastring = vbNullString Then
                ' A blank value is an error unless the item was skipped by its flag, or unless its
                ' Range contains "sp" and it is also optional. Both of these conditions are needed
                ' to allow a blank.
                If thisField.SkipMe = vbNullString And (InStr(thisField.Range, "sp") = 0 Or Not thisField.IsOptional) Then
                    Build_Error_Collection(thisField.Location, x, "The value should not be blank", "ERROR", loc_OASIS_error_set, thisField.Location, thisField.Form_Desc)
                End If
            ElseIf thisField.SkipMe = "Y" Or thisField.EnforceBlank Then
                ' A value in a field that is skipped or must be blank is reported unless
                ' IgnoreExtraData is set. In both cases none of the value checks below run.
                If Not IgnoreExtraData Then
                    Build_Error_Collection(thisField.Location, x, "The value should be blank (" & datastring & ")", "ERROR", loc_OASIS_error_set, thisField.Location, thisField.Form_Desc)
                End If
            Else
                ' When the field is a flag and the item before it has data, the flag must be "0".
                ' For example, if M0064_SSN holds "123456789", then M0064_SSN_UK must be "0".
                If flagpair AndAlso Trim(OASIS_vars(x - 1).Data) <> vbNullString And datastring <> "0" Then
                    Build_Error_Collection(thisField.Location, x, "The value should be zero but is not (" & datastring & ")", "ERROR", loc_OASIS_error_set, thisField.Location, thisField.Form_Desc)
                End If
                If InStr(thisField.Fieldname, "CORRECTION") > 0 And Not datastring Like "##" Then
                    Build_Error_Collection(thisField.Location, x, "Invalid correction number (" & datastring & ")", "FATAL", loc_OASIS_error_set, thisField.Location, thisField.Form_Desc)
                End If
                ' Both M0050 and M0014 fields must hold a state code, but "CN" is also allowed for
                ' M0050 fields.
                If (InStr(thisField.Fieldname, "M0050") > 0 Or InStr(thisField.Fieldname, "M0014") > 0) And Not IsState(datastring) And Not (datastring = "CN" And InStr(thisField.Fieldname, "M0050") > 0) Then
                    Build_Error_Collection(thisField.Location, x, "Invalid state code (" & datastring & ")", "ERROR", loc_OASIS_error_set, thisField.Location, thisField.Form_Desc)
                End If
                If InStr(thisField.Fieldname, "M0060") > 0 And Not (datastring Like "#####" Or datastring Like "#########") Then
                    Build_Error_Collection(thisField.Location, x, "The zip code should be 5 or 9 digits (" & datastring & ")", "WARNING", loc_OASIS_error_set, thisField.Location, thisField.Form_Desc)
                End If
                If thisField.Location = "M0064_SSN" And Not datastring Like "#########" Then
                    Build_Error_Collection(thisField.Location, x, "The SSN must be 9 digits (" & datastring & ")", "ERROR", loc_OASIS_error_set, thisField.Location, thisField.Form_Desc)
                End If
                If Not IsUpperCase(datastring) Then
                    Build_Error_Collection(thisField.Location, x, "The value should be upper case (" & datastring & ")", "ERROR", loc_OASIS_error_set, thisField.Location, thisField.Form_Desc)
                End If
                If InStr(thisField.Range, "no embedded dashes or spaces") > 0 And (InStr(datastring, " ") > 0 Or InStr(datastring, "-") > 0) Then
                    Build_Error_Collection(thisField.Location, x, "Embedded dashes or spaces are not allowed for this field (" & datastring & ")", "ERROR", loc_OASIS_error_set, thisField.Location, thisField.Form_Desc)
                End If
                ' VERSION_CD1 is always compared with locversion_cd1, while VERSION_CD2 is
                ' compared only when importing.
                If (thisField.Location = "VERSION_CD1" And datastring <> Trim(locversion_cd1)) Or (thisField.Location = "VERSION_CD2" And importing And datastring <> Trim(locversion_cd2)) Then
                    Build_Error_Collection(thisField.Location, x, "The version code is incorrect (" & datastring & ")", "FATAL", loc_OASIS_error_set, thisField.Location, thisField.Form_Desc)
                End If
                If InStr(thisField.Fieldname, "SFTW_") > 0 And Not IsNumeric(datastring) Then
                    Build_Error_Collection(thisField.Location, x, "The Software Vendor ID must be numeric", "FATAL", loc_OASIS_error_set, thisField.Location, thisField.Form_Desc)
                End If
                ' An IsAlphanumeric result of 0 counts as a failure; the "SPACE" argument is
                ' passed to IsAlphanumeric with the value.
                If InStr(UCase(thisField.Tag), "ALPHANUM") > 0 And IsAlphanumeric(datastring, "SPACE") = 0 Then
                    Build_Error_Collection(thisField.Location, x, "The value is not alphanumeric (" & datastring & ")", "ERROR", loc_OASIS_error_set, thisField.Location, thisField.Form_Desc)
                End If
                ' A list "1;" also allows "0", so a checkbox may be left unchecked.
                AllowedValues = IIf(Trim(thisField.FieldValue) = "1;", "0;1;", UCase(Trim(thisField.FieldValue)))
                ' An empty list is not checked, and neither is a list containing "IN" anywhere.
                ' Wrapping both sides in semicolons makes the match exact: with the list "0;1;",
                ' "1" is found as ";1;" but "01" is not.
                If Len(AllowedValues) > 0 And InStr(AllowedValues, "IN") <= 0 Then
                    If InStr(";" & AllowedValues & ";", ";" & datastring & ";") <= 0 Then
                        Build_Error_Collection(thisField.Location, x, "The value '" & datastring & "' is not allowed", "FATAL", loc_OASIS_error_set, thisField.Location, thisField.Form_Desc)
                    End If
                End If

                ' The reformatting applies to the trimmed value, but the eight-digit test uses the
                ' raw Data. For example, "20100315" becomes "03/15/2010" and passes.
                If Trim(thisField.Fld_Type) = "DATE" Then
                    ' yyyymmdd becomes mm/dd/yyyy; only valid dates are kept for the order checks.
                    datastring = Mid(datastring, 5, 2) & "/" & Mid(datastring, 7, 2) & "/" & Mid(datastring, 1, 4)
                    If Not (thisField.Data Like "########" AndAlso IsDate(datastring)) Then
                        Build_Error_Collection(thisField.Location, x, "Invalid Date (" & datastring & ")", "ERROR", loc_OASIS_error_set, thisField.Location, thisField.Form_Desc)
                    Else
                        ' Only valid dates are stored, keyed by Location, so the pair checks after
                        ' the loops are skipped for any date that failed here.
                        holddates.Add(datastring, thisField.Location)
                        DateCheck(thisField.Location, "TODAY", datastring, Format(Now, "MM/dd/yyyy"), loc_OASIS_error_set, ">")
                        ValidAge(x, thisField.Location, datastring, loc_OASIS_error_set, thisField.Location, OASISMaxAge)
                    End If
                End If

                If InStr(thisField.Fieldname, "_ICD") > 0 Then
                    ' A space, three digits, then a decimal point and up to two digits: " 250.01".
                    If Not (datastring Like " ###" Or datastring Like " ###.#" Or datastring Like " ###.##") Then
                        Build_Error_Collection(thisField.Location, x, "The ICD9 code must be a space, three digits, a decimal point and up to two digits (" & datastring & ")", "ERROR", loc_OASIS_error_set, thisField.Location, thisField.Form_Desc)
                    ElseIf icd9mdbcheck Then
                        ' The point is removed before the lookup, so " 250.01" is looked up as
                        ' "25001". The lookup runs only for codes that pass the format test and
                        ' only when icd9mdbcheck is set.
                        rstmp = GetRecordSetsWithWhere("ICD9DIAG", Trim(Replace(datastring, ".", "")), ICD9Conn)
                        If rstmp.Tables("BASE").Rows.Count = 0 Then
                            Build_Error_Collection(thisField.Location, x, datastring & " is not a valid ICD-9-CM diagnosis code", "WARNING", loc_OASIS_error_set, thisField.Location, thisField.Form_Desc)
                        End If
                        ' Each lookup's DataSet is disposed inside the loop; the error handler
                        ' disposes the last one if a failure occurs before this line.
                        rstmp.Dispose()
                    End If
                End If
            End If
        Next x

        ' Each checklist ends at its item with ChecklistCnt 1; a skipped checklist is not judged.
        For x = 1 To OASISChecklistVars.Count
            thisField = OASISChecklistVars(x)
            ' Each item adds one character to CheckList, and a blank Data adds a space through the
            ' appended " ". Items with Data "1", "", "0" give "1 0".
            CheckList = CheckList & Left(Trim(thisField.Data) & " ", 1)
            If thisField.ChecklistCnt = 1 Then
                If InStr(UCase(thisField.Tag), "CHECKCLEAR:") > 0 Then
                    ' The pattern is the Tag text after the 11-character "CHECKCLEAR:" marker, up
                    ' to the next semicolon.
                    CheckClear = Split(Mid(thisField.Tag, InStr(UCase(thisField.Tag), "CHECKCLEAR:") + 11), ";")(0)
                Else
                    ' Without a CHECKCLEAR pattern, only the last box is exclusive: a four-item
                    ' checklist gets "0001".
                    CheckClear = StrDup(Len(CheckList) - 1, "0") & "1"
                End If
                ' The empty branch means a skipped checklist gets neither the "none selected"
                ' check nor the exclusive-box check.
                If thisField.SkipMe <> vbNullString Then
                ElseIf InStr(CheckList, "1") = 0 Then
                    Build_Error_Collection(thisField.Fieldname, x, "No options in checklist selected", "ERROR", loc_OASIS_error_set, thisField.Location, thisField.FieldTitle)
                Else
                    For b = 1 To Len(CheckClear)
                        ' For each exclusive position that is checked, any other "1" in the list
                        ' is an error. The index x - Len(CheckList) + b maps position b back to
                        ' the collection: with x=10 and four items, b=1 is item 7 and b=4 is item
                        ' 10.
                        If Mid(CheckClear, b, 1) = "1" And Mid(CheckList, b, 1) = "1" And InStr(Left(CheckList, b - 1) & Mid(CheckList, b + 1), "1") > 0 Then
                            Build_Error_Collection(OASISChecklistVars(x - Len(CheckList) + b).Location, x - Len(CheckList) + b, "Value is checked so all other values in checklist should be cleared but are not", "FATAL", loc_OASIS_error_set, thisField.Location, thisField.FieldTitle)
                        End If
                    Next b
                End If
                ' Clearing CheckList here starts the next checklist with an empty string.
                CheckList = Nothing
            End If
        Next x

        ' The datepairs array is read two at a time, and the first name of each pair is passed as
        ' the first date. x=0 compares M0066_PAT_BIRTH_DT with M0030_START_CARE_DT, and the last
        ' pair compares M0090_INFO_COMPLETED_DT with LOCK_DATE.
        For x = 0 To UBound(datepairs) Step 2
            If holddates.Contains(datepairs(x)) And holddates.Contains(datepairs(x + 1)) Then
                DateCheck(datepairs(x), datepairs(x + 1), holddates(datepairs(x)), holddates(datepairs(x + 1)), loc_OASIS_error_set, ">")
            End If
        Next x
        ' The extra DAYDIFF5 check runs only when the reason is "01" and both dates passed the
        ' date check.
        If asmt_reason = "01" And holddates.Contains("M0030_START_CARE_DT") And holddates.Contains("M0090_INFO_COMPLETED_DT") Then
            DateCheck("M0030_START_CARE_DT", "M0090_INFO_COMPLETED_DT", holddates("M0030_START_CARE_DT"), holddates("M0090_INFO_COMPLETED_DT"), loc_OASIS_error_set, "DAYDIFF5")
        End If
        ' The DAYDIFF7 check runs only when CORRECTION_NUM is "00". It compares M0090 with
        ' LOCK_DATE when that date is valid, and with today's date otherwise.
        If OASIS_vars("CORRECTION_NUM").Data = "00" And holddates.Contains("M0090_INFO_COMPLETED_DT") Then
            If holddates.Contains("LOCK_DATE") Then
                DateCheck("M0090_INFO_COMPLETED_DT", "LOCK_DATE", holddates("M0090_INFO_COMPLETED_DT"), holddates("LOCK_DATE"), loc_OASIS_error_set, "DAYDIFF7")
            Else
                DateCheck("M0090_INFO_COMPLETED_DT", "TODAY", holddates("M0090_INFO_COMPLETED_DT"), Format(Now, "MM/dd/yyyy"), loc_OASIS_error_set, "DAYDIFF7")
            End If
        End If

        Exit Sub

' Any runtime error shows a message box, adds one FATAL entry and leaves the Sub without
' rethrowing. Entries added before the error stay in loc_OASIS_error_set.
Errorcheck_200_OASIS_Err:
        MsgBox("An error occurred in Errorcheck_200_OASIS.  Please see your system administrator." & vbCr & vbCr & "Error is:  " & Err.Description, MsgBoxStyle.Critical)
        Build_Error_Collection("FATAL", -1, "An error occurred in Errorcheck_200_OASIS.", "FATAL", loc_OASIS_error_set)
        If rstmp IsNot Nothing Then rstmp.Dispose()
    End Sub

    ' True for a not applicable or unknown flag that follows the item it stands for, for example
    ' M0064_SSN_UK after M0064_SSN. Checklist boxes are not flags.
    Private Function IsFlagPair(ByVal locflag As clsOASISVar, ByVal locitem As clsOASISVar) As Boolean
        ' Checklist boxes (EditType 2) never count as flags. The match needs only the same first
        ' six characters of Location, so "M0064_" pairs M0064_SSN_UK with M0064_SSN, and the
        ' caller supplies the adjacent item.
        Return locflag.EditType <> 2 AndAlso (locflag.Location Like "*_NA" Or locflag.Location Like "*_UK" Or locflag.Location Like "*_UNKNOWN") _
            AndAlso Left(locflag.Location, 6) = Left(locitem.Location, 6)
    End Function

End Module
