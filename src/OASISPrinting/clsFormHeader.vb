Option Explicit On

''' <summary>
''' Fields start as Nothing until set.
''' </summary>
Public Class clsFormHeader
	Public LastName As String
	Public FirstName As String
	Public SSN As String
	Public PatientID As String
	''' <summary>
	''' Dates are held as plain strings; nothing here parses or checks them.
	''' </summary>
	Public SOCDate As String
	Public M0090Date As String
	Public EffDate As String
	Public HIPPS As String
	Public HIPPSVer As String
	Public HIPPSClaimKey As String
	Public AsmtCorrNum As String
End Class
