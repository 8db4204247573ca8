' Validates fixed-width OASIS text records, either one string or every line of a file, and reports
' the errors as ByRef arrays or as a text report file. Each record is routed by its first two
' characters: A1 goes to the header check, Z1 to the trailer check, and B1 or X1 to a body check
' picked from the version code in columns 35 to 39. That version also picks the dictionary
' database file and the two version codes given to the chosen checker. The four plain entry points
' share this routing, and each v2 wrapper only stores IgnoreExtraData on the instance before
' delegating. The public collections carry the variable sets between the builder calls and the
' checks.
Imports System.Windows.Forms

Public Class clsEasyValidate
        ''' <summary>
        ''' Body records are matched against these codes after trimming columns 35 to 39.
        ''' Version_104 has a shorter format than the rest, but it is also the Case Else result, so
        ''' any unmatched code, for example "01.04", "01.05" or only spaces, is treated as 1.04.
        ''' </summary>
        Public Const Version_104 As String = "1.04"
        Public Const Version_110 As String = "01.10"
        Public Const Version_120 As String = "01.20"
        Public Const Version_130 As String = "01.30"
        Public Const Version_140 As String = "01.40"
        Public Const Version_150 As String = "01.50"
        Public Const Version_160 As String = "01.60"
        Public Const Version_200 As String = "02.00"

        ''' <summary>
        ''' Passed to the header builder with True and the fixed "200" argument on every A1 record,
        ''' whatever body version the file holds, and then to the header check.
        ''' </summary>
        Public HeaderVars As Collection
        ''' <summary>
        ''' Passed to the builder with False and "200" on every Z1 record, then to the trailer
        ''' check; it is rebuilt each time a trailer line is seen.
        ''' </summary>
        Public TrailerVars As Collection
        ''' <summary>
        ''' Cleared and handed to Build_OASIS_Vars whenever a body record needs a set; the file
        ''' methods keep it between lines of one version, so after a call it holds the set for the
        ''' last body version handled.
        ''' </summary>
        Public OASISVars As Collection
        Public OASISChecklistVars As Collection 'Added 01/29/08
        ''' <summary>
        ''' Defaults to True. Only the v2 wrappers change it, and the value stays on the instance,
        ''' so a later non-v2 call on the same object uses whatever the last v2 call set.
        ''' </summary>
        Private IgnoreExtraData As Boolean = True

        'New Version - Ignore Extra Data Added 10/25/2006
        Public Function ErrorCheck_Oasis_File_To_File_v2(ByVal Input_Data_File As String, _
                                                        ByVal ICD9mdbpath As String, _
                                                        ByVal DictionaryPath As String, _
                                                        ByVal ExcludeM0160 As Boolean, _
                                                        ByRef error_count As Integer, _
                                                        ByVal OutputPathAndFile As String, _
                                                        ByVal Ignore_Extra_Data As Boolean) As Boolean

            ' The worker reads the field rather than a parameter, so the flag must be stored
            ' before the call; error_count is ByRef in both, so the caller receives the worker's
            ' total.
            IgnoreExtraData = Ignore_Extra_Data
            Return ErrorCheck_Oasis_File_To_File(Input_Data_File, ICD9mdbpath, DictionaryPath, ExcludeM0160, error_count, OutputPathAndFile)

        End Function

        'This subroutine uses many of the routines from basOASISValidate.  Inputs are filenames with full paths.
        'Added 04/12/2006
        Public Function ErrorCheck_Oasis_File_To_File(ByVal Input_Data_File As String, _
                                                        ByVal ICD9mdbpath As String, _
                                                        ByVal DictionaryPath As String, _
                                                        ByVal ExcludeM0160 As Boolean, _
                                                        ByRef error_count As Integer, _
                                                        ByVal OutputPathAndFile As String) As Boolean

            ' Any runtime error from here on jumps to ErrorHandler, so the caller gets False
            ' instead of an exception.
            On Error GoTo ErrorHandler
            ' Reset first so the running total starts at zero even if the caller passes in a count
            ' left from an earlier run.
            error_count = 0

            ' An empty path means the application's startup folder; the same default applies to
            ' the dictionary folder below.
            If ICD9mdbpath = vbNullString Then
                ICD9mdbpath = Application.StartupPath
            End If
            If DictionaryPath = vbNullString Then
                DictionaryPath = Application.StartupPath
            End If

            Dim i As Integer
            Dim errorcollection As Collection = Nothing
            Dim CurrentVersionCd1 As String
            Dim DictConnStr As String
            Dim ICD9ConnStr As String = vbNullString
            Dim CurrentVersionCd2 As String
            ' Holds the version string of the body dictionary last built in this call; starting
            ' empty makes the first B1 or X1 line always build one.
            Dim CurrentDictType As String = vbNullString
            Dim OASIS_OUTPUT_FILENUM As Integer
            Dim OASIS_INPUT_FILENUM As Integer
            Dim DataString As String
            ' Counts every physical line, header, trailer and unrecognised lines included, so line
            ' numbers in the report match the input file.
            Dim LineCount As Integer = 0

            'Get Input Filenum
            OASIS_INPUT_FILENUM = FreeFile()
            ' Input is opened before output, so a missing input file fails before the report file
            ' is created or emptied.
            FileOpen(OASIS_INPUT_FILENUM, Input_Data_File, OpenMode.Input)

            'Get Output File Number
            OASIS_OUTPUT_FILENUM = FreeFile()
            ' OpenMode.Output replaces any existing file at this path.
            FileOpen(OASIS_OUTPUT_FILENUM, OutputPathAndFile, OpenMode.Output)
            ' An empty input file gives no per-line blocks; the report then holds only the closing
            ' total, "0 errors found for the file.".
            While Not EOF(OASIS_INPUT_FILENUM)
                LineCount = LineCount + 1
                DataString = LineInput(OASIS_INPUT_FILENUM)

                'Initialize Local Variables
                errorcollection = New Collection
                ' LineInput drops the line terminator, so it is added back here; every checker
                ' therefore receives a record ending in vbNewLine, as it stood in the file.
                DataString = DataString & vbNewLine

                ' Only the first two characters decide the record type; a line starting with
                ' anything other than A1, Z1, B1 or X1 runs no check, leaves errorcollection empty
                ' and is reported as having no errors.
                If Mid$(DataString, 1, 2) = "A1" Then
                    'Header Record
                    SetDLLDataConnVars(QualifyPath(DictionaryPath) & "HHADICT.MDB", QualifyPath(ICD9mdbpath) & "ICD9.MDB", DictConnStr, ICD9ConnStr)
                    ' The header set is rebuilt on every A1 line and does not touch
                    ' CurrentDictType, so the body version cache below is unaffected by headers.
                    Build_OASIS_Header_Trailer_Set_Collection(DictConnStr, HeaderVars, True, "200")
                    Errorcheck_OASIS_Header_Record(DataString, errorcollection, HeaderVars)

                ElseIf Mid$(DataString, 1, 2) = "Z1" Then
                    'Trailer Record
                    SetDLLDataConnVars(QualifyPath(DictionaryPath) & "HHADICT.MDB", QualifyPath(ICD9mdbpath) & "ICD9.MDB", DictConnStr, ICD9ConnStr)
                    Build_OASIS_Header_Trailer_Set_Collection(DictConnStr, TrailerVars, False, "200")
                    ' The trailer check gets a literal 0 as its first argument, not a count of the
                    ' records read so far.
                    Errorcheck_OASIS_Trailer_Record(0, DataString, errorcollection, TrailerVars)

                ElseIf Mid$(DataString, 1, 2) = "B1" Or Mid$(DataString, 1, 2) = "X1" Then
                    Dim VersionNumber As String
                    ' Mid$ takes five characters starting at column 35 and Trim strips the
                    ' padding. Example: "01.50" matches Version_150, while " 1.04" trims to
                    ' "1.04", matches no case and falls to Case Else.
                    Select Case Trim(Mid$(DataString, 35, 5))
                        Case Version_200
                            VersionNumber = Version_200
                        Case Version_160
                            VersionNumber = Version_160
                        Case Version_150
                            VersionNumber = Version_150
                        Case Version_140
                            VersionNumber = Version_140
                        Case Version_130
                            VersionNumber = Version_130
                        Case Version_110
                            VersionNumber = Version_110
                        Case Version_120
                            VersionNumber = Version_120
                        Case Else
                            VersionNumber = Version_104
                    End Select

                    ' Appending vbNullString leaves the value unchanged. Example: body lines at
                    ' 01.50, 01.50, 02.00 build twice, from 150DICT.MDB for the first line and
                    ' HHADICT.MDB at the third; the second line reuses the first set.
                    If CurrentDictType <> VersionNumber & vbNullString Then

                        ' Resume Next is in force only while the shared field is cleared, and the
                        ' handler is restored at once so later failures still reach ErrorHandler.
                        On Error Resume Next
                        OASISVars = Nothing
                        On Error GoTo ErrorHandler

                        'Check to see if dictionary is already set, otherwise build it
                        Select Case VersionNumber
                            ' Each case sets three values: the dictionary file prefix,
                            ' CurrentVersionCd1 for the checker, and CurrentVersionCd2 for both
                            ' Build_OASIS_Vars and the checker. Version 2.00 uses the prefix HHA,
                            ' so its body dictionary is the same HHADICT.MDB file the header and
                            ' trailer use.
                            Case Version_104
                                CurrentDictType = "104"
                                CurrentVersionCd1 = "B1-1098"
                                CurrentVersionCd2 = Version_104
                            Case Version_110
                                ' Versions 1.10 and 1.20 share the "120" dictionary file and the
                                ' same CurrentVersionCd1, but each keeps its own layout version. Both are
                                ' checked by Errorcheck_110_OASIS.
                                CurrentDictType = "120"
                                CurrentVersionCd1 = "B1-0800"
                                CurrentVersionCd2 = Version_110
                            Case Version_120
                                CurrentDictType = "120"
                                CurrentVersionCd1 = "B1-0800"
                                CurrentVersionCd2 = Version_120
                            ' 1.30, 1.40 and 1.50 share one CurrentVersionCd1 but each opens its
                            ' own dictionary file, so moving between them still rebuilds the set.
                            Case Version_130
                                CurrentDictType = "130"
                                CurrentVersionCd1 = "B1-1202"
                                CurrentVersionCd2 = Version_130
                            Case Version_140
                                CurrentDictType = "140"
                                CurrentVersionCd1 = "B1-1202"
                                CurrentVersionCd2 = Version_140
                            Case Version_150
                                CurrentDictType = "150"
                                CurrentVersionCd1 = "B1-1202"
                                CurrentVersionCd2 = Version_150
                            Case Version_160
                                CurrentDictType = "160"
                                CurrentVersionCd1 = "B1-0108"
                                CurrentVersionCd2 = Version_160
                            Case Version_200
                                CurrentDictType = "HHA"
                                CurrentVersionCd1 = "C-072009"
                                CurrentVersionCd2 = Version_200
                        End Select
                        'Exclude this if you are not using a ICD9 Match Check
                        SetDLLDataConnVars(QualifyPath(DictionaryPath) & CurrentDictType & "DICT.MDB", QualifyPath(ICD9mdbpath) & "ICD9.MDB", DictConnStr, ICD9ConnStr)

                        ' Fills both OASISVars and OASISChecklistVars from the chosen dictionary
                        ' and layout version. Only the 2.00 checker is given the checklist set.
                        Build_OASIS_Vars(DictConnStr, CurrentVersionCd2, OASISVars, OASISChecklistVars)
                        ' Reset from the dictionary file prefix back to the version string, so the
                        ' test above compares like with like. After a 1.10 line this goes from
                        ' "120" to "01.10"; a following "01.20" line then differs and rebuilds
                        ' from the same file with its own layout version.
                        CurrentDictType = VersionNumber & vbNullString
                    End If

                    ' The ICD9 flag is computed from ICD9mdbpath after the startup-folder default
                    ' was applied, so it is True even when the caller passed an empty path. 1.10
                    ' and 1.20 both reach Errorcheck_110_OASIS, told apart only by
                    ' CurrentVersionCd2.
                    If VersionNumber = Version_104 Then
                        Errorcheck_104_OASIS(DataString, errorcollection, False, False, Nothing, CurrentVersionCd1, CurrentVersionCd2, IIf(ICD9mdbpath = vbNullString, False, True), False, ExcludeM0160, OASISVars, False, IgnoreExtraData, ICD9ConnStr, Nothing, Nothing, Nothing)
                    ElseIf VersionNumber = Version_110 Or VersionNumber = Version_120 Then
                        Errorcheck_110_OASIS(DataString, errorcollection, False, False, Nothing, CurrentVersionCd1, CurrentVersionCd2, IIf(ICD9mdbpath = vbNullString, False, True), False, ExcludeM0160, OASISVars, False, IgnoreExtraData, ICD9ConnStr, Nothing, Nothing, Nothing)
                    ElseIf VersionNumber = Version_130 Then
                        Errorcheck_130_OASIS(DataString, errorcollection, False, False, Nothing, CurrentVersionCd1, CurrentVersionCd2, IIf(ICD9mdbpath = vbNullString, False, True), False, ExcludeM0160, OASISVars, False, IgnoreExtraData, ICD9ConnStr, Nothing, Nothing, Nothing)
                    ElseIf VersionNumber = Version_140 Then
                        Errorcheck_140_OASIS(DataString, errorcollection, False, False, Nothing, CurrentVersionCd1, CurrentVersionCd2, IIf(ICD9mdbpath = vbNullString, False, True), False, ExcludeM0160, OASISVars, False, IgnoreExtraData, ICD9ConnStr, Nothing, Nothing, Nothing)
                    ElseIf VersionNumber = Version_150 Then
                        Errorcheck_150_OASIS(DataString, errorcollection, False, False, Nothing, CurrentVersionCd1, CurrentVersionCd2, IIf(ICD9mdbpath = vbNullString, False, True), False, ExcludeM0160, OASISVars, False, IgnoreExtraData, ICD9ConnStr, Nothing, Nothing, Nothing)
                    ElseIf VersionNumber = Version_160 Then
                        Errorcheck_160_OASIS(DataString, errorcollection, False, False, Nothing, CurrentVersionCd1, CurrentVersionCd2, IIf(ICD9mdbpath = vbNullString, False, True), False, ExcludeM0160, OASISVars, False, IgnoreExtraData, ICD9ConnStr, Nothing, Nothing, Nothing)
                    ElseIf VersionNumber = Version_200 Then
                        Errorcheck_200_OASIS(DataString, errorcollection, False, False, Nothing, CurrentVersionCd1, CurrentVersionCd2, IIf(ICD9mdbpath = vbNullString, False, True), False, ExcludeM0160, OASISVars, False, IgnoreExtraData, ICD9ConnStr, Nothing, Nothing, Nothing, OASISChecklistVars)
                    End If
                End If
                ' Each line gets its own block: a heading naming the line and the input file, each
                ' error's text trimmed, then an empty entry. WriteLine writes each string inside
                ' quotes. Str puts a leading space before positive numbers, so Trim(Str(7)) gives
                ' "7".
                If errorcollection.Count > 0 Then
                    WriteLine(OASIS_OUTPUT_FILENUM, "Errors found at line " & Trim(Str(LineCount)) & " in file " & Trim(Input_Data_File))
                    WriteLine(OASIS_OUTPUT_FILENUM, "")
                    For i = 1 To errorcollection.Count
                        WriteLine(OASIS_OUTPUT_FILENUM, Trim(errorcollection.Item(i).errorstring))
                    Next i
                    WriteLine(OASIS_OUTPUT_FILENUM, "")
                Else
                    ' Lines that passed or were not checked still get an entry, so the report has
                    ' one block for every input line.
                    WriteLine(OASIS_OUTPUT_FILENUM, "No errors found at line " & Trim(Str(LineCount)) & " in file " & Trim(Input_Data_File))
                    WriteLine(OASIS_OUTPUT_FILENUM, "")
                End If
                ' Added after the block is written, so the total always matches the error entries
                ' already in the report.
                error_count = error_count + errorcollection.Count
                errorcollection = Nothing
            End While
            ' The closing line covers the whole file; for example, lines with 2 and 1 errors give
            ' "3 errors found for the file.".
            WriteLine(OASIS_OUTPUT_FILENUM, Trim(Str(error_count)) & " errors found for the file.")

            ' Both closes must run before returning, or the file numbers stay in use and the
            ' report may not be flushed.
            FileClose(OASIS_OUTPUT_FILENUM)
            FileClose(OASIS_INPUT_FILENUM)
            errorcollection = Nothing

            ' True only means the whole file was read and reported; whether the records had errors
            ' is told by error_count.
            Return True

ErrorHandler:
                ' Any runtime error in the body lands here. error_count keeps the errors counted
                ' for the lines already processed, and the files opened are closed.
                FileClose(OASIS_INPUT_FILENUM)
                ' The output number is still 0 when the input open failed, so this guard skips
                ' closing a report that was never opened.
                If OASIS_OUTPUT_FILENUM > 0 Then FileClose(OASIS_OUTPUT_FILENUM)
                ' Blocks written before the failure stay in the report file, so it can hold
                ' results for only part of the input.
                Return False

        End Function

        'New Version Created 10/25/2006
        Public Function ErrorCheck_Oasis_File_v2(ByVal Input_Data_File As String, _
                                                        ByVal ICD9mdbpath As String, _
                                                        ByVal DictionaryPath As String, _
                                                        ByVal ExcludeM0160 As Boolean, _
                                                        ByRef error_count As Integer, _
                                                        ByRef error_description() As String, _
                                                        ByRef error_varname() As String, _
                                                        ByRef error_type() As String, _
                                                        ByRef error_file_line_number() As Integer, _
                                                        ByVal ignore_extra_data As Boolean) As Boolean

            ' Same pattern as the file-to-file wrapper: store the flag, then delegate; the four
            ' arrays are ByRef, so the worker's ReDims reach the caller's variables.
            IgnoreExtraData = ignore_extra_data
            Return ErrorCheck_Oasis_File(Input_Data_File, ICD9mdbpath, DictionaryPath, ExcludeM0160, error_count, error_description, error_varname, error_type, error_file_line_number)

        End Function

        'This subroutine uses many of the routines from basOASISValidate.  Inputs is a filename with full path.
        'Added 04/12/2006
        Public Function ErrorCheck_Oasis_File(ByVal Input_Data_File As String, _
                                                        ByVal ICD9mdbpath As String, _
                                                        ByVal DictionaryPath As String, _
                                                        ByVal ExcludeM0160 As Boolean, _
                                                        ByRef error_count As Integer, _
                                                        ByRef error_description() As String, _
                                                        ByRef error_varname() As String, _
                                                        ByRef error_type() As String, _
                                                        ByRef error_file_line_number() As Integer) As Boolean


            ' Failures jump to ErrorHandler and come back as False rather than an exception.
            On Error GoTo ErrorHandler

            ' Same startup-folder default as the file-to-file method, for both database folders.
            If ICD9mdbpath = vbNullString Then
                ICD9mdbpath = Application.StartupPath
            End If
            If DictionaryPath = vbNullString Then
                DictionaryPath = Application.StartupPath
            End If

            Dim i As Integer
            Dim errorcollection As Collection = Nothing
            Dim CurrentVersionCd1 As String
            Dim DictConnStr As String
            Dim ICD9ConnStr As String = vbNullString
            Dim CurrentVersionCd2 As String
            ' Local, so every call starts empty and rebuilds on its first body line, even though
            ' OASISVars may still hold a set from an earlier call.
            Dim CurrentDictType As String = vbNullString
            Dim OASIS_INPUT_FILENUM As Integer
            Dim DataString As String

            'Get Input Filenum
            Dim LineCount As Integer = 0
            OASIS_INPUT_FILENUM = FreeFile()
            FileOpen(OASIS_INPUT_FILENUM, Input_Data_File, OpenMode.Input)
            ' Zeroed only after the open succeeds, so a failed open returns False with the
            ' caller's count untouched.
            error_count = 0

            ' One physical line per pass; LineCount is raised before the read, so the first line
            ' is number 1.
            While Not EOF(OASIS_INPUT_FILENUM)

                'Initialize Local Variables
                errorcollection = New Collection
                LineCount = LineCount + 1
                DataString = LineInput(OASIS_INPUT_FILENUM)
                ' Restores the terminator LineInput removed, so this method hands the checkers the
                ' same strings the file-to-file method does.
                DataString = DataString & vbNewLine

                'Test Data Sting
                If Mid$(DataString, 1, 2) = "A1" Then
                    'Header Record
                    SetDLLDataConnVars(QualifyPath(DictionaryPath) & "HHADICT.MDB", QualifyPath(ICD9mdbpath) & "ICD9.MDB", DictConnStr, ICD9ConnStr)
                    ' Header set rebuilt from HHADICT.MDB on every A1 line, with no effect on the
                    ' body cache.
                    Build_OASIS_Header_Trailer_Set_Collection(DictConnStr, HeaderVars, True, "200")
                    Errorcheck_OASIS_Header_Record(DataString, errorcollection, HeaderVars)

                ElseIf Mid$(DataString, 1, 2) = "Z1" Then
                    'Trailer Record
                    SetDLLDataConnVars(QualifyPath(DictionaryPath) & "HHADICT.MDB", QualifyPath(ICD9mdbpath) & "ICD9.MDB", DictConnStr, ICD9ConnStr)
                    Build_OASIS_Header_Trailer_Set_Collection(DictConnStr, TrailerVars, False, "200")
                    Errorcheck_OASIS_Trailer_Record(0, DataString, errorcollection, TrailerVars)

                ElseIf Mid$(DataString, 1, 2) = "B1" Or Mid$(DataString, 1, 2) = "X1" Then
                    Dim VersionNumber As String
                    ' Same version table as the other entry points: an unmatched or blank code in
                    ' columns 35 to 39 is treated as 1.04.
                    Select Case Trim(Mid$(DataString, 35, 5))
                        Case Version_200
                            VersionNumber = Version_200
                        Case Version_160
                            VersionNumber = Version_160
                        Case Version_150
                            VersionNumber = Version_150
                        Case Version_140
                            VersionNumber = Version_140
                        Case Version_130
                            VersionNumber = Version_130
                        Case Version_110
                            VersionNumber = Version_110
                        Case Version_120
                            VersionNumber = Version_120
                        Case Else
                            VersionNumber = Version_104
                    End Select

                    ' Rebuilds only on a change of version; a run of lines with one version reuses
                    ' the dictionary and OASISVars built for its first line.
                    If CurrentDictType <> VersionNumber & vbNullString Then

                        On Error Resume Next
                        OASISVars = Nothing
                        On Error GoTo ErrorHandler

                        'Check to see if dictionary is already set, otherwise build it
                        Select Case VersionNumber
                            Case Version_104
                                CurrentDictType = "104"
                                CurrentVersionCd1 = "B1-1098"
                                CurrentVersionCd2 = Version_104
                            Case Version_110
                                CurrentDictType = "120"
                                CurrentVersionCd1 = "B1-0800"
                                CurrentVersionCd2 = Version_110
                            Case Version_120
                                CurrentDictType = "120"
                                CurrentVersionCd1 = "B1-0800"
                                CurrentVersionCd2 = Version_120
                            Case Version_130
                                CurrentDictType = "130"
                                CurrentVersionCd1 = "B1-1202"
                                CurrentVersionCd2 = Version_130
                            Case Version_140
                                CurrentDictType = "140"
                                CurrentVersionCd1 = "B1-1202"
                                CurrentVersionCd2 = Version_140
                            Case Version_150
                                CurrentDictType = "150"
                                CurrentVersionCd1 = "B1-1202"
                                CurrentVersionCd2 = Version_150
                            Case Version_160
                                CurrentDictType = "160"
                                CurrentVersionCd1 = "B1-0108"
                                CurrentVersionCd2 = Version_160
                            Case Version_200
                                CurrentDictType = "HHA"
                                CurrentVersionCd1 = "C-072009"
                                CurrentVersionCd2 = Version_200
                        End Select
                        'Exclude this if you are not using a ICD9 Match Check
                        SetDLLDataConnVars(QualifyPath(DictionaryPath) & CurrentDictType & "DICT.MDB", QualifyPath(ICD9mdbpath) & "ICD9.MDB", DictConnStr, ICD9ConnStr)

                        ' CurrentDictType still holds the file prefix here and becomes the version
                        ' string only on the next line, so these two steps must keep their order.
                        Build_OASIS_Vars(DictConnStr, CurrentVersionCd2, OASISVars, OASISChecklistVars)
                        CurrentDictType = VersionNumber & vbNullString
                    End If

                    ' As elsewhere, the ICD9 flag is tested after the startup-folder default, so
                    ' an empty argument still yields True.
                    If VersionNumber = Version_104 Then
                        Errorcheck_104_OASIS(DataString, errorcollection, False, False, Nothing, CurrentVersionCd1, CurrentVersionCd2, IIf(ICD9mdbpath = vbNullString, False, True), False, ExcludeM0160, OASISVars, False, IgnoreExtraData, ICD9ConnStr, Nothing, Nothing, Nothing)
                    ElseIf VersionNumber = Version_110 Or VersionNumber = Version_120 Then
                        Errorcheck_110_OASIS(DataString, errorcollection, False, False, Nothing, CurrentVersionCd1, CurrentVersionCd2, IIf(ICD9mdbpath = vbNullString, False, True), False, ExcludeM0160, OASISVars, False, IgnoreExtraData, ICD9ConnStr, Nothing, Nothing, Nothing)
                    ElseIf VersionNumber = Version_130 Then
                        Errorcheck_130_OASIS(DataString, errorcollection, False, False, Nothing, CurrentVersionCd1, CurrentVersionCd2, IIf(ICD9mdbpath = vbNullString, False, True), False, ExcludeM0160, OASISVars, False, IgnoreExtraData, ICD9ConnStr, Nothing, Nothing, Nothing)
                    ElseIf VersionNumber = Version_140 Then
                        Errorcheck_140_OASIS(DataString, errorcollection, False, False, Nothing, CurrentVersionCd1, CurrentVersionCd2, IIf(ICD9mdbpath = vbNullString, False, True), False, ExcludeM0160, OASISVars, False, IgnoreExtraData, ICD9ConnStr, Nothing, Nothing, Nothing)
                    ElseIf VersionNumber = Version_150 Then
                        Errorcheck_150_OASIS(DataString, errorcollection, False, False, Nothing, CurrentVersionCd1, CurrentVersionCd2, IIf(ICD9mdbpath = vbNullString, False, True), False, ExcludeM0160, OASISVars, False, IgnoreExtraData, ICD9ConnStr, Nothing, Nothing, Nothing)
                    ElseIf VersionNumber = Version_160 Then
                        Errorcheck_160_OASIS(DataString, errorcollection, False, False, Nothing, CurrentVersionCd1, CurrentVersionCd2, IIf(ICD9mdbpath = vbNullString, False, True), False, ExcludeM0160, OASISVars, False, IgnoreExtraData, ICD9ConnStr, Nothing, Nothing, Nothing)
                    ElseIf VersionNumber = Version_200 Then
                        Errorcheck_200_OASIS(DataString, errorcollection, False, False, Nothing, CurrentVersionCd1, CurrentVersionCd2, IIf(ICD9mdbpath = vbNullString, False, True), False, ExcludeM0160, OASISVars, False, IgnoreExtraData, ICD9ConnStr, Nothing, Nothing, Nothing, OASISChecklistVars)
                    End If
                End If

                'Add 4-2006
                For i = 1 To errorcollection.Count
                    ReDim Preserve error_description(error_count + i)
                    error_description(error_count + i) = errorcollection.Item(i).errorstring
                    ReDim Preserve error_varname(error_count + i)
                    error_varname(error_count + i) = errorcollection.Item(i).errorvarname
                    ReDim Preserve error_type(error_count + i)
                    error_type(error_count + i) = errorcollection.Item(i).errortype
                    ' Ties each entry to its physical line, counting header, trailer and
                    ' unrecognised lines too.
                    ReDim Preserve error_file_line_number(error_count + i)
                    error_file_line_number(error_count + i) = LineCount
                Next

                'Add & Remove Items From Error Count
                error_count = error_count + errorcollection.Count
                errorcollection = Nothing
                'End of File
                If EOF(OASIS_INPUT_FILENUM) Then Exit While


            End While

            ' Only the input file is open in this variant; all results go back through the ByRef
            ' arguments.
            FileClose(OASIS_INPUT_FILENUM)

            ' True means every line was read and checked; the number of problems is error_count.
            Return True

ErrorHandler:
            ' Any runtime error in the body lands here. The arrays and error_count keep what was
            ' added for the lines already processed, and the input file is closed.
            FileClose(OASIS_INPUT_FILENUM)
            Return False

        End Function

        'The following functions were added 10/25/06 for the purpose of adding a new parameter to the Out of the functions.  
        Public Function ErrorCheck_Oasis_v2(ByVal OASISDataString As String, _
                                                    ByVal icd9mdbpath As String, _
                                                    ByVal DictionaryPath As String, _
                                                    ByVal ExcludeM0160 As Boolean, _
                                                    ByRef error_count As Integer, _
                                                    ByRef error_description() As String, _
                                                    ByRef error_varname() As String, _
                                      ByRef error_type() As String, _
                                                        ByVal ignore_extra_data As Boolean) As Boolean

            ' Stores the flag on the instance, then delegates; it stays set for later calls on the
            ' same object.
            IgnoreExtraData = ignore_extra_data
            Return ErrorCheck_Oasis(OASISDataString, icd9mdbpath, DictionaryPath, ExcludeM0160, error_count, error_description, error_varname, error_type)
        End Function

        ''' <summary>
        ''' Checks one record string with no file access. There is no version cache here, so a body
        ''' record rebuilds its dictionary and OASISVars on every call.
        ''' </summary>
        Public Function ErrorCheck_Oasis(ByVal OASISDataString As String, _
                                         ByVal icd9mdbpath As String, _
                                         ByVal DictionaryPath As String, _
                                         ByVal ExcludeM0160 As Boolean, _
                                         ByRef error_count As Integer, _
                                         ByRef error_description() As String, _
                                         ByRef error_varname() As String, _
                                         ByRef error_type() As String) As Boolean

            On Error GoTo ErrorHandler
            ' A fresh collection per call, so the count below covers this string only.
            Dim errorcollection As New Collection
            Dim CurrentVersionCd1 As String
            Dim DictConnStr As String
            Dim ICD9ConnStr As String = vbNullString
            Dim CurrentVersionCd2 As String
            Dim CurrentDictType As String = vbNullString
            Dim i As Integer

            If icd9mdbpath = vbNullString Then
                icd9mdbpath = Application.StartupPath
            End If
            If DictionaryPath = vbNullString Then
                DictionaryPath = Application.StartupPath
            End If

            ' The trailing vbNewLine gives the checkers the record in the same form the file
            ' methods pass.
            OASISDataString = OASISDataString & vbNewLine
            ' Same routing as the file methods; a string starting with any other two characters
            ' runs no check and returns True with error_count 0.
            If Mid$(OASISDataString, 1, 2) = "A1" Then
                'Header Record
                SetDLLDataConnVars(QualifyPath(DictionaryPath) & "HHADICT.MDB", QualifyPath(icd9mdbpath) & "ICD9.MDB", DictConnStr, ICD9ConnStr)
                Build_OASIS_Header_Trailer_Set_Collection(DictConnStr, HeaderVars, True, "200")
                Errorcheck_OASIS_Header_Record(OASISDataString, errorcollection, HeaderVars)
            ElseIf Mid$(OASISDataString, 1, 2) = "Z1" Then
                'Trailer Record
                SetDLLDataConnVars(QualifyPath(DictionaryPath) & "HHADICT.MDB", QualifyPath(icd9mdbpath) & "ICD9.MDB", DictConnStr, ICD9ConnStr)
                Build_OASIS_Header_Trailer_Set_Collection(DictConnStr, TrailerVars, False, "200")
                Errorcheck_OASIS_Trailer_Record(0, OASISDataString, errorcollection, TrailerVars)
            ElseIf Mid$(OASISDataString, 1, 2) = "B1" Or Mid$(OASISDataString, 1, 2) = "X1" Then
                Dim VersionNumber As String

                ' Columns 35 to 39, trimmed; anything not matched, including blanks, becomes
                ' Version_104.
                Select Case Trim(Mid$(OASISDataString, 35, 5))
                    Case Version_200
                        VersionNumber = Version_200
                    Case Version_160
                        VersionNumber = Version_160
                    Case Version_150
                        VersionNumber = Version_150
                    Case Version_140
                        VersionNumber = Version_140
                    Case Version_130
                        VersionNumber = Version_130
                    Case Version_110
                        VersionNumber = Version_110
                    Case Version_120
                        VersionNumber = Version_120
                    Case Else
                        VersionNumber = Version_104
                End Select

                ' With no comparison against a previous version, the shared set is cleared and
                ' rebuilt on every body call, even when the version equals the last call's.
                On Error Resume Next
                OASISVars = Nothing
                On Error GoTo ErrorHandler

                'Check to see if dictionary is already set, otherwise build it
                Select Case VersionNumber
                    ' This table is repeated in all four entry points; a change made in only one
                    ' would make the same record check differently depending on which method is
                    ' called.
                    Case Version_104
                        CurrentDictType = "104"
                        CurrentVersionCd1 = "B1-1098"
                        CurrentVersionCd2 = Version_104
                    Case Version_110
                        CurrentDictType = "120"
                        CurrentVersionCd1 = "B1-0800"
                        CurrentVersionCd2 = Version_110
                    Case Version_120
                        CurrentDictType = "120"
                        CurrentVersionCd1 = "B1-0800"
                        CurrentVersionCd2 = Version_120
                    Case Version_130
                        CurrentDictType = "130"
                        CurrentVersionCd1 = "B1-1202"
                        CurrentVersionCd2 = Version_130
                    Case Version_140
                        CurrentDictType = "140"
                        CurrentVersionCd1 = "B1-1202"
                        CurrentVersionCd2 = Version_140
                    Case Version_150
                        CurrentDictType = "150"
                        CurrentVersionCd1 = "B1-1202"
                        CurrentVersionCd2 = Version_150
                    Case Version_160
                        CurrentDictType = "160"
                        CurrentVersionCd1 = "B1-0108"
                        CurrentVersionCd2 = Version_160
                    Case Version_200
                        CurrentDictType = "HHA"
                        CurrentVersionCd1 = "C-072009"
                        CurrentVersionCd2 = Version_200
                End Select
                ' DictConnStr is handed to Build_OASIS_Vars next and ICD9ConnStr to the checker,
                ' so this call must come before both.
                SetDLLDataConnVars(QualifyPath(DictionaryPath) & CurrentDictType & "DICT.MDB", QualifyPath(icd9mdbpath) & "ICD9.MDB", DictConnStr, ICD9ConnStr)
                Build_OASIS_Vars(DictConnStr, CurrentVersionCd2, OASISVars, OASISChecklistVars)

                ' One checker per body record; 1.10 and 1.20 share Errorcheck_110_OASIS, and only
                ' the 2.00 call takes a further argument.
                If VersionNumber = Version_104 Then
                    Errorcheck_104_OASIS(OASISDataString, errorcollection, False, False, Nothing, CurrentVersionCd1, CurrentVersionCd2, IIf(icd9mdbpath = vbNullString, False, True), False, ExcludeM0160, OASISVars, False, IgnoreExtraData, ICD9ConnStr, Nothing, Nothing, Nothing)
                ElseIf VersionNumber = Version_110 Or VersionNumber = Version_120 Then
                    Errorcheck_110_OASIS(OASISDataString, errorcollection, False, False, Nothing, CurrentVersionCd1, CurrentVersionCd2, IIf(icd9mdbpath = vbNullString, False, True), False, ExcludeM0160, OASISVars, False, IgnoreExtraData, ICD9ConnStr, Nothing, Nothing, Nothing)
                ElseIf VersionNumber = Version_130 Then
                    Errorcheck_130_OASIS(OASISDataString, errorcollection, False, False, Nothing, CurrentVersionCd1, CurrentVersionCd2, IIf(icd9mdbpath = vbNullString, False, True), False, ExcludeM0160, OASISVars, False, IgnoreExtraData, ICD9ConnStr, Nothing, Nothing, Nothing)
                ElseIf VersionNumber = Version_140 Then
                    Errorcheck_140_OASIS(OASISDataString, errorcollection, False, False, Nothing, CurrentVersionCd1, CurrentVersionCd2, IIf(icd9mdbpath = vbNullString, False, True), False, ExcludeM0160, OASISVars, False, IgnoreExtraData, ICD9ConnStr, Nothing, Nothing, Nothing)
                ElseIf VersionNumber = Version_150 Then
                    Errorcheck_150_OASIS(OASISDataString, errorcollection, False, False, Nothing, CurrentVersionCd1, CurrentVersionCd2, IIf(icd9mdbpath = vbNullString, False, True), False, ExcludeM0160, OASISVars, False, IgnoreExtraData, ICD9ConnStr, Nothing, Nothing, Nothing)
                ElseIf VersionNumber = Version_160 Then
                    Errorcheck_160_OASIS(OASISDataString, errorcollection, False, False, Nothing, CurrentVersionCd1, CurrentVersionCd2, IIf(icd9mdbpath = vbNullString, False, True), False, ExcludeM0160, OASISVars, False, IgnoreExtraData, ICD9ConnStr, Nothing, Nothing, Nothing)
                ElseIf VersionNumber = Version_200 Then
                    Errorcheck_200_OASIS(OASISDataString, errorcollection, False, False, Nothing, CurrentVersionCd1, CurrentVersionCd2, IIf(icd9mdbpath = vbNullString, False, True), False, ExcludeM0160, OASISVars, False, IgnoreExtraData, ICD9ConnStr, Nothing, Nothing, Nothing, OASISChecklistVars)
                End If
            End If

            ' Slots run from 1 to the count, whatever error_count held on entry. ReDim Preserve
            ' leaves each array with exactly count plus one elements, dropping extra slots the
            ' caller's arrays had; with no errors the arrays are left as passed, so read only up
            ' to error_count.
            For i = 1 To errorcollection.Count
                ReDim Preserve error_description(i)
                error_description(i) = errorcollection.Item(i).errorstring
                ReDim Preserve error_varname(i)
                error_varname(i) = errorcollection.Item(i).errorvarname
                ReDim Preserve error_type(i)
                error_type(i) = errorcollection.Item(i).errortype
            Next
            ' Set only on success; a failure leaves error_count as the caller passed it.
            error_count = errorcollection.Count
            errorcollection = Nothing

            Return True

ErrorHandler:
            ' No cleanup is needed because this variant opens no file.
            Return False

        End Function




        'The following functions were added 10/19/06 for the purpose of adding a new parameter to the Out of the functions.  
    'The primary reason behind this release was to update the Ignore Extra Data part of the DLL to work with all dates of
    'OASIS.
        Public Function ErrorCheck_Oasis_To_File_v2(ByVal OASISDataString As String, _
                                                        ByVal icd9mdbpath As String, _
                                                        ByVal DictionaryPath As String, _
                                                        ByVal ExcludeM0160 As Boolean, _
                                                        ByVal error_count As Integer, _
                                                        ByVal OutputPathandFile As String, _
                                                        ByVal ignore_extra_data As Boolean) As Boolean

            ' error_count is ByVal in this pair, so nothing returns through it; results reach the
            ' caller only as True or False and the report file.
            IgnoreExtraData = ignore_extra_data
            Return ErrorCheck_Oasis_To_File(OASISDataString, icd9mdbpath, DictionaryPath, ExcludeM0160, error_count, OutputPathandFile)
        End Function

        ''' <summary>
        ''' Checks one record string and writes a single-block report to OutputPathandFile,
        ''' replacing any file already there.
        ''' </summary>
        Public Function ErrorCheck_Oasis_To_File(ByVal OASISDataString As String, _
                                                        ByVal icd9mdbpath As String, _
                                                        ByVal DictionaryPath As String, _
                                                        ByVal ExcludeM0160 As Boolean, _
                                                        ByVal error_count As Integer, _
                                                        ByVal OutputPathandFile As String) As Boolean


            On Error GoTo ErrorHandler
            ' A fresh collection per call, so the report covers this string alone.
            Dim errorcollection As New Collection
            Dim CurrentVersionCd1 As String
            Dim DictConnStr As String
            Dim ICD9ConnStr As String = vbNullString
            Dim CurrentVersionCd2 As String
            Dim CurrentDictType As String = vbNullString
            Dim i As Integer
            Dim file_record_count As Integer
            Dim OASIS_OUTPUT_FILENUM As Integer

            ' Empty paths fall back to the startup folder, as in the other entry points.
            If icd9mdbpath = vbNullString Then
                icd9mdbpath = Application.StartupPath
            End If
            If DictionaryPath = vbNullString Then
                DictionaryPath = Application.StartupPath
            End If

            ' Adds the line break the checkers receive in the file-based methods.
            OASISDataString = OASISDataString & vbNewLine
            If Mid$(OASISDataString, 1, 2) = "A1" Then
                'Header Record
                SetDLLDataConnVars(QualifyPath(DictionaryPath) & "HHADICT.MDB", QualifyPath(icd9mdbpath) & "ICD9.MDB", DictConnStr, ICD9ConnStr)
                Build_OASIS_Header_Trailer_Set_Collection(DictConnStr, HeaderVars, True, "200")
                Errorcheck_OASIS_Header_Record(OASISDataString, errorcollection, HeaderVars)
            ElseIf Mid$(OASISDataString, 1, 2) = "Z1" Then
                'Trailer Record
                SetDLLDataConnVars(QualifyPath(DictionaryPath) & "HHADICT.MDB", QualifyPath(icd9mdbpath) & "ICD9.MDB", DictConnStr, ICD9ConnStr)
                Build_OASIS_Header_Trailer_Set_Collection(DictConnStr, TrailerVars, False, "200")
                Errorcheck_OASIS_Trailer_Record(0, OASISDataString, errorcollection, TrailerVars)
            ElseIf Mid$(OASISDataString, 1, 2) = "B1" Or Mid$(OASISDataString, 1, 2) = "X1" Then
                Dim VersionNumber As String

                ' Columns 35 to 39, trimmed; an unmatched code is checked as 1.04.
                Select Case Trim(Mid$(OASISDataString, 35, 5))
                    Case Version_200
                        VersionNumber = Version_200
                    Case Version_160
                        VersionNumber = Version_160
                    Case Version_150
                        VersionNumber = Version_150
                    Case Version_140
                        VersionNumber = Version_140
                    Case Version_130
                        VersionNumber = Version_130
                    Case Version_110
                        VersionNumber = Version_110
                    Case Version_120
                        VersionNumber = Version_120
                    Case Else
                        VersionNumber = Version_104
                End Select

                'If need to transfer to a newer OASIS, then
                '   GET A NEW DICTIONARY ON THAT DATE
                '   PASS THE CONN STR TO BUILD OASIS VARS
                '   RECEIVE ERRORS
                '   WRITE ERRORS TO FILE

                On Error Resume Next
                ' Cleared and rebuilt on every body call, since this method keeps no record of the
                ' previous version.
                OASISVars = Nothing
                On Error GoTo ErrorHandler

                'Check to see if dictionary is already set, otherwise build it
                Select Case VersionNumber
                    Case Version_104
                        CurrentDictType = "104"
                        CurrentVersionCd1 = "B1-1098"
                        CurrentVersionCd2 = Version_104
                    Case Version_110
                        CurrentDictType = "120"
                        CurrentVersionCd1 = "B1-0800"
                        CurrentVersionCd2 = Version_110
                    Case Version_120
                        CurrentDictType = "120"
                        CurrentVersionCd1 = "B1-0800"
                        CurrentVersionCd2 = Version_120
                    Case Version_130
                        CurrentDictType = "130"
                        CurrentVersionCd1 = "B1-1202"
                        CurrentVersionCd2 = Version_130
                    Case Version_140
                        CurrentDictType = "140"
                        CurrentVersionCd1 = "B1-1202"
                        CurrentVersionCd2 = Version_140
                    Case Version_150
                        CurrentDictType = "150"
                        CurrentVersionCd1 = "B1-1202"
                        CurrentVersionCd2 = Version_150
                    Case Version_160
                        CurrentDictType = "160"
                        CurrentVersionCd1 = "B1-0108"
                        CurrentVersionCd2 = Version_160
                    Case Version_200
                        CurrentDictType = "HHA"
                        CurrentVersionCd1 = "C-072009"
                        CurrentVersionCd2 = Version_200
                End Select
                ' Must precede Build_OASIS_Vars, which receives DictConnStr; ICD9ConnStr goes to
                ' the checker.
                SetDLLDataConnVars(QualifyPath(DictionaryPath) & CurrentDictType & "DICT.MDB", QualifyPath(icd9mdbpath) & "ICD9.MDB", DictConnStr, ICD9ConnStr)
                Build_OASIS_Vars(DictConnStr, CurrentVersionCd2, OASISVars, OASISChecklistVars)

                ' The ICD9 flag reflects the path after the startup-folder default, so it is True
                ' for an empty argument.
                If VersionNumber = Version_104 Then
                    Errorcheck_104_OASIS(OASISDataString, errorcollection, False, False, Nothing, CurrentVersionCd1, CurrentVersionCd2, IIf(icd9mdbpath = vbNullString, False, True), False, ExcludeM0160, OASISVars, False, IgnoreExtraData, ICD9ConnStr, Nothing, Nothing, Nothing)
                ElseIf VersionNumber = Version_110 Or VersionNumber = Version_120 Then
                    Errorcheck_110_OASIS(OASISDataString, errorcollection, False, False, Nothing, CurrentVersionCd1, CurrentVersionCd2, IIf(icd9mdbpath = vbNullString, False, True), False, ExcludeM0160, OASISVars, False, IgnoreExtraData, ICD9ConnStr, Nothing, Nothing, Nothing)
                ElseIf VersionNumber = Version_130 Then
                    Errorcheck_130_OASIS(OASISDataString, errorcollection, False, False, Nothing, CurrentVersionCd1, CurrentVersionCd2, IIf(icd9mdbpath = vbNullString, False, True), False, ExcludeM0160, OASISVars, False, IgnoreExtraData, ICD9ConnStr, Nothing, Nothing, Nothing)
                ElseIf VersionNumber = Version_140 Then
                    Errorcheck_140_OASIS(OASISDataString, errorcollection, False, False, Nothing, CurrentVersionCd1, CurrentVersionCd2, IIf(icd9mdbpath = vbNullString, False, True), False, ExcludeM0160, OASISVars, False, IgnoreExtraData, ICD9ConnStr, Nothing, Nothing, Nothing)
                ElseIf VersionNumber = Version_150 Then
                    Errorcheck_150_OASIS(OASISDataString, errorcollection, False, False, Nothing, CurrentVersionCd1, CurrentVersionCd2, IIf(icd9mdbpath = vbNullString, False, True), False, ExcludeM0160, OASISVars, False, IgnoreExtraData, ICD9ConnStr, Nothing, Nothing, Nothing)
                ElseIf VersionNumber = Version_160 Then
                    Errorcheck_160_OASIS(OASISDataString, errorcollection, False, False, Nothing, CurrentVersionCd1, CurrentVersionCd2, IIf(icd9mdbpath = vbNullString, False, True), False, ExcludeM0160, OASISVars, False, IgnoreExtraData, ICD9ConnStr, Nothing, Nothing, Nothing)
                ElseIf VersionNumber = Version_200 Then
                    Errorcheck_200_OASIS(OASISDataString, errorcollection, False, False, Nothing, CurrentVersionCd1, CurrentVersionCd2, IIf(icd9mdbpath = vbNullString, False, True), False, ExcludeM0160, OASISVars, False, IgnoreExtraData, ICD9ConnStr, Nothing, Nothing, Nothing, OASISChecklistVars)
                End If
            End If
            ' The report is opened only after checking, so a failure during the checks reaches
            ' ErrorHandler before any report file is created.
            OASIS_OUTPUT_FILENUM = FreeFile()
            FileOpen(OASIS_OUTPUT_FILENUM, OutputPathandFile, OpenMode.Output)

            ' The block has the same layout as the file-to-file report: a heading, the trimmed
            ' error texts and an empty entry, each written in quotes by WriteLine.
            If errorcollection.Count > 0 Then
                ' With no input file in this variant, the name in the heading is the report path
                ' itself.
                WriteLine(OASIS_OUTPUT_FILENUM, "Errors found at line " & Trim(Str(file_record_count)) & " in file " & Trim(OutputPathandFile))
                WriteLine(OASIS_OUTPUT_FILENUM, "")
                For i = 1 To errorcollection.Count
                    WriteLine(OASIS_OUTPUT_FILENUM, Trim(errorcollection.Item(i).errorstring))
                Next
                WriteLine(OASIS_OUTPUT_FILENUM, "")
            Else
                WriteLine(OASIS_OUTPUT_FILENUM, "No errors found at line " & Trim(Str(file_record_count)) & " in file " & Trim(OutputPathandFile))
                WriteLine(OASIS_OUTPUT_FILENUM, "")
            End If
            ' The total counts only this string's errors, for example "2 errors found for the
            ' string.".
            WriteLine(OASIS_OUTPUT_FILENUM, Trim(Str(errorcollection.Count)) & " errors found for the string.")
            FileClose(OASIS_OUTPUT_FILENUM)

            errorcollection = Nothing

            Return True

ErrorHandler:
            ' No file is closed here; when the failure comes from the checks, the report file has
            ' not been opened yet.
            Return False

        End Function


End Class
