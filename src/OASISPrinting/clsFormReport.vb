Option Explicit On

Public Class clsFormReport
	Public AssessID As String
	Public ScreenID As String
	Public IsBold As Boolean
	Public IsTitle As Boolean
	Public IsSubtitle As Boolean
	Public VariableText As String
	Public VariableValue As String
	Public VarType As String ' 'M' is Memo, 'N' is Numeric
End Class
