Imports System.IO.File
Imports System.IO
Imports System.Text
Imports System.Drawing
Imports System.Drawing.Printing
Imports System.Net
Imports System.ComponentModel
Imports jp.co.systembase.report
Imports jp.co.systembase.report.data
Imports jp.co.systembase.report.renderer
Imports jp.co.systembase.report.renderer.gdi
Imports jp.co.systembase.report.renderer.pdf
Imports jp.co.systembase.json


Public Class Form1

    ''' <summary>
    ''' Path of nosi.dat next to the executable. Form1_Load sets it before anything else. The first
    ''' two lines of the file hold the upper and lower text, and Form1_FormClosing rewrites the file
    ''' on exit.
    ''' </summary>
    Dim NosiDatapath As String = ""

    ''' <summary>
    ''' Captured once when the form is created. The expiry checks in OpeningTimer compare against
    ''' this instant, while the remaining-day count there uses Now.
    ''' </summary>
    Dim dtNow As Date = Date.Now
    Dim iYear As Integer = dtNow.Year
    Dim dCreatedDate As Date = dtNow
    Dim strDate As String = dtNow.ToString("yyyy/MM/dd")
    Dim strDate2 As String = dtNow.ToString("yyyyMMdd")
    Dim Winver As String = "unknown"

    ''' <summary>
    ''' Called only from Form1_Load, after the duplicate-instance check. It sets PgPath, which
    ''' 印刷_Click and wordopen_Click build their file paths from. It can end the program through
    ''' Application.Exit at the license check or the expiry check.
    ''' </summary>
    Private Sub OpeningTimer()

        Dim strDirTmp As String

        Dim t As String
        MsgTitle = PgName
        strDirTmp = System.Reflection.Assembly.GetExecutingAssembly().Location
        ' PgPath keeps no trailing backslash, so later paths add "\" themselves.
        Dim lc As Long = strDirTmp.LastIndexOf(Path.DirectorySeparatorChar)
        PgPath = Strings.Left(strDirTmp, lc)
        Console.WriteLine(PgPath)

        Console.WriteLine(Restriction)

        Jyusyo = GetSetting("Rakuhonn", "License", "Jyusyo", "")
        Shotenmei = GetSetting("Rakuhonn", "License", "Shotenmei", "")
        ' If either license value is blank, the registration dialog is shown. The program exits if
        ' they are still blank once it closes.
        If Jyusyo = "" Or Shotenmei = "" Then
            Dim fm1 As New Touroku
            fm1.StartPosition = FormStartPosition.CenterParent
            fm1.ShowDialog()

            If fm1 Is Nothing OrElse fm1.Visible = False Then
                If Jyusyo = "" Or Shotenmei = "" Then
                    Application.Exit()
                End If
            End If
            ' The dialog is released here whether or not the license values were filled in.
            fm1.Dispose()

        End If

        If GetSetting("Rakuhonn", "Nosi", "SetupDate", "") = "" Then
            Call PcUserWriteGo()
        End If

        t = GetSetting("Rakuhonn", "Nosi", "Version", "")
        If t = "" Then
            t = "10.001"
        Else
            If IsNumeric(t) = False Then
                t = "10.001"
            End If
        End If
        ' A missing or non-numeric stored version counts as 10.001, so any stored value other than
        ' VerNo calls PcUserWriteGo.
        If (Val(t) <> Val(VerNo)) Then
            Call PcUserWriteGo()
        End If

        ' インターネットに接続しているかどうかを確認する
        IsWebHelp = False
        ' IsWebHelp becomes True only when the HEAD request returns. GetResponse throws on an
        ' error status, so any failure leaves it False.
        If Net.NetworkInformation.NetworkInterface.GetIsNetworkAvailable() Then
            '接続している
            'HTTP HEADでアクセスする
            Dim strUri As String = "http://www.vendor-site.example"
            Dim resp As Net.HttpWebResponse = Nothing
            Try
                Dim req As Net.HttpWebRequest = Net.WebRequest.Create(strUri)
                req.Method = "HEAD"
                resp = req.GetResponse()
                'HTTPステータスコードの表示
                Console.WriteLine(CType(resp.StatusCode, Integer))
                IsWebHelp = True
            Catch ex As System.Exception
                'インターネットに接続していないか、サーバーが見つからない
            Finally
                If resp IsNot Nothing Then
                    resp.Close()
                End If
            End Try
        End If

        ' Past SupportKigen, only a notice is shown and the program keeps running. Inside it, a
        ' passed VersionKigen exits, and fewer than 150 days left shows the count.
        If SupportKigen > dtNow Then
            If VersionKigen < dtNow Then
                Dim s As String = "「のし印刷」(Ver=" + "10.218" + ")は使用期限を過ぎています。" & vbCrLf &
                                   "長い間のご利用ありがとうございました"
                MsgBox(s, vbInformation, MsgTitle)
                Application.Exit()
            ElseIf DateDiff(DateInterval.Day, Now, VersionKigen) < 150 Then
                Dim s As String = "「のし印刷」(Ver=" + "10.218" + ")は、あと" +
                                CStr(DateDiff(DateInterval.Day, Now, VersionKigen)) + "日で使えなくなります。"
                MsgBox(s, vbInformation, MsgTitle)
            End If
        Else
            '有効期限切れ
            Dim s As String = "本製品のサポート期間は終了しました。"
            MsgBox(s, vbInformation, MsgTitle)
        End If

        LabelVer.Text = "Version : " + VerNo
        ' The M/d format has no zero padding, so early months and days show as one digit.
        LabelKigen.Text = "使用期限 : " + VersionKigen.ToString("yyyy/M/d")

        'ホームページ
        hpURL = "http://www.vendor-site.example"
        helpURL = "http://www.vendor-site.example/rakun/help/"
    End Sub

    ''' <summary>
    ''' Rebuilds both preview bitmaps whenever either box's text changes, and when called from
    ''' クリア_Click. Each call draws onto fresh bitmaps sized to the two PictureBoxes.
    ''' </summary>
    Private Sub 表示() Handles 上段.TextChanged, 下段.TextChanged
        Dim bmp1 As New Bitmap(P上段.Width, P上段.Height) '縦書き用ビットマップ　１段目
        Dim g1 As Graphics = Graphics.FromImage(bmp1)

        Dim bmp2 As New Bitmap(P下段.Width, P下段.Height) '縦書き用ビットマップ　２段目
        Dim g2 As Graphics = Graphics.FromImage(bmp2)

        ' The "@" prefix selects the vertical-writing form of the font, so glyphs suit
        ' DirectionVertical.
        Dim f As New Font("@ＭＳ 明朝", 16, Drawing.FontStyle.Regular)

        Dim sf As New StringFormat

        Dim yoff1 As Integer
        Dim yoff2 As Integer
        ' Each character short of 11 moves the text 10 px down; for example, 5 characters give (11
        ' - 5) * 10 = 60. Text of 11 or more characters would go negative, so it is clamped to 0
        ' below.
        yoff1 = (11 - Len(上段.Text)) * 10
        yoff2 = (11 - Len(下段.Text)) * 10

        If yoff1 < 0 Then
            yoff1 = 0
        End If

        If yoff2 < 0 Then
            yoff2 = 0
        End If

        '縦書きの設定
        sf.FormatFlags = StringFormatFlags.DirectionVertical

        '縦書きで文字列を描画
        g1.DrawString(上段.Text, f, Brushes.Black, 0, yoff1, sf)

        g2.DrawString(下段.Text, f, Brushes.Black, 0, yoff2, sf)
        ' Only the drawing objects are disposed here. The bitmaps are handed to the PictureBoxes
        ' below and must stay alive.
        sf.Dispose()
        f.Dispose()
        g1.Dispose()
        g2.Dispose()

        'PictureBoxに表示する
        If P上段.Image IsNot Nothing Then P上段.Image.Dispose()
        If P下段.Image IsNot Nothing Then P下段.Image.Dispose()
        P上段.Image = bmp1
        P下段.Image = bmp2
    End Sub

    Private Sub クリア_Click(sender As Object, e As EventArgs) Handles クリア.Click
        上段.Text = ""
        下段.Text = ""
        ' Setting Text to "" already raises TextChanged unless a box was empty. The explicit call
        ' makes sure the previews redraw either way.
        Call 表示()
    End Sub

    Private Sub 印刷_Click(sender As Object, e As EventArgs) Handles 印刷.Click

        ' Needs PgPath from OpeningTimer; the layout file sits in the report folder under the
        ' program directory.
        Dim report As Report = New Report(Json.Read(PgPath + "\report\nosi.rrpt"))

        ' The report is filled from the single row that getDataTable builds from the two text
        ' boxes.
        report.Fill(New ReportDataSource(getDataTable()))

        Dim pages As ReportPages = report.GetPages()
        ' An empty report opens no preview.
        If pages.Count <= 0 Then

            Return
        End If

        ' The pages are wrapped in a Printer and shown in a modal preview window.
        Dim printer As Printer = New Printer(pages)
        Dim fmPreview As MyFmPrintPreview = New MyFmPrintPreview(printer)
        fmPreview.ShowDialog()

    End Sub

    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' Errors while loading the saved text are ignored, and the boxes stay as designed.
        Try
            Dim strDirTmp As String
            strDirTmp = System.Reflection.Assembly.GetExecutingAssembly().Location
            Dim lc As Long = strDirTmp.LastIndexOf(Path.DirectorySeparatorChar)
            ' Set before the duplicate check so the path is known even when the form closes early.
            NosiDatapath = Strings.Left(strDirTmp, lc) + "\nosi.dat"

            '2重起動チェック
            If Process.GetProcessesByName(Process.GetCurrentProcess().ProcessName).Length > 1 Then
                MessageBox.Show("多重起動はできません。")
                RemoveHandler Me.FormClosing, AddressOf Form1_FormClosing
                Me.Close()
                Exit Sub
            End If

            ' Runs the license, version and expiry checks before the saved text is loaded.
            Call OpeningTimer()

            If Dir(NosiDatapath) <> "" Then

                Dim cntLine As Long = 1

                Dim s As String '行を読み込み
                ' Shift_JIS matches the encoding Form1_FormClosing writes with.
                Dim objReader As New System.IO.StreamReader(NosiDatapath, System.Text.Encoding.GetEncoding("shift_jis"))
                While (objReader.Peek() > -1)
                    s = objReader.ReadLine()
                    Console.WriteLine(s)
                    '１行取り込む（改行ごとにファイルから１行取り込みTextBoxに書く）
                    Select Case cntLine
                        Case 1
                            上段.Text = s
                        Case 2
                            下段.Text = s

                    End Select
                    '終了
                    If cntLine = 3 Then
                        Exit While
                    End If
                    cntLine += 1
                End While

                '閉じる
                objReader.Close()
            End If
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Builds a one-row table with columns ue and sita, holding the upper and lower text.
    ''' </summary>
    Private Function getDataTable() As DataTable
        Dim dt As DataTable = New DataTable()

        dt.Columns.Add("ue", GetType(String))
        dt.Columns.Add("sita", GetType(String))

        ' A TextBox returns "" rather than Nothing, so Nz passes the text through, and an empty
        ' box yields "".
        dt.Rows.Add(Nz(上段.Text, Nothing), Nz(下段.Text, Nothing))

        Return dt
    End Function

    ''' <summary>
    ''' Returns "" for Nothing or DBNull when no fallback is given; otherwise the value's ToString.
    ''' </summary>
    Private Function Nz(Value As Object, Optional ValueIfNull As Object = Nothing) As String
        Nz = ""
        ' Or evaluates both tests, which is harmless here because neither one throws on Nothing.
        If (IsDBNull(Value) Or Value Is Nothing) Then
            If ValueIfNull Is Nothing Then
                Nz = Microsoft.VisualBasic.Space(0)
            Else

                ' A non-Nothing fallback is converted to String by this assignment.
                Nz = ValueIfNull
            End If
        Else
            Nz = Value.ToString()
        End If
    End Function

    Private Sub Form1_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Dim enc As Encoding = System.Text.Encoding.GetEncoding("shift_jis")

        IO.File.WriteAllLines(NosiDatapath, {上段.Text}, enc)

        IO.File.AppendAllText(NosiDatapath, 下段.Text, enc)
    End Sub

    Private Sub 閉じる_Click(sender As Object, e As EventArgs) Handles 閉じる.Click
        Close()
    End Sub

    Private Sub Htmlhelp_Click(sender As Object, e As EventArgs) Handles Htmlhelp.Click
        ' Same help topic as the title-bar help button.
        ShowHTMLHelp("0701nosihowto")
    End Sub


    Private Sub Form1_HelpButtonClicked(sender As Object, e As CancelEventArgs) Handles Me.HelpButtonClicked

        ShowHTMLHelp("0701nosihowto")

    End Sub

    Private Sub LinkLabel1_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        Me.LinkLabel1.LinkVisited = True
        ' Opens the vendor home page with the system's handler for http links.
        System.Diagnostics.Process.Start("http://www.vendor-site.example/")
    End Sub

    Private Sub wordopen_Click(sender As Object, e As EventArgs) Handles wordopen.Click

        ' The help topic opens first, even when the template turns out to be missing.
        ShowHTMLHelp("0702nosiword")

        If Dir(PgPath + "\のし印刷.docx") = "" Then
            MsgBox("Wordテンプレートファイル（" + PgPath + "\のし印刷.docx) が見つかりません", vbInformation, MsgTitle)
            Exit Sub
        End If

        ' Starting the .docx path relies on the file association to open the template in its
        ' registered application.
        Dim p As System.Diagnostics.Process = New System.Diagnostics.Process
        p.StartInfo.FileName = PgPath + "\のし印刷.docx"
        p.Start()


    End Sub


End Class
