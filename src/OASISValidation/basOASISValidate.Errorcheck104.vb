' Checks one fixed-width OASIS assessment record against layout 1.04 and reports each problem by
' calling Build_Error_Collection with the caller's error collection, graded FATAL, ERROR or
' WARNING. Errorcheck_104_OASIS first tests the raw string as a whole. It then has
' Build_OASIS_Rset_Data_From_String and Initialize_104_Skips fill and prepare the OASIS_vars field
' collection. A single pass over that collection, in index order, applies per-field and checklist
' rules and stashes dates, codes and answers in locals that later fields read. After the pass, the
' stashed dates are compared in pairs through DateCheck, and with a module database connection the
' recertification window and duplicate-patient lookups also run.
Partial Module basOASISValidate

    ''' <summary>
    ''' Runs every check in one call and returns nothing; all findings go to loc_OASIS_error_set.
    ''' OASIS_vars must be keyed by field name, and item x must be the field whose ExportOrder is x,
    ''' because the NA/unknown pairing below compares the loop index with ExportOrder values. A
    ''' non-empty ModuleDataConn turns on the database lookups. ICD9Conn is used only when
    ''' icd9mdbcheck is True. ExcludeM0160, IgnoreExtraData and importing each relax one specific
    ''' check below.
    ''' </summary>
    Public Sub Errorcheck_104_OASIS(ByVal locdatastring As String, ByRef loc_OASIS_error_set As Collection, _
                        ByVal AcrossAssessments As Boolean, ByVal importing As Boolean, _
                        ByVal currentpatient As String, ByVal locversion_cd1 As String, ByVal locversion_cd2 As String, _
                        ByVal icd9mdbcheck As Boolean, ByVal dataentry_mode As Boolean, ByVal ExcludeM0160 As Boolean, ByRef OASIS_vars As Collection, _
                        ByVal ProcessExtract As Boolean, ByVal IgnoreExtraData As Boolean, ByVal ICD9Conn As String, ByVal ModuleDataConn As String, _
                        ByVal CorrectionReason As String, _
                        ByVal CurrentQID As String)

        'THIS ROUTINE WILL PERFORM ERROR CHECKS ON AN OASIS RECORD FOR LAYOUT VERSION 1.04

        Dim invalid_reason As Boolean
        ' Set when ModuleDataConn is non-empty; it gates the recertification-window lookup and the
        ' duplicate SSN and patient queries, which all need that connection.
        Dim MoreAssessments As Boolean
        ' Per-field flag, reset on each pass: True when the current field is the NA/unknown box of
        ' a pair whose value field is filled, so that box must read 0.
        Dim loc_NO_RPT_UNK_ERR As Boolean
        ' Per-field flag, reset on each pass: True when a blank unknown or no-change box was
        ' forced to 0 for reasons 04, 05 or 09. It is read at the last checklist item to hold back
        ' the none-selected error.
        Dim loc_NO_CONT_DSCHRG_ERR As Boolean
        Dim m0090datestr As String
        Dim datastring As String
        Dim mm As String
        Dim dd As String
        Dim yyyy As String
        Dim yyyychk As String
        Dim rsOASIS As DataSet
        Dim rsOASIStable As DataSet
        ' M0190 first code, kept so the second code can be compared with it.
        Dim holdICD9gendx1 As String
        ' M0210 first code; with the next two variables it holds the earlier M0210 codes, so each
        ' later M0210 code can be checked for repeats and gaps.
        Dim holdICD9gendx As String
        Dim holdICD9gendx2 As String
        Dim holdICD9gendx3 As String
        Dim holdICD9gen As String
        ' M0240 codes 1 to 4, kept for the same repeat and gap checks on the M0240 codes that
        ' follow; code 5 is compared but not stored.
        Dim FDIAG1 As String
        Dim FDIAG2 As String
        Dim FDIAG3 As String
        Dim FDIAG4 As String
        Dim is_icd_field As Boolean
        ' Last M0540 value seen, against which M0550 is judged, so M0540 must come earlier in the
        ' collection. It stays empty when M0540 was blank or skipped.
        Dim locbowelincont As String
        Dim locallowedvals As String
        ' The hold variables from here to holddobdt are filled while the loop runs and are read by
        ' later fields or by the checks after the loop. The date variables receive only dates that
        ' passed validation, in mm/dd/yyyy form, and otherwise stay empty.
        Dim holdM0903 As String
        Dim holdM0906 As String
        Dim holdM0032 As String
        Dim holdm0030 As String
        Dim holdM0090date As String
        Dim holdM0170 As String
        Dim holdM0350 As String
        Dim holdm0360 As String
        Dim holdICD9genM0230 As String
        Dim holddisdt As String
        Dim holddobdt As String
        Dim recert_days As Integer
        ' Receives DateAdd results and, once computed, holds the last day of the recertification
        ' window.
        Dim recert_end_dt As Object
        Dim assessmentnumber As Integer
        Dim assess_reason As String
        Dim holdeffectivedt As String
        ' Collects the 0/1 answers of the checklist being read, one character per item, and is
        ' emptied after the list's last item is judged.
        Dim checkliststring As String
        Dim vb_end_position As Integer
        Dim vb_inst_position As Integer
        ' One character per checklist item; a 1 marks an item that, when checked, must be the only
        ' checked item in its list.
        Dim checkclearmask As String
        Dim checklistcopy As String
        Dim lockdate As String
        Dim x As Integer
        Dim b As Integer

        holdM0090date = vbNullString
        holddisdt = vbNullString

        ' Any runtime error from here on, such as a key missing from OASIS_vars or a failed query,
        ' jumps to Err_Routine and skips every remaining check.
        On Error GoTo Err_Routine

        'HHA: ERROR CHECK 1.04

        If ModuleDataConn <> vbNullString Then
            MoreAssessments = True
        End If

        'BUILD RECORD SET DATA STRING FROM OASIS DATA STRING.
        Build_OASIS_Rset_Data_From_String(locdatastring, OASIS_vars)

        ' Taken straight from the raw record by start position and length; the eight characters
        ' are yyyymmdd and are reordered next into mm/dd/yyyy, so "19991015" becomes "10/15/1999".
        m0090datestr = Mid(locdatastring, OASIS_vars("M0090_INFO_COMPLETED_DT").StartPos, OASIS_vars("M0090_INFO_COMPLETED_DT").Length)

        'IS THE DATE A VALID DATE?
        m0090datestr = Mid(m0090datestr, 5, 2) & "/" & Mid(m0090datestr, 7, 2) & "/" & Mid(m0090datestr, 1, 4)

        ' A blank or unparseable date skips this range test and is left to the per-field checks in
        ' the loop.
        If Not Trim(m0090datestr) = "//" And IsDate(m0090datestr) Then
            ' Layout 1.04 accepts completion dates from 07/19/1999 through 09/30/2000 inclusive,
            ' and either side is FATAL: 10/01/2000 fails the first test and 07/18/1999 fails the
            ' second.
            If CDate(m0090datestr) > CDate("09/30/2000") Then
                Build_Error_Collection("M0090_INFO_COMPLETED_DT", -1, "The M0090_INFO_COMPLETED_DT date must be prior to 10/01/2000 for a 1.04 assessment.", "FATAL", loc_OASIS_error_set)
            ElseIf CDate(m0090datestr) < CDate("07/19/1999") Then
                Build_Error_Collection("M0090_INFO_COMPLETED_DT", -1, "The M0090_INFO_COMPLETED_DT date must be on or after 07/19/1999 for a 1.04 assessment.", "FATAL", loc_OASIS_error_set)
            End If
        End If

        'HHA:  IS THE LENGTH CORRECT?
        If Len(locdatastring) <> OASISSTRINGLENGTH_CRLF Then
            ' Record-level errors pass -1 where per-field errors pass the loop index x.
            Build_Error_Collection("OASIS_STRING", -1, "The OASIS data string is not " & Trim(Str(OASISSTRINGLENGTH_CRLF)) & " bytes in length.", "FATAL", loc_OASIS_error_set)
        End If

        'IS THE DATA_END COMPOSED OF A %?
        If Mid(locdatastring, OASIS_vars("DATA_END").StartPos, OASIS_vars("DATA_END").length) <> "%" Then
            ' DATA_END, CRG_RTN and LN_FD are fixed trailer positions, and each must hold exactly
            ' its marker character or the record is FATAL.
            Build_Error_Collection("OASIS_STRING", -1, "The DATA_END value must be " & "%" & ".", "FATAL", loc_OASIS_error_set)
        End If

        'IS THE CRG_RTRN COMPOSED OF A CARRIAGE RETURN?
        If Mid(locdatastring, OASIS_vars("CRG_RTN").StartPos, OASIS_vars("CRG_RTN").length) <> Chr(13) Then
            Build_Error_Collection("OASIS_STRING", -1, "The CRG_RTN value must be a carriage return.", "FATAL", loc_OASIS_error_set)
        End If

        'IS THE LN_FD COMPOSED OF A LINEFEED?
        If Mid(locdatastring, OASIS_vars("LN_FD").StartPos, OASIS_vars("LN_FD").length) <> Chr(10) Then
            Build_Error_Collection("OASIS_STRING", -1, "The LN_FD value must be a line feed.", "FATAL", loc_OASIS_error_set)
        End If

        'IS THE FIRST_NAME COMPOSED OF A COMMA.
        If InStr(Mid(locdatastring, OASIS_vars("M0040_PAT_FNAME").StartPos, OASIS_vars("M0040_PAT_FNAME").length), ",") > 0 Then
            ' Only the comma is tested here; the upper-case rule for names is applied in the loop.
            Build_Error_Collection("M0040_PAT_FNAME", -1, "The M0040_PAT_FNAME value must not contain a comma.", "FATAL", loc_OASIS_error_set)
        End If

        'IS THE LAST_NAME COMPOSED OF A COMMA.
        If InStr(Mid(locdatastring, OASIS_vars("M0040_PAT_LNAME").StartPos, OASIS_vars("M0040_PAT_LNAME").length), ",") > 0 Then
            Build_Error_Collection("M0040_PAT_LNAME", -1, "The M0040_PAT_LNAME value must not contain a comma.", "FATAL", loc_OASIS_error_set)
        End If

        '*************************************************************
        'DO CHECK ON ASSESSMENT REASON
        assess_reason = Trim(OASIS_vars("M0100_ASSMT_REASON").Data)


        ' The reason must be exactly two characters, numeric, and from 1 to 10. "04" passes, "4"
        ' fails the length test, "11" and "00" fail the range test, and "AB" fails as non-numeric.
        If Len(Trim(assess_reason)) <> 2 Then
            invalid_reason = True
        End If

        If IsNumeric(assess_reason) Then
            If Val(assess_reason) < 1 Or Val(assess_reason) > 10 Then
                invalid_reason = True
            End If
        Else
            invalid_reason = True
        End If

        ' An invalid reason is reported but checking goes on; later comparisons against specific
        ' reason codes then fall through to their default branches.
        If invalid_reason Then
            Build_Error_Collection("M0100_ASSMT_REASON", -1, "The M0100 reason for assessment value is invalid", "FATAL", loc_OASIS_error_set)
        End If

        'BLANK-OUT DATA ITEMS THAT ARE SKIPPED BY CURRENT VALUES.
        Initialize_104_Skips(assess_reason, OASIS_vars)

        '****************************************************************
        'BEGIN LOOPING THROUGH FIELDS AND DOING EDIT CHECKING
        For x = 1 To OASIS_vars.Count - 2

            'PROCESS DATA.
            If InStr(OASIS_vars(x).fieldname, "_ICD") <= 0 Then
                ' ICD fields keep their leading space because the code layout checked below needs
                ' position 1 to be a space; all other fields are fully trimmed.
                datastring = Trim(OASIS_vars(x).Data)
            Else
                datastring = RTrim(OASIS_vars(x).Data)
            End If

            ' Any M0170 item other than the NONE box that is set to 1 records an inpatient
            ' discharge, which the M0220 no-change rule reads later.
            If InStr(OASIS_vars(x).fieldname, "M0170") > 0 And InStr(OASIS_vars(x).location, "_NONE") <= 0 Then
                If datastring = "1" Then
                    holdM0170 = "1"
                End If
            End If

            loc_NO_RPT_UNK_ERR = False

            ' Each branch pairs an NA/unknown box with its value field. When x is the box's export
            ' position and the value field is filled, the box must be 0, as checked further down.
            ' For example, with M0064_SSN filled, M0064_SSN_UK reading 1 is an error.
            If x = OASIS_vars("M0032_ROC_DT_NA").ExportOrder And Not Trim(OASIS_vars("M0032_ROC_DT").Data) = vbNullString Then
                loc_NO_RPT_UNK_ERR = True
            ElseIf x = OASIS_vars("M0063_MEDICARE_NA").ExportOrder And Not Trim(OASIS_vars("M0063_MEDICARE_NUM").Data) = vbNullString Then
                loc_NO_RPT_UNK_ERR = True
            ElseIf x = OASIS_vars("M0064_SSN_UK").ExportOrder And Not Trim(OASIS_vars("M0064_SSN").Data) = vbNullString Then
                loc_NO_RPT_UNK_ERR = True
            ElseIf x = OASIS_vars("M0065_MEDICAID_NA").ExportOrder And Not Trim(OASIS_vars("M0065_MEDICAID_NUM").Data) = vbNullString Then
                loc_NO_RPT_UNK_ERR = True
            ElseIf x = OASIS_vars("M0072_PHYSICIAN_UK").ExportOrder And Not Trim(OASIS_vars("M0072_PHYSICIAN_ID").Data) = vbNullString Then
                loc_NO_RPT_UNK_ERR = True
            ElseIf x = OASIS_vars("M0180_INP_DSCHG_UNKNOWN").ExportOrder And Not Trim(OASIS_vars("M0180_INP_DISCHARGE_DT").Data) = vbNullString Then
                loc_NO_RPT_UNK_ERR = True
            End If

            ' HHALen is the field's maximum width, measured after trimming, so padding does not
            ' count toward it.
            If Len(datastring) > OASIS_vars(x).HHALen Then
                ' A value that is too long is an ERROR, and the field's other checks still run.
                Build_Error_Collection(OASIS_vars(x).location, x, "The length of the data is too long for this field", "ERROR", loc_OASIS_error_set, OASIS_vars(x).Location, OASIS_vars(x).Form_Desc)
            End If

            loc_NO_CONT_DSCHRG_ERR = False
            ' For reasons 04, 05 and 09, a blank unknown or no-change box in these checklists is
            ' read as 0 and unskipped, so it joins the checklist tally and passes the skip test
            ' below.
            If assess_reason = "04" Or assess_reason = "05" Or assess_reason = "09" Then

                If InStr(OASIS_vars(x).fieldname, "M0150") > 0 And InStr(OASIS_vars(x).location, "_UNK") > 0 Then
                    If datastring = vbNullString Then
                        loc_NO_CONT_DSCHRG_ERR = True
                        datastring = "0"
                        ' Clearing skipme keeps the "should be blank" branch from firing on the
                        ' value just forced to 0.
                        OASIS_vars(x).skipme = Nothing
                    End If

                ElseIf InStr(OASIS_vars(x).fieldname, "M0220") > 0 And (InStr(OASIS_vars(x).location, "_NOCHG") > 0 Or InStr(OASIS_vars(x).location, "_UNKNOWN") > 0) Then
                    If datastring = vbNullString Then
                        loc_NO_CONT_DSCHRG_ERR = True
                        datastring = "0"
                        OASIS_vars(x).skipme = Nothing
                    End If

                ElseIf InStr(OASIS_vars(x).fieldname, "M0290") > 0 And InStr(OASIS_vars(x).location, "_UNK") > 0 Then
                    If datastring = vbNullString Then
                        loc_NO_CONT_DSCHRG_ERR = True
                        datastring = "0"
                        OASIS_vars(x).skipme = Nothing
                    End If

                ElseIf InStr(OASIS_vars(x).fieldname, "M0350") > 0 And InStr(OASIS_vars(x).location, "_UNK") > 0 Then
                    If datastring = vbNullString Then
                        loc_NO_CONT_DSCHRG_ERR = True
                        datastring = "0"
                        OASIS_vars(x).skipme = Nothing
                    End If
                ElseIf InStr(OASIS_vars(x).fieldname, "M0380") > 0 And InStr(OASIS_vars(x).location, "_UNK") > 0 Then
                    If datastring = vbNullString Then
                        loc_NO_CONT_DSCHRG_ERR = True
                        datastring = "0"
                        OASIS_vars(x).skipme = Nothing
                    End If
                End If
            End If

            ' A blank value gets only the blank-field rules, because every other rule lives in the
            ' Else branch.
            If datastring = vbNullString Then

                ' With ExcludeM0160 set, M0160 items are passed over entirely, whether blank or
                ' not.
                If InStr(OASIS_vars(x).Location, "M0160") > 0 And ExcludeM0160 Then
                    GoTo nextfield
                End If

                ' HIPPS items may be blank for reasons 02 and 10.
                If InStr(OASIS_vars(x).Location, "HIPPS") > 0 And (assess_reason = "02" Or assess_reason = "10") Then
                    GoTo nextfield
                End If

                ' A field whose Range lacks "sp" must be filled unless it is skipped; a field
                ' whose Range has it must be filled only when it is also not optional.
                If InStr(OASIS_vars(x).Range, "sp") = 0 Then
                    If OASIS_vars(x).skipme = vbNullString Then
                        Build_Error_Collection(OASIS_vars(x).location, x, "The value should not be blank", "ERROR", loc_OASIS_error_set, OASIS_vars(x).Location, OASIS_vars(x).Form_Desc)
                    End If
                ElseIf OASIS_vars(x).skipme = vbNullString And Not OASIS_vars(x).IsOptional Then
                    Build_Error_Collection(OASIS_vars(x).location, x, "The value should not be blank", "ERROR", loc_OASIS_error_set, OASIS_vars(x).Location, OASIS_vars(x).Form_Desc)
                End If

                ' datastring is blank here, so for reasons 01 and 02 a blank M0032 NA box is
                ' always reported, because it must hold 1.
                If InStr(OASIS_vars(x).fieldname, "M0032") > 0 And InStr(OASIS_vars(x).fieldname, "_NA") > 0 Then
                    If assess_reason = "01" Or assess_reason = "02" Then
                        If Not datastring = "1" Then
                            Build_Error_Collection(OASIS_vars(x).location, x, "For this assessment type, the M0032 resumption of care date must be not applicable", "ERROR", loc_OASIS_error_set, OASIS_vars(x).Location, OASIS_vars(x).Form_Desc)
                        End If
                    End If
                End If

            Else

                'PROCESS DATA.
                If InStr(OASIS_vars(x).Location, "M0160") > 0 And ExcludeM0160 Then
                    GoTo nextfield
                End If

                ' A value is present in a field that is skipped or must stay blank.
                ' MASK_VERSION_CD is handled on its own: it is reported only when it holds the
                ' masking code while none of the four M0150 Medicare/Medicaid FFS/HMO items is 1,
                ' and its other values are not reported here.
                If OASIS_vars(x).skipme = "Y" Or OASIS_vars(x).EnforceBlank = True Then
                    If Trim(OASIS_vars(x).fieldname) = "MASK_VERSION_CD" Then
                        If datastring = "FIPS SHA-1 V1.00" Then
                            'IF NO PAYMENT SOURCE CALLS FOR MASKING, THE MASK VERSION SHOULD BE BLANK.
                            If OASIS_vars("M0150_CPAY_MCARE_FFS").Data = "1" Or OASIS_vars("M0150_CPAY_MCARE_HMO").Data = "1" Or OASIS_vars("M0150_CPAY_MCAID_FFS").Data = "1" Or OASIS_vars("M0150_CPAY_MCAID_HMO").Data = "1" Then
                                'At least one masked value was found, so do not check anything else.
                            Else
                                Build_Error_Collection(OASIS_vars(x).location, x, "The MASK_VERSION_CD value should be blank (" & datastring & ") since data should not be masked.", "ERROR", loc_OASIS_error_set, OASIS_vars(x).Location, OASIS_vars(x).Form_Desc)
                            End If
                        End If
                    Else
                        ' IgnoreExtraData suppresses the report for stray values in skipped
                        ' fields.
                        If Not IgnoreExtraData Then
                            Build_Error_Collection(OASIS_vars(x).location, x, "The value should be blank (" & datastring & ")", "ERROR", loc_OASIS_error_set, OASIS_vars(x).Location, OASIS_vars(x).Form_Desc)
                        End If
                    End If
                Else
                    ' Correction-number fields outside the M0 items use a text comparison, so "07"
                    ' passes while "AB" fails because "A" sorts after "9".
                    If InStr(OASIS_vars(x).fieldname, "CORRECTION") > 0 And InStr(OASIS_vars(x).fieldname, "M0") <= 0 Then
                        If datastring < "00" Or datastring > "99" Then
                            Build_Error_Collection(OASIS_vars(x).location, x, "Invalid correction number (" & datastring & ")", "FATAL", loc_OASIS_error_set, OASIS_vars(x).Location, OASIS_vars(x).Form_Desc)
                        End If
                    ElseIf InStr(OASIS_vars(x).fieldname, "M0050") > 0 Or InStr(OASIS_vars(x).fieldname, "M0014") > 0 Then
                        If Not datastring = vbNullString Then
                            If InStr(OASIS_vars(x).fieldname, "M0050") <> 0 Then
                                ' M0050 accepts CN in addition to the codes IsState accepts; M0014
                                ' accepts only the latter.
                                If Not IsState(datastring) And Not datastring = "CN" Then
                                    Build_Error_Collection(OASIS_vars(x).location, x, "Invalid state code (" & datastring & ")", "ERROR", loc_OASIS_error_set, OASIS_vars(x).Location, OASIS_vars(x).Form_Desc)
                                End If
                            ElseIf Not IsState(datastring) Then
                                Build_Error_Collection(OASIS_vars(x).location, x, "Invalid state code (" & datastring & ")", "ERROR", loc_OASIS_error_set, OASIS_vars(x).Location, OASIS_vars(x).Form_Desc)
                            End If
                        End If
                    ElseIf InStr(OASIS_vars(x).fieldname, "M0060") > 0 Then    ' check to see if digits are numbers

                        ' Zip problems are only warnings: the length must be 5 or 9 and the text
                        ' numeric. "12345" passes, "1234" warns on length, and "1234A" warns as
                        ' non-numeric.
                        If Len(datastring) > 0 And Len(datastring) <> 5 And Len(datastring) <> 9 Then
                            Build_Error_Collection(OASIS_vars(x).location, x, "The zip code should be either 5 or 9 digits long (" & datastring & ")", "WARNING", loc_OASIS_error_set, OASIS_vars(x).Location, OASIS_vars(x).Form_Desc)
                        End If

                        If Len(datastring) > 0 And Not IsNumeric(datastring) Then
                            Build_Error_Collection(OASIS_vars(x).location, x, "The zip code should be numeric (" & datastring & ")", "WARNING", loc_OASIS_error_set, OASIS_vars(x).Location, OASIS_vars(x).Form_Desc)
                        End If
                    ElseIf InStr(OASIS_vars(x).fieldname, "M0064") > 0 And InStr(OASIS_vars(x).fieldname, "_UK") <= 0 Then    ' check to see if digits are numbers

                        ' The _UK box, which shares the M0064 prefix, is excluded by the condition
                        ' above. The SSN length must be exactly 9.
                        If Len(datastring) > 0 And Not Len(datastring) = 9 Then
                            Build_Error_Collection(OASIS_vars(x).location, x, "The SSN must be 9 digits long (" & datastring & ")", "ERROR", loc_OASIS_error_set, OASIS_vars(x).Location, OASIS_vars(x).Form_Desc)
                        End If
                        If Len(datastring) > 0 And Not IsNumeric(datastring) Then
                            ' When CNT_FILLER carries the FIPS SHA-1 marker, the SSN is treated as
                            ' masked and digits are not required.
                            If InStr(OASIS_vars("CNT_FILLER").Data, "FIPS SHA-1") <= 0 Then
                                Build_Error_Collection(OASIS_vars(x).location, x, "The SSN must be numeric (" & datastring & ")", "ERROR", loc_OASIS_error_set, OASIS_vars(x).Location, OASIS_vars(x).Form_Desc)
                            End If
                        End If

                    End If

                    ' The flag is set above for the NA/unknown box of a filled pair.
                    If loc_NO_RPT_UNK_ERR = True Then
                        If Not datastring = "0" Then
                            Build_Error_Collection(OASIS_vars(x).location, x, "The value should be zero but is not (" & datastring & ")", "ERROR", loc_OASIS_error_set, OASIS_vars(x).Location, OASIS_vars(x).Form_Desc)
                        End If
                    End If

                    ' Values must be upper case, except the M0020, M0040, M0063 and M0065 items
                    ' when CNT_FILLER carries the masking marker.
                    If Not IsUpperCase(datastring) Then
                        If (InStr(Trim(OASIS_vars(x).fieldname), "M0020") > 0 Or InStr(Trim(OASIS_vars(x).fieldname), "M0040") > 0 Or InStr(Trim(OASIS_vars(x).fieldname), "M0063") > 0 Or InStr(Trim(OASIS_vars(x).fieldname), "M0065") > 0) And InStr(OASIS_vars("CNT_FILLER").Data, "FIPS SHA-1") > 0 Then
                        Else
                            Build_Error_Collection(OASIS_vars(x).location, x, "The value should be upper case (" & datastring & ")", "ERROR", loc_OASIS_error_set, OASIS_vars(x).Location, OASIS_vars(x).Form_Desc)
                        End If
                    End If

                    ' Driven by the field's Range text: any space or dash inside the value is
                    ' reported.
                    If InStr(OASIS_vars(x).Range, "no embedded dashes or spaces") > 0 Then
                        If Not Trim(datastring) = vbNullString And InStr(datastring, " ") > 0 Or InStr(datastring, "-") > 0 Then
                            Build_Error_Collection(OASIS_vars(x).location, x, "Embedded dashes or spaces are not allowed for this field (" & datastring & ")", "ERROR", loc_OASIS_error_set, OASIS_vars(x).Location, OASIS_vars(x).Form_Desc)
                        End If
                    End If

                    ' The trimmed value is searched for inside the semicolon-joined list of
                    ' accepted version codes, so B1-1202 is found and B1-9999 is not.
                    If InStr(OASIS_vars(x).fieldname, "VERSION_CD1") > 0 And InStr("B1-1098;" & "B1-1202;" & "B1-0800;" & "B1-0108;", Trim(datastring)) = 0 Then
                        Build_Error_Collection(OASIS_vars(x).location, x, "The OASIS Version Completed Code is incorrect", "ERROR", loc_OASIS_error_set, OASIS_vars(x).Location, OASIS_vars(x).Form_Desc)
                    End If

                    ' The layout field must read 1.04, and this is checked only when importing.
                    If InStr(OASIS_vars(x).fieldname, "VERSION_CD2") > 0 And Not Trim(datastring) = "1.04" And importing Then
                        Build_Error_Collection(OASIS_vars(x).location, x, "The Layout Version is incorrect", "ERROR", loc_OASIS_error_set, OASIS_vars(x).Location, OASIS_vars(x).Form_Desc)
                    End If

                    ' Every SFTW_ field must be numeric; otherwise the record is FATAL.
                    If InStr(OASIS_vars(x).fieldname, "SFTW_") > 0 And Not IsNumeric(datastring) Then
                        Build_Error_Collection(OASIS_vars(x).location, x, "The Software Vendor ID must be numeric", "FATAL", loc_OASIS_error_set, OASIS_vars(x).Location, OASIS_vars(x).Form_Desc)
                    End If
                    If InStr(OASIS_vars(x).fieldname, "M0012") > 0 AndAlso OASIS_vars("M0010_MEDICARE_ID").Data = Nothing _
                        And OASIS_vars("M0012_MEDICAID_ID").Data = Nothing Then
                        Build_Error_Collection(OASIS_vars(x).location, x, "M0010 Medicare ID and M0012 Medicaid ID cannot both be blank", "ERROR", loc_OASIS_error_set, OASIS_vars(x).Location, OASIS_vars(x).Form_Desc)
                    End If

                    ' For a non-blank M0032 NA box, reasons 01 and 02 require 1, reason 03 forbids
                    ' 1, and other reasons accept either.
                    If InStr(OASIS_vars(x).fieldname, "M0032") > 0 And InStr(OASIS_vars(x).fieldname, "_NA") > 0 Then
                        If assess_reason = "01" Or assess_reason = "02" Then
                            If Not datastring = "1" Then
                                Build_Error_Collection(OASIS_vars(x).location, x, "For this assessment type, the M0032 resumption of care date must be not applicable", "ERROR", loc_OASIS_error_set, OASIS_vars(x).Location, OASIS_vars(x).Form_Desc)
                            End If
                        ElseIf assess_reason = "03" And datastring = "1" Then
                            Build_Error_Collection(OASIS_vars(x).location, x, "For this assessment type, the M0032 resumption of care date must be known", "ERROR", loc_OASIS_error_set, OASIS_vars(x).Location, OASIS_vars(x).Form_Desc)
                        End If
                    End If

                    ' For reasons 04, 05 and 09, the unknown and no-change boxes of M0220 cannot
                    ' be checked.
                    If InStr(OASIS_vars(x).fieldname, "M0220") > 0 And (InStr(OASIS_vars(x).Location, "_UNK") > 0 Or InStr(OASIS_vars(x).Location, "_NOCHG") > 0) And (assess_reason = "04" Or assess_reason = "05" Or assess_reason = "09") And datastring = "1" Then
                        Build_Error_Collection(OASIS_vars(x).location, x, "For this assessment type, M0220 prior condition cannot be unknown, no inpatient discharge or no change", "ERROR", loc_OASIS_error_set, OASIS_vars(x).Location, OASIS_vars(x).Form_Desc)
                    End If

                    ' Cross-checks the M0220 no-change box with M0200 and holdM0170. The box
                    ' cannot be 1 when either reports a change or a discharge, and it must be 1
                    ' when M0200 is 0 and the M0170 NONE box is 1. holdM0170 is only current if
                    ' M0170 comes before M0220 in the collection.
                    If InStr(OASIS_vars(x).fieldname, "M0220") > 0 And InStr(OASIS_vars(x).Location, "_NOCHG") > 0 Then
                        If (OASIS_vars("M0200_REG_CHG_14_DAYS").Data = "1" Or holdM0170 = "1") And datastring = "1" Then
                            Build_Error_Collection(OASIS_vars(x).location, x, "When M0170 inpatient discharge or M0200 change in regimen then M0220 cannot be no inpatient discharge, no change", "ERROR", loc_OASIS_error_set, OASIS_vars(x).Location, OASIS_vars(x).Form_Desc)
                        ElseIf OASIS_vars("M0200_REG_CHG_14_DAYS").Data = "0" And OASIS_vars("M0170_NONE_14_DAYS").Data = "1" And datastring = "0" Then
                            Build_Error_Collection(OASIS_vars(x).location, x, "When M0170 no inpatient discharge and M0200 no change in regimen then M0220 must be no inpatient discharge, no change", "ERROR", loc_OASIS_error_set, OASIS_vars(x).Location, OASIS_vars(x).Form_Desc)
                        End If
                    End If

                    ' Kept for the M0820 rule, so the M0350 home item must come before M0820.
                    If InStr(OASIS_vars(x).fieldname, "M0350") > 0 And InStr(OASIS_vars(x).Location, "_HM") > 0 Then
                        holdM0350 = datastring
                    End If

                    ' Reasons 04, 05 and 09 forbid UK here, and the value is kept for the M0820
                    ' rule.
                    If InStr(OASIS_vars(x).fieldname, "M0360") > 0 Then
                        If (assess_reason = "04" Or assess_reason = "05" Or assess_reason = "09") And datastring = "UK" Then
                            Build_Error_Collection(OASIS_vars(x).location, x, "For this assessment type, M0360 primary caregiver cannot be unknown", "ERROR", loc_OASIS_error_set, OASIS_vars(x).Location, OASIS_vars(x).Form_Desc)
                        End If
                        holdm0360 = datastring
                    End If
                    ' The same UK restriction for reasons 04, 05 and 09 applies to M0370, M0510,
                    ' M0540 and M0820 below; M0380 uses its unknown box instead.
                    If InStr(OASIS_vars(x).fieldname, "M0370") > 0 Then
                        If (assess_reason = "04" Or assess_reason = "05" Or assess_reason = "09") And datastring = "UK" Then
                            Build_Error_Collection(OASIS_vars(x).location, x, "For this assessment type, M0370 frequency of assistance cannot be unknown", "ERROR", loc_OASIS_error_set, OASIS_vars(x).Location, OASIS_vars(x).Form_Desc)
                        End If
                    End If
                    If InStr(OASIS_vars(x).fieldname, "M0380") > 0 And InStr(OASIS_vars(x).Location, "_UNK") > 0 Then
                        If (assess_reason = "04" Or assess_reason = "05" Or assess_reason = "09") And datastring = "1" Then
                            Build_Error_Collection(OASIS_vars(x).location, x, "For this assessment type, M0380 type of assistance cannot be unknown", "ERROR", loc_OASIS_error_set, OASIS_vars(x).Location, OASIS_vars(x).Form_Desc)
                        End If
                    End If
                    If InStr(OASIS_vars(x).fieldname, "M0510") > 0 Then
                        If (assess_reason = "04" Or assess_reason = "05" Or assess_reason = "09") And datastring = "UK" Then
                            Build_Error_Collection(OASIS_vars(x).location, x, "For this assessment type, M0510 UTI cannot be unknown", "ERROR", loc_OASIS_error_set, OASIS_vars(x).Location, OASIS_vars(x).Form_Desc)
                        End If
                    End If
                    If InStr(OASIS_vars(x).fieldname, "M0540") > 0 Then
                        If (assess_reason = "04" Or assess_reason = "05" Or assess_reason = "09") And datastring = "UK" Then
                            Build_Error_Collection(OASIS_vars(x).location, x, "For this assessment type, M0540 bowel incontinence cannot be unknown", "ERROR", loc_OASIS_error_set, OASIS_vars(x).Location, OASIS_vars(x).Form_Desc)
                        End If
                        locbowelincont = datastring
                    End If

                    ' M0550 depends on the M0540 value kept above. NA there means M0550 must be 01
                    ' or 02; anything else, including a blank or skipped M0540, requires 00.
                    If InStr(OASIS_vars(x).fieldname, "M0550") > 0 Then
                        If locbowelincont = "NA" Then
                            If Not datastring = "01" And Not datastring = "02" Then
                                Build_Error_Collection(OASIS_vars(x).location, x, "When M0540 bowel incontinence is NA, M0550 ostomy must be 01 or 02", "ERROR", loc_OASIS_error_set, OASIS_vars(x).Location, OASIS_vars(x).Form_Desc)
                            End If
                        Else
                            If Not datastring = "00" Then
                                Build_Error_Collection(OASIS_vars(x).location, x, "For the current value of M0540 bowel incontinence (" & Trim(locbowelincont) & "), M0550 ostomy must be 00", "ERROR", loc_OASIS_error_set, OASIS_vars(x).Location, OASIS_vars(x).Form_Desc)
                            End If
                        End If
                    End If

                    If InStr(OASIS_vars(x).fieldname, "M0820") > 0 Then
                        If (assess_reason = "04" Or assess_reason = "05" Or assess_reason = "09") And datastring = "UK" Then
                            Build_Error_Collection(OASIS_vars(x).location, x, "For this assessment type, M0820 caregiver management of equipment cannot be unknown", "ERROR", loc_OASIS_error_set, OASIS_vars(x).Location, OASIS_vars(x).Form_Desc)
                        End If

                        ' A text comparison on two-character codes in which "01" through "05" fall
                        ' in range: with M0350 home = 1 and M0360 = 03, M0820 cannot be NA.
                        If Trim(holdM0350) = "1" And Trim(holdm0360) >= "01" And Trim(holdm0360) <= "05" Then
                            If datastring = "NA" Then
                                Build_Error_Collection(OASIS_vars(x).location, x, "M0820 caregiver management of equipment cannot be NA when M0350 assist person resides at home & M0360 primary caregiver 01-05", "ERROR", loc_OASIS_error_set, OASIS_vars(x).Location, OASIS_vars(x).Form_Desc)
                            End If
                        End If

                    End If

                    ' Reasons 09 and 10 require NA, reasons 06 and 07 forbid it, and other reasons
                    ' accept any allowed value.
                    If InStr(OASIS_vars(x).fieldname, "M0855") > 0 Then
                        If (assess_reason = "09" Or assess_reason = "10") And Not datastring = "NA" Then
                            Build_Error_Collection(OASIS_vars(x).location, x, "For this assessment type, M0855 inpatient facility must be NA", "ERROR", loc_OASIS_error_set, OASIS_vars(x).Location, OASIS_vars(x).Form_Desc)
                        ElseIf (assess_reason = "06" Or assess_reason = "07") And datastring = "NA" Then
                            Build_Error_Collection(OASIS_vars(x).location, x, "For this assessment type, M0855 inpatient facility cannot be NA", "ERROR", loc_OASIS_error_set, OASIS_vars(x).Location, OASIS_vars(x).Form_Desc)
                        End If
                    End If

                    '************************************************************************
                    'CHECK DATE FIELDS.
                    If Trim(OASIS_vars(x).Fld_Type & Nothing) = "DATE" Then
                        ' Date fields arrive as yyyymmdd. A blank month or day becomes two spaces
                        ' so the rebuilt mm/dd/yyyy string keeps its shape; "1950    " becomes "
                        ' /  /1950".
                        mm = Mid(datastring, 5, 2)
                        If Trim(mm) = vbNullString Then
                            mm = Space(2)
                        End If
                        dd = Mid(datastring, 7, 2)
                        If Trim(dd) = vbNullString Then
                            dd = Space(2)
                        End If

                        '********************************************
                        'CHECK THE YEAR HERE:
                        yyyy = Mid(datastring, 1, 4)

                        datastring = mm & "/" & dd & "/" & yyyy

                        ' A year containing a dash is the all-dash unknown form and skips the year
                        ' test. Otherwise Val drops leading zeros, so "0199" gives "199", which
                        ' has three digits and is reported.
                        If InStr(yyyy, "-") = 0 Then
                            yyyychk = Trim(Val(yyyy))
                            If Len(yyyychk) < 4 Then
                                Build_Error_Collection(OASIS_vars(x).location, x, "Date contains an invalid year", "ERROR", loc_OASIS_error_set, OASIS_vars(x).Location, OASIS_vars(x).Form_Desc)
                            End If

                        End If

                        '********************************************
                        'CHECK BIRTHDATE ONLY.
                        If InStr(OASIS_vars(x).fieldname, "M0066") > 0 Then
                            ' Birthdates may omit month and day, and blanks become 01, so "  /
                            ' /1950" becomes "01/01/1950". A day given without a month is reported
                            ' first. The all-dash form "--/--/----" is left as it is.
                            If Not datastring = "--/--/----" Then
                                If Trim(mm) = vbNullString And Not Trim(dd) = vbNullString Then
                                    Build_Error_Collection(OASIS_vars(x).location, x, "A day cannot be specified without a month for the birthdate", "ERROR", loc_OASIS_error_set, OASIS_vars(x).Location, OASIS_vars(x).Form_Desc)
                                End If
                                'don't require month or day on DOB
                                If Trim(mm) = vbNullString Then
                                    ' The Mid statement overwrites characters in place inside
                                    ' datastring.
                                    Mid(datastring, 1, 2) = "01"
                                    mm = "01"
                                End If

                                If Trim(dd) = vbNullString Then
                                    Mid(datastring, 4, 2) = "01"
                                    dd = "01"
                                End If
                            End If
                        End If
                        ' Any blank left in the date after the birthdate defaults makes it
                        ' invalid.
                        If InStr(datastring, " ") > 0 Then
                            Build_Error_Collection(OASIS_vars(x).location, x, "Invalid Date (" & datastring & ")", "ERROR", loc_OASIS_error_set, OASIS_vars(x).Location, OASIS_vars(x).Form_Desc)
                        End If
                        ' The all-dash form is accepted without further validation and is not
                        ' stored.
                        If Not datastring = "--/--/----" Then

                            ' Besides passing IsDate, the month must be at most 12, and month, day
                            ' and year must each be full width after trimming. A value like
                            ' "13/01/2000", or one cut short, fails here.
                            If Not IsDate(datastring) Or Val(Mid(datastring, 1, 2)) > 12 Or Not Len(Trim(mm)) = 2 Or Not Len(Trim(dd)) = 2 Or Not Len(Trim(yyyy)) = 4 Then
                                Build_Error_Collection(OASIS_vars(x).location, x, "Invalid Date (" & datastring & ")", "ERROR", loc_OASIS_error_set, OASIS_vars(x).Location, OASIS_vars(x).Form_Desc)
                            Else
                                ' Only valid dates are kept for the cross-field checks after the
                                ' loop; the M0032 and M0180 NA/unknown boxes are excluded by name.
                                If InStr(OASIS_vars(x).fieldname, "M0030") > 0 Then
                                    holdm0030 = datastring
                                ElseIf InStr(OASIS_vars(x).fieldname, "M0032") > 0 And InStr(OASIS_vars(x).fieldname, "_NA") <= 0 Then
                                    holdM0032 = datastring
                                ElseIf InStr(OASIS_vars(x).fieldname, "M0066") > 0 Then
                                    holddobdt = datastring
                                ElseIf InStr(OASIS_vars(x).fieldname, "M0090") > 0 Then
                                    holdM0090date = datastring
                                ElseIf InStr(OASIS_vars(x).fieldname, "M0180") > 0 And InStr(OASIS_vars(x).fieldname, "_UNK") <= 0 Then
                                    holddisdt = datastring
                                ElseIf InStr(OASIS_vars(x).fieldname, "M0903") > 0 Then
                                    holdM0903 = datastring
                                ElseIf InStr(OASIS_vars(x).fieldname, "M0906") > 0 Then
                                    holdM0906 = datastring
                                ElseIf InStr(OASIS_vars(x).fieldname, "LOCK_DATE") > 0 Then
                                    lockdate = datastring
                                End If
                                '************************************************************************
                                'RUN DATE EDIT ERROR CHECKS ON THE FOLLOWING FIELDS.
                                DateCheck(OASIS_vars(x).fieldname, "TODAY", datastring, Format(Now, "MM/dd/yyyy"), loc_OASIS_error_set, ">")

                                ' ValidAge receives the field name and OASISMaxAge. It runs for
                                ' every valid date field that is not all dashes, as does the
                                ' comparison with today just above.
                                ValidAge(x, Trim(OASIS_vars(x).fieldname), datastring, loc_OASIS_error_set, OASIS_vars(x).fieldname, OASISMaxAge)

                            End If
                        End If

                    End If

                    ' Applies only when the Tag contains ALPHANUM in any case; an IsAlphanumeric
                    ' result of 0, with "SPACE" passed, is reported.
                    If InStr(UCase(OASIS_vars(x).Tag), "ALPHANUM") > 0 Then
                        If IsAlphanumeric(datastring, "SPACE") = 0 Then
                            Build_Error_Collection(OASIS_vars(x).location, x, "The value is not alphanumeric (" & datastring & ")", "ERROR", loc_OASIS_error_set, OASIS_vars(x).Location, OASIS_vars(x).Form_Desc)
                        End If
                    End If

                    'IF THE VALUE IS NOT NULL AND IS NOT IN THE LIST OF ALLOWED VALUES THEN SHOW AN ERROR.
                    If Len(Trim(OASIS_vars(x).FieldValue)) > 0 And InStr(UCase(OASIS_vars(x).FieldValue), "IN") <= 0 Then
                        ' FieldValue is a semicolon list of allowed values, and lists containing
                        ' "IN" in any case are not enforced here. A bare "1;" list is widened to
                        ' "0;1;" so unchecked boxes pass.
                        If Not Trim(OASIS_vars(x).FieldValue) = "1;" Then
                            locallowedvals = OASIS_vars(x).FieldValue
                        Else
                            locallowedvals = "0;1;"
                        End If
                        ' Both sides are wrapped in semicolons for whole-token matching. With
                        ' "01;02;NA;" the search text is ";01;02;NA;;", so "02" matches ";02;"
                        ' while "2" finds no ";2;".
                        If InStr(";" & UCase(Trim(locallowedvals)) & ";", ";" & datastring & ";") <= 0 Then
                            Build_Error_Collection(OASIS_vars(x).location, x, "The value '" & datastring & "' is not allowed", "FATAL", loc_OASIS_error_set, OASIS_vars(x).Location, OASIS_vars(x).Form_Desc)
                        End If
                    End If

                    ' Each ICD field family keeps its earlier codes so later codes can be checked
                    ' for repeats and for following a blank. These rules need the codes in
                    ' collection order, the first before the second.
                    If InStr(OASIS_vars(x).fieldname, "M0190") > 0 Then
                        is_icd_field = True

                        If InStr(OASIS_vars(x).fieldname, "_INP1") > 0 Then
                            holdICD9gendx1 = datastring
                        ElseIf InStr(OASIS_vars(x).fieldname, "_INP2") > 0 Then
                            ' The second M0190 code is reported when the first is blank and when
                            ' it repeats the first.
                            If Len(Trim(holdICD9gendx1)) <= 0 Then
                                Build_Error_Collection(OASIS_vars(x).location, x, "M0190 second ICD9 code must be blank when M0190 first ICD9 code is blank", "ERROR", loc_OASIS_error_set, OASIS_vars(x).Location, OASIS_vars(x).Form_Desc)
                            End If
                            If datastring = holdICD9gendx1 Then
                                Build_Error_Collection(OASIS_vars(x).location, x, "M0190 second ICD9 code cannot equal M0190 first ICD9 code", "ERROR", loc_OASIS_error_set, OASIS_vars(x).Location, OASIS_vars(x).Form_Desc)
                            End If
                        End If
                    ElseIf InStr(OASIS_vars(x).fieldname, "M0210") > 0 Then
                        is_icd_field = True

                        If InStr(OASIS_vars(x).fieldname, "_ICD1") > 0 Then
                            holdICD9gendx = datastring
                        ElseIf InStr(OASIS_vars(x).fieldname, "_ICD2") > 0 Then
                            ' The second M0210 code may not repeat the first or follow a blank
                            ' first, and it is then kept for the third and fourth codes.
                            If datastring = holdICD9gendx Then
                                Build_Error_Collection(OASIS_vars(x).location, x, "M0210 second ICD9 code cannot equal first ICD9 code", "ERROR", loc_OASIS_error_set, OASIS_vars(x).Location, OASIS_vars(x).Form_Desc)
                            End If
                            If Len(Trim(holdICD9gendx)) <= 0 Then
                                Build_Error_Collection(OASIS_vars(x).location, x, "M0210 second ICD9 code must be blank when M0210 first ICD9 code is blank", "ERROR", loc_OASIS_error_set, OASIS_vars(x).Location, OASIS_vars(x).Form_Desc)
                            End If
                            holdICD9gendx2 = datastring
                        ElseIf InStr(OASIS_vars(x).fieldname, "_ICD3") > 0 Then
                            If datastring = holdICD9gendx Or datastring = holdICD9gendx2 Then
                                Build_Error_Collection(OASIS_vars(x).location, x, "M0210 third ICD9 code cannot equal first or second ICD9 code", "ERROR", loc_OASIS_error_set, OASIS_vars(x).Location, OASIS_vars(x).Form_Desc)
                            End If
                            ' Any blank earlier code makes the third code reportable; the fourth
                            ' code below extends the same rule to three predecessors.
                            If Len(Trim(holdICD9gendx)) <= 0 Or Len(Trim(holdICD9gendx2)) <= 0 Then
                                Build_Error_Collection(OASIS_vars(x).location, x, "M0210 third ICD9 code must be blank when M0210 first or second ICD9 code is blank", "ERROR", loc_OASIS_error_set, OASIS_vars(x).Location, OASIS_vars(x).Form_Desc)
                            End If
                            holdICD9gendx3 = datastring
                        ElseIf InStr(OASIS_vars(x).fieldname, "_ICD4") > 0 Then
                            If datastring = holdICD9gendx Or datastring = holdICD9gendx2 Or datastring = holdICD9gendx3 Then
                                Build_Error_Collection(OASIS_vars(x).location, x, "M0210 fourth ICD9 code cannot equal first, second or third ICD9 code", "ERROR", loc_OASIS_error_set, OASIS_vars(x).Location, OASIS_vars(x).Form_Desc)
                            End If
                            If Len(Trim(holdICD9gendx)) <= 0 Or Len(Trim(holdICD9gendx2)) <= 0 Or Len(Trim(holdICD9gendx3)) <= 0 Then
                                Build_Error_Collection(OASIS_vars(x).location, x, "M0210 fourth ICD9 code must be blank when M0210 first, second or third ICD9 code is blank", "ERROR", loc_OASIS_error_set, OASIS_vars(x).Location, OASIS_vars(x).Form_Desc)
                            End If
                        End If
                    ElseIf InStr(OASIS_vars(x).fieldname, "M0230") > 0 And InStr(OASIS_vars(x).fieldname, "_ICD") > 0 Then
                        is_icd_field = True
                        ' M0230 starts the chain that the M0240 other-diagnosis codes are compared
                        ' against.
                        holdICD9genM0230 = datastring
                    ElseIf InStr(OASIS_vars(x).fieldname, "M0240") > 0 And InStr(OASIS_vars(x).fieldname, "_ICD") > 0 Then
                        is_icd_field = True

                        ' Each DIAGn code must differ from M0230 and from every earlier M0240
                        ' code, and none of those may be blank. DIAG5 is compared but not stored,
                        ' since no code follows it.
                        If InStr(OASIS_vars(x).fieldname, "DIAG1") > 0 Then
                            If datastring = holdICD9genM0230 Then
                                Build_Error_Collection(OASIS_vars(x).location, x, "M0240 other ICD9 code 1 cannot equal previous ICD9 code", "ERROR", loc_OASIS_error_set, OASIS_vars(x).Location, OASIS_vars(x).Form_Desc)
                            End If
                            If Len(Trim(holdICD9genM0230)) <= 0 Then
                                Build_Error_Collection(OASIS_vars(x).location, x, "M0240 other ICD9 code 1 must be blank when previous ICD9 code is blank", "ERROR", loc_OASIS_error_set, OASIS_vars(x).Location, OASIS_vars(x).Form_Desc)
                            End If
                            FDIAG1 = datastring
                        ElseIf InStr(OASIS_vars(x).fieldname, "DIAG2") > 0 Then
                            If datastring = holdICD9genM0230 Or datastring = FDIAG1 Then
                                Build_Error_Collection(OASIS_vars(x).location, x, "M0240 other ICD9 code 2 cannot equal a previous ICD9 code", "ERROR", loc_OASIS_error_set, OASIS_vars(x).Location, OASIS_vars(x).Form_Desc)
                            End If
                            If Len(Trim(holdICD9genM0230)) <= 0 Or Len(Trim(FDIAG1)) <= 0 Then
                                Build_Error_Collection(OASIS_vars(x).location, x, "M0240 other ICD9 code 2 must be blank when previous ICD9 code is blank", "ERROR", loc_OASIS_error_set, OASIS_vars(x).Location, OASIS_vars(x).Form_Desc)
                            End If
                            FDIAG2 = datastring
                        ElseIf InStr(OASIS_vars(x).fieldname, "DIAG3") > 0 Then
                            If datastring = holdICD9genM0230 Or datastring = FDIAG1 Or datastring = FDIAG2 Then
                                Build_Error_Collection(OASIS_vars(x).location, x, "M0240 other ICD9 code 3 cannot equal a previous ICD9 code", "ERROR", loc_OASIS_error_set, OASIS_vars(x).Location, OASIS_vars(x).Form_Desc)
                            End If
                            If Len(Trim(holdICD9genM0230)) <= 0 Or Len(Trim(FDIAG1)) <= 0 Or Len(Trim(FDIAG2)) <= 0 Then
                                Build_Error_Collection(OASIS_vars(x).location, x, "M0240 other ICD9 code 3 must be blank when previous ICD9 code is blank", "ERROR", loc_OASIS_error_set, OASIS_vars(x).Location, OASIS_vars(x).Form_Desc)
                            End If
                            FDIAG3 = datastring
                        ElseIf InStr(OASIS_vars(x).fieldname, "DIAG4") > 0 Then
                            If datastring = holdICD9genM0230 Or datastring = FDIAG1 Or datastring = FDIAG2 Or datastring = FDIAG3 Then
                                Build_Error_Collection(OASIS_vars(x).location, x, "M0240 other ICD9 code 4 cannot equal a previous ICD9 code", "ERROR", loc_OASIS_error_set, OASIS_vars(x).Location, OASIS_vars(x).Form_Desc)
                            End If
                            If Len(Trim(holdICD9genM0230)) <= 0 Or Len(Trim(FDIAG1)) <= 0 Or Len(Trim(FDIAG2)) <= 0 Or Len(Trim(FDIAG3)) <= 0 Then
                                Build_Error_Collection(OASIS_vars(x).location, x, "M0240 other ICD9 code 4 must be blank when previous ICD9 code is blank", "ERROR", loc_OASIS_error_set, OASIS_vars(x).Location, OASIS_vars(x).Form_Desc)
                            End If
                            FDIAG4 = datastring
                        ElseIf InStr(OASIS_vars(x).fieldname, "DIAG5") > 0 Then
                            If datastring = holdICD9genM0230 Or datastring = FDIAG1 Or datastring = FDIAG2 Or datastring = FDIAG3 Or datastring = FDIAG4 Then
                                Build_Error_Collection(OASIS_vars(x).location, x, "M0240 other ICD9 code 5 cannot equal a previous ICD9 code", "ERROR", loc_OASIS_error_set, OASIS_vars(x).Location, OASIS_vars(x).Form_Desc)
                            End If
                            If Len(Trim(holdICD9genM0230)) <= 0 Or Len(Trim(FDIAG1)) <= 0 Or Len(Trim(FDIAG2)) <= 0 Or Len(Trim(FDIAG3)) <= 0 Or Len(Trim(FDIAG4)) <= 0 Then
                                Build_Error_Collection(OASIS_vars(x).location, x, "M0240 other ICD9 code 5 must be blank when previous ICD9 code is blank", "ERROR", loc_OASIS_error_set, OASIS_vars(x).Location, OASIS_vars(x).Form_Desc)
                            End If
                        End If
                    Else
                        ' Non-ICD fields clear the flag so the format checks below run only for
                        ' ICD fields.
                        is_icd_field = False
                    End If

                    If is_icd_field Then

                        ' A code's layout is: position 1 a space, positions 2 to 4 digits,
                        ' position 5 a decimal point, positions 6 and 7 a digit or space, and
                        ' position 7 blank when position 6 is blank. " 250.01" and " 250.  " pass,
                        ' while " 250. 1" fails the last rule.
                        If Len(Trim(Mid(datastring, 1, 1))) > 0 Then
                            Build_Error_Collection(OASIS_vars(x).location, x, "First position of ICD9 code must be a space", "ERROR", loc_OASIS_error_set, OASIS_vars(x).Location, OASIS_vars(x).Form_Desc)
                        End If
                        If InStr(",0,1,2,3,4,5,6,7,8,9,", "," & Mid(datastring, 2, 1) & ",") <= 0 Then
                            Build_Error_Collection(OASIS_vars(x).location, x, "Second position of ICD9 code must be 0 - 9", "ERROR", loc_OASIS_error_set, OASIS_vars(x).Location, OASIS_vars(x).Form_Desc)
                        End If
                        If InStr(",0,1,2,3,4,5,6,7,8,9,", "," & Mid(datastring, 3, 1) & ",") <= 0 Then
                            Build_Error_Collection(OASIS_vars(x).location, x, "Third position of ICD9 code must be 0 - 9", "ERROR", loc_OASIS_error_set, OASIS_vars(x).Location, OASIS_vars(x).Form_Desc)
                        End If
                        If InStr(",0,1,2,3,4,5,6,7,8,9,", "," & Mid(datastring, 4, 1) & ",") <= 0 Then
                            Build_Error_Collection(OASIS_vars(x).location, x, "Fourth position of ICD9 code must be 0 - 9", "ERROR", loc_OASIS_error_set, OASIS_vars(x).Location, OASIS_vars(x).Form_Desc)
                        End If

                        ' The decimal point is required once the code reaches four characters, and
                        ' its absence is FATAL.
                        If Len(datastring) >= 4 Then
                            If Not Mid(datastring, 5, 1) = "." Then
                                Build_Error_Collection(OASIS_vars(x).location, x, "Fifth position of ICD9 code must be a decimal point", "FATAL", loc_OASIS_error_set, OASIS_vars(x).Location, OASIS_vars(x).Form_Desc)
                            End If
                        End If

                        ' The ",," at the end of the list lets a missing position, for which Mid
                        ' returns an empty string, match as ",,".
                        If InStr(",0,1,2,3,4,5,6,7,8,9, ,,", "," & Mid(datastring, 6, 1) & ",") <= 0 Then
                            Build_Error_Collection(OASIS_vars(x).location, x, "Sixth position of ICD9 code must be 0 - 9 or space", "ERROR", loc_OASIS_error_set, OASIS_vars(x).Location, OASIS_vars(x).Form_Desc)
                        End If
                        If InStr(",0,1,2,3,4,5,6,7,8,9, ,,", "," & Mid(datastring, 7, 1) & ",") <= 0 Then
                            Build_Error_Collection(OASIS_vars(x).location, x, "Seventh position of ICD9 code must be 0 - 9 or space", "ERROR", loc_OASIS_error_set, OASIS_vars(x).Location, OASIS_vars(x).Form_Desc)
                        End If
                        If Len(Trim(Mid(datastring, 6, 1))) <= 0 And Len(Trim(Mid(datastring, 7, 1))) > 0 Then
                            Build_Error_Collection(OASIS_vars(x).location, x, "Seventh position of ICD9 code must be space when sixth position is space", "ERROR", loc_OASIS_error_set, OASIS_vars(x).Location, OASIS_vars(x).Form_Desc)
                        End If

                        ' Strips the leading space and the point to form the lookup key: " 250.01"
                        ' gives "25001" and " 250.  " gives "250".
                        holdICD9gen = Trim(Trim(Mid(datastring, 1, 4)) & Trim(Mid(datastring, 6, 2)))

                        ' An unknown code is only a warning, and single quotes are doubled for the
                        ' SQL text.
                        If icd9mdbcheck Then
                            rsOASIStable = Transaction.OpenRecordset("select * from icd9diag where code = '" & Replace(holdICD9gen, "'", "''") & "'", ICD9Conn)
                            If rsOASIStable.Tables("BASE").Rows.Count = 0 Then
                                Build_Error_Collection(OASIS_vars(x).location, x, datastring & " is not a valid ICD-9-CM diagnosis code", "WARNING", loc_OASIS_error_set, OASIS_vars(x).Location, OASIS_vars(x).Form_Desc)
                            End If
                            rsOASIStable.Dispose()
                        End If
                    End If

                    'ADD UP THE CHECKLIST'S VALUES.
                    If OASIS_vars(x).edittype = 2 Then
                        ' Checklist items (edittype 2) add their "0"/"1" to checkliststring in loop
                        ' order. ChecklistCnt = 1 marks the last item, where the whole list is
                        ' judged and checkliststring is cleared for the next checklist. Blank or
                        ' skipped items never reach this point, so they add nothing.
                        checkliststring = checkliststring & datastring
                        'CHECK THE OTHER VALUES AFTER THE LAST FIELD IN THE ENTIRE CHECKLIST.
                        If OASIS_vars(x).ChecklistCnt = 1 Then
                            'IF THE CHECKCLEAR ROUTINE IS CONTAINED IN THE TAG, THEN
                            'COMPARE EACH CHECKBOX FOR THE CHECKLIST FOR CONDITION RULES.
                            If InStr(UCase(OASIS_vars(x).Tag), "CHECKCLEAR") <= 0 Then
                                ' Without a CHECKCLEAR tag, only the last item clears the others;
                                ' a four-item list gets the mask "0001".
                                checkclearmask = StrDup(Len(checkliststring) - 1, "0") & "1"
                            Else
                                'FIND THE LOCATION OF THE CHECKCLEAR LIST
                                vb_inst_position = InStr(UCase(Trim(OASIS_vars(x).Tag)), "CHECKCLEAR:") + 11
                                ' The mask is the text after "CHECKCLEAR:" (11 characters) up to
                                ' the next semicolon, so a Tag of "CHECKCLEAR:100001;" yields the
                                ' mask "100001".
                                vb_end_position = InStr(vb_inst_position, UCase(Trim(OASIS_vars(x).Tag)), ";")
                                checkclearmask = Mid(OASIS_vars(x).Tag, vb_inst_position, vb_end_position - vb_inst_position)
                            End If

                            ' When nothing is checked, the error goes on the list's first item, x
                            ' - (length - 1), unless the last item was a blank box forced to 0
                            ' above.
                            If InStr(checkliststring, "1") <= 0 Then
                                If Not loc_NO_CONT_DSCHRG_ERR Then
                                    Build_Error_Collection(OASIS_vars(x - (Len(checkliststring) - 1)).location, x - (Len(checkliststring) - 1), "No options in the checklist were selected", "ERROR", loc_OASIS_error_set, OASIS_vars(x - (Len(checkliststring) - 1)).Location, OASIS_vars(x - (Len(checkliststring) - 1)).FieldTitle)
                                End If
                            Else
                                ' For each clearing item that is checked, that item is blanked in
                                ' a copy, and any 1 left means another item is checked too. With
                                ' answers "0101" and mask "0001", item 4 is checked, the copy is
                                ' "0100", and item 4 is reported.
                                For b = 1 To Len(checkclearmask)
                                    'IF THIS CHECKBOX IS CHECKED AND MUST CLEAR THE OTHERS, THEN NO OTHER
                                    'CHECKBOX IN THE CHECKLIST MAY BE CHECKED.
                                    If Mid(checkliststring, b, 1) = "1" And Mid(checkclearmask, b, 1) = "1" Then
                                        ' Works on a copy so checkliststring keeps the real
                                        ' answers for the later values of b.
                                        checklistcopy = checkliststring
                                        Mid(checklistcopy, b, 1) = "0"
                                        If InStr(checklistcopy, "1") > 0 Then
                                            ' Item b of a checklist that ends at index x sits at x
                                            ' - Len(checkliststring) + b. For a six-item list ending
                                            ' at x = 20, item 1 is 15 and item 6 is 20. This only
                                            ' holds while every item of the checklist has added
                                            ' one character to checkliststring.
                                            Build_Error_Collection(OASIS_vars(x - Len(checkliststring) + b).location, x - Len(checkliststring) + b, "Value is checked so all other values in checklist should be cleared but are not", "FATAL", loc_OASIS_error_set, OASIS_vars(x - Len(checkliststring) + b).Location, OASIS_vars(x - Len(checkliststring) + b).Form_Desc)
                                        End If
                                    End If
                                Next b
                            End If

                            ' After the M0150 payment checklist, the second item (Medicare FFS)
                            ' needs an M0063 number and the fourth (Medicaid FFS) needs an M0065
                            ' number; an NA box of 1 for either is reported.
                            If InStr(OASIS_vars(x).fieldname, "M0150") > 0 Then

                                'MEDICARE FFS NEEDS A MEDICARE NUMBER.
                                If Mid(checkliststring, 2, 1) = "1" Then
                                    If OASIS_vars("M0063_MEDICARE_NA").Data = "1" Then
                                        Build_Error_Collection("M0150_CPAY", -1, "Since no M0063 Medicare Number was provided, Medicare FFS cannot be selected for M0150 current payment source", "ERROR", loc_OASIS_error_set, "M0063_MEDICARE_NUM" & " & " & "M0150_CPAY_MCARE_FFS")
                                    End If
                                End If

                                'MEDICAID FFS NEEDS A MEDICAID NUMBER.
                                If Mid(checkliststring, 4, 1) = "1" Then
                                    If OASIS_vars("M0065_MEDICAID_NA").Data = "1" Then
                                        Build_Error_Collection("M0150_CPAY", -1, "Since no M0065 Medicaid Number was provided, Medicaid FFS cannot be selected for M0150 current payment source", "ERROR", loc_OASIS_error_set, "M0065_MEDICAID_NUM" & " & " & "M0150_CPAY_MCAID_FFS")
                                    End If
                                End If

                            End If

                            'RESET CHECKLISTSTRING
                            checkliststring = Nothing

                        End If
                    End If 'ADD TOGETHER THE CHECKLIST'S VALUES.
                End If 'SKIP ME
            End If 'DATA STRING
' GoTo nextfield lands here to skip the rest of a field's checks.
nextfield:
        Next x

        ' Cross-field date checks on the dates kept during the loop; the last argument to
        ' DateCheck names the comparison it applies.
        If assess_reason = "01" Or assess_reason = "02" Then

            DateCheck("M0030_START_CARE_DT", "M0090_INFO_COMPLETED_DT", holdm0030, holdM0090date, loc_OASIS_error_set, "DAYDIFF5")

            DateCheck("M0180_INP_DISCHARGE_DT", "M0030_START_CARE_DT", holddisdt, holdm0030, loc_OASIS_error_set, "DAYDIFF14")

        ElseIf assess_reason = "03" Then             'RESUMPTION ELSE NOTHING AT ALL.

        ElseIf assess_reason = "04" Then
            'RECERTIFICATION WINDOW CHECK

            If AcrossAssessments And Not Trim(holdM0090date) = vbNullString And Not Trim(holdm0030) = vbNullString And MoreAssessments Then
                ' Runs only with AcrossAssessments, both M0090 and M0030 known, and a module
                ' connection. Get_Assessment_Number supplies the n used in the window arithmetic
                ' below, and 0 means no number was found.
                assessmentnumber = Get_Assessment_Number(currentpatient, holdM0090date, OASIS_vars("HHA_AGENCY_ID").Data, holdm0030, assess_reason, importing, ModuleDataConn, CurrentQID)

                If Not assessmentnumber = 0 Then
                    ' The window ends 2 × n months after the start of care, minus one day, and
                    ' opens 4 days earlier. For SOC 01/10/2000 and n = 1, the end is 03/09/2000
                    ' and recert_days is 60. M0090 must then fall on day 56 to 60, which is
                    ' 03/05/2000 to 03/09/2000.
                    recert_end_dt = DateAdd("m", assessmentnumber * 2, holdm0030)
                    recert_end_dt = DateAdd("d", -1, recert_end_dt)
                    ' DateDiff in days plus one counts both ends, so the start-of-care day is day
                    ' 1; the vbSunday argument has no effect on a day count.
                    recert_days = DateDiff("d", holdm0030, recert_end_dt, vbSunday) + 1
                    ' M0090's day number is compared with the window's last day, recert_days, and
                    ' its first day, recert_days - 4; falling outside either is a warning.
                    If DateDiff("d", holdm0030, holdM0090date, vbSunday) + 1 < recert_days - 4 Then
                        Build_Error_Collection("M0090_INFO_COMPLETED_DT", -1, "M0090_INFO_COMPLETED_DT (" & holdM0090date & ") is not within the recertification window (" & DateAdd("d", -4, recert_end_dt) & " to " & recert_end_dt & ")", "WARNING", loc_OASIS_error_set)
                    ElseIf DateDiff("d", holdm0030, holdM0090date, vbSunday) + 1 > recert_days Then
                        Build_Error_Collection("M0090_INFO_COMPLETED_DT", -1, "M0090_INFO_COMPLETED_DT (" & holdM0090date & ") is not within the recertification window (" & DateAdd("d", -4, recert_end_dt) & " to " & recert_end_dt & ")", "WARNING", loc_OASIS_error_set)
                    End If
                Else
                    ' A zero assessment number is FATAL because the window cannot be placed.
                    Build_Error_Collection("M0090_INFO_COMPLETED_DT", -1, "The recertification date window could not be determined.  Please see your system administrator." & "  '" & datastring & "'", "FATAL", loc_OASIS_error_set)
                End If

            End If
        ElseIf assess_reason = "06" Or assess_reason = "07" Or assess_reason = "08" Or assess_reason = "09" Or assess_reason = "10" Then

            ' For discharge-type reasons 06 to 10, the last home visit, discharge date, completion
            ' date and lock date are compared with ">".
            DateCheck("M0903_LAST_HOME_VISIT", "M0906_DC_TRAN_DTH_DT", holdM0903, holdM0906, loc_OASIS_error_set, ">")

            DateCheck("M0903_LAST_HOME_VISIT", "M0090_INFO_COMPLETED_DT", holdM0903, holdM0090date, loc_OASIS_error_set, ">")
            DateCheck("M0903_LAST_HOME_VISIT", "LOCK_DATE", holdM0903, lockdate, loc_OASIS_error_set, ">")
            DateCheck("M0906_DC_TRAN_DTH_DT", "M0090_INFO_COMPLETED_DT", holdM0906, holdM0090date, loc_OASIS_error_set, ">")
            DateCheck("M0906_DC_TRAN_DTH_DT", "LOCK_DATE", holdM0906, lockdate, loc_OASIS_error_set, ">")

            If assess_reason = "09" Then
                ' Reason 09 adds a DAYDIFF2 check between M0906 and M0090.
                DateCheck("M0906_DC_TRAN_DTH_DT", "M0090_INFO_COMPLETED_DT", holdM0906, holdM0090date, loc_OASIS_error_set, "DAYDIFF2")
            End If

        End If

        ' These checks run for every reason: the birthdate against each later date, then the start
        ' of care against later dates. A hold variable the loop left empty is passed as empty.
        DateCheck("M0066_PAT_BIRTH_DT", "M0030_START_CARE_DT", holddobdt, holdm0030, loc_OASIS_error_set, ">")
        DateCheck("M0066_PAT_BIRTH_DT", "M0180_INP_DISCHARGE_DT", holddobdt, holddisdt, loc_OASIS_error_set, ">")
        DateCheck("M0066_PAT_BIRTH_DT", "M0903_LAST_HOME_VISIT", holddobdt, holdM0903, loc_OASIS_error_set, ">")

        DateCheck("M0066_PAT_BIRTH_DT", "LOCK_DATE", holddobdt, lockdate, loc_OASIS_error_set, ">")

        DateCheck("M0066_PAT_BIRTH_DT", "M0032_ROC_DT", holddobdt, holdM0032, loc_OASIS_error_set, ">")

        DateCheck("M0066_PAT_BIRTH_DT", "M0906_DC_TRAN_DTH_DT", holddobdt, holdM0906, loc_OASIS_error_set, ">")

        DateCheck("M0066_PAT_BIRTH_DT", "M0090_INFO_COMPLETED_DT", holddobdt, holdM0090date, loc_OASIS_error_set, ">")
        DateCheck("M0030_START_CARE_DT", "M0903_LAST_HOME_VISIT", holdm0030, holdM0903, loc_OASIS_error_set, ">")

        DateCheck("M0030_START_CARE_DT", "M0906_DC_TRAN_DTH_DT", holdm0030, holdM0906, loc_OASIS_error_set, ">")
        DateCheck("M0030_START_CARE_DT", "M0032_ROC_DT", holdm0030, holdM0032, loc_OASIS_error_set, ">")
        DateCheck("M0030_START_CARE_DT", "M0090_INFO_COMPLETED_DT", holdm0030, holdM0090date, loc_OASIS_error_set, ">")
        DateCheck("M0030_START_CARE_DT", "LOCK_DATE", holdm0030, lockdate, loc_OASIS_error_set, ">")


        ' M0180 is compared with M0030 only when the raw M0032_ROC_DT field is blank, while the
        ' M0180 check against M0032 follows in every case.
        If Trim(OASIS_vars("M0032_ROC_DT").Data) = vbNullString Then
            DateCheck("M0180_INP_DISCHARGE_DT", "M0030_START_CARE_DT", holddisdt, holdm0030, loc_OASIS_error_set, ">")
        End If

        DateCheck("M0180_INP_DISCHARGE_DT", "M0032_ROC_DT", holddisdt, holdM0032, loc_OASIS_error_set, ">")
        DateCheck("M0180_INP_DISCHARGE_DT", "M0090_INFO_COMPLETED_DT", holddisdt, holdM0090date, loc_OASIS_error_set, ">")

        DateCheck("M0180_INP_DISCHARGE_DT", "LOCK_DATE", holddisdt, lockdate, loc_OASIS_error_set, ">")

        DateCheck("M0032_ROC_DT", "M0090_INFO_COMPLETED_DT", holdM0032, holdM0090date, loc_OASIS_error_set, ">")
        DateCheck("M0032_ROC_DT", "M0903_LAST_HOME_VISIT", holdM0032, holdM0903, loc_OASIS_error_set, ">")
        DateCheck("M0032_ROC_DT", "M0906_DC_TRAN_DTH_DT", holdM0032, holdM0906, loc_OASIS_error_set, ">")
        DateCheck("M0032_ROC_DT", "LOCK_DATE", holdM0032, lockdate, loc_OASIS_error_set, ">")

        DateCheck("M0090_INFO_COMPLETED_DT", "LOCK_DATE", holdM0090date, lockdate, loc_OASIS_error_set, ">")

        ' Compares the fixed layout end date 09/30/2000 with M0090 using "<", alongside the FATAL
        ' range test at the top.
        DateCheck("1.04 SPEC DATE", "M0090_INFO_COMPLETED_DT", "09/30/2000", holdM0090date, loc_OASIS_error_set, "<")

        ' Resumption (reason 03) adds DAYDIFF2 between M0032 and M0090, and DAYDIFF14 between
        ' M0180 and M0032 below.
        If assess_reason = "03" Then

            DateCheck("M0032_ROC_DT", "M0090_INFO_COMPLETED_DT", holdM0032, holdM0090date, loc_OASIS_error_set, "DAYDIFF2")

        End If

        If assess_reason = "03" Then

            DateCheck("M0180_INP_DISCHARGE_DT", "M0032_ROC_DT", holddisdt, holdM0032, loc_OASIS_error_set, "DAYDIFF14")

        End If

        ' For an original record (CORRECTION_NUM 00), M0090 is tested with DAYDIFF7 against the
        ' lock date when that is a full 10-character mm/dd/yyyy value, and otherwise against
        ' today; corrections skip this test.
        If (Len(Trim(lockdate)) = 10 And OASIS_vars("CORRECTION_NUM").Data = "00") Then
            DateCheck("M0090_INFO_COMPLETED_DT", "LOCK_DATE", holdM0090date, lockdate, loc_OASIS_error_set, "DAYDIFF7")
        ElseIf OASIS_vars("CORRECTION_NUM").Data = "00" Then
            DateCheck("M0090_INFO_COMPLETED_DT", "TODAY", holdM0090date, Format(Now, "MM/dd/yyyy"), loc_OASIS_error_set, "DAYDIFF7")
        End If

        ' The effective date depends on the reason: M0030 for 01 and 02, M0032 for 03, M0090 for
        ' 04 and 05, and M0906 for all others, including an invalid reason. A date before
        ' 07/19/1999 is a warning, and an empty date is not tested.
        holdeffectivedt = "07/19/1999"
        If assess_reason = "01" Or assess_reason = "02" Then
            If Not holdm0030 = vbNullString Then
                If DateValue(holdm0030) < DateValue(holdeffectivedt) Then
                    Build_Error_Collection("EFFECTIVE_DT", -1, "The State System may not accept an assessment with effective date prior to July 19, 1999.", "WARNING", loc_OASIS_error_set)
                End If
            End If

        ElseIf assess_reason = "03" Then
            If Not holdM0032 = vbNullString Then
                If DateValue(holdM0032) < DateValue(holdeffectivedt) Then
                    Build_Error_Collection("EFFECTIVE_DT", -1, "The State System may not accept an assessment with effective date prior to July 19, 1999.", "WARNING", loc_OASIS_error_set)
                End If
            End If

        ElseIf assess_reason = "04" Or assess_reason = "05" Then
            If Not holdM0090date = vbNullString Then
                If DateValue(holdM0090date) < DateValue(holdeffectivedt) Then
                    Build_Error_Collection("EFFECTIVE_DT", -1, "The State System may not accept an assessment with effective date prior to July 19, 1999.", "WARNING", loc_OASIS_error_set)
                End If
            End If

        Else
            If Not holdM0906 = vbNullString Then
                If DateValue(holdM0906) < DateValue(holdeffectivedt) Then
                    Build_Error_Collection("EFFECTIVE_DT", -1, "The State System may not accept an assessment with effective date prior to July 19, 1999.", "WARNING", loc_OASIS_error_set)
                End If
            End If

        End If

        ' Duplicate-patient checks run only for correction reason 2 with a module connection. Each
        ' query excludes currentpatient through fu_resid and doubles single quotes in the values.
        If CorrectionReason = "2" And MoreAssessments Then

            '*************************************************************
            'SSN CHECK
            If Not Trim(OASIS_vars("M0064_SSN").Data) = vbNullString Then
                'DOES SSN EXIST FOR ANY PATIENT EXCEPT ITS OWN.
                rsOASIS = Transaction.OpenRecordset("select * from residents where m0064_ssn='" & Replace(OASIS_vars("M0064_SSN").Data, "'", "''") & "' and fu_resid <> '" & Replace(currentpatient, "'", "''") & "'", ModuleDataConn)

                ' The SSN is looked up in both the residents and hha tables, and a hit in either
                ' is reported, so a duplicate in both tables gives two errors.
                If rsOASIS.Tables("BASE").Rows.Count > 0 Then
                    Build_Error_Collection("M0064_SSN", -1, "The M0064_SSN value is already assigned to another patient", "ERROR", loc_OASIS_error_set)
                End If
                rsOASIS.Dispose()

                'DOES SSN EXIST FOR ANY PATIENT EXCEPT ITS OWN.
                rsOASIS = Transaction.OpenRecordset("select * from hha where m0064_ssn='" & Replace(OASIS_vars("M0064_SSN").Data, "'", "''") & "' and fu_resid <> '" & Replace(currentpatient, "'", "''") & "'", ModuleDataConn)

                If rsOASIS.Tables("BASE").Rows.Count > 0 Then
                    Build_Error_Collection("M0064_SSN", -1, "The M0064_SSN value is already assigned to another patient", "ERROR", loc_OASIS_error_set)
                End If
                rsOASIS.Dispose()
            End If

            'NAME, DOB & GENDER CHECK - IS A PATIENT WITH THE SAME CHARACTERISTICS ALREADY ENTERED
            rsOASIS = Transaction.OpenRecordset("select * from residents where m0040_pat_fname" & IIf(Trim(OASIS_vars("M0040_PAT_FNAME").Data) = vbNullString, " is Null", "='" & Replace(Trim(OASIS_vars("M0040_PAT_FNAME").Data), "'", "''") & "'") & " and m0066_pat_birth_dt='" & Replace(Trim(holddobdt), "'", "''") & "' and m0040_pat_lname='" & Replace(Trim(OASIS_vars("M0040_PAT_LNAME").Data), "'", "''") & "' and m0069_pat_gender='" & Replace(Trim(OASIS_vars("M0069_PAT_GENDER").Data), "'", "''") & "' and fu_resid <> '" & Replace(currentpatient, "'", "''") & "'", ModuleDataConn)
            ' Matches first name, last name, gender and birthdate, and a blank first name matches
            ' "is Null" rows. holddobdt is in mm/dd/yyyy form, or empty when the birthdate was
            ' invalid.
            If rsOASIS.Tables("BASE").Rows.Count > 0 Then
                Build_Error_Collection("DUPLICATE", -1, "The patient identification fields (first name, last name, gender, DOB) have already been assigned to another patient", "ERROR", loc_OASIS_error_set)
            End If
            rsOASIS.Dispose()

            ' The same match is run against the hha table.
            rsOASIS = Transaction.OpenRecordset("select * from hha where m0040_pat_fname" & IIf(Trim(OASIS_vars("M0040_PAT_FNAME").Data) = vbNullString, " is Null", "='" & Replace(Trim(OASIS_vars("M0040_PAT_FNAME").Data), "'", "''") & "'") & " and m0066_pat_birth_dt='" & Replace(Trim(holddobdt), "'", "''") & "' and m0040_pat_lname='" & Replace(Trim(OASIS_vars("M0040_PAT_LNAME").Data), "'", "''") & "' and m0069_pat_gender='" & Replace(Trim(OASIS_vars("M0069_PAT_GENDER").Data), "'", "''") & "' and fu_resid <> '" & Replace(currentpatient, "'", "''") & "'", ModuleDataConn)
            If rsOASIS.Tables("BASE").Rows.Count > 0 Then
                Build_Error_Collection("DUPLICATE", -1, "The patient identification fields (first name, last name, gender, DOB) have already been assigned to another patient", "ERROR", loc_OASIS_error_set)
            End If
            rsOASIS.Dispose()


        End If


        ' Leaves before the handler when every check has completed.
        Exit Sub

' Reached on any runtime error: shows a message box, adds a FATAL entry to the collection, and
' disposes rsOASIS if one was opened.
Err_Routine:

        MsgBox("An error occurred in Errorcheck_104_OASIS.  Please see your system administrator." & Chr(13) & Chr(13) & "Error is:  " & Err.Description, MsgBoxStyle.Critical)
        Build_Error_Collection("FATAL", -1, "An error occurred in Errorcheck_104_OASIS.", "FATAL", loc_OASIS_error_set)
        If rsOASIS IsNot Nothing Then rsOASIS.Dispose()

    End Sub

End Module
