Imports jp.co.systembase.report
Imports jp.co.systembase.report.component
Imports jp.co.systembase.report.renderer.pdf
Imports jp.co.systembase.report.renderer.pdf.elementrenderer

Public Class PdfTextRenderer
    Implements IElementRenderer
    Public Sub Render(ByVal renderer As PdfRenderer, ByVal reportDesign As ReportDesign, ByVal region As jp.co.systembase.report.component.Region, ByVal design As ElementDesign, ByVal data As Object) Implements IElementRenderer.Render
        ' The frame is drawn before the text so the text lands on top of it.
        If Not design.IsNull("rect") Then
            renderer.Setting.GetElementRenderer("rect").Render(renderer, reportDesign, region, design.Child("rect"), Nothing)
        End If

        Dim text1 As String = CStr(design.[Get]("text"))

        If data IsNot Nothing Then
            ' Placeholders are filled only when data is given, and data must be an ArrayList or
            ' the cast throws.
            text1 = (New jp.co.systembase.report.expression.EmbeddedTextProcessor()).EmbedData(reportDesign, design.Child("formatter"), text1, CType(data, ArrayList))
        End If

        If text1 IsNot Nothing Then
            Dim reg1 As jp.co.systembase.report.component.Region = region

            If Not design.IsNull("margin") Then
                Dim marginDesign1 As ElementDesign = design.Child("margin")
                reg1 = New jp.co.systembase.report.component.Region(region, CSng(marginDesign1.[Get]("left")), CSng(marginDesign1.[Get]("top")), CSng(marginDesign1.[Get]("right")), CSng(marginDesign1.[Get]("bottom")))
            End If

            If renderer.Setting.ReplaceBackslashToYen Then
                ' This is done before PdfText is built, so the replaced text is what it receives.
                text1 = text1.Replace("\", "¥")
            End If

            Dim pdfText1 As PdfText = New PdfText()
            pdfText1.Initialize(renderer, reportDesign, reg1, design, text1)

            Dim m As Single = 0

            If Not design.IsNull("rotate") Then
                ' Degrees become negated radians, so rotate 90 gives m = -π/2 and the matrix 0,
                ' -1, 1, 0.
                m = CSng(Math.PI * -1 * design.[Get]("rotate") / 180)

                Dim l As List(Of Single) = New List(Of Single)()
                l.Add(CSng(Math.Cos(m)))
                l.Add(CSng(Math.Sin(m)))
                l.Add(CSng(-Math.Sin(m)))
                l.Add(CSng(Math.Cos(m)))
                pdfText1.TextMatrix = l
            End If
            pdfText1.Draw()

        End If

    End Sub
End Class
