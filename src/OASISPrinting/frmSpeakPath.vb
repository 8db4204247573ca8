Option Explicit On

' Accessibility mode: asks for the file name the PDF report is saved as, so a screen reader user can type or paste it.
Public Class frmSpeakPath
    Inherits System.Windows.Forms.Form

    Private ReadOnly lblPath As New Label
    Private ReadOnly txtPath As New TextBox
    Private ReadOnly btnOK As New Button

    Public Sub New()
        Text = "Save Report"
        AccessibleName = "Save report"
        AccessibleDescription = "Type or paste the file name, with its folder, that the PDF report is saved as, then press Enter."
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        StartPosition = FormStartPosition.CenterScreen
        ClientSize = New Size(480, 96)

        lblPath.Text = "&File name of the PDF report:"
        lblPath.SetBounds(12, 12, 456, 16)
        txtPath.SetBounds(12, 32, 456, 20)
        txtPath.AccessibleName = "File name of the PDF report"
        txtPath.AccessibleDescription = "The folder and file name the PDF report is saved as."
        btnOK.Text = "OK"
        btnOK.SetBounds(393, 62, 75, 24)
        btnOK.DialogResult = DialogResult.OK
        btnOK.AccessibleName = "OK"
        btnOK.AccessibleDescription = "Save the report as the file named above."
        Controls.AddRange(New Control() {lblPath, txtPath, btnOK})
        AcceptButton = btnOK
    End Sub

    Public Sub LoadMe(ByRef bReaderOpen As Boolean, ByRef datafile As String)
        txtPath.Text = datafile
        ShowDialog()
        datafile = txtPath.Text

        ' An existing file that cannot be opened for exclusive writing is open elsewhere, e.g. in a PDF reader.
        Try
            Using fs As New IO.FileStream(datafile, IO.FileMode.Open, IO.FileAccess.Write, IO.FileShare.None)
            End Using
        Catch ex As IO.FileNotFoundException
        Catch ex As IO.DirectoryNotFoundException
        Catch ex As IO.IOException
            bReaderOpen = True
            MsgBox("The file " & datafile & " is open in another program. Close it, then save the report again.", MsgBoxStyle.Exclamation)
        End Try
    End Sub
End Class
