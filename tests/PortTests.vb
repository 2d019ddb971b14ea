Public Class PortTests
    <Fact>
    Public Sub ChangeComPortOpensTheNextListedPort()
        Using b As New Bench(withEcu:=False)
            Dim f = b.Start()
            Assert.True(f.ListBox1.Items.Count >= 2)
            Assert.True(f.ChangeComPort_Button.Enabled)
            b.Click(f.ChangeComPort_Button)
            Assert.Equal(f.ListBox1.Items(1), f.Label_UsedPort.Text)
            Assert.Equal(f.ListBox1.Items(1), f.SerialPort1.PortName)
            Assert.True(f.SerialPort1.IsOpen)
        End Using
    End Sub

    <Fact>
    Public Sub CloseComPortClosesThePort()
        Using b As New Bench(withEcu:=False)
            Dim f = b.Start()
            b.Click(f.ClosePort_Button)
            Assert.False(f.SerialPort1.IsOpen)
            Assert.Equal("---", f.Label_UsedPort.Text)
        End Using
    End Sub

    <Fact>
    Public Sub APortThatIsGoneIsReportedAndLeftClosed()
        Const Gone As String = "/dev/ttyUSB7"
        Using b As New Bench(withEcu:=False)
            Process.Start("ln", "-sf /dev/pts/gone " & Gone).WaitForExit()
            Try
                Dim f = b.Start()
                f.Actual_UsedComIdx_G = f.ListBox1.Items.IndexOf(Gone)
                b.Click(f.ChangeComPort_Button)
                Assert.StartsWith("Serial Port Open Error", b.Dialogs.Last())
                Assert.Equal("---", f.Label_UsedPort.Text)
                Assert.False(f.SerialPort1.IsOpen)
            Finally
                File.Delete(Gone)
            End Try
        End Using
    End Sub
End Class
