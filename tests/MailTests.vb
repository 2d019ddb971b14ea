Public Class MailTests
    <Fact>
    Public Sub TestmailReachesTheTypedAddress()
        Using b As New Bench(withEcu:=False)
            Dim mails = b.StartMailServer()
            Dim f = b.Start()
            f.EmailAdress.Text = "pilot@mail.example"
            b.Click(f.Button9)
            Bench.WaitFor(Function() mails.ToString().Contains("END MESSAGE"), 10)
            Assert.Contains("To: pilot@mail.example", mails.ToString())
            Assert.Contains("TestMail", mails.ToString())
        End Using
    End Sub

    <Fact>
    Public Sub TestmailWithoutAddressOrServerIsReportedAndTheProgramGoesOn()
        Using b As New Bench(withEcu:=False)
            Dim f = b.Start()
            f.EmailAdress.Text = ""
            b.Click(f.Button9)
            Assert.Contains("Mail 'TestMail' not sent: no email adress", f.TextBox_Info.Text)
            f.EmailAdress.Text = "pilot@mail.example"
            b.Click(f.Button9)
            Assert.Equal(2, Split(f.TextBox_Info.Text, "Mail 'TestMail' not sent").Length - 1)
            Assert.True(f.Button9.Enabled And f.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub EmailAddressIsRememberedForTheNextStart()
        Using b As New Bench(withEcu:=False)
            SaveSetting("LorriViaUpdater", "Settings", "email", "old@mail.example")
            Dim f = b.Start()
            Assert.Equal("old@mail.example", f.EmailAdress.Text)
            f.EmailAdress.Focus()
            Bench.Pump(100)
            f.EmailAdress.Text = "remembered@mail.example"
            f.Connect_Button.Focus()
            Bench.Pump(100)
            WellaNex.My.MyProject.Forms.Form1 = Nothing
            Assert.Equal("remembered@mail.example", b.Start().EmailAdress.Text)
        End Using
    End Sub
End Class
