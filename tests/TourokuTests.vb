''' <summary>
''' Drives the registration form modally, clicking its button with no fields, then only the shop
''' name, then both; checks that each gap raises its own message, the form stays open meanwhile, and
''' both values are saved to settings.
''' </summary>
Public Class TourokuTests
    <Fact>
    Public Sub RegistrationStaysOpenUntilBothFieldsAreTypedThenSavesThem()
        Rnosi.Nosi_main.Shotenmei = ""
        Rnosi.Nosi_main.Jyusyo = ""
        Dim stayedOpen As Boolean
        Using fm As New Rnosi.Touroku, dialogs As New Dialogs(
            Sub(f)
                If f IsNot fm Then f.Close() : Return
                Raise(fm.Button1, "OnClick", EventArgs.Empty)
                fm.tenmei.Text = "テスト書店"
                Raise(fm.Button1, "OnClick", EventArgs.Empty)
                ' Read after the second click, when only the address is still missing.
                stayedOpen = fm.Visible
                fm.Address.Text = "東京都千代田区"
                Raise(fm.Button1, "OnClick", EventArgs.Empty)
            End Sub)
            fm.ShowDialog()
            Assert.Equal({fm.Text, "書店名を入力してください", "住所を入力してください"}, dialogs.Messages)
        End Using
        Assert.True(stayedOpen)
        Assert.Equal("テスト書店", GetSetting("Rakuhonn", "License", "Shotenmei", ""))
        Assert.Equal("東京都千代田区", GetSetting("Rakuhonn", "License", "Jyusyo", ""))
    End Sub
End Class
