' Stand-in for the ECU (a device, not rebuilt): plays the unit on its end of a pseudo-terminal
' pair made by socat. Its bootloader (binary frames: handshake, identity, UUID, pages, copy,
' restart) and its application's text protocol (menus, parameters, serial number) work on the
' state loaded from a data file such as stubs/ecu-data.txt.
Imports System.Text

Public Class EcuStub
    Public Class Par
        Public Name As String
        Public Value As Double
        Public Min As Double
        Public Max As Double
        Public ChangeEnabled As Boolean
        Public Items As String() = {}
    End Class

    Public Boot(8) As String
    Public Flash(9) As String
    Public Uuid As String
    Public Serial As String
    Public Pilot As String
    Public MenuNames As New Dictionary(Of Integer, String)
    Public Menus As New Dictionary(Of Integer, List(Of Par))
    Public Pages As New SortedDictionary(Of Integer, Byte())
    Public InApplication As Boolean
    Public Commands As New List(Of String)
    Private ReadOnly DataFile As String
    Private Input, Output As Stream

    Public Sub New(dataFile As String)
        Me.DataFile = dataFile
        Load(False)
    End Sub

    ''' <summary>Reads the data file; with menusOnly only the parameters go back to their defaults.</summary>
    Public Sub Load(menusOnly As Boolean)
        Dim menu As Integer = 0
        Menus.Clear()
        For Each line In File.ReadAllLines(DataFile)
            Dim eq = line.IndexOf("="c)
            If line.StartsWith("#") Or eq < 0 Then Continue For
            Dim f = line.Substring(eq + 1).Split(";"c)
            Select Case line.Substring(0, eq)
                Case "boot" : If Not menusOnly Then Boot = f
                Case "flash" : If Not menusOnly Then Flash = f
                Case "uuid" : If Not menusOnly Then Uuid = f(0)
                Case "serial" : If Not menusOnly Then Serial = f(0) : Pilot = f(1)
                Case "menu"
                    menu = CInt(f(0)) : MenuNames(menu) = f(1) : Menus(menu) = New List(Of Par)
                Case "par"
                    Dim p As New Par With {.Name = f(0), .Value = Val(f(1)), .Min = Val(f(2)), .Max = Val(f(3)), .ChangeEnabled = f(4) = "1"}
                    If f.Length > 5 Then p.Items = f(5).Split("|"c)
                    Menus(menu).Add(p)
            End Select
        Next
    End Sub

    ''' <summary>Serves the port (a pty path) until its other end goes away.</summary>
    Public Sub Run(portPath As String)
        ' Separate streams: a read-write FileStream would write its read buffer back.
        Input = New FileStream(portPath, FileMode.Open, FileAccess.Read, FileShare.ReadWrite, 1)
        Output = New FileStream(portPath, FileMode.Open, FileAccess.Write, FileShare.ReadWrite, 1)
        Dim line As New StringBuilder
        Try
            Do
                Dim b = ReadByte()
                If b = &H7F Then          ' SYNC: the bootloader answers, also out of the application
                    InApplication = False : line.Clear() : Send(&H55)
                ElseIf Not InApplication Then
                    Frame(b)
                ElseIf b = 13 Then
                    Answer(line.ToString()) : line.Clear()
                ElseIf b <> 10 Then
                    line.Append(ChrW(b))
                End If
            Loop
        Catch ex As IOException            ' also the end of the stream: the cable is gone
        End Try
    End Sub

    Private Function ReadByte() As Integer
        Dim b = Input.ReadByte()
        If b < 0 Then Throw New EndOfStreamException()
        Return b
    End Function

    Private Sub Send(ParamArray bytes As Byte())
        Output.Write(bytes, 0, bytes.Length) : Output.Flush()
    End Sub

    ' Bootloader frame: length low, high, command, subcommand, data, 16-bit sum of command..data.
    Private Sub Frame(lenLow As Integer)
        Dim len = lenLow + ReadByte() * 256
        If len > 2048 Then Return          ' no frame (e.g. text sent to the bootloader)
        Dim cmd = ReadByte(), subCmd = ReadByte()
        Dim data(len - 1) As Byte
        Dim sum = cmd + subCmd
        For i = 0 To len - 1
            data(i) = ReadByte() : sum += data(i)
        Next
        If (sum And &HFFFF) <> ReadByte() + ReadByte() * 256 Then Send(&H1F) : Return
        Send(&H55)
        Select Case cmd
            Case 1 : Reply(cmd, Identity())
            Case 6 : Reply(cmd, Encoding.ASCII.GetBytes(Uuid))
            Case 2 : Pages(subCmd) = data
            Case 5 : CopyPages() : Send(&H55)
            Case 4 : InApplication = True
        End Select
    End Sub

    Private Sub Reply(cmd As Integer, payload As Byte())
        Dim r As New List(Of Byte) From {CByte(payload.Length And 255), CByte(payload.Length >> 8), CByte(cmd), 0}
        r.AddRange(payload)
        Dim sum = r.Skip(2).Sum(Function(x) CInt(x))
        r.Add(CByte(sum And 255)) : r.Add(CByte((sum >> 8) And 255))
        Send(r.ToArray())
    End Sub

    ' Identity reply: flash part (text, ID, versions, hardware, CRC, valid) then boot part.
    Private Function Identity() As Byte()
        Dim r As New List(Of Byte)
        AddPart(r, Flash) : r.Add(CByte(Flash(8)))
        AddPart(r, Boot)
        Return r.ToArray()
    End Function

    Private Shared Sub AddPart(r As List(Of Byte), f As String())
        r.AddRange(Encoding.ASCII.GetBytes(f(0).PadRight(16, ChrW(0)).Substring(0, 16)))
        AddWord(r, f(1), 1) : AddWord(r, f(2), 1)
        AddWord(r, f(3), 2) : AddWord(r, f(4), 2)
        AddWord(r, f(5), 1) : AddWord(r, f(6), 1)
        AddWord(r, f(7), 4)
    End Sub

    ' n bytes of a hex field, low byte first.
    Private Shared Sub AddWord(r As List(Of Byte), hex As String, n As Integer)
        Dim v = Convert.ToUInt32(hex, 16)
        For i = 0 To n - 1
            r.Add(CByte((v >> (8 * i)) And 255))
        Next
    End Sub

    ' The received pages become the flash; its identity comes from the image's 28-byte trailer,
    ' and the parameters go back to the defaults of the new firmware.
    Private Sub CopyPages()
        Dim image = Pages.Values.SelectMany(Function(p) p).ToArray()
        Dim t = image.Skip(image.Length - 28).ToArray()
        Dim hex = Function(i As Integer, n As Integer) String.Concat(Enumerable.Range(0, n).Select(Function(k) t(i + n - 1 - k).ToString("X2")))
        Flash = {Encoding.ASCII.GetString(t, 0, 16).TrimEnd(ChrW(0)), hex(16, 1), hex(17, 1), hex(18, 2), hex(20, 2), hex(22, 1), hex(23, 1), hex(24, 4), "1"}
        Pages.Clear()
        Load(True)
    End Sub

    ' Application: echo the line, then "1,<CMD>,<status>,<data>...".
    Private Sub Answer(line As String)
        Commands.Add(line)
        Dim f = line.Split(","c).Select(Function(x) x.Trim()).ToArray()
        Dim cmd = If(f.Length > 1, f(1), "")
        Dim m = If(f.Length > 2, CInt(Val(f(2))), 0), p = If(f.Length > 3, CInt(Val(f(3))), 0)
        Dim r As String
        If cmd = "RTY" Or cmd = "WEE" Or cmd = "WSN" Then
            If cmd = "WSN" Then Serial = f(2) : Pilot = If(f.Length > 3, f(3), "")
            r = "OK"
        ElseIf cmd = "RSN" Then
            r = "OK," & Serial & "," & Pilot
        ElseIf cmd = "RMI" Then
            r = If(Menus.ContainsKey(m), "OK," & m & "," & MenuNames(m) & "," & Menus(m).Count, "OK," & m & ",-,0")
        ElseIf Not Menus.ContainsKey(m) OrElse p >= Menus(m).Count Then
            r = "PA"
        Else
            Dim x = Menus(m)(p)
            Select Case cmd
                Case "RPL" : r = String.Join(",", "OK", Num(x.Value), Num(x.Min), Num(x.Max), x.Name, If(x.ChangeEnabled, 1, 0), If(x.Items.Length > 0, 1, 0))
                Case "RPS" : r = If(CInt(Val(f(4))) < x.Items.Length, "OK," & x.Items(CInt(Val(f(4)))), "PR")
                Case "RPA" : r = "OK," & Num(x.Value)
                Case "WPA"
                    Dim v = Val(If(f.Length > 4, f(4), ""))
                    If Not x.ChangeEnabled Then
                        r = "NA"
                    ElseIf v < x.Min Or v > x.Max Then
                        r = "PR"
                    Else
                        x.Value = v : r = "OK"
                    End If
                Case Else : r = "UC"
            End Select
        End If
        Send(Encoding.ASCII.GetBytes(line & vbCr & "1," & cmd & "," & r & vbCr))
    End Sub

    Private Shared Function Num(v As Double) As String
        Return v.ToString(Globalization.CultureInfo.InvariantCulture)
    End Function
End Class
