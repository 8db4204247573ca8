' Stands in for ActiveReports 3's Excel export: writes a BIFF8 .xls with NPOI (HSSF), one sheet per page,
' one row per line of the page, the items in columns ordered by their positions, bold kept.
Imports NPOI.HSSF.UserModel
Imports NPOI.SS.UserModel

Namespace Export.Xls
    Public Class XlsExport
        ''' <summary>
        ''' Tweak is never read in this stub, so it has no effect on the sheet, unlike
        ''' ActiveReports, where it adjusts the spacing of the exported cells.
        ''' </summary>
        Public Property Tweak As Integer

        Public Sub Export(ByVal document As Global.DataDynamics.ActiveReports.Document.Document, ByVal filePath As String)
            Dim book As New HSSFWorkbook
            Dim boldStyle As ICellStyle = book.CreateCellStyle()
            Dim boldFont As IFont = book.CreateFont()
            boldFont.IsBold = True
            boldStyle.SetFont(boldFont)
            For n As Integer = 0 To document.Pages.Count - 1
                Dim p = document.Pages(n)
                Dim sheet As ISheet = book.CreateSheet("Page " & (n + 1))
                Dim columns As List(Of Single) = p.Items.Select(Function(i) i.X).Distinct().OrderBy(Function(x) x).ToList()
                Dim widths(columns.Count) As Integer
                Dim r As Integer = 0
                For Each line In p.Lines()
                    Dim row As IRow = sheet.CreateRow(r)
                    For Each t In line
                        Dim c As Integer = columns.IndexOf(t.X)
                        Dim cell As ICell = row.CreateCell(c)
                        cell.SetCellValue(t.Text)
                        If t.Bold Then cell.CellStyle = boldStyle
                        widths(c) = Math.Max(widths(c), t.Text.Length)
                    Next
                    r += 1
                Next
                For c As Integer = 0 To columns.Count - 1
                    sheet.SetColumnWidth(c, Math.Min(255, widths(c) + 2) * 256)
                Next
            Next
            Using fs As New IO.FileStream(filePath, IO.FileMode.Create)
                book.Write(fs)
            End Using
        End Sub
    End Class
End Namespace
