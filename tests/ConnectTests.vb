Public Class ConnectTests
    <Fact>
    Public Sub ConnectShowsIdentityUuidAndTheFetchedFileAndMails()
        Using b As New Bench()
            Dim mails = b.StartMailServer()
            Dim f = b.Start()
            f.AutoRestoreStats.Checked = False
            f.EmailAdress.Text = "pilot@mail.example"
            b.Connect()
            Assert.Equal("Turbine-ECU 031A connected!", f.Status_Label.Text)
            Assert.Equal("LV Boot V13.01", f.Boot_Info_Label.Text)
            Assert.Equal("031A", f.Boot_ID_Label.Text)
            Assert.Equal("B007C0DE", f.Boot_CRC_Label.Text)
            Assert.Equal("LV ECU V2.10", f.Flash_Info_Label.Text)
            Assert.Equal("BADF00D", f.Flash_CRC_Label.Text)
            Assert.Equal("1", f.Flash_Valid_Label.Text)
            Assert.Equal("3A0041001851353039383834", f.Boot_UUID_Label.Text)
            Assert.Equal("DataFile loaded", f.FileFound_Label.Text)
            Assert.Equal("LV ECU V2.11", f.File_Info_Label.Text)
            Assert.Equal("031A", f.File_ID_Label.Text)
            Assert.Equal("16D3B679", f.File_CRC_Label.Text)
            Assert.True(f.ECUProgram_Button.Enabled)
            Bench.WaitFor(Function() Text.RegularExpressions.Regex.Matches(mails.ToString(), "END MESSAGE").Count = 2, 10)
            Assert.Contains("To: pilot@mail.example", mails.ToString())
            Assert.Contains("To: service.user@mail.example", mails.ToString())
            Assert.Contains("Device-connected", mails.ToString())
            Assert.Contains("UUID: 3A0041001851353039383834", mails.ToString())
        End Using
    End Sub

    <Fact>
    Public Sub ConnectWithoutFirmwareFileSaysNotFound()
        Using b As New Bench()
            File.Delete(Path.Combine(b.Dir, "hexfiles", "JC-031A.bin"))
            Dim f = b.Start()
            f.AutoRestoreStats.Checked = False
            b.Connect()
            Assert.Equal("Turbine-ECU 031A connected!", f.Status_Label.Text)
            Assert.Equal("DataFile not found", f.FileFound_Label.Text)
            Assert.All({f.File_Info_Label, f.File_Version_Label, f.File_ID_Label, f.File_CRC_Label}, Sub(l) Assert.Equal("---", l.Text))
        End Using
    End Sub

    <Fact>
    Public Sub AbortEndsAConnectThatFindsNoEcu()
        Using b As New Bench(withEcu:=False)
            Dim f = b.Start()
            Bench.Later(3000, Sub() f.Abort_Button.PerformClick())
            b.Connect()
            Assert.Equal("not connected!", f.Status_Label.Text)
            Assert.False(f.ECUProgram_Button.Enabled)
        End Using
    End Sub
End Class
