Public Class StartTests
    <Fact>
    Public Sub RegisteredShopStartsAndStopsAtTheExpiryNotice()
        SaveSetting("Rakuhonn", "License", "Shotenmei", "テスト書店")
        SaveSetting("Rakuhonn", "License", "Jyusyo", "東京都")
        Using dialogs As New Dialogs(), form As New Rnosi.Form1
            form.Show()
            Assert.Contains(dialogs.Messages, Function(m) m.Contains("使用期限を過ぎています"))
            Assert.False(form.Visible)
            ' Takes the quit message that Application.Exit posted, so that later dialogs open.
            Application.DoEvents()
        End Using
        Assert.Equal(ProgramFolder, Rnosi.Nosi_main.PgPath)
        ' The web stand-in answered the check, so help goes to the site.
        Assert.True(Rnosi.Nosi_main.IsWebHelp)
    End Sub
End Class
