' Stands in for the ActiveReports 3 report base class: a report owns a Document and fills its pages on Run.
Public MustInherit Class ReportBase
    Public ReadOnly Property Document As New Global.DataDynamics.ActiveReports.Document.Document("ARNet Document")

    Public Sub Run()
        Document.Pages.Clear()
        LayOut()
        Document.OnPagesChanged()
    End Sub

    ' The derived report adds its pages here.
    Protected MustOverride Sub LayOut()

    Protected Function AddPage() As Global.DataDynamics.ActiveReports.Document.Page
        AddPage = New Global.DataDynamics.ActiveReports.Document.Page
        Document.Pages.Add(AddPage)
    End Function
End Class
