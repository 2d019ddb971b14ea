Imports System.Collections.Concurrent
Imports System.Threading

Public Class ProtocolTests
    ' Plays the ECU's text protocol with the faults that are queued: "corrupt" echoes a wrong
    ' line, "silent" echoes and answers nothing, "pr" answers a range error, "ok" answers OK.
    Private Shared Sub Peer(portPath As String, faults As ConcurrentQueue(Of String))
        Dim input As New FileStream(portPath, FileMode.Open, FileAccess.Read, FileShare.ReadWrite, 1)
        Dim output As New FileStream(portPath, FileMode.Open, FileAccess.Write, FileShare.ReadWrite, 1)
        Dim line = ""
        Try
            Do
                Dim c = input.ReadByte()
                If c < 0 Then Exit Do
                If c <> 13 Then line &= ChrW(c) : Continue Do
                Dim fault = "ok"
                faults.TryDequeue(fault)
                Dim reply = If(fault = "corrupt", "1,RTX,0", line) & vbCr
                If fault = "ok" Then reply &= "1,RTY,OK" & vbCr
                If fault = "pr" Then reply &= "1,WPA,PR" & vbCr
                Dim bytes = Text.Encoding.ASCII.GetBytes(reply)
                output.Write(bytes, 0, bytes.Length) : output.Flush()
                line = ""
            Loop
        Catch ex As IOException
        End Try
    End Sub

    <Fact>
    Public Sub CorruptEchoIsRetriedSilenceTimesOutAndRangeErrorEnds()
        Using b As New Bench(withEcu:=False)
            Dim faults As New ConcurrentQueue(Of String)({"corrupt", "ok", "silent", "silent", "silent", "silent", "pr"})
            Dim t As New Thread(Sub() Peer(b.Dir & "/ecu", faults)) With {.IsBackground = True}
            t.Start()
            Dim f = b.Start()
            If f.SerialPort1.PortName <> Bench.PortName Then b.Click(f.ChangeComPort_Button)
            Dim rs232 = WellaNex.My.MyProject.Forms.RS232

            f.SendBefAndGetHS("1,RTY,0")
            Assert.Equal(0, f.ECU_Error_g)
            Assert.Equal(1, f.Echo_Err_Cnt)
            Assert.Equal(" 1", rs232.TotalErrCnt_Label.Text)
            Assert.Contains("EchoErr, retry-->", rs232.send.Text)

            f.SendBefAndGetHS("1,RTY,0")
            Assert.Equal(1, f.ECU_Error_g)
            Assert.Equal("RS232 Error: Timeout", rs232.RS232InfoL.Text)
            Assert.Equal(" 4", rs232.TotalErrCnt_Label.Text)

            f.SendBefAndGetHS("1,WPA, 3, 0,999999")
            Assert.Equal(2, f.ECU_Error_g)
            Assert.Equal("Parameter Range Error", b.Dialogs.Single())
            Assert.Equal("RS232 Error: Parameter range", rs232.RS232InfoL.Text)
        End Using
    End Sub
End Class
