Public Class ProgramTests
    ' A firmware image with the 28-byte trailer that ShwFileInfo reads.
    Private Shared Sub WriteFirmware(b As Bench, idLow As Byte, crc As UInteger)
        Dim image(4999) As Byte
        Dim trailer = Text.Encoding.ASCII.GetBytes("LV ECU V2.11".PadRight(16, ChrW(0))).
            Concat({idLow, 3, 0, 11, 2, 0, 255, 255}).Concat(BitConverter.GetBytes(crc)).ToArray()
        trailer.CopyTo(image, 5000 - 28)
        File.WriteAllBytes(Path.Combine(b.Dir, "hexfiles", "JC-031A.bin"), image)
    End Sub

    <Fact>
    Public Sub ProgramDeviceSendsEveryPageThenRestartsTheEcu()
        Using b As New Bench()
            Dim f = b.Start()
            f.AutoRestoreStats.Checked = False
            b.Connect()
            b.Answers.Enqueue("Yes")   ' Re-Start device now ?
            b.Click(f.ECUProgram_Button)
            Assert.Equal("disconnected!", f.Status_Label.Text)
            Assert.True(b.Ecu.InApplication)
            Assert.Equal("LV ECU V2.11", b.Ecu.Flash(0))
            Assert.Equal("16D3B679", b.Ecu.Flash(7))
            Assert.Contains("Page: 2 prg ok!", f.RS232Sent_TextBox.Text)
            b.Connect()
            Assert.Equal("LV ECU V2.11", f.Flash_Info_Label.Text)
            Assert.Equal("2.11", f.Flash_Version_Label.Text)
            Assert.Equal("16D3B679", f.Flash_CRC_Label.Text)
        End Using
    End Sub

    <Fact>
    Public Sub ProgramDeviceWarnsWhenTheFileIsNotNewer()
        Using b As New Bench()
            b.Ecu.Flash = {"LV ECU V2.11", "1A", "03", "0B00", "0002", "FF", "FF", "16D3B679", "1"}
            Dim f = b.Start()
            f.AutoRestoreStats.Checked = False
            b.Connect()
            b.Answers.Enqueue("Cancel")
            b.Click(f.ECUProgram_Button)
            Assert.StartsWith("WARNING: Current version of ECU is greater or equal", b.Dialogs.Single())
            Assert.Empty(b.Ecu.Pages)
            Assert.False(b.Ecu.InApplication)
            Assert.Equal("Turbine-ECU 031A connected!", f.Status_Label.Text)
        End Using
    End Sub

    <Fact>
    Public Sub ProgramDeviceRefusesAFileForOtherHardware()
        Using b As New Bench()
            WriteFirmware(b, &H1B, &H12345678UI)
            Dim f = b.Start()
            f.AutoRestoreStats.Checked = False
            b.Connect()
            Assert.Equal("031B", f.File_ID_Label.Text)
            b.Click(f.ECUProgram_Button)
            Assert.StartsWith("Selected file is not compatible with hardware!", b.Dialogs.Single())
            Assert.Empty(b.Ecu.Pages)
            Assert.Equal("LV ECU V2.10", b.Ecu.Flash(0))
        End Using
    End Sub
End Class
