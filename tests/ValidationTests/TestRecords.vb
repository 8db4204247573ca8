Imports OASIS_Validation
Imports Xunit

''' <summary>
''' The sample records in data/ (clean start-of-care assessments of each form, a header and a
''' trailer) and the calls that change and check them.
''' </summary>
Friend Module TestRecords
    Public ReadOnly Dir As String = AppDomain.CurrentDomain.BaseDirectory

    ' A sample record as stored: 1446 characters, then CR LF.
    Public Function Rec(ByVal name As String) As String
        Return IO.File.ReadAllText(IO.Path.Combine(Dir, "data", name & ".txt"))
    End Function

    ' The dictionary file of a record's layout version.
    Public Function DictFor(ByVal version As String) As String
        Select Case version
            Case "1.04" : Return "104DICT.MDB"
            Case "01.10", "01.20" : Return "120DICT.MDB"
            Case "02.00" : Return "HHADICT.MDB"
        End Select
        Return Mid(version, 2, 1) & Mid(version, 4, 2) & "DICT.MDB"
    End Function

    ' Sets fields by name (name, value, name, value...) where the record's dictionary puts them.
    Public Function Patch(ByVal record As String, ByVal ParamArray edits() As String) As String
        Dim version As String = Trim(Mid(record, 35, 5))
        Dim vars As Collection = Nothing, checklist As Collection = Nothing
        Dim conn As String = Nothing, icd9 As String = Nothing
        SetDLLDataConnVars(QualifyPath(Dir) & DictFor(version), "", conn, icd9)
        Build_OASIS_Vars(conn, version, vars, checklist)
        For i As Integer = 0 To edits.Length - 1 Step 2
            Dim field As clsOASISVar = vars(edits(i))
            Mid(record, field.StartPos, field.Length) = edits(i + 1).PadRight(field.Length)
        Next
        Return record
    End Function

    ' A clean record of another layout version of the same form, completed on m0090 (yyyymmdd).
    Public Function AsVersion(ByVal name As String, ByVal version As String, ByVal m0090 As String) As String
        Return Patch(Patch(Rec(name), "VERSION_CD2", version), "M0030_START_CARE_DT", Left(m0090, 6) & "10", "M0090_INFO_COMPLETED_DT", m0090, "LOCK_DATE", Left(m0090, 6) & "15")
    End Function

    ' Checks one record through clsEasyValidate and returns its findings.
    Public Function Check(ByVal record As String, Optional ByVal ignoreExtraData As Boolean = False) As String()
        Dim count As Integer, found() As String = Nothing, names() As String = Nothing, types() As String = Nothing
        Assert.True(New clsEasyValidate().ErrorCheck_Oasis_v2(Left(record, 1446), Dir, Dir, False, count, found, names, types, ignoreExtraData))
        If found Is Nothing Then Return New String() {}
        Assert.Equal(found.Length - 1, count)
        Return found.Skip(1).ToArray()
    End Function

    ' Asserts that one finding starts with the text given, such as "ERROR: M0030_START_CARE_DT - ".
    Public Sub AssertFinding(ByVal findings() As String, ByVal start As String)
        Assert.True(findings.Any(Function(f) f.StartsWith(start)), start & " not in:" & vbLf & String.Join(vbLf, findings))
    End Sub
End Module
