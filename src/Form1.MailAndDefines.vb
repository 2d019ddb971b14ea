' Holds form helpers that capture screenshots and mail the unit's status, move a settings backup
' between disk and the RS232 form, and run a header analysis from Button11. The analysis turns
' each #define of a definitions header into one column, then re-reads a second header once per
' column, evaluating #ifdef/#ifndef/#else/#endif against that column's names. Shared arrays hold
' the results: AnzDefines counts names per column, and DefinesText, DefinesValues, AktS and
' LastUndefS hold each name, value, active flag and last-was-#undef flag, with column 0 collecting
' every name seen. SplitDefine must run first, because it fills the CmdS, DefS and ValS that the
' list helpers read.
Imports Microsoft.VisualBasic
Imports System.ComponentModel
Imports System.IO
Imports System.IO.Ports
Imports Srvtools


Partial Public Class Form1

    Private h As Short

    Private Sub DoSnapshot()
        'sichtbarer Bereich der Form
        Try
            ' Captures the screen rectangle under the form's current position and size, so
            ' anything overlapping the form is captured too. The image is written as
            ' ScreenShot.jpg in the working directory.
            Using bmp As New Bitmap(Me.Width, Me.Height)
                Using g As Graphics = Graphics.FromImage(bmp)
                    g.CopyFromScreen(Me.Location.X, Me.Location.Y, 0, 0, bmp.Size)
                    bmp.Save("ScreenShot.jpg", System.Drawing.Imaging.ImageFormat.Jpeg)
                End Using
            End Using
        Catch ex As Exception

        End Try

        ' Each capture has its own Try, so a failure in the first still lets the full-screen
        ' capture run. Errors are dropped silently, and SendMail checks File.Exists before
        ' attaching.
        Try
            'Screenshot vom Gesamten Bildschirm
            Using bmp As New Bitmap(Screen.PrimaryScreen.Bounds.Width, Screen.PrimaryScreen.Bounds.Height)
                Using g As Graphics = Graphics.FromImage(bmp)
                    g.CopyFromScreen(0, 0, 0, 0, bmp.Size)
                    bmp.Save("ScreenFull.jpg", System.Drawing.Imaging.ImageFormat.Jpeg)
                End Using
            End Using
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Mails the unit's state through the server and sender of App.config's mailSettings, to the
    ''' typed-in address (ToUser 1) or to the service address itself (ToUser 0). Kind 1 (programming
    ''' result) attaches the screenshots. Failures are noted in TextBox_Info.
    ''' </summary>
    Sub SendMail(ByVal Subject As String, ByVal Kind As Integer, ByVal ToUser As Integer)
        ' Smtp.From is both the sender and the default recipient. The parameterless SmtpClient
        ' below reads its host and port from this same mailSettings section.
        Dim Smtp As System.Net.Configuration.SmtpSection = System.Configuration.ConfigurationManager.GetSection("system.net/mailSettings/smtp")
        Dim ToAdr As String = Smtp.From
        If ToUser = 1 Then ToAdr = EmailAdress.Text
        If ToAdr = "" Then TextBox_Info.Text = TextBox_Info.Text & CRLF & "Mail '" & Subject & "' not sent: no email adress" : Exit Sub
        Try
            Using Mail As New System.Net.Mail.MailMessage(Smtp.From, ToAdr, AppName_G & ": " & Subject, Status_Label.Text & CRLF & BootInfo_Label.Text & CRLF & FlashInfo_Label.Text _
                                                          & CRLF & "UUID: " & ECU_UUID_Text_G & CRLF & "File: " & FileName_G)
                ' Screenshots are taken just before sending, so they show the form as it is at
                ' that moment.
                If Kind = 1 Then
                    DoSnapshot()
                    For Each f As String In {"ScreenShot.jpg", "ScreenFull.jpg"}
                        If File.Exists(f) Then Mail.Attachments.Add(New System.Net.Mail.Attachment(f))
                    Next
                End If
                ' Disposing the MailMessage also releases the attached image files, so the next
                ' DoSnapshot can overwrite them.
                Using Client As New System.Net.Mail.SmtpClient()
                    Client.Send(Mail)
                End Using
            End Using
        Catch ex As Exception
            TextBox_Info.Text = TextBox_Info.Text & CRLF & "Mail '" & Subject & "' not sent: " & ex.Message
        End Try
    End Sub

    Sub ShowLimited()
        ' Transfer and upload buttons only while all menus are enabled.
        Button1.Visible = All_Menus_Enabled_Flag
        Button4.Visible = All_Menus_Enabled_Flag
        Button8.Visible = All_Menus_Enabled_Flag
    End Sub

    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click
        ' Passes the backup file path, and the rewrite itself happens in ReWriteOldSettings2ECU.
        ReWriteOldSettings2ECU(ECU_savFile_G)
    End Sub

    ''' <summary>
    ''' Shows the saved backup in the RS232 form for viewing or editing, and Button7 writes that
    ''' text back.
    ''' </summary>
    Private Sub LoadFile2Box_Click(sender As Object, e As EventArgs) Handles LoadFile2Box.Click
        If Not File.Exists(ECU_savFile_G) Then MsgBox("No backup file: " & ECU_savFile_G) : Exit Sub
        RS232.InfoText.Text = My.Computer.FileSystem.ReadAllText(ECU_savFile_G)
        RS232.Show()
    End Sub

    Private Sub Button7_Click(sender As Object, e As EventArgs) Handles Button7.Click
        ' Opening with append False replaces the backup file with the RS232 text. WriteLine adds a
        ' final line break.
        Dim fW As StreamWriter = My.Computer.FileSystem.OpenTextFileWriter(ECU_savFile_G, False)
        fW.WriteLine(RS232.InfoText.Text)
        fW.Close()
    End Sub

    Private Sub Button9_Click_1(sender As Object, e As EventArgs)

    End Sub

    Private Sub Button9_Click_2(sender As Object, e As EventArgs)
        SendMail("testmail", 0, 1)
    End Sub

    Private Sub RS232Sent_TextBox_TextChanged(sender As Object, e As EventArgs) Handles RS232Sent_TextBox.TextChanged

    End Sub

    Private Sub EchoErrCnt_Label_Click(sender As Object, e As EventArgs) Handles EchoErrCnt_Label.Click

    End Sub

    Private Sub SaveBasicPump_CheckedChanged(sender As Object, e As EventArgs) Handles SaveBasicPump.CheckedChanged

    End Sub


    Private Sub DoDelayTimer_Tick(sender As Object, e As EventArgs) Handles DoDelayTimer.Tick
        ' Only raises the flag, and a Windows Forms timer keeps ticking while it stays enabled.
        DoDelayTimer_Flag = True
    End Sub

    Private Sub ReadLineTimer_Tick(sender As Object, e As EventArgs) Handles ReadLineTimer.Tick
        ReadLineTimer_TimeOut = True
    End Sub

    Private Sub EmailAdress_TextChanged(sender As Object, e As EventArgs) Handles EmailAdress.TextChanged

    End Sub

    Private Sub EmailAdress_LostFocus(sender As Object, e As EventArgs) Handles EmailAdress.LostFocus
        ' SaveSetting stores the address in the per-user settings under this app and section name,
        ' so it survives restarts.
        SaveSetting("LorriViaUpdater", "Settings", "email", EmailAdress.Text)
    End Sub

    Private Sub Button9_Click_3(sender As Object, e As EventArgs) Handles Button9.Click
        SendMail("TestMail", 0, 1)
    End Sub

    Private Sub Button10_Click(sender As Object, e As EventArgs) Handles Button10.Click
        RS232.Show()
        RS232.Enabled = True
    End Sub

    Private Sub Label13_Click(sender As Object, e As EventArgs) Handles Label13.Click

    End Sub

    ''' <summary>
    ''' Splits one header line into command, name and value. For "#define FOO 12", CmdS is
    ''' "#define", the trimmed rest "FOO 12" has its space at 4, so DefS is "FOO" and ValS is "12".
    ''' For "#define FOO", DefS is "FOO" and ValS stays "". For a line with no space, such as
    ''' "#endif", both CmdS and DefS get the whole line.
    ''' </summary>
    Private Sub SplitDefine(ByVal s As String)

        CmdS = ""
        DefS = ""
        ValS = ""
        Dim i As Integer
        i = InStr(s, " ")
        If i >= 1 Then
            CmdS = Mid(s, 1, i - 1)
            s = Mid$(s, i)
        Else
            CmdS = s
        End If

        s = s.Trim
        DefS = s
        i = InStr(DefS, " ")
        ' A space at position 1 or 2 is not used as a split, so DefS then keeps the whole trimmed
        ' rest and ValS stays empty.
        If i > 2 Then
            DefS = Mid(DefS, 1, i - 1)
        End If
        If i > 2 Then
            ValS = Mid$(s, i)
            ValS = ValS.Trim
        End If


    End Sub

    ''' <summary>
    ''' Updates the existing entry named DefS in column idx, or appends a new one, storing ValS.
    ''' Ctrl True marks the entry active, and False marks it inactive and last-undefined. The call
    ''' does nothing once the column count reaches 4000.
    ''' </summary>
    Private Sub AddDefinetoList(ByVal idx As Integer, ByVal Ctrl As Boolean)
        If AnzDefines(idx) >= 4000 Then Exit Sub
        Dim i As Integer
        Dim af As Boolean
        af = False
        For i = 1 To AnzDefines(idx)
            If DefS = DefinesText(idx, i) Then
                DefinesValues(idx, i) = ValS
                If Ctrl Then
                    AktS(idx, i) = True
                    LastUndefS(idx, i) = False
                Else
                    AktS(idx, i) = False
                    LastUndefS(idx, i) = True
                End If
                af = True
                Exit For
            End If
        Next i
        ' When no match is found the loop has run to completion, so i equals the old count plus
        ' one. That is the slot appended here, which is why LastUndefS(idx, i) lands on the new
        ' entry. With an empty column i is 1.
        If Not af Then
            AnzDefines(idx) = AnzDefines(idx) + 1
            DefinesText(idx, AnzDefines(idx)) = DefS
            If Ctrl Then
                AktS(idx, AnzDefines(idx)) = True
                LastUndefS(idx, i) = False
            Else
                AktS(idx, AnzDefines(idx)) = False
                LastUndefS(idx, i) = True
            End If
            DefinesValues(idx, AnzDefines(idx)) = ValS
        End If
    End Sub

    ''' <summary>
    ''' Marks only the first entry named DefS as inactive and last-undefined, and leaves the count
    ''' and name unchanged. The call does nothing once the column holds 500 or more names.
    ''' </summary>
    Private Sub RemoveDefineFromList(ByVal idx As Integer)
        If AnzDefines(idx) >= 500 Then Exit Sub
        Dim i As Integer
        For i = 1 To AnzDefines(idx)
            If DefS = DefinesText(idx, i) Then
                AktS(idx, i) = False
                LastUndefS(idx, i) = True
                Exit Sub
            End If
        Next i
    End Sub

    ''' <summary>
    ''' True only when DefS exists in column idx and is currently active. A name that was #undef-ed
    ''' yields False.
    ''' </summary>
    Public Function CheckIfDefPresent(ByVal idx As Integer) As Boolean
        Dim i As Integer
        Dim af As Boolean = False
        For i = 1 To AnzDefines(idx)
            If DefS = DefinesText(idx, i) And AktS(idx, i) Then
                af = True
                Exit For
            End If
        Next i
        Return (af)
    End Function
    ''' <summary>
    ''' Returns the 1-based slot of Text in column idx, or 0 when it is absent. Slot 0 is cleared by
    ''' Button11 and never filled, so callers reading flags at 0 get False.
    ''' </summary>
    Public Function FindIndex(ByVal idx As Integer, ByVal Text As String) As Integer
        Dim i As Integer
        Dim r As Integer = 0
        For i = 1 To AnzDefines(idx)
            If Text = DefinesText(idx, i) Then
                r = i
                Exit For
            End If
        Next
        Return (r)

    End Function

    Private Sub Button11_Click_1(sender As Object, e As EventArgs) Handles Button11.Click

        Dim fn As String
        Dim fn2 As String

        Dim openFileDialog1 As New OpenFileDialog()

        Dim l As Integer

        Dim c As Integer
        Dim FirstChar As String
        Dim f As Integer

        Dim z As Integer
        Dim fs, fs2, fds, fds2 As String
        Dim ahs(20) As Byte

        openFileDialog1.InitialDirectory = "C:\t\"
        openFileDialog1.FileName = "Definitions.h"
        openFileDialog1.Filter = "Header Files|*.h"
        openFileDialog1.Title = "Select Definition-Header File"

        ' Show the Dialog.
        ' If the user clicked OK in the dialog And
        ' a .h file was selected,
        If openFileDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            fs = openFileDialog1.FileName
            ' fds keeps the trailing separator, so removing Len(fds) characters from fs leaves
            ' only the file name.
            fds = Path.GetDirectoryName(fs) & Path.DirectorySeparatorChar

            If InStr(fs, ".") > 0 Then
                ' Example: "D:\h.1\Definitions.h" loses its folder "D:\h.1\", and the rest is cut at
                ' its first dot, leaving "Definitions"; hn becomes "D:\h.1\Definitions", so the
                ' outputs lie beside the chosen file, the first "D:\h.1\Definitions-out.h".
                fn = Mid$(fs, Len(fds) + 1)
                fn = Mid$(fn, 1, InStr(fn & ".", ".") - 1)
            End If
        Else
            Exit Sub
        End If
        Dim hn As String
        hn = fds + fn     'defnitions.h

        openFileDialog1.InitialDirectory = "C:\t\"
        openFileDialog1.FileName = "versiondefines.h"
        openFileDialog1.Filter = "Header Files|*.h"
        openFileDialog1.Title = "Select Header File"

        ' Show the Dialog.
        ' If the user clicked OK in the dialog And
        ' a .h file was selected,
        If openFileDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            fs2 = openFileDialog1.FileName
            fds2 = openFileDialog1.InitialDirectory

            If InStr(fs2, ".") > 0 Then
                fn2 = Mid$(fs2, 1, InStr(fs2, ".") - 1)
                fn2 = Mid$(fn2, Len(fds2) + 1)
            End If
        Else
            Exit Sub
        End If
        Dim hn2 As String
        hn2 = fds2 + fn2

        Dim file1 As System.IO.StreamReader
        Dim file2 As System.IO.StreamWriter
        Dim file3 As System.IO.StreamWriter
        Dim file7 As System.IO.StreamWriter

        file1 = My.Computer.FileSystem.OpenTextFileReader(fs)

        ' The three outputs, plus -result-same.h later, share the base name of the definitions
        ' file. The first two are deleted below, with "file not found" errors ignored.
        Dim fns As String = hn + "-out.h"

        Dim fns2 As String = hn + "-result.h"
        Dim fn3 As String = hn + "-same-Defines.h"

        Dim l1a As String
        Dim anzdELSE As Integer = 0
        Dim anzd As Integer = 0
        Dim anzdEmpty As Boolean = False
        Dim cA As Integer

        Dim Marks As String

        Try
            Kill(fns)
        Catch ex As Exception

        End Try
        Try
            Kill(fns2)
        Catch ex As Exception

        End Try

        Try
            Kill(fn3)
        Catch ex As Exception

        End Try

        file2 = My.Computer.FileSystem.OpenTextFileWriter(fns, False)

        Dim file1a As System.IO.StreamReader

        ' If a result file cannot be opened, the writers already opened are closed before
        ' returning, so no handle is left on -out.h.
        Try
            file3 = My.Computer.FileSystem.OpenTextFileWriter(fns2, False)
        Catch ex As Exception
            MsgBox("Error, file seems to be in use:" + fns2)
            file1.Close() : file2.Close() : Exit Sub
        End Try
        Try
            file7 = My.Computer.FileSystem.OpenTextFileWriter(fn3, False)
        Catch ex As Exception
            MsgBox("Error, file seems to be in use:" + fn3)
            file1.Close() : file2.Close() : file3.Close() : Exit Sub
        End Try



        ' Resets 50 columns of 400 slots. Column 0 collects every name seen, and columns 1 to anzd
        ' each belong to one #define of the definitions file.
        For c = 0 To 49
            AnzDefines(c) = 0
            For l = 0 To 399
                DefinesText(c, l) = ""
                DefinesValues(c, l) = ""
                AktS(c, l) = False
                LastUndefS(c, l) = False
            Next l

        Next c

        cA = 0

        Do
            Try
                l1a = file1.ReadLine()
            Catch ex As Exception
                Exit Do
            End Try
            ' At end of file ReadLine returns Nothing, which VB compares equal to "", so the end
            ' counts as blank lines. The counter reaches 11 on the twelfth consecutive empty read
            ' and the loop exits. A run of twelve blank lines inside the file ends reading just
            ' the same.
            If l1a <> "" Then
                l1a = l1a.Trim
                l1a = l1a.TrimEnd
                c = InStr(l1a, "//")

                ' A trailing // comment is cut only when it starts at position 3 or later. A line
                ' starting with // is dropped by the Marks test below.
                If c <> 0 And c > 2 Then
                    l1a = Mid(l1a, 1, c - 1)
                    l1a = l1a.TrimEnd
                End If
                Marks = Mid(l1a, 1, 2)
                FirstChar = Mid(l1a, 1, 1)

                If Marks <> "//" And FirstChar <> "" Then
                    SplitDefine(l1a)
                    ' Every #define opens a new column holding just that name, even when the name
                    ' repeats. Column 0 takes each name only once.
                    If CmdS = "#define" Then
                        cA = cA + 1
                        AddDefinetoList(cA, True)
                        AddDefinetoList(0, True)
                    End If
                End If
                anzdEmpty = False

            Else
                If anzdEmpty Then
                    anzdELSE = anzdELSE + 1
                Else
                    anzdELSE = 0
                End If

                anzdEmpty = True

                If anzdELSE > 10 Then
                    Exit Do

                End If
            End If

        Loop
        anzd = cA

        ' Each pass re-reads the second header from the top with column f holding only its own
        ' definitions #define. The result is the set of names the header produces for that one
        ' choice.
        For f = 1 To anzd
            z = 0
            ' Level 0 is the top of the file and is always active. Nested levels start active
            ' until an #ifdef or #ifndef sets them.
            For c = 0 To 19
                ahs(c) = 1
            Next c

            file1a = My.Computer.FileSystem.OpenTextFileReader(fs2)
            ' The first line of the second header is skipped without evaluation.
            l1a = file1a.ReadLine()  'Skip Filename-Line


            anzdELSE = 0
            Do
                Try
                    l1a = file1a.ReadLine()
                Catch ex As Exception
                    MsgBox("Exept1" + vbCrLf + ex.Message)
                End Try

                ' "" also equals Nothing here, so blank lines and the end of file both go to the
                ' counting branch.
                If l1a <> Nothing Then
                    l1a = l1a.Trim
                    l1a = l1a.TrimEnd
                    c = InStr(l1a, "//")

                    If c <> 0 And c > 2 Then
                        l1a = Mid(l1a, 1, c - 1)
                        l1a = l1a.TrimEnd
                    End If
                    Marks = Mid(l1a, 1, 2)
                    FirstChar = Mid(l1a, 1, 1)

                    If Marks <> "//" And FirstChar <> "" Then
                        ' Every kept line is written on every pass, so -out.h holds the filtered
                        ' header once per column.
                        file2.WriteLine(l1a)
                        SplitDefine(l1a)

                        If CmdS = "#define" Then

                            ' Level states: 1 means the current branch is taken, 0 means it is
                            ' skipped, and 2 means the whole block sits inside a skipped parent
                            ' and stays skipped.
                            If ahs(z) = 1 Then
                                AddDefinetoList(f, True)

                                AddDefinetoList(0, True)
                            End If


                        ElseIf CmdS = "#undef" Then


                            ' The column marks the name inactive and last-undefined, while column
                            ' 0 still receives it as active so the name appears in the report.
                            If ahs(z) = 1 Then
                                AddDefinetoList(f, False)
                                AddDefinetoList(0, True)

                                RemoveDefineFromList(f)
                            End If

                        ElseIf CmdS = "#ifdef" Then
                            ' Pushes a level. If the parent is taken, the new level is 1 when the
                            ' name is active in column f and 0 otherwise. If the parent is not
                            ' taken, the new level is 2.
                            z = z + 1

                            If ahs(z - 1) = 1 Then

                                If CheckIfDefPresent(f) Then
                                    ahs(z) = 1
                                Else
                                    ahs(z) = 0
                                End If

                            Else
                                ahs(z) = 2
                            End If

                        ElseIf CmdS = "#ifndef" Then
                            z = z + 1

                            If ahs(z - 1) = 1 Then

                                If Not CheckIfDefPresent(f) Then
                                    ahs(z) = 1
                                Else
                                    ahs(z) = 0
                                End If

                            Else
                                ahs(z) = 2
                            End If

                        ElseIf CmdS = "#endif" Then
                            ' Pops one level, and never below the top level 0.
                            If z >= 1 Then
                                z = z - 1
                            End If


                        ElseIf CmdS = "#else" Then

                            ' Flips 0 and 1 on the current level and leaves 2 alone. For example,
                            ' "#ifdef A" with A absent sets 0, and "#else" then makes it 1, so the
                            ' else branch is read.
                            If ahs(z) <> 2 Then
                                If ahs(z) = 0 Then
                                    ahs(z) = 1
                                Else
                                    ahs(z) = 0
                                End If

                            End If


                        End If
                    End If
                    anzdEmpty = False


                Else
                    If anzdEmpty Then
                        anzdELSE = anzdELSE + 1
                    Else
                        anzdELSE = 0
                    End If

                    anzdEmpty = True


                    If anzdELSE > 10 Then
                        Exit Do

                    End If
                End If

            Loop


            file1a.Close()

        Next f

        Dim ii As Integer

        ' Columns whose last action on a name was #undef get an extra entry literally named
        ' "#undef NAME", with no value, in that column and in column 0. VB fixes the For bound at
        ' entry, so names appended to column 0 here are not revisited in this loop. A name missing
        ' from a column gives c = 0, whose flag stays False.
        For z = 1 To AnzDefines(0)
            For cA = 1 To anzd
                c = FindIndex(cA, DefinesText(0, z))
                If LastUndefS(cA, c) Then
                    DefS = DefinesText(cA, c)
                    DefS = "#undef " + DefS
                    ValS = ""
                    MsgBox("Undef:" + DefS)
                    AddDefinetoList(cA, True)
                    AddDefinetoList(0, True)
                End If
            Next
        Next
        Dim Af As Boolean = False

        Dim s1, s2 As String

        s1 = "Definitions file:" + vbTab + fs + vbTab + "Versiondefines File:" + vbTab + fs2
        file3.WriteLine(s1)

        ' The header row lists the first anzd names of column 0. These are the definitions-file
        ' #defines in order when their names are distinct.
        s1 = "ENGINE_TYPE"
        For ii = 1 To anzd
            s1 = s1 + vbTab + DefinesText(0, ii)
        Next
        s1 = s1 + vbTab + "MARKER" + vbTab + "SEQ_NO"
        file3.WriteLine(s1)
        '   gleiche Defines rausschreiben
        s1 = "// Gleiche/global Definitionen für: " + fs
        file7.WriteLine(s1)

        Dim sNo As Integer = 0

        ' A row is written only for names active in at least one column.
        For z = 1 To AnzDefines(0)
            s1 = ""
            Af = False
            DefS = DefinesText(0, z)
            For ii = 1 To anzd
                If CheckIfDefPresent(ii) Then
                    Af = True
                    Exit For
                End If

            Next

            If Af Then  ' Einzige Bedingung erstmal!!!

                ' Each column cell holds the value, "X" for active with no value, or "n" for
                ' inactive or missing. For example, columns "12", valueless and absent give
                ' "FOO\t12\tX\tn".
                s1 = s1 + DefinesText(0, z)
                For ii = 1 To anzd
                    c = FindIndex(ii, DefinesText(0, z))
                    ' And evaluates both sides, so AktS is read at slot 0 for a missing name. That
                    ' slot is False, which gives "n".
                    If AktS(ii, c) And c <> 0 Then
                        If DefinesValues(ii, c) <> "" Then
                            s1 = s1 + vbTab + DefinesValues(ii, c)
                        Else
                            s1 = s1 + vbTab + "X"
                        End If
                    Else
                        s1 = s1 + vbTab + "n"
                    End If
                Next

                ' Prüfen ob "Alle gleich sind" und dann wegschreiben!
                Af = True
                DefS = DefinesText(0, z)
                For ii = 1 To anzd
                    If CheckIfDefPresent(ii) = False Then
                        Af = False
                        Exit For
                    End If
                Next
                ' "A" means active in every column. "S" is appended to make "AS" when every value
                ' equals column 1's, and such names also go into the same-Defines file as "#define
                ' NAME VALUE". Otherwise the marker is "U".
                If Af = True Then   ' Alle sind vorhanden 
                    s1 = s1 + vbTab + "A"
                    c = FindIndex(1, DefS)
                    ValS = DefinesValues(1, c)

                    Af = True
                    For ii = 2 To anzd
                        c = FindIndex(ii, DefS)
                        If ValS <> DefinesValues(ii, c) Then
                            Af = False
                            Exit For
                        End If
                    Next
                    If Af = True Then
                        s1 = s1 + "S"
                        s2 = "#define" + vbTab + DefS + vbTab + ValS
                        file7.WriteLine(s2)

                    End If


                Else
                    s1 = s1 + vbTab + "U"

                End If

                ' Str puts a leading space before non-negative numbers, so the first row ends in "
                ' 0". The sequence counts only rows actually written.
                s1 = s1 + vbTab + Str(sNo)
                sNo = sNo + 1

                file3.WriteLine(s1)

            End If

        Next
        file7.WriteLine("---------- ENDE der gleichen Definitionen  -------------")
        file1.Close()
        file2.Close()
        file3.Close()
        file7.Close()
        MsgBox("Fertig")
        Try
            Kill(hn + "-result-same.h")
        Catch ex As Exception

        End Try
        ' The second result file reuses file3 and lists only names active in every column. It uses
        ' the same cell coding, without markers or sequence numbers.
        file3 = My.Computer.FileSystem.OpenTextFileWriter(hn + "-result-same.h", False)

        For z = 1 To AnzDefines(0)
            s1 = ""
            Af = True
            DefS = DefinesText(0, z)
            For ii = 1 To anzd
                If CheckIfDefPresent(ii) = False Then
                    Af = False
                    Exit For
                End If

            Next

            If Af Then  ' Einzige Bedingung erstmal!!!

                s1 = s1 + DefinesText(0, z)
                For ii = 1 To anzd
                    c = FindIndex(ii, DefinesText(0, z))
                    If AktS(ii, c) And c <> 0 Then
                        If DefinesValues(ii, c) <> "" Then
                            s1 = s1 + vbTab + DefinesValues(ii, c)
                        Else
                            s1 = s1 + vbTab + "X"
                        End If
                    Else
                        s1 = s1 + vbTab + "n"
                    End If
                Next

                file3.WriteLine(s1)
            End If

        Next
        file2.Close()
        file3.Close()

        FileClose(1)

    End Sub

    Private Sub Label2_Click(sender As Object, e As EventArgs) Handles Label2.Click

    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally makes the base Form dispose even when disposing the designer components throws.
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
