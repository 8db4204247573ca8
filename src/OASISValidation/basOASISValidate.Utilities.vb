Partial Module basOASISValidate

    Public Function GetAge(ByVal Birthdate As Date, _
        Optional ByVal AsOf As Date = #1/1/1700#) As String

        Dim Ages As Decimal
        Dim birthday As Long
        Dim InYear As Int32
        Dim InMonth As Int32
        Dim asofdy As Long

        If AsOf = "#1/1/1700#" Then
            AsOf = Now()
        End If

        birthday = DatePart(DateInterval.Day, Birthdate)
        asofdy = DatePart(DateInterval.Day, AsOf)
        InMonth = DatePart(DateInterval.Month, Birthdate)

        Dim MonthsDiff As Int32
        Dim MNTH As Int32
        MNTH = DatePart(DateInterval.Month, AsOf)
        ' DateDiff by month counts month boundaries crossed and ignores the day, so the day check
        ' below lowers the age when the birthday is later in the as-of month. Born 15 Mar 2000, as
        ' of 10 Mar 2020: 240 months gives 20, then 10 < 15 makes it 19.
        MonthsDiff = DateDiff(DateInterval.Month, Birthdate, AsOf)

        Ages = MonthsDiff / 12

        InYear = Math.Floor(Ages)

        If (InMonth = MNTH) Then
            If asofdy < birthday Then
                InYear = InYear - 1
            End If
        End If

        Return CStr(InYear)

    End Function

    Public Function QualifyPath(ByVal cDir As String) As String
        On Error GoTo ErrHandler
        ' Adds a backslash only when the path lacks one. An empty path makes Mid raise an error,
        ' and the function then returns Nothing.
        QualifyPath = cDir & IIf((Mid(cDir, Len(cDir), 1) = "\"), "", "\")
        Exit Function
ErrHandler:
    End Function

    Public Sub SetDLLDataConnVars(ByVal DictFullName As String, ByVal ICD9FullName As String, ByRef DLLDictConn As String, ByRef DLLICD9Conn As String)

        ' Both outputs use the same Jet OLE DB settings and differ only in the data source file.
        DLLDictConn = "Provider=Microsoft.Jet.OLEDB.4.0;" & _
            "User ID=Admin;" & _
            "Data Source=" & DictFullName

        DLLICD9Conn = "Provider=Microsoft.Jet.OLEDB.4.0;" & _
            "User ID=Admin;" & _
            "Data Source=" & ICD9FullName
    End Sub

End Module
