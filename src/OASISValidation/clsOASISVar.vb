Option Explicit On

''' <summary>
''' One field of an assessment record, as Build_OASIS_Vars reads it from the dictionary and
''' Build_OASIS_Rset_Data_From_String fills it from the record.
''' </summary>
Public Class clsOASISVar
	Public ExportOrder As Integer
	Public StartPos As Integer
	Public EndPos As Integer
	Public Length As Integer
	Public LogicalOrder As Double
	Public Location As String
	Public Form_Desc As String
	Public HHAlen As Integer
	Public Range As String
	Public Fld_Type As String
	Public Tag As String
	Public FieldTitle As String
	Public FieldValue As String
	Public Fieldname As String
	Public EnforceBlank As Boolean
	Public IsOptional As Boolean
	Public SkipOnRFA As String
	Public ChecklistCnt As Integer
	Public EditType As Integer
	Public PCFile As String
	Public Data As String
	Public SkipMe As String
End Class
