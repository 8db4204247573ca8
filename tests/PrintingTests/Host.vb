Imports System.Reflection
Imports System.Windows.Forms
Imports DataDynamics.ActiveReports.Document
Imports OASIS_Printing
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Calls the printing library as a host does while a timer on the test thread works the forms it
''' opens, one step a tick; and reads the report documents it shows.
''' </summary>
Friend Module Host
    Public ReadOnly Dir As String = AppDomain.CurrentDomain.BaseDirectory
    Public Const Agency As String = "Sunny Home Health", ProviderNo As String = "123456"
    Public Out As String            ' the report path: an empty folder for the files of the current test
    Public ReadOnly Seen As New HashSet(Of String)  ' the forms shown during the current run

    ' The clean 1.30 start-of-care sample, with correction number corr.
    Public Function Rec(Optional ByVal corr As String = "00") As String
        Dim r As String = IO.File.ReadAllText(IO.Path.Combine(Dir, "data", "130.txt"))
        Mid(r, 3, 2) = corr
        Return r
    End Function

    ' Generates the report of record while steps run, each on ticks until it returns True. Fails when a
    ' step throws, when the call returns with steps left, or after a minute (closing every form).
    Public Sub Run(ByVal record As String, ByVal steps() As Func(Of Boolean), Optional ByVal is508 As Boolean = False, Optional ByVal icd9 As String = Nothing)
        Dim i As Integer = 0, failure As String = Nothing, busy As Boolean = False
        Dim clock As Stopwatch = Stopwatch.StartNew()
        Seen.Clear()
        CustDictPath = Dir
        Dim host As New clsOASISPrint With {.iCustAgencyName = Agency, .iCustAgencyID = ProviderNo}
        Using t As New Timer With {.Interval = 100}
            AddHandler t.Tick, Sub()
                                   If busy Then Return
                                   busy = True
                                   For Each f As Form In Application.OpenForms
                                       If f.Visible Then Seen.Add(f.GetType().Name)
                                   Next
                                   Try
                                       If failure Is Nothing AndAlso i < steps.Length AndAlso steps(i)() Then i += 1
                                   Catch ex As Exception
                                       failure = "step " & i & ": " & ex.Message
                                   End Try
                                   If failure Is Nothing AndAlso clock.Elapsed.TotalSeconds > 60 Then failure = "timed out at step " & i & ", open: " & String.Join(", ", Application.OpenForms.Cast(Of Form)().Select(AddressOf Describe))
                                   If failure IsNot Nothing Then
                                       For Each f As Form In Application.OpenForms.Cast(Of Form)().Reverse().ToList()
                                           f.BeginInvoke(New MethodInvoker(AddressOf f.Close))
                                       Next
                                   End If
                                   busy = False
                               End Sub
            t.Start()
            If icd9 Is Nothing Then
                host.GenerateOASISReport(record, Nothing, Nothing, is508, Out)
            Else
                host.GenerateOASISReportWithICD9Abbrev(record, Nothing, Nothing, is508, Out, icd9)
            End If
        End Using
        Assert.True(failure Is Nothing, failure)
        Assert.Equal(steps.Length, i)
    End Sub

    ' A step: once a form of type T is shown, act on it from its own message loop.
    Public Function OnForm(Of T As Form)(ByVal act As Action(Of T)) As Func(Of Boolean)
        Return Function()
                   Dim f As T = Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(x) x.Visible)
                   If f IsNot Nothing Then f.BeginInvoke(Sub() act(f))
                   Return f IsNot Nothing
               End Function
    End Function

    Private Function Shown(ByVal typeName As String) As Form
        Return Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(x) x.Visible AndAlso x.GetType().Name = typeName)
    End Function

    Private Function Field(ByVal o As Object, ByVal type As Type, ByVal name As String) As Object
        Return type.GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(o)
    End Function

    ' A form's type, and a message box's text.
    Private Function Describe(ByVal f As Form) As String
        Return f.GetType().Name & If(f.GetType().Name = "MessageBoxForm", " """ & CStr(Field(f, f.GetType(), "msgbox_text")) & """", "")
    End Function

    ' A step: once a message box is shown, check that it says text and press its button.
    Public Function Answer(ByVal text As String) As Func(Of Boolean)
        Return Function()
                   Dim f As Form = Shown("MessageBoxForm")
                   If f Is Nothing Then Return False
                   Assert.Contains(text, Describe(f))
                   f.BeginInvoke(Sub() CType(f.AcceptButton, Button).PerformClick())
                   Return True
               End Function
    End Function

    ' A step: once the save dialog is shown, type name into it and press Save.
    Public Function SaveAs(ByVal name As String) As Func(Of Boolean)
        Return Function()
                   Dim f As Form = Shown("DialogForm")
                   If f Is Nothing Then Return False
                   Dim dialog As FileDialog = Field(f, f.GetType(), "owner")
                   Dim box As ComboBox = Field(dialog, GetType(FileDialog), "fileNameComboBox")
                   ' Mono's dialog ignores Save without a name, so an empty name is put in as it closes.
                   Dim empty As System.ComponentModel.CancelEventHandler = Sub() dialog.FileName = ""
                   If name = "" Then AddHandler dialog.FileOk, empty
                   f.BeginInvoke(Sub()
                                     box.Text = If(name = "", "x", name)
                                     CType(f.AcceptButton, Button).PerformClick()
                                     RemoveHandler dialog.FileOk, empty
                                 End Sub)
                   Return True
               End Function
    End Function

    ' Every text of the document, trimmed, in the order the report placed them, joined by spaces.
    Public Function Words(ByVal doc As Document) As String
        Return String.Join(" ", doc.Pages.SelectMany(Function(p) p.Items).Select(Function(t) Trim(t.Text)))
    End Function

    ' The screen headings of the document (its bold texts but the title), in order.
    Public Function Headings(ByVal doc As Document) As String()
        Return doc.Pages.SelectMany(Function(p) p.Items).Where(Function(t) t.Bold AndAlso t.Text <> "OASIS Report").Select(Function(t) t.Text).ToArray()
    End Function
End Module
