Imports OASIS_Validation
Imports Xunit

Public Class FileTests

    ' A header, assessments of every form with one mistake on line 3, and a trailer.
    Private Function SampleFile() As String
        Dim file As String = IO.Path.Combine(IO.Path.GetTempPath(), "oasis_" & Guid.NewGuid().ToString("N") & ".txt")
        IO.File.WriteAllText(file, Rec("header") & Rec("104") & Patch(Rec("120"), "M0069_PAT_GENDER", "3") & Rec("130") & _
                             Rec("160") & Rec("200") & Replace(Rec("trailer"), "000004", "000007"))
        Return file
    End Function

    <Fact>
    Public Sub AFileIsReportedLineByLineIntoAReportFile()
        Dim report As String = IO.Path.GetTempFileName()
        ' Starting from 99 shows the method sets the count rather than adding to it.
        Dim count As Integer = 99
        Assert.True(New clsEasyValidate().ErrorCheck_Oasis_File_To_File_v2(SampleFile(), Dir, Dir, False, count, report, False))
        Dim lines() As String = IO.File.ReadAllLines(report)
        Assert.Equal(1, count)
        Assert.StartsWith("""No errors found at line 1 in file ", lines(0))
        Assert.StartsWith("""Errors found at line 3 in file ", lines(4))
        Assert.StartsWith("""FATAL: M0069_PAT_GENDER - The value '3' is not allowed", lines(6))
        ' One status line per input line, seven in all, and the report's last line totals the
        ' errors.
        Assert.Equal(7, lines.Count(Function(l) l.StartsWith("""No errors") Or l.StartsWith("""Errors")))
        Assert.Equal("""1 errors found for the file.""", lines.Last())
    End Sub

    <Fact>
    Public Sub AFileIsReportedIntoArraysWithLineNumbers()
        ' Slot 0 of each array holds no finding, so the single error is read at index 1.
        Dim count As Integer, found() As String = Nothing, names() As String = Nothing, types() As String = Nothing, lines() As Integer = Nothing
        Assert.True(New clsEasyValidate().ErrorCheck_Oasis_File_v2(SampleFile(), Dir, Dir, False, count, found, names, types, lines, False))
        Assert.Equal(1, count)
        Assert.Equal("M0069_PAT_GENDER", names(1))
        Assert.Equal("FATAL", types(1))
        Assert.Equal(3, lines(1))
    End Sub

    <Fact>
    Public Sub OneRecordIsReportedIntoAFile()
        Dim report As String = IO.Path.GetTempFileName()
        ' Left cuts the record to 1446 characters, dropping the CR LF the sample file stores after
        ' it.
        Assert.True(New clsEasyValidate().ErrorCheck_Oasis_To_File_v2(Left(Patch(Rec("200"), "M1200_VISION", "07"), 1446), Dir, Dir, False, 0, report, False))
        Dim lines() As String = IO.File.ReadAllLines(report)
        Assert.StartsWith("""FATAL: M1200_VISION - The value '07' is not allowed", lines(2))
        Assert.Equal("""1 errors found for the string.""", lines.Last())
    End Sub

End Class
