' Validates one fixed-width OASIS assessment record and adds each problem it finds to
' loc_OASIS_error_set through Build_Error_Collection, tagged FATAL, ERROR or WARNING. The string
' is first parsed into OASIS_vars, and whole-record checks run next: the M0090 date window for the
' layout version, record length, terminator bytes and the reason code. Initialize_130_Skips then
' marks the fields this reason skips. A pre-pass collects the M0175 flag, and the main loop checks
' each field in index order. As it goes, the loop saves dates, ICD codes, checklist characters and
' caregiver answers in locals that later fields, the closing date and window checks and the
' duplicate-patient searches read. A runtime error ends the run with one FATAL entry.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic

Partial Module basOASISValidate

    ''' <summary>
    ''' Nothing is returned; every finding is appended to loc_OASIS_error_set. OASIS_vars is filled
    ''' here from locdatastring and passed ByRef, so the caller gets the parsed fields back.
    ''' AcrossAssessments enables the recertification window, importing enables the layout-version
    ''' check and is passed to Get_Assessment_Number, and icd9mdbcheck enables ICD lookups through
    ''' ICD9Conn. ExcludeM0160 suppresses M0160 blank and extra-data errors, IgnoreExtraData
    ''' suppresses "should be blank" errors, and CorrectionReason "2" turns on the duplicate-patient
    ''' searches through ModuleDataConn.
    ''' </summary>
    Public Sub Errorcheck_110_OASIS(ByVal locdatastring As String, ByRef loc_OASIS_error_set As Microsoft.VisualBasic.Collection, ByVal AcrossAssessments As Boolean, ByVal importing As Boolean, ByVal currentpatient As String, ByVal locversion_cd1 As String, ByVal locversion_cd2 As String, ByVal icd9mdbcheck As Boolean, ByVal dataentry_mode As Boolean, ByVal ExcludeM0160 As Boolean, ByRef OASIS_vars As Microsoft.VisualBasic.Collection, ByVal ProcessExtract As Boolean, ByVal IgnoreExtraData As Boolean, ByVal ICD9Conn As String, ByVal ModuleDataConn As String, ByVal CorrectionReason As String, ByVal CurrentQID As String)
        ' Error checks OASIS data from the client

        Dim rstmp, rsresident As System.Data.DataSet

        Dim intx As Integer
        ' Serves two purposes: first it records whether M0100 is malformed, then it is reset for
        ' every field and marks an NA or unknown flag whose paired value is filled in, so that
        ' flag must read "0".
        Dim errorcolumn As Boolean
        ' Set when a blank M0150, M0220, M0290, M0350 or M0380 companion box has just been
        ' replaced by "0". It is cleared for each field and later suppresses the empty-checklist
        ' error for that field only.
        Dim DefaultedToZero As Boolean
        ' True only when a module data connection string was supplied. It gates the
        ' recertification window lookup and the duplicate-patient queries.
        Dim ProcessDataConn As Boolean

        ' Scratch copy of CheckList used to test whether any other option stays checked once one
        ' exclusive option is cleared.
        Dim tmpstring As String
        Dim locstartdate As String

        Dim asmt_reason, tempmo As String
        Dim tempdas, tempyr As String
        Dim locdob, holdM0175 As String
        Dim lockdate As String
        Dim dateofdisch As String
        Dim tempm0032rocdate As String

        Dim tmpx As String
        ' Accumulates one character per checklist item while a checklist is being read. It is
        ' evaluated and emptied when the item with ChecklistCnt 1 is reached.
        Dim CheckList As String
        ' Mask of exclusive options for the current checklist, one character per item, where "1"
        ' marks an option that must stand alone.
        Dim CheckClear As String
        Dim AllowedValues As String = Nothing
        Dim IsICDField As Boolean
        Dim ICD9 As String
        ' These hold M0190 and M0210 codes already seen, so later codes in the same group can be
        ' compared with them. ICD1 holds the first M0190 code. ICD2, ICD3 and ICD4 hold the first,
        ' second and third M0210 codes, one position behind their names.
        Dim ICD1, ICD2, ICD3, ICD4 As String
        ' SepFldsICD1 holds the M0230 code, and SepFldsICD2 to SepFldsICD5 hold M0240 DIAG1 to
        ' DIAG4. Each later M0240 code is compared against all of them.
        Dim SepFldsICD1, SepFldsICD2, SepFldsICD3, SepFldsICD4, SepFldsICD5 As String
        Dim M0540BowelIncon As String
        Dim AssistPersonHH As String
        Dim PrimCaregiver As String
        Dim x2 As Integer
        Dim intx2 As Integer

        ' Position in the field Tag just after "CHECKCLEAR:", where the exclusive-option mask
        ' begins.
        Dim placemarker As Integer
        Dim HomeVisitDate As String
        Dim dischdate As String
        Dim InfoCompletedDate As String
        Dim InfoCompletedDt As String
        Dim LocDateOASISEffective As String

        Dim ResponseVal As String = Nothing

        ' Each string starts as Nothing, which VB compares equal to an empty string. A date, code
        ' or answer the loop never captures therefore reads as blank in the later checks.
        locdob = Nothing
        asmt_reason = Nothing
        locstartdate = Nothing
        tempm0032rocdate = Nothing
        M0540BowelIncon = Nothing

        tmpstring = Nothing
        ICD9 = Nothing
        ICD1 = Nothing
        ICD2 = Nothing
        ICD3 = Nothing
        ICD4 = Nothing
        SepFldsICD1 = Nothing
        SepFldsICD2 = Nothing
        SepFldsICD3 = Nothing
        SepFldsICD4 = Nothing
        SepFldsICD5 = Nothing
        AssistPersonHH = Nothing
        PrimCaregiver = Nothing
        tempmo = Nothing
        tempdas = Nothing
        tempyr = Nothing
        HomeVisitDate = Nothing
        dischdate = Nothing
        InfoCompletedDate = Nothing
        InfoCompletedDt = Nothing
        CheckList = Nothing
        holdM0175 = Nothing
        lockdate = Nothing
        dateofdisch = Nothing
        LocDateOASISEffective = Nothing
        CheckClear = Nothing
        tmpx = Nothing

        ' The GoTo on the next line replaces Resume Next, so any runtime error from here on jumps
        ' to the handler at the end of the sub.
        On Error Resume Next
        On Error GoTo Errorcheck_110_OASIS_Err

        ' A non-empty string is not equal to Nothing, so an empty connection string leaves
        ' ProcessDataConn False and the database steps are skipped.
        If ModuleDataConn <> Nothing Then
            ProcessDataConn = True
        End If

        '********************************************************
        ' Build a collection from the data string
        Build_OASIS_Rset_Data_From_String(locdatastring, OASIS_vars)
        '********************************************************
        asmt_reason = Trim(OASIS_vars("M0100_ASSMT_REASON").Data)
        ' M0090 arrives as yyyymmdd. Reading it here lets the layout-version window be checked
        ' before the field loop runs.
        InfoCompletedDt = Trim(OASIS_vars("M0090_INFO_COMPLETED_DT").Data)

        ' Rearranges yyyymmdd into mm/dd/yyyy, so "20030215" becomes "02/15/2003". A blank field
        ' gives "//", which the test below excludes before IsDate runs.
        InfoCompletedDt = Mid$(InfoCompletedDt, 5, 2) & "/" & Mid$(InfoCompletedDt, 7, 2) & "/" & Mid$(InfoCompletedDt, 1, 4)

        ' The M0090 window follows the layout version the caller passes.
        Dim WindowStart As String
        ' First date on which the version is no longer accepted; the accepted range ends the day
        ' before it.
        Dim WindowAfter As String
        ' Strips the first character of the version code for messages, so "01.40" is shown as
        ' "1.40". The Case Else branch overrides it with "1.20".
        Dim WindowName As String = Mid(locversion_cd2, 2)
        Select Case locversion_cd2
            Case "01.30"
                WindowStart = "12/16/2002"
                WindowAfter = "10/01/2003"
            Case "01.40"
                WindowStart = "10/01/2003"
                WindowAfter = "12/27/2007"
            Case "01.50"
                WindowStart = "06/21/2006"
                WindowAfter = "01/01/2008"
            Case "01.60"
                WindowStart = "01/01/2008"
                WindowAfter = "01/01/2010"
            Case Else
                ' 1.10 and 1.20 share one window.
                WindowStart = "09/01/2000"
                WindowAfter = "10/01/2003"
                WindowName = "1.20"
        End Select

        ' Example: with layout "01.40", M0090 "01/15/2008" and reason "02", the date is after
        ' 12/15/2002, so only the M0100 error is raised even though 01/15/2008 is past the window
        ' end of 12/27/2007.
        If Trim(InfoCompletedDt) <> "//" And IsDate(InfoCompletedDt) Then
            ' Only the first matching rule reports. A date after the window on a reason 02 or 10
            ' assessment gets only the reason error.
            If CDate(InfoCompletedDt) < CDate(WindowStart) Then
                Build_Error_Collection("M0090_INFO_COMPLETED_DT", -1, "The M0090_INFO_COMPLETED_DT date must be on or after " & WindowStart & " for a " & WindowName & " assessment.", "FATAL", loc_OASIS_error_set)
            ElseIf CDate(InfoCompletedDt) > CDate("12/15/2002") And (asmt_reason = "02" Or asmt_reason = "10") Then
                Build_Error_Collection("M0100_ASSMT_REASON", -1, "Assessment types 02 and 10 are no longer accepted after 12/15/2002.", "FATAL", loc_OASIS_error_set)
            ElseIf CDate(InfoCompletedDt) >= CDate(WindowAfter) Then
                Build_Error_Collection("M0090_INFO_COMPLETED_DT", -1, "The M0090_INFO_COMPLETED_DT date must be before " & WindowAfter & " for a " & WindowName & " assessment.", "FATAL", loc_OASIS_error_set)
            End If
        End If

        ' The record must match OASISSTRINGLENGTH_CRLF exactly, including its trailing carriage
        ' return and line feed. A wrong length is reported but checking continues with whatever
        ' the parser produced.
        If Len(locdatastring) <> OASISSTRINGLENGTH_CRLF Then
            Build_Error_Collection("OASIS_STRING", -1, "The OASIS data string is not " & Trim(Str(OASISSTRINGLENGTH_CRLF)) & " bytes in length.", "FATAL", loc_OASIS_error_set)
        End If
        ' DATA_END, CRG_RTN and LN_FD are read directly from the raw string at the position and
        ' length the parser recorded, not from the trimmed Data, so the exact terminator
        ' characters are checked.
        If Mid$(locdatastring, OASIS_vars("DATA_END").StartPos, OASIS_vars("DATA_END").Length) <> "%" Then
            Build_Error_Collection("OASIS_STRING", -1, "The DATA_END value must be %.", "FATAL", loc_OASIS_error_set)
        End If
        If Mid$(locdatastring, OASIS_vars("CRG_RTN").StartPos, OASIS_vars("CRG_RTN").Length) <> vbCr Then
            Build_Error_Collection("OASIS_STRING", -1, "The CRG_RTN value must be a carriage return.", "FATAL", loc_OASIS_error_set)
        End If
        If Mid$(locdatastring, OASIS_vars("LN_FD").StartPos, OASIS_vars("LN_FD").Length) <> vbLf Then
            Build_Error_Collection("OASIS_STRING", -1, "The LN_FD value must be a line feed.", "FATAL", loc_OASIS_error_set)
        End If

        ' Commas are refused in the patient first and last names as FATAL errors.
        If InStr(OASIS_vars("M0040_PAT_FNAME").Data, ",") > 0 Then
            Build_Error_Collection("M0040_PAT_FNAME", -1, "The M0040_PAT_FNAME value must not contain a comma.", "FATAL", loc_OASIS_error_set)
        End If
        If InStr(OASIS_vars("M0040_PAT_LNAME").Data, ",") > 0 Then
            Build_Error_Collection("M0040_PAT_LNAME", -1, "The M0040_PAT_LNAME value must not contain a comma.", "FATAL", loc_OASIS_error_set)
        End If

        ' The reason must be exactly two characters, numeric and between 1 and 10. For example,
        ' "4" fails the length test and "11" fails the range test; each failure sets the same flag
        ' and yields one error.
        If Len(Trim(asmt_reason)) <> 2 Then
            errorcolumn = True
        End If
        If IsNumeric(asmt_reason) Then
            If Val(asmt_reason) < 1 Or Val(asmt_reason) > 10 Then
                errorcolumn = True
            End If
        Else
            errorcolumn = True
        End If

        If errorcolumn Then
            Build_Error_Collection("M0100_ASSMT_REASON", -1, "The M0100 reason for assessment value is invalid", "FATAL", loc_OASIS_error_set)
        End If

        ' Initialize the OASIS data specifications collection for this assessment type. Forms
        ' B1-0800 to B1-0108 share the skip pattern of B1-1202.
        Initialize_130_Skips(asmt_reason, OASIS_vars)

        ' This runs as a separate pass so the M0175 flag is complete before any M0220 field is
        ' checked in the main loop. holdM0175 is "1" when any M0175 item other than the _NONE
        ' ones is checked.
        For intx = 1 To OASIS_vars.Count - 2 Step 1
            ' Only fields with "M0175" in the name and no "_NONE" in the location count. One value
            ' of "1" is enough to set the flag, and it is never cleared. Like the main loop, this
            ' pass stops two entries short of the collection's end.
            If InStr(OASIS_vars(intx).fieldname, "M0175") > 0 And InStr(OASIS_vars(intx).Location, "_NONE") <= 0 Then
                If Trim(OASIS_vars(intx).Data) = "1" Then
                    holdM0175 = "1"
                End If
            End If
        Next intx

        ' Fields are visited in collection order. Checks that read saved locals such as ICD codes,
        ' M0350, M0360, M0540 and checklist characters depend on the earlier fields coming first
        ' in this order.
        For intx = 1 To OASIS_vars.Count - 2 Step 1

            ' ICD fields are only right-trimmed so the leading space required in the first
            ' position survives for the format checks further down.
            If InStr(OASIS_vars(intx).fieldname, "_ICD") <= 0 Then
                ResponseVal = Trim(OASIS_vars(intx).Data)
            Else
                ResponseVal = RTrim(OASIS_vars(intx).Data)
            End If

            errorcolumn = False

            ' Each test fires only when the loop index equals the flag field's ExportOrder, so the
            ' collection index and ExportOrder must agree. When the paired value such as
            ' M0032_ROC_DT is filled in, the NA or unknown flag must be "0", which is enforced
            ' where errorcolumn is read later.
            If (intx = OASIS_vars("M0032_ROC_DT_NA").ExportOrder And Trim(OASIS_vars("M0032_ROC_DT").Data) <> Nothing) Then
                errorcolumn = True
            ElseIf (intx = OASIS_vars("M0063_MEDICARE_NA").ExportOrder And Trim(OASIS_vars("M0063_MEDICARE_NUM").Data) <> Nothing) Then
                errorcolumn = True
            ElseIf (intx = OASIS_vars("M0064_SSN_UK").ExportOrder And Trim(OASIS_vars("M0064_SSN").Data) <> Nothing) Then
                errorcolumn = True
            ElseIf (intx = OASIS_vars("M0065_MEDICAID_NA").ExportOrder And Trim(OASIS_vars("M0065_MEDICAID_NUM").Data) <> Nothing) Then
                errorcolumn = True
            ElseIf (intx = OASIS_vars("M0072_PHYSICIAN_UK").ExportOrder And Trim(OASIS_vars("M0072_PHYSICIAN_ID").Data) <> Nothing) Then
                errorcolumn = True
            ElseIf (intx = OASIS_vars("M0180_INP_DSCHG_UNKNOWN").ExportOrder And Trim(OASIS_vars("M0180_INP_DISCHARGE_DT").Data) <> Nothing) Then
                errorcolumn = True
            End If

            ' Compared before any defaulting. For ICD fields only trailing spaces have been
            ' removed, so the leading space counts toward HHALen.
            If Len(ResponseVal) > OASIS_vars(intx).HHALen Then
                Build_Error_Collection(OASIS_vars(intx).location, intx, "The length of the data is too long for this field", "ERROR", loc_OASIS_error_set, OASIS_vars(intx).Location, OASIS_vars(intx).Form_Desc)
            End If

            DefaultedToZero = Nothing
            ' For reasons 04 to 10, a blank M0150 unknown box is treated as "0" and its SkipMe is
            ' cleared. It then passes the blank check and goes through the value checks instead of
            ' the "should be blank" branch.
            If Val(asmt_reason) >= 4 Then
                If InStr(OASIS_vars(intx).fieldname, "M0150") > 0 And InStr(OASIS_vars(intx).Location, "_UNK") > 0 Then
                    ' no error if form is complete and is a discharge
                    If ResponseVal = Nothing Then
                        DefaultedToZero = True
                        ResponseVal = "0"
                        OASIS_vars(intx).SkipMe = Nothing

                    End If
                End If
            End If

            ' M0220 - PRIOR CONDITIONS; response = UK or NOCHG
            ' Nothing should be done when the Discharge record is entered from the field in the HHA form
            ' This allows the other fields to be completed.
            If asmt_reason = "09" Then
                ' For reason 09, blank M0220 no-change or unknown boxes default to "0" the same
                ' way, so the reason-09 rule that they cannot be "1" is still evaluated.
                If InStr(OASIS_vars(intx).fieldname, "M0220") > 0 And (InStr(OASIS_vars(intx).Location, "_NOCHG") > 0 Or InStr(OASIS_vars(intx).Location, "_UNKNOWN") > 0) Then
                    If ResponseVal = Nothing Then
                        DefaultedToZero = True
                        ResponseVal = "0"
                        OASIS_vars(intx).SkipMe = Nothing
                    End If
                End If
            End If


            ' For reasons 04, 05 and 09, blank unknown boxes of M0290, M0350 and M0380 default to
            ' "0". This lets the M0380 unknown rule and the checklist checks run on them.
            If asmt_reason = "04" Or asmt_reason = "05" Or asmt_reason = "09" Then
                If InStr(OASIS_vars(intx).fieldname, "M0290") > 0 And InStr(OASIS_vars(intx).Location, "_UNK") > 0 Then
                    ' no error if form is complete and is a discharge
                    If ResponseVal = Nothing Then
                        DefaultedToZero = True
                        ResponseVal = "0"
                        OASIS_vars(intx).SkipMe = Nothing
                    End If
                ElseIf InStr(OASIS_vars(intx).fieldname, "M0350") > 0 And InStr(OASIS_vars(intx).Location, "_UNK") > 0 Then
                    ' no error if form is complete and is a discharge
                    If ResponseVal = Nothing Then
                        DefaultedToZero = True
                        ResponseVal = "0"
                        OASIS_vars(intx).SkipMe = Nothing
                    End If
                ElseIf InStr(OASIS_vars(intx).fieldname, "M0380") > 0 And InStr(OASIS_vars(intx).Location, "_UNK") > 0 Then
                    ' no error if form is complete and is a discharge
                    If ResponseVal = Nothing Then
                        DefaultedToZero = True
                        ResponseVal = "0"
                        OASIS_vars(intx).SkipMe = Nothing
                    End If
                End If
            End If

            ' Verify that data at OASIS_vars(intx) was entered when required
            If ResponseVal = Nothing Then
                ' Fields whose Range lacks "sp" need a value unless skipped, except for excluded
                ' M0160 items and HIPPS fields on reasons 02 and 10. Fields whose Range contains
                ' "sp" are reported only when they are neither skipped nor marked IsOptional.
                If InStr(OASIS_vars(intx).Range, "sp") = 0 Then
                    If OASIS_vars(intx).SkipMe = Nothing Then
                        ' do not check some fields since they are checked in a separate subroutine
                        If InStr(OASIS_vars(intx).Location, "M0160") > 0 And ExcludeM0160 Then
                            ' do not check some fields since they are checked in a separate subroutine
                        ElseIf InStr(OASIS_vars(intx).Location, "HIPPS") > 0 And (asmt_reason = "02" Or asmt_reason = "10") Then
                            ' HIPPS code not examined for non-start of care OASIS assessments
                        Else
                            Build_Error_Collection(OASIS_vars(intx).location, intx, "The value should not be blank", "ERROR", loc_OASIS_error_set, OASIS_vars(intx).Location, OASIS_vars(intx).Form_Desc)
                        End If
                    End If

                ElseIf InStr(OASIS_vars(intx).Location, "M0160") > 0 And ExcludeM0160 Then
                    ' do not check some fields since they are checked in a separate subroutine
                ElseIf OASIS_vars(intx).SkipMe = Nothing And Not OASIS_vars(intx).IsOptional Then
                    Build_Error_Collection(OASIS_vars(intx).location, intx, "The value should not be blank", "ERROR", loc_OASIS_error_set, OASIS_vars(intx).Location, OASIS_vars(intx).Form_Desc)
                End If

                ' A blank M0032 NA box on reason 01 or 02 fails because "" is not "1". The same
                ' rule for non-blank values is repeated in the value branch.
                If InStr(OASIS_vars(intx).fieldname, "M0032") > 0 And InStr(OASIS_vars(intx).fieldname, "_NA") > 0 Then
                    ' Resumption of Care Date is not applicable
                    If asmt_reason = "01" Or asmt_reason = "02" Then
                        If ResponseVal <> "1" Then
                            Build_Error_Collection(OASIS_vars(intx).location, intx, "For this assessment type, the M0032 resumption of care date must be not applicable", "ERROR", loc_OASIS_error_set, OASIS_vars(intx).Location, OASIS_vars(intx).Form_Desc)
                        End If
                    End If
                End If

            ElseIf OASIS_vars(intx).SkipMe = "Y" Or OASIS_vars(intx).EnforceBlank = True Then
                ' The field was skipped so it should be blank
                If Trim(OASIS_vars(intx).fieldname) = "MASK_VERSION_CD" Then
                    ' MASK_VERSION_CD may hold "FIPS SHA-1 V1.00" when at least one of the four
                    ' Medicare or Medicaid payer boxes in M0150 is "1". Any other value in this
                    ' field raises no error from this branch.
                    If ResponseVal = "FIPS SHA-1 V1.00" Then
                        If OASIS_vars("M0150_CPAY_MCARE_FFS").Data = "1" Or OASIS_vars("M0150_CPAY_MCARE_HMO").Data = "1" Or OASIS_vars("M0150_CPAY_MCAID_FFS").Data = "1" Or OASIS_vars("M0150_CPAY_MCAID_HMO").Data = "1" Then
                        Else
                            Build_Error_Collection(OASIS_vars(intx).location, intx, "The MASK_VERSION_CD value should be blank (" & ResponseVal & ") since data should not be masked.", "ERROR", loc_OASIS_error_set, OASIS_vars(intx).Location, OASIS_vars(intx).Form_Desc)
                        End If
                    End If
                ElseIf InStr(OASIS_vars(intx).Location, "M0160") > 0 And ExcludeM0160 Then
                    ' do not check some fields since they are checked in a separate subroutine
                ElseIf Not IgnoreExtraData Then
                    Build_Error_Collection(OASIS_vars(intx).location, intx, "The value should be blank (" & ResponseVal & ")", "ERROR", loc_OASIS_error_set, OASIS_vars(intx).Location, OASIS_vars(intx).Form_Desc)
                End If

            Else

                ' Applies to correction counters whose names lack "M0". The bounds are compared as
                ' strings, not numbers.
                If InStr(OASIS_vars(intx).fieldname, "CORRECTION") > 0 And InStr(OASIS_vars(intx).fieldname, "M0") <= 0 Then
                    If ResponseVal < "00" Or ResponseVal > "99" Then
                        Build_Error_Collection(OASIS_vars(intx).location, intx, "Invalid correction number (" & ResponseVal & ")", "FATAL", loc_OASIS_error_set, OASIS_vars(intx).Location, OASIS_vars(intx).Form_Desc)
                    End If
                ElseIf InStr(OASIS_vars(intx).fieldname, "M0050") > 0 Or InStr(OASIS_vars(intx).fieldname, "M0014") > 0 And ResponseVal <> Nothing Then
                    If InStr(OASIS_vars(intx).fieldname, "M0050") <> 0 Then
                        If Not IsState(ResponseVal) And ResponseVal <> "CN" Then
                            Build_Error_Collection(OASIS_vars(intx).location, intx, "Invalid state code (" & ResponseVal & ")", "ERROR", loc_OASIS_error_set, OASIS_vars(intx).Location, OASIS_vars(intx).Form_Desc)
                        End If
                    ElseIf Not IsState(ResponseVal) Then
                        Build_Error_Collection(OASIS_vars(intx).location, intx, "Invalid state code (" & ResponseVal & ")", "ERROR", loc_OASIS_error_set, OASIS_vars(intx).Location, OASIS_vars(intx).Form_Desc)
                    End If
                ElseIf InStr(OASIS_vars(intx).fieldname, "M0060") > 0 Then
                    ' Zip codes of another length or with non-digits give warnings only, not
                    ' errors.
                    If Len(ResponseVal) > 0 And Len(ResponseVal) <> 5 And Len(ResponseVal) <> 9 Then
                        Build_Error_Collection(OASIS_vars(intx).location, intx, "The zip code should be either 5 or 9 digits long (" & ResponseVal & ")", "WARNING", loc_OASIS_error_set, OASIS_vars(intx).Location, OASIS_vars(intx).Form_Desc)
                    End If
                    If Len(ResponseVal) > 0 And Not IsNumeric(ResponseVal) Then
                        Build_Error_Collection(OASIS_vars(intx).location, intx, "The zip code should be numeric (" & ResponseVal & ")", "WARNING", loc_OASIS_error_set, OASIS_vars(intx).Location, OASIS_vars(intx).Form_Desc)
                    End If
                ElseIf InStr(OASIS_vars(intx).fieldname, "M0064") > 0 And InStr(OASIS_vars(intx).fieldname, "_UK") <= 0 Then
                    ' The SSN must have nine characters. The numeric test is skipped when
                    ' CNT_FILLER contains "FIPS SHA-1", because masked values are not digits.
                    If Len(ResponseVal) > 0 And Len(ResponseVal) <> 9 Then
                        Build_Error_Collection(OASIS_vars(intx).location, intx, "The SSN must be 9 digits long (" & ResponseVal & ")", "ERROR", loc_OASIS_error_set, OASIS_vars(intx).Location, OASIS_vars(intx).Form_Desc)
                    End If
                    If Len(ResponseVal) > 0 And Not IsNumeric(ResponseVal) And InStr(OASIS_vars("CNT_FILLER").Data, "FIPS SHA-1") <= 0 Then
                        Build_Error_Collection(OASIS_vars(intx).location, intx, "The SSN must be numeric (" & ResponseVal & ")", "ERROR", loc_OASIS_error_set, OASIS_vars(intx).Location, OASIS_vars(intx).Form_Desc)
                    End If
                End If

                ' Set earlier for the NA or unknown flag whose paired value is present. Any value
                ' other than "0" is an error, for example M0064_SSN_UK "1" alongside a filled-in
                ' SSN.
                If errorcolumn Then
                    If ResponseVal <> "0" Then
                        Build_Error_Collection(OASIS_vars(intx).location, intx, "The value should be zero but is not (" & ResponseVal & ")", "ERROR", loc_OASIS_error_set, OASIS_vars(intx).Location, OASIS_vars(intx).Form_Desc)
                    End If
                End If

                ' Name and ID fields (M0020, M0040, M0063, M0065) are exempt when CNT_FILLER shows
                ' the record is masked, since hashed values need not be upper case.
                If Not IsUpperCase(ResponseVal) Then
                    If (InStr(Trim(OASIS_vars(intx).fieldname), "M0020") > 0 Or InStr(Trim(OASIS_vars(intx).fieldname), "M0040") > 0 Or InStr(Trim(OASIS_vars(intx).fieldname), "M0063") > 0 Or InStr(Trim(OASIS_vars(intx).fieldname), "M0065") > 0) And InStr(OASIS_vars("CNT_FILLER").Data, "FIPS SHA-1") > 0 Then
                        ' masked data is not checked for upper case
                    Else
                        Build_Error_Collection(OASIS_vars(intx).location, intx, "The value should be upper case (" & ResponseVal & ")", "ERROR", loc_OASIS_error_set, OASIS_vars(intx).Location, OASIS_vars(intx).Form_Desc)
                    End If
                End If

                ' The Range text doubles as a rule tag. Any field whose Range contains this phrase
                ' is searched for spaces and dashes.
                If InStr(OASIS_vars(intx).Range, "no embedded dashes or spaces") > 0 Then
                    If Trim(ResponseVal) <> Nothing And InStr(ResponseVal, " ") > 0 Or InStr(ResponseVal, "-") > 0 Then
                        Build_Error_Collection(OASIS_vars(intx).location, intx, "Embedded dashes or spaces are not allowed for this field (" & ResponseVal & ")", "ERROR", loc_OASIS_error_set, OASIS_vars(intx).Location, OASIS_vars(intx).Form_Desc)
                    End If
                End If

                ' The completed version code is looked up in a semicolon-separated list of the
                ' four accepted form codes.
                If InStr(OASIS_vars(intx).fieldname, "VERSION_CD1") > 0 And InStr("B1-1098;B1-1202;B1-0800;B1-0108;", Trim(ResponseVal)) = 0 Then
                    Build_Error_Collection(OASIS_vars(intx).location, intx, "The OASIS Version Completed Code is incorrect", "ERROR", loc_OASIS_error_set, OASIS_vars(intx).Location, OASIS_vars(intx).Form_Desc)
                End If

                ' Checked only while importing. "01.10", "01.20" and the caller's layout version
                ' are accepted; anything else is FATAL.
                If InStr(OASIS_vars(intx).fieldname, "VERSION_CD2") > 0 And (Trim(ResponseVal) <> "01.10" And Trim(ResponseVal) <> "01.20" And Trim(ResponseVal) <> locversion_cd2) And importing Then
                    Build_Error_Collection(OASIS_vars(intx).location, intx, "The Layout Version is incorrect", "FATAL", loc_OASIS_error_set, OASIS_vars(intx).Location, OASIS_vars(intx).Form_Desc)
                End If

                If InStr(OASIS_vars(intx).fieldname, "SFTW_") > 0 And Not IsNumeric(ResponseVal) Then
                    Build_Error_Collection(OASIS_vars(intx).location, intx, "The Software Vendor ID must be numeric", "FATAL", loc_OASIS_error_set, OASIS_vars(intx).Location, OASIS_vars(intx).Form_Desc)
                End If

                ' Raised while visiting the M0012 field so the combined Medicare and Medicaid ID
                ' rule is reported at most once per record.
                If InStr(OASIS_vars(intx).fieldname, "M0012") > 0 Then
                    If Trim(OASIS_vars("M0010_MEDICARE_ID").Data) = Nothing And Trim(OASIS_vars("M0012_MEDICAID_ID").Data) = Nothing Then
                        Build_Error_Collection(OASIS_vars(intx).location, intx, "M0010 Medicare ID and M0012 Medicaid ID cannot both be blank", "ERROR", loc_OASIS_error_set, OASIS_vars(intx).Location, OASIS_vars(intx).Form_Desc)
                    End If
                End If

                ' Reasons 01 and 02 require the resumption-of-care NA box to be "1". Reason 03
                ' requires it not to be "1", because a resumption date must be known.
                If InStr(OASIS_vars(intx).fieldname, "M0032") > 0 And InStr(OASIS_vars(intx).fieldname, "_NA") > 0 Then
                    ' Resumption of Care Date is not applicable
                    If asmt_reason = "01" Or asmt_reason = "02" Then
                        If ResponseVal <> "1" Then
                            Build_Error_Collection(OASIS_vars(intx).location, intx, "For this assessment type, the M0032 resumption of care date must be not applicable", "ERROR", loc_OASIS_error_set, OASIS_vars(intx).Location, OASIS_vars(intx).Form_Desc)
                        End If
                    ElseIf asmt_reason = "03" Then
                        If ResponseVal = "1" Then
                            Build_Error_Collection(OASIS_vars(intx).location, intx, "For this assessment type, the M0032 resumption of care date must be known", "ERROR", loc_OASIS_error_set, OASIS_vars(intx).Location, OASIS_vars(intx).Form_Desc)
                        End If
                    End If
                End If

                ' For reasons 01 to 05, each checked M0175_DC item re-tests M0200 and M0220. The
                ' error is filed against M0220 through its ExportOrder, so one record can report
                ' it once per checked M0175_DC item.
                If InStr(OASIS_vars(intx).Location, "M0175_DC") > 0 And ResponseVal = "1" Then
                    If asmt_reason = "01" Or asmt_reason = "02" Or asmt_reason = "03" Or asmt_reason = "04" Or asmt_reason = "05" Then
                        If OASIS_vars("M0200_REG_CHG_14_DAYS").Data = "0" And OASIS_vars("M0220_PRIOR_NOCHG_14D").Data = "1" Then
                            Build_Error_Collection("M0220_PRIOR_NOCHG_14D", OASIS_vars("M0220_PRIOR_NOCHG_14D").ExportOrder, "For this assessment type, M0220 cannot be NA when M0200 is unchecked and any M0175_DC is checked", "ERROR", loc_OASIS_error_set, OASIS_vars(OASIS_vars("M0220_PRIOR_NOCHG_14D").ExportOrder).Location, OASIS_vars(OASIS_vars("M0220_PRIOR_NOCHG_14D").ExportOrder).Form_Desc)
                        End If
                    End If
                End If

                If InStr(OASIS_vars(intx).fieldname, "M0220") > 0 And (InStr(OASIS_vars(intx).Location, "_UNK") > 0 Or InStr(OASIS_vars(intx).Location, "_NOCHG") > 0) Then
                    If asmt_reason = "09" And ResponseVal = "1" Then
                        Build_Error_Collection(OASIS_vars(intx).location, intx, "For this assessment type, M0220 prior condition cannot be unknown, no inpatient discharge or no change", "ERROR", loc_OASIS_error_set, OASIS_vars(intx).Location, OASIS_vars(intx).Form_Desc)
                    End If
                End If

                ' Two opposite rules: with an inpatient discharge or regimen change, the no-change
                ' box cannot be "1"; with neither, it must be "1". A "0" under the second rule is
                ' reported.
                If InStr(OASIS_vars(intx).fieldname, "M0220") > 0 And InStr(OASIS_vars(intx).Location, "_NOCHG") > 0 Then
                    ' holdM0175 is the flag set in the first pass.
                    If (OASIS_vars("M0200_REG_CHG_14_DAYS").Data = "1" Or holdM0175 = "1") And ResponseVal = "1" Then
                        '01 is not valid for these fields if the change in regimen box was checked in start or resumption of care assessments.
                        Build_Error_Collection(OASIS_vars(intx).location, intx, "When M0175 inpatient discharge or M0200 change in regimen then M0220 cannot be no inpatient discharge, no change", "ERROR", loc_OASIS_error_set, OASIS_vars(intx).Location, OASIS_vars(intx).Form_Desc)
                    ElseIf OASIS_vars("M0200_REG_CHG_14_DAYS").Data = "0" And OASIS_vars("M0175_NONE_14_DAYS").Data = "1" And ResponseVal = "0" Then
                        Build_Error_Collection(OASIS_vars(intx).location, intx, "When M0175 no inpatient discharge and M0200 no change in regimen then M0220 must be no inpatient discharge, no change", "ERROR", loc_OASIS_error_set, OASIS_vars(intx).Location, OASIS_vars(intx).Form_Desc)
                    End If
                End If

                'Record current date variables
                If InStr(OASIS_vars(intx).fieldname, "M0350") > 0 And InStr(OASIS_vars(intx).Location, "_HM") > 0 Then
                    ' Saved for the M0820 rule. Because it is recorded only in this value branch,
                    ' a blank or skipped M0350 leaves it empty and that rule cannot fire.
                    AssistPersonHH = ResponseVal
                End If

                If InStr(OASIS_vars(intx).fieldname, "M0360") > 0 Then
                    ' Reasons 04, 05 and 09 may not answer M0360 with "UK". The answer is kept in
                    ' PrimCaregiver for the M0820 rule.
                    If (asmt_reason = "04" Or asmt_reason = "05" Or asmt_reason = "09") And ResponseVal = "UK" Then
                        ' verify that primary caregiver should not be UK
                        Build_Error_Collection(OASIS_vars(intx).location, intx, "For this assessment type, M0360 primary caregiver cannot be unknown", "ERROR", loc_OASIS_error_set, OASIS_vars(intx).Location, OASIS_vars(intx).Form_Desc)
                    End If
                    PrimCaregiver = ResponseVal
                End If

                If InStr(OASIS_vars(intx).fieldname, "M0370") > 0 Then
                    If (asmt_reason = "04" Or asmt_reason = "05" Or asmt_reason = "09") And ResponseVal = "UK" Then
                        ' verify that Caregiver frequency of assistance field should not be UK
                        Build_Error_Collection(OASIS_vars(intx).location, intx, "For this assessment type, M0370 frequency of assistance cannot be unknown", "ERROR", loc_OASIS_error_set, OASIS_vars(intx).Location, OASIS_vars(intx).Form_Desc)
                    End If
                End If

                'M0380 cannot be unknown for these assessment types
                If InStr(OASIS_vars(intx).fieldname, "M0380") > 0 And InStr(OASIS_vars(intx).Location, "_UNK") > 0 Then
                    ' For the same follow-up and discharge reasons, the M0380 unknown box may not
                    ' be "1". A blank box was defaulted to "0" above, so it passes.
                    If (asmt_reason = "04" Or asmt_reason = "05" Or asmt_reason = "09") And ResponseVal = "1" Then
                        Build_Error_Collection(OASIS_vars(intx).location, intx, "For this assessment type, M0380 type of assistance cannot be unknown", "ERROR", loc_OASIS_error_set, OASIS_vars(intx).Location, OASIS_vars(intx).Form_Desc)
                    End If
                End If

                'Record M0510 UTI
                If InStr(OASIS_vars(intx).fieldname, "M0510") > 0 Then
                    ' Urinary Tract Infection
                    If (asmt_reason = "04" Or asmt_reason = "05" Or asmt_reason = "09") And ResponseVal = "UK" Then
                        Build_Error_Collection(OASIS_vars(intx).location, intx, "For this assessment type, M0510 UTI cannot be unknown", "ERROR", loc_OASIS_error_set, OASIS_vars(intx).Location, OASIS_vars(intx).Form_Desc)
                    End If
                End If

                'Record M0540 bowel incontinence
                If InStr(OASIS_vars(intx).fieldname, "M0540") > 0 Then
                    ' Bowel Incontinence
                    If (asmt_reason = "04" Or asmt_reason = "05" Or asmt_reason = "09") And ResponseVal = "UK" Then
                        Build_Error_Collection(OASIS_vars(intx).location, intx, "For this assessment type, M0540 bowel incontinence cannot be unknown", "ERROR", loc_OASIS_error_set, OASIS_vars(intx).Location, OASIS_vars(intx).Form_Desc)
                    End If
                    ' Kept for the M0550 check, which depends on M0540 being visited first.
                    M0540BowelIncon = ResponseVal
                End If

                If InStr(OASIS_vars(intx).fieldname, "M0550") > 0 Then
                    ' if M0540 is NA, M0550 must be 01 or 02
                    If M0540BowelIncon = "NA" Then
                        If ResponseVal <> "01" And ResponseVal <> "02" Then
                            Build_Error_Collection(OASIS_vars(intx).location, intx, "When M0540 bowel incontinence is NA, M0550 ostomy must be 01 or 02", "ERROR", loc_OASIS_error_set, OASIS_vars(intx).Location, OASIS_vars(intx).Form_Desc)
                        End If
                    ElseIf ResponseVal <> "00" Then
                        Build_Error_Collection(OASIS_vars(intx).location, intx, "For current value of M0540 bowel incontinence (" & Trim(M0540BowelIncon) & "), M0550 ostomy must be 00", "ERROR", loc_OASIS_error_set, OASIS_vars(intx).Location, OASIS_vars(intx).Form_Desc)
                    End If
                End If

                'Record M0820 CG Engage Equipment Management
                If InStr(OASIS_vars(intx).fieldname, "M0820") > 0 Then
                    ' Caregiver Engagement for equipment management
                    If (asmt_reason = "04" Or asmt_reason = "05" Or asmt_reason = "09") And ResponseVal = "UK" Then
                        Build_Error_Collection(OASIS_vars(intx).location, intx, "For this assessment type, M0820 caregiver management of equipment cannot be unknown", "ERROR", loc_OASIS_error_set, OASIS_vars(intx).Location, OASIS_vars(intx).Form_Desc)
                    End If
                    'Verify that when Assist Person resides at home = 1, and Caregiver is spouse, daughter or son, son-in-law or daughter-in-law, friend, other relative or guardian, or other non-relative
                    ' M0350 = 1, and M0360 = 01-05 then M0820 cannot be NA.
                    If Trim(AssistPersonHH) = "1" And Trim(PrimCaregiver) >= "01" And Trim(PrimCaregiver) <= "05" And ResponseVal = "NA" Then
                        Build_Error_Collection(OASIS_vars(intx).location, intx, "M0820 caregiver management of equipment cannot be NA when M0350 assist person resides at home and M0360 primary caregiver is 01, 02, 03, 04 or 05", "ERROR", loc_OASIS_error_set, OASIS_vars(intx).Location, OASIS_vars(intx).Form_Desc)
                    End If

                End If


                'M0855 Inpatient facility
                If InStr(OASIS_vars(intx).fieldname, "M0855") > 0 Then
                    ' Reasons 09 and 10 require M0855 to be "NA", while reasons 06 and 07 forbid
                    ' it. Other reasons are not checked here.
                    If (asmt_reason = "09" Or asmt_reason = "10") And ResponseVal <> "NA" Then
                        Build_Error_Collection(OASIS_vars(intx).location, intx, "For this assessment type, M0855 inpatient facility must be NA", "ERROR", loc_OASIS_error_set, OASIS_vars(intx).Location, OASIS_vars(intx).Form_Desc)
                    ElseIf (asmt_reason = "06" Or asmt_reason = "07") And ResponseVal = "NA" Then
                        Build_Error_Collection(OASIS_vars(intx).location, intx, "For this assessment type, M0855 inpatient facility cannot be NA", "ERROR", loc_OASIS_error_set, OASIS_vars(intx).Location, OASIS_vars(intx).Form_Desc)
                    End If
                End If

                ' Dates are stored as yyyymmdd and rebuilt as mm/dd/yyyy. A blank month or day
                ' becomes two spaces, so "1945    " becomes "  /  /1945" before the M0066
                ' defaulting.
                If Trim(OASIS_vars(intx).Fld_Type & Nothing) = "DATE" Then
                    ' Develop the current field date

                    tempmo = Mid(ResponseVal, 5, 2)

                    If Trim(tempmo) = Nothing Then
                        ' Space out the two characters if they are blank
                        tempmo = Space(2)
                    End If

                    tempdas = Mid(ResponseVal, 7, 2)

                    If Trim(tempdas) = Nothing Then
                        ' Space out the two characters if they are blank
                        tempdas = Space(2)
                    End If

                    tempyr = Mid(ResponseVal, 1, 4)

                    ResponseVal = tempmo & "/" & tempdas & "/" & tempyr

                    ' A year containing a dash is left for the "--/--/----" handling. Otherwise
                    ' the year must keep four digits after Val, so "0203" gives 203 and is
                    ' rejected.
                    If InStr(tempyr, "-") <= 0 Then
                        tmpx = Trim(CStr(Val(tempyr)))

                        If Len(tmpx) < 4 Then
                            Build_Error_Collection(OASIS_vars(intx).location, intx, "Date contains an invalid year", "ERROR", loc_OASIS_error_set, OASIS_vars(intx).Location, OASIS_vars(intx).Form_Desc)
                        End If
                    End If

                    ' If the M0066 month or day is blank then default it
                    If InStr(OASIS_vars(intx).fieldname, "M0066") > 0 And ResponseVal <> "--/--/----" Then
                        ' A birth day without a month is an error. The defaulting below then fills
                        ' any blank month or day with "01", so "  /  /1945" becomes "01/01/1945"
                        ' and is validated as a full date.
                        If Trim(tempmo) = Nothing And Trim(tempdas) <> Nothing Then
                            Build_Error_Collection(OASIS_vars(intx).location, intx, "A day cannot be specified without a month for the birthdate", "ERROR", loc_OASIS_error_set, OASIS_vars(intx).Location, OASIS_vars(intx).Form_Desc)
                        End If

                        If Trim(tempmo) = Nothing Then
                            ' The Mid statement overwrites characters in place, replacing the two
                            ' spaces with "01" without changing the string's length.
                            Mid(ResponseVal, 1, 2) = "01"
                            tempmo = "01"
                        End If
                        If Trim(tempdas) = Nothing Then
                            Mid(ResponseVal, 4, 2) = "01"
                            tempdas = "01"
                        End If
                    End If

                    ' Check for any blank spaces in the date
                    If InStr(ResponseVal, " ") > 0 Then
                        ' Runs after the M0066 defaulting, so only leftover spaces in other date
                        ' fields, or a partly blank year, are reported here.
                        Build_Error_Collection(OASIS_vars(intx).location, intx, "Invalid Date (" & ResponseVal & ")", "ERROR", loc_OASIS_error_set, OASIS_vars(intx).Location, OASIS_vars(intx).Form_Desc)
                    End If

                    ' The all-dash form is not parsed. Other dates must pass IsDate, have a month
                    ' of 12 or less and use 2-, 2- and 4-character parts. Only valid dates are
                    ' saved for the later cross-field checks.
                    If ResponseVal <> "--/--/----" Then
                        If Not IsDate(ResponseVal) Or Val(Mid(ResponseVal, 1, 2)) > 12 Or Len(Trim(tempmo)) <> 2 Or Len(Trim(tempdas)) <> 2 Or Len(Trim(tempyr)) <> 4 Then
                            Build_Error_Collection(OASIS_vars(intx).location, intx, "Invalid Date (" & ResponseVal & ")", "ERROR", loc_OASIS_error_set, OASIS_vars(intx).Location, OASIS_vars(intx).Form_Desc)
                        Else
                            ' Each valid date is routed to the local that the date-order and
                            ' window checks after the loop read. A date field not named here is
                            ' still checked against today and for age.
                            If InStr(OASIS_vars(intx).fieldname, "M0030") > 0 Then
                                ' Start Care Date or ROC
                                locstartdate = ResponseVal
                            ElseIf InStr(OASIS_vars(intx).fieldname, "M0032") > 0 And InStr(OASIS_vars(intx).fieldname, "_NA") <= 0 Then
                                tempm0032rocdate = ResponseVal
                            ElseIf InStr(OASIS_vars(intx).fieldname, "M0066") > 0 Then
                                ' Date of Birth
                                locdob = ResponseVal
                            ElseIf InStr(OASIS_vars(intx).fieldname, "M0090") > 0 Then
                                ' Info Completed Date
                                InfoCompletedDate = ResponseVal
                            ElseIf InStr(OASIS_vars(intx).fieldname, "M0180") > 0 And InStr(OASIS_vars(intx).fieldname, "_UNK") <= 0 Then
                                ' First Discharge Date
                                dischdate = ResponseVal
                            ElseIf InStr(OASIS_vars(intx).fieldname, "M0903") > 0 Then
                                ' Last Home Visit Date
                                HomeVisitDate = ResponseVal
                            ElseIf InStr(OASIS_vars(intx).fieldname, "M0906") > 0 Then
                                ' Discharge, Transfer or Death Date
                                dateofdisch = ResponseVal
                            ElseIf InStr(OASIS_vars(intx).fieldname, "LOCK_DATE") > 0 Then
                                ' Lock Date
                                lockdate = ResponseVal
                            End If

                            'Make sure that the dates are prior to or equal to today
                            DateCheck(OASIS_vars(intx).fieldname, "TODAY", ResponseVal, Format(Now(), "MM/dd/yyyy"), loc_OASIS_error_set, ">")

                            ValidAge(intx, Trim(OASIS_vars(intx).fieldname), ResponseVal, loc_OASIS_error_set, OASIS_vars(intx).fieldname, OASISMaxAge)
                        End If
                    End If
                End If

                ' Verify that the information in the minimum and maximum values is correct
                ' If the field contains alpha numeric data then check it here
                If InStr(UCase(OASIS_vars(intx).Tag), "ALPHANUM") > 0 Then
                    ' A field whose Tag contains "ALPHANUM" fails when IsAlphanumeric, given the
                    ' "SPACE" option, returns 0.
                    If IsAlphanumeric(ResponseVal, "SPACE") = 0 Then
                        Build_Error_Collection(OASIS_vars(intx).location, intx, "The value is not alphanumeric (" & ResponseVal & ")", "ERROR", loc_OASIS_error_set, OASIS_vars(intx).Location, OASIS_vars(intx).Form_Desc)
                    End If
                End If

                ' FieldValue lists the allowed codes separated by semicolons unless it contains
                ' "IN". A bare "1;" stands for a checkbox and is widened to "0;1;" so an unchecked
                ' box passes.
                If Len(Trim(OASIS_vars(intx).FieldValue)) > 0 And InStr(UCase(OASIS_vars(intx).FieldValue), "IN") <= 0 Then
                    If (Trim(OASIS_vars(intx).FieldValue) <> "1;") Then
                        AllowedValues = OASIS_vars(intx).FieldValue
                    Else
                        AllowedValues = "0;1;"
                    End If

                    ' Both sides are wrapped in semicolons so only whole codes match. With
                    ' "01;02;NA;", the value "02" is found as ";02;", while "2" is not.
                    If InStr(";" & UCase(Trim(AllowedValues)) & ";", ";" & ResponseVal & ";") <= 0 Then
                        Build_Error_Collection(OASIS_vars(intx).location, intx, "The value '" & ResponseVal & "' is not allowed", "FATAL", loc_OASIS_error_set, OASIS_vars(intx).Location, OASIS_vars(intx).Form_Desc)
                    End If
                End If

                ' A value is saved only when this field is non-blank, because this code runs only
                ' in that branch. A blank earlier code leaves its local empty, and a later
                ' non-blank code in the same group is then reported.
                If InStr(OASIS_vars(intx).fieldname, "M0190") > 0 Then
                    IsICDField = True
                    If InStr(OASIS_vars(intx).fieldname, "_INP1") > 0 Then
                        ICD1 = ResponseVal
                    ElseIf InStr(OASIS_vars(intx).fieldname, "_INP2") > 0 Then
                        If Len(Trim(ICD1)) <= 0 Then
                            Build_Error_Collection(OASIS_vars(intx).location, intx, "M0190 second ICD9 code must be blank when M0190 first ICD9 code is blank", "ERROR", loc_OASIS_error_set, OASIS_vars(intx).Location, OASIS_vars(intx).Form_Desc)
                        End If
                        If ResponseVal = ICD1 Then
                            Build_Error_Collection(OASIS_vars(intx).location, intx, "M0190 second ICD9 code cannot equal M0190 first ICD9 code", "ERROR", loc_OASIS_error_set, OASIS_vars(intx).Location, OASIS_vars(intx).Form_Desc)
                        End If
                    End If
                ElseIf InStr(OASIS_vars(intx).fieldname, "M0210") > 0 Then
                    IsICDField = True
                    ' Each M0210 code is compared with the earlier M0210 codes saved so far, then
                    ' stored in the next local so the following code can be compared with it.
                    If InStr(OASIS_vars(intx).fieldname, "_ICD1") > 0 Then
                        ICD2 = ResponseVal
                    ElseIf InStr(OASIS_vars(intx).fieldname, "_ICD2") > 0 Then
                        If ResponseVal = ICD2 Then
                            Build_Error_Collection(OASIS_vars(intx).location, intx, "M0210 second ICD9 code cannot equal first ICD9 code", "ERROR", loc_OASIS_error_set, OASIS_vars(intx).Location, OASIS_vars(intx).Form_Desc)
                        End If
                        If Len(Trim(ICD2)) <= 0 Then
                            Build_Error_Collection(OASIS_vars(intx).location, intx, "M0210 second ICD9 code must be blank when M0210 first ICD9 code is blank", "ERROR", loc_OASIS_error_set, OASIS_vars(intx).Location, OASIS_vars(intx).Form_Desc)
                        End If
                        ICD3 = ResponseVal
                    ElseIf InStr(OASIS_vars(intx).fieldname, "_ICD3") > 0 Then
                        If ResponseVal = ICD2 Or ResponseVal = ICD3 Then
                            Build_Error_Collection(OASIS_vars(intx).location, intx, "M0210 third ICD9 code cannot equal first or second ICD9 code", "ERROR", loc_OASIS_error_set, OASIS_vars(intx).Location, OASIS_vars(intx).Form_Desc)
                        End If
                        If Len(Trim(ICD2)) <= 0 Or Len(Trim(ICD3)) <= 0 Then
                            Build_Error_Collection(OASIS_vars(intx).location, intx, "M0210 third ICD9 code must be blank when M0210 first or second ICD9 code is blank", "ERROR", loc_OASIS_error_set, OASIS_vars(intx).Location, OASIS_vars(intx).Form_Desc)
                        End If
                        ICD4 = ResponseVal
                    ElseIf InStr(OASIS_vars(intx).fieldname, "_ICD4") > 0 Then
                        If ResponseVal = ICD2 Or ResponseVal = ICD3 Or ResponseVal = ICD4 Then
                            Build_Error_Collection(OASIS_vars(intx).location, intx, "M0210 fourth ICD9 code cannot equal first, second or third ICD9 code", "ERROR", loc_OASIS_error_set, OASIS_vars(intx).Location, OASIS_vars(intx).Form_Desc)
                        End If
                        If Len(Trim(ICD2)) <= 0 Or Len(Trim(ICD3)) <= 0 Or Len(Trim(ICD4)) <= 0 Then
                            Build_Error_Collection(OASIS_vars(intx).location, intx, "M0210 fourth ICD9 code must be blank when M0210 first, second or third ICD9 code is blank", "ERROR", loc_OASIS_error_set, OASIS_vars(intx).Location, OASIS_vars(intx).Form_Desc)
                        End If
                    End If
                ElseIf InStr(OASIS_vars(intx).fieldname, "M0230") > 0 And InStr(OASIS_vars(intx).fieldname, "_ICD") > 0 Then
                    IsICDField = True
                    ' M0230 holds the first code of the separate set that the M0240 DIAG codes are
                    ' compared against.
                    SepFldsICD1 = ResponseVal
                ElseIf InStr(OASIS_vars(intx).fieldname, "M0240") > 0 And InStr(OASIS_vars(intx).fieldname, "_ICD") > 0 Then
                    IsICDField = True
                    ' Each DIAG code must differ from M0230 and from every earlier DIAG code, and
                    ' each earlier one must be filled in. The current value is then stored for the
                    ' next DIAG code.
                    If InStr(OASIS_vars(intx).fieldname, "DIAG1") > 0 Then
                        If ResponseVal = SepFldsICD1 Then
                            Build_Error_Collection(OASIS_vars(intx).location, intx, "M0240 other ICD9 code 1 cannot equal previous ICD9 code", "ERROR", loc_OASIS_error_set, OASIS_vars(intx).Location, OASIS_vars(intx).Form_Desc)
                        End If
                        If Len(Trim(SepFldsICD1)) <= 0 Then
                            Build_Error_Collection(OASIS_vars(intx).location, intx, "M0240 other ICD9 code 1 must be blank when previous ICD9 code is blank", "ERROR", loc_OASIS_error_set, OASIS_vars(intx).Location, OASIS_vars(intx).Form_Desc)
                        End If
                        SepFldsICD2 = ResponseVal
                    ElseIf InStr(OASIS_vars(intx).fieldname, "DIAG2") > 0 Then
                        If ResponseVal = SepFldsICD1 Or ResponseVal = SepFldsICD2 Then
                            Build_Error_Collection(OASIS_vars(intx).location, intx, "M0240 other ICD9 code 2 cannot equal a previous ICD9 code", "ERROR", loc_OASIS_error_set, OASIS_vars(intx).Location, OASIS_vars(intx).Form_Desc)
                        End If
                        If Len(Trim(SepFldsICD1)) <= 0 Or Len(Trim(SepFldsICD2)) <= 0 Then
                            Build_Error_Collection(OASIS_vars(intx).location, intx, "M0240 other ICD9 code 2 must be blank when previous ICD9 code is blank", "ERROR", loc_OASIS_error_set, OASIS_vars(intx).Location, OASIS_vars(intx).Form_Desc)
                        End If
                        SepFldsICD3 = ResponseVal
                    ElseIf InStr(OASIS_vars(intx).fieldname, "DIAG3") > 0 Then
                        If ResponseVal = SepFldsICD1 Or ResponseVal = SepFldsICD2 Or ResponseVal = SepFldsICD3 Then
                            Build_Error_Collection(OASIS_vars(intx).location, intx, "M0240 other ICD9 code 3 cannot equal a previous ICD9 code", "ERROR", loc_OASIS_error_set, OASIS_vars(intx).Location, OASIS_vars(intx).Form_Desc)
                        End If
                        If Len(Trim(SepFldsICD1)) <= 0 Or Len(Trim(SepFldsICD2)) <= 0 Or Len(Trim(SepFldsICD3)) <= 0 Then
                            Build_Error_Collection(OASIS_vars(intx).location, intx, "M0240 other ICD9 code 3 must be blank when previous ICD9 code is blank", "ERROR", loc_OASIS_error_set, OASIS_vars(intx).Location, OASIS_vars(intx).Form_Desc)
                        End If
                        SepFldsICD4 = ResponseVal
                    ElseIf InStr(OASIS_vars(intx).fieldname, "DIAG4") > 0 Then
                        If ResponseVal = SepFldsICD1 Or ResponseVal = SepFldsICD2 Or ResponseVal = SepFldsICD3 Or ResponseVal = SepFldsICD4 Then
                            Build_Error_Collection(OASIS_vars(intx).location, intx, "M0240 other ICD9 code 4 cannot equal a previous ICD9 code", "ERROR", loc_OASIS_error_set, OASIS_vars(intx).Location, OASIS_vars(intx).Form_Desc)
                        End If
                        If Len(Trim(SepFldsICD1)) <= 0 Or Len(Trim(SepFldsICD2)) <= 0 Or Len(Trim(SepFldsICD3)) <= 0 Or Len(Trim(SepFldsICD4)) <= 0 Then
                            Build_Error_Collection(OASIS_vars(intx).location, intx, "M0240 other ICD9 code 4 must be blank when previous ICD9 code is blank", "ERROR", loc_OASIS_error_set, OASIS_vars(intx).Location, OASIS_vars(intx).Form_Desc)
                        End If
                        SepFldsICD5 = ResponseVal
                    ElseIf InStr(OASIS_vars(intx).fieldname, "DIAG5") > 0 Then
                        If ResponseVal = SepFldsICD1 Or ResponseVal = SepFldsICD2 Or ResponseVal = SepFldsICD3 Or ResponseVal = SepFldsICD4 Or ResponseVal = SepFldsICD5 Then
                            Build_Error_Collection(OASIS_vars(intx).location, intx, "M0240 other ICD9 code 5 cannot equal a previous ICD9 code", "ERROR", loc_OASIS_error_set, OASIS_vars(intx).Location, OASIS_vars(intx).Form_Desc)
                        End If
                        If Len(Trim(SepFldsICD1)) <= 0 Or Len(Trim(SepFldsICD2)) <= 0 Or Len(Trim(SepFldsICD3)) <= 0 Or Len(Trim(SepFldsICD4)) <= 0 Or Len(Trim(SepFldsICD5)) <= 0 Then
                            Build_Error_Collection(OASIS_vars(intx).location, intx, "M0240 other ICD9 code 5 must be blank when previous ICD9 code is blank", "ERROR", loc_OASIS_error_set, OASIS_vars(intx).Location, OASIS_vars(intx).Form_Desc)
                        End If
                    End If
                Else
                    ' Reset for every non-blank field, so the format checks below apply only to
                    ' the ICD fields matched above.
                    IsICDField = False
                End If

                If IsICDField Then
                    'First character of ICD should be a space.
                    If Len(Trim((Mid(ResponseVal, 1, 1)))) > 0 Then
                        Build_Error_Collection(OASIS_vars(intx).location, intx, "First position of ICD9 code must be a space", "ERROR", loc_OASIS_error_set, OASIS_vars(intx).Location, OASIS_vars(intx).Form_Desc)
                    End If
                    If InStr(",0,1,2,3,4,5,6,7,8,9,", "," & Mid(ResponseVal, 2, 1) & ",") <= 0 Then
                        Build_Error_Collection(OASIS_vars(intx).location, intx, "Second position of ICD9 code must be 0 - 9", "ERROR", loc_OASIS_error_set, OASIS_vars(intx).Location, OASIS_vars(intx).Form_Desc)
                    End If

                    If InStr(",0,1,2,3,4,5,6,7,8,9,", "," & Mid(ResponseVal, 3, 1) & ",") <= 0 Then
                        Build_Error_Collection(OASIS_vars(intx).location, intx, "Third position of ICD9 code must be 0 - 9", "ERROR", loc_OASIS_error_set, OASIS_vars(intx).Location, OASIS_vars(intx).Form_Desc)
                    End If

                    If InStr(",0,1,2,3,4,5,6,7,8,9,", "," & Mid(ResponseVal, 4, 1) & ",") <= 0 Then
                        Build_Error_Collection(OASIS_vars(intx).location, intx, "Fourth position of ICD9 code must be 0 - 9", "ERROR", loc_OASIS_error_set, OASIS_vars(intx).Location, OASIS_vars(intx).Form_Desc)
                    End If

                    ' The code was only right-trimmed, so " 250" has length 4 and Mid at position
                    ' 5 returns "". It therefore fails the decimal-point check as FATAL.
                    If Len(ResponseVal) >= 4 Then
                        If Mid(ResponseVal, 5, 1) <> "." Then
                            Build_Error_Collection(OASIS_vars(intx).location, intx, "Fifth position of ICD9 code must be a decimal point", "FATAL", loc_OASIS_error_set, OASIS_vars(intx).Location, OASIS_vars(intx).Form_Desc)
                        End If
                    End If

                    ' The list also matches a space and an empty string, because Mid past the end
                    ' returns "" and ",," is in the list. Codes that are short or have blank final
                    ' digits pass positions 6 and 7.
                    If InStr(",0,1,2,3,4,5,6,7,8,9, ,,", "," & Mid(ResponseVal, 6, 1) & ",") <= 0 Then
                        Build_Error_Collection(OASIS_vars(intx).location, intx, "Sixth position of ICD9 code must be 0 - 9 or space", "ERROR", loc_OASIS_error_set, OASIS_vars(intx).Location, OASIS_vars(intx).Form_Desc)
                    End If

                    If InStr(",0,1,2,3,4,5,6,7,8,9, ,,", "," & Mid(ResponseVal, 7, 1) & ",") <= 0 Then
                        Build_Error_Collection(OASIS_vars(intx).location, intx, "Seventh position of ICD9 code must be 0 - 9 or space", "ERROR", loc_OASIS_error_set, OASIS_vars(intx).Location, OASIS_vars(intx).Form_Desc)
                    End If

                    If Len(Trim(Mid(ResponseVal, 6, 1))) <= 0 And Len(Trim(Mid(ResponseVal, 7, 1))) > 0 Then
                        Build_Error_Collection(OASIS_vars(intx).location, intx, "Seventh position of ICD9 code must be space when sixth position is space", "ERROR", loc_OASIS_error_set, OASIS_vars(intx).Location, OASIS_vars(intx).Form_Desc)
                    End If

                    ' Builds the lookup key without the space or decimal point, so " 250.01"
                    ' becomes "25001".
                    ICD9 = Trim(Trim(Mid(ResponseVal, 1, 4)) & Trim(Mid(ResponseVal, 6, 2)))

                    If (icd9mdbcheck) Then
                        ' Quotes are doubled before the code is placed in the query. No matching
                        ' row in the returned BASE table gives only a warning.
                        rstmp = OpenRecordset("select * from icd9diag where code = '" & Replace(ICD9, "'", "''") & "'", ICD9Conn)
                        If rstmp.Tables("BASE").Rows.Count = 0 Then
                            Build_Error_Collection(OASIS_vars(intx).location, intx, ResponseVal & " is not a valid ICD-9-CM diagnosis code", "WARNING", loc_OASIS_error_set, OASIS_vars(intx).Location, OASIS_vars(intx).Form_Desc)
                        End If

                        rstmp.Dispose()

                    End If
                End If


                'The edittype is equal to 2 for checklist and option group fields
                '.edittype is set when the checklist is retrieved from the database
                If OASIS_vars(intx).edittype = 2 Then
                    '* Concatenate the strings
                    '* For Safety reasons, verify that only one option was checked and
                    '*    Verify that the skip test (look in the commadelimited field
                    '*    SkipList if all other options are blank and if none are
                    '*    blank, display a warning message and print the skiplist
                    '* Build a string that includes 1, 0 and spaces as to whether
                    '*   a field is checked, uncheck or a choice

                    CheckList = CheckList & ResponseVal

                    If OASIS_vars(intx).ChecklistCnt = 1 Then
                        If InStr(UCase(OASIS_vars(intx).Tag), "CHECKCLEAR") > 0 Then
                            ' A Tag such as "CHECKCLEAR:0001;" gives the mask "0001". Without that
                            ' tag, the default marks only the last option as exclusive.
                            placemarker = InStr(UCase(Trim(OASIS_vars(intx).Tag)), "CHECKCLEAR:") + Len("CHECKCLEAR:")
                            x2 = InStr(placemarker, UCase(Trim(OASIS_vars(intx).Tag)), ";")
                            CheckClear = Mid(OASIS_vars(intx).Tag, placemarker, x2 - placemarker)
                        Else
                            CheckClear = StrDup(Len(CheckList) - 1, "0") & "1"
                        End If

                        ' Checklist code starts here
                        If InStr(CheckList, "1") <= 0 Then
                            ' DefaultedToZero is reset for every field, so the empty-checklist error is
                            ' suppressed only when this last item was itself defaulted to "0"
                            ' above.
                            If Not DefaultedToZero Then
                                ' limit one error per checklist
                                Build_Error_Collection(OASIS_vars(intx - Len(CheckList) + 1).location, intx - Len(CheckList) + 1, "No options in checklist selected", "ERROR", loc_OASIS_error_set, OASIS_vars(intx - Len(CheckList) + 1).Location, OASIS_vars(intx - Len(CheckList) + 1).FieldTitle)
                            End If
                        Else
                            ' Verify that the fields checklist conforms to the skip pattern.
                            For intx2 = 1 To Len(CheckClear)
                                ' Example: CheckList "0101" with CheckClear "0001". Position 4 is
                                ' checked and exclusive, and clearing it leaves "0100", which
                                ' still has a "1", so a FATAL error is filed against that item.
                                If Mid(CheckList, intx2, 1) = "1" And Mid(CheckClear, intx2, 1) = "1" Then
                                    tmpstring = CheckList
                                    Mid(tmpstring, intx2, 1) = "0"
                                    If InStr(tmpstring, "1") > 0 Then
                                        Build_Error_Collection(OASIS_vars(intx - Len(CheckList) + intx2).location, intx - Len(CheckList) + intx2, "Value is checked so all other values in checklist should be cleared but are not", "FATAL", loc_OASIS_error_set, OASIS_vars(intx).Location, OASIS_vars(intx).Form_Desc)
                                        ' can have subsequent checklist values that are not correct
                                    End If
                                End If
                            Next intx2
                        End If

                        ' In the M0150 checklist, position 2 is Medicare fee-for-service and
                        ' position 4 is Medicaid fee-for-service. Each conflicts with the matching
                        ' NA box in M0063 or M0065.
                        If (InStr(OASIS_vars(intx).fieldname, "M0150")) > 0 Then
                            If Mid(CheckList, 2, 1) = "1" Then ' m0150_FFS is chosen
                                If OASIS_vars("M0063_MEDICARE_NA").Data = "1" Then
                                    Build_Error_Collection("M0150_CPAY", -1, "Since no M0063 Medicare Number was provided, Medicare FFS cannot be selected for M0150 current payment source", "ERROR", loc_OASIS_error_set, "M0063_MEDICARE_NUM & M0150_CPAY_MCARE_FFS")
                                End If
                            End If
                            If Mid(CheckList, 4, 1) = "1" Then ' m0150_MAID_FFS is chosen
                                If OASIS_vars("M0065_MEDICAID_NA").Data = "1" Then
                                    Build_Error_Collection("M0150_CPAY", -1, "Since no M0065 Medicaid Number was provided, Medicaid FFS cannot be selected for M0150 current payment source", "ERROR", loc_OASIS_error_set, "M0065_MEDICAID_NUM & M0150_CPAY_MCAID_FFS")
                                End If
                            End If

                        End If

                        ' Emptied so the next checklist starts fresh. An item without ChecklistCnt
                        ' 1 leaves its characters to be joined with the following items.
                        CheckList = Nothing

                    End If

                End If

            End If

        Next intx

        ' These checks use only the dates the loop saved as valid. DateCheck takes the two field
        ' names, their dates and a mode such as ">" or a DAYDIFF code.
        If asmt_reason = "01" Or asmt_reason = "02" Then
            DateCheck("M0030_START_CARE_DT", "M0090_INFO_COMPLETED_DT", locstartdate, InfoCompletedDate, loc_OASIS_error_set, "DAYDIFF5")
            DateCheck("M0180_INP_DISCHARGE_DT", "M0030_START_CARE_DT", dischdate, locstartdate, loc_OASIS_error_set, "DAYDIFF14")
        ElseIf asmt_reason = "03" Then
        ElseIf asmt_reason = "04" Then
            ' For a recertification the window is derived from the gap returned for this patient.
            ' With a start of care of 01/01/2003 and a gap of 1: rcDate = 01/01 + 60 - 1 =
            ' 03/01/2003, and windowdays = 59 + 1 = 60. The accepted M0090 dates are day 56 through day
            ' 60, counting the start date as day 1, which is 02/25/2003 to 03/01/2003. windowdays
            ' always equals assessgap * 60.
            Dim assessgap As Integer
            ' Requires the cross-assessment flag, saved M0090 and M0030 dates, and a module
            ' connection. Otherwise no window check is made for reason 04.
            If AcrossAssessments And Trim(InfoCompletedDate) <> Nothing And Trim(locstartdate) <> Nothing And ProcessDataConn Then
                ' Determine the gap in assessments
                assessgap = Get_Assessment_Number(currentpatient, InfoCompletedDate, OASIS_vars("HHA_AGENCY_ID").Data, locstartdate, asmt_reason, importing, ModuleDataConn, CurrentQID)

                ' A gap of zero means no window could be worked out. This is reported as FATAL.
                If assessgap <> 0 Then
                    Dim rcDate As Object
                    rcDate = DateAdd("d", (assessgap * 60), locstartdate)
                    rcDate = DateAdd("d", -1, rcDate)  ' subtract one day from the last calculation
                    Dim windowdays As Integer = DateDiff("d", locstartdate, rcDate) + 1
                    ' The two branches report dates before and after the window with the same
                    ' message. The start of the window shown in the message is rcDate minus four
                    ' days.
                    If DateDiff("d", locstartdate, InfoCompletedDate) + 1 < windowdays - 4 Then
                        Build_Error_Collection("M0090_INFO_COMPLETED_DT", -1, "M0090_INFO_COMPLETED_DT (" & InfoCompletedDate & ") is not within the recertification window (" & DateAdd("d", -4, rcDate) & " to " & rcDate & ")", "WARNING", loc_OASIS_error_set)
                    ElseIf DateDiff("d", locstartdate, InfoCompletedDate) + 1 > windowdays Then
                        Build_Error_Collection("M0090_INFO_COMPLETED_DT", -1, "M0090_INFO_COMPLETED_DT (" & InfoCompletedDate & ") is not within the recertification window (" & DateAdd("d", -4, rcDate) & " to " & rcDate & ")", "WARNING", loc_OASIS_error_set)
                    End If
                Else
                    Build_Error_Collection("M0090_INFO_COMPLETED_DT", -1, "The recertification date window could not be determined.  Please see your system administrator.  '" & ResponseVal & "'", "FATAL", loc_OASIS_error_set)
                End If
            End If
        ElseIf asmt_reason = "06" Or asmt_reason = "07" Or asmt_reason = "08" Or asmt_reason = "09" Or asmt_reason = "10" Then
            ' Discharge-type reasons (06 to 10) require the last home visit and the discharge date
            ' not to fall after M0090 or the lock date, and the visit not to fall after the
            ' discharge. Reason 09 also applies DAYDIFF2 between discharge and M0090.
            DateCheck("M0903_LAST_HOME_VISIT", "M0906_DC_TRAN_DTH_DT", HomeVisitDate, dateofdisch, loc_OASIS_error_set, ">")
            DateCheck("M0903_LAST_HOME_VISIT", "M0090_INFO_COMPLETED_DT", HomeVisitDate, InfoCompletedDate, loc_OASIS_error_set, ">")
            DateCheck("M0903_LAST_HOME_VISIT", "LOCK_DATE", HomeVisitDate, lockdate, loc_OASIS_error_set, ">")
            DateCheck("M0906_DC_TRAN_DTH_DT", "M0090_INFO_COMPLETED_DT", dateofdisch, InfoCompletedDate, loc_OASIS_error_set, ">")
            DateCheck("M0906_DC_TRAN_DTH_DT", "LOCK_DATE", dateofdisch, lockdate, loc_OASIS_error_set, ">")
            If asmt_reason = "09" Then
                DateCheck("M0906_DC_TRAN_DTH_DT", "M0090_INFO_COMPLETED_DT", dateofdisch, InfoCompletedDate, loc_OASIS_error_set, "DAYDIFF2")
            End If
        End If

        ' Pairs are passed as earlier field and later field with the ">" mode, so the birth date
        ' is tested against each later event date the loop saved.
        DateCheck("M0066_PAT_BIRTH_DT", "M0030_START_CARE_DT", locdob, locstartdate, loc_OASIS_error_set, ">")
        DateCheck("M0066_PAT_BIRTH_DT", "M0180_INP_DISCHARGE_DT", locdob, dischdate, loc_OASIS_error_set, ">")
        DateCheck("M0066_PAT_BIRTH_DT", "M0903_LAST_HOME_VISIT", locdob, HomeVisitDate, loc_OASIS_error_set, ">")
        DateCheck("M0066_PAT_BIRTH_DT", "LOCK_DATE", locdob, lockdate, loc_OASIS_error_set, ">")
        DateCheck("M0066_PAT_BIRTH_DT", "M0032_ROC_DT", locdob, tempm0032rocdate, loc_OASIS_error_set, ">")
        DateCheck("M0066_PAT_BIRTH_DT", "M0906_DC_TRAN_DTH_DT", locdob, dateofdisch, loc_OASIS_error_set, ">")
        DateCheck("M0066_PAT_BIRTH_DT", "M0090_INFO_COMPLETED_DT", locdob, InfoCompletedDate, loc_OASIS_error_set, ">")
        DateCheck("M0030_START_CARE_DT", "M0903_LAST_HOME_VISIT", locstartdate, HomeVisitDate, loc_OASIS_error_set, ">")
        DateCheck("M0030_START_CARE_DT", "M0906_DC_TRAN_DTH_DT", locstartdate, dateofdisch, loc_OASIS_error_set, ">")
        DateCheck("M0030_START_CARE_DT", "M0032_ROC_DT", locstartdate, tempm0032rocdate, loc_OASIS_error_set, ">")
        DateCheck("M0030_START_CARE_DT", "M0090_INFO_COMPLETED_DT", locstartdate, InfoCompletedDate, loc_OASIS_error_set, ">")
        DateCheck("M0030_START_CARE_DT", "LOCK_DATE", locstartdate, lockdate, loc_OASIS_error_set, ">")

        ' M0180 is compared with the start of care only when no resumption date was given.
        ' Otherwise the comparison with M0032 below covers it.
        If Trim(OASIS_vars("M0032_ROC_DT").Data) = Nothing Then
            DateCheck("M0180_INP_DISCHARGE_DT", "M0030_START_CARE_DT", dischdate, locstartdate, loc_OASIS_error_set, ">")
        End If

        DateCheck("M0180_INP_DISCHARGE_DT", "M0032_ROC_DT", dischdate, tempm0032rocdate, loc_OASIS_error_set, ">")
        DateCheck("M0180_INP_DISCHARGE_DT", "M0090_INFO_COMPLETED_DT", dischdate, InfoCompletedDate, loc_OASIS_error_set, ">")
        DateCheck("M0180_INP_DISCHARGE_DT", "LOCK_DATE", dischdate, lockdate, loc_OASIS_error_set, ">")
        DateCheck("M0032_ROC_DT", "M0090_INFO_COMPLETED_DT", tempm0032rocdate, InfoCompletedDate, loc_OASIS_error_set, ">")
        DateCheck("M0032_ROC_DT", "M0903_LAST_HOME_VISIT", tempm0032rocdate, HomeVisitDate, loc_OASIS_error_set, ">")
        DateCheck("M0032_ROC_DT", "M0906_DC_TRAN_DTH_DT", tempm0032rocdate, dateofdisch, loc_OASIS_error_set, ">")
        DateCheck("M0032_ROC_DT", "LOCK_DATE", tempm0032rocdate, lockdate, loc_OASIS_error_set, ">")
        DateCheck("M0090_INFO_COMPLETED_DT", "LOCK_DATE", InfoCompletedDate, lockdate, loc_OASIS_error_set, ">")

        ' Reason 03 is checked here rather than in the branch above. It adds DAYDIFF2 between
        ' M0032 and M0090 and DAYDIFF14 between M0180 and M0032.
        If asmt_reason = "03" Then
            DateCheck("M0032_ROC_DT", "M0090_INFO_COMPLETED_DT", tempm0032rocdate, InfoCompletedDate, loc_OASIS_error_set, "DAYDIFF2")
        End If

        If asmt_reason = "03" Then
            DateCheck("M0180_INP_DISCHARGE_DT", "M0032_ROC_DT", dischdate, tempm0032rocdate, loc_OASIS_error_set, "DAYDIFF14")
        End If

        'Have 7 day window between completed date and lock date for an original submission
        If Len(Trim(lockdate)) = 10 And OASIS_vars("CORRECTION_NUM").Data = "00" Then
            DateCheck("M0090_INFO_COMPLETED_DT", "LOCK_DATE", InfoCompletedDate, lockdate, loc_OASIS_error_set, "DAYDIFF7")
        ElseIf OASIS_vars("CORRECTION_NUM").Data = "00" Then
            DateCheck("M0090_INFO_COMPLETED_DT", "TODAY", InfoCompletedDate, Format(Now(), "MM/dd/yyyy"), loc_OASIS_error_set, "DAYDIFF7")
        End If

        ' Each reason picks the date to test against this effective date. The start of care is
        ' used for reasons 01 and 02, the resumption date for 03, M0090 for 04 and 05, and the
        ' discharge date for all other reasons.
        LocDateOASISEffective = "07/19/1999"

        'warn when M0030_START_CARE_DT is prior to July 19, 1999 for start of care or resumption of care assessments
        If asmt_reason = "01" Or asmt_reason = "02" Then
            If locstartdate <> Nothing Then
                If DateValue(locstartdate) < DateValue(LocDateOASISEffective) Then
                    Build_Error_Collection("EFFECTIVE_DT", -1, "The State System may not accept an assessment with effective date prior to July 19, 1999.", "WARNING", loc_OASIS_error_set)
                End If
            End If
        ElseIf asmt_reason = "03" Then
            'M0032_ROC_DT is prior to July 19, 1999 - resumption of care or transfer
            If tempm0032rocdate <> Nothing Then
                If DateValue(tempm0032rocdate) < DateValue(LocDateOASISEffective) Then
                    Build_Error_Collection("EFFECTIVE_DT", -1, "The State System may not accept an assessment with effective date prior to July 19, 1999.", "WARNING", loc_OASIS_error_set)
                End If
            End If
        ElseIf asmt_reason = "04" Or asmt_reason = "05" Then 'recertification or other follow up
            'M0090 is prior to July 19, 1999 - recertification
            If InfoCompletedDate <> Nothing Then
                If DateValue(InfoCompletedDate) < DateValue(LocDateOASISEffective) Then
                    Build_Error_Collection("EFFECTIVE_DT", -1, "The State System may not accept an assessment with effective date prior to July 19, 1999.", "WARNING", loc_OASIS_error_set)
                End If
            End If
        Else ' discharge and death (do not check anything but M0906 <This includes all assessment reasons that do not fit the categories above>
            If dateofdisch <> Nothing Then
                If DateValue(dateofdisch) < DateValue(LocDateOASISEffective) Then
                    Build_Error_Collection("EFFECTIVE_DT", -1, "The State System may not accept an assessment with effective date prior to July 19, 1999.", "WARNING", loc_OASIS_error_set)
                End If
            End If
        End If
        ' SSN and patient identification check for duplicates
        If CorrectionReason = "2" And ProcessDataConn Then
            If Trim(OASIS_vars("M0064_SSN").Data) <> Nothing Then

                ' Quotes are doubled in the SSN and patient ID before they are placed in the
                ' query. A match in either table adds its own error, so one SSN can be reported
                ' twice.
                rsresident = OpenRecordset("select * from residents where m0064_ssn='" & Replace(CStr(OASIS_vars("M0064_SSN").Data), "'", "''") & "' and fu_resid <> '" & Replace(currentpatient, "'", "''") & "'", ModuleDataConn)
                If rsresident.Tables("BASE").Rows.Count > 0 Then
                    ' If any other patient than the current patient contains the social security number
                    ' then the error should be recorded.
                    Build_Error_Collection("M0064_SSN", -1, "The M0064_SSN value is already assigned to another patient", "ERROR", loc_OASIS_error_set)
                End If
                rsresident.Dispose()

                rsresident = OpenRecordset("select * from hha where m0064_ssn='" & Replace(CStr(OASIS_vars("M0064_SSN").Data), "'", "''") & "' and fu_resid <> '" & Replace(currentpatient, "'", "''") & "'", ModuleDataConn)
                If rsresident.Tables("BASE").Rows.Count > 0 Then
                    ' If any other patient than the current patient contains the social security number
                    ' then the error should be recorded.
                    Build_Error_Collection("M0064_SSN", -1, "The M0064_SSN value is already assigned to another patient", "ERROR", loc_OASIS_error_set)
                End If
                rsresident.Dispose()

            End If

            ' A blank first name is matched with "is Null". The birth date used is the mm/dd/yyyy
            ' value the loop saved, including "01" defaults, so it must match the stored format of
            ' m0066_pat_birth_dt.
            rsresident = OpenRecordset("select * from residents where m0040_pat_fname" & IIf(Trim(OASIS_vars("M0040_PAT_FNAME").Data) = Nothing, " is Null", "='" & Replace(Trim(OASIS_vars("M0040_PAT_FNAME").Data), "'", "''") & "'") & " and m0066_pat_birth_dt='" & Replace(Trim(locdob), "'", "''") & "' and m0040_pat_lname='" & Replace(Trim(OASIS_vars("M0040_PAT_LNAME").Data), "'", "''") & "' and m0069_pat_gender='" & Replace(Trim(OASIS_vars("M0069_PAT_GENDER").Data), "'", "''") & "' and fu_resid <> '" & Replace(currentpatient, "'", "''") & "'", ModuleDataConn)
            If rsresident.Tables("BASE").Rows.Count > 0 Then
                Build_Error_Collection("DUPLICATE", -1, "The patient identification fields (first name, last name, gender, DOB) have already been assigned to another patient", "ERROR", loc_OASIS_error_set)
            End If
            rsresident.Dispose()

            rsresident = OpenRecordset("select * from hha where m0040_pat_fname" & IIf(Trim(OASIS_vars("M0040_PAT_FNAME").Data) = Nothing, " is Null", "='" & Replace(Trim(OASIS_vars("M0040_PAT_FNAME").Data), "'", "''") & "'") & " and m0066_pat_birth_dt='" & Replace(Trim(locdob), "'", "''") & "' and m0040_pat_lname='" & Replace(Trim(OASIS_vars("M0040_PAT_LNAME").Data), "'", "''") & "' and m0069_pat_gender='" & Replace(Trim(OASIS_vars("M0069_PAT_GENDER").Data), "'", "''") & "' and fu_resid <> '" & Replace(currentpatient, "'", "''") & "'", ModuleDataConn)
            If rsresident.Tables("BASE").Rows.Count > 0 Then
                Build_Error_Collection("DUPLICATE", -1, "The patient identification fields (first name, last name, gender, DOB) have already been assigned to another patient", "ERROR", loc_OASIS_error_set)
            End If
            rsresident.Dispose()
        End If

        Exit Sub

' Reached from any runtime error after the handler was set. Errors already added stay in the
' collection, the user sees a message box, and one FATAL entry is appended before the open
' recordset is disposed.
Errorcheck_110_OASIS_Err:
        MsgBox("An error occurred in Errorcheck_110_OASIS.  Please see your system administrator." & vbCr & vbCr & "Error is:  " & Err.Description, MsgBoxStyle.Critical)
        Build_Error_Collection("FATAL", -1, "An error occurred in Errorcheck_110_OASIS.", "FATAL", loc_OASIS_error_set)


        If rsresident IsNot Nothing Then rsresident.Dispose()
        Exit Sub
    End Sub


End Module
