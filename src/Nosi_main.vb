' Holds the program's shared settings and its license check. Restriction reads a key from
' kufuiboto.dat beside the program, and OkRestrit verifies that the key's eighth character is a
' check letter over the first seven. KigenRestrit then turns single key characters into expiry
' dates and a mode value, and writes them into the module's public VersionKigen, TrialKigen,
' SupportKigen and RestrictMode fields. Those fields are only overwritten once the check letter
' matches. ShowHTMLHelp opens a PDF help page from the web or from the local help folder, and
' PdfFieldRenderer draws one report field into a PDF.
Imports jp.co.systembase.report.renderer.pdf.elementrenderer
Imports jp.co.systembase.report.renderer.pdf
Imports jp.co.systembase.report.renderer
Imports jp.co.systembase.report
Imports jp.co.systembase.report.component
Imports System.Diagnostics
Imports System.IO
Imports jp.co.systembase.json
Imports System.IO.Compression

Module Nosi_main
    Public Const VerNo As String = "10.218"
    Public Const VerDate As String = "2022/5/20"

    Public Const PgName As String = "のし印刷"
    Public Const ProgramKey As String = "B"

    Public Const Ftpsvr As String = "ftp.vendor.example"
    Public Const FtpLoginUserName As String = "<FTP_USER>"
    Public Const FtpLoginPassword As String = "<FTP_PASSWORD>"
    Public Const FtpUpfolder As String = "data_lib"
    Public hpURL As String
    Public helpURL As String
    Public Const WebServerURL As String = "http://www.vendor.example"

    Public RestrictMode As Integer = 0
    Public SupportKigen As Date = #5/31/2028#
    Public VersionKigen As Date = #5/31/2024#
    Public TrialKigen As Date = #8/31/2022#
    Public MsgTitle As String
    Public PgPath As String  'プログラムのパス
    Public IsWebHelp As Boolean

    Public Shotenmei As String
    Public Jyusyo As String
    Public RakuUserID As Long
    Public RakuposKey As String

    ''' <summary>
    ''' An empty name falls back to the default how-to PDF; otherwise .pdf is appended. In web mode
    ''' the file name is appended straight to helpURL, so that URL must end with its own separator;
    ''' locally the file is opened only if it exists under the help folder.
    ''' </summary>
    Public Sub ShowHTMLHelp(strhelp As String)
        Dim strF As String
        If strhelp = "" Then
            strF = "0701nosihowto.pdf"

        Else
            strF = strhelp & ".pdf"
        End If
        If IsWebHelp Then
            Call Process.Start(helpURL & strF)

        Else

            ' PDFヘルプファイル表示
            If Dir(PgPath & "\help\" & strF, FileAttribute.Normal) <> "" Then
                Call Process.Start(PgPath & "\help\" & strF)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns False when the key file is missing. Otherwise the Shift_JIS text, stripped of double
    ''' quotes and line breaks, must form exactly the eight-character key that OkRestrit accepts.
    ''' </summary>
    Public Function Restriction() As Boolean
        Dim KufuPath As String = PgPath & "\kufuiboto.dat"
        If Dir(KufuPath, FileAttribute.Normal) = "" Then Return (False)

        '''Release30　以降Mod+++++++++++++++++++++++++++++++++++++++++++++++++++++
        Dim sf As System.Text.Encoding = System.Text.Encoding.GetEncoding("shift_jis")
        Return (OkRestrit(System.IO.File.ReadAllText(KufuPath, sf).Replace(ControlChars.Quote, "").Replace(Environment.NewLine, "")))
        '''Release30　以降Mod+++++++++++++++++++++++++++++++++++++++++++++++++++++

    End Function

    ''' <summary>
    ''' Sums each character's offset from A and appends the letter at that sum mod 26; for example
    ''' ABCDEFG sums 0+1+...+6 = 21 and returns ABCDEFGV. Any length other than 7 yields x, which
    ''' can never equal an eight-character key.
    ''' </summary>
    Private Function Checkdigit7(ByVal strI As String) As String
        Dim cnt As Integer
        Dim fig As Long
        Dim chk As String
        If Len(strI) <> 7 Then
            Checkdigit7 = "x"
            Exit Function
        End If

        For cnt = 1 To 7
            fig = fig + (Asc(Mid(strI, cnt, 1)) - AscW("A"))
        Next

        chk = Chr(AscW("A") + (fig Mod 26))
        Checkdigit7 = strI + chk

    End Function

    ''' <summary>
    ''' Only a key whose trimmed length is 8 and whose last character equals the check letter of its
    ''' first seven reaches the date decoding.
    ''' </summary>
    Public Function OkRestrit(ByVal strR As String) As Boolean
        Dim strS As String

        OkRestrit = False
        ' Release24 以降ﾍｯﾀﾞｰのチェック文字を追加したので
        If Len(Trim(strR)) = 8 Then
            strS = Checkdigit7(Left(strR, 7))
            If strR <> strS Then Exit Function
        Else
            Exit Function

        End If
        ' Release24 ＯＫ　以降ﾍｯﾀﾞｰ

        Return KigenRestrit(strR)

    End Function
    ''' <summary>
    ''' Characters 6 and 2 give the version expiry, 3 and 5 the trial expiry, and 7 and 4 the
    ''' support expiry. Each year character maps to 1999 plus twice its table position, and a month
    ''' position above 12 moves into the next year, so position 14 means month 2 of year+1. The
    ''' stored date is the day before the first of the following month, which is that month's last
    ''' day. An exception returns False but leaves any fields already assigned changed.
    ''' </summary>
    Private Function KigenRestrit(ByVal sR As String) As Boolean

        Try
            Dim nen As Long = YMAsc(Mid(UCase(sR), 6, 1), "Noc") * 2 + 1999
            Dim tuki As Long = YMAsc(Mid(UCase(sR), 2, 1), "Noc")

            If tuki > 12 Then
                tuki = tuki - 12
                nen = nen + 1
            End If
            Dim dWork As Date = DateSerial(nen, tuki + 1, 1)
            VersionKigen = dWork.AddDays(-1)

            '　試用
            nen = YMAsc(Mid(UCase(sR), 3, 1), "Noc") * 2 + 1999
            tuki = YMAsc(Mid(UCase(sR), 5, 1), "Noc")

            If tuki > 12 Then
                tuki = tuki - 12
                nen = nen + 1
            End If
            dWork = DateSerial(nen, tuki + 1, 1)
            TrialKigen = dWork.AddDays(-1)

            '　サポート期限
            nen = YMAsc(Mid(UCase(sR), 7, 1), "Noc") * 2 + 1999
            tuki = YMAsc(Mid(UCase(sR), 4, 1), "Noc")

            If tuki > 12 Then
                tuki = tuki - 12
                nen = nen + 1
            End If
            dWork = DateSerial(nen, tuki + 1, 1)
            SupportKigen = dWork.AddDays(-1)


            ' The first character selects the mode: H stores the character code of I (73), Y
            ' stores 8, and anything else stores 0.
            Select Case UCase(Left(sR, 1))
                Case "H"
                    RestrictMode = AscW("I")
                Case "Y"
                    RestrictMode = 8
                Case Else
                    RestrictMode = 0
            End Select

            Return True


        Catch ex As Exception
            Console.WriteLine(ex.Message)
            Return False
        End Try


    End Function

    ''' <summary>
    ''' Returns the 1-based position of the character in the table chosen by Kata, ignoring case, or
    ''' 0 when it is absent; a 0 year position yields 1999, and a 0 month yields the December
    ''' before.
    ''' </summary>
    Private Function YMAsc(ByVal strAtai As String, ByVal Kata As String) As Long
        Dim strV As String
        Select Case Kata
            Case "Pos"
                strV = "IWANEHDKURMOTSXZQCFJYPLVGB"
            Case "Gds"
                strV = "EKMRNPSYVAOHXCFQBGJTZIUWLD"
            Case "Noc"
                strV = "JSNFHCGPKDUQLVBYAZMOXREWIT"
            Case Else
                strV = "RZSXTYUWBNPVHMFIQLDKOAECGJ"

        End Select
        YMAsc = InStr(1, strV, strAtai, CompareMethod.Text)

    End Function

End Module

''' <summary>
''' Element renderer for report fields: the optional rectangle is drawn first so the text lies over
''' it, then the formatted value is drawn as PdfText.
''' </summary>
Public Class PdfFieldRenderer
    Implements IElementRenderer


    ''' <summary>
    ''' フィールドを出力します.
    ''' </summary>
    ''' <param name="renderer">レンダラー</param>
    ''' <param name="reportDesign">レポート定義</param>
    ''' <param name="region">描画範囲</param>
    ''' <param name="design">要素定義</param>
    ''' <param name="data">データ</param>
    ''' <remarks></remarks>

    Public Sub Render(renderer As PdfRenderer, reportDesign As ReportDesign, region As Region, design As ElementDesign, data As Object) Implements IElementRenderer.Render

        ' 矩形を出力
        If design.IsNull("rect") = False Then renderer.Setting.GetElementRenderer("rect").Render(renderer, reportDesign, region, design.Child("rect"), Nothing)

        ' テキストを出力
        Dim str As String = RenderUtil.Format(reportDesign, design.Child("formatter"), data)
        ' When the formatter yields Nothing, only the rectangle is output.
        If str Is Nothing Then Exit Sub
        Dim region2 As Region = region
        ' The margin child shrinks the drawing area by left, top, right and bottom; without it the
        ' text uses the full region.
        If design.IsNull("margin") = False Then
            Dim child As ElementDesign = design.Child("margin")
            region2 = New Region(region, CType(child.Get("left"), Single), CType(child.Get("top"), Single), CType(child.Get("right"), Single), CType(child.Get("bottom"), Single))
        End If

        If renderer.Setting.ReplaceBackslashToYen Then

            str = str.Replace("\", "¥")
        End If

        Dim text As PdfText = New PdfText()

        text.Initialize(renderer, reportDesign, region2, design, str)


        Dim rotate As Single = 0
        If design.IsNull("rotate") = False Then

            ' Degrees become negated radians and form the matrix cos, sin, -sin, cos; 90 gives
            ' -π/2 and the matrix 0, -1, 1, 0.
            rotate = -Math.PI * design.Get("rotate") / 180
            Dim l As List(Of Single) = New List(Of Single)()
            l.Add(Math.Cos(rotate))
            l.Add(Math.Sin(rotate))
            l.Add(-Math.Sin(rotate))
            l.Add(Math.Cos(rotate))
            text.TextMatrix = l

        End If

        ' The matrix is assigned before Draw so that the rotation takes effect.
        text.Draw()

    End Sub


End Class
