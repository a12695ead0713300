Imports System.IO
Imports jp.co.systembase.report.renderer.gdi
Imports jp.co.systembase.report.renderer.pdf

Public Class MyFmPrintPreview
    ''' <summary>
    ''' The printer serves two purposes: its PrintDocument feeds both the preview control and the 印刷
    ''' button, and its Pages are what the PDF button renders, so one set of pages backs printing,
    ''' preview and saving.
    ''' </summary>
    Private ReadOnly printer As Printer

    Public Sub New(printer As Printer)
        InitializeComponent()
        Me.printer = printer
        プレビュー.Document = printer.PrintDocument
    End Sub

    Private Sub 印刷_Click(sender As Object, e As EventArgs) Handles 印刷.Click
        ' Mono's preview leaves its own print controller on the document: print to the printer.
        printer.PrintDocument.PrintController = New Printing.StandardPrintController
        printer.PrintDocument.Print()
    End Sub

    Private Sub PDF_Click(sender As Object, e As EventArgs) Handles PDF.Click
        ' A cancelled dialog ends here and leaves any file on disk untouched; only OK goes on to
        ' FileMode.Create, which overwrites a file of the chosen name.
        If PDF保存.ShowDialog(Me) <> DialogResult.OK Then Exit Sub

        Using fs As New FileStream(PDF保存.FileName, FileMode.Create)
            Dim renderer As New PdfRenderer(fs)
            ' The design's field and text element types are mapped to this program's renderers;
            ' any other type keeps whatever entry the setting already holds.
            renderer.Setting.ElementRenderers("field") = New PdfFieldRenderer
            renderer.Setting.ElementRenderers("text") = New PdfTextRenderer
            ' Render runs inside the Using, so the stream stays open while the document is written
            ' and is closed right after.
            renderer.Render(printer.Pages)
        End Using
    End Sub

    Private Sub 閉じる_Click(sender As Object, e As EventArgs) Handles 閉じる.Click
        Close()
    End Sub
End Class
