' Shows a form report in a viewer window and lets the user save it as PDF, HTML, RTF, text or
' Excel, or print it. RunModuleFormReport must run first: it stores the report and the report
' kind, builds a default PDF path from a timestamp, and then either shows this form or, when Is508
' is set, asks for a path through frmSpeakPath, exports the PDF straight away and closes. The menu
' handlers all read the shared fields pubFormRpt, pubRptType and pubdatafile. Each export handler
' suggests the default path with its extension swapped, checks the name the user picks, then calls
' its own exporter.
Option Strict Off
Option Explicit On


Public Class frmAR3Viewer

    Private PubAppPath As String
    ''' <summary>
    ''' Default PDF path built in RunModuleFormReport. The other export handlers swap its ".pdf"
    ''' ending to get their suggested file names.
    ''' </summary>
    Private pubdatafile As String
    ''' <summary>
    ''' Only "FORM" is acted on. Until RunModuleFormReport sets it, every Select Case below matches
    ''' nothing, so export and print do nothing.
    ''' </summary>
    Private pubRptType As String
    Private pubFormRpt As ar3FormReport

    Public Sub RunModuleFormReport(ByVal rpt As ar3FormReport, ByVal AppPath As String, ByVal HelpFile As String, ByVal landscape As Boolean, ByVal title As String)
        Dim bReaderOpen As Boolean
        pubFormRpt = rpt
        pubRptType = "FORM"

        ' Only steps after this line are covered. On any error control jumps to err_rpt, but
        ' pubFormRpt and pubRptType are already set.
        On Error GoTo err_rpt
        PubAppPath = AppPath

        Me.Text = title

        ' The viewer gets the report's document before rpt.Run() fills it with pages.
        Viewer1.Document = rpt.Document

        rpt.Run()

        Dim datafilename As String
        Dim datafile As String
        ' Slashes, spaces and colons are replaced so the culture-formatted timestamp is legal in a
        ' file name. For example, a time part such as 14:07:09 becomes 14-07-09, and the space
        ' before it becomes an underscore.
        datafilename = "hha_form_report_" & Replace(Replace(Replace(Now.ToString("G"), "/", "-"), " ", "_"), ":", "-")

        ' A blank or unset ReportPath puts the file in the application's startup folder. Otherwise
        ' the file name is appended straight to QualifyPath's result.
        If Trim(ReportPath & vbNullString) = vbNullString Then
            datafile = Windows.Forms.Application.StartupPath & "\" & datafilename & ".pdf"
        Else
            datafile = QualifyPath(ReportPath) & datafilename & ".pdf"
        End If
        pubdatafile = datafile

        ' In this branch the viewer is never shown, and the form closes whether or not the export
        ' ran.
        If Is508 Then
            'load a new form to allow the user to type/paste the filename
            Dim objForm As New frmSpeakPath
            ' bReaderOpen starts False and decides below whether the PDF is written.
            objForm.LoadMe(bReaderOpen, datafile)
            objForm.Dispose()

            'don't export the report if the reader is open
            If bReaderOpen = False Then
                PdfExport1.Export(rpt.Document, datafile)
            End If

            Me.Close()
        Else
            ' Normal path: the form stays open so the menu handlers can export or print the report
            ' already run.
            CenterForm(Me)
            Me.Show()
        End If
        Exit Sub

err_rpt:
        ' Reports the error and returns without showing the form.
        MsgBox("Error in RunModuleFormReport:  " & Err.Description)

    End Sub

    Private Sub PDFToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PDFToolStripMenuItem.Click
        Dim datafile As String

        ' Suggests the timestamped default. The user may pick any folder or name.
        SaveFileDialog1.FileName = pubdatafile
        SaveFileDialog1.Filter = "PDF files (*.pdf)|*.pdf|All files (*.*)|*.*"

        Dim dialogResult As DialogResult = SaveFileDialog1.ShowDialog

        If dialogResult = Windows.Forms.DialogResult.OK Then
            datafile = SaveFileDialog1.FileName

            ' Guards against a blank name before the extension and folder checks.
            If Trim(datafile) = vbNullString Then
                MsgBox("You must enter a file name (and path if applicable) to save the report as.")
                Exit Sub
            End If

            ' The upper-cased name only has to contain ".PDF" somewhere, so report.pdf and
            ' REPORT.PDF both pass.
            If InStr(UCase(datafile), ".PDF") = 0 Then
                MsgBox("You can only save the file in PDF format.  The file must have an extension of PDF.")
                Exit Sub
            End If

            ' Export is refused unless the chosen file's parent folder already exists. No folder
            ' is created here.
            If Not My.Computer.FileSystem.DirectoryExists(IO.Path.GetDirectoryName(datafile)) Then
                MsgBox("The directory entered does not exist.  Enter a directory that exists.")
                Exit Sub
            End If

            ' Only a form report can be exported. Any other kind falls through silently.
            Select Case pubRptType
                Case "FORM"
                    PdfExport1.Export(pubFormRpt.Document, datafile)
            End Select


        End If
    End Sub

    Private Sub HTMLToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HTMLToolStripMenuItem.Click
        Dim datafile As String

        ' Replace is case-sensitive. pubdatafile always ends in a lowercase ".pdf" built above, so
        ' the swap to ".htm" works.
        SaveFileDialog1.FileName = Replace(pubdatafile, ".pdf", ".htm")
        SaveFileDialog1.Filter = "HTML files (*.htm)|*.htm|All files (*.*)|*.*"

        Dim dialogResult As DialogResult = SaveFileDialog1.ShowDialog

        If dialogResult = Windows.Forms.DialogResult.OK Then
            datafile = SaveFileDialog1.FileName

            If Trim(datafile) = vbNullString Then
                MsgBox("You must enter a file name (and path if applicable) to save the report as.")
                Exit Sub
            End If

            ' Because this is a substring test, ".HTM" also matches names ending in .html.
            If InStr(UCase(datafile), ".HTM") = 0 Then
                MsgBox("You can only save the file in HTML format.  The file must have an extension of HTM or HTML.")
                Exit Sub
            End If

            If Not My.Computer.FileSystem.DirectoryExists(IO.Path.GetDirectoryName(datafile)) Then
                MsgBox("The directory entered does not exist.  Enter a directory that exists.")
                Exit Sub
            End If

            Select Case pubRptType
                Case "FORM"
                    ' Exports the same document object the viewer displays.
                    HtmlExport1.Export(pubFormRpt.Document, datafile)
            End Select


        End If
    End Sub

    Private Sub RTFToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RTFToolStripMenuItem.Click
        Dim datafile As String

        ' Same pattern as the PDF handler, with ".rtf" as the suggested extension.
        SaveFileDialog1.FileName = Replace(pubdatafile, ".pdf", ".rtf")
        SaveFileDialog1.Filter = "Rich Text Format files (*.rtf)|*.rtf|All files (*.*)|*.*"

        Dim dialogResult As DialogResult = SaveFileDialog1.ShowDialog

        If dialogResult = Windows.Forms.DialogResult.OK Then
            datafile = SaveFileDialog1.FileName

            If Trim(datafile) = vbNullString Then
                MsgBox("You must enter a file name (and path if applicable) to save the report as.")
                Exit Sub
            End If

            ' Any name containing ".RTF", in any letter case, is accepted.
            If InStr(UCase(datafile), ".RTF") = 0 Then
                MsgBox("You can only save the file in RTF format.  The file must have an extension of RTF.")
                Exit Sub
            End If

            If Not My.Computer.FileSystem.DirectoryExists(IO.Path.GetDirectoryName(datafile)) Then
                MsgBox("The directory entered does not exist.  Enter a directory that exists.")
                Exit Sub
            End If

            Select Case pubRptType
                Case "FORM"
                    RtfExport1.Export(pubFormRpt.Document, datafile)
            End Select


        End If
    End Sub

    Private Sub TextToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextToolStripMenuItem1.Click
        Dim datafile As String

        ' The suggested text file name reuses the PDF default with ".txt" in place of ".pdf".
        SaveFileDialog1.FileName = Replace(pubdatafile, ".pdf", ".txt")
        SaveFileDialog1.Filter = "Text files (*.txt)|*.txt|All files (*.*)|*.*"

        Dim dialogResult As DialogResult = SaveFileDialog1.ShowDialog

        If dialogResult = Windows.Forms.DialogResult.OK Then
            datafile = SaveFileDialog1.FileName

            If Trim(datafile) = vbNullString Then
                MsgBox("You must enter a file name (and path if applicable) to save the report as.")
                Exit Sub
            End If

            ' Substring test on the upper-cased name, as in the other handlers.
            If InStr(UCase(datafile), ".TXT") = 0 Then
                MsgBox("You can only save the file in TXT format.  The file must have an extension of TXT.")
                Exit Sub
            End If

            If Not My.Computer.FileSystem.DirectoryExists(IO.Path.GetDirectoryName(datafile)) Then
                MsgBox("The directory entered does not exist.  Enter a directory that exists.")
                Exit Sub
            End If

            Select Case pubRptType
                Case "FORM"
                    TextExport1.Export(pubFormRpt.Document, datafile)
            End Select


        End If
    End Sub

    Private Sub ExcelToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExcelToolStripMenuItem.Click
        Dim datafile As String

        ' The suggested Excel name swaps in ".xls".
        SaveFileDialog1.FileName = Replace(pubdatafile, ".pdf", ".xls")
        SaveFileDialog1.Filter = "Excel files (*.xls)|*.xls|All files (*.*)|*.*"

        Dim dialogResult As DialogResult = SaveFileDialog1.ShowDialog

        If dialogResult = Windows.Forms.DialogResult.OK Then
            datafile = SaveFileDialog1.FileName

            If Trim(datafile) = vbNullString Then
                MsgBox("You must enter a file name (and path if applicable) to save the report as.")
                Exit Sub
            End If

            ' ".XLS" is found inside ".xlsx" too, so that extension also passes this check.
            If InStr(UCase(datafile), ".XLS") = 0 Then
                MsgBox("You can only save the file in XLS format.  The file must have an extension of XLS.")
                Exit Sub
            End If

            If Not My.Computer.FileSystem.DirectoryExists(IO.Path.GetDirectoryName(datafile)) Then
                MsgBox("The directory entered does not exist.  Enter a directory that exists.")
                Exit Sub
            End If

            Select Case pubRptType
                Case "FORM"
                    ' The same document is written by the Excel exporter.
                    XlsExport1.Export(pubFormRpt.Document, datafile)
            End Select


        End If
    End Sub


    Private Sub HelpToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub ExitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitToolStripMenuItem.Click
        ' Closing ends the viewer. Exports already written remain on disk.
        Me.Close()
    End Sub


    Private Sub PrintToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PrintToolStripMenuItem.Click
        On Error GoTo err_printreport
        ' Prints only when a form report was loaded. Otherwise nothing happens.
        Select Case pubRptType
            Case "FORM"
                pubFormRpt.Document.Print()
        End Select
        Exit Sub

err_printreport:
        ' After the message, Resume Next continues at the statement after the one that failed.
        ' That reaches Exit Sub, so the handler returns normally.
        MsgBox("Error in Print:  " & Err.Description)
        Resume Next

    End Sub

    Private Sub frmAR3Viewer_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

    End Sub

    Private Sub frmAR3Viewer_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested

    End Sub
End Class
