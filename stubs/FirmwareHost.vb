' Stand-in for the firmware web host: serves GET /hexfiles/<name> from one folder over HTTP on
' 127.0.0.1, also in the absolute form that a client sends to a proxy, so the program's URL can
' stay as it is (http_proxy points at this host). Any other request gets 404.
Imports System.Net
Imports System.Net.Sockets
Imports System.Text

Public Class FirmwareHost
    Private ReadOnly Folder As String
    Private ReadOnly Listener As TcpListener

    Public Sub New(port As Integer, folder As String)
        Me.Folder = folder
        Listener = New TcpListener(IPAddress.Loopback, port)
        Listener.Start()
    End Sub

    Public ReadOnly Property Port As Integer
        Get
            Return CType(Listener.LocalEndpoint, IPEndPoint).Port
        End Get
    End Property

    ''' <summary>Answers requests one after the other until Stop.</summary>
    Public Sub Run()
        Try
            Do
                Using client = Listener.AcceptTcpClient(), stream = client.GetStream()
                    Dim reader As New StreamReader(stream, Encoding.ASCII)
                    Dim request = If(reader.ReadLine(), "").Split(" "c)
                    Do While If(reader.ReadLine(), "") <> ""
                    Loop
                    Dim target = If(request.Length > 1, request(1), "")
                    If target.StartsWith("http://") Then target = target.Substring(target.IndexOf("/"c, 7))
                    Dim name = If(target.StartsWith("/hexfiles/"), target.Substring(10), "")
                    Dim path = IO.Path.Combine(Folder, name)
                    Dim body As Byte() = Encoding.ASCII.GetBytes("not found")
                    Dim status = "404 Not Found"
                    If request(0) = "GET" And name <> "" And Not name.Contains("/") And Not name.Contains("..") And File.Exists(path) Then
                        body = File.ReadAllBytes(path) : status = "200 OK"
                    End If
                    Dim head = Encoding.ASCII.GetBytes("HTTP/1.0 " & status & vbCrLf & "Content-Type: application/octet-stream" & vbCrLf &
                                                       "Content-Length: " & body.Length & vbCrLf & "Connection: close" & vbCrLf & vbCrLf)
                    stream.Write(head, 0, head.Length) : stream.Write(body, 0, body.Length)
                End Using
            Loop
        Catch ex As SocketException
        Catch ex As ObjectDisposedException
        End Try
    End Sub

    Public Sub [Stop]()
        Listener.Stop()
    End Sub
End Class
