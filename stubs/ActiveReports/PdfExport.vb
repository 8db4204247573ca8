' Stands in for ActiveReports 3's PDF export: writes the Document's pages to a PDF file with PDFsharp.
' Where the platform has no Arial (Linux), the fonts PDFsharp ships (Segoe WP) are embedded instead.
Imports PdfSharp.Drawing
Imports PdfSharp.Fonts
Imports PdfSharp.Pdf

Namespace Export.Pdf
    Public Class PdfExport
        Public Sub Export(ByVal document As Global.DataDynamics.ActiveReports.Document.Document, ByVal filePath As String)
            If GlobalFontSettings.FallbackFontResolver Is Nothing Then GlobalFontSettings.FallbackFontResolver = New ShippedFonts
            Dim size As Double = Global.DataDynamics.ActiveReports.Document.Page.FontSize
            Dim regular As New XFont(Global.DataDynamics.ActiveReports.Document.Page.FontName, size, XFontStyleEx.Regular)
            Dim bold As New XFont(Global.DataDynamics.ActiveReports.Document.Page.FontName, size, XFontStyleEx.Bold)
            Using pdf As New PdfDocument
                pdf.Info.Title = document.Name
                For Each p In document.Pages
                    Dim page As PdfPage = pdf.AddPage()
                    page.Width = XUnit.FromPoint(p.Width)
                    page.Height = XUnit.FromPoint(p.Height)
                    Using g As XGraphics = XGraphics.FromPdfPage(page)
                        For Each t In p.Items
                            g.DrawString(t.Text, If(t.Bold, bold, regular), XBrushes.Black, t.X, t.Y, XStringFormats.TopLeft)
                        Next
                    End Using
                Next
                pdf.Save(filePath)
            End Using
        End Sub

        Private Class ShippedFonts
            Implements IFontResolver

            ''' <summary>
            ''' Any family resolves to a Segoe WP face, bold or not, and italic is ignored;
            ''' ActiveReports renders with the report's own fonts instead.
            ''' </summary>
            Public Function ResolveTypeface(ByVal familyName As String, ByVal isBold As Boolean, ByVal isItalic As Boolean) As FontResolverInfo Implements IFontResolver.ResolveTypeface
                Return New FontResolverInfo(If(isBold, "SegoeWPBold", "SegoeWP"))
            End Function

            Public Function GetFont(ByVal faceName As String) As Byte() Implements IFontResolver.GetFont
                Return If(faceName = "SegoeWPBold", PdfSharp.WPFonts.FontDataHelper.SegoeWPBold, PdfSharp.WPFonts.FontDataHelper.SegoeWP)
            End Function
        End Class
    End Class
End Namespace
