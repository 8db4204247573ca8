''' <summary>
''' Runs dictionary queries through OleDb and returns their rows, or executes statements that return
''' no rows. GetRecordSetsWithWhere picks a fixed SELECT by a case key and either binds its second
''' argument as a positional parameter or splices it into the text as a condition; OpenRecordset
''' runs SQL built by the caller. Both open a new connection per call, fill one table named "BASE",
''' close the connection and return the DataSet, or show a message box and return Nothing on
''' failure. TransactionExecute and MultiUserTransactionExecute run one statement and report failure
''' by message box or by a False result with an error number.
''' </summary>
Module Transaction

	''' <summary>
	''' What locwhere means depends on incase. For the SCREENSETRULES, SCREENSETVARIABLES and
	''' SCREENSETPCFILE cases it is a screenset or group name bound as a parameter. For SCREENSETS
	''' it is a table name. ALLMASTERVARS ignores it, and every other case pastes it in as SQL
	''' condition text. An unknown key leaves theSql as Nothing, so the fill fails and the error
	''' path returns Nothing.
	''' </summary>
	Public Function GetRecordSetsWithWhere(ByVal incase As String, _
		   ByVal locwhere As String, _
		   ByVal locconnect As String) As DataSet

		Dim theDataSet As DataSet
		Dim theSql As String = Nothing

		theDataSet = New DataSet

		Dim cn As New OleDb.OleDbConnection(locconnect)
		Dim adr As New OleDb.OleDbDataAdapter
		Dim cmd As New OleDb.OleDbCommand

		Try
			Select Case incase
				Case "ALLMASTERVARS"
					theSql = "select fieldname,pcfile from master where edittype <> 4 and edittype <> 21 " & _
						"and pcfile is not null " & _
						"order by fieldname"
				Case "HELPLOOKUP"
					theSql = "select * from HELPLOOKUP where  " & locwhere & " "
				Case "SCREENVARS"
					theSql = "select v.speak_labels, v.speak_labels_after,v.minimum,v.maximum,v.minmax_message," & _
						"v.invisible,v.invisible_label," & _
						"m.mreadonly,m.pcfile,v.top,v.left,v.height,v.width," & _
						"m.fieldname, help, fieldtitle, memotitle, verttitle, title, readonly, " & _
						"mandatory, fieldformat, fieldlen, edittype, fielddata, vertfielddata," & _
						"fieldvalue, m.tag, v.tag as viewtag " & _
						"from master m, views v " & _
						"where m.fieldname = v.fieldname and " & locwhere & _
						" order by v.order"
				Case "SCREENSETRULESMULTIPLES"
					theSql = "select e2.actionfieldname, "
					theSql = theSql & "e.equationid,e.equation from equations e, "
					theSql = theSql & "equation_actionfieldnames e2, "
					theSql = theSql & "screenlevel_xwalktest s, views v, master m "
					' OleDb parameters are positional, so each "?" is filled in the order
					' AddWithValue is called; the parameter names are not used for matching.
					theSql = theSql & "where s.group_screenname=? and v.screenname=s.screenname "
					' A Nothing locwhere is bound as an empty string.
					cmd.Parameters.AddWithValue("@screenname", If(locwhere, ""))
					theSql = theSql & "and v.fieldname = m.fieldname "
					theSql = theSql & "and mreadonly <> true and v.readonly <> true and v.invisible <> true and m.edittype not in (4,21,39) "
					theSql = theSql & " and e2.equationid=e.equationid "
					theSql = theSql & " and e2.actionfieldname=v.fieldname "
					theSql = theSql & " and (e.screenname='allall' or  e.screenname=v.screenname) "
					theSql = theSql & " and e.eventtype='OEENABLE' "
					theSql = theSql & " order by s.order,v.order,e.equationid,e.order"
				Case "SCREENSETRULES"
					theSql = "select e2.actionfieldname, "
					theSql = theSql & "e.equationid,e.equation from equations e, "
					theSql = theSql & "equation_actionfieldnames e2, "
					theSql = theSql & "screenlevel_xwalktest s, views v, master m "
					theSql = theSql & "where s.screensetname=? and v.screenname=s.screenname "
					cmd.Parameters.AddWithValue("@screensetname", If(locwhere, ""))
					theSql = theSql & "and v.fieldname = m.fieldname "
					' Unlike SCREENSETRULESMULTIPLES, this keeps only screens whose multiple flag
					' is not true, and it filters on screensetname rather than group_screenname.
					theSql = theSql & "and s.multiple <> true and mreadonly <> true and v.readonly <> true and v.invisible <> true and m.edittype not in (4,21,39) "
					theSql = theSql & " and e2.equationid=e.equationid "
					theSql = theSql & " and e2.actionfieldname=v.fieldname "
					theSql = theSql & " and (e.screenname='allall' or  e.screenname=v.screenname) "
					theSql = theSql & " and e.eventtype='OEENABLE' "
					theSql = theSql & " order by s.order,v.order,e.equationid,e.order"
				Case "SCREENRULESMEDQUEST"
					theSql = "select e1.fieldname,e2.actionfieldname, e.equationid,e.message,e.savevalue," & _
						"e.equation,e.eventtype,e.editmode,e.tag" & _
						" from equations e, equation_fieldnames e1, equation_actionfieldnames e2" & _
						" where e1.equationid=e.equationid and e2.equationid=e.equationid AND " & locwhere & _
					 " order by e1.fieldname,e.order"
				Case "SCREENRULESXML"
					theSql = "select rule_logic from screenlevel_xwalktest where " & locwhere & ""
				Case "SCREENSETS"
					' Here locwhere is a table name, not a condition; the rows are the distinct
					' values of that table's screens column.
					theSql = "select distinct screens from " & locwhere & " order by screens"
				Case "SCREENSETVARIABLES"
					theSql = "select v.may_require_notes,m.edittype,m.fieldvalue,m.fielddata,m.vertfielddata," & _
						"v.notes,v.optional,m.fieldtitle,m.verttitle," & _
						"m.memotitle,m.fieldname," & _
						"v.screenname " & _
						"from screensets x, screenlevel_xwalktest s, views v, master m "
					theSql = theSql & "where x.screensetname=s.screensetname and "
					theSql = theSql & "v.screenname=s.screenname and "
					theSql = theSql & "v.fieldname = m.fieldname and "
					theSql = theSql & "s.multiple <> true and mreadonly <> true and v.readonly <> true and v.invisible <> true and m.edittype not in (4,21) "
					theSql = theSql & " and x.screensetname=? order by s.order, v.order"
					cmd.Parameters.AddWithValue("@screensetname", If(locwhere, ""))
				Case "SCREENSETVARIABLESMULTIPLE"
					theSql = "select v.may_require_notes,m.edittype,m.fieldvalue,m.fielddata,m.vertfielddata," & _
						"s.group_screenname,v.notes,v.optional,m.fieldtitle,m.verttitle," & _
						"m.memotitle,m.fieldname," & _
						"v.screenname " & _
						"from screensets x, screenlevel_xwalktest s, views v, master m "
					theSql = theSql & "where x.screensetname=s.screensetname and "
					theSql = theSql & "v.screenname=s.screenname and "
					theSql = theSql & "v.fieldname = m.fieldname and "
					theSql = theSql & "s.multiple = true and mreadonly <> true and v.readonly <> true and v.invisible <> true and m.edittype not in (4,21,39) "
					' The name SCNSETD also pulls in screensets whose names start with STEP and
					' the two OPTOON sets; ordering by screenset name first keeps each set's
					' screens together.
					If locwhere = "SCNSETD" Then
						theSql = theSql & " and (x.screensetname=? or x.screensetname LIKE 'STEP%' or x.screensetname = 'OPTOON1' or x.screensetname = 'OPTOON2') order by s.screensetname,s.order, v.order"
						cmd.Parameters.AddWithValue("@screensetname", If(locwhere, ""))
					Else
						theSql = theSql & " and x.screensetname=? order by s.order, v.order"
						cmd.Parameters.AddWithValue("@screensetname", If(locwhere, ""))
					End If
				Case "SCREENSETPCFILE"
					theSql = "select distinct pcfile from screensets x, screenlevel_xwalktest s, views v, master m "
					theSql = theSql & "where x.screensetname=s.screensetname and "
					theSql = theSql & "v.screenname=s.screenname and "
					theSql = theSql & "v.fieldname = m.fieldname and "
					theSql = theSql & "s.multiple <> true and "
					' The screenset name is added before the pcfile value to match the
					' placeholders' order; rows whose pcfile equals ModuleName are left out.
					theSql = theSql & "x.screensetname=? and pcfile <> ?"
					cmd.Parameters.AddWithValue("@screensetname", If(locwhere, ""))
					cmd.Parameters.AddWithValue("@pcfile", If(ModuleName, ""))
				Case "SCREENSETPCFILEALL"
					theSql = "select distinct pcfile from screensets x, screenlevel_xwalktest s, views v, master m "
					theSql = theSql & "where x.screensetname=s.screensetname and "
					theSql = theSql & "v.screenname=s.screenname and "
					theSql = theSql & "v.fieldname = m.fieldname and "
					' Same as SCREENSETPCFILE but without the multiple filter, so screens with
					' either multiple flag are included.
					theSql = theSql & "x.screensetname=? and pcfile <> ?"
					cmd.Parameters.AddWithValue("@screensetname", If(locwhere, ""))
					cmd.Parameters.AddWithValue("@pcfile", If(ModuleName, ""))

				Case "MASTER"
					theSql = "select * from master where " & locwhere & " order by fieldname"
				Case "MASTERORDERBYNUMB"
					theSql = "select * from master where " & locwhere & " order by fieldnumb"
				Case "SCREENS"
					' An empty locwhere drops the WHERE clause and returns every screenset.
					theSql = "SELECT * from SCREENSETS " & IIf(locwhere = "", "", " WHERE " & locwhere) & " ORDER BY SCREENSETS.ORDER"
				Case "SCREENSETLOGIC"
					theSql = "SELECT rule_logic from SCREENSETS WHERE " & locwhere & ""
				Case "SYSTEMINFO"
					theSql = "SELECT * from SYSTEM WHERE " & locwhere & ""
				Case "ALLWORKSHEETS"
					theSql = "select * from views, worksheets, master " & _
					  "where worksheets.name = views.screenname and views.fieldname = master.fieldname and " & locwhere & " order by views.order"
				Case "VIEWS"
					theSql = "select max(report_page_number)as max_page_num from views where " & locwhere & " "
				Case "CSVARS"
					theSql = "select v.fieldname, fieldtitle, verttitle, memotitle, title, has_met_not_met, has_summary, transfer_to_element" & _
						" from master m, views v " & _
						"where m.fieldname = v.fieldname and " & locwhere & _
						" order by v.order"
			End Select

			'Open a connection to the database
			cn.Open()
			' The text is assigned after the Select Case, and the parameter cases have already
			' added their values to cmd while building theSql.
			cmd.CommandText = theSql
			cmd.Connection = cn
			adr.SelectCommand = cmd

			'Fill the dataset based on the SQLSelectString
			adr.Fill(theDataSet, "BASE")
			'Close the database connection
			cn.Close()

			'Clean up our database objects
			cmd.Dispose()
			adr.Dispose()

			'Return the Dataset
			GetRecordSetsWithWhere = theDataSet
			' The function result already holds the DataSet, so clearing the local does not change
			' what the caller receives.
			theDataSet = Nothing
		Catch ex As Exception

			' The failing SQL is shown with the error. This path returns Nothing, and callers that
			' index Tables("BASE") directly then raise an error of their own.
			MsgBox("Error in GetRecordSetsWithWhere - the DataSet could not be loaded:" & ControlChars.CrLf & theSql & ControlChars.CrLf & ex.Message)

			'Close the database connection and clean up objects
			GetRecordSetsWithWhere = Nothing
			' theDataSet still holds the unreturned DataSet here, because it is only cleared after
			' a successful fill.
			theDataSet.Dispose()
			cn.Close()
			cmd.Dispose()
			adr.Dispose()

		End Try

	End Function

	''' <summary>
	''' Runs the SELECT text exactly as given, with no parameters. Values inside it are quoted by
	''' the caller, for example by doubling apostrophes in basModuleFormReport.
	''' </summary>
	Public Function OpenRecordset(ByVal locsql As String, ByVal locconnect As String) As DataSet

		Dim theDataSet As DataSet = New DataSet
		Dim cn As New OleDb.OleDbConnection(locconnect)
		Dim adr As New OleDb.OleDbDataAdapter
		Dim cmd As New OleDb.OleDbCommand

		Try
			'Open a connection to the database
			cn.Open()
			cmd.CommandText = locsql
			cmd.Connection = cn
			adr.SelectCommand = cmd

			'Fill the dataset based on the SQLSelectString
			adr.Fill(theDataSet, "BASE")
			'Close the database connection
			cn.Close()

			'Clean up our database objects
			cmd.Dispose()
			adr.Dispose()

			'Return the Dataset
			OpenRecordset = theDataSet
			theDataSet = Nothing
		Catch ex As Exception

			MsgBox("Error in OpenRecordset - the DataSet could not be loaded:" & ControlChars.CrLf & locsql & ControlChars.CrLf & ex.Message)

			'Close the database connection and clean up objects
			cn.Close()
			cmd.Dispose()
			adr.Dispose()

			' A failure returns Nothing, the same as the failure result of GetRecordSetsWithWhere.
			OpenRecordset = Nothing
			theDataSet.Dispose()
		End Try

	End Function

	''' <summary>
	''' Runs one statement that returns no rows. The affected row count goes into locrows and is not
	''' returned. A failure is shown in a message box and is not passed back, so the caller carries
	''' on as if the statement ran.
	''' </summary>
	Public Sub TransactionExecute(ByVal theconnect As String, ByVal theSQL As String)

		Dim locrows As Integer

		Dim cs As New OleDb.OleDbConnection(theconnect)
		Dim cmd As New OleDb.OleDbCommand
		On Error GoTo errhandl

		cmd.Connection = cs
		cmd.CommandText = theSQL
		cmd.Connection.Open()
		locrows = cmd.ExecuteNonQuery
		cs.Close()
		cmd.Dispose()
		Exit Sub

' The handler closes the connection and disposes the command, then the Sub ends normally.
errhandl:
		MsgBox("Could not save data " + theSQL + ControlChars.CrLf & "Error:  " & Err.Description & ControlChars.CrLf & _
					"Error number: " & Trim(Str(Err.Number)))
		cs.Close()
		cmd.Dispose()
	End Sub

	''' <summary>
	''' Same steps as TransactionExecute but with no message box. The result is True on success, or
	''' False on failure with Errnum set; Errnum is left unchanged on success.
	''' </summary>
	Public Function MultiUserTransactionExecute(ByVal theconnect As String, ByVal theSQL As String, ByRef Errnum As Integer) As Boolean

		Dim locrows As Integer

		Dim cs As New OleDb.OleDbConnection(theconnect)
		Dim cmd As New OleDb.OleDbCommand
		On Error GoTo errhandl

		cmd.Connection = cs
		cmd.CommandText = theSQL
		cmd.Connection.Open()
		locrows = cmd.ExecuteNonQuery
		cs.Close()
		cmd.Dispose()
		Return True

errhandl:

		' Only the number is passed back. The error description is not returned.
		Errnum = Err.Number

		cs.Close()
		cmd.Dispose()
		Return False

	End Function

End Module
