''' <summary>
''' Edits the bookshop name and address, starting from the values held in Nosi_main. Every way of
''' closing, including Button1, passes through the FormClosing check. A valid close copies both
''' values back to Nosi_main and stores them with SaveSetting. An empty field cancels the close and
''' keeps the form open.
''' </summary>
Public Class Touroku
    Private Sub Touroku_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        '書店登録
        tenmei.Text = Nosi_main.Shotenmei
        Address.Text = Nosi_main.Jyusyo
    End Sub
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Close()
    End Sub

    Private Sub Touroku_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' The name is checked before the address, so each attempt shows at most one message.
        If tenmei.Text = "" Or IsDBNull(tenmei.Text) Then
            MsgBox("書店名を入力してください", MsgBoxStyle.Information, Nosi_main.MsgTitle)
            e.Cancel = True
        ElseIf Address.Text = "" Or IsDBNull(Address.Text) Then
            MsgBox("住所を入力してください", MsgBoxStyle.Information, Nosi_main.MsgTitle)
            e.Cancel = True
        End If
        ' The close was cancelled, so nothing is saved.
        If e.Cancel Then Exit Sub
        Nosi_main.Shotenmei = tenmei.Text
        Nosi_main.Jyusyo = Address.Text
        SaveSetting("Rakuhonn", "License", "Jyusyo", Nosi_main.Jyusyo)
        SaveSetting("Rakuhonn", "License", "Shotenmei", Nosi_main.Shotenmei)
    End Sub
    Private Sub Touroku_HelpButtonClicked(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.HelpButtonClicked
        Nosi_main.ShowHTMLHelp("0701nosihowto")
    End Sub
End Class
