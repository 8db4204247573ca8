Imports OASIS_Validation
Imports Xunit

Public Class DictionaryTests

    <Fact>
    Public Sub EachDictionaryPlacesTheFieldsWhereTheRecordHasThem()
        ' "1.04" is spelled without the leading zero because DictFor matches that exact string.
        ' The others map by their digits, so "01.30" opens 130DICT.MDB.
        For Each version As String In {"1.04", "01.20", "01.30", "01.40", "01.50", "01.60", "02.00"}
            Dim vars As Collection = Nothing, checklist As Collection = Nothing
            Dim conn As String = Nothing, icd9 As String = Nothing
            SetDLLDataConnVars(QualifyPath(Dir) & DictFor(version), "", conn, icd9)
            Build_OASIS_Vars(conn, version, vars, checklist)
            ' Every dictionary puts these fields at the same columns: M0090 at 302, DATA_END at
            ' 1446, and LN_FD ending at 1448, two past the 1446-character record.
            Assert.Equal(302, vars("M0090_INFO_COMPLETED_DT").StartPos)
            Assert.Equal(1446, vars("DATA_END").StartPos)
            Assert.Equal(1448, vars("LN_FD").EndPos)
            ' Only the 02.00 dictionary yields a checklist collection; every other version leaves
            ' it Nothing.
            Assert.Equal(version = "02.00", checklist IsNot Nothing)
        Next
    End Sub

    <Fact>
    Public Sub HeaderAndTrailerLayoutsComeFromHhaDict()
        Dim header As Collection = Nothing, trailer As Collection = Nothing
        Dim conn As String = Nothing, icd9 As String = Nothing
        SetDLLDataConnVars(QualifyPath(Dir) & "hhadict.mdb", "", conn, icd9)
        ' True builds the header layout and False the trailer. TOT_REC spans columns 3 to 8, six
        ' characters.
        Build_OASIS_Header_Trailer_Set_Collection(conn, header, True, "200")
        Build_OASIS_Header_Trailer_Set_Collection(conn, trailer, False, "HHA")
        Assert.Equal(1446, header("DATA_END").start_pos)
        Assert.Equal(3, trailer("TOT_REC").start_pos)
        Assert.Equal(8, trailer("TOT_REC").End_pos)
    End Sub

    <Fact>
    Public Sub AQueryOnAMissingTableFailsAsJetWould()
        Dim conn As String = Nothing, icd9 As String = Nothing
        SetDLLDataConnVars(QualifyPath(Dir) & "HHADICT.MDB", "", conn, icd9)
        Dim adapter As New OleDb.OleDbDataAdapter
        adapter.SelectCommand = New OleDb.OleDbCommand With {.CommandText = "SELECT * FROM hha199_header", .Connection = New OleDb.OleDbConnection(conn)}
        adapter.SelectCommand.Connection.Open()
        ' The connection opens, so the failure comes from the missing table itself, and its
        ' message must quote the table name.
        Dim failure = Assert.Throws(Of OleDb.OleDbException)(Function() adapter.Fill(New DataSet, "BASE"))
        Assert.Contains("'hha199_header'", failure.Message)
    End Sub

End Class
