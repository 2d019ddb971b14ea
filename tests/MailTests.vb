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
End Class
