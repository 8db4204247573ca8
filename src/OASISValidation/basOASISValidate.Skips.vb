Partial Module basOASISValidate
    Private Sub Initialize_130_Skips(ByVal locrec_type As String, ByRef OASIS_Vars As Collection)
        ' A name that is not in the collection raises an error. Flags already set stay set, later
        ' rules are not applied, and the sub returns normally after the message box.
        On Error GoTo ErrHandler
        ' Set for every record type, before any answer is checked.
        OASIS_Vars("MASK_VERSION_CD").SkipMe = "Y"


        ' Types 01 to 05 all share the same HIPPS rule. Other record types never skip HIPPS_CODE
        ' or HIPPS_VERSION here.
        If locrec_type = "01" Or locrec_type = "02" Or locrec_type = "03" Then

            'Disable HIPPS_CODE and HIPPS_VERSION if (M0825)THERAPY_NEED is NA, Encryption off 3802
            If Trim(OASIS_Vars("M0825_THERAPY_NEED").Data) = "NA" Then
                OASIS_Vars("HIPPS_CODE").SkipMe = "Y"
                OASIS_Vars("HIPPS_VERSION").SkipMe = "Y"
            End If

        ElseIf locrec_type = "04" Or locrec_type = "05" Then

            'Disable HIPPS_CODE and HIPPS_VERSION if (M0825)THERAPY_NEED is NA, Encryption off 3802
            If Trim(OASIS_Vars("M0825_THERAPY_NEED").Data) = "NA" Then
                OASIS_Vars("HIPPS_CODE").SkipMe = "Y"
                OASIS_Vars("HIPPS_VERSION").SkipMe = "Y"
            End If

        End If

        Initialize_Common_Skips(locrec_type, OASIS_Vars, "M0175_NONE_14_DAYS")

        Exit Sub
        ' //////////////////////////////////////////////////////////////////////
ErrHandler:     ' //////////////////////////////////////////////////////////////////////
        MsgBox("Error in Initialize_130_Skips:  " + Err.Description)
    End Sub

    Private Sub Initialize_104_Skips(ByVal locrec_type As String, ByRef OASIS_Vars As Collection)
        ' Form B1-1098 has M0170 where later forms have M0175, and no HIPPS or M0825 items.
        On Error GoTo ErrHandler
        OASIS_Vars("MASK_VERSION_CD").SkipMe = "Y"

        Initialize_Common_Skips(locrec_type, OASIS_Vars, "M0170_NONE_14_DAYS")

        Exit Sub
ErrHandler:
        MsgBox("Error in Initialize_104_Skips:  " + Err.Description)
    End Sub

    ''' <summary>
    ''' The skip rules that forms B1-1098 to B1-0108 share. It has no handler of its own, so an
    ''' error reaches the handler of the routine that called it.
    ''' </summary>
    Private Sub Initialize_Common_Skips(ByVal locrec_type As String, ByRef OASIS_Vars As Collection, ByVal locnone_14_days As String)
        Dim i As Integer

        'If the inpatient NONE_14_DAYS box (M0175, M0170 on 1.04) is 1 or blank Then skip (M0180) thru (M0190)
        If Trim(OASIS_Vars(locnone_14_days).Data) = "1" Or Trim(OASIS_Vars(locnone_14_days).Data) = vbNullString Then

            ' The range loops use each item's ExportOrder as an integer index into OASIS_Vars, so
            ' the collection must be stored in export order with ExportOrder equal to its 1-based
            ' position. Inserting an item out of order shifts every range. Blank or
            ' whitespace-only answers are treated as 1 here.
            For i = OASIS_Vars("M0180_INP_DISCHARGE_DT").ExportOrder To OASIS_Vars("M0190_14_DAY_INP2_ICD").ExportOrder
                OASIS_Vars(i).SkipMe = "Y"
            Next
        End If

        'Disable ROC data if not required
        'If (M0032)ROC_DT_NA=1 then disable (M0032)ROC_DT
        If Trim(OASIS_Vars("M0032_ROC_DT_NA").Data) = "1" Then
            OASIS_Vars("M0032_ROC_DT").SkipMe = "Y"
        End If

        ' if (M0063)MEDICARE_NA=1 then disable (M0063)MEDICARE_NUM
        If Trim(OASIS_Vars("M0063_MEDICARE_NA").Data) = "1" Then
            OASIS_Vars("M0063_MEDICARE_NUM").SkipMe = "Y"
        End If

        ' if (M0064)SSN_UK=1 then disable (M0064)SSN
        If Trim(OASIS_Vars("M0064_SSN_UK").Data) = "1" Then
            OASIS_Vars("M0064_SSN").SkipMe = "Y"
        End If

        ' if (M0065)MEDICAID_NA=1 then disable (M0065)MEDICAID_NUM
        If Trim(OASIS_Vars("M0065_MEDICAID_NA").Data) = "1" Then
            OASIS_Vars("M0065_MEDICAID_NUM").SkipMe = "Y"
        End If

        ' if (M0072)PHYSICIAN_UK = 1 Then disable (M0072)PHYSICIAN_ID
        If Trim(OASIS_Vars("M0072_PHYSICIAN_UK").Data) = "1" Then
            OASIS_Vars("M0072_PHYSICIAN_ID").SkipMe = "Y"
        End If


        'Disable (M0180) (INP_DISCHARGE_DT) if (M0180)INP_DSCHG_UNKNOWN=1
        'If (M0180)INP_DSCHG_UNKNOWN is 1 Then disable M0180_INP_DISCHARGE_DT
        If Trim(OASIS_Vars("M0180_INP_DSCHG_UNKNOWN").Data) = "1" Then
            OASIS_Vars("M0180_INP_DISCHARGE_DT").SkipMe = "Y"
        End If

        'Disable (M0210) (CHGREG_ICD1-4) if (M0200) (REG_CHG_14_DAYS) is 0 or blank
        'Updated to include (M0220) for record type 09
        If (Trim(OASIS_Vars("M0200_REG_CHG_14_DAYS").Data) = "0" Or Trim(OASIS_Vars("M0200_REG_CHG_14_DAYS").Data) = vbNullString) And (locrec_type = "01" Or locrec_type = "02" Or locrec_type = "03" Or locrec_type = "04" Or locrec_type = "05") Then
            ' A blank M0200 counts as 0. Record type 09 also skips through M0220, while other
            ' types stop at M0210_CHGREG_ICD4.
            For i = OASIS_Vars("M0210_CHGREG_ICD1").ExportOrder To OASIS_Vars("M0210_CHGREG_ICD4").ExportOrder
                OASIS_Vars(i).SkipMe = "Y"
            Next
        ElseIf (Trim(OASIS_Vars("M0200_REG_CHG_14_DAYS").Data) = "0" Or Trim(OASIS_Vars("M0200_REG_CHG_14_DAYS").Data) = vbNullString) And locrec_type = "09" Then
            For i = OASIS_Vars("M0210_CHGREG_ICD1").ExportOrder To OASIS_Vars("M0220_PRIOR_UNKNOWN").ExportOrder
                OASIS_Vars(i).SkipMe = "Y"
            Next

        End If

        'Disable (M0360) thru (M0380) if (M0350)AP_NONE or (M0350)AP_UNKNOWN is 1, or both are blank
        If Trim(OASIS_Vars("M0350_AP_NONE").Data) = "1" Or Trim(OASIS_Vars("M0350_AP_UNKNOWN").Data) = "1" Or _
            Trim(OASIS_Vars("M0350_AP_NONE").Data) = vbNullString And Trim(OASIS_Vars("M0350_AP_UNKNOWN").Data) = vbNullString Then

            ' And binds tighter than Or, so this fires when either box is 1 or when both are
            ' blank.
            For i = OASIS_Vars("M0360_PRIMARY_CAREGIVER").ExportOrder To OASIS_Vars("M0380_CA_UNKNOWN").ExportOrder
                OASIS_Vars(i).SkipMe = "Y"
            Next
        End If

        'If (M0360) PRIMARY_CAREGIVER is 00, UK or blank then disable (M0370) thru (M0380) CA_UNKNOWN
        If Trim(OASIS_Vars("M0360_PRIMARY_CAREGIVER").Data) = "00" Or Trim(OASIS_Vars("M0360_PRIMARY_CAREGIVER").Data) = "UK" Or Trim(OASIS_Vars("M0360_PRIMARY_CAREGIVER").Data) = vbNullString Then

            For i = OASIS_Vars("M0370_FREQ_PRM_ASSTANCE").ExportOrder To OASIS_Vars("M0380_CA_UNKNOWN").ExportOrder
                OASIS_Vars(i).SkipMe = "Y"
            Next
        End If

        'If (M0440) LESION_OPEN_WND is 0 or blank then disable (M0445) thru (M0488)
        If Trim(OASIS_Vars("M0440_LESION_OPEN_WND").Data) = "0" Or Trim(OASIS_Vars("M0440_LESION_OPEN_WND").Data) = vbNullString Then
            For i = OASIS_Vars("M0445_PRESS_ULCER").ExportOrder To OASIS_Vars("M0488_STAT_PRB_SURGWND").ExportOrder
                OASIS_Vars(i).SkipMe = "Y"
            Next
        End If

        'Disable (M0450) thru (M0464) if (M0445)PRESS_ULCER is 0 or blank
        If locrec_type = "04" Or locrec_type = "05" Then
            ' This runs after the M0440 block, so for types 04 and 05 it overwrites a Y set there
            ' with O. Only M0450 through M0460 become optional, and M0445 is not consulted.
            For i = OASIS_Vars("M0450_NBR_PRSULC_STG1").ExportOrder To OASIS_Vars("M0460_STG_PRBLM_ULCER").ExportOrder
                OASIS_Vars(i).SkipMe = "O"
            Next
        ElseIf Trim(OASIS_Vars("M0445_PRESS_ULCER").Data) = "0" Or Trim(OASIS_Vars("M0445_PRESS_ULCER").Data) = vbNullString Then
            For i = OASIS_Vars("M0450_NBR_PRSULC_STG1").ExportOrder To OASIS_Vars("M0464_STAT_PRBLM_PRSULC").ExportOrder
                OASIS_Vars(i).SkipMe = "Y"
            Next
        End If

        If locrec_type = "04" Or locrec_type = "05" Then
            ' Types 04 and 05 always make M0476 optional, whatever M0468 holds, and the M0470
            ' through M0476 skip rule never applies to them.
            OASIS_Vars("M0476_STAT_PRB_STASULC").SkipMe = "O"
        ElseIf Trim(OASIS_Vars("M0468_STASIS_ULCER").Data) = "0" Or Trim(OASIS_Vars("M0468_STASIS_ULCER").Data) = vbNullString Then
            For i = OASIS_Vars("M0470_NBR_STASULC").ExportOrder To OASIS_Vars("M0476_STAT_PRB_STASULC").ExportOrder
                OASIS_Vars(i).SkipMe = "Y"
            Next
        End If

        If locrec_type = "04" Or locrec_type = "05" Then
            ' The range starts and ends at M0488, so only that one item becomes optional.
            For i = OASIS_Vars("M0488_STAT_PRB_SURGWND").ExportOrder To OASIS_Vars("M0488_STAT_PRB_SURGWND").ExportOrder
                OASIS_Vars(i).SkipMe = "O"
            Next
        ElseIf Trim(OASIS_Vars("M0482_SURG_WOUND").Data) = "0" Or Trim(OASIS_Vars("M0482_SURG_WOUND").Data) = vbNullString Then
            For i = OASIS_Vars("M0484_NBR_SURGWND").ExportOrder To OASIS_Vars("M0488_STAT_PRB_SURGWND").ExportOrder
                OASIS_Vars(i).SkipMe = "Y"
            Next
        End If

        If locrec_type = "04" Or locrec_type = "05" Then
            OASIS_Vars("M0530_UR_INCONT_OCCURS").SkipMe = "O"
        ElseIf Trim(OASIS_Vars("M0520_UR_INCONT").Data) = "00" Or Trim(OASIS_Vars("M0520_UR_INCONT").Data) = "02" Or Trim(OASIS_Vars("M0520_UR_INCONT").Data) = vbNullString Then
            ' Answers 00, 02 or blank skip M0530 for every type except 04 and 05.
            OASIS_Vars("M0530_UR_INCONT_OCCURS").SkipMe = "Y"
        End If

        'Disable (M0820) CG_MGMT_EQUIP if (M0810) PAT_MGMT_EQUIP is NA or blank
        If Trim(OASIS_Vars("M0810_PAT_MGMT_EQUIP").Data) = "NA" Or Trim(OASIS_Vars("M0810_PAT_MGMT_EQUIP").Data) = vbNullString Then
            OASIS_Vars("M0820_CG_MGMT_EQUIP").SkipMe = "Y"
        End If

        'If (M0830)None or Unknown is 1, or either is blank, Then disable M0840
        If (Trim(OASIS_Vars("M0830_EC_NONE").Data) = "1" Or Trim(OASIS_Vars("M0830_EC_UNKNOWN").Data) = "1") Or _
           (Trim(OASIS_Vars("M0830_EC_NONE").Data) = vbNullString Or Trim(OASIS_Vars("M0830_EC_UNKNOWN").Data) = vbNullString) Then
            'Disable (M0840_ECR_MEDICATION) thru (M0840_ECR_UNKNOWN)
            For i = OASIS_Vars("M0840_ECR_MEDICATION").ExportOrder To OASIS_Vars("M0840_ECR_UNKNOWN").ExportOrder
                ' Unlike M0350, a single blank box is enough to skip M0840.
                OASIS_Vars(i).SkipMe = "Y"
            Next
        End If

        ' Only SkipMe changes, never Data, so the M0870 checks below still see the entered M0870
        ' answer even when this block skipped it.
        If Trim(OASIS_Vars("M0855_INPAT_FACILITY").Data) = "01" Then
            'Hospital
            For i = OASIS_Vars("M0870_DSCHG_DISP").ExportOrder To OASIS_Vars("M0880_AFDC_OTH_ASSIST").ExportOrder
                OASIS_Vars(i).SkipMe = "Y"
            Next i
            For i = OASIS_Vars("M0900_NH_THERAPY").ExportOrder To OASIS_Vars("M0900_NH_UNKNOWN").ExportOrder
                OASIS_Vars(i).SkipMe = "Y"
            Next i
        ElseIf Trim(OASIS_Vars("M0855_INPAT_FACILITY").Data) = "02" Or Trim(OASIS_Vars("M0855_INPAT_FACILITY").Data) = "04" Then
            'SNF
            For i = OASIS_Vars("M0870_DSCHG_DISP").ExportOrder To OASIS_Vars("M0900_NH_UNKNOWN").ExportOrder
                OASIS_Vars(i).SkipMe = "Y"
            Next i
        ElseIf Trim(OASIS_Vars("M0855_INPAT_FACILITY").Data) = "03" Then
            'Nursing Home
            For i = OASIS_Vars("M0870_DSCHG_DISP").ExportOrder To OASIS_Vars("M0895_HOSP_OTHER").ExportOrder
                OASIS_Vars(i).SkipMe = "Y"
            Next i
        ElseIf Trim(OASIS_Vars("M0855_INPAT_FACILITY").Data) = "NA" Then
            'Disable M0890 thru M0900 if M0855 is NA
            For i = OASIS_Vars("M0890_HOSP_RSN").ExportOrder To OASIS_Vars("M0900_NH_UNKNOWN").ExportOrder
                OASIS_Vars(i).SkipMe = "Y"
            Next i
        ElseIf Trim(OASIS_Vars("M0855_INPAT_FACILITY").Data) = vbNullString Then
            '2421 Disable (M0870-900) if M0855 = NULL
            For i = OASIS_Vars("M0870_DSCHG_DISP").ExportOrder To OASIS_Vars("M0900_NH_UNKNOWN").ExportOrder
                OASIS_Vars(i).SkipMe = "Y"
            Next i
        End If


        'Disable 0880_AFDC_NO_ASSIST thru 0900_NH_UNKNOWN if (M0870)DSCHG_DISP is 02,03,UK
        If Trim(OASIS_Vars("M0870_DSCHG_DISP").Data) = "02" Or Trim(OASIS_Vars("M0870_DSCHG_DISP").Data) = "03" Or Trim(OASIS_Vars("M0870_DSCHG_DISP").Data) = "UK" Then
            ' Codes 02, 03 and UK skip through M0900. A blank M0870 skips only the M0880 items.
            For i = OASIS_Vars("M0880_AFDC_NO_ASSIST").ExportOrder To OASIS_Vars("M0900_NH_UNKNOWN").ExportOrder
                OASIS_Vars(i).SkipMe = "Y"
            Next
        End If

        'Disable 0880_AFDC_NO_ASSIST thru 0880_AFDC_OTH_ASSIST if (M0870)DSCHG_DISP is blank
        If Trim(OASIS_Vars("M0870_DSCHG_DISP").Data) = vbNullString Then
            For i = OASIS_Vars("M0880_AFDC_NO_ASSIST").ExportOrder To OASIS_Vars("M0880_AFDC_OTH_ASSIST").ExportOrder
                OASIS_Vars(i).SkipMe = "Y"
            Next
        End If



        'Disable the ICD modifier that follows each diagnosis ICD from (M0230) thru (M0240) if that ICD is blank
        For i = OASIS_Vars("M0230_PRIMARY_DIAG_ICD").ExportOrder To OASIS_Vars("M0240_OTH_DIAG5_ICD").ExportOrder Step 2
            ' Step 2 assumes each diagnosis ICD is directly followed by its modifier, so item i+1
            ' is the modifier of ICD i. A range with an odd number of items would pair the wrong
            ' fields.
            If Trim(OASIS_Vars(i).Data) = vbNullString Then
                OASIS_Vars(i + 1).SkipMe = "Y"
            End If
        Next

    End Sub

End Module
