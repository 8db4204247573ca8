Imports OleDb
''' <summary>
''' Data-access helpers over OLE DB. Each call opens its own connection from the given connection
''' string, runs one statement and disposes the connection, so no connection is kept between calls.
''' </summary>
Module Transaction
    ''' <summary>
    ''' Used by the SCREENSETPCFILE and SCREENSETPCFILEALL queries to leave out rows whose pcfile
    ''' equals it.
    ''' </summary>
    Public ModuleName As String = "HHA"
    ''' <summary>
    ''' When False, TransactionExecute shows no message on an error and resumes at the next
    ''' statement instead.
    ''' </summary>
    Public ShowErrors As Boolean = True
    ''' <summary>
    ''' Picks a fixed query by the incase key. For most keys, locwhere is pasted into the SQL text
    ''' as a condition or table name. For keys that set locparam, it is instead bound as the value
    ''' of the single ? placeholder. The result is a DataSet with one table named BASE, or Nothing
    ''' after a failure, which is reported in a message box together with the SQL.
    ''' </summary>
    Function GetRecordSetsWithWhere(ByVal incase As String, ByVal locwhere As String, ByVal locconnect As String) As DataSet
        Dim locsql As String = Nothing
        ' Set only by the keys whose SQL contains a ? placeholder, and the same locwhere is then
        ' bound as its value.
        Dim locparam As Boolean = False
        Dim orig_dataset As New DataSet

        Dim orig_connection As OleDbConnection
        orig_connection = New OleDbConnection(locconnect)

        Dim orig_Adapter As OleDbDataAdapter
        orig_Adapter = New OleDbDataAdapter

        Dim orig_Command As OleDbCommand
        orig_Command = New OleDbCommand

        Try

            ' An unknown key leaves locsql as Nothing, so filling the adapter fails and the Catch
            ' shows the error and returns Nothing.
            Select Case incase
                Case "ALLMASTERVARS"
                    locsql = "select fieldname,pcfile " & _
                             "from master " & _
                             "where edittype <> 4 and edittype <> 21 and pcfile is not null order by fieldname"

                Case "HELPLOOKUP"
                    locsql = "select * from HELPLOOKUP where  " & locwhere & " "

                Case "SCREENVARS"
                    locsql = "select v.minimum,v.maximum,v.minmax_message,v.invisible,v.invisible_label,m.mreadonly,m.pcfile,v.top,v.left,v.height,v.width,m.fieldname," & _
                             " help, fieldtitle, memotitle, verttitle, title, readonly, mandatory, fieldformat, fieldlen, edittype, fielddata, vertfielddata, fieldvalue, m.tag " & _
                             "from master m, views v " & _
                             "where m.fieldname = v.fieldname and " & locwhere & " order by v.order"

                ' Differs from SCREENSETRULES by matching the ? against group_screenname instead
                ' of screensetname, and by not filtering on s.multiple. Both return OEENABLE
                ' equations whose action field is on the screen, is not read-only or invisible and
                ' has an edit type other than 4, 21 or 39, including equations stored under the
                ' screen name 'allall'.
                Case "SCREENSETRULESMULTIPLES"
                    locsql = "select e2.actionfieldname, "
                    locsql = locsql & "e.equationid,e.equation from equations e, "
                    locsql = locsql & "equation_actionfieldnames e2, "
                    locsql = locsql & "screenlevel_xwalktest s, views v, master m "
                    locsql = locsql & "where s.group_screenname=? and v.screenname=s.screenname "
                    locparam = True
                    locsql = locsql & "and v.fieldname = m.fieldname "
                    locsql = locsql & "and mreadonly <> true and v.readonly <> true and v.invisible <> true and m.edittype not in (4,21,39) "
                    locsql = locsql & " and e2.equationid=e.equationid "
                    locsql = locsql & " and e2.actionfieldname=v.fieldname "
                    locsql = locsql & " and (e.screenname='allall' or  e.screenname=v.screenname) "
                    locsql = locsql & " and e.eventtype='OEENABLE' "
                    locsql = locsql & " order by s.order,v.order,e.equationid,e.order"

                Case "SCREENSETRULES"
                    locsql = "select e2.actionfieldname, "
                    locsql = locsql & "e.equationid,e.equation from equations e, "
                    locsql = locsql & "equation_actionfieldnames e2, "
                    locsql = locsql & "screenlevel_xwalktest s, views v, master m "
                    locsql = locsql & "where s.screensetname=? and v.screenname=s.screenname "
                    locparam = True
                    locsql = locsql & "and v.fieldname = m.fieldname "
                    locsql = locsql & "and s.multiple <> true and mreadonly <> true and v.readonly <> true and v.invisible <> true and m.edittype not in (4,21,39) "
                    locsql = locsql & " and e2.equationid=e.equationid "
                    locsql = locsql & " and e2.actionfieldname=v.fieldname "
                    locsql = locsql & " and (e.screenname='allall' or  e.screenname=v.screenname) "
                    locsql = locsql & " and e.eventtype='OEENABLE' "
                    locsql = locsql & " order by s.order,v.order,e.equationid,e.order"

                Case "SCREENRULESMEDQUEST"
                    locsql = "select e1.fieldname,e2.actionfieldname, " & _
                             "e.equationid,e.message,e.savevalue,e.equation,e.eventtype,e.editmode " & _
                             "from equations e, equation_fieldnames e1, equation_actionfieldnames e2 " & _
                             "where e1.equationid=e.equationid and e2.equationid=e.equationid AND " & locwhere & " " & _
                             "order by e1.fieldname,e.order"

                Case "SCREENRULESXML"
                    locsql = "select rule_logic from screenlevel_xwalktest where " & locwhere & ""

                Case "SCREENSETS"
                    locsql = "select distinct screens from " & locwhere & " order by screens"

                Case "SCREENSETVARIABLES"

                    locsql = "select v.may_require_notes,m.edittype,m.fieldvalue,m.fielddata,m.vertfielddata,v.notes,v.optional,m.fieldtitle,m.memotitle,m.verttitle,m.fieldname,v.screenname from screensets x, screenlevel_xwalktest s, views v, master m "

                    locsql = locsql & "where x.screensetname=s.screensetname and "
                    locsql = locsql & "v.screenname=s.screenname and "
                    locsql = locsql & "v.fieldname = m.fieldname and "
                    locsql = locsql & "s.multiple <> true and mreadonly <> true and v.readonly <> true and v.invisible <> true and m.edittype not in (4,21,39) "
                    locsql = locsql & " and x.screensetname=? order by s.order, v.order"
                    locparam = True

                Case "SCREENSETVARIABLESMULTIPLE"

                    locsql = "select v.may_require_notes,m.edittype,m.fieldvalue,m.fielddata,m.vertfielddata,s.group_screenname,v.notes,v.optional,m.fieldtitle,m.memotitle,m.verttitle,m.fieldname,v.screenname from screensets x, screenlevel_xwalktest s, views v, master m "
                    locsql = locsql & "where x.screensetname=s.screensetname and "
                    locsql = locsql & "v.screenname=s.screenname and "
                    locsql = locsql & "v.fieldname = m.fieldname and "
                    locsql = locsql & "s.multiple = true and mreadonly <> true and v.readonly <> true and v.invisible <> true and m.edittype not in (4,21,39) "

                    ' For the SCNSETD key the same value is both tested here and bound to the ?,
                    ' so the query also takes screen sets named STEP..., OPTOON1 and OPTOON2,
                    ' ordered by screen set first.
                    If locwhere = "SCNSETD" Then
                        locsql = locsql & " and (x.screensetname=? or x.screensetname LIKE 'STEP%' or x.screensetname = 'OPTOON1' or x.screensetname = 'OPTOON2') order by s.screensetname,s.order, v.order"
                    Else
                        locsql = locsql & " and x.screensetname=? order by s.order, v.order"
                    End If
                    locparam = True

                Case "SCREENSETPCFILE"
                    locsql = "select distinct pcfile from screensets x, screenlevel_xwalktest s, views v, master m "

                    locsql = locsql & "where x.screensetname=s.screensetname and "
                    locsql = locsql & "v.screenname=s.screenname and "
                    locsql = locsql & "v.fieldname = m.fieldname and "
                    locsql = locsql & "s.multiple <> true and "
                    ' ModuleName is concatenated into the SQL as a literal, unlike the screen-set
                    ' name, which is bound.
                    locsql = locsql & "x.screensetname=? and pcfile <> '" & ModuleName & "'"
                    locparam = True

                ' Same as SCREENSETPCFILE without the s.multiple filter, so pcfiles from multiple
                ' screens are included too.
                Case "SCREENSETPCFILEALL"
                    locsql = "select distinct pcfile from screensets x, screenlevel_xwalktest s, views v, master m "

                    locsql = locsql & "where x.screensetname=s.screensetname and "
                    locsql = locsql & "v.screenname=s.screenname and "
                    locsql = locsql & "v.fieldname = m.fieldname and "
                    locsql = locsql & "x.screensetname=? and pcfile <> '" & ModuleName & "'"
                    locparam = True

                Case "MASTER"
                    locsql = "select * from master where " & locwhere & " order by fieldname"

                Case "MASTERORDERBYNUMB"
                    locsql = "select * from master where " & locwhere & " order by fieldnumb"

                Case "SCREENS"
                    ' An empty locwhere drops the WHERE clause and returns every screen set, and
                    ' Nothing also counts as empty here.
                    locsql = "SELECT * from SCREENSETS " & _
                             IIf(locwhere = "", "", " WHERE " & locwhere) & " ORDER BY SCREENSETS.ORDER"

                Case "SCREENSETLOGIC"
                    locsql = "SELECT rule_logic from SCREENSETS WHERE " & locwhere & ""

                Case "SYSTEMINFO"
                    locsql = "SELECT * from SYSTEM WHERE " & locwhere & ""

                Case "ALLWORKSHEETS"
                    locsql = "select * from views, worksheets, master where worksheets.name = views.screenname and views.fieldname = master.fieldname and " & locwhere & " order by views.order"

                Case "VIEWS"
                    ' Returns a single row holding the largest report_page_number among the
                    ' matching views, in the column max_page_num.
                    locsql = "select max(report_page_number)as max_page_num from views where " & locwhere & " "

                Case "ICD9DIAG"
                    locsql = "select * from icd9diag where code = ?"
                    locparam = True

                Case "CSVARS"
                    locsql = "select v.fieldname, fieldtitle, memotitle, verttitle, title, has_met_not_met, has_summary, transfer_to_element from master m, views v where m.fieldname = v.fieldname and " & locwhere & " order by v.order"

            End Select

            ' The connection is opened before Fill, and Fill leaves an already-open connection
            ' open, so the Dispose calls below are what close it.
            orig_connection.Open()
            orig_Command.CommandText = locsql
            orig_Command.Connection = orig_connection
            If locparam Then
                ' OLE DB parameters are positional, so the name "?" is not used for matching and
                ' the one value fills the only placeholder.
                orig_Command.Parameters.AddWithValue("?", locwhere)
            End If

            orig_Adapter.SelectCommand = orig_Command
            orig_Adapter.Fill(orig_dataset, "BASE")

            ' On success everything is disposed here. The DataSet is returned, and clearing the
            ' local reference afterwards does not affect the returned object.
            orig_connection.Dispose()
            orig_Command.Dispose()
            orig_Adapter.Dispose()

            GetRecordSetsWithWhere = orig_dataset
            orig_dataset = Nothing

        Catch ex As Exception

            MsgBox("Error in GetRecordSetsWithWhere - the DataSet could not be loaded:" & vbCrLf & locsql & vbCrLf & ex.Message, 0)
            GetRecordSetsWithWhere = Nothing

            ' The Catch disposes all four objects whether or not the connection ever opened.
            orig_dataset.Dispose()
            orig_connection.Dispose()
            orig_Command.Dispose()
            orig_Adapter.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Runs the caller's SQL text as it is, with no parameters. Returns a DataSet with one table
    ''' named BASE, or Nothing after showing the error and the SQL in a message box.
    ''' </summary>
    Function OpenRecordset(ByVal locsql As String, ByVal locconnect As String) As DataSet
        Dim orig_dataset As New DataSet

        Dim orig_connection As OleDbConnection
        orig_connection = New OleDbConnection(locconnect)

        Dim orig_Adapter As OleDbDataAdapter
        orig_Adapter = New OleDbDataAdapter

        Dim orig_Command As OleDbCommand
        orig_Command = New OleDbCommand

        Try
            orig_connection.Open()
            orig_Command.CommandText = locsql
            orig_Command.Connection = orig_connection

            orig_Adapter.SelectCommand = orig_Command
            orig_Adapter.Fill(orig_dataset, "BASE")

            orig_connection.Dispose()
            orig_Command.Dispose()
            orig_Adapter.Dispose()

            OpenRecordset = orig_dataset
            orig_dataset = Nothing

        Catch ex As Exception

            MsgBox("Error in OpenRecordset - the DataSet could not be loaded:" & vbCrLf & locsql & vbCrLf & ex.Message, 0)
            orig_connection.Dispose()
            orig_Command.Dispose()
            orig_Adapter.Dispose()
            OpenRecordset = Nothing
            orig_dataset.Dispose()

        End Try

    End Function

    ''' <summary>
    ''' Runs one statement that returns no rows on a fresh connection, and the caller gets no result
    ''' or row count back.
    ''' </summary>
    Public Sub TransactionExecute(ByVal theconnect As String, ByVal theSQL As String)
        Dim locrows As Integer
        'New Open the connection
        Dim ObjConnection As New OleDbConnection(theconnect)
        Dim objCommand As New OleDbCommand
        ' The handler is set only after both objects are created, so an invalid connection string,
        ' which fails at the Dim above, is not handled here.
        On Error GoTo Error_Trap
        objCommand.Connection = ObjConnection
        objCommand.CommandText = theSQL
        objCommand.Connection.Open()
        locrows = objCommand.ExecuteNonQuery()
        ObjConnection.Dispose()
        objCommand.Dispose()
        Exit Sub
Error_Trap:
        ' With ShowErrors True, a failure shows the SQL and falls through to the Dispose calls
        ' below. With it False, Resume Next continues at the statement after the one that failed.
        ' For example, a failed Open still tries ExecuteNonQuery, which fails and resumes again
        ' until the Dispose calls and Exit Sub are reached.
        If ShowErrors = True Then
            MsgBox("Could not save data " & theSQL)
        Else
            Resume Next
        End If
        ObjConnection.Dispose()
        objCommand.Dispose()
    End Sub

End Module
