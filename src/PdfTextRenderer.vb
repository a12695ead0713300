' Draws one text element onto a PDF page. Any nested "rect" design is drawn first, by the renderer
' registered under "rect". The string is taken from the design, filled with data when data is
' supplied, and placed in the region less any margins. PdfText then lays it out, with an optional
' rotation given as a 2x2 matrix.
Imports jp.co.systembase.report
Imports jp.co.systembase.report.component
Imports jp.co.systembase.report.renderer.pdf
Imports jp.co.systembase.report.renderer.pdf.elementrenderer

Public Class PdfTextRenderer
    Implements IElementRenderer
    Public Sub Render(ByVal renderer As PdfRenderer, ByVal reportDesign As ReportDesign, ByVal region As Region, ByVal design As ElementDesign, ByVal data As Object) Implements IElementRenderer.Render
        If Not design.IsNull("rect") Then
            ' The box is drawn before the text, so the text lands on top; the rect renderer gets
            ' no data.
            renderer.Setting.GetElementRenderer("rect").Render(renderer, reportDesign, region, design.Child("rect"), Nothing)
        End If

        Dim text As String = CStr(design.Get("text"))

        If data IsNot Nothing Then
            ' Data must be an ArrayList, or CType throws; the "formatter" child controls how
            ' embedded values are formatted.
            text = (New jp.co.systembase.report.expression.EmbeddedTextProcessor()).EmbedData(reportDesign, design.Child("formatter"), text, CType(data, ArrayList))
        End If

        ' A missing text skips all text drawing, but a rect drawn above stays.
        If text IsNot Nothing Then
            Dim textRegion As Region = region

            If Not design.IsNull("margin") Then
                Dim marginDesign As ElementDesign = design.Child("margin")
                ' The margin values go to the Region constructor in left, top, right, bottom
                ' order.
                textRegion = New Region(region, CSng(marginDesign.Get("left")), CSng(marginDesign.Get("top")), CSng(marginDesign.Get("right")), CSng(marginDesign.Get("bottom")))
            End If

            If renderer.Setting.ReplaceBackslashToYen Then
                ' This runs after embedding, so inserted data values are converted too.
                text = text.Replace("\", "¥")
            End If

            Dim pdfText As PdfText = New PdfText()
            pdfText.Initialize(renderer, reportDesign, textRegion, design, text)

            Dim rotate As Single = 0

            If Not design.IsNull("rotate") Then
                ' Degrees become negated radians, so a rotate of 90 gives -π/2 and the matrix 0, -1,
                ' 1, 0.
                rotate = Math.PI * -1 * design.Get("rotate") / 180

                Dim l As List(Of Single) = New List(Of Single)()
                l.Add(Math.Cos(rotate))
                l.Add(Math.Sin(rotate))
                l.Add(-Math.Sin(rotate))
                l.Add(Math.Cos(rotate))
                pdfText.TextMatrix = l
            End If
            ' Draw comes last, so a rotation matrix set above is in place when the text is drawn.
            pdfText.Draw()

        End If

    End Sub
End Class
