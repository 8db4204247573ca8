' Turns one assessment export record into printable form-report lines. It joins the screen-set
' layout held in a dictionary database with fixed-position slices of the export string.
' GenerateModuleFormReports runs on a BackgroundWorker and walks the screen set's fields in screen
' and view order. For each field it looks up the field's slice positions in a version-specific
' layout table, reads the value through Build_Datastring and appends clsFormReport lines through
' Build_Report_Form_Collection. Build_Header and Build_Footer fill separate header and footer
' collections from the same record and the caller's agency details.
Imports System.ComponentModel


Module basModuleFormReport

    ''' <summary>
    ''' Builds one flat collection of clsFormReport lines in screen order, reporting progress and
    ''' honouring cancellation through the worker. reportargs supplies the export string, screen set
    ''' name, spec version and screen selection.
    ''' </summary>
    Public Function GenerateModuleFormReports(ByVal reportargs As clsFormReportArgs, ByVal worker As BackgroundWorker, ByVal e As DoWorkEventArgs) As Collection

        Dim locsql As String
        Dim v, m, i, k, rowindex As Integer
        Dim gotmodule As Boolean
        Dim formreport_coll As New Collection
        Dim cnt As Integer = 0
        Dim prevmodule As String = Nothing
        Dim fieldprefix As String = Nothing
        Dim lastchoice_value As String = Nothing
        Dim lastchoice_title As String = Nothing
        Dim percent_complete As Integer = 0

        ' The result stays Nothing until the end, so an early Exit Function returns Nothing rather
        ' than a partial collection.
        GenerateModuleFormReports = Nothing

        ' A runtime error below shows its message and then resumes at the statement after the
        ' failing one, so the report goes on past a bad row instead of stopping.
        On Error GoTo ModuleFormError

        ' Four passes: the agency, patient and system flags, then the explicit screen list. Each
        ' pass whose screenlist is not "NONE;" reruns the screen-set query and adds its lines to
        ' the same collection.
        For i = 1 To 4
            Dim screenlist As String = "NONE;"
            If i = 1 And reportargs.DoAgency Then
                gotmodule = True
                screenlist = Nothing
            ElseIf i = 2 And reportargs.DoPatient Then
                gotmodule = True
                screenlist = Nothing
            ElseIf i = 3 And reportargs.DoSystem Then
                gotmodule = True
                screenlist = Nothing
            ElseIf i = 4 Then
                screenlist = Nothing
                ' Joins every ScreenArr entry with a trailing ";", so {"A","B"} becomes "A;B;" and
                ' screen names can be matched later by searching for ";name;". An array holding
                ' just "NONE" skips this pass.
                For k = 0 To UBound(reportargs.ScreenArr)
                    screenlist = screenlist & reportargs.ScreenArr(k) & ";"
                Next k
                If screenlist <> "NONE;" Then gotmodule = True
            End If

            ' gotmodule is only ever set and never cleared, so this exit is reached only when no
            ' flag and no screen list was selected in any pass.
            If i = 4 And Not gotmodule Then
                Exit Function
            End If

            If screenlist <> "NONE;" Then

                Dim asmt_spec_code As String

                ' Maps the spec version to the suffix of the layout table name, so "01.60" selects
                ' ModuleName & "160". "01.20" and "01.10" share one table, and unrecognised
                ' versions fall back to the "200" table.
                Select Case reportargs.AsmtSpec
                    Case "02.00"
                        asmt_spec_code = "200"
                    Case "01.60"
                        asmt_spec_code = "160"
                    Case "01.50"
                        asmt_spec_code = "150"
                    Case "01.40"
                        asmt_spec_code = "140"
                    Case "01.30"
                        asmt_spec_code = "130"
                    Case "01.20", "01.10"
                        asmt_spec_code = "120"
                    Case "1.04"
                        asmt_spec_code = "104"
                    Case Else
                        asmt_spec_code = "200"
                End Select

                ' Lists every field of the chosen screen set with its master definition and choice
                ' data, ordered by screen and then by position in the view, which is the order
                ' lines are emitted in. Quotes in the name are doubled for the SQL literal.
                locsql = "SELECT master.fieldname as thefieldname, master.fieldtitle as thefieldtitle, master.memotitle as thememotitle, " & _
                         "master.tag as thetag, master.edittype as theedittype, " & _
                         "SCREENLEVEL_XWALKTEST.screenname as thescreen, SCREENLEVEL_XWALKTEST.fieldtitle as thescreentitle, " & _
                         "fielddata, fieldvalue " & _
                         "FROM " & _
                         "(((SCREENSETS INNER JOIN SCREENLEVEL_XWALKTEST ON SCREENSETS.SCREENSETNAME = SCREENLEVEL_XWALKTEST.SCREENSETNAME) " & _
                         " INNER JOIN VIEWS ON SCREENLEVEL_XWALKTEST.SCREENNAME = VIEWS.SCREENNAME) " & _
                         " INNER JOIN MASTER ON VIEWS.fieldname=master.fieldname)   " & _
                         " WHERE screensets.screensetname='" & Replace(reportargs.ScreensetName, "'", "''") & "' " & _
                         " ORDER BY screenlevel_xwalktest.order,views.order;"

                Dim m_rs_base As DataSet = Transaction.OpenRecordset(locsql, ModuleDictConn)
                ' cnt counts the rows of this pass only and drives the percentage below.
                cnt = 0

                For rowindex = 0 To m_rs_base.Tables("BASE").Rows.Count - 1

                    ' Cancellation is checked once per field. It marks the DoWork arguments as
                    ' cancelled and ends this pass's row loop.
                    If worker.CancellationPending Then
                        e.Cancel = True
                        Exit For
                    End If

                    Dim row As DataRow = m_rs_base.Tables("BASE").Rows(rowindex)

                    ' Fetches the field's slice positions from the version-specific layout table.
                    ' A checklist field has one row per box, ordered by checklistcnt so that the
                    ' lowest count comes first.
                    Dim sql As String = "SELECT" & _
                    " field_start_position,field_len,checklistcnt FROM " & ModuleName & asmt_spec_code & " WHERE fieldname = '" & Replace(row("thefieldname") & "", "'", "''") & "' ORDER BY checklistcnt ASC"
                    Dim m_rs As DataSet = Transaction.OpenRecordset(sql, ModuleDictConn)

                    ' Fields whose name starts with "HIPPS" are never listed. Any other field is
                    ' listed only when the list is "ALL;" or contains its screen name between
                    ' semicolons.
                    fieldprefix = Mid(row("thefieldname"), 1, 5)
                    If fieldprefix <> "HIPPS" And (screenlist = "ALL;" Or InStr(";" & screenlist, ";" & row("thescreen") & ";") > 0) Then

                        ' A screen heading line ("S") and a progress message are emitted whenever
                        ' the screen name differs from the previous row's, so each run of rows
                        ' from one screen gets a single heading.
                        If prevmodule <> row("thescreen") & Nothing Then
                            Build_Report_Form_Collection(formreport_coll, row("thescreentitle") & Nothing, "S", False, False, False, Nothing)
                            worker.ReportProgress(percent_complete, "Processing screen " & Trim(row("thescreentitle") & Nothing))
                        End If

                        Dim datastring As String
                        datastring = Nothing

                        ' The default value comes from the first layout row. A field with no
                        ' layout rows gets a value only when it is M0020_PAT_ID, which is filled
                        ' from the patient ID passed in.
                        If m_rs.Tables("BASE").Rows.Count > 0 Then
                            If (m_rs.Tables("BASE").Rows(0)("field_start_position") & Nothing) <> Nothing Then
                                datastring = Build_Datastring(reportargs.ExportString, m_rs.Tables("BASE").Rows(0)("field_start_position"), m_rs.Tables("BASE").Rows(0)("field_len"), row("theedittype"), row("fieldvalue") & Nothing, row("thetag") & Nothing)
                            End If
                        Else  'Patient ID is not specified in dataset
                            If Trim(row("thefieldname") & Nothing) = "M0020_PAT_ID" Then
                                datastring = reportargs.PatientId
                            End If
                        End If
                        datastring = Trim(datastring)
                        ' Edit type 2 fields expand into "T" lines for their layout rows. A
                        ' checklistcnt of 1 restarts the label counter and, when CountFor finds
                        ' more than one entry, first emits the memo title, or the field title when
                        ' the memo title is blank.
                        If row("theedittype") = 2 Then
                            ' With NOLSBF in the tag, labels are taken in order: the checklistcnt
                            ' 1 row takes the first entry of fielddata, the next row the second,
                            ' and so on.
                            If InStr(Trim(row("thetag") & Nothing), "NOLSBF") > 0 Then
                                If m_rs.Tables("BASE").Rows.Count > 0 Then
                                    For m = 0 To m_rs.Tables("BASE").Rows.Count - 1
                                        If m_rs.Tables("BASE").Rows(m)("checklistcnt") = 1 Then
                                            k = CountFor(row("fielddata"), ";")
                                            If k > 1 Then
                                                Build_Report_Form_Collection(formreport_coll, IIf(Trim(row("thememotitle") & Nothing) = Nothing, row("thefieldtitle") & Nothing, row("thememotitle")), Nothing, False, False, False, Nothing)
                                            End If
                                            v = 1
                                        End If
                                        ' Each box gets its own slice, read from that layout row's
                                        ' start position and length.
                                        datastring = Nothing
                                        If (m_rs.Tables("BASE").Rows(m)("field_start_position") & Nothing) <> Nothing Then
                                            datastring = Build_Datastring(reportargs.ExportString, m_rs.Tables("BASE").Rows(m)("field_start_position"), m_rs.Tables("BASE").Rows(m)("field_len"), row("theedittype"), row("fieldvalue") & Nothing, row("thetag") & Nothing)
                                        End If
                                        datastring = Trim(datastring)
                                        Build_Report_Form_Collection(formreport_coll, ParseChar(row("fielddata"), v - 1, ";") & Nothing, "T", False, False, False, datastring)
                                        v = v + 1
                                    Next m
                                End If
                            Else
                                ' Without NOLSBF, the checklistcnt 1 box is held back and printed
                                ' last under the final choice label. For choices "A;B;C;" and
                                ' boxes 1 to 3, box 2 prints as A, box 3 as B and box 1 as C.
                                If m_rs.Tables("BASE").Rows.Count > 0 Then
                                    For m = 0 To m_rs.Tables("BASE").Rows.Count - 1
                                        If m_rs.Tables("BASE").Rows(m)("checklistcnt") = 1 Then
                                            k = CountFor(row("fielddata"), ";")
                                            If k > 1 Then
                                                Build_Report_Form_Collection(formreport_coll, IIf(Trim(row("thememotitle") & Nothing) = Nothing, row("thefieldtitle") & Nothing, row("thememotitle")), Nothing, False, False, False, Nothing)
                                            End If
                                            v = 1
                                            lastchoice_title = ParseChar(row("fielddata"), k - 1, ";")
                                            ' Takes whatever datastring holds at this point. When
                                            ' this is the first layout row, that is the slice read
                                            ' from the same row before the loop.
                                            lastchoice_value = datastring
                                        Else
                                            datastring = Nothing
                                            If (m_rs.Tables("BASE").Rows(m)("field_start_position") & Nothing) <> Nothing Then
                                                datastring = Build_Datastring(reportargs.ExportString, m_rs.Tables("BASE").Rows(m)("field_start_position"), m_rs.Tables("BASE").Rows(m)("field_len"), row("theedittype"), row("fieldvalue") & Nothing, row("thetag") & Nothing)
                                            End If
                                            datastring = Trim(datastring)
                                            Build_Report_Form_Collection(formreport_coll, ParseChar(row("fielddata"), v - 1, ";") & Nothing, "T", False, False, False, datastring)
                                            v = v + 1
                                        End If
                                    Next m
                                    ' Appends the held-back last choice after the other boxes.
                                    Build_Report_Form_Collection(formreport_coll, lastchoice_title, "T", False, False, False, lastchoice_value)
                                End If
                            End If
                        ElseIf row("theedittype") = 1 Then
                            ' Edit type 1 is a radio field. datastring holds the zero-based index
                            ' of the selected code (see Build_Datastring), and one line per choice
                            ' is emitted with "1" only on the choice whose index matches.
                            If m_rs.Tables("BASE").Rows.Count > 0 Then
                                k = CountFor(row("fielddata"), ";")
                                If k > 1 Then
                                    Build_Report_Form_Collection(formreport_coll, IIf(Trim(row("thememotitle") & Nothing) = Nothing, row("thefieldtitle") & Nothing, row("thememotitle")), Nothing, False, False, False, Nothing)
                                End If
                                For m = 0 To k - 1
                                    ' Str puts a leading space before non-negative numbers, so
                                    ' Trim is needed before comparing with the index text.
                                    Build_Report_Form_Collection(formreport_coll, ParseChar(row("fielddata"), m, ";") & Nothing, "T", False, False, False, IIf(Trim(Str(m) & Nothing) = datastring, "1", Nothing))
                                Next m
                            End If
                        Else
                            ' Every other edit type prints one line with the memo title, or the
                            ' field title when that is blank, and the trimmed value.
                            Build_Report_Form_Collection(formreport_coll, IIf(Trim(row("thememotitle") & Nothing) = Nothing, row("thefieldtitle") & Nothing, row("thememotitle")), Nothing, False, False, False, datastring)
                        End If

                    End If

                    ' Updated for every row, including rows filtered out above, so a heading
                    ' depends on the screen of the previous row in query order.
                    prevmodule = row("thescreen") & Nothing
                    m_rs.Dispose()
                    row = Nothing

                    ' cnt is raised after this, so the first row of each pass reports 0. The
                    ' Double result is rounded into an Integer, for example 3 of 8 rows gives 38.
                    percent_complete = cnt / m_rs_base.Tables("BASE").Rows.Count * 100
                    worker.ReportProgress(percent_complete)

                    cnt = cnt + 1

                Next rowindex

                m_rs_base.Dispose()
            End If
        Next i

        ' The same collection holds the lines of all passes, in pass order.
        GenerateModuleFormReports = formreport_coll
        Exit Function

ModuleFormError:
        MsgBox(Err.Description)
        Resume Next
    End Function

    ''' <summary>
    ''' Wraps one report line. Linetype "S" marks a screen heading, "T" a choice line and Nothing a
    ''' field line, and every call in this module passes False for the bold, title and subtitle
    ''' flags. Errors are ignored, so a failed Add leaves the line out.
    ''' </summary>
    Private Sub Build_Report_Form_Collection(ByRef locColl As Collection, _
                                    ByVal instring As String, _
                                    ByVal linetype As String, _
                                    ByVal isbold As Boolean, _
                                    ByVal istitle As Boolean, _
                                    ByVal issubtitle As Boolean, _
                                    ByVal hasvalueof As String)

        On Error Resume Next

        Dim newrptline As New clsFormReport
        With newrptline
            .VariableText = instring
            .VariableValue = hasvalueof
            .IsBold = isbold
            .IsTitle = istitle
            .IsSubtitle = issubtitle
            .VarType = linetype
        End With
        locColl.Add(newrptline)

    End Sub

    Private Sub BuildReport(ByVal datastring As String, _
                            ByVal rptcoll As Collection, _
                            ByVal screensetname As String, _
                            ByVal dictionary_connectstring As String, _
                            ByVal dictionary_version As String, _
                            ByVal screenarray() As String, _
                            ByVal report_facility As Boolean, _
                            ByVal report_patient As Boolean, _
                            ByVal report_system As Boolean, _
                            ByVal patient_id As String)
    End Sub

    ''' <summary>
    ''' Cuts the field's slice from the export string with Mid (1-based start) and formats it by
    ''' edit type: 10 as a date, 1 as a choice index and 6 as a code with its description. Every
    ''' other type returns the raw slice.
    ''' </summary>
    Private Function Build_Datastring(ByVal locdatastring As String, _
                                      ByVal fieldstart As Integer, _
                                      ByVal fieldlength As Integer, _
                                      ByVal edittype As Integer, _
                                      ByVal fieldvalue As String, _
                                      ByVal fieldtag As String) As String
        '****************************************************************
        'this function builds the single line of text to be presented
        '****************************************************************
        Dim templine As String = Nothing
        Dim m As Integer
        Dim n As Integer
        Dim templine1 As String = Nothing
        Dim tempstring As String = Nothing
        Dim lookupcode As String = Nothing
        Dim rs As DataSet = Nothing

        On Error Resume Next

        templine = Mid(locdatastring, fieldstart, fieldlength)

        If edittype = 10 Then
            If Trim(templine) <> Nothing Then
                ' Reorders the characters from positions 1-4, 5-6 and 7-8 into the form
                ' 5-6/7-8/1-4. A blank slice returns Nothing.
                Return Mid(templine, 5, 2) & "/" & Mid(templine, 7, 2) & "/" & Mid(templine, 1, 4)
            End If
            Exit Function
        End If

        If edittype = 1 Then        '**********RADIO BUTTON FIELD
            ' Splits fieldvalue on ";" one character at a time and returns the zero-based position
            ' of the first entry equal to the slice, so "A;B;C;" with slice "B" gives "1". Only
            ' entries followed by ";" are compared, and no match returns Nothing.
            For m = 1 To Len(fieldvalue)
                tempstring = Mid(fieldvalue, m, 1)
                If tempstring = ";" Then
                    If templine = templine1 Then
                        Return Trim(Str(n))
                    End If
                    n = n + 1
                    templine1 = Nothing
                Else
                    templine1 = templine1 & tempstring
                End If
            Next m
            Exit Function
        End If
        ' Edit type 6 is looked up only when an ICD9 connection is set. Otherwise it falls through
        ' to the raw slice.
        If edittype = 6 And ModuleICD9Conn <> Nothing Then
            If InStr(templine, ".") > 0 Then
                ' The dot is removed before lookup, so "12.34" is looked up as "1234".
                lookupcode = Trim(Mid(templine, 1, InStr(templine, ".") - 1) & Mid(templine, InStr(templine, ".") + 1))
            Else
                lookupcode = Trim(templine)
            End If
            ' A ";PROC;" tag selects the procedure table and anything else selects the diagnosis
            ' table. A hit returns "(slice) abbrev" and a miss returns the slice alone.
            If InStr(fieldtag, ";PROC;") > 0 Then
                tempstring = "SELECT abbrev FROM icd9proc WHERE code = '" & Replace(lookupcode, "'", "''") & "'"
            Else
                tempstring = "SELECT abbrev FROM icd9diag WHERE code = '" & Replace(lookupcode, "'", "''") & "'"
            End If
            rs = Transaction.OpenRecordset(tempstring, ModuleICD9Conn)
            If rs.Tables("BASE").Rows.Count > 0 Then
                Build_Datastring = "(" & templine & ") " & Trim(rs.Tables("BASE").Rows(0)("ABBREV") & Nothing)
            Else
                Build_Datastring = templine
            End If
            rs.Dispose()
            Exit Function
        End If

        Build_Datastring = templine
        Exit Function

    End Function

    ''' <summary>
    ''' Builds one clsFormHeader from fixed positions of the export record and adds it to
    ''' headercoll, adding nothing for an empty record. Edit type 18 has no case in
    ''' Build_Datastring, so those fields come back as raw slices.
    ''' </summary>
    Public Sub Build_Header(ByVal datastring As String, _
                            ByRef headercoll As Collection, _
                            ByVal locCorrNum As String, _
                            ByVal patient_id As String, _
                            ByVal locEffDate As String, _
                            ByVal locClaimKey As String)
        On Error GoTo Build_Header_Error

        Dim tempversion As String
        Dim tempdatastring As String
        Dim newformheader As clsFormHeader

        If datastring = Nothing Then Exit Sub
        ' The five characters at position 35 hold the spec version, which decides how the HIPPS
        ' fields are filled.
        tempversion = Trim(Build_Datastring(datastring, 35, 5, 18, Nothing, Nothing))
        newformheader = New clsFormHeader

        newformheader.LastName = Build_Datastring(datastring, 207, 18, 18, Nothing, Nothing)
        newformheader.FirstName = Build_Datastring(datastring, 194, 12, 18, Nothing, Nothing)
        newformheader.SSN = Build_Datastring(datastring, 254, 9, 18, Nothing, Nothing)
        ' Dates use edit type 10, so they come back in the reordered form, or as Nothing when
        ' blank.
        newformheader.SOCDate = Build_Datastring(datastring, 177, 8, 10, Nothing, Nothing)
        newformheader.M0090Date = Build_Datastring(datastring, 302, 8, 10, Nothing, Nothing)
        newformheader.EffDate = locEffDate

        ' For "1.04" records all HIPPS fields are "n/a". Otherwise HIPPS and its version are read
        ' from positions 1081 and 1091, and the claim key is set only when HIPPS is not blank.
        If tempversion = "1.04" Then
            newformheader.HIPPS = "n/a"
            newformheader.HIPPSVer = "n/a"
            newformheader.HIPPSClaimKey = "n/a"
        Else
            newformheader.HIPPS = Build_Datastring(datastring, 1081, 5, 18, Nothing, Nothing)
            newformheader.HIPPSVer = Build_Datastring(datastring, 1091, 5, 18, Nothing, Nothing)
            If Trim(newformheader.HIPPS) <> Nothing Then
                ' Versions "01.60" and "02.00" take the claim key from the caller, or "not
                ' available" when none is given. Other versions build it from the raw 8-character
                ' slices at 177 and 302 plus 2 characters at 310, 18 characters in all.
                If tempversion = "01.60" Or tempversion = "02.00" Then
                    If locClaimKey <> Nothing Then
                        newformheader.HIPPSClaimKey = locClaimKey
                    Else
                        newformheader.HIPPSClaimKey = "not available"
                    End If
                Else
                    tempdatastring = Build_Datastring(datastring, 177, 8, 18, Nothing, Nothing)
                    tempdatastring = tempdatastring & Build_Datastring(datastring, 302, 8, 18, Nothing, Nothing)
                    tempdatastring = tempdatastring & Build_Datastring(datastring, 310, 2, 18, Nothing, Nothing)
                    newformheader.HIPPSClaimKey = tempdatastring
                End If
            End If
        End If
        newformheader.AsmtCorrNum = locCorrNum
        newformheader.PatientID = patient_id


        headercoll.Add(newformheader)
        newformheader = Nothing

        Exit Sub
Build_Header_Error:
        ' Errors resume at the next statement, so a failing field leaves that property unset but
        ' the header is still added.
        Resume Next
    End Sub

    ''' <summary>
    ''' Adds one footer holding the agency name and Medicare provider number to footercoll.
    ''' </summary>
    Public Sub Build_Footer(ByRef footercoll As Collection, _
                            ByVal agency_name As String, _
                            ByVal agency_medicare_provider As String)
        Dim newformfooter As New clsFormFooter

        newformfooter.AcyName = agency_name
        newformfooter.AcyMdcrProv = agency_medicare_provider

        footercoll.Add(newformfooter)
        Exit Sub

Build_Footer_Error:
        Resume Next

    End Sub

End Module
