Imports System.IO

''' <summary>The print and PDF jobs from Form1's 印刷 button through MyFmPrintPreview; pdftotext
''' (poppler-utils) reads what came out.</summary>
Public Class PrintTests
    Implements IDisposable
    Private ReadOnly form As New Rnosi.Form1

    Public Sub New()
        ' Other tests move PgPath to an empty folder, so it is pointed back at the program's
        ' folder here.
        Rnosi.Nosi_main.PgPath = ProgramFolder
        form.上段.Text = "御祝"
        form.下段.Text = "山田太郎"
    End Sub

    Private Shared Function TextOf(pdf As String) As String
        Using p As Process = Process.Start(New ProcessStartInfo("pdftotext", $"""{pdf}"" -") With {.UseShellExecute = False, .RedirectStandardOutput = True})
            ' Whitespace is dropped, so characters that pdftotext puts on separate lines or with
            ' spaces between still join into one string.
            Return String.Concat(p.StandardOutput.ReadToEnd().Where(Function(c) Not Char.IsWhiteSpace(c)))
        End Using
    End Function

    ''' <summary>Opens the preview from 印刷 and runs preview on it.</summary>
    Private Sub Preview(preview As Action(Of Rnosi.MyFmPrintPreview), Optional other As Action(Of Form) = Nothing)
        ' The handler runs from the modal dialog's own message loop: the preview is acted on while
        ' open and then closed, other modal forms go to other, and they are closed when other is
        ' Nothing.
        Using New Dialogs(Sub(f)
                              If TypeOf f Is Rnosi.MyFmPrintPreview Then
                                  preview(f)
                                  f.Close()
                              ElseIf other IsNot Nothing Then
                                  other(f)
                              Else
                                  f.Close()
                              End If
                          End Sub)
            ' Comes back once the handler has closed the modal preview.
            Raise(form.印刷, "OnClick", EventArgs.Empty)
        End Using
    End Sub

    <Fact>
    Public Sub PrintButtonPrintsBothTextsOnThePrinter()
        ' The new PDF is looked for in ~/PDF, compared with the files that were there before.
        Dim outbox As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "PDF")
        Directory.CreateDirectory(outbox)
        Dim before As String() = Directory.GetFiles(outbox)
        Dim previewed As Boolean
        ' The print's own status dialog is left to it.
        Preview(Sub(f)
                    previewed = f.プレビュー.Document IsNot Nothing
                    Raise(f.印刷, "OnClick", EventArgs.Empty)
                End Sub, Sub(f) Return)
        Assert.True(previewed)
        Dim printed As String = Nothing
        ' Polls up to 60 times at 500 ms, about 30 seconds, for a PDF that was not in before.
        For i As Integer = 1 To 60
            printed = Directory.GetFiles(outbox, "*.pdf").Except(before).FirstOrDefault()
            If printed IsNot Nothing Then Exit For
            Threading.Thread.Sleep(500)
        Next
        ' CUPS-PDF may still be writing it.
        Threading.Thread.Sleep(1000)
        Dim text As String = TextOf(printed)
        Assert.Contains("御祝", text)
        Assert.Contains("山田太郎", text)
    End Sub

    <Fact>
    Public Sub PdfButtonWritesBothTextsToTheChosenFile()
        ' A fresh GUID name, so no file left from an earlier run can make the test pass.
        Dim saved As String = Path.Combine(Path.GetTempPath(), $"nosi-{Guid.NewGuid()}.pdf")
        Preview(Sub(f)
                    f.PDF保存.FileName = saved
                    Raise(f.PDF, "OnClick", EventArgs.Empty)
                End Sub,
                Sub(f) f.AcceptButton.PerformClick())
        Dim text As String = TextOf(saved)
        Assert.Contains("御祝", text)
        Assert.Contains("山田太郎", text)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        form.Dispose()
    End Sub
End Class
