' Fills in-memory collections of OASIS field objects from a fixed-width record string and from
' layout tables. The record parser walks the field collection in order, cutting the record by each
' field's HHAlen, so a field's position comes only from its place in the collection; it sets each
' field's Data and SkipMe. The checklist copier must run after it, because it looks fields up by
' Location key and copies those two values. The header/trailer builder reads a layout table for a
' specification version into a keyed collection of positions and lengths, and every routine
' reports errors by message box instead of raising them.
Option Strict Off
Option Explicit On
Imports System
Partial Module basOASISValidate

    ' -------------------------------------------------------------------------
    ' Module:     basOASISValidate
    ' Created:    7/21/2008
    ' Purpose:    Contains functions and subroutines used for validating 
    '             OASIS data records against corresponding edit modules.
    ' -------------------------------------------------------------------------

    '************************************************************************************************
    'Subroutine Build_OASIS_Rset_Data_From_String()
    ' Parses the OASIS record string into fields in the OASIS variable collection.
    '************************************************************************************************
    Public Sub Build_OASIS_Rset_Data_From_String(ByVal locdatastring As String, ByRef OASISVars As Collection)

        Dim k As Integer
        Dim i As Integer
        Dim templen As Integer
        Dim tempstring As String
        Dim M0100 As Integer

        On Error GoTo ErrHandl

        'get assessment's M0100 from the OASIS record
        M0100 = Val(Mid(locdatastring, 310, 2))

        ' templen holds the 1-based start of the next field; with lengths 2 then 3, field 1 reads
        ' characters 1-2, templen becomes 3, field 2 reads 3-5 and templen becomes 6.
        templen = 1

        For i = 1 To OASISVars.Count

            ' Mid returns a shorter or empty string when the record ends early, so fields past its
            ' end get short or empty data.
            tempstring = Mid(locdatastring, templen, OASISVars.Item(i).HHAlen)
            templen = templen + OASISVars.Item(i).HHAlen

            'Store data in variable record, capped at 350 characters
            If Len(tempstring) > 350 Then
                ' Only Data is capped; templen has already advanced by the full HHAlen, so later
                ' fields keep their positions.
                OASISVars(i).Data = Mid(tempstring, 1, 350)
            Else
                ' A field read as a run of asterisks as long as the field is given a default
                ' instead of the text.
                If tempstring = StrDup(OASISVars(i).HHAlen, "*") Then
                    ' Fields made only of asterisks get a default by Location: UK and NA flag
                    ' fields may be set to "1", the agency ID to nines, and any other field to
                    ' spaces.
                    If InStr(OASISVars.Item(i).Location, "_UK") > 0 Then
                        If InStr(OASISVars.Item(i).Location, "SSN") > 0 Or _
                            InStr(OASISVars.Item(i).Location, "PHYSICIAN") > 0 Then
                            ' This reads the field just before, so it raises an error if the first
                            ' field in the collection takes this branch.
                            If Trim(OASISVars.Item(i - 1).Data) = "" Then
                                OASISVars.Item(i).Data = "1"
                                ' templen already points past this field, so templen - 1 is its
                                ' last character; writes to locdatastring change only this ByVal
                                ' copy, which later Mid reads use, not the caller's string.
                                Mid(locdatastring, templen - 1, 1) = "1"
                            End If
                        ElseIf InStr(OASISVars.Item(i).Location, "ETHNIC") > 0 And M0100 <= 3 Then 'ethnic UK SOC >= 1/1/09
                            ' The unknown flag is set only when characters 312-317 of the record
                            ' are blank.
                            If Trim(Mid(locdatastring, 312, 6)) = "" Then
                                'blank all items in UK if Ethnic is UK
                                For k = i - 6 To i - 1
                                    ' The six fields just before this one are set to "0"; i must
                                    ' be at least 7 or the collection lookup raises an error.
                                    OASISVars.Item(k).Data = "0"
                                    Mid(locdatastring, k, 1) = "0"
                                Next
                                OASISVars.Item(i).Data = "1"
                                Mid(locdatastring, templen - 1, 1) = "1"
                            End If
                        Else
                            ' Other asterisk-filled UK fields become blanks of the field's own
                            ' length, both in Data and in the record copy.
                            OASISVars.Item(i).Data = Space(OASISVars.Item(i).HHAlen)
                            Mid(locdatastring, templen - OASISVars.Item(i).HHAlen, OASISVars.Item(i).HHAlen) = Space(OASISVars.Item(i).HHAlen)
                        End If
                    Else
                        ' Asterisk-filled NA fields follow the same pattern as the UK ones: a
                        ' Medicare or Medicaid NA field becomes "1" only when the field before it
                        ' is blank, any other NA field becomes blanks.
                        If InStr(OASISVars.Item(i).Location, "_NA") > 0 Then
                            If InStr(OASISVars.Item(i).Location, "MEDICARE") > 0 Or _
                                InStr(OASISVars.Item(i).Location, "MEDICAID") > 0 Then
                                If Trim(OASISVars.Item(i - 1).Data) = "" Then
                                    OASISVars.Item(i).Data = "1"
                                    Mid(locdatastring, templen - 1, 1) = "1"
                                End If
                            Else
                                OASISVars.Item(i).Data = Space(OASISVars.Item(i).HHAlen)
                                Mid(locdatastring, templen - OASISVars.Item(i).HHAlen, OASISVars.Item(i).HHAlen) = Space(OASISVars.Item(i).HHAlen)
                            End If
                        Else
                            'HHA data processing
                            If Trim(UCase(OASISVars.Item(i).Location)) = "HHA_AGENCY_ID" Then
                                ' The agency ID alone becomes a run of nines as long as the field.
                                OASISVars.Item(i).Data = StrDup(OASISVars.Item(i).HHAlen, "9")
                                Mid(locdatastring, templen - OASISVars.Item(i).HHAlen, OASISVars.Item(i).HHAlen) = StrDup(OASISVars.Item(i).HHAlen, "9")
                            Else
                                OASISVars.Item(i).Data = Space(OASISVars.Item(i).HHAlen)
                                Mid(locdatastring, templen - OASISVars.Item(i).HHAlen, OASISVars.Item(i).HHAlen) = Space(OASISVars.Item(i).HHAlen)
                            End If
                        End If
                    End If
                Else
                    ' For ST_CODE, Data is cleared to spaces while the record copy gets asterisks
                    ' of the same length.
                    If Trim(UCase(OASISVars.Item(i).Location)) = "ST_CODE" Then
                        OASISVars.Item(i).Data = Space(OASISVars.Item(i).HHAlen)
                        Mid(locdatastring, templen - OASISVars.Item(i).HHAlen, OASISVars.Item(i).HHAlen) = StrDup(OASISVars.Item(i).HHAlen, "*")
                    Else
                        OASISVars.Item(i).Data = tempstring
                    End If
                End If
            End If

            ' SkipOnRFA holds one flag per M0100 value; for M0100 = 4 and "11101", the fourth
            ' character is "0" so SkipMe is "Y". An M0100 of 0 makes Mid raise an error, which
            ' goes to the handler.
            OASISVars.Item(i).SkipMe = IIf(Mid(OASISVars.Item(i).SkipOnRFA, M0100, 1) = "0", "Y", "")
        Next

        Exit Sub

ErrHandl:
        ' Val gives 0 when characters 310-311 are blank or not numeric, so that case gets its own
        ' message.
        If M0100 = 0 Then
            MsgBox("The assessment could not be checked because it does not have a valid M0100.")
        Else
            MsgBox("Error in Build_OASIS_Rset_Data_From_String:  " & Err.Description)
        End If
    End Sub

    '************************************************************************************************
    'Subroutine Build_OASIS_Checklist_Rset_Data_From_String()
    ' Copies data and skip flags from the OASIS variables into the checklist collection.
    '************************************************************************************************
    Public Sub Build_OASIS_Checklist_Rset_Data_From_String(ByVal locdatastring As String, ByRef OASISVars As Collection, _
        ByRef OASISChecklistVars As Collection)

        Dim i As Integer

        On Error GoTo ErrHandl

        ' Each checklist item is matched by its Location key; a key not in OASISVars raises an
        ' error, and items after it keep their old values.
        For i = 1 To OASISChecklistVars.Count
            OASISChecklistVars.Item(i).data = OASISVars.Item(OASISChecklistVars.Item(i).Location).data
            OASISChecklistVars.Item(i).skipme = OASISVars.Item(OASISChecklistVars.Item(i).Location).skipme
        Next

        Exit Sub

ErrHandl:
        MsgBox("Error in Build_OASIS_Checklist_Rset_Data_From_String:  " & Err.Description)
    End Sub

    '************************************************************************************************
    'Subroutine Build_OASIS_Header_Trailer_Set_Collection()
    'Purpose:  Parses OASIS header and trailer rset from SQL
    ' and store data in a collection
    '************************************************************************************************
    Public Sub Build_OASIS_Header_Trailer_Set_Collection(ByVal ModuleDictConn As String, _
        ByRef loc_OASIS_header_trailer_record_set As Collection, ByVal isheader As Boolean, _
        ByVal locSpecVer As String)

        Dim OHT_rset As DataSet = Nothing
        Dim i As Integer
        Dim OASISHeadertrailerVars As clsHeaderTrailer

        On Error GoTo ErrHandl

        Dim locver As String

        ' The "HHA" version reads the "200" tables.
        If locSpecVer = "HHA" Then
            locver = "200"
        Else
            locver = locSpecVer
        End If

        'Only letters, digits and underscores may form the table name
        If locver Like "*[!0-9A-Za-z_]*" Then
            ' The pattern matches any character outside letters, digits and underscore, so such a
            ' version jumps to the handler before a query is built from it.
            Err.Raise(5, , "Invalid specification version: " & locver)
        End If

        'Build record set from CCS Data table
        If isheader = True Then
            ' ORDER BY start keeps the collection in record-position order.
            OHT_rset = Transaction.OpenRecordset("SELECT * FROM hha" & locver & "_header" & " ORDER BY start;", ModuleDictConn)
        Else
            OHT_rset = Transaction.OpenRecordset("SELECT * FROM hha" & locver & "_trailer" & " ORDER BY start;", ModuleDictConn)
        End If

        'Reset collections to nothing
        loc_OASIS_header_trailer_record_set = Nothing
        ' The caller's collection is replaced only after the version check, so a version error
        ' leaves it untouched, while a later error leaves it partly filled.
        loc_OASIS_header_trailer_record_set = New Collection

        If OHT_rset.Tables("BASE").Rows.Count > 0 Then

            For i = 0 To OHT_rset.Tables("BASE").Rows.Count - 1
                OASISHeadertrailerVars = New clsHeaderTrailer

                With OHT_rset.Tables("BASE").Rows(i)
                    ' Appending "" turns a null item into an empty string before trimming; keys
                    ' are stored upper-case, and a repeated item name makes Add raise an error.
                    OASISHeadertrailerVars.Location = Trim(UCase(.Item("item") & ""))
                    OASISHeadertrailerVars.HHAlen = .Item("Length")
                    OASISHeadertrailerVars.start_pos = .Item("Start")
                    OASISHeadertrailerVars.End_pos = .Item("End")
                End With

                'Add item to collection, indexed by item name
                loc_OASIS_header_trailer_record_set.Add(OASISHeadertrailerVars, OASISHeadertrailerVars.Location)

                'Reset variable
                OASISHeadertrailerVars = Nothing
            Next
        End If

        ' The error path exits without reaching this Dispose.
        OHT_rset.Dispose()

        Exit Sub

ErrHandl:
        MsgBox("Error in Build_OASIS_Header_Trailer_Set_Collection:  " & Err.Description)
    End Sub

End Module
