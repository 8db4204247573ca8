''' <summary>
''' Turns one fixed-width OASIS export record into a printed report. PrintOASISReport reads the
''' patient ID, spec version, correction number and assessment reason from fixed character
''' positions. It then points the dictionary connection at that version's database through
''' SwitchDictionary, picks a screen-set code and hands everything to frmOASISReportScreens. The
''' module-level connections, report settings and Cust values are shared state that a caller such as
''' clsOASISPrint must set before each print. QualifyPath and CenterForm are also used by the viewer
''' form.
''' </summary>
Module basOASISPrint
	Public ModuleName As String = "HHA" 'used by Sql functions and DateUtilities functions

	Public ModuleDataConn As String 'connection string for target MDB, used in Sql functions
	Public ModuleDictConn As String 'connection string for dictionary, used in Sql functions
	Public ModuleICD9Conn As String = Nothing 'connection string for icd9 abbrev lookup table (Optional)

	Public ReportPath As String 'used in this module
	Public Is508 As Boolean 'used in this module

	Public CustEffDate As String = Nothing ' for printing: Effective Date
	Public CustClaimKey As String = Nothing ' for printing & signing: patients claim key
	Public CustAgencyID As String = Nothing
	Public CustAgencyName As String = Nothing

	Public CurrentCorrNum As String 'used in this module

	''' <summary>
	''' When Nothing or empty, SwitchDictionary looks for the dictionary databases in the program's
	''' startup folder instead.
	''' </summary>
	Public CustDictPath As String = Nothing

	Public Function PrintOASISReport(ByVal locExportString As String) As Boolean

		'Set up the arguments form is going to need
		Dim OLocAgencyId As String
		Dim OLocAgencyName As String
		Dim OPatientId As String
		Dim locSpecVer As String
		Dim locEffDate As String
		Dim locClaimKey As String

		' Comparing a string to Nothing is also true for an empty string, so an empty agency ID or
		' name is passed on as Nothing.
		OLocAgencyId = IIf(CustAgencyID = Nothing, Nothing, CustAgencyID)
		OLocAgencyName = IIf(CustAgencyName = Nothing, Nothing, CustAgencyName)

		OPatientId = Trim(Mid(locExportString, 157, 20))

		Dim locAsmtReason As String
		Dim CorrSpec As String = Nothing
		locAsmtReason = Trim(Mid(locExportString, 310, 2))
		CurrentCorrNum = Trim(Mid(locExportString, 3, 2))

		locSpecVer = Trim(Mid(locExportString, 35, 5))
		locEffDate = IIf(CustEffDate = Nothing, Nothing, CustEffDate)
		locClaimKey = IIf(CustClaimKey = Nothing, Nothing, CustClaimKey)
		' This replaces ModuleDictConn with the database for the record's spec version, so a
		' dictionary connection set by the caller is kept only when the version is unsupported.
		SwitchDictionary(locSpecVer, False)

		' Any correction number other than 00, 99 or blank picks a correction screen set. For
		' example, "01" with reason "04" gives HHASS00M, while "00" with the same reason gives
		' HHASS00B. A reason code not listed leaves CorrSpec as Nothing.
		If CurrentCorrNum <> "00" And CurrentCorrNum <> "99" And CurrentCorrNum <> Nothing Then
			Select Case locAsmtReason
				Case "01", "02"
					CorrSpec = "HHASS00K"
				Case "03"
					CorrSpec = "HHASS00L"
				Case "04", "05"
					CorrSpec = "HHASS00M"
				Case "06", "07"
					CorrSpec = "HHASS00P"
				Case "08"
					CorrSpec = "HHASS00Q"
				Case "09"
					CorrSpec = "HHASS00N"
				Case "10"
					CorrSpec = "HHASS00O"
			End Select
		Else
			Select Case locAsmtReason
				Case "01", "02", "03"
					CorrSpec = "HHASS00A"
				Case "04", "05"
					CorrSpec = "HHASS00B"
				Case "06", "07"
					CorrSpec = "HHASS00E"
				Case "08"
					CorrSpec = "HHASS00F"
				Case "09"
					CorrSpec = "HHASS00C"
				Case "10"
					CorrSpec = "HHASS00D"
			End Select
		End If

		Dim ReportForm As New frmOASISReportScreens
		ReportForm.LoadForm(CorrSpec, locExportString, OLocAgencyName, _
							OLocAgencyId, OPatientId, _
							locSpecVer, locEffDate, locClaimKey)
		ReportForm = Nothing
		PrintOASISReport = True

	End Function

	Public Sub SwitchDictionary(ByVal locSpecVer As String, ByVal IncludeHeaderFooter As Boolean)
		' Is there a custom dictionary path
		Dim ActivePath As String
		ActivePath = IIf(CustDictPath = Nothing, QualifyPath(Application.StartupPath), QualifyPath(CustDictPath))

		Select Case locSpecVer
			Case "02.00" 'hh2
				ModuleDictConn = "Provider=Microsoft.Jet.OLEDB.4.0;User ID=Admin;Data Source=" & ActivePath & "hhadict.mdb"
			Case "01.60" '160
				ModuleDictConn = "Provider=Microsoft.Jet.OLEDB.4.0;User ID=Admin;Data Source=" & ActivePath & "160dict.mdb"
			Case "01.50" '150
				ModuleDictConn = "Provider=Microsoft.Jet.OLEDB.4.0;User ID=Admin;Data Source=" & ActivePath & "150dict.mdb"
			Case "01.40" '140
				ModuleDictConn = "Provider=Microsoft.Jet.OLEDB.4.0;User ID=Admin;Data Source=" & ActivePath & "140dict.mdb"
			Case "01.30" '130
				ModuleDictConn = "Provider=Microsoft.Jet.OLEDB.4.0;User ID=Admin;Data Source=" & ActivePath & "130dict.mdb"
			Case "01.20" '120
				ModuleDictConn = "Provider=Microsoft.Jet.OLEDB.4.0;User ID=Admin;Data Source=" & ActivePath & "120dict.mdb"
			Case "01.10" '110
				ModuleDictConn = "Provider=Microsoft.Jet.OLEDB.4.0;User ID=Admin;Data Source=" & ActivePath & "120dict.mdb"
			Case "1.04" '104
				ModuleDictConn = "Provider=Microsoft.Jet.OLEDB.4.0;User ID=Admin;Data Source=" & ActivePath & "104dict.mdb"
			Case Else
				MsgBox("Unsupported dictionary version")
		End Select
	End Sub

	Public Function QualifyPath(ByVal cDir As String) As String
		On Error GoTo C_ERR
		' Adds a backslash only when it is missing, so "C:\Reports" becomes "C:\Reports\". An
		' empty path makes Mid's start position 0, which raises an error, so the result is then
		' Nothing.
		QualifyPath = cDir & IIf(Mid(cDir, Len(cDir), 1) = "\", "", "\")
		Exit Function
C_ERR:
		QualifyPath = Nothing
	End Function

	Public Sub CenterForm(ByRef X As Form)
		On Error Resume Next
		Cursor.Current = Cursors.WaitCursor

		' Centers on the primary screen, and the Double results are rounded on assignment. For
		' example, a 1920-wide screen and an 801-wide form give (1920-801)/2 = 559.5, which is set
		' as 560.
		X.Top = (System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height / 2) - (X.Height / 2)
		X.Left = (System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width - X.Width) / 2

		Cursor.Current = Cursors.Default
	End Sub

	Public Function CountFor(ByVal locstr As String, ByVal srchfor As String) As Integer
		On Error GoTo ErrHandl
		Dim i As Integer
		Dim cntr As Integer
		Dim arr As String
		cntr = 0
		' Nothing and an empty string both compare equal to Nothing here, so either one returns 0.
		If locstr = Nothing Or srchfor = Nothing Then
			Exit Function
		End If
		For i = 1 To Len(locstr)
			arr = Mid(locstr, i, 1)
			If arr = srchfor Then cntr = cntr + 1
		Next i
		Return cntr
ErrHandl:
		Return 0
	End Function


	''' <summary>
	''' Returns the field at zero-based index locnumb between matchchar delimiters, but only a field
	''' that is followed by a delimiter. For "A|B|C", index 1 gives "B", while index 2 gives Nothing
	''' because C has no trailing "|".
	''' </summary>
	Public Function ParseChar(ByVal LOCPARS As String, ByVal locnumb As Integer, _
								ByVal matchchar As String) As String

		Dim locmem As String
		Dim locarr As String
		Dim x As Integer
		Dim cntr As Integer

		ParseChar = Nothing

		On Error GoTo EH

		If Len(Trim(LOCPARS)) <= 0 Then
			Exit Function
		End If

		cntr = 0
		locmem = Nothing

		For x = 1 To Len(Trim(LOCPARS))

			locarr = Mid(Trim(LOCPARS), x, 1)

			If locarr = matchchar Then
				cntr = cntr + 1
				If cntr = (locnumb + 1) Then
					Return locmem
				Else
					locmem = Nothing
				End If
			Else
				locmem = locmem & locarr
			End If

		Next x
		Return Nothing

EH:
		Return Nothing
	End Function
End Module
