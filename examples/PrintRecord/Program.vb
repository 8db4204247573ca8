Imports System.Windows.Forms

' Prints sample.txt (a 1.30 start of care assessment) as a form report: the screen dialog opens,
' View Report shows the report viewer, and the program runs until the viewer is closed. The
' dictionaries are looked for beside this program.
Module Program
    Sub Main()
        Dim folder As String = AppDomain.CurrentDomain.BaseDirectory
        Dim printer As New OASIS_Printing.clsOASISPrint
        printer.iCustAgencyName = "SUNRISE HOME HEALTH"
        printer.iCustAgencyID = "057001"
        printer.iCustEffDate = "03/15/2003"
        printer.iCustClaimKey = "PAT0001-20030313"
        printer.GenerateOASISReport(IO.File.ReadAllText(IO.Path.Combine(folder, "sample.txt")), Nothing, Nothing, False, folder)
        If Application.OpenForms.Count > 0 Then Application.Run(Application.OpenForms(0))
    End Sub
End Module
