Option Explicit On

''' <summary>
''' One finding of a check, as Build_Error_Collection adds it.
''' </summary>
Public Class clsOASISError
	Public errorstring As String
	Public errorvarname As String
	Public errortype As String
End Class
