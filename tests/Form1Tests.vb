Imports System.ComponentModel
Imports System.IO
Imports System.Reflection

''' <summary>Jobs behind the expiry check: Form1 is made and its handlers run without its Load.</summary>
Public Class Form1Tests
    Implements IDisposable
    ''' <summary>
    ''' xUnit builds this class once per test, so each test gets a fresh Form1, and Dispose below
    ''' frees it.
    ''' </summary>
    Private ReadOnly form As New Rnosi.Form1
    ''' <summary>
    ''' The folder holds neither the guide nor the Word template, so lookups there fail. The closing
    ''' test still writes nosi.dat into it, and the second-copy test writes its copy of sleep there.
    ''' </summary>
    Private ReadOnly emptyFolder As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "rnosi-empty")).FullName

    Public Sub New()
        ' The web-help flag is shared state, and the help test sets it to True, so it is cleared
        ' again for each test.
        Rnosi.Nosi_main.IsWebHelp = False
    End Sub

    <Fact>
    Public Sub TypingDrawsEachLineIntoANewBitmapOfItsBox()
        form.上段.Text = "御祝"
        ' Each picture box's image matches the box's own size, for a short line and for a long one
        ' alike.
        Assert.Equal(form.P上段.Size, form.P上段.Image.Size)
        form.下段.Text = "十二文字より長い名前を入れてみる"
        Assert.Equal(form.P下段.Size, form.P下段.Image.Size)
    End Sub

    <Fact>
    Public Sub ClearEmptiesBothBoxesAndRedraws()
        form.上段.Text = "御祝"
        form.下段.Text = "山田"
        Dim drawn As Drawing.Image = form.P上段.Image
        Raise(form.クリア, "OnClick", EventArgs.Empty)
        Assert.Equal("", form.上段.Text & form.下段.Text)
        ' NotSame shows that clearing made a new image rather than keeping the one drawn before.
        Assert.NotSame(drawn, form.P上段.Image)
    End Sub

    <Fact>
    Public Sub ClosingWritesBothLinesInShiftJis()
        Dim saved As String = Path.Combine(emptyFolder, "nosi.dat")
        SetField(form, "NosiDatapath", saved)
        ' An empty upper box still takes the first line.
        form.下段.Text = "山田太郎"
        ' The protected OnFormClosing is raised directly, so no close is needed; the file is then
        ' read back as Shift_JIS lines.
        Raise(form, "OnFormClosing", New FormClosingEventArgs(CloseReason.UserClosing, False))
        Assert.Equal({"", "山田太郎"}, File.ReadAllLines(saved, Text.Encoding.GetEncoding("shift_jis")))
        form.上段.Text = "御祝"
        ' Reading Handle creates the form's window handle before the close button is clicked.
        Assert.NotEqual(IntPtr.Zero, form.Handle)
        Raise(form.閉じる, "OnClick", EventArgs.Empty)
        ' The second save replaces the file's lines rather than appending to them: exactly two
        ' lines, both with the new text.
        Assert.Equal({"御祝", "山田太郎"}, File.ReadAllLines(saved, Text.Encoding.GetEncoding("shift_jis")))
    End Sub

    ''' <summary>Debian's Mono throws from Process.Start (see JOBS.md): that throw shows the call was reached.</summary>
    <Fact>
    Public Sub HelpOpensTheGuideOnlyWhenItIsBesideTheProgram()
        Rnosi.Nosi_main.PgPath = emptyFolder
        ' With PgPath on the empty folder the click returns without an exception.
        Raise(form.Htmlhelp, "OnClick", EventArgs.Empty)
        Rnosi.Nosi_main.PgPath = ProgramFolder
        ' Reflection wraps the handler's exception in TargetInvocationException, and its inner
        ' exception is the Win32Exception thrown by Process.Start.
        Assert.IsType(Of Win32Exception)(Assert.Throws(Of TargetInvocationException)(Sub() Raise(form.Htmlhelp, "OnClick", EventArgs.Empty)).InnerException)
        ' The form's help button and Touroku's help button are checked the same way: each throws
        ' once the guide is beside the program.
        Assert.Throws(Of TargetInvocationException)(Sub() Raise(form, "OnHelpButtonClicked", New CancelEventArgs))
        Using fm As New Rnosi.Touroku
            Assert.Throws(Of TargetInvocationException)(Sub() Raise(fm, "OnHelpButtonClicked", New CancelEventArgs))
        End Using
        ' When the web check answered, the guide is opened from the site even with no file here.
        Rnosi.Nosi_main.PgPath = emptyFolder
        Rnosi.Nosi_main.IsWebHelp = True
        Assert.Throws(Of TargetInvocationException)(Sub() Raise(form.Htmlhelp, "OnClick", EventArgs.Empty))
    End Sub

    <Fact>
    Public Sub HomePageLinkGoesToTheVendorSite()
        ' The click throws, yet LinkVisited is still True, so the link is marked visited before
        ' the call that throws.
        Assert.Throws(Of TargetInvocationException)(Sub() Raise(form.LinkLabel1, "OnLinkClicked", New LinkLabelLinkClickedEventArgs(form.LinkLabel1.Links(0))))
        Assert.True(form.LinkLabel1.LinkVisited)
    End Sub

    <Fact>
    Public Sub WordWithoutItsTemplateSaysSo()
        Rnosi.Nosi_main.PgPath = emptyFolder
        Using dialogs As New Dialogs()
            Raise(form.wordopen, "OnClick", EventArgs.Empty)
            ' Single also asserts that exactly one dialog appeared while the click ran.
            Assert.Contains("のし印刷.docx) が見つかりません", dialogs.Messages.Single())
        End Using
    End Sub

    ''' <summary>Under Mono another Mono program's name reads "mono-sgen", so a process of this
    ''' program's name is made from a copy of sleep.</summary>
    <Fact>
    Public Sub ASecondCopySaysSoAndCloses()
        Dim twin As String = Path.Combine(emptyFolder, Process.GetCurrentProcess().ProcessName)
        ' Passing True overwrites a copy left by an earlier run.
        File.Copy("/bin/sleep", twin, True)
        Using other As Process = Process.Start(twin, "30"), dialogs As New Dialogs()
            Try
                ' Half a second gives the copied process time to start before Show runs the form's
                ' start-up.
                Threading.Thread.Sleep(500)
                form.Show()
            Finally
                ' Killed in Finally so that the 30-second sleeper never outlives a failing Show.
                other.Kill()
            End Try
            Assert.Equal({"多重起動はできません。"}, dialogs.Messages)
        End Using
        ' After the notice the form has disposed of itself, before this class's Dispose runs.
        Assert.True(form.IsDisposed)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        form.Dispose()
    End Sub
End Class
