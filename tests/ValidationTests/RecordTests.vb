Imports OASIS_Validation
Imports Xunit

Public Class RecordTests

    <Fact>
    Public Sub CleanRecordsOfEveryLayoutVersionPass()
        ' AsVersion turns a clean sample into another layout version, with dates inside that
        ' version's window, so layouts 01.10, 01.40 and 01.50 are covered without sample files of
        ' their own.
        For Each record As String In {Rec("104"), Rec("120"), AsVersion("120", "01.10", "20010315"), Rec("130"), _
                                      AsVersion("130", "01.40", "20050315"), AsVersion("130", "01.50", "20070315"), Rec("160"), Rec("200")}
            Assert.Empty(Check(record))
        Next
        ' An unknown SSN may be sent as asterisks; the item then reads as unknown.
        Assert.Empty(Check(Patch(Rec("130"), "M0064_SSN", "", "M0064_SSN_UK", "*")))
    End Sub

    <Fact>
    Public Sub HeaderRecordsAreCheckedItemByItem()
        Assert.Empty(Check(Rec("header")))
        Dim faulty As String = Rec("header")
        ' Each Mid overwrites a field in place at its column. The name occupies 24 to 53, so 30
        ' spaces clear it entirely.
        Mid(faulty, 24, 30) = Space(30)         ' HDR_HHA_NAME
        Mid(faulty, 54, 4) = "mary"             ' HDR_CONTACT_NAME
        Mid(faulty, 94, 8) = "20101345"         ' HDR_FILE_DT
        Mid(faulty, 500, 1) = "X"               ' FILLER
        ' Position 1446 is DATA_END, the last character of the record.
        Mid(faulty, 1446, 1) = " "              ' DATA_END
        Dim findings() As String = Check(faulty)
        AssertFinding(findings, "ERROR: HDR_HHA_NAME - The value should not be blank")
        AssertFinding(findings, "ERROR: HDR_CONTACT_NAME - The value should be upper case")
        AssertFinding(findings, "ERROR: HDR_FILE_DT - Invalid Date")
        AssertFinding(findings, "ERROR: FILLER - The value should be blank")
        AssertFinding(findings, "FATAL: OASIS_STRING - The DATA_END value must be %.")
        ' Exactly five findings, one per change, so no other check may react to the altered
        ' header.
        Assert.Equal(5, findings.Length)
    End Sub

    <Fact>
    Public Sub TrailerRecordsNeedAZeroFilledCountAndTheFullLength()
        Assert.Empty(Check(Rec("trailer")))
        ' "   4A " keeps the six-character width of 000004 but is neither zero-filled nor all
        ' digits.
        Dim findings() As String = Check(Replace(Rec("trailer"), "000004", "   4A "))
        AssertFinding(findings, "FATAL: TOT_REC - The total record count must be 6 digits, zero-filled")
        ' Check keeps at most 1446 characters, so a 1400-character trailer reaches the checker
        ' whole and fails the length test.
        findings = Check(Left(Rec("trailer"), 1400))
        AssertFinding(findings, "FATAL: OASIS_STRING - The Z1 record is not 1448 bytes in length.")
    End Sub

    ' The 1.04 checker and the 1.10/1.20 checker are separate routines; each is shown the same kinds
    ' of mistake. The 1.04 form has M0170 where the later forms have M0175.
    <Fact>
    Public Sub Checkers104And110CatchMistakes()
        ' Columns: sample name, checklist item prefix, that checker's wording for an empty
        ' checklist, a completion date just outside the form's window, and the end of the expected
        ' message. 20001001 is the first date the 1.04 form refuses, and 20000831 is the day
        ' before the 1.20 window opens.
        Dim cases(,) As String = { _
            {"104", "M0170", "No options in the checklist were selected", "20001001", "date must be prior to 10/01/2000 for a 1.04 assessment."}, _
            {"120", "M0175", "No options in checklist selected", "20000831", "date must be on or after 09/01/2000 for a 1.20 assessment."}}
        For i As Integer = 0 To 1
            Dim record As String = Rec(cases(i, 0))
            ' Each Patch starts from the clean record, so every assertion sees one mistake alone.
            AssertFinding(Check(Patch(record, "M0030_START_CARE_DT", "")), "ERROR: M0030_START_CARE_DT - The value should not be blank")
            AssertFinding(Check(Patch(record, "M0069_PAT_GENDER", "3")), "FATAL: M0069_PAT_GENDER - The value '3' is not allowed")
            AssertFinding(Check(Patch(record, "M0066_PAT_BIRTH_DT", "19301345")), "ERROR: M0066_PAT_BIRTH_DT - Invalid Date (13/45/1930)")
            ' Checking the hospital box raises a finding on the none box, so the clean sample must
            ' have the none box checked.
            AssertFinding(Check(Patch(record, cases(i, 1) & "_DC_HOSP", "1")), "FATAL: " & cases(i, 1) & "_NONE_14_DAYS - Value is checked so all other values in checklist should be cleared")
            ' Clearing the none box leaves no option checked, and the finding is reported under
            ' the checklist's IV infusion item.
            AssertFinding(Check(Patch(record, "M0250_THH_NONE_ABOVE", "0")), "ERROR: M0250_THH_IV_INFUSION - " & cases(i, 2))
            AssertFinding(Check(Patch(record, "M0090_INFO_COMPLETED_DT", cases(i, 3))), "FATAL: M0090_INFO_COMPLETED_DT - The M0090_INFO_COMPLETED_DT " & cases(i, 4))
        Next
    End Sub

    ' Layouts 1.30 to 1.60 run the 1.10/1.20 checks with their own M0090 window and the
    ' B1-1202 skips.
    <Fact>
    Public Sub Versions130To160KeepTheirOwnM0090Window()
        ' Each date sits just past a boundary. 20021215 is the day before the 1.30 window, and
        ' 20071227 is refused because the 1.40 end date is exclusive. 20060620 precedes the 1.50
        ' window, and 20100101 is the first date outside 1.60.
        AssertFinding(Check(Patch(Rec("130"), "M0090_INFO_COMPLETED_DT", "20021215")), "FATAL: M0090_INFO_COMPLETED_DT - The M0090_INFO_COMPLETED_DT date must be on or after 12/16/2002 for a 1.30 assessment.")
        AssertFinding(Check(AsVersion("130", "01.40", "20071227")), "FATAL: M0090_INFO_COMPLETED_DT - The M0090_INFO_COMPLETED_DT date must be before 12/27/2007 for a 1.40 assessment.")
        AssertFinding(Check(AsVersion("130", "01.50", "20060620")), "FATAL: M0090_INFO_COMPLETED_DT - The M0090_INFO_COMPLETED_DT date must be on or after 06/21/2006 for a 1.50 assessment.")
        AssertFinding(Check(Patch(Rec("160"), "M0090_INFO_COMPLETED_DT", "20100101")), "FATAL: M0090_INFO_COMPLETED_DT - The M0090_INFO_COMPLETED_DT date must be before 01/01/2010 for a 1.60 assessment.")
        AssertFinding(Check(Patch(Rec("160"), "M0110_EPISODE_TIMING", "03")), "FATAL: M0110_EPISODE_TIMING - The value '03' is not allowed")
        ' M0440 = 0 skips the wound items, which must then be blank.
        AssertFinding(Check(Patch(Rec("130"), "M0445_PRESS_ULCER", "1")), "ERROR: M0445_PRESS_ULCER - The value should be blank (1)")
    End Sub

    <Fact>
    Public Sub Checker200CatchesMistakes()
        Dim record As String = Rec("200")
        ' 20091231 is the day before 2.00 accepts, so the 1.60 and 2.00 windows meet at 01/01/2010
        ' with no gap.
        AssertFinding(Check(Patch(record, "M0090_INFO_COMPLETED_DT", "20091231")), "FATAL: M0090_INFO_COMPLETED_DT - The M0090_INFO_COMPLETED_DT date must be on or after 01/01/2010 for a 2.00 assessment.")
        AssertFinding(Check(Patch(record, "M1100_PTNT_LVG_STUTN", "")), "ERROR: M1100_PTNT_LVG_STUTN - The value should not be blank")
        AssertFinding(Check(Patch(record, "M1200_VISION", "07")), "FATAL: M1200_VISION - The value '07' is not allowed")
        AssertFinding(Check(Patch(record, "M0066_PAT_BIRTH_DT", "19300230")), "ERROR: M0066_PAT_BIRTH_DT - Invalid Date (02/30/1930)")
        AssertFinding(Check(Patch(record, "M1030_THH_IV_INFUSION", "1")), "FATAL: M1030_THH_NONE_ABOVE - Value is checked so all other values in checklist should be cleared")
        AssertFinding(Check(Patch(record, "M1030_THH_NONE_ABOVE", "0")), "ERROR: M1030_THH - No options in checklist selected")
        ' With an SSN present in the sample, the unknown flag must stay 0.
        AssertFinding(Check(Patch(record, "M0064_SSN_UK", "1")), "ERROR: M0064_SSN_UK - The value should be zero but is not (1)")
        ' Patch pads values on the right, so " 999.99" keeps its leading space and is looked up,
        ' which only warns. "250.00" lands left-aligned and is refused by the format rule instead.
        AssertFinding(Check(Patch(record, "M1020_PRIMARY_DIAG_ICD", " 999.99")), "WARNING: M1020_PRIMARY_DIAG_ICD -  999.99 is not a valid ICD-9-CM diagnosis code")
        AssertFinding(Check(Patch(record, "M1020_PRIMARY_DIAG_ICD", "250.00")), "ERROR: M1020_PRIMARY_DIAG_ICD - The ICD9 code must be")
        ' A discharge (RFA 09) does not ask the start-of-care items.
        AssertFinding(Check(Patch(record, "M0100_ASSMT_REASON", "09")), "ERROR: M1100_PTNT_LVG_STUTN - The value should be blank (02)")
    End Sub

    <Fact>
    Public Sub IgnoreExtraDataDecidesWhetherDataInABlankFieldIsReported()
        Dim record As String = Patch(Rec("130"), "FILLER_106", "EXTRA")
        ' With ignoreExtraData False, the filler text is an error; with True, the same record has
        ' no findings at all.
        AssertFinding(Check(record, False), "ERROR: FILLER_106 - The value should be blank (EXTRA)")
        Assert.Empty(Check(record, True))
    End Sub

End Class
