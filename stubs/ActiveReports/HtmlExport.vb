' Stands in for ActiveReports 3's HTML export: writes each page of the Document as a box of absolutely
' placed text, so the file looks like the printed pages.
Imports System.Net

Namespace Export.Html
    Public Class HtmlExport
        Public Sub Export(ByVal document As Global.DataDynamics.ActiveReports.Document.Document, ByVal filePath As String)
            Using w As New IO.StreamWriter(filePath, False, New System.Text.UTF8Encoding(False))
                w.WriteLine("<!DOCTYPE html>")
                w.WriteLine("<html><head><meta charset=""utf-8""><title>" & WebUtility.HtmlEncode(document.Name) & "</title></head>")
                w.WriteLine("<body style=""background:#808080"">")
                For Each p In document.Pages
                    w.WriteLine(String.Format("<div style=""position:relative;width:{0}pt;height:{1}pt;margin:12pt auto;background:#fff;font-family:Arial,sans-serif;font-size:{2}pt"">",
                                              p.Width, p.Height, Global.DataDynamics.ActiveReports.Document.Page.FontSize))
                    For Each t In p.Items
                        w.WriteLine(String.Format("<div style=""position:absolute;left:{0}pt;top:{1}pt;white-space:pre{2}"">{3}</div>",
                                                  t.X, t.Y, If(t.Bold, ";font-weight:bold", ""), WebUtility.HtmlEncode(t.Text)))
                    Next
                    w.WriteLine("</div>")
                Next
                w.WriteLine("</body></html>")
            End Using
        End Sub
    End Class
End Namespace
