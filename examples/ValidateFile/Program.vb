' Checks sample.txt (a header, a 1.30 and a 2.00 assessment, a trailer) with clsEasyValidate and
' prints the report it writes. The dictionaries are looked for beside this program.
Module Program
    Sub Main()
        Dim folder As String = AppDomain.CurrentDomain.BaseDirectory
        Dim report As String = IO.Path.Combine(folder, "sample_report.txt")
        Dim errorCount As Integer
        Dim validator As New OASIS_Validation.clsEasyValidate
        If Not validator.ErrorCheck_Oasis_File_To_File(IO.Path.Combine(folder, "sample.txt"), folder, folder, False, errorCount, report) Then
            Console.WriteLine("The file could not be checked.")
            Environment.Exit(1)
        End If
        Console.Write(IO.File.ReadAllText(report))
    End Sub
End Module
