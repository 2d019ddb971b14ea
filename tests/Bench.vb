' Test bench: the serial cable (socat), the ECU and firmware host stand-ins run in-process, the
' program's main window created as the program creates it, and a user who answers its dialogs.
Imports System.Threading
Imports Stubs

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class Bench
    Implements IDisposable

    Public Const PortName As String = "/dev/ttyUSB9"
    Public ReadOnly Dir As String = Path.Combine(Path.GetTempPath(), "wellanex-" & Guid.NewGuid().ToString("N"))
    Public Ecu As EcuStub
    Public Host As FirmwareHost
    Public Form As WellaNex.Form1
    Public ReadOnly Answers As New Queue(Of String)
    Public ReadOnly Dialogs As New List(Of String)
    Private ReadOnly Cable As Process
    Private Mail As Process
    Private ReadOnly User As New Windows.Forms.Timer With {.Interval = 100}

    ''' <summary>Cable and firmware host; the ECU stand-in only when withEcu.</summary>
    Public Sub New(Optional withEcu As Boolean = True)
        ' run.sh test puts a sink in place of /dev/ttyS0, the console, which the program would
        ' otherwise open when it steps through the ports.
        If Environment.GetEnvironmentVariable("WELLANEX_NS") <> "1" Then Throw New InvalidOperationException("run the tests with: bash run.sh test")
        Directory.CreateDirectory(Path.Combine(Dir, "hexfiles"))
        For Each f In Directory.GetFiles(Path.Combine(StubsDir, "hexfiles"))
            File.Copy(f, Path.Combine(Dir, "hexfiles", Path.GetFileName(f)))
        Next
        Cable = Process.Start(New ProcessStartInfo("socat", $"pty,raw,echo=0,link={PortName} pty,raw,echo=0,link={Dir}/ecu") With {.UseShellExecute = False})
        WaitFor(Function() File.Exists(PortName) And File.Exists(Dir & "/ecu"), 10)
        If withEcu Then
            Ecu = New EcuStub(Path.Combine(StubsDir, "ecu-data.txt"))
            Dim t As New Thread(Sub() Ecu.Run(Dir & "/ecu")) With {.IsBackground = True}
            t.Start()
        End If
        Host = New FirmwareHost(0, Path.Combine(Dir, "hexfiles"))
        Dim h As New Thread(AddressOf Host.Run) With {.IsBackground = True}
        h.Start()
        AddHandler User.Tick, AddressOf AnswerDialog
        User.Start()
    End Sub

    Public Shared ReadOnly Property StubsDir As String
        Get
            Return Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "stubs"))
        End Get
    End Property

    ''' <summary>Opens the main window as the program does (My.Forms), in the exe's folder.</summary>
    Public Function Start() As WellaNex.Form1
        Environment.CurrentDirectory = Application.StartupPath
        Form = WellaNex.My.MyProject.Forms.Form1
        Form.remoteUri = $"http://127.0.0.1:{Host.Port}/hexfiles/"
        Form.Show()
        Pump(300)
        Return Form
    End Function

    ''' <summary>Runs action on the UI thread after ms, e.g. a click while another click is busy.</summary>
    Public Shared Sub Later(ms As Integer, action As Action)
        Dim t As New Windows.Forms.Timer With {.Interval = ms}
        AddHandler t.Tick, Sub()
                               t.Stop() : action()
                           End Sub
        t.Start()
    End Sub

    ''' <summary>Starts Python's smtpd DebuggingServer on the port of the tests' App.config.</summary>
    Public Function StartMailServer() As Text.StringBuilder
        Dim out As New Text.StringBuilder
        Mail = New Process With {.StartInfo = New ProcessStartInfo("python3", "-u -m smtpd -n -c DebuggingServer localhost:2526") With {
            .UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True}}
        AddHandler Mail.OutputDataReceived, Sub(o, e)
                                                SyncLock out
                                                    out.AppendLine(e.Data)
                                                End SyncLock
                                            End Sub
        Mail.Start() : Mail.BeginOutputReadLine() : Mail.BeginErrorReadLine()
        WaitFor(Function()
                    Try
                        Using c As New Net.Sockets.TcpClient("localhost", 2526)
                        End Using
                        Return True
                    Catch ex As Net.Sockets.SocketException
                        Return False
                    End Try
                End Function, 20)
        Return out
    End Function

    Public Sub Click(b As Button)
        b.PerformClick()
        Pump(100)
    End Sub

    ''' <summary>Clicks the main window's connect button and waits until it is done.</summary>
    Public Sub Connect()
        Click(Form.Connect_Button)
        WaitFor(Function() Form.Connect_Button.Enabled, 60)
    End Sub

    Public Shared Sub Pump(ms As Integer)
        Dim until = DateTime.Now.AddMilliseconds(ms)
        Do While DateTime.Now < until
            Application.DoEvents() : Thread.Sleep(5)
        Loop
    End Sub

    Public Shared Sub WaitFor(cond As Func(Of Boolean), seconds As Integer)
        Dim until = DateTime.Now.AddSeconds(seconds)
        Do Until cond()
            If DateTime.Now > until Then Throw New TimeoutException("condition not met in " & seconds & " s")
            Application.DoEvents() : Thread.Sleep(5)
        Loop
    End Sub

    ' A modal dialog gets the next answer: the text of a button to click, or a path to type into
    ' a file dialog before "Open". Its message (or title) goes to Dialogs.
    Private Sub AnswerDialog(sender As Object, e As EventArgs)
        For Each d In Application.OpenForms.Cast(Of Form).Where(Function(f) f.Modal And f.Visible).ToArray()
            Dim text = d.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            Dialogs.Add(If(text Is Nothing, d.Text, CStr(text.GetValue(d))))
            Dim answer = If(Answers.Count > 0, Answers.Dequeue(), "OK")
            Dim button = "OK"
            If answer.Contains("/") Then
                d.Controls.OfType(Of ComboBox).First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = answer
                button = "Open"
            Else
                button = answer
            End If
            d.Controls.OfType(Of Button).First(Function(b) b.Text.Replace("&", "") = button).PerformClick()
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        User.Stop()
        If Form IsNot Nothing Then
            Form.SerialPort1.Close()
            WellaNex.My.MyProject.Forms.Form1 = Nothing
            WellaNex.My.MyProject.Forms.RS232 = Nothing
        End If
        Host.Stop()
        If Mail IsNot Nothing AndAlso Not Mail.HasExited Then Mail.Kill()
        If Not Cable.HasExited Then Cable.Kill()
        Cable.WaitForExit()
        File.Delete(PortName)
        Pump(100)
        Directory.Delete(Dir, True)
    End Sub
End Class
