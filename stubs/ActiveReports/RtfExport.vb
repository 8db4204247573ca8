' Stands in for ActiveReports 3's RTF export: one paragraph per line of a page, the page's items placed on
' tab stops at their positions, bold kept, a page break between pages. The pages hold no shapes.
Namespace Export.Rtf
    Public Class RtfExport
        ''' <summary>
        ''' This value is only stored: the export writes text alone whatever it is set to, while
        ''' ActiveReports uses it to decide whether shapes are exported.
        ''' </summary>
        Public Property EnableShapes As Boolean

        Public Sub Export(ByVal document As Global.DataDynamics.ActiveReports.Document.Document, ByVal filePath As String)
            Dim rtf As New System.Text.StringBuilder("{\rtf1\ansi\deff0{\fonttbl{\f0\fswiss Arial;}}\paperw12240\paperh15840\margl720\margr720\margt720\margb720")
            rtf.Append("\fs" & CInt(Global.DataDynamics.ActiveReports.Document.Page.FontSize * 2)).AppendLine()
            For n As Integer = 0 To document.Pages.Count - 1
                If n > 0 Then rtf.AppendLine("\page")
                Dim p = document.Pages(n)
                Dim left As Single = If(p.Items.Count = 0, 0, p.Items.Min(Function(i) i.X))
                For Each line In p.Lines()
                    rtf.Append("\pard")
                    For Each t In line
                        If t.X > left Then rtf.Append("\tx" & CInt((t.X - left) * 20))
                    Next
                    For Each t In line
                        rtf.Append(If(t.X > left, "\tab ", " ")).Append(If(t.Bold, "{\b ", "{")).Append(Escape(t.Text)).Append("}")
                    Next
                    rtf.AppendLine("\par")
                Next
            Next
            rtf.Append("}")
            IO.File.WriteAllText(filePath, rtf.ToString(), System.Text.Encoding.ASCII)
        End Sub

        Private Shared Function Escape(ByVal s As String) As String
            Dim sb As New System.Text.StringBuilder
            For Each c As Char In s
                Select Case c
                    Case "\"c, "{"c, "}"c
                        sb.Append("\"c).Append(c)
                    Case ChrW(32) To ChrW(126)
                        sb.Append(c)
                    Case Else
                        sb.Append("\u" & CShort(AscW(c)) & "?")
                End Select
            Next
            Return sb.ToString()
        End Function
    End Class
End Namespace
