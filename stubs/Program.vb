' Starts a stand-in: "ecu <pty path> <data file>" (the ECU, EcuStub.vb) or
' "web <port> <folder>" (the firmware web host, FirmwareHost.vb).
Public Module Program
    Public Sub Main(args As String())
        If args.Length = 3 AndAlso args(0) = "ecu" Then
            Dim ecu As New EcuStub(args(2))
            ecu.Run(args(1))
        ElseIf args.Length = 3 AndAlso args(0) = "web" Then
            Dim host As New FirmwareHost(CInt(args(1)), args(2))
            host.Run()
        Else
            Console.Error.WriteLine("usage: Stubs.exe ecu <pty> <data file> | web <port> <folder>")
            Environment.Exit(2)
        End If
    End Sub
End Module
