' Stand-in for the report library's GDI printer (jp.co.systembase.report.renderer.gdi): draws the
' pages on a PrintDocument, for a print preview or a printer.
Imports System.Drawing
Imports System.Drawing.Printing
Imports jp.co.systembase.report.component

Namespace jp.co.systembase.report.renderer.gdi
    Public Class Printer
        Public ReadOnly Pages As ReportPages
        Public WithEvents PrintDocument As New PrintDocument
        Private pageIndex As Integer

        Public Sub New(pages As ReportPages)
            Me.Pages = pages
            PrintDocument.DefaultPageSettings.PaperSize = New PaperSize("report", CInt(pages.Design.PaperWidth * 100 / 72), CInt(pages.Design.PaperHeight * 100 / 72))
        End Sub

        Private Sub PrintDocument_BeginPrint(sender As Object, e As PrintEventArgs) Handles PrintDocument.BeginPrint
            pageIndex = 0
        End Sub

        Private Sub PrintDocument_PrintPage(sender As Object, e As PrintPageEventArgs) Handles PrintDocument.PrintPage
            Dim g As Graphics = e.Graphics
            g.PageUnit = GraphicsUnit.Point
            Dim page As ReportPage = Pages(pageIndex)
            ' Each element's data is drawn here as vertical text whatever its type, and rect
            ' frames are never drawn, unlike the library's printer, which draws each element by
            ' its type.
            For Each design As ElementDesign In Pages.Design.Elements
                Dim text As String = RenderUtil.Format(Pages.Design, design.Child("formatter"), page.GetData(design))
                If text IsNot Nothing Then DrawVertical(g, ReportDesign.RegionOf(design), Pages.Design, design, text)
            Next
            pageIndex += 1
            e.HasMorePages = pageIndex < Pages.Count
        End Sub

        ''' <summary>Draws text one upright character under the other, centred in the box's width.</summary>
        Private Shared Sub DrawVertical(g As Graphics, region As component.Region, reportDesign As ReportDesign, design As ElementDesign, text As String)
            Dim name As String = Nothing
            Dim size As Single = RenderUtil.FontOf(reportDesign, design, name)
            Using f As New Font(name, size, GraphicsUnit.World)
                For i As Integer = 0 To text.Length - 1
                    Dim w As Single = g.MeasureString(text(i), f, PointF.Empty, StringFormat.GenericTypographic).Width
                    g.DrawString(text(i), f, Brushes.Black, region.Left + (region.Width - w) / 2, region.Top + i * size, StringFormat.GenericTypographic)
                Next
            End Using
        End Sub
    End Class
End Namespace
