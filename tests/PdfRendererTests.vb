Imports System.IO
Imports System.Text.RegularExpressions
Imports jp.co.systembase.report
Imports jp.co.systembase.report.component
Imports jp.co.systembase.report.renderer.pdf
Imports jp.co.systembase.report.renderer.pdf.elementrenderer

''' <summary>The program's PdfFieldRenderer and PdfTextRenderer, joined as MyFmPrintPreview joins
''' them; pdftotext -bbox tells where each character landed.</summary>
Public Class PdfRendererTests
    ''' <summary>
    ''' xUnit makes a new instance per test, so this list holds only the frames of the current
    ''' test's page.
    ''' </summary>
    Private ReadOnly frames As New List(Of Region)

    ''' <summary>Keeps the box of each frame that a renderer asks for.</summary>
    Private Class FrameRecorder
        Implements IElementRenderer
        Public Frames As List(Of Region)
        Public Sub Render(renderer As PdfRenderer, reportDesign As ReportDesign, region As Region, design As ElementDesign, data As Object) Implements IElementRenderer.Render
            Frames.Add(region)
        End Sub
    End Class

    ''' <summary>Hands the text renderer a list of data, as an embedded text gets it.</summary>
    Private Class EmbeddedText
        Implements IElementRenderer
        Public Sub Render(renderer As PdfRenderer, reportDesign As ReportDesign, region As Region, design As ElementDesign, data As Object) Implements IElementRenderer.Render
            ' The page's own data is ignored: the text renderer always gets a one-item list, so
            ' {0} in the text becomes 文.
            Call New Rnosi.PdfTextRenderer().Render(renderer, reportDesign, region, design, New ArrayList From {"文"})
        End Sub
    End Class

    ''' <summary>Each character of the page with its left and top edges.</summary>
    Private Function Render(elements As String, row As Object()) As List(Of (Text As String, X As Double, Y As Double))
        Dim folder As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "rnosi-pdf")).FullName
        ' The design is an A4-sized page in points (595 by 842), with a report font of size 20 and
        ' the given elements.
        File.WriteAllText(Path.Combine(folder, "t.rrpt"), "{""paper"":{""width"":595,""height"":842},""font"":{""size"":20},""elements"":[" & elements & "]}")
        Dim report As New Report(jp.co.systembase.json.Json.Read(Path.Combine(folder, "t.rrpt")))
        Dim table As New DataTable()
        For i As Integer = 0 To row.Length - 1
            ' Columns are named f0, f1, … in the order of row, matching the "field" keys of the
            ' elements; the one row makes one page.
            table.Columns.Add("f" & i)
        Next
        table.Rows.Add(row)
        report.Fill(New data.ReportDataSource(table))
        Using fs As New FileStream(Path.Combine(folder, "t.pdf"), FileMode.Create)
            Dim renderer As New PdfRenderer(fs)
            ' With this set, the first test expects the backslash of "C:\" to come out as ¥.
            renderer.Setting.ReplaceBackslashToYen = True
            ' A "rect" is recorded instead of drawn, so the frames that the field renderer asks
            ' for can be checked with their boxes.
            renderer.Setting.ElementRenderers("rect") = New FrameRecorder With {.Frames = frames}
            renderer.Setting.ElementRenderers("field") = New Rnosi.PdfFieldRenderer
            renderer.Setting.ElementRenderers("text") = New EmbeddedText
            renderer.Render(report.GetPages())
        End Using
        ' -bbox writes one element per word with its xMin and yMin; the trailing "-" sends the
        ' output to standard output, which is read in full below.
        Dim psi As New ProcessStartInfo("pdftotext", $"-bbox ""{Path.Combine(folder, "t.pdf")}"" -") With {.UseShellExecute = False, .RedirectStandardOutput = True}
        Using p As Process = Process.Start(psi)
            ' The groups are reordered to text, x, y; yMin may be negative, so its pattern allows
            ' a minus sign.
            Return Regex.Matches(p.StandardOutput.ReadToEnd(), "xMin=""([\d.]+)"" yMin=""(-?[\d.]+)""[^>]*>([^<]+)<").Cast(Of Match).
                Select(Function(m) (m.Groups(3).Value, Double.Parse(m.Groups(1).Value), Double.Parse(m.Groups(2).Value))).ToList()
        End Using
    End Function

    Private Shared Function Box(left As Integer, top As Integer) As String
        ' Each box is 60 wide and 200 tall from its top-left corner; for example, Box(100, 0)
        ' spans x 100–160 and y 0–200.
        Return $"""region"":{{""left"":{left},""top"":{top},""right"":{left + 60},""bottom"":{top + 200}}}"
    End Function

    <Fact>
    Public Sub FieldsDrawTheirFrameThenTheirTextInsideTheMargin()
        Dim chars = Render("{""type"":""field"",""field"":""f0"",""rect"":{}," & Box(0, 0) & "}," &
                           "{""type"":""field"",""field"":""f0"",""rect"":{},""margin"":{""left"":0,""top"":50,""right"":40,""bottom"":0}," & Box(100, 0) & "}," &
                           "{""type"":""field"",""field"":""f1"",""rect"":{}," & Box(200, 0) & "}," &
                           "{""type"":""field"",""field"":""f2""," & Box(300, 0) & "}",
                           {"御", DBNull.Value, "C:\"})
        ' Every frame has the element's own box, the text or no text.
        Assert.Equal({0F, 100F, 200F}, frames.Select(Function(r) r.Left))
        ' Only the first element's text lies left of x 100: the f1 value is DBNull, so it gives no
        ' text, and every other box starts at 100 or beyond.
        Dim plain = chars.Single(Function(c) c.X < 100)
        Dim inset = chars.Single(Function(c) c.Text = "御" AndAlso c.X >= 100)
        ' Worked: a right margin of 40 in a 60-wide box leaves 20, and centring in 20 instead of
        ' 60 moves the character 20 left; with the box 100 further right, that gives plain.X + 80.
        Assert.Equal(plain.X + 100 - 20, inset.X, 0)
        ' The top margin of 50 moves the first character down by exactly 50.
        Assert.Equal(plain.Y + 50, inset.Y, 0)
        ' Only the f2 element starts at 300; it has no "rect" key, which is why the frames stop at
        ' three, yet its text is still drawn.
        Assert.Equal("C:¥", String.Concat(chars.Where(Function(c) c.X > 300).Select(Function(c) c.Text)))
    End Sub

    <Fact>
    Public Sub FieldsTurnedBy90RunAcrossAndTextsTakeEmbeddedData()
        Dim chars = Render("{""type"":""field"",""field"":""f0"",""rotate"":90," & Box(0, 300) & "}," &
                           "{""type"":""text"",""text"":""注{0}""," & Box(200, 0) & "}",
                           {"山田"})
        ' The turned field's box starts at y 300, so its characters are those below 200, where the
        ' text element's box ends.
        Dim turned = chars.Where(Function(c) c.Y > 200).ToList()
        Assert.Equal(2, turned.Count)
        ' Turned by 90, the two characters of 山田 share one line instead of standing one under the
        ' other.
        Assert.Equal(turned(0).Y, turned(1).Y, 0)
        ' 注{0} with the embedded 文 reads 注文.
        Assert.Equal("注文", String.Concat(chars.Where(Function(c) c.Y < 200).Select(Function(c) c.Text)))
    End Sub
End Class
