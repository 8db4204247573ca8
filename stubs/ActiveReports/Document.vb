' Stands in for ActiveReports 3's DataDynamics.ActiveReports.Document.Document: the pages of a run report,
' drawn by the viewer and sent to the printer. A page is a list of positioned text items (points, top-left).
Imports System.Drawing
Imports System.Drawing.Printing

Namespace Document
    Public Class Document
        Public Property Name As String
        Public ReadOnly Property Pages As New List(Of Page)
        Friend Event PagesChanged As EventHandler

        Public Sub New(ByVal name As String)
            Me.Name = name
        End Sub

        Friend Sub OnPagesChanged()
            RaiseEvent PagesChanged(Me, EventArgs.Empty)
        End Sub

        ' Sends every page to the default printer.
        Public Sub Print()
            Dim index As Integer = 0
            Using pd As New PrintDocument
                pd.DocumentName = Name
                AddHandler pd.PrintPage, Sub(sender As Object, e As PrintPageEventArgs)
                                             e.Graphics.PageUnit = GraphicsUnit.Point
                                             Pages(index).Draw(e.Graphics)
                                             index += 1
                                             e.HasMorePages = index < Pages.Count
                                         End Sub
                If Pages.Count > 0 Then pd.Print()
            End Using
        End Sub
    End Class

    Public Class PageText
        Public X As Single
        Public Y As Single
        Public Text As String
        Public Bold As Boolean
    End Class

    Public Class Page
        Public Const FontName As String = "Arial"
        Public Const FontSize As Single = 9
        Public Width As Single = 612
        Public Height As Single = 792
        Public ReadOnly Items As New List(Of PageText)

        Public Sub AddText(ByVal x As Single, ByVal y As Single, ByVal text As String, Optional ByVal bold As Boolean = False)
            Items.Add(New PageText With {.X = x, .Y = y, .Text = text & "", .Bold = bold})
        End Sub

        ' Draws the page's text on g, whose world unit must be the point.
        Friend Sub Draw(ByVal g As Graphics)
            Using regular As New Font(FontName, FontSize, FontStyle.Regular, GraphicsUnit.World), bold As New Font(FontName, FontSize, FontStyle.Bold, GraphicsUnit.World)
                For Each t As PageText In Items
                    g.DrawString(t.Text, If(t.Bold, bold, regular), Brushes.Black, t.X, t.Y)
                Next
            End Using
        End Sub

        ' The items grouped into lines (same Y), top to bottom, each line left to right.
        Friend Function Lines() As List(Of List(Of PageText))
            Dim result As New List(Of List(Of PageText))
            For Each t As PageText In Items.OrderBy(Function(i) i.Y).ThenBy(Function(i) i.X)
                If result.Count = 0 OrElse result(result.Count - 1)(0).Y <> t.Y Then result.Add(New List(Of PageText))
                result(result.Count - 1).Add(t)
            Next
            Return result
        End Function
    End Class
End Namespace
