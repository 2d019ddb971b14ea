Imports Stubs
Imports System.Text.RegularExpressions

Public Class BackupTests
    Private Shared Function Count(b As Bench, cmd As String) As Integer
        Return b.Ecu.Commands.Where(Function(c) c.StartsWith(cmd)).Count()
    End Function

    <Fact>
    Public Sub ConnectBacksUpOnceAndEcu2FileBacksUpAgain()
        Dim culture = Threading.Thread.CurrentThread.CurrentCulture
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
        Try
            Using b As New Bench()
                b.Ecu.Menus(7)(0).Value = 77
                Dim f = b.Start()
                File.Delete(f.ECU_savFile_G)
                f.AutoRestoreLimits.Checked = True
                f.SaveBasicPump.Checked = False
                b.Connect()
                Dim saved = File.ReadAllText(f.ECU_savFile_G)
                Assert.Matches("Menu : 3\n'Max RPM' +: 120000\n'Max EGT' +: 750\n'Fuel Type' +: Diesel\n", saved)
                Assert.Matches("'Runs' +: 77\n'Run Time' +: 3.5", saved)
                Assert.DoesNotContain("Menu : 1", saved)
                Assert.Equal(saved.TrimEnd(), WellaNex.My.MyProject.Forms.RS232.InfoText.Text.TrimEnd())
                Assert.Equal("10231", GetSetting("LorriViaUpdater", "Settings", "SerNo"))
                Assert.Equal("Jet-A1", GetSetting("LorriViaUpdater", "MEN_3", "P_2_2_ITNAM"))
                Assert.Equal(3.5, Val(GetSetting("LorriViaUpdater", "MEN_7", "P_1_VAL")))
                Assert.Equal(1, Count(b, "1,RSN"))
                Assert.False(b.Ecu.InApplication)
                Assert.Equal("Turbine-ECU 031A connected!", f.Status_Label.Text)
                Assert.True(f.Button5.Enabled)

                ' List values outside their lists are saved as the nearest item, marked "!!!".
                b.Ecu.Menus(3)(2).Value = -1
                b.Ecu.Menus(3).Add(New EcuStub.Par With {.Name = "Start Mode", .Value = -1, .Max = 1, .ChangeEnabled = True, .Items = {"Auto", "Manual"}})
                b.Ecu.Menus(7)(0).Value = 78
                b.Click(f.Button5)
                saved = File.ReadAllText(f.ECU_savFile_G)
                Assert.Matches("'Runs' +: 78", saved)
                Assert.Matches("'Fuel Type' +: !!!Kerosene\n'Test Limit' +: 5\n'Start Mode' +: !!!Auto\n", saved)
                Assert.Equal(2, Count(b, "1,RSN"))
                b.Click(f.Button10)
                Dim rs232 = WellaNex.My.MyProject.Forms.RS232
                Assert.True(rs232.Visible)
                Assert.Contains("S: 1,RTY,0", rs232.send.Text)
                Assert.Equal(" 0", rs232.TotalErrCnt_Label.Text)
            End Using
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = culture
        End Try
    End Sub

    <Fact>
    Public Sub WriteFile2EcuWritesEditedValuesWithinTheLimits()
        Using b As New Bench()
            Dim f = b.Start()
            f.AutoRestoreStats.Checked = False
            b.Connect()
            File.WriteAllText(f.ECU_savFile_G, "----------Turbine Limits Menu ----------" & vbLf & "Menu : 3" & vbLf &
                              "'Max RPM'             : 999999" & vbLf & "'Fuel Type'           : Jet-A1" & vbLf &
                              "'Test Limit'          : 1" & vbLf & "'No Such Par'         : 7" & vbLf &
                              "----------Statistics Menu Menu ----------" & vbLf & "Menu : 7" & vbLf & "'Runs'                : !!!42" & vbLf)
            f.AutoRestoreStats.Checked = True
            f.AutoRestoreLimits.Checked = True
            b.Click(f.Button6)
            Assert.Equal(160000, b.Ecu.Menus(3)(0).Value)
            Assert.Equal(750, b.Ecu.Menus(3)(1).Value)
            Assert.Equal(2, b.Ecu.Menus(3)(2).Value)
            Assert.Equal(5, b.Ecu.Menus(3)(3).Value)
            Assert.Equal(42, b.Ecu.Menus(7)(0).Value)
            Assert.DoesNotContain(b.Ecu.Commands, Function(c) c.StartsWith("1,WPA, 3, 3"))
            Assert.Equal("1,WEE,2", b.Ecu.Commands.Last())
            Assert.Empty(b.Dialogs)
        End Using
    End Sub

    <Fact>
    Public Sub ProgramWithRestoreBoxWritesTheSavedSettingsBackAndMails()
        Using b As New Bench()
            Dim mails = b.StartMailServer()
            b.Ecu.Menus(7)(0).Value = 77
            Dim f = b.Start()
            f.EmailAdress.Text = "pilot@mail.example"
            b.Connect()
            b.Click(f.ECUProgram_Button)
            Assert.Equal("Device programmed, data restored!", f.Status_Label.Text)
            Assert.Equal("LV ECU V2.11", b.Ecu.Flash(0))
            Assert.Equal(77, b.Ecu.Menus(7)(0).Value)
            Assert.Equal("1,WEE,2", b.Ecu.Commands.Last())
            Bench.WaitFor(Function() Regex.Matches(mails.ToString(), "Programming ok").Count = 2, 10)
            Assert.Contains("filename=ScreenShot.jpg", mails.ToString())
        End Using
    End Sub

    <Fact>
    Public Sub LoadBackup2BoxAndSaveTextBoxMoveTheBackupBetweenFileAndWindow()
        Using b As New Bench(withEcu:=False)
            Dim f = b.Start()
            Dim rs232 = WellaNex.My.MyProject.Forms.RS232
            File.Delete(f.ECU_savFile_G)
            b.Click(f.LoadFile2Box)
            Assert.StartsWith("No backup file", b.Dialogs.Single())
            File.WriteAllText(f.ECU_savFile_G, "Menu : 3" & vbLf & "'Max RPM'             : 120000" & vbLf)
            b.Click(f.LoadFile2Box)
            Assert.True(rs232.Visible)
            Assert.Equal("Menu : 3" & vbLf & "'Max RPM'             : 120000" & vbLf, rs232.InfoText.Text)
            rs232.InfoText.Text = "edited in the main window"
            b.Click(f.Button7)
            Assert.Equal("edited in the main window", File.ReadAllText(f.ECU_savFile_G).TrimEnd())
            rs232.InfoText.Text = "edited in the RS232 window"
            b.Click(rs232.Button7)
            Assert.Equal("edited in the RS232 window", File.ReadAllText(f.ECU_savFile_G).TrimEnd())
        End Using
    End Sub
End Class
