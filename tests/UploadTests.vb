Imports System.IO

''' <summary>Runs inside stubs/serve.sh, whose FTP stand-in serves $FTP_ROOT.</summary>
Public Class UploadTests
    ''' <summary>
    ''' Folder under the served FTP root where uploads are expected, inside its "0" subfolder.
    ''' </summary>
    Private ReadOnly dataLib As String = Path.Combine(Environment.GetEnvironmentVariable("FTP_ROOT"), "data_lib")

    Public Sub New()
        Rnosi.Nosi_main.PgPath = ProgramFolder
        Rnosi.Nosi_main.Shotenmei = "テスト書店"
        Rnosi.Nosi_main.Jyusyo = "東京都千代田区"
        ' Cleared so the date written by a successful upload, or its absence, can be checked.
        SaveSetting("Rakuhonn", "Nosi", "SetupDate", "")
        ' Removes earlier uploads so Single() below finds exactly this test's file.
        If Directory.Exists(Path.Combine(dataLib, "0")) Then Directory.Delete(Path.Combine(dataLib, "0"), True)
    End Sub

    <Fact>
    Public Sub UserInfoGoesUpAsDatAndTheLocalFileIsDeleted()
        Assert.True(Rnosi.FTP.PcUserWriteGo())
        Dim sent As String = Directory.GetFiles(Path.Combine(dataLib, "0"), "XB0000*.dat").Single()
        Dim lines As String() = File.ReadAllLines(sent, Text.Encoding.GetEncoding("shift_jis"))
        Assert.Contains("書店名 = テスト書店", lines)
        Assert.Contains("住所 = 東京都千代田区", lines)
        ' The local XB*.txt copy in the program folder must be gone after the upload.
        Assert.Empty(Directory.GetFiles(ProgramFolder, "XB*.txt"))
        Assert.Equal("-1", GetSetting("Rakuhonn", "License", "FtpLog", ""))
        Assert.Equal(Date.Now.ToString("yyyy/MM/dd"), GetSetting("Rakuhonn", "Nosi", "SetupDate", ""))
    End Sub

    <Fact>
    Public Sub WithoutDataLibOnTheServerNothingGoesUp()
        ' Renamed rather than deleted so Finally can put it back for the other tests.
        Directory.Move(dataLib, dataLib & "-away")
        Try
            Rnosi.FTP.PcUserWriteGo()
        Finally
            Directory.Move(dataLib & "-away", dataLib)
        End Try
        Assert.Equal("0", GetSetting("Rakuhonn", "License", "FtpLog", ""))
        ' SetupDate stays empty here, unlike the dated value after a successful upload.
        Assert.Equal("", GetSetting("Rakuhonn", "Nosi", "SetupDate", ""))
    End Sub
End Class
