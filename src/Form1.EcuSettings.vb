' Reads, saves and restores ECU menu settings over a serial line. Each command is a text line
' ended by Chr(13); the ECU echoes it and then answers. SendBefAndGetHS runs that exchange with
' retries and reports the outcome in ECU_Error_g, and ZerlegeDaten splits the answer by commas
' into ComPar_s/ComPar_val, which the readers check by field count and ErrCode_g. Menu names,
' values, limits and list item names are kept in the Men_* arrays, mirrored to the registry,
' written to a text file and later parsed back into the ECU. Waiting loops poll flags such as
' RS232TimeOut, GeneralTimer_Flag and ReadLineTimer_TimeOut, and call DoEvents so the timer ticks
' can run.
Imports System.Math
Imports System.IO.Ports
Imports System.Threading

Partial Public Class Form1

    ''' <summary>
    ''' Backup flow: picks the menus to save, switches the ECU into its application, reads the
    ''' picked menus and writes them to ECU_savFile_G.
    ''' </summary>
    Sub GetMenuSettingsFromECU()
        ' Runs only when a statistics or limits restore box is ticked and ECU_FlashValid_G is 1.
        If (AutoRestoreStats.Checked Or AutoRestoreLimits.Checked) And ECU_FlashValid_G = 1 Then
            SelectMenusUsed_ECUread()
            Status_Label.Text = "Backup: switching mode..." : ProgressBar1.Value = 5 : Percent_Label.Text = Str(ProgressBar1.Value) & "%" : ProgressBar1.Visible = True : Percent_Label.Visible = True
            SwitchECU2Application()
            ' All of this runs only if the handshake succeeded. PerformClick runs Connect_Button's
            ' Click handler, after the button is re-enabled and AllowEmail_G is set.
            If ECU_Error_g = 0 Then ECU_connected_G = False : ZeroErrCnts() : Status_Label.Text = "Backup: save current settings..." : ReadEnvironmentFromECU() : WriteEnvironment2Disk(ECU_savFile_G) : Connect_Button.Enabled = True : AllowEmail_G = True : Connect_Button.PerformClick()
        End If
    End Sub
    ''' <summary>
    ''' Restarts the ECU from its bootloader into its application (when connected), reopens the port
    ''' at the rate of the ticked radio button and handshakes with "1,RTY,0"; ECU_Error_g is 0 on
    ''' success.
    ''' </summary>
    Sub SwitchECU2Application()
        ' The block is sent only when ECU_connected_G is set.
        If ECU_connected_G Then TransmitDataBlock(4, 0, 0, 2)
        ShowRs232_g = True : ShowCom_g = True
        ' The port is closed so the rate can change. If no radio button is ticked, the previous
        ' BaudRate stays.
        SerialPort1.Close()
        If RadioButton1.Checked = True Then
            SerialPort1.BaudRate = 9600
        ElseIf RadioButton5.Checked = True Then
            SerialPort1.BaudRate = 19200
        ElseIf RadioButton2.Checked = True Then
            SerialPort1.BaudRate = 38400
        ElseIf RadioButton3.Checked = True Then
            SerialPort1.BaudRate = 57600
        ElseIf RadioButton4.Checked = True Then
            SerialPort1.BaudRate = FastBaud115
        End If
        SerialPort1.Open() : ClrInQ()
        ' Up to 12 handshake attempts. GeneralTimer_Flag is counted up by GeneralTimer_Tick, and a
        ' Forms timer restarts its 15000 ms interval each time it is re-enabled.
        Dim i As Short = 12 : GeneralTimer.Enabled = False : My.Application.DoEvents() : GeneralTimer.Interval = 15000 : GeneralTimer_Flag = 0 : GeneralTimer.Enabled = True
        For k = 1 To i
            ' Progress is k/i*100; for example k = 3 gives 25.
            ProgressBar1.Value = k / i * 100 : Percent_Label.Text = Str(ProgressBar1.Value) & "%" : My.Application.DoEvents()
            ECU_Error_g = 0 : SendBefAndGetHS("1,RTY,0")
            ' Stops on the first clean handshake (ECU_Error_g is set by SendBefAndGetHS), or once
            ' GeneralTimer has ticked during an attempt.
            GeneralTimer.Enabled = False : My.Application.DoEvents() : If ECU_Error_g = 0 Or GeneralTimer_Flag >= 1 Then Exit For
            GeneralTimer.Enabled = True
        Next k : GeneralTimer.Enabled = False
    End Sub
    ''' <summary>
    ''' Builds the text in s: for each used menu, a header line, a "Menu : n" line (Str gives " n")
    ''' and one line per parameter. The whole text is then written to FileName.
    ''' </summary>
    Sub WriteEnvironment2Disk(ByVal FileName As String)
        Dim m, p As Integer : Dim anz As Integer : Dim s As String : Dim Quote As String
        Quote = "'"
        s = ""
        For m = 0 To AnzMenus
            If Men_Used(m) Then
                s = s & "----------" & Men_MenName(m) & " Menu ----------" & Chr(10)
                s = s & "Menu :" & Str(m) & Chr(10)
                For p = 0 To Men_AnzMenPar(m) - 1
                    ' The quoted name is padded to 20 characters; for example "Alarm" (5
                    ' characters) gets 15 spaces before ": ".
                    s = s & Quote & Men_ParName(m, p) & Quote & Space(20 - Len(Men_ParName(m, p))) & ": "
                    If Men_ItSel(m, p) Then ' Check only List-Parameters...
                        On Error GoTo Limit_Errx
                        ' For list parameters the value is the index into the item names. An index
                        ' out of range (or above 99) jumps to Limit_Errx.
                        anz = Men_ParVal(m, p) : If anz > 99 Then Err.Raise(9)
                        s = s & Men_ParItNam(m, p, anz) & Chr(10)
                        GoTo Limit_OK
' The handler clamps the stored value into min..max, which also changes Men_ParVal in memory, and
' marks the line with "!!!". For example, 7 with max 5 becomes 5 and writes "!!!" plus item 5's
' name. ReWriteOldSettings2ECU strips the marker.
Limit_Errx:             If Men_ParVal(m, p) < Men_ParMin(m, p) Then Men_ParVal(m, p) = Men_ParMin(m, p)
                        If Men_ParVal(m, p) > Men_ParMax(m, p) Then Men_ParVal(m, p) = Men_ParMax(m, p)
                        s = s & "!!!"
                        s = s & Men_ParItNam(m, p, Men_ParVal(m, p)) & Chr(10) : Resume Limit_OK
' Resume Limit_OK clears the error state before error handling is switched off again.
Limit_OK:               On Error GoTo 0
                    Else
                        ' Non-list parameters are written as the raw text the ECU returned, not as
                        ' the numeric value.
                        s = s & Men_ParVal_s(m, p) & Chr(10)
                    End If
                Next p
            End If
            ' Shows the text built so far in the RS232 window after each menu.
            RS232.InfoText.Text = s : My.Application.DoEvents()
        Next m
        ' False overwrites any existing file.
        Dim SR1 As System.IO.StreamWriter : SR1 = My.Computer.FileSystem.OpenTextFileWriter(FileName, False)
        SR1.WriteLine(s) : SR1.Close()
    End Sub

    ''' <summary>
    ''' Sends s, checks that the echo matches exactly, reads the answer line and validates it. One
    ''' counter, echoCNT, covers echo, timeout and bad-character failures, so each call sends at
    ''' most four times. The result codes are 0 for OK, 1 for timeout, 2 for a range error, 10 for a
    ''' bad echo and 11 for bad characters.
    ''' </summary>
    Function SendBefAndGetHS(ByVal s As String) As String ' sendet Befehl s und gibt Antwort zurück
        Dim echoCNT As Integer : Dim k As Integer : Dim retval As Integer
        Dim RS232Ret As String : Dim ec As Byte : Dim Ret As String
        ' Port searching is paused during the exchange and re-enabled at Err_Exit.
        SearchComsTimer.Enabled = False : My.Application.DoEvents()
        ' Clears ComPar_s entries 0 to 9.
        echoCNT = 0 : For k = 0 To 9 : ComPar_s(k) = "" : Next k
Try_Again:
        If Alive_Label.Text = "x" Then Alive_Label.Text = "o" Else Alive_Label.Text = "x"
        SendString2Com(s) : RS232.send.Text = RS232.send.Text & "S: " & s & Chr(10)
        ' RS232Timer_Tick sets RS232TimeOut after 1000 ms; it can only fire while a DoEvents call
        ' is running.
        RS232Timer.Enabled = False : My.Application.DoEvents() : RS232TimeOut = 0 : RS232Timer.Interval = 1000 : RS232Timer.Enabled = True
        If Len(RS232.send.Text) > 5000 Then RS232.send.Text = ""
        ' The first line back must be the echo of s.
        RS232Ret = ReadLineFromCOM(2000)
        RS232.send.Text = RS232.send.Text & "RE:" & RS232Ret & Chr(10)
        If s <> RS232Ret Then
            IncrRetryErrCnt() : ClrInQ() : echoCNT = echoCNT + 1
            RS232.RS232InfoL.Text = "RS232 Error: Echo from ECU corrupt"
            If ShowCom_g Then RS232.RS232_R_Txt.Text = "Err:" & RS232Ret & "    CMD:" & s Else RS232.RS232_R_Txt.Text = ""
            ' The fourth echo failure gives up with retval 10 and counts as a bad error.
            If echoCNT < 4 Then RS232.send.Text = RS232.send.Text & "EchoErr, retry-->" & Chr(10) : GoTo Try_Again
            retval = 10 : echoCNT = echoCNT + 1 : RS232.send.Text = RS232.send.Text & "EchoErr, retryLim, ---> EXIT !" & Chr(10) : IncrBadErrCnt()
            GoTo Err_Exit
        End If
        ' The answer line is read only if the 1 s timer has not yet ticked.
        If RS232TimeOut = 0 Then
            RS232Ret = ReadLineFromCOM(1000)
            If ShowCom_g Then RS232.RS232_R_Txt.Text = "R: " & RS232Ret Else RS232.RS232_R_Txt.Text = ""
            RS232.send.Text = RS232.send.Text & "R:" & RS232Ret & Chr(10)
            If Strings.Left(s, 1) = "0" Then ' change timeout for TEST CMDs, maybe more up to delay function of the MULTI....
                Do ' for Test-CMDs: MULTI gets no CMD from UPDATER and delays every Test....  then reading stops with ""
                    RS232Ret = ReadLineFromCOM(250)
                    If ShowCom_g Then RS232.RS232_R_Txt.Text = "M:" & RS232Ret Else RS232.RS232_R_Txt.Text = ""
                    RS232.send.Text = RS232.send.Text & "R:" & RS232Ret & Chr(10)
                Loop While RS232Ret <> "" : RS232TimeOut = 0
            End If
            RS232.RS232InfoL.Text = ""
        End If
        ' A timeout retries while echoCNT stays below 4, and otherwise exits with retval 1.
        If RS232TimeOut = 1 Then
            retval = 1 : Ret = RS232Ret : ClrInQ() : echoCNT = echoCNT + 1
            If echoCNT < 4 Then IncrRetryErrCnt() : RS232.send.Text = RS232.send.Text & "No Handshake, retry-->" & Chr(10) : GoTo Try_Again
            IncrBadErrCnt() : RS232.RS232InfoL.Text = "RS232 Error: Timeout" : RS232.send.Text = RS232.send.Text & "No Handshake, retryLim, ---> EXIT !" & Chr(10) : GoTo Err_Exit
        End If
        Ret = RS232Ret
        ' An answer ending in "PR" shows a message and exits without a retry.
        If Strings.Right(RS232Ret, 2) = "PR" Then
            MsgBox("Parameter Range Error") : RS232.RS232InfoL.Text = "RS232 Error: Parameter range" : IncrBadErrCnt()
            RS232.send.Text = RS232.send.Text & "PR error ---> EXIT !" & Chr(10) : retval = 2 : GoTo Err_Exit
        End If
        ' Any character outside 32..126 makes the whole exchange retry, and after the last try it
        ' exits with retval 11.
        For i = 1 To Len(RS232Ret)
            ec = Asc(Mid(RS232Ret, i, 1))
            If ec >= 127 Or ec < 32 Then
                RS232.send.Text = RS232.send.Text & "STRING ERROR ---> EXIT !" & Chr(10)
                echoCNT = echoCNT + 1 : If echoCNT < 4 Then IncrRetryErrCnt() : GoTo Try_Again
                IncrBadErrCnt() : retval = 11
                GoTo Err_Exit
            End If
        Next i
        retval = 0
Err_Exit:
        ' Both success and failure end here, so the timer is stopped and port searching resumes on
        ' every path.
        RS232Timer.Enabled = False : My.Application.DoEvents() : ECU_Error_g = retval : SendBefAndGetHS = Ret : SearchComsTimer.Enabled = True
    End Function

    ''' <summary>
    ''' Splits an answer into fields at commas. Chr(13) is appended so the last field also ends.
    ''' ComPar_Anz is the number of fields after the first three. For example, "1,RPA,OK,12.5" gives
    ''' four fields, ComPar_s(2) = "OK", ComPar_val(3) = 12.5 and ComPar_Anz = 1; an empty answer
    ''' gives ComPar_Anz = -2.
    ''' </summary>
    Sub ZerlegeDaten(ByVal cDat As String)
        Dim i As Integer : Dim cpos As Integer : Dim myErr As Boolean : Dim c As String : Dim d As String
        ErrCode_g = 0 : cDat = cDat & Chr(13) : i = 0 : cpos = 1
Get_Kommas:
        While cpos <= Len(cDat)
            d = Mid(cDat, cpos, 1) : cpos = cpos + 1
            While d <> "," And Asc(d) <> 13    ' most ECU-com ends with Chr(13)
                If i = 5 And d = "." Or d = "," Then myErr = True
                c = c & d : d = Mid(cDat, cpos, 1) : cpos = cpos + 1
            End While : ComPar_s(i) = c : ComPar_val(i) = Val(ComPar_s(i)) : c = "" : i = i + 1
        End While : ComPar_Anz = i - 3
        ' Field 2 holds the status. Known codes map to ErrCode_g 6 to 11, and an unknown code
        ' leaves it at 0.
        If ComPar_s(2) <> "OK" AndAlso ComPar_s(1) <> "WSA" Then
            Select Case ComPar_s(2)
                Case "UC" : ErrCode_g = 6
                Case "PA" : ErrCode_g = 7
                Case "NA" : ErrCode_g = 8
                Case "PR" : ErrCode_g = 9
                Case "PL" : ErrCode_g = 10
                Case "DF" : ErrCode_g = 11
            End Select
        End If
        On Error GoTo 0
    End Sub
    ''' <summary>
    ''' Reads the used menus, then the serial number and pilot name, and mirrors the result to the
    ''' registry.
    ''' </summary>
    Sub ReadEnvironmentFromECU()
        Echo_Err_Cnt = 0 : ProgressBar1.Value = 0 : Percent_Label.Text = Str(ProgressBar1.Value) & "%" : ProgressBar1.Visible = True : Percent_Label.Visible = True : ReadMenuStructureFromECU()
        ReadPilotNameAndSN() : WriteECUStructure2Registry() : ProgressBar1.Visible = False : Percent_Label.Visible = False
    End Sub
    ''' <summary>
    ''' SaveSetting writes to the per-user VB program settings in the registry. Each menu gets a
    ''' section "MEN_m" with keys "P_p_NAM", "P_p_VAL" and so on. For example, item 0 of parameter 3
    ''' in menu 2 is key "P_3_0_ITNAM" in section "MEN_2".
    ''' </summary>
    Sub WriteECUStructure2Registry()
        ' An empty serial number is replaced by a fixed default before saving.
        If SerialNoTxt_g = "" Then SerialNoTxt_g = "12346"
        SaveSetting("LorriViaUpdater", "Settings", "SerNo", SerialNoTxt_g)
        SaveSetting("LorriViaUpdater", "Settings", "AnzMenus", Str(AnzMenus))
        Dim matS As String : Dim MenParStr As String : Dim m, p As Integer
        For m = 0 To AnzMenus
            ' Format(m, "") gives the number without the leading space Str would add.
            matS = "MEN_" & Format(m, "")
            Try : DeleteSetting("LanveVanUpdater", matS) : Catch ex As Exception : End Try
            SaveSetting("LorriViaUpdater", matS, "MenName", Men_MenName(m))
            SaveSetting("LorriViaUpdater", matS, "AnzMenPar", Men_AnzMenPar(m))
            For p = 0 To Men_AnzMenPar(m) - 1
                MenParStr = "P_" & Format(p, "") & "_"
                SaveSetting("LorriViaUpdater", matS, MenParStr & "NAM", Men_ParName(m, p))
                SaveSetting("LorriViaUpdater", matS, MenParStr & "VAL", Str(Men_ParVal(m, p)))
                SaveSetting("LorriViaUpdater", matS, MenParStr & "MIN", Str(Men_ParMin(m, p)))
                SaveSetting("LorriViaUpdater", matS, MenParStr & "MAX", Str(Men_ParMax(m, p)))
                ' Str of a Boolean stores "True" or "False"; ReadECUStructureFromRegistry checks
                ' the first letter.
                SaveSetting("LorriViaUpdater", matS, MenParStr & "CHEN", Str(Men_ChEn(m, p)))
                SaveSetting("LorriViaUpdater", matS, MenParStr & "ITSEL", Str(Men_ItSel(m, p)))
                If Men_ItSel(m, p) Then
                    For i = 0 To Men_ParMax(m, p)
                        MenParStr = "P_" & Format(p, "") & "_" & Format(i, "") & "_"
' A failure to save one item name is swallowed, and the loop goes on with the next item.
Try_Again:              Try : SaveSetting("LorriViaUpdater", matS, MenParStr & "ITNAM", Men_ParItNam(m, p, i)) : Catch ex As Exception : End Try
                    Next i
                End If
            Next p
        Next m

    End Sub
    ''' <summary>
    ''' Reverses WriteECUStructure2Registry. AnzMenus defaults to 8 if the key is absent, and a
    ''' missing menu name keeps the current one.
    ''' </summary>
    Sub ReadECUStructureFromRegistry()
        Dim matS As String : Dim MenParStr As String : Dim m, p As Integer
        AnzMenus = GetSetting("LorriViaUpdater", "Settings", "AnzMenus", 8)
        For m = 0 To AnzMenus
            matS = "MEN_" & Format(m, "")
            Men_MenName(m) = GetSetting("LorriViaUpdater", matS, "MenName", Men_MenName(m))
            Men_AnzMenPar(m) = GetSetting("LorriViaUpdater", matS, "AnzMenPar", 0)
            For p = 0 To Men_AnzMenPar(m) - 1
                MenParStr = "P_" & Format(p, "") & "_"
                Men_ParName(m, p) = GetSetting("LorriViaUpdater", matS, MenParStr & "NAM", "--")
                ' Values were saved with Str, which adds a leading space; Val ignores it.
                Men_ParVal(m, p) = Val(GetSetting("LorriViaUpdater", matS, MenParStr & "VAL", 0))
                Men_ParMin(m, p) = Val(GetSetting("LorriViaUpdater", matS, MenParStr & "MIN", 0))
                Men_ParMax(m, p) = Val(GetSetting("LorriViaUpdater", matS, MenParStr & "MAX", 0))
                ' A stored value starting with "F" (Str gives "False") means False, as does a missing
                ' key, whose default is "false".
                If UCase(Strings.Left(LTrim(GetSetting("LorriViaUpdater", matS, MenParStr & "CHEN", "false")), 1)) = "F" Then Men_ChEn(m, p) = False Else Men_ChEn(m, p) = True
                If UCase(Strings.Left(LTrim(GetSetting("LorriViaUpdater", matS, MenParStr & "ITSEL", "false")), 1)) = "F" Then Men_ItSel(m, p) = False Else Men_ItSel(m, p) = True
                If Men_ItSel(m, p) Then
                    ' Item names are loaded only for list parameters, indexes 0..Men_ParMax, with
                    ' "---" when missing.
                    For i = 0 To Men_ParMax(m, p)
                        MenParStr = "P_" & Format(p, "") & "_" & Format(i, "") & "_"
                        Men_ParItNam(m, p, i) = GetSetting("LorriViaUpdater", matS, MenParStr & "ITNAM", "---")
                    Next i
                End If
            Next p
        Next m
    End Sub

    ''' <summary>
    ''' The answer must carry exactly one field after the status; anything else leaves the stored
    ''' value unchanged and counts a bad error.
    ''' </summary>
    Sub GetParValFromECU(ByVal m As Integer, ByVal p As Integer)
        Dim cData As String : cData = SendBefAndGetHS("1,RPA," & Str(m) & "," & Str(p)) : ZerlegeDaten(cData)
        If ErrCode_g = 0 And ComPar_Anz = 1 Then Men_ParVal(m, p) = ComPar_val(3) : Men_ParVal_s(m, p) = ComPar_s(3) Else IncrBadErrCnt()
    End Sub
    Sub WriteParValToECU(ByVal m As Integer, ByVal p As Integer)
        ' Format follows the current culture, so a decimal comma becomes a period. For example, in
        ' menu 2, parameter 5 with value 1.5 sends "1,WPA, 2, 5,1.5". The answer is not checked
        ' here; only ECU_Error_g reflects it.
        Dim t As String : t = Format(Men_ParVal(m, p), "") : t = Replace(t, ",", ".")
        SendBefAndGetHS("1,WPA," & Str(m) & "," & Str(p) & "," & t)
    End Sub
    ''' <summary>
    ''' Returns through m and p the first parameter whose name contains both texts, ignoring case.
    ''' InStr finds an empty text at position 1, so an empty text matches every name. With no match,
    ''' both are set to 0.
    ''' </summary>
    Sub Find_Menu_and_ParNo_On_ParName(ByRef m As Integer, ByRef p As Integer, ByVal Text1 As String, ByVal Text2 As String)
        Dim tmp As String
        For m = 0 To AnzMenus
            For p = 0 To Men_AnzMenPar(m) - 1
                tmp = UCase(Men_ParName(m, p)) : Dim pos1 As Integer = InStr(1, tmp, UCase(Text1)) : Dim pos2 As Integer = InStr(1, tmp, UCase(Text2))
                If pos1 <> 0 And pos2 <> 0 Then Exit Sub
            Next p
        Next m : m = 0 : p = 0
    End Sub
    ''' <summary>
    ''' Reads the current pilot name first, so WSN sends the new serial number together with the
    ''' existing name.
    ''' </summary>
    Sub WriteSerNoToECU(ByVal s_no As String)
        ReadPilotNameAndSN() : SerialNoTxt_g = s_no : SendBefAndGetHS("1,WSN," & s_no & "," & PilotName_g)
        SendBefAndGetHS("1,WEE,2")
    End Sub
    ''' <summary>
    ''' Sends the name already in PilotName_g; the parameter is the serial number, not a name.
    ''' </summary>
    Sub WritePilotNameToECU(ByVal s_no As String)
        SendBefAndGetHS("1,WSN," & s_no & "," & PilotName_g) : SendBefAndGetHS("1,WEE,2")
    End Sub

    Sub ReadPilotNameAndSN()
        Dim cData As String : cData = SendBefAndGetHS("1,RSN,1") : ZerlegeDaten(cData)
        ' Fields 3 and 4 hold the serial number and the name. On an error status they become "0"
        ' and "".
        If ErrCode_g = 0 Then SerialNoTxt_g = ComPar_s(3) : PilotName_g = ComPar_s(4) Else SerialNoTxt_g = "0" : PilotName_g = ""
    End Sub

    ''' <summary>
    ''' Clamps v into min..max; for example, 7 in 0..5 gives 5. If min &gt; max, the result is min,
    ''' because that check runs last.
    ''' </summary>
    Function LimitRange(ByVal v As Double, ByVal min As Double, ByVal max As Double) As Double
        If v > max Then v = max
        If v < min Then v = min
        LimitRange = v
    End Function

    Sub ReadMenuStructureFromECU()
        Dim m As Integer
        Echo_Err_Cnt = 0
        For m = 0 To AnzMenus
            ' Each menu sets a base percentage; for example, with AnzMenus = 8 and m = 2 it is 25.
            ' ReadMenuFromECU adds to it per parameter.
            ProgressBar1.Value = 100 / AnzMenus * m : Percent_Label.Text = Str(ProgressBar1.Value) & "%"
            If Men_Used(m) Then ReadMenuFromECU(m)
        Next m
    End Sub
    ''' <summary>
    ''' RMI must answer with exactly three fields after the status. The request is repeated up to
    ''' four times; after that ErrCode_g = 1 reports the menu as unreadable.
    ''' </summary>
    Sub ReadMenuFromECU(ByVal m As Integer)
        Dim p As Integer : Dim t As Double : Dim cData As String : Dim cReps As Integer : cReps = 0
Again:  cData = SendBefAndGetHS(",RMI," & Str(m)) : ZerlegeDaten(cData)
        If ComPar_Anz <> 3 Then 'get Parameter Count,...
            cReps = cReps + 1 : If cReps < 4 Then RS232.send.Text = RS232.send.Text & "RMI, ParCntErr, ---> Retry" & Chr(10) : GoTo Again
            RS232.send.Text = RS232.send.Text & "RMI, ParCntErr, ---> Exit!" & Chr(10) : ErrCode_g = 1
        End If
        If ErrCode_g = 0 Then
            ' The parameter count is field 3, or field 5 when SysCode_g has the value tested here.
            Men_AnzMenPar(m) = ComPar_val(3) : If SysCode_g = "9876" Then Men_AnzMenPar(m) = ComPar_val(5)
            For p = 0 To Men_AnzMenPar(m) - 1
                ' Adds each parameter's share of its menu; for example, with 8 menus and 4
                ' parameters each step is 3.125. The total is capped at 100.
                t = ProgressBar1.Value + 100 / AnzMenus / Men_AnzMenPar(m) : If t > 100 Then t = 100
                ProgressBar1.Value = t : Percent_Label.Text = Str(ProgressBar1.Value) & "%"
                GetMenParFromECU(m, p)
            Next p
        Else
            ' The MsgBox result is not used; the menu's parameters are left as they were.
            IncrBadErrCnt() : MsgBox("CommError: Can not read menu data !", MsgBoxStyle.OkCancel) : Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' RPL must answer with six fields: value, min, max, name, change flag and list flag. For list
    ''' parameters, every item name from 0 to max is then read with RPS.
    ''' </summary>
    Sub GetMenParFromECU(ByVal m As Integer, ByVal p As Integer)
        Dim cData As String : Dim cReps As Integer : Dim i As Integer : cReps = 0 : i = 0
Again:
        cData = SendBefAndGetHS("1,RPL," & Str(m) & "," & Str(p)) : ZerlegeDaten(cData)
        If ComPar_Anz <> 6 Then
            cReps = cReps + 1
            If cReps < 4 Then RS232.send.Text = RS232.send.Text & "RPL, ParCntErr, ---> Retry" & Chr(10) : GoTo Again
            RS232.send.Text = RS232.send.Text & "RPL, ParCntErr, ---> Exit!" & Chr(10) : IncrBadErrCnt() : ErrCode_g = 1
        End If

        If ErrCode_g = 0 Then
            Men_ParVal_s(m, p) = ComPar_s(3) : Men_ParVal(m, p) = ComPar_val(3) : Men_ParMin(m, p) = ComPar_val(4) : Men_ParMax(m, p) = ComPar_val(5)
            Men_ParName(m, p) = ComPar_s(6)
            If ComPar_val(7) = 0 Then Men_ChEn(m, p) = False Else Men_ChEn(m, p) = True
            If ComPar_val(8) = 0 Then Men_ItSel(m, p) = False Else Men_ItSel(m, p) = True
            ' A list parameter with max above 45 is requested again, sharing cReps with the count
            ' retries. If it still reports such a max, it is treated as a plain value.
            If Men_ParMax(m, p) > 45 And Men_ItSel(m, p) Then
                cReps = cReps + 1 : If cReps < 4 Then GoTo Again
                Men_ItSel(m, p) = False
            End If
            If Men_ItSel(m, p) Then
                For j As Integer = 0 To Men_ParMax(m, p)
                    cReps = 0
Get_next_Par:       cData = SendBefAndGetHS("1,RPS," & Str(m) & "," & Str(p) & "," & Str(j)) : ZerlegeDaten(cData)
                    If ComPar_Anz <> 1 Then
                        cReps = cReps + 1
                        If cReps < 4 Then RS232.send.Text = RS232.send.Text & "RPS, ParCntErr, ---> Retry" & Chr(10) : GoTo Get_next_Par
                        ' After four failed tries on one item, the whole parameter is re-read from
                        ' RPL, at most twice (i = 1 and 2), before giving up.
                        i = i + 1 : If i < 3 Then cReps = 0 : GoTo Again
                        RS232.send.Text = RS232.send.Text & "RPS, ParCntErr, ---> Exit!" & Chr(10) : ErrCode_g = 1
                    End If
                    ' ZerlegeDaten resets ErrCode_g for each item, so one failed item does not
                    ' stop the next. A failed item keeps its old name.
                    If ErrCode_g = 0 Then
                        Men_ParItNam(m, p, j) = ComPar_s(3)
                    Else
                        IncrBadErrCnt()
                    End If
                Next j
            End If
        Else
            IncrBadErrCnt()
        End If

    End Sub
    ''' <summary>
    ''' The label shows retries/bad errors, for example " 3/ 1", since Str adds leading spaces.
    ''' </summary>
    Sub IncrBadErrCnt()
        Bad_Err_Cnt = Bad_Err_Cnt + 1 : EchoErrCnt_Label.Text = Str(Echo_Err_Cnt) & "/" & Str(Bad_Err_Cnt)
    End Sub
    ''' <summary>
    ''' Total_Err_Cnt is cleared only by ZeroErrCnts, while Echo_Err_Cnt is also cleared when the
    ''' menu structure is read.
    ''' </summary>
    Sub IncrRetryErrCnt()
        Echo_Err_Cnt = Echo_Err_Cnt + 1 : Total_Err_Cnt = Total_Err_Cnt + 1 : EchoErrCnt_Label.Text = Str(Echo_Err_Cnt) & "/" & Str(Bad_Err_Cnt)
        RS232.TotalErrCnt_Label.Text = Str(Total_Err_Cnt)
    End Sub
    Sub ZeroErrCnts()
        Echo_Err_Cnt = 0 : Total_Err_Cnt = 0 : Bad_Err_Cnt = 0 : EchoErrCnt_Label.Text = Str(Echo_Err_Cnt) & "/" & Str(Bad_Err_Cnt)
        RS232.TotalErrCnt_Label.Text = Str(Total_Err_Cnt)
    End Sub

    Sub SendString2Com(ByVal s As String)
        ' Adds the Chr(13) terminator that the ECU expects.
        RS232SendString(s & Chr(13))
    End Sub
    ''' <summary>
    ''' Bytes are read one by one. Chr(10) is dropped, and Chr(13) ends the line without being
    ''' included. If ReadLineTimer_TimeOut turns true first, the partial text collected so far is
    ''' returned.
    ''' </summary>
    Function ReadLineFromCOM(ByVal ms As Integer) As String ' one line up to Chr(13), "" when nothing comes within ms
        Dim s As String = "" : Dim c As Integer
        ReadLineTimer.Enabled = False : ReadLineTimer.Interval = ms : ReadLineTimer_TimeOut = False : ReadLineTimer.Enabled = True
        Do
            If SerialPort1.BytesToRead <> 0 Then
                c = SerialPort1.ReadByte() : If c = 13 Then Exit Do
                If c <> 10 Then s = s & Chr(c)
            Else
                My.Application.DoEvents()
            End If
        Loop Until ReadLineTimer_TimeOut
        ReadLineTimer.Enabled = False : ReadLineFromCOM = s
    End Function
    Private Sub RS232Timer_Tick(sender As Object, e As EventArgs) Handles RS232Timer.Tick
        ' Stays set until the next attempt in SendBefAndGetHS clears it.
        RS232TimeOut = 1
    End Sub
    ''' <summary>
    ''' Counts ticks; SwitchECU2Application stops waiting once the count reaches 1.
    ''' </summary>
    Private Sub GeneralTimer_Tick(sender As Object, e As EventArgs) Handles GeneralTimer.Tick
        GeneralTimer_Flag = GeneralTimer_Flag + 1
    End Sub
    Private Sub SearchComsTimer_Tick(sender As Object, e As EventArgs) Handles SearchComsTimer.Tick
        ' Refreshes the port list; SendBefAndGetHS pauses this timer during an exchange.
        GetSerialPortNames()
    End Sub

    Sub SelectMenusUsed_ECUread()
        ' Menus are picked by name, so both menu sets of AssignBuffer2ID are covered; INFO is always read.
        Dim m As Integer : Dim n As String
        ' Men_Used is set anew for every menu by case-insensitive substring tests. For example,
        ' "SYSTEM LIMITS" is picked only with AutoRestoreLimits ticked.
        For m = 0 To AnzMenus
            n = UCase(Men_MenName(m))
            Men_Used(m) = InStr(n, "INFO") > 0 Or (AutoRestoreStats.Checked And InStr(n, "STATISTICS") > 0) Or (AutoRestoreLimits.Checked And InStr(n, "LIMITS") > 0) _
                Or (SaveBasicPump.Checked And (InStr(n, "BASIC") > 0 Or InStr(n, "PUMP") > 0))
        Next m
    End Sub

    ''' <summary>
    ''' Writes the settings of a file made by WriteEnvironment2Disk back into the ECU: each named
    ''' parameter of a used menu whose change flag is set gets the saved value (a list item as its
    ''' index), clamped to the limits of the running firmware. "1,WEE,2" stores them.
    ''' </summary>
    Sub ReWriteOldSettings2ECU(ByVal FileName As String)
        Dim m, p, j As Integer : Dim l, n, t As String : Dim v As Double : Dim q As Integer
        ' Without the file nothing is sent to the ECU.
        If Not My.Computer.FileSystem.FileExists(FileName) Then MsgBox("No backup file: " & FileName) : Exit Sub
        Status_Label.Text = "Restore: switching mode..." : ProgressBar1.Value = 5 : Percent_Label.Text = Str(ProgressBar1.Value) & "%" : ProgressBar1.Visible = True : Percent_Label.Visible = True
        SwitchECU2Application()
        If ECU_Error_g <> 0 Then Status_Label.Text = "Restore: no answer from ECU!" : Exit Sub
        ' The structure is read fresh from the ECU, so names, limits and change flags come from
        ' the running firmware, not from the file.
        ECU_connected_G = False : ZeroErrCnts() : SelectMenusUsed_ECUread() : ReadMenuStructureFromECU()
        Status_Label.Text = "Restore: write settings..." : m = 0
        ' Removing Chr(13) lets files with either CRLF or LF line ends split the same way.
        For Each l In Split(Replace(My.Computer.FileSystem.ReadAllText(FileName), Chr(13), ""), Chr(10))
            ' q is the position of the closing quote, found by searching from the second
            ' character.
            q = InStr(2, l, "'")
            ' A "Menu : 3" line sets m to 3 through Val. Header and empty lines match neither
            ' branch, and lines before any Menu line use menu 0.
            If Strings.Left(l, 6) = "Menu :" Then
                m = Val(Mid(l, 7))
            ElseIf Strings.Left(l, 1) = "'" And q > 0 And Men_Used(m) Then
                ' For example, "'Alarm'               : 12.5" gives n = "Alarm" and t = "12.5".
                n = Mid(l, 2, q - 2) : t = Trim(Mid(l, InStr(q, l, ":") + 1))
                If Strings.Left(t, 3) = "!!!" Then t = Mid(t, 4)
                For p = 0 To Men_AnzMenPar(m) - 1
                    ' Names must match exactly. Parameters whose change flag is off, and
                    ' parameters missing from the file, are not written.
                    If Men_ParName(m, p) = n And Men_ChEn(m, p) Then
                        v = Val(t)
                        ' For a list parameter, a matching item name sets its index. If no item
                        ' name matches, the Val of the text is used.
                        If Men_ItSel(m, p) Then
                            For j = 0 To Men_ParMax(m, p)
                                If Men_ParItNam(m, p, j) = t Then v = j
                            Next j
                        End If
                        ' Each value is clamped and written at once; WriteParValToECU does not
                        ' check the ECU's answer.
                        Men_ParVal(m, p) = LimitRange(v, Men_ParMin(m, p), Men_ParMax(m, p)) : WriteParValToECU(m, p)
                        Exit For
                    End If
                Next p
            End If
        Next l
        SendBefAndGetHS("1,WEE,2") : ProgressBar1.Visible = False : Percent_Label.Visible = False : Status_Label.Text = "Restore: settings written!"
    End Sub

End Class
