Option Explicit On

Public Class clsFormReportArgs
	Public ExportString As String
	Public AgencyName As String
	Public AgencyMdcrProvId As String
	Public PatientId As String
	''' <summary>
	''' Declared without bounds, so the array is Nothing until a caller assigns one.
	''' </summary>
	Public ScreenArr() As String
	''' <summary>
	''' Flags default to False when unset.
	''' </summary>
	Public DoAgency As Boolean
	Public DoPatient As Boolean
	Public DoSystem As Boolean
	Public ScreensetName As String
	Public CorrNum As String
	Public SpecTable As String
	Public AsmtSpec As String
End Class
