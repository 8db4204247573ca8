' Field-level checks for OASIS validation. DateCheck and ValidAge compare date values and add
' ERROR or WARNING entries to the caller's error collection through Build_Error_Collection.
' IsState, IsAlphanumeric and IsUpperCase are plain tests on a single value. Get_Assessment_Number
' queries the hha and hhc tables to find the position of a reason 03 or 04 assessment within one
' patient's start-of-care episode. All but IsUpperCase show runtime errors in a message box
' instead of raising them, so callers get default results.
Partial Module basOASISValidate

    ''' <summary>
    ''' Compares Date1 (field str1) with Date2 (field str2) using the operator in locoption, and
    ''' adds one entry when that comparison holds; the option names the failing condition, not the
    ''' required one. Either field name may be the literal TODAY, in which case the error is filed
    ''' under the other name.
    ''' </summary>
    Private Sub DateCheck(ByVal str1 As String, ByVal str2 As String, ByVal Date1 As String, ByVal Date2 As String, ByRef loc_OASIS_error_set As Collection, ByVal locoption As String)
        'This function is used to check one two date values to enforce date checking rules. 
        'For example:  Check should earlier than Received 


        On Error GoTo ErrorHandler

        Dim locDaysDifference As Integer
        Dim a_loc_str As String

        ' The location text joins both names as "str2 & str1" but drops whichever one is TODAY; if
        ' both are TODAY, the result is just TODAY.
        If Trim(str1) <> "TODAY" And Trim(str2) <> "TODAY" Then
            a_loc_str = Trim(str2) + " & " + Trim(str1)
        ElseIf Trim(str1) = "TODAY" Then
            a_loc_str = Trim(str2)
        Else
            a_loc_str = Trim(str1)
        End If

        ' Blank or short values (fewer than ten characters after trimming) end the check with no
        ' message, so incomplete dates are never compared.
        If Len(Trim(Date1)) < 10 Or Len(Trim(Date2)) < 10 Then
            Exit Sub
        End If

        If locoption = ">=" Then
            If DateValue(Date1) >= DateValue(Date2) Then
                Call Build_Error_Collection(IIf(Trim(str2) = "TODAY", str1, str2), -1, "Date " + Trim(str2) + "(" + Date2 + ") must be later than date " + Trim(str1) + "(" + Date1 + ")", "ERROR", loc_OASIS_error_set, a_loc_str, Nothing)
            End If
        ElseIf locoption = ">" Then
            If DateValue(Date1) > DateValue(Date2) Then
                Call Build_Error_Collection(IIf(Trim(str2) = "TODAY", str1, str2), -1, "Date " + Trim(str2) + "(" + Date2 + ") must be same as or later than date " + Trim(str1) + "(" + Date1 + ")", "ERROR", loc_OASIS_error_set, a_loc_str, Nothing)
            End If
        ElseIf locoption = "<" Then
            If DateValue(Date1) < DateValue(Date2) Then
                Call Build_Error_Collection(IIf(Trim(str2) = "TODAY", str1, str2), -1, "Date " + Trim(str2) + "(" + Date2 + ") must be same as or earlier than date " + Trim(str1) + "(" + Date1 + ")", "ERROR", loc_OASIS_error_set, a_loc_str, Nothing)
            End If
        ElseIf UCase(Mid(locoption, 1, 7)) = "DAYDIFF" Then
            ' The day limit follows the first seven characters: "DAYDIFF 30" gives Mid from
            ' position 8 = " 30", so the limit is 30; text that Val cannot read gives 0.
            locDaysDifference = Val(Trim(Mid(locoption, 8))) 'Returns the integer of the Val of the Numeric field (for agency constraint, valid date range)

            ' DateDiff counts Date2 minus Date1 in days, so with a 30-day limit a Date2 31 days
            ' after Date1 raises a WARNING, while a Date2 before Date1 gives a negative count and
            ' never exceeds a non-negative limit.
            If DateDiff("d", DateValue(Date1), DateValue(Date2)) > locDaysDifference Then
                Call Build_Error_Collection(IIf(Trim(str2) = "TODAY", str1, str2), -1, "Difference between " + Trim(str2) + "(" + Date2 + ") and " + Trim(str1) + "(" + Date1 + ") should be no more than " + CStr(locDaysDifference) + " days " + "(" + Trim(DateDiff("d", DateValue(Date1), DateValue(Date2))) + ")", "WARNING", loc_OASIS_error_set, a_loc_str, Nothing)
            End If
        End If

        Exit Sub

' A date string that DateValue cannot parse lands here; the user sees a message box and no entry
' is added.
ErrorHandler:
        MsgBox("Error in function Datecheck:  " & Err.Description)
    End Sub

    Private Function IsUpperCase(ByVal value As String) As Boolean
        ' Strings with no letters, including the empty string, equal their upper-case form and so
        ' return True.
        Return value = value.ToUpper
    End Function

    Private Function IsState(ByVal locstate As String) As Boolean
        On Error GoTo ErrorHandler

        IsState = False
        ' Wrapping both the list and the code in semicolons lets only whole two-letter entries
        ' match: "A" searches for ";A;" and fails, and an empty code searches for ";;" and returns
        ' False.
        If InStr(";FM;MH;PW;MP;AS;AL;AK;AZ;AR;CA;CO;CT;DE;DC;FL;GA;HI;ID;IL;IN;IA;KS;KY;LA;ME;MD;MA;MI;MN;MS;MO;MT;NE;NV;NH;NJ;NM;NY;NC;ND;OH;OK;OR;PA;PR;RI;SC;SD;TN;TX;UT;VT;VA;WA;WV;WI;WY;VI;GU;", ";" & locstate & ";") > 0 Then
            IsState = True
        End If

        Exit Function

ErrorHandler:
        MsgBox("Error in function IsState:  " & Err.Description)
    End Function

    ''' <summary>
    ''' The result is an Integer, so the Boolean assignments store 0 for False and -1 for True.
    ''' </summary>
    Private Function IsAlphanumeric(ByVal cString As Object, ByVal locopt As Object) As Integer
        On Error GoTo ErrorHandler

        Dim count As Integer

        IsAlphanumeric = False

        ' With locopt SPACE a blank is also allowed; otherwise only ASCII letters, digits and
        ' underscore pass. The first character outside the set exits with the preset False, and an
        ' empty string skips the loop and returns True.
        If locopt = "SPACE" Then
            For count = 1 To Len(cString)
                If InStr("ABCDEFGHIJKLMNOPQRSTUVWXYZabcdefghijklmnopqrstuvwxyz1234567890_ ", Mid(cString, count, 1)) = 0 Then
                    Exit Function
                End If

            Next

        Else
            For count = 1 To Len(cString)
                If InStr("ABCDEFGHIJKLMNOPQRSTUVWXYZabcdefghijklmnopqrstuvwxyz1234567890_", Mid(cString, count, 1)) = 0 Then
                    Exit Function
                End If

            Next
        End If

        IsAlphanumeric = True

        Exit Function

ErrorHandler:
        MsgBox("Error in function IsAlphanumeric:  " & Err.Description)
    End Function

    ''' <summary>
    ''' Adds an ERROR for field datename when the date in locdata is MaxAge or more years before
    ''' today. The collection is passed ByVal but is a reference, so entries added here reach the
    ''' caller.
    ''' </summary>
    Private Sub ValidAge(ByVal i As Integer, ByVal datename As String, ByVal locdata As String, ByVal loc_OASIS_error_set As Collection, ByVal Location As String, ByVal MaxAge As Integer)

        'Check's the SOC date and demographic birthday
        'Birth date may not show an age over XXX years old. Please review age & Birth Date on face page <M0066>

        On Error GoTo ErrorHandler
        Dim LocDate As Date
        Dim locmonth As Integer
        Dim locday As Integer

        ' Assigning the string to a Date converts it; an unparsable value jumps to the handler and
        ' no entry is added.
        LocDate = locdata
        locmonth = LocDate.Month
        locday = LocDate.Day

        ' DateDiff with "yyyy" counts calendar-year boundaries, not full years, so a difference
        ' above MaxAge is always too old, but one equal to MaxAge needs the month and day test
        ' below.
        If DateDiff("yyyy", locdata, Now) > MaxAge Then
            Call Build_Error_Collection(datename, i, datename & " is invalid.  The difference between today's date and " & datename & " cannot be greater than " & Trim(Str(MaxAge)) & " years.", "ERROR", loc_OASIS_error_set, Location, Nothing)
            Exit Sub
        End If

        ' With MaxAge 120 and a birth year 120 years back, a birth month earlier than this month,
        ' or the same month on or before today's day, means the anniversary has been reached and
        ' is flagged; a later month or day is not.
        If DateDiff("yyyy", locdata, Now) = MaxAge Then
            If locmonth < Now.Month Then
                Call Build_Error_Collection(datename, i, datename & " is invalid.  The difference between today's date and " & datename & " cannot be greater than " & Trim(Str(MaxAge)) & " years.", "ERROR", loc_OASIS_error_set, Location, Nothing)
            ElseIf locmonth = Now.Month And locday <= (Now).Day Then
                Call Build_Error_Collection(datename, i, datename & " is invalid.  The difference between today's date and " & datename & " cannot be greater than " & Trim(Str(MaxAge)) & " years.", "ERROR", loc_OASIS_error_set, Location, Nothing)
            End If
        End If
        Exit Sub

ErrorHandler:
        MsgBox("Error in function ValidAge:  " & Err.Description)

    End Sub

    ''' <summary>
    ''' Counts which numbered 03/04 assessment the record CurrentQID is within the episode given by
    ''' CurrentPatient and start_date, reading rows from both hha and hhc.
    ''' </summary>
    Private Function Get_Assessment_Number(ByVal CurrentPatient As String, ByVal complete_date As String, ByVal agency_id As String, ByVal start_date As String, ByVal assmt_reason As String, ByVal importing As Boolean, ByVal ModuleDataConn As String, ByVal CurrentQID As String) As Integer

        Dim assess_number As Integer
        Dim locSQL As String
        Dim locSQL1 As String
        Dim locRS As DataSet
        Dim locRowCount As Long
        Dim locCounter As Integer
        Dim locAssessDate As Date
        Dim locLosDays As Integer
        Dim locCompleteDate As String
        Dim locMatch As Boolean = False

        'This function returns the new assessment
        assess_number = 0

        On Error GoTo ErrorHandler
        ' Single quotes are doubled because these values are spliced straight into the SQL text.
        Dim locPatient As String = Replace(CurrentPatient, "'", "''")
        Dim locStartDate As String = Replace(start_date, "'", "''")

        ' Within each group sharing the first three characters of sequence, only rows at the
        ' highest correction_num are kept, so earlier corrections of one assessment are not
        ' counted twice; the UNION ALL adds the same rows from hhc, and the whole set is ordered
        ' by sequence.
        locSQL1 = "select qid,m0100_assmt_reason,m0090_info_completed_dt,correction_num,sequence " & _
                  "from hha a " & _
                  "where a.fu_resid='" & locPatient & "' and a.m0030_start_care_dt='" & locStartDate & "' " & _
                  "and (a.m0100_assmt_reason = '04' or a.m0100_assmt_reason = '03') " & _
                  "and a.correction_num=(select max(b.correction_num) from hha b where b.fu_resid='" & locPatient & "' " & _
                  "and b.m0030_start_care_dt='" & locStartDate & "' and (b.m0100_assmt_reason='04' or b.m0100_assmt_reason = '03') " & _
                  "and mid$(a.sequence,1,3)=mid$(b.sequence,1,3)) "

        locSQL = locSQL1 & " UNION ALL select qid,m0100_assmt_reason,m0090_info_completed_dt,correction_num,sequence " & _
                 "from hhc c " & _
                  "where c.fu_resid='" & locPatient & "' and c.m0030_start_care_dt='" & locStartDate & "' " & _
                  "and (c.m0100_assmt_reason = '04' or c.m0100_assmt_reason = '03') " & _
                  "and c.correction_num=(select max(d.correction_num) from hhc d where d.fu_resid='" & locPatient & "' " & _
                  "and d.m0030_start_care_dt='" & locStartDate & "' and (d.m0100_assmt_reason='04' or d.m0100_assmt_reason = '03') " & _
                  "and mid$(c.sequence,1,3)=mid$(d.sequence,1,3)) order by sequence"

        locRS = Transaction.OpenRecordset(locSQL, ModuleDataConn)

        With locRS
            ' Rows are read from the table named BASE in the DataSet that
            ' Transaction.OpenRecordset returns.
            locRowCount = .Tables("BASE").Rows.Count
            ' revised 1/20/06 to allow correct counting if there are more than 2 resumption assessments
            assess_number = 0
            For locCounter = 0 To locRowCount - 1
                With .Tables("BASE").Rows.Item(locCounter)
                    If Not locMatch = True Then
                        ' Rows whose correction_num is 99 are never counted, but they still stop
                        ' the loop if they are the current record.
                        If .Item("correction_num") & Nothing <> "99" Then
                            If (.Item("m0100_assmt_reason") & Nothing) = "03" Then
                                ' The window for the next assessment ends on day (assess_number +
                                ' 1) * 60, counting start_date as day 1, so locLosDays is 60 for
                                ' the first window and 120 for the second.
                                locAssessDate = DateAdd("d", ((assess_number + 1) * 60), start_date)
                                locAssessDate = DateAdd("d", -1, locAssessDate)
                                locLosDays = DateDiff("d", start_date, locAssessDate) + 1
                                locCompleteDate = .Item("m0090_info_completed_dt") & Nothing
                                ' An 03 row counts only if it was completed strictly between day
                                ' locLosDays - 4 and day locLosDays, which is days 57 to 59 for
                                ' the first window; one completed on day 55 adds nothing.
                                If (DateDiff("d", start_date, locCompleteDate) + 1) > (locLosDays - 4) And (DateDiff("d", start_date, locCompleteDate) + 1) < (locLosDays) Then
                                    ' The look-ahead needs a following row, and it is skipped when
                                    ' this row is the current record, since the loop ends there
                                    ' anyway.
                                    If locCounter < locRowCount - 1 And Not Trim(.Item("qid") & Nothing) = CurrentQID Then
                                        If (locRS.Tables("BASE").Rows.Item(locCounter + 1).Item("m0100_assmt_reason") & Nothing) = "04" Then
                                            If (DateDiff("d", start_date, locRS.Tables("BASE").Rows.Item(locCounter + 1).Item("m0090_info_completed_dt") & Nothing) + 1) > (locLosDays - 4) _
                                            And (DateDiff("d", start_date, locRS.Tables("BASE").Rows.Item(locCounter + 1).Item("m0090_info_completed_dt") & Nothing) + 1) < (locLosDays) Then
                                                ' A 04 completed in the same window right after a
                                                ' counted 03 is treated as part of it; locMatch
                                                ' leaves that row uncounted.
                                                locMatch = True
                                            End If
                                        End If
                                    End If
                                    assess_number = assess_number + 1
                                End If
                            Else
                                ' Any row that is not 03 (so an 04, given the query's filter)
                                ' always counts.
                                assess_number = assess_number + 1
                            End If
                        End If
                        ' Counting stops at the current record, which has already been counted, so
                        ' the total is its own position.
                        If Trim(.Item("qid") & Nothing) = CurrentQID Then
                            Exit For
                        End If
                    Else
                        ' The paired 04 row is left uncounted, and the flag is cleared so that the
                        ' row after it is judged normally.
                        locMatch = False
                        If Trim(.Item("qid") & Nothing) = CurrentQID Then
                            Exit For
                        End If
                    End If
                End With
            Next
        End With
        locRS.Dispose()
        ' When importing, a count of 0 (no qualifying row up to the current record) is raised to
        ' 1; other callers get 0.
        If Not importing = True Then
            Get_Assessment_Number = assess_number
        Else
            If assess_number = 0 Then
                Get_Assessment_Number = assess_number + 1
            Else
                Get_Assessment_Number = assess_number
            End If
        End If

        Exit Function

' After a failure the function returns the Integer default of 0, because the result is only
' assigned after the loop.
ErrorHandler:
        MsgBox("Error in get_assessment_number:  " & Err.Description)
        If locRS IsNot Nothing Then locRS.Dispose()

    End Function

End Module
