''' <summary>
''' Entry point for outside callers. Each Generate method copies its arguments and the four public
''' Cust fields into basOASISPrint's shared module variables, then prints through PrintOASISReport
''' and returns its result. The Cust fields must therefore be set on the instance before a Generate
''' method is called.
''' </summary>
Public Class clsOASISPrint

	Public Function GenerateOASISReport(ByVal iExportDataString As String, ByVal iModuleDataConn As String, ByVal iModuleDictConn As String, ByVal iIs508 As Boolean, ByVal iReportPath As String) As Boolean
		ModuleDataConn = iModuleDataConn
		' PrintOASISReport replaces this value whenever the record's spec version is supported.
		ModuleDictConn = iModuleDictConn
		ReportPath = iReportPath
		Is508 = iIs508

		CustEffDate = iCustEffDate
		CustClaimKey = iCustClaimKey
		CustAgencyName = iCustAgencyName
		CustAgencyID = iCustAgencyID

		GenerateOASISReport = PrintOASISReport(iExportDataString)
	End Function

	Public Function GenerateOASISReportWithICD9Abbrev(ByVal iExportDataString As String, ByVal iModuleDataConn As String, ByVal iModuleDictConn As String, ByVal iIs508 As Boolean, ByVal iReportPath As String, ByVal iModuleICD9Conn As String) As Boolean
		ModuleDataConn = iModuleDataConn
		ModuleDictConn = iModuleDictConn
		' Only this method sets ModuleICD9Conn, so the plain method leaves whatever value an
		' earlier call stored.
		ModuleICD9Conn = iModuleICD9Conn
		ReportPath = iReportPath
		Is508 = iIs508

		CustEffDate = iCustEffDate
		CustClaimKey = iCustClaimKey
		CustAgencyName = iCustAgencyName
		CustAgencyID = iCustAgencyID

		GenerateOASISReportWithICD9Abbrev = PrintOASISReport(iExportDataString)
	End Function

	Public iCustEffDate As String			' for printing: Effective Date
	Public iCustClaimKey As String		' for printing & signing: patients claim key
	Public iCustAgencyName As String
	Public iCustAgencyID As String

	Public Sub New()
		iCustEffDate = Nothing			' for printing: Effective Date
		iCustClaimKey = Nothing		' for printing & signing: patients claim key
		iCustAgencyName = Nothing
		iCustAgencyID = Nothing
	End Sub

End Class
