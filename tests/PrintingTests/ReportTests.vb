Imports System.Windows.Forms
Imports DataDynamics.ActiveReports.Document
Imports OASIS_Printing
Imports Xunit

Public Class ReportTests
    Implements IDisposable

    ''' <summary>
    ''' The five titles of the standard screen set, in the order the dialog lists them. Tests pick
    ''' screens by index into this array, so reordering it changes which screen they expect.
    ''' </summary>
    Private Shared ReadOnly Screens() As String = {"Clinical Record Items", "Patient History and Diagnoses",
        "Living Arrangements and Supportive Assistance", "Sensory, Integumentary, Respiratory and Elimination Status", "ADLs, Medications, Equipment and Therapy Need"}

    ' The screen titles the dialog lists for record.
    Private Function Listed(ByVal record As String) As String()
        ' Captured inside the step because the list is read while the dialog is open. The step
        ' then closes the dialog with its own Close button.
        Dim titles() As String = Nothing
        Run(record, {OnForm(Of frmOASISReportScreens)(Sub(d)
                                                          titles = d.List1.Items.Cast(Of Object)().Select(Function(x) x.ToString()).ToArray()
                                                          d.ButtonClose.PerformClick()
                                                      End Sub)})
        Return titles
    End Function

    ' Steps: with the dialog's selection changed by choose, View Report, then hand the viewer to use.
    Private Function View(ByVal choose As Action(Of frmOASISReportScreens), ByVal use As Action(Of frmAR3Viewer)) As Func(Of Boolean)()
        Return {OnForm(Of frmOASISReportScreens)(Sub(d)
                                                     choose(d)
                                                     d.ButtonViewReport.PerformClick()
                                                 End Sub),
                OnForm(Of frmAR3Viewer)(use)}
    End Function

    ''' <summary>
    ''' Shared steps for tests that keep the dialog's initial selection: view the report, close the
    ''' viewer, and close the dialog. CloseDialog is usually appended last.
    ''' </summary>
    Private ReadOnly Click As Func(Of Boolean) = OnForm(Of frmOASISReportScreens)(Sub(d) d.ButtonViewReport.PerformClick())
    Private ReadOnly CloseViewer As Func(Of Boolean) = OnForm(Of frmAR3Viewer)(Sub(v) v.Close())
    Private ReadOnly CloseDialog As Func(Of Boolean) = OnForm(Of frmOASISReportScreens)(Sub(d) d.ButtonClose.PerformClick())

    ''' <summary>
    ''' xUnit builds a new instance for each test and disposes it afterwards, so each test writes
    ''' into its own empty folder under the temp path, and Dispose removes that folder with
    ''' everything in it.
    ''' </summary>
    Public Sub New()
        Out = IO.Path.Combine(IO.Path.GetTempPath(), "printing_" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(Out)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        IO.Directory.Delete(Out, True)
    End Sub

    <Fact>
    Public Sub TheDialogListsTheScreensOfTheRecordsScreenSet()
        Assert.Equal(Screens, Listed(Rec()))
    End Sub

    <Fact>
    Public Sub ACorrectionRecordGetsTheCorrectionScreenSet()
        ' The correction set is the standard set with one extra title placed first.
        Assert.Equal({"Correction Information"}.Concat(Screens), Listed(Rec("01")))
    End Sub

    <Fact>
    Public Sub TheViewerShowsTheHeaderTheChosenScreensAndTheFooter()
        ' Three reports are viewed from one dialog: the first with item 2 added to the initial
        ' selection, the second with every screen selected, and the third with none. Each viewer's
        ' document is kept, in that order, before the viewer is closed.
        Dim docs As New List(Of Document), progress As New List(Of Integer)
        Dim keep As Action(Of frmAR3Viewer) = Sub(v)
                                                  docs.Add(v.Viewer1.Document)
                                                  v.Close()
                                              End Sub
        ' Agency and patient items walk the dictionary in passes of their own before the screens.
        Run(Rec(), View(Sub(d)
                            d.CheckBox1.Checked = True
                            d.CheckBox2.Checked = True
                            ' The bar takes any value, so each percentage reported reaches the list.
                            d.ToolStripProgressBar1.Maximum = Integer.MaxValue
                            ' Attached once, so progress from all three reports lands in the same
                            ' list.
                            AddHandler d.BackgroundWorker1.ProgressChanged, Sub(w, e) progress.Add(e.ProgressPercentage)
                            ' The expected headings for this report are screens 0 and 2, so item 0
                            ' must already be selected when the dialog opens; this call only adds
                            ' item 2.
                            d.List1.SetSelected(2, True)
                        End Sub, keep).Concat(
                   View(Sub(d) d.btnSelectAll.PerformClick(), keep)).Concat(
                   View(Sub(d) d.btnClearAll.PerformClick(), keep)).Concat({CloseDialog}).ToArray())
        ' Values above 100 would still reach the list, so this checks the reported range itself.
        Assert.InRange(progress.Max(), 1, 100)
        Assert.Equal({Screens(0), Screens(2)}, Headings(docs(0)))
        Assert.Equal(Screens, Headings(docs(1)))
        ' With nothing selected the report still carries the header and footer, on exactly one
        ' page.
        Assert.Empty(Headings(docs(2)))
        Assert.Equal(1, docs(2).Pages.Count)
        ' The patient line and the agency line must appear in all three documents, whatever
        ' screens were chosen.
        For Each doc As Document In docs
            Dim text As String = Words(doc)
            Assert.Contains("Last Name: DOE First Name: JANE SSN: 123456789 Patient ID: PAT0001 SOC Date: 03/13/2003", text)
            Assert.Contains("Agency: " & Agency & " Medicare Provider #: " & ProviderNo, text)
        Next
        ' Only the first report is checked for item text; the M0100 item belongs to the first
        ' screen, which the third report leaves out.
        Assert.Contains("(M0100) Reason for Assessment Start of care, further visits planned 1 Start of care, no further", Words(docs(0)))
    End Sub

    <Fact>
    Public Sub CancelStopsTheReportWithoutAViewer()
        ' The second View Report click comes within the same step as the first; the test expects a
        ' cancellation message to answer and no viewer afterwards.
        Run(Rec(), {OnForm(Of frmOASISReportScreens)(Sub(d)
                                                         d.btnSelectAll.PerformClick()
                                                         d.ButtonViewReport.PerformClick()
                                                         d.ButtonViewReport.PerformClick()
                                                     End Sub),
                    Answer("The report was cancelled."), CloseDialog})
        Assert.DoesNotContain("frmAR3Viewer", Seen)
    End Sub

    <Fact>
    Public Sub EachExportWritesItsFormatAndRefusesBadNames()
        ' Each pair is an extension and a pattern that the start of the saved file must match. The
        ' order follows the export menu's drop-down items, since item i is clicked for format i.
        Dim formats = {({".pdf", "^%PDF"}), ({".htm", "^<"}), ({".rtf", "^{\\rtf"}), ({".txt", "^OASIS Report\s+Last Name: +DOE "}), ({".xls", "^\xD0\xCF\x11\xE0"})}
        Dim steps As New List(Of Func(Of Boolean)) From {Click}
        For i As Integer = 0 To formats.Length - 1
            ' Copied into a loop-local variable so each lambda keeps its own index rather than the
            ' shared loop counter.
            Dim item As Integer = i
            Dim export As Func(Of Boolean) = OnForm(Of frmAR3Viewer)(Sub(v) v.ToolStripMenuItem1.DropDownItems(item).PerformClick())
            ' Each format is tried four times: an empty name, a .doc name, a path under a folder
            ' that does not exist, and finally a valid name. Each of the first three must be
            ' refused with its message before the next attempt.
            steps.AddRange({export, SaveAs(""), Answer("You must enter a file name"),
                            export, SaveAs(Out & "/r" & item & ".doc"), Answer("The file must have an extension of"),
                            export, SaveAs(Out & "/no/r" & formats(i)(0)), Answer("The directory entered does not exist"),
                            export, SaveAs(Out & "/r" & formats(i)(0))})
        Next
        Run(Rec(), steps.Concat({CloseViewer, CloseDialog}).ToArray())
        For Each f In formats
            ' Code page 28591 maps each byte to the character of the same value, so the \x escapes
            ' in a pattern compare against the raw bytes.
            Dim start As String = Text.Encoding.GetEncoding(28591).GetString(IO.File.ReadAllBytes(Out & "/r" & f(0)))
            Assert.Matches(f(1), start)
        Next
        ' Exactly one entry per format: the refused saves must leave nothing behind, not even the
        ' missing subfolder.
        Assert.Equal(formats.Length, IO.Directory.GetFileSystemEntries(Out).Length)
    End Sub

    <Fact>
    Public Sub PrintSendsTheReportToTheDefaultPrinter()
        ' Success is read from this folder. Files present before the run are remembered, and the
        ' third step returns True only once a file not among them appears.
        Dim folder As String = IO.Path.Combine(Environment.GetEnvironmentVariable("HOME"), "PDF")
        Dim before() As String = If(IO.Directory.Exists(folder), IO.Directory.GetFiles(folder), {})
        Run(Rec(), {Click, OnForm(Of frmAR3Viewer)(Sub(v) v.PrintToolStripMenuItem.PerformClick()),
                    Function() IO.Directory.Exists(folder) AndAlso IO.Directory.GetFiles(folder).Except(before).Any(),
                    CloseViewer, CloseDialog})
    End Sub

    <Fact>
    Public Sub AccessibilityModeSavesThePdfUnderTheTypedNameUnlessItIsOpen()
        Dim saved As String = Out & "/typed.pdf", held As String = Out & "/held.pdf"
        ' FileShare.None holds the second target open so no other handle can write it. The
        ' report's save to that name must end in the in-use message, and the stream's length must
        ' stay 0.
        Using open As New IO.FileStream(held, IO.FileMode.Create, IO.FileAccess.ReadWrite, IO.FileShare.None)
            ' With is508 set, View Report asks for a path through frmSpeakPath and saves a PDF
            ' there; no viewer opens. The first round uses a free path, the second the held one.
            Run(Rec(), {Click, TypePath(saved), Click, TypePath(held), Answer("is open in another program"), CloseDialog}, is508:=True)
            Assert.Equal(0, open.Length)
        End Using
        Assert.StartsWith("%PDF", IO.File.ReadAllText(saved))
        Assert.DoesNotContain("frmAR3Viewer", Seen)
    End Sub

    ''' <summary>
    ''' Single throws unless the form has exactly one TextBox, so a second text box on frmSpeakPath
    ''' would break this step before any name is typed.
    ''' </summary>
    Private Function TypePath(ByVal name As String) As Func(Of Boolean)
        Return OnForm(Of frmSpeakPath)(Sub(s)
                                           s.Controls.OfType(Of TextBox)().Single().Text = name
                                           CType(s.AcceptButton, Button).PerformClick()
                                       End Sub)
    End Function

    <Fact>
    Public Sub IcdCodesPrintWithTheirAbbreviations()
        ' The run is given an icd9 connection string, a Jet OLE DB source pointing at ICD9.MDB in
        ' Dir, so diagnosis codes can be shown with their descriptions.
        Dim doc As Document = Nothing
        Run(Rec(), View(Sub(d)
                            ' Item 0 is deselected and item 1 selected, so the report holds only
                            ' the second screen, where the M0230 line is expected.
                            d.List1.SetSelected(0, False)
                            d.List1.SetSelected(1, True)
                        End Sub, Sub(v)
                                     doc = v.Viewer1.Document
                                     v.Close()
                                 End Sub).Concat({CloseDialog}).ToArray(),
            icd9:="Provider=Microsoft.Jet.OLEDB.4.0;User ID=Admin;Data Source=" & IO.Path.Combine(Dir, "ICD9.MDB"))
        ' The code prints right-aligned in its field, as " 250.00", followed by its description.
        Assert.Contains("(M0230) Primary Diagnosis ( 250.00) Diabetes type II, without complication", Words(doc))
    End Sub
End Class
