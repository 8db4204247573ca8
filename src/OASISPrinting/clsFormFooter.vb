Option Explicit On

''' <summary>
''' Plain data holder; each string field is Nothing until assigned.
''' </summary>
Public Class clsFormFooter
	Public AcyName As String
	Public AcyMdcrProv As String
End Class
