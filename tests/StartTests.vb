Public Class StartTests
    <Fact>
    Public Sub StartListsPortsOpensTheFirstAndShowsTheLimitedView()
        Using b As New Bench(withEcu:=False)
            Dim f = b.Start()
            Assert.Contains(Bench.PortName, f.ListBox1.Items.Cast(Of String))
            Assert.Equal(f.ListBox1.Items(0), f.Label_UsedPort.Text)
            Assert.True(f.SerialPort1.IsOpen)
            Assert.Equal("---", f.Status_Label.Text)
            Assert.All({f.Boot_Info_Label, f.Flash_ID_Label, f.File_CRC_Label}, Sub(l) Assert.Equal("---", l.Text))
            Assert.False(f.Button1.Visible Or f.Button4.Visible Or f.Button8.Visible)
            Assert.True(f.Connect_Button.Visible And f.Button5.Visible)
        End Using
    End Sub
End Class
