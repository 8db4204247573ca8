' Stands in for ActiveReports 3's text export: each line of a page as plain text, the items padded to columns
' from their positions, a form feed between pages, written in the given Encoding.
Namespace Export.Text
    Public Class TextExport
        Private Const PointsPerColumn As Single = 5
        Public Property Encoding As System.Text.Encoding = System.Text.Encoding.UTF8

        Public Sub Export(ByVal document As Global.DataDynamics.ActiveReports.Document.Document, ByVal filePath As String)
            Using w As New IO.StreamWriter(filePath, False, Encoding)
                For n As Integer = 0 To document.Pages.Count - 1
                    If n > 0 Then w.Write(vbFormFeed)
                    Dim p = document.Pages(n)
                    Dim left As Single = If(p.Items.Count = 0, 0, p.Items.Min(Function(i) i.X))
                    For Each line In p.Lines()
                        Dim s As String = ""
                        For Each t In line
                            Dim col As Integer = CInt((t.X - left) / PointsPerColumn)
                            s = If(s = "", Space(col), s.PadRight(Math.Max(col, s.Length + 1))) & t.Text
                        Next
                        w.WriteLine(s)
                    Next
                Next
            End Using
        End Sub
    End Class
End Namespace
