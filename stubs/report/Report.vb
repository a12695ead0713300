' Stand-in for the report library (jp.co.systembase.report): a report design read from the plain
' JSON of report\nosi.rrpt, filled from a DataTable, one page for each row.
Imports System.Collections.Generic
Imports System.Data

Namespace jp.co.systembase.report
    ''' <summary>The page size (points) and the elements of a report.</summary>
    Public Class ReportDesign
        Public ReadOnly Desc As component.ElementDesign
        Public ReadOnly Elements As New List(Of component.ElementDesign)

        Public Sub New(desc As Object)
            Me.Desc = New component.ElementDesign(desc)
            For Each e As Object In Me.Desc.Get("elements")
                Elements.Add(New component.ElementDesign(e))
            Next
        End Sub

        Public ReadOnly Property PaperWidth As Single
            Get
                Return CSng(Desc.Child("paper").Get("width"))
            End Get
        End Property

        Public ReadOnly Property PaperHeight As Single
            Get
                Return CSng(Desc.Child("paper").Get("height"))
            End Get
        End Property

        ''' <summary>The element's box, from its "region" (left, top, right, bottom).</summary>
        Public Shared Function RegionOf(design As component.ElementDesign) As component.Region
            Dim r As component.ElementDesign = design.Child("region")
            Return New component.Region(CSng(r.Get("left")), CSng(r.Get("top")), CSng(r.Get("right")), CSng(r.Get("bottom")))
        End Function
    End Class

    ''' <summary>One filled page: each element's data is its field's value in the row.</summary>
    Public Class ReportPage
        Public ReadOnly Row As DataRow

        Public Sub New(row As DataRow)
            Me.Row = row
        End Sub

        Public Function GetData(design As component.ElementDesign) As Object
            If design.IsNull("field") Then Return Nothing
            Dim v As Object = Row(CStr(design.Get("field")))
            Return If(IsDBNull(v), Nothing, v)
        End Function
    End Class

    Public Class ReportPages
        Inherits List(Of ReportPage)
        Public ReadOnly Design As ReportDesign

        Public Sub New(design As ReportDesign)
            Me.Design = design
        End Sub
    End Class

    Public Class Report
        Public ReadOnly Design As ReportDesign
        Private dataSource As data.ReportDataSource

        Public Sub New(desc As Object)
            Design = New ReportDesign(desc)
        End Sub

        Public Sub Fill(dataSource As data.ReportDataSource)
            Me.dataSource = dataSource
        End Sub

        Public Function GetPages() As ReportPages
            Dim pages As New ReportPages(Design)
            For Each row As DataRow In dataSource.Table.Rows
                pages.Add(New ReportPage(row))
            Next
            Return pages
        End Function
    End Class
End Namespace

Namespace jp.co.systembase.report.data
    Public Class ReportDataSource
        Public ReadOnly Table As DataTable

        Public Sub New(table As DataTable)
            Me.Table = table
        End Sub
    End Class
End Namespace

Namespace jp.co.systembase.report.component
    ''' <summary>A box in points.</summary>
    Public Class Region
        Public Left, Top, Right, Bottom As Single

        Public Sub New(left As Single, top As Single, right As Single, bottom As Single)
            Me.Left = left : Me.Top = top : Me.Right = right : Me.Bottom = bottom
        End Sub

        ''' <summary>The box of region inset by the four margins.</summary>
        Public Sub New(region As Region, marginLeft As Single, marginTop As Single, marginRight As Single, marginBottom As Single)
            Me.New(region.Left + marginLeft, region.Top + marginTop, region.Right - marginRight, region.Bottom - marginBottom)
        End Sub

        Public ReadOnly Property Width As Single
            Get
                Return Right - Left
            End Get
        End Property

        Public ReadOnly Property Height As Single
            Get
                Return Bottom - Top
            End Get
        End Property
    End Class

    ''' <summary>One object of the design: its keys are read with Get, IsNull and Child.</summary>
    Public Class ElementDesign
        Private ReadOnly desc As IDictionary(Of String, Object)

        Public Sub New(desc As Object)
            Me.desc = If(TryCast(desc, IDictionary(Of String, Object)), New Dictionary(Of String, Object))
        End Sub

        Public Function IsNull(key As String) As Boolean
            Return Not desc.ContainsKey(key) OrElse desc(key) Is Nothing
        End Function

        Public Function [Get](key As String) As Object
            Return If(IsNull(key), Nothing, desc(key))
        End Function

        ''' <summary>The object under key; an empty one when there is none.</summary>
        Public Function Child(key As String) As ElementDesign
            Return New ElementDesign([Get](key))
        End Function
    End Class
End Namespace

Namespace jp.co.systembase.report.renderer
    Public Class RenderUtil
        ''' <summary>The data as text; Nothing for no data.</summary>
        Public Shared Function Format(reportDesign As ReportDesign, formatterDesign As component.ElementDesign, data As Object) As String
            Return data?.ToString()
        End Function

        ''' <summary>The font that an element's "font" names, else the report's.</summary>
        Public Shared Function FontOf(reportDesign As ReportDesign, design As component.ElementDesign, ByRef name As String) As Single
            Dim f As component.ElementDesign = If(design.IsNull("font"), reportDesign.Desc.Child("font"), design.Child("font"))
            name = CStr(If(f.Get("name"), "IPAMincho"))
            Return CSng(If(f.Get("size"), 12))
        End Function
    End Class
End Namespace

Namespace jp.co.systembase.report.expression
    Public Class EmbeddedTextProcessor
        ''' <summary>Puts each item of data, formatted, in place of {0}, {1}, … in text.</summary>
        Public Function EmbedData(reportDesign As ReportDesign, formatterDesign As component.ElementDesign, text As String, data As ArrayList) As String
            For i As Integer = 0 To data.Count - 1
                text = text.Replace("{" & i & "}", renderer.RenderUtil.Format(reportDesign, formatterDesign, data(i)))
            Next
            Return text
        End Function
    End Class
End Namespace
