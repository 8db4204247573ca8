' Stands in for ActiveReports 3's DataDynamics.ActiveReports.Viewer.Viewer: a control that shows a Document's
' pages one under the other, drawn with GDI+ in a scrollable area below a toolbar that counts them.
Imports System.Drawing
Imports System.Windows.Forms

Namespace Viewer
    Public Enum ViewType
        Normal
    End Enum

    ''' <summary>
    ''' These values are only stored: setting the current page, the multi-page grid or the view type
    ''' changes nothing shown here, while the ActiveReports viewer applies them to its display.
    ''' </summary>
    Public Class ReportView
        Public Property CurrentPage As Integer
        Public Property MultiplePageCols As Integer
        Public Property MultiplePageRows As Integer
        Public Property ViewType As ViewType
    End Class

    ''' <summary>
    ''' The text and width are kept but never drawn, since this viewer has no contents pane, unlike
    ''' ActiveReports.
    ''' </summary>
    Public Class TableOfContents
        Public Property Text As String
        Public Property Width As Integer
    End Class

    Public Class Viewer
        Inherits UserControl

        Public ReadOnly Property ReportViewer As New ReportView
        Public ReadOnly Property TableOfContents As New TableOfContents
        Public Property TabTitleLength As Integer
        Public ReadOnly Property Toolbar As New ToolStrip
        Private ReadOnly pageCount As New ToolStripLabel
        Private ReadOnly view As New PageView
        Private doc As Global.DataDynamics.ActiveReports.Document.Document

        Public Sub New()
            view.Dock = DockStyle.Fill
            Toolbar.Items.Add(pageCount)
            Controls.Add(view)
            Controls.Add(Toolbar)
        End Sub

        Public Property Document As Global.DataDynamics.ActiveReports.Document.Document
            Get
                Return doc
            End Get
            Set(ByVal value As Global.DataDynamics.ActiveReports.Document.Document)
                If doc IsNot Nothing Then RemoveHandler doc.PagesChanged, AddressOf PagesChanged
                doc = value
                If doc IsNot Nothing Then AddHandler doc.PagesChanged, AddressOf PagesChanged
                PagesChanged(Me, EventArgs.Empty)
            End Set
        End Property

        Private Sub PagesChanged(ByVal sender As Object, ByVal e As EventArgs)
            view.ShowPages(If(doc Is Nothing, New List(Of Global.DataDynamics.ActiveReports.Document.Page), doc.Pages))
            pageCount.Text = view.Pages.Count & " page(s)"
        End Sub

        Private Class PageView
            Inherits Panel
            Private Const Gap As Single = 12 ' points around each page
            Public Pages As New List(Of Global.DataDynamics.ActiveReports.Document.Page)

            Public Sub New()
                DoubleBuffered = True
                AutoScroll = True
                BackColor = Color.Gray
            End Sub

            Public Sub ShowPages(ByVal list As List(Of Global.DataDynamics.ActiveReports.Document.Page))
                Pages = list
                Dim w As Single = 0, h As Single = Gap
                For Each p In Pages
                    w = Math.Max(w, p.Width + 2 * Gap)
                    h += p.Height + Gap
                Next
                Using g As Graphics = CreateGraphics()
                    AutoScrollMinSize = New Size(CInt(w * g.DpiX / 72), CInt(h * g.DpiY / 72))
                End Using
                Invalidate()
            End Sub

            Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
                Dim g As Graphics = e.Graphics
                ' World unit the point; Mono's GDI+ misplaces text on screen under PageUnit Point, so pixels are scaled.
                g.PageUnit = GraphicsUnit.Pixel
                g.ScaleTransform(g.DpiX / 72, g.DpiY / 72)
                Dim x As Single = Gap + AutoScrollPosition.X * 72 / g.DpiX
                Dim y As Single = Gap + AutoScrollPosition.Y * 72 / g.DpiY
                For Each p In Pages
                    g.FillRectangle(Brushes.White, x, y, p.Width, p.Height)
                    g.DrawRectangle(Pens.Black, x, y, p.Width, p.Height)
                    Dim state = g.Save()
                    g.TranslateTransform(x, y)
                    p.Draw(g)
                    g.Restore(state)
                    y += p.Height + Gap
                Next
            End Sub
        End Class
    End Class
End Namespace
