' Shows a dialog where the user picks screens from a screen set, then builds an OASIS form report
' on a background worker. LoadForm fills two index-aligned lists from the crosswalk table, with
' titles shown in List1 and screen names kept in List2. It stores the report arguments in form
' fields and then opens modally. The view button doubles as a cancel button. On start it gathers
' the selected screen names, fills the header and footer collections, and hands a
' clsFormReportArgs to the worker. DoWork calls GenerateModuleFormReports, ProgressChanged updates
' the status strip, and RunWorkerCompleted shows the report and re-enables the controls.
Imports System.ComponentModel

Public Class frmOASISReportScreens
    Dim pubcancel As Boolean
    Dim pubscreenarr() As String
    ''' <summary>
    ''' Copied from the three check boxes when a report starts; the click handler only ever sets
    ''' them to True.
    ''' </summary>
    Dim pubdoAgency As Boolean
    Dim pubdopatient As Boolean
    Dim pubdosystem As Boolean
    Dim pubapppath As String
    'needed to pass to the report object
    Dim pubExportString As String
    Dim pubAgencyname As String
    Dim pubAgencynumb As String
    Dim pubpatientID As String
    Dim pubscreensetname As String
    Dim pubAsmtSpec As String
    Dim pubEffDate As String
    Dim pubClaimKey As String

    ''' <summary>
    ''' Created empty in LoadForm, filled by Build_Header and Build_Footer when a report starts, and
    ''' read by RunWorkerCompleted to decorate the report.
    ''' </summary>
    Dim HeaderColl As Collection
    Dim FooterColl As Collection

    Sub LoadForm(ByVal screensetname As String, ByVal locexportstring As String, ByVal locAgencyname As String, ByVal locAgencynumb As String, ByVal locpatientID As String, ByVal locAsmtSpec As String, ByVal locEffDate As String, ByVal locClaimKey As String)
        ' Any error jumps to SortError, which resets the cursor and returns without showing the
        ' dialog. For example, if no rows qualify, SetSelected(0) fails on the empty list.
        On Error GoTo SortError
        List1.Items.Clear()
        List2.Items.Clear()

        HeaderColl = New Collection
        FooterColl = New Collection

        Dim screens As DataSet = Nothing
        Dim screendr As DataRow

        pubcancel = True

        If Is508 Then
            ButtonViewReport.Text = "Sa&ve Report"
            ButtonViewReport.AccessibleName = "Generate and save the report for the selected screens to a PDF."
        Else
            ButtonViewReport.Text = "&View Report"
            ButtonViewReport.AccessibleName = "Generate and view the report for the selected screens."
        End If

        ' Single quotes are doubled so the name stays one SQL literal: a'b becomes 'a''b'.
        ' Ordering by [order] fixes the display order of both lists.
        screens = OpenRecordset("SELECT * FROM screenlevel_xwalktest WHERE screensetname='" & Replace(screensetname, "'", "''") & "' order by [order]", ModuleDictConn)
        For Each screendr In screens.Tables("BASE").Rows
            ' Rows with skipme True are left out of both lists, so index i in List1 still matches
            ' index i in List2.
            If screendr("skipme") = False Then
                List2.Items.Add(screendr("ScreenName"))
                List1.Items.Add(screendr("FieldTitle"))
            End If
        Next
        screens.Dispose()
        List1.SetSelected(0, True)

        pubscreensetname = screensetname
        pubExportString = locexportstring
        pubAgencyname = locAgencyname
        pubAgencynumb = locAgencynumb
        pubpatientID = locpatientID
        pubAsmtSpec = locAsmtSpec
        pubEffDate = locEffDate

        pubClaimKey = locClaimKey

        ' The fields above must be set before this call, because ShowDialog blocks until the form
        ' closes and the click handlers read them meanwhile.
        Me.ShowDialog()
        Windows.Forms.Cursor.Current = Cursors.Default

        Exit Sub


SortError:
        Windows.Forms.Cursor.Current = Cursors.Default
        Exit Sub


    End Sub


    Private Sub frmOASISReportScreens_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested
    End Sub

    Private Sub frmOASISReportScreens_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyUp
    End Sub

    Private Sub ButtonClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonClose.Click

        HeaderColl = Nothing
        FooterColl = Nothing

        Me.Close()

    End Sub

    Private Sub ButtonViewReport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonViewReport.Click
        Try
            ' The button caption acts as the state flag, so these literals must match the captions
            ' set elsewhere exactly, ampersands included.
            If ButtonViewReport.Text = "&View Report" Or ButtonViewReport.Text = "Sa&ve Report" Then
                ButtonClose.Enabled = False
                ButtonViewReport.Text = "&Cancel"
                btnSelectAll.Enabled = False
                btnClearAll.Enabled = False
                List1.Enabled = False

                Dim loopctr As Integer = 0
                Dim stringctr As Integer = 0
                For loopctr = 0 To List1.SelectedIndices.Count - 1
                    ' Each ReDim resizes to stringctr+1 entries, so the array ends with exactly as
                    ' many names as selections, even if an earlier run left it longer. For
                    ' example, selected indices 0 and 2 give two names taken from List2 at 0 and
                    ' 2.
                    ReDim Preserve pubscreenarr(stringctr)
                    pubscreenarr(stringctr) = List2.Items(List1.SelectedIndices(loopctr)).ToString
                    stringctr = stringctr + 1
                Next
                'batch processor will choke on empty screen array
                If stringctr = 0 Then
                    ReDim Preserve pubscreenarr(stringctr)
                    pubscreenarr(stringctr) = "NONE"
                End If

                If CheckBox1.Checked Then pubdoAgency = True
                If CheckBox2.Checked Then pubdopatient = True
                If CheckBox3.Checked Then pubdosystem = True

                ' Both collections must be filled before the worker starts, because the completion
                ' handler passes them to the report.
                Build_Header(pubExportString, HeaderColl, CurrentCorrNum, pubpatientID, pubEffDate, pubClaimKey)
                Build_Footer(FooterColl, pubAgencyname, pubAgencynumb)

                Dim objRpt As New clsFormReportArgs
                With objRpt
                    .ExportString = pubExportString
                    .AgencyName = pubAgencyname
                    .AgencyMdcrProvId = pubAgencynumb
                    .PatientId = pubpatientID
                    .ScreenArr = pubscreenarr
                    .DoAgency = pubdoAgency
                    .DoPatient = pubdopatient
                    .DoSystem = pubdosystem
                    .ScreensetName = pubscreensetname
                    .CorrNum = CurrentCorrNum
                    .SpecTable = "HHA200"
                    .AsmtSpec = pubAsmtSpec
                End With


                ' Start the asynchronous operation.
                BackgroundWorker1.RunWorkerAsync(objRpt)
                ' This only drops the local reference; the worker keeps the argument it was given.
                objRpt = Nothing
                Windows.Forms.Cursor.Current = Cursors.Default
                Exit Sub
            End If

            If ButtonViewReport.Text = "&Cancel" Then
                ' CancelAsync only requests a stop. The worker code must notice it, and the
                ' controls come back in RunWorkerCompleted.
                BackgroundWorker1.CancelAsync()
                ToolStripStatusLabel1.Text = "Report Progress:"
                ToolStripProgressBar1.Value = 0
            End If
        Catch es As Exception
            MessageBox.Show(es.ToString)
            ' If the worker did start, RunWorkerCompleted will restore these controls, so they are
            ' restored here only when it is idle.
            If Not BackgroundWorker1.IsBusy Then
                ButtonClose.Enabled = True
                ButtonViewReport.Text = IIf(Is508, "Sa&ve Report", "&View Report")
                btnSelectAll.Enabled = True
                btnClearAll.Enabled = True
                List1.Enabled = True
            End If
        End Try
        Windows.Forms.Cursor.Current = Cursors.Default

    End Sub


    Private Sub List1_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles List1.GotFocus
    End Sub


    Private Sub ButtonClose_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonClose.GotFocus
    End Sub

    Private Sub btnSelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectAll.Click
        Dim loopctr As Integer
        ' Selects every item; selection must be multi-select for all of them to stay selected.
        For loopctr = 0 To List1.Items.Count - 1
            List1.SetSelected(loopctr, True)
        Next
    End Sub

    Private Sub btnClearAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClearAll.Click
        Dim loopctr As Integer
        For loopctr = 0 To List1.Items.Count - 1
            List1.SetSelected(loopctr, False)
        Next
    End Sub

    Private Sub BackgroundWorker1_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork


        ' Do some time-consuming work on this thread.
        Dim worker As BackgroundWorker = CType(sender, BackgroundWorker)

        ' Runs off the UI thread, so no controls are touched here. The returned value reaches
        ' RunWorkerCompleted as e.Result, and e is passed on so the generator can flag a cancel.
        e.Result = GenerateModuleFormReports(e.Argument, worker, e)

    End Sub


    Private Sub BackgroundWorker1_ProgressChanged(ByVal sender As Object, ByVal e As ProgressChangedEventArgs) Handles BackgroundWorker1.ProgressChanged
        ' A progress report without a message keeps the previous status text.
        If e.UserState Is Nothing Then
            'do nothing
        Else
            ToolStripStatusLabel1.Text = e.UserState.ToString
        End If
        ' The percentage must lie within the bar's Minimum and Maximum, or setting Value throws.
        ToolStripProgressBar1.Value = e.ProgressPercentage
    End Sub

    ''' <summary>
    ''' Runs on the UI thread after a finish, a cancel or an error. If DoWork threw, the error is
    ''' shown instead of a report.
    ''' </summary>
    Private Sub BackgroundWorker1_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted
        ' It returns here from a cancel
        If e.Cancelled = True Then
            MsgBox("The report was cancelled.", MsgBoxStyle.Information)
        ElseIf e.Error IsNot Nothing Then
            MsgBox(e.Error.Message)
        Else
            ' Reached only on success. The worker's result is combined with the header and footer
            ' collections built when the run started.
            Dim rpt As New ar3FormReport
            Dim viewer As New frmAR3Viewer

            rpt.LoadReportData("OASIS Report", e.Result, HeaderColl, FooterColl)
            viewer.RunModuleFormReport(rpt, Windows.Forms.Application.StartupPath, Nothing, False, "OASIS Form Report")

            rpt = Nothing
            viewer = Nothing
        End If

        ' These steps run after every outcome and undo everything the start branch disabled or
        ' renamed.
        ButtonClose.Enabled = True
        If Is508 Then
            ButtonViewReport.Text = "Sa&ve Report"
        Else
            ButtonViewReport.Text = "&View Report"
        End If

        btnSelectAll.Enabled = True
        btnClearAll.Enabled = True
        List1.Enabled = True

        ToolStripStatusLabel1.Text = "Ready"
        ToolStripProgressBar1.Value = 0

    End Sub


End Class
