Option Explicit On

' The OASIS form report: the header's patient and assessment fields and the footer's agency on every page,
' between them the report lines in order (screen headings bold), and "Page n of m".
Public Class ar3FormReport
    Inherits DataDynamics.ActiveReports.ReportBase

    Private Const Margin As Single = 36
    Private Const LineHeight As Single = 12
    Private Const TextWidth As Integer = 70     ' characters in the text column
    Private Const ValueX As Single = 430
    Private Const ValueWidth As Integer = 28   ' characters in the value column

    Private pubTitle As String
    Private pubLines As Collection
    Private pubHeader As clsFormHeader
    Private pubFooter As clsFormFooter

    Public Sub LoadReportData(ByVal title As String, ByVal lines As Collection, ByVal header As Collection, ByVal footer As Collection)
        pubTitle = title
        Document.Name = title
        pubLines = lines
        pubHeader = If(header Is Nothing OrElse header.Count = 0, New clsFormHeader, header(1))
        pubFooter = If(footer Is Nothing OrElse footer.Count = 0, New clsFormFooter, footer(1))
    End Sub

    Protected Overrides Sub LayOut()
        Dim y As Single
        Dim line As clsFormReport
        Dim page As DataDynamics.ActiveReports.Document.Page = NewPage(y)
        Dim bottom As Single = page.Height - Margin - 3 * LineHeight

        If pubLines IsNot Nothing Then
            For Each line In pubLines
                If line.VarType = "S" Then
                    ' A heading starts a new page when it would not have a line under it.
                    If y + 3 * LineHeight > bottom Then page = NewPage(y)
                    y = y + LineHeight / 2
                    page.AddText(Margin, y, line.VariableText, True)
                    y = y + LineHeight
                Else
                    Dim texts As List(Of String) = Wrap(line.VariableText, TextWidth)
                    Dim values As List(Of String) = Wrap(line.VariableValue, ValueWidth)
                    Dim rows As Integer = Math.Max(texts.Count, values.Count)
                    If y + rows * LineHeight > bottom Then page = NewPage(y)
                    ' Choices of a checklist or radio group ("T") sit under their group title.
                    Dim x As Single = IIf(line.VarType = "T", Margin + 24, Margin + 12)
                    For i As Integer = 0 To rows - 1
                        If y + LineHeight > bottom Then page = NewPage(y) ' only a line longer than a page
                        If i < texts.Count AndAlso texts(i) <> "" Then page.AddText(x, y, texts(i), line.IsBold)
                        If i < values.Count AndAlso values(i) <> "" Then page.AddText(ValueX, y, values(i), line.IsBold)
                        y = y + LineHeight
                    Next
                End If
            Next
        End If

        Dim count As Integer = Document.Pages.Count
        For n As Integer = 1 To count
            page = Document.Pages(n - 1)
            y = page.Height - Margin - LineHeight * 2
            page.AddText(Margin, y, "Agency:")
            page.AddText(Margin + 110, y, pubFooter.AcyName)
            page.AddText(Margin, y + LineHeight, "Medicare Provider #:")
            page.AddText(Margin + 110, y + LineHeight, pubFooter.AcyMdcrProv)
            page.AddText(page.Width - Margin - 60, y + LineHeight, "Page " & n & " of " & count)
        Next
    End Sub

    ' Adds a page with the title and the header fields; y comes back as the first body line.
    Private Function NewPage(ByRef y As Single) As DataDynamics.ActiveReports.Document.Page
        Dim page As DataDynamics.ActiveReports.Document.Page = AddPage()
        Dim fields(,) As String = { _
            {"Last Name:", pubHeader.LastName, "First Name:", pubHeader.FirstName, "SSN:", pubHeader.SSN}, _
            {"Patient ID:", pubHeader.PatientID, "SOC Date:", pubHeader.SOCDate, "M0090 Date:", pubHeader.M0090Date}, _
            {"Effective Date:", pubHeader.EffDate, "HIPPS Code:", pubHeader.HIPPS, "HIPPS Version:", pubHeader.HIPPSVer}, _
            {"Correction #:", pubHeader.AsmtCorrNum, "Claim Key:", pubHeader.HIPPSClaimKey, "", ""}}
        y = Margin
        page.AddText(Margin, y, pubTitle, True)
        y = y + LineHeight * 1.5
        For r As Integer = 0 To 3
            For c As Integer = 0 To 2
                If fields(r, c * 2) <> "" Then
                    page.AddText(Margin + c * 180, y, fields(r, c * 2))
                    page.AddText(Margin + c * 180 + 90, y, fields(r, c * 2 + 1))
                End If
            Next
            y = y + LineHeight
        Next
        y = y + LineHeight
        Return page
    End Function

    ' Splits s at spaces into lines of at most width characters; a longer word is cut.
    Private Shared Function Wrap(ByVal s As String, ByVal width As Integer) As List(Of String)
        Dim result As New List(Of String)
        Dim rest As String = Trim(s & "")
        Do While Len(rest) > width
            Dim cut As Integer = InStrRev(rest, " ", width + 1)
            If cut < 2 Then
                result.Add(Left(rest, width))
                rest = LTrim(Mid(rest, width + 1))
            Else
                result.Add(RTrim(Left(rest, cut - 1)))
                rest = LTrim(Mid(rest, cut + 1))
            End If
        Loop
        If rest <> "" Then result.Add(rest)
        Return result
    End Function
End Class
