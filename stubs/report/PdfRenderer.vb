' Stand-in for the report library's PDF renderer (jp.co.systembase.report.renderer.pdf): each
' element of each page goes to the element renderer that the setting maps its type to; PDFsharp
' writes the file.
Imports System.Collections.Generic
Imports System.IO
Imports jp.co.systembase.report.component
Imports jp.co.systembase.report.renderer.pdf.elementrenderer
Imports PdfSharp.Drawing
Imports PdfSharp.Fonts
Imports PdfSharp.Pdf

Namespace jp.co.systembase.report.renderer.pdf
    Public Class PdfRendererSetting
        Public ReplaceBackslashToYen As Boolean
        Public ReadOnly ElementRenderers As New Dictionary(Of String, IElementRenderer) From {{"rect", New PdfRectRenderer}}

        Public Function GetElementRenderer(key As String) As IElementRenderer
            ' Only "rect" is mapped in this stub, so an element of any other type makes this
            ' lookup throw KeyNotFoundException, and Render stops at it; the library's own setting
            ' also maps renderers for its other element types, such as text and lines.
            Return ElementRenderers(key)
        End Function
    End Class

    Public Class PdfRenderer
        Public ReadOnly Setting As New PdfRendererSetting
        Private ReadOnly output As Stream
        Friend Graphics As XGraphics

        Shared Sub New()
            If GlobalFontSettings.FontResolver Is Nothing Then GlobalFontSettings.FontResolver = New InstalledFontResolver
        End Sub

        Public Sub New(output As Stream)
            Me.output = output
        End Sub

        Public Sub Render(pages As ReportPages)
            Using document As New PdfDocument
                For Each page As ReportPage In pages
                    Dim pdfPage As PdfPage = document.AddPage()
                    pdfPage.Width = XUnit.FromPoint(pages.Design.PaperWidth)
                    pdfPage.Height = XUnit.FromPoint(pages.Design.PaperHeight)
                    Using g As XGraphics = XGraphics.FromPdfPage(pdfPage)
                        Graphics = g
                        For Each design As ElementDesign In pages.Design.Elements
                            Setting.GetElementRenderer(CStr(design.Get("type"))).Render(Me, pages.Design, ReportDesign.RegionOf(design), design, page.GetData(design))
                        Next
                    End Using
                Next
                document.Save(output, False)
            End Using
        End Sub
    End Class

    ''' <summary>Every family resolves to the installed IPAMincho (fonts-ipafont-mincho).</summary>
    Friend Class InstalledFontResolver
        Implements IFontResolver

        Public Function ResolveTypeface(familyName As String, bold As Boolean, italic As Boolean) As FontResolverInfo Implements IFontResolver.ResolveTypeface
            Return New FontResolverInfo("IPAMincho")
        End Function

        Public Function GetFont(faceName As String) As Byte() Implements IFontResolver.GetFont
            Return File.ReadAllBytes("/usr/share/fonts/opentype/ipafont-mincho/ipam.ttf")
        End Function
    End Class

    ''' <summary>A text in a box, written vertically; TextMatrix turns it.</summary>
    Public Class PdfText
        Public TextMatrix As List(Of Single)
        Private renderer As PdfRenderer
        Private region As Region
        Private text As String
        Private fontName As String
        Private fontSize As Single

        Public Sub Initialize(renderer As PdfRenderer, reportDesign As ReportDesign, region As Region, design As ElementDesign, text As String)
            Me.renderer = renderer
            Me.region = region
            Me.text = text
            fontSize = RenderUtil.FontOf(reportDesign, design, fontName)
        End Sub

        ''' <summary>One upright character under the other, centred in the box's width.</summary>
        Public Sub Draw()
            Dim g As XGraphics = renderer.Graphics
            Dim f As New XFont(fontName, fontSize)
            Dim state As XGraphicsState = g.Save()
            g.TranslateTransform(region.Left, region.Top)
            If TextMatrix IsNot Nothing Then
                ' Turned about the box's centre; the matrix is PDF's (y upward), the page's y runs downward.
                g.TranslateTransform(region.Width / 2, region.Height / 2)
                g.MultiplyTransform(New XMatrix(TextMatrix(0), -TextMatrix(1), -TextMatrix(2), TextMatrix(3), 0, 0))
                g.TranslateTransform(-region.Width / 2, -region.Height / 2)
            End If
            For i As Integer = 0 To text.Length - 1
                Dim w As Double = g.MeasureString(text(i), f).Width
                g.DrawString(text(i), f, XBrushes.Black, (region.Width - w) / 2, i * fontSize, XStringFormats.TopLeft)
            Next
            g.Restore(state)
        End Sub
    End Class
End Namespace

Namespace jp.co.systembase.report.renderer.pdf.elementrenderer
    Public Interface IElementRenderer
        Sub Render(renderer As PdfRenderer, reportDesign As ReportDesign, region As Region, design As ElementDesign, data As Object)
    End Interface

    ''' <summary>The box's frame.</summary>
    Public Class PdfRectRenderer
        Implements IElementRenderer

        Public Sub Render(renderer As PdfRenderer, reportDesign As ReportDesign, region As Region, design As ElementDesign, data As Object) Implements IElementRenderer.Render
            renderer.Graphics.DrawRectangle(XPens.Black, region.Left, region.Top, region.Width, region.Height)
        End Sub
    End Class
End Namespace
