Option Explicit On

''' <summary>
''' One item of the header (A1) or trailer (Z1) record layout.
''' </summary>
Public Class clsHeaderTrailer
	Public Location As String
	Public HHAlen As Integer
	Public start_pos As Integer
	Public End_pos As Integer
End Class
