' Drives a serial link to a device bootloader and also prepares and stores an address/byte data
' buffer. Outgoing bytes go through RS232ByteOut or its silent twin. They are sent only after
' OpenSerialPort has set Actual_UsedComIdx_G and opened SerialPort1. Incoming bytes are read
' through GetRS232Byte, which also logs them in the shared InQ until ClrInQ resets it. Commands
' follow a fixed order: a SYNC/ACK handshake, then a command byte with its complement, then
' parameters closed by an XOR checksum kept in CheckSum, or in TransmitDataBlock a length-prefixed
' frame with a 16-bit sum. SetDataLoHiAdresses sorts and checks the shared DataAdr/Data buffer,
' and WriteData2File stores it in a position-encoded file whose Pos_G and CRC16 steps a reader
' must replay in the same order.
Imports System.IO
Imports System.IO.Ports
Imports System.Net
Imports System.ComponentModel

Partial Public Class Form1

    ''' <summary>
    ''' Sorts the shared DataAdr/Data buffer by address and checks it. Returns 0 when every address
    ''' from index 0 to EndIdx_G is at least FLASH_START_ADR and unique. Returns 2 after clearing
    ''' the buffer on a low address, and 1 after clearing it on a repeated address. With
    ''' DataAtSameAdr_Allowed, entries that repeat both address and byte are dropped first, so only
    ''' differing bytes at one address count as repeats.
    ''' </summary>
    Private Function SetDataLoHiAdresses(DataAtSameAdr_Allowed As Boolean) As Byte
        Dim ii, jj, HelpAdr, SortIdx, SortHelpAdr As UInt32
        Dim ByteTmp As Byte
        Dim SortREQ As Boolean = False
        Dim AdrEmptyFlag As Boolean
        Dim SegStartAdr As Integer
        Dim S_A As Integer
        Dim DataTotalLen As UInt32 = 0
        Dim SegLength As UInt32

        'Conclusion of DataAdresses : Lowest Adress OR: Highest Adress below LinStartAdress

        Data_LowAdr = EMPTY_ADRESS - 1
        Data_HighAdr = 0
        EndIdx_G = MAXBUFLEN - 1


        ShwTxtInfo("scan data...")
        ' Finds the lowest and highest used addresses and sets EndIdx_G to the last index whose
        ' address is not EMPTY_ADRESS. If no entry is used, EndIdx_G stays MAXBUFLEN - 1 and both
        ' limits keep their start values.
        For ii = 0 To MAXBUFLEN - 1
            HelpAdr = DataAdr(ii)
            If HelpAdr <> EMPTY_ADRESS Then
                If HelpAdr > Data_HighAdr Then Data_HighAdr = HelpAdr
                If HelpAdr < Data_LowAdr Then Data_LowAdr = HelpAdr
                EndIdx_G = ii
            End If

        Next
        ShwDataBuffer("after read:")


        ' Each pass sorts, then (when allowed) blanks exact duplicates. Blanking sets SortREQ,
        ' which repeats the pass so the blanked slots are sorted away and EndIdx_G is recomputed
        ' before the next duplicate check.
        Do
            ShwTxtInfo("sorting data...")
            'Bubble-Sort of DataAdr, smalest first, Data to be sorted also!!
            For ii = 0 To EndIdx_G - 1
                ' For each position, the smallest address in the rest of the range is located and
                ' swapped in, and its Data byte moves with it so address/byte pairs stay aligned.
                ' Example: addresses 5,3,4 become 3,5,4 after ii = 0 and 3,4,5 after ii = 1.
                SortHelpAdr = DataAdr(ii)
                SortIdx = ii + 1
                For jj = ii + 1 To EndIdx_G
                    If DataAdr(jj) < SortHelpAdr Then
                        SortHelpAdr = DataAdr(jj)
                        SortIdx = jj
                    End If
                Next
                If DataAdr(SortIdx) < DataAdr(ii) Then
                    HelpAdr = DataAdr(ii)
                    ByteTmp = Data(ii)
                    DataAdr(ii) = DataAdr(SortIdx)
                    Data(ii) = Data(SortIdx)
                    DataAdr(SortIdx) = HelpAdr
                    Data(SortIdx) = ByteTmp
                End If
            Next
            ShwDataBuffer("after Sort")

            ' Without DataAtSameAdr_Allowed one sort is all that runs, and any repeated address is
            ' then caught by the pairwise check below and ends in return 1.
            If Not DataAtSameAdr_Allowed Then Exit Do

            ShwTxtInfo("find duplikate data...")
            ' True only from the second pass on: the previous pass blanked entries, so the last
            ' used index may have moved down.
            If SortREQ Then
                EndIdx_G = MAXBUFLEN - 1
                For ii = 0 To MAXBUFLEN - 1
                    HelpAdr = DataAdr(ii)
                    If HelpAdr <> EMPTY_ADRESS Then
                        EndIdx_G = ii
                    End If
                Next
            End If

            SortREQ = False

            For ii = 0 To EndIdx_G - 1
                ' After sorting, equal addresses sit next to each other, so comparing neighbours
                ' finds each exact duplicate. The second copy gets EMPTY_ADRESS and filler byte
                ' 255. An equal address with a different byte is kept.
                If DataAdr(ii) = DataAdr(ii + 1) And Data(ii) = Data(ii + 1) And DataAdr(ii) <> EMPTY_ADRESS Then
                    DataAdr(ii + 1) = EMPTY_ADRESS
                    Data(ii + 1) = 255
                    SortREQ = True
                End If
            Next
            ShwDataBuffer("after Duplicate check")
        Loop While SortREQ


        'check if data are continous, found segments, with gap
        S_A = DataAdr(0)
        ShwTxtInfo("find segments")
        ' Adds the lengths of runs of consecutive addresses into DataTotalLen; AdrEmptyFlag is
        ' True while inside a run and SegStartAdr holds the run's first address. Example:
        ' 100,101,102,200 opens a run at 101, and 200 closes it with length 102 - 100 + 1 = 3.
        For ii = 1 To EndIdx_G
            HelpAdr = DataAdr(ii)
            If HelpAdr <> EMPTY_ADRESS Then
                If S_A = HelpAdr - 1 Then 'new segment ?
                    If Not AdrEmptyFlag Then
                        SegStartAdr = S_A
                        AdrEmptyFlag = True
                    End If
                    S_A = HelpAdr
                Else
                    If AdrEmptyFlag Then
                        SegLength = DataAdr(ii - 1) - SegStartAdr + 1
                        DataTotalLen = DataTotalLen + SegLength
                        S_A = HelpAdr
                        AdrEmptyFlag = False
                    End If
                End If
            End If
        Next
        ' After the loop ii is EndIdx_G + 1, so DataAdr(ii - 1) is the last entry, and a run still
        ' open at the end is added here.
        If AdrEmptyFlag Then
            SegLength = DataAdr(ii - 1) - SegStartAdr + 1
            DataTotalLen = DataTotalLen + SegLength
        End If

        ' Both checks cover indices 0 to EndIdx_G only, and the duplicate check compares every
        ' pair, so its cost grows with the square of the used length.
        For ii = 0 To EndIdx_G

            ' Any address below FLASH_START_ADR (&H8000000) clears the whole buffer and returns 2.
            If DataAdr(ii) < FLASH_START_ADR Then
                MsgBox("Adress-RangeError-> buffer cleared Adr=" & Hex(DataAdr(ii)), MsgBoxStyle.OkCancel)
                ClrDataBuffer()
                Return 2
            End If


            For jj = 0 To EndIdx_G
                If ii <> jj And DataAdr(ii) = DataAdr(jj) Then
                    MsgBox("Error duplicate adresses found-> buffer cleared, Adr=" & Hex(DataAdr(ii)), MsgBoxStyle.OkCancel)
                    ClrDataBuffer()
                    Return 1
                End If
            Next

        Next
        For ii = 0 To EndIdx_G
        Next
        Return 0
    End Function


    ''' <summary>
    ''' Rebuilds ListBox1 and the 1-based ComPort_names_G table from the system's port names.
    ''' ComPort_Valid_G(n) is set True whenever the name in slot n changes and is not reset here.
    ''' ChangeComPort_Button is enabled only with at least two ports to switch between.
    ''' </summary>
    Public Sub GetSerialPortNames()
        Dim ComPort As String
        Dim ii As Integer

        ComPorts_found_G = 0

        ListBox1.Items.Clear()

        For Each ComPort In My.Computer.Ports.SerialPortNames
            ListBox1.Items.Add(ComPort)
            ComPorts_found_G = ComPorts_found_G + 1
            If ComPort_names_G(ComPorts_found_G) <> ComPort Then
                ComPort_Valid_G(ComPorts_found_G) = True
            End If
            ComPort_names_G(ComPorts_found_G) = ComPort
        Next
        If ComPorts_found_G >= 2 Then
            ChangeComPort_Button.Enabled = True
        Else
            ChangeComPort_Button.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Opens the port at 1-based index P at FastBaud115 and returns that index, or returns 0 when
    ''' the open fails. P = 0 or P beyond the known port count is taken as 1, so calls with
    ''' Actual_UsedComIdx_G + 1 cycle through the ports. The Exit For at the end of the loop body
    ''' means one index is tried per call.
    ''' </summary>
    Private Function OpenSerialPort(P As Integer) As Integer
        ' Configure and open serial port
        ' Returnvalue > 0, ComPort valid and opened
        Dim ii As Integer
        Dim ComError As Integer

        ' The range check uses ComPorts_found_G from the previous scan, before GetSerialPortNames
        ' refreshes it.
        If P = 0 Then
            P = 1
        Else
            If P > ComPorts_found_G Then P = 1
        End If

        Call GetSerialPortNames()

        ' An open error goes to OpenErr, whose Resume Next takes the ComError branch below.
        On Error GoTo OpenErr
        For ii = P To ComPorts_found_G
            ' Setting Actual_UsedComIdx_G to 0 makes RS232ByteOut drop bytes while no port is in
            ' use.
            If SerialPort1.IsOpen Then
                Actual_UsedComIdx_G = 0
                SerialPort1.Close()                     ' sollte eigentlich nicht nötig sein
            End If

            If Not SerialPort1.IsOpen Then  ' Try Open Port 1
                RS232Sent_TextBox.Text = ""
                SerialPort1.BaudRate = FastBaud115
                SerialPort1.PortName = ComPort_names_G(ii)
                SerialPort1.Open()
                ' ComError is still 0 only if Open raised nothing; otherwise OpenErr stored the
                ' error number and resumed at this line.
                If ComError = 0 Then
                    Actual_UsedComIdx_G = ii
                    Label_UsedPort.Text = ComPort_names_G(ii)
                    Call ClrInQ()
                    On Error GoTo 0
                    Return Actual_UsedComIdx_G
                Else
                    ComError = 0
                End If
            End If
            Exit For
        Next
        On Error GoTo 0

        Label_UsedPort.Text = "---"
        Return 0

OpenErr:
        MsgBox("Serial Port Open Error" & Str(Err.Number))
        ComError = Err.Number
        Resume Next
    End Function
    Private Sub CloseSerialPort()
    End Sub



    Private Sub TextBox1_TextChanged(sender As Object, e As EventArgs)

    End Sub

    Private Sub ChangeComPort_Button_Click(sender As Object, e As EventArgs) Handles ChangeComPort_Button.Click
        ' Steps to the next port index; past the last port, OpenSerialPort wraps back to index 1.
        Call OpenSerialPort(Actual_UsedComIdx_G + 1)

    End Sub

    ''' <summary>
    ''' While Wait4SyncFlag is set, drains received bytes looking for ACK. The first ACK clears the
    ''' flag, sets STM32_Present and runs SyncSTM32. Any error inside is skipped line by line
    ''' through FehlerTIMER's Resume Next.
    ''' </summary>
    Private Sub Timer1_Tick(sender As Object, e As EventArgs)
        Dim rcv As Byte
        On Error GoTo FehlerTIMER
        If Wait4SyncFlag Then
            Do While SerialPort1.BytesToRead <> 0
                rcv = GetRS232Byte()
                If rcv = ACK Then
                    Wait4SyncFlag = False
                    STM32_Present = True
                    SyncSTM32()
                End If
            Loop
            If Wait4SyncFlag Then
                ' SYNC is the byte the STM32 system bootloader uses to detect the baud rate. It is
                ' resent on every tick until an ACK is received.
                Call RS232ByteOut(SYNC)
            End If
        End If
        On Error GoTo 0
        Exit Sub
FehlerTIMER:
        Resume Next

    End Sub

    ''' <summary>
    ''' Clears the input, then waits for a reply and sends up to two more SYNC bytes if none comes,
    ''' ending with one last wait. Whatever arrived is discarded by the final ClrInQ, so the outcome
    ''' of the handshake is not checked here.
    ''' </summary>
    Private Sub SyncSTM32()
        Call ClrInQ()

        If Not Wait4RS232InData(1) Then
            Call RS232ByteOut(SYNC)
            If Not Wait4RS232InData(1) Then
                Call RS232ByteOut(SYNC)
            End If
        End If
        Call Wait4RS232InData(1)

        Call ClrInQ()
    End Sub

    ''' <summary>
    ''' Returns True once at least C bytes are pending, without reading them. The timeout counts
    ''' polling iterations, not time. The counter restarts whenever the pending count changes, so it
    ''' gives up after 10000 polls in a row with no new byte, and how long that takes depends on CPU
    ''' speed.
    ''' </summary>
    Private Function Wait4RS232InData(C As Integer) As Boolean
        Dim ReadCnt As Integer
        Dim OldByteCnt As Integer
        OldByteCnt = SerialPort1.BytesToRead
        ReadCnt = 0

        Do
            If SerialPort1.BytesToRead >= C Then
                Return True
            End If
            If OldByteCnt <> SerialPort1.BytesToRead Then
                OldByteCnt = SerialPort1.BytesToRead
                ReadCnt = 0
            End If
            ReadCnt = ReadCnt + 1
        Loop Until ReadCnt > 10000
        Return False
    End Function


    Private Sub ClosePort_Button_Click(sender As Object, e As EventArgs) Handles ClosePort_Button.Click
        SerialPort1.Close()
        Label_UsedPort.Text = "---"
    End Sub

    Private Sub SyncAndReadInput_Click(sender As Object, e As EventArgs)
        Call SyncSTM32()
        ' Once the handshake has run, this moves whatever the device sends into InQ.
        Call Wait4RS232InData(1)
        Call ReadRS232InBuffer()
    End Sub

    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        ' Disabled while it runs: the backup ends in a connect, whose PerformClick on Button5 is
        ' then ignored.
        Button5.Enabled = False
        GetMenuSettingsFromECU()
        Button5.Enabled = True
    End Sub


    Private Sub TextBox2_TextChanged(sender As Object, e As EventArgs)

    End Sub

    ''' <summary>
    ''' Reads one pending byte and appends it to InQ at InQ_Len, so InQ holds everything read since
    ''' the last ClrInQ. With nothing pending it shows a message and returns 0.
    ''' </summary>
    Public Function GetRS232Byte() As Byte
        Dim c As Byte
        If SerialPort1.BytesToRead <> 0 Then
            c = SerialPort1.ReadByte()
            InQ(InQ_Len) = c
            InQ_Len = InQ_Len + 1
            Return c
        End If
        MsgBox("GetRS232Byte, Error! Buffer empty")
        Return 0
    End Function

    ''' <summary>
    ''' Sends a bootloader command as the byte followed by its complement. For &amp;H11 the pair is
    ''' &amp;H11, &amp;HEE (255 - 17 = 238).
    ''' </summary>
    Private Sub SendCommand(c As Byte)
        Dim b As Byte
        b = 255 - c
        Call RS232ByteOut(c)
        Call RS232ByteOut(b)
    End Sub

    ''' <summary>
    ''' The 200 ms DoDelay lets bytes still in transit arrive before the driver buffer and the InQ
    ''' count are both reset. Other UI events can run during that delay.
    ''' </summary>
    Public Sub ClrInQ()
        Call DoDelay(200)        '2 Char time
        If SerialPort1.IsOpen Then
            SerialPort1.DiscardInBuffer()
        End If
        InQ_Len = 0
    End Sub

    Private Sub ECUProgram_Button_Click(sender As Object, e As EventArgs) Handles ECUProgram_Button.Click
        ProgramECU()
    End Sub


    ''' <summary>
    ''' Drains every pending byte into InQ through GetRS232Byte.
    ''' </summary>
    Private Sub ReadRS232InBuffer()
        Do While SerialPort1.BytesToRead <> 0
            GetRS232Byte()
        Loop
    End Sub
    ''' <summary>
    ''' Writes one byte only when a port index is in use and the port is open; otherwise the byte is
    ''' dropped. Each sent byte is appended to RS232Sent_TextBox as a comma plus Str(b), which has a
    ''' leading space, e.g. ", 17". The box is emptied once it passes 2000 characters.
    ''' </summary>
    Private Sub RS232ByteOut(b As Byte)
        If Actual_UsedComIdx_G <> 0 And SerialPort1.IsOpen Then
            Dim t(0) As Byte
            t(0) = b

            SerialPort1.Write(t, 0, 1)
            If Len(RS232Sent_TextBox.Text) > 2000 Then
                RS232Sent_TextBox.Text = ""
            End If
            RS232Sent_TextBox.Text = RS232Sent_TextBox.Text & "," & Str(b)
        End If
        Exit Sub
    End Sub
    ''' <summary>
    ''' Same send rule as RS232ByteOut but without the text box log; TransmitDataBlock uses it for
    ''' its long frames.
    ''' </summary>
    Private Sub RS232ByteOut_silent(b As Byte)
        If Actual_UsedComIdx_G <> 0 And SerialPort1.IsOpen Then
            Dim t(0) As Byte
            t(0) = b

            SerialPort1.Write(t, 0, 1)
        End If
        Exit Sub
    End Sub

    Private Sub RS232SendString(s As String)
        Dim ii As Integer
        For ii = 1 To Len(s)
            ' Each character goes out as its Asc code, one byte per character.
            Call RS232ByteOut(Asc(Mid(s, ii, 1)))
        Next

    End Sub

    Private Sub SendAck_Click(sender As Object, e As EventArgs)
        Call RS232ByteOut(ACK)
    End Sub

    ''' <summary>
    ''' Blocks the caller without freezing the form. It enables DoDelayTimer for ms milliseconds and
    ''' pumps messages until DoDelayTimer_Flag becomes True, which has to be done by that timer's
    ''' tick handling. Because DoEvents runs other handlers meanwhile, clicks and timer ticks can
    ''' enter serial code again during the wait.
    ''' </summary>
    Public Sub DoDelay(ms As Integer)
        DoDelayTimer.Interval = ms
        DoDelayTimer_Flag = False
        DoDelayTimer.Enabled = True
        Do
            Application.DoEvents()
        Loop Until DoDelayTimer_Flag
        DoDelayTimer.Enabled = False
    End Sub

    Private Sub TimeOut_Timer_Tick(sender As Object, e As EventArgs) Handles TimeOut_Timer.Tick
        ' Counts TimeOut_Cnt down to 0 and stops there. TransmitDataBlock sets the count to 10, so
        ' its reply wait lasts ten ticks of this timer.
        If TimeOut_Cnt <> 0 Then TimeOut_Cnt = TimeOut_Cnt - 1
    End Sub

    ''' <summary>
    ''' While SeqTimer_STATE_G is 0, pending bytes are read (and logged in InQ) until one is
    ''' SLAVE_ACK, which moves the state to 1. In the loop condition And binds tighter than AndAlso,
    ''' so BytesToRead is only queried when the state is 0 and the port is open.
    ''' </summary>
    Private Sub SendInitSeqTimer_Tick(sender As Object, e As EventArgs) Handles SendInitSeqTimer.Tick
        ' SYNC is resent on every tick until the bootloader answers with SLAVE_ACK.
        Do While SeqTimer_STATE_G = 0 And SerialPort1.IsOpen AndAlso SerialPort1.BytesToRead <> 0
            If GetRS232Byte() = SLAVE_ACK Then SeqTimer_STATE_G = 1
        Loop
        If SeqTimer_STATE_G = 0 Then RS232ByteOut(SYNC)
    End Sub

    ''' <summary>
    ''' Sends one frame: length low and high, Cmd, SubCmd, ByteArray(0..Len-1), then the 16-bit
    ''' sum of Cmd to the last data byte, low byte first. Returns 1 when the frame is answered with
    ''' SLAVE_ACK within Tries sends, else 0. A reply frame after the ACK stays in the port.
    ''' </summary>
    Private Function TransmitDataBlock(Cmd As Byte, SubCmd As Integer, Len As Integer, Tries As Integer) As Byte
        Dim ii As Integer
        ' The checksum is a plain sum, not XOR. Example: Cmd &H31, SubCmd 2 and data 1, 2 give 49
        ' + 2 + 1 + 2 = 54, sent as 54, 0. Len = 300 goes out as 44, 1.
        Dim Cs As UInt32 = Cmd + (SubCmd And 255)
        For ii = 0 To Len - 1
            Cs = Cs + ByteArray(ii)
        Next
        Do While Tries > 0
            Tries = Tries - 1
            RS232ByteOut_silent(Len And 255)
            RS232ByteOut_silent((Len >> 8) And 255)
            RS232ByteOut_silent(Cmd)
            RS232ByteOut_silent(SubCmd And 255)
            For ii = 0 To Len - 1
                RS232ByteOut_silent(ByteArray(ii))
            Next
            RS232ByteOut_silent(Cs And 255)
            RS232ByteOut_silent((Cs >> 8) And 255)
            TimeOut_Cnt = 10
            ' TimeOut_Timer lowers TimeOut_Cnt while DoEvents runs. The wait ends on the first
            ' received byte or when the count reaches 0.
            Do While SerialPort1.BytesToRead = 0 And TimeOut_Cnt <> 0
                My.Application.DoEvents()
            Loop
            If SerialPort1.BytesToRead <> 0 Then
                ' Only the first reply byte is read. Any other byte is consumed and counts as a
                ' failed try, and the whole frame is sent again while tries remain.
                If SerialPort1.ReadByte() = SLAVE_ACK Then Return 1
            End If
        Loop
        Return 0
    End Function

    Private Sub Timer2_Tick(sender As Object, e As EventArgs) Handles Timer2.Tick
        If HalfSecondDelay <> 0 Then
            HalfSecondDelay = HalfSecondDelay - 1
        End If

    End Sub

    ''' <summary>
    ''' Waits d ticks of Timer2 at 500 ms each, so d = 4 waits about 2 s. The loop body runs once
    ''' before WaitDelay is checked, so d = 0 returns after one DoEvents.
    ''' </summary>
    Private Sub DoHalfSecondDelay(d As Integer)
        Timer2.Enabled = False
        HalfSecondDelay = d

        Timer2.Interval = 500
        Timer2.Enabled = True

        Do
            Application.DoEvents()
        Loop While WaitDelay() = 0
    End Sub
    ''' <summary>
    ''' Returns 1 when the half-second countdown has reached 0, else 0. No return type is declared,
    ''' so the result is an Object.
    ''' </summary>
    Public Function WaitDelay()
        If HalfSecondDelay = 0 Then Return 1
        Return 0
    End Function

    ''' <summary>
    ''' Reads 256 bytes from FLASH_START_ADR with the read command. It sends the command pair, then
    ''' the address most significant byte first with an XOR checksum, then length &amp;HFF and its
    ''' complement 0. Replies are only waited for, and all pending bytes then go into InQ.
    ''' </summary>
    Private Sub ReadMem_Button_Click(sender As Object, e As EventArgs)
        Dim StartAdr(4) As Byte

        Call SyncSTM32()
        Call SendCommand(&H11)   ' READ Mem
        Call Wait4RS232InData(1) ' 1 ACK!!
        Call Wait4RS232InData(2)
        Dim CMD_Len As Byte
        Dim ii As Integer
        Dim FlashStartAdr As Integer
        FlashStartAdr = FLASH_START_ADR
        StartAdr(0) = FlashStartAdr And &HFF
        StartAdr(1) = (FlashStartAdr And &HFF00) / 256
        StartAdr(2) = (FlashStartAdr And &HFF0000) / 65536
        StartAdr(3) = (FlashStartAdr And &HFF000000) / 16777216

        CheckSum = 0
        For ii = 3 To 0 Step -1
            Call CalcCheckSum(StartAdr(ii))
            RS232ByteOut(StartAdr(ii))
        Next
        Call RS232ByteOut(CheckSum)

        Call Wait4RS232InData(3)
        CMD_Len = &HFF
        CheckSum = Not CMD_Len
        Call RS232ByteOut(CMD_Len)
        Call RS232ByteOut(CheckSum)
        Call Wait4RS232InData(3 + CMD_Len)

        Call ReadRS232InBuffer()
        Exit Sub

    End Sub
    ''' <summary>
    ''' Folds b into the shared CheckSum by XOR. Callers set CheckSum to 0 before the first byte and
    ''' send it after the last. The return value carries nothing.
    ''' </summary>
    Private Function CalcCheckSum(b As Byte)
        CheckSum = CheckSum Xor b
        Return Nothing
    End Function


    Private Sub OpenFileDialog1_FileOk(sender As Object, e As CancelEventArgs)

    End Sub

    ''' <summary>
    ''' Downloads remoteUri &amp; FileName to a file of the same name, relative to the current
    ''' directory, and returns True on success. Errors go to HELPERROR, which records them in
    ''' FileError and resumes after the download, so the If below takes the failure branch. Error 5
    ''' gets no message box.
    ''' </summary>
    Private Function CopyFileFromWeb2Local(FileName As String) As Boolean
        Dim FileError As Boolean
        Dim strURL As String = Nothing
        Dim objWC As New WebClient

        strURL = remoteUri & FileName
        TextBox_Info.Text += CRLF & "Downloading File " & FileName _
            & " from " & strURL & " ...." & CRLF
        On Error GoTo HELPERROR
        objWC.DownloadFile(strURL, FileName)
        If Not FileError Then
            TextBox_Info.Text += "Downloaded file saved in:" _
            & Application.StartupPath
            On Error GoTo 0
            Return True
        Else
            TextBox_Info.Text += "Error downloading " & FileName _
        & " from " & strURL & CRLF
            On Error GoTo 0
            Return False
        End If

HELPERROR:
        If Err.Number <> 5 Then
            MsgBox("GetFileFromWeb Error" & Str(Err.Number))
        End If
        FileError = (Err.Number <> 0)
        Resume Next
    End Function

    ''' <summary>
    ''' Reads l encoded bytes as a string with CRC16 restarted, then compares their sum with the
    ''' 6-character CRC that follows. On mismatch the text "CRC_ERROR" is returned instead of the
    ''' string. File number 1 has to be open, and Pos_G has to match the writer's position at this
    ''' field, since DeCode depends on it.
    ''' </summary>
    Private Function ReadFixedLenStringFromFile(l As Integer) As String
        Dim rs As String
        Dim ii As Integer
        Dim ByteTmp As Byte

        rs = ""
        CRC16 = 0
        For ii = 1 To l
            ByteTmp = ReadByteFromFile()
            rs = rs & Chr(ByteTmp)
        Next
        Dim tmp_CRC16 As Integer
        ' The string's CRC is saved first, because reading the stored CRC runs DeCode on its six
        ' characters and changes CRC16 again.
        tmp_CRC16 = CRC16
        CRC16 = ReadCRC16FromFile()
        If CRC16 = tmp_CRC16 Then Return rs Else Return "CRC_ERROR"
    End Function

    REM   #############################################      #############################################
    REM   #############################################      #############################################
    REM   #############################################      #############################################
    REM   #############################################      #############################################
    REM   #############################################      #############################################
    REM   #############################################      #############################################
    REM   #############################################      #############################################
    REM   #############################################      #############################################
    REM   #############################################      #############################################
    REM   #############################################      #############################################
    REM   #############################################      #############################################
    REM   #############################################      #############################################
    REM   #############################################      #############################################


    Public Sub WriteData2File(FName As String)


        ' Record length 1 makes each FilePut of a Byte write one byte, in sequence.
        FileOpen(1, FName, OpenMode.Binary, OpenAccess.ReadWrite, OpenShare.Default, 1)
        ' FileClose runs in Finally, so an error while writing does not leave file number 1 open.
        Try

            ' Pos_G restarts at 0, so a reader that also starts at 0 undoes the same per-position
            ' offsets.
            Pos_G = 0        ' Adress_Position_Pointer
            Dim s As String

            'Set Every Byte+Position with function EnCode(b,p) 
            'Write StringHeader one char after the other
            'Add At End of Every string a SINGLE!!! CRC-Value
            'Calculate CRC for all Bytes by adding b+p+CRC
            'If CRC > 32768 then CRC=CRC mod 32768
            'Decoding works just reverse


            s = MakeFixedLenString("LanveVanBinaryFile", 20)
            ' The header is eleven fixed-length fields of 20, 20, 20, 20, 20, 5, 5, 10, 12, 12 and
            ' 12 characters, each followed by its own 6-character CRC: 156 + 66 = 222 bytes before
            ' the data.
            SendStringAndCRC2File(s)

            s = MakeFixedLenString(DateString, 20)
            SendStringAndCRC2File(s)
            s = MakeFixedLenString(TimeOfDay, 20)
            SendStringAndCRC2File(s)
            s = MakeFixedLenString("ECU-V11.000", 20)
            SendStringAndCRC2File(s)
            s = MakeFixedLenString("ECU-V11.201", 20)
            SendStringAndCRC2File(s)
            s = MakeFixedLenString("10", 5)              ' Version des Files 010=V0.1
            SendStringAndCRC2File(s)
            s = MakeFixedLenString("0", 5)               ' Status des Filesd
            SendStringAndCRC2File(s)
            s = MakeFixedLenString(SerialNo_G, 10)
            SendStringAndCRC2File(s)
            ' Str gives a leading space for non-negative numbers, e.g. Str(100) is " 100", which
            ' is then padded to 12 characters.
            s = MakeFixedLenString(Str(LinStartAdress), 12)
            SendStringAndCRC2File(s)
            s = MakeFixedLenString(Str(DataAdr(0)), 12)
            SendStringAndCRC2File(s)
            s = MakeFixedLenString(Str(DataAdr(EndIdx_G)), 12)
            SendStringAndCRC2File(s)

            Dim ii As Integer
            ' The data block, indices 0 to EndIdx_G, gets one CRC over all its bytes rather than
            ' one CRC per field.
            CRC16 = 0
            For ii = 0 To EndIdx_G
                Call SendByte2File(Data(ii))
            Next
            Call SendCRC162File()
        Finally
            FileClose(1)
        End Try

    End Sub
    ''' <summary>
    ''' Pads with 21 spaces and cuts to l characters, so the result is exactly l characters for any
    ''' l up to 21. Example: ("10", 5) gives "10   ". Longer input is truncated.
    ''' </summary>
    Private Function MakeFixedLenString(s As String, l As Integer) As String
        s = s & "                     "
        s = Microsoft.VisualBasic.Left(s, l)
        MakeFixedLenString = s
    End Function
    ''' <summary>
    ''' Writes each character of s encoded, with CRC16 restarted, then appends that CRC as text.
    ''' </summary>
    Private Sub SendStringAndCRC2File(s As String)
        Dim ii As Integer
        Dim ByteTmp As Byte
        CRC16 = 0
        For ii = 1 To Len(s)
            ByteTmp = Asc(Mid(s, ii, 1))
            Call SendByte2File(ByteTmp)
        Next
        Call SendCRC162File()
    End Sub
    ''' <summary>
    ''' The CRC becomes 6 text characters. CRC16 stays below 32768, so Str gives at most " 32767",
    ''' exactly 6; 1234 is written as " 1234 ". These six bytes pass through EnCode like any others,
    ''' changing CRC16 after it has been formatted.
    ''' </summary>
    Private Sub SendCRC162File()
        Dim ii As Integer
        Dim ByteTmp As Byte
        Dim ts As String
        ts = MakeFixedLenString(Str(CRC16), 6)
        For ii = 1 To 6
            ByteTmp = Asc(Mid(ts, ii, 1))
            Call SendByte2File(ByteTmp)
        Next

    End Sub

    ''' <summary>
    ''' Reads the six CRC characters back; Val skips the leading and trailing spaces.
    ''' </summary>
    Private Function ReadCRC16FromFile() As Integer
        Dim ii As Integer
        Dim ByteTmp As Byte
        Dim ts As String

        ts = ""
        For ii = 1 To 6
            ByteTmp = ReadByteFromFile()
            ts = ts & Chr(ByteTmp)
        Next
        Return Val(ts)

    End Function

    ''' <summary>
    ''' Writes b with its position offset and advances Pos_G, which wraps from 255 to 0, so the
    ''' offset pattern repeats every 256 bytes across all fields.
    ''' </summary>
    Private Sub SendByte2File(b As Byte)

        b = EnCode(b, Pos_G)
        FilePut(1, b)

        If Pos_G < 255 Then
            Pos_G = Pos_G + 1
        Else
            Pos_G = 0
        End If
    End Sub
    ''' <summary>
    ''' Mirror of SendByte2File, so the Pos_G sequence has to match the writer's byte for byte. A
    ''' failing FileGet is skipped by Resume Next, and the unchanged b is decoded.
    ''' </summary>
    Private Function ReadByteFromFile() As Byte
        Dim b As Byte
        On Error GoTo FehlerRead

        FileGet(1, b)
        b = DeCode(b, Pos_G)
        If Pos_G < 255 Then
            Pos_G = Pos_G + 1
        Else
            Pos_G = 0
        End If


        Return b
        Exit Function
        On Error GoTo 0
FehlerRead:
        Resume Next
        Exit Function
    End Function
    ''' <summary>
    ''' Adds the plain byte to CRC16, kept below 32768, then adds the position modulo 256. Example:
    ''' b = 200, p = 100 gives 300 Mod 256 = 44.
    ''' </summary>
    Private Function EnCode(b As Byte, p As Byte) As Byte
        CRC16 = CRC16 + b
        CRC16 = CRC16 Mod 32768
        b = (CInt(b) + p) Mod 256
        Return b
    End Function
    ''' <summary>
    ''' Undoes EnCode and sums the plain byte, so reader and writer compute the same CRC. Example: b
    ''' = 44, p = 100 gives (44 + 256 - 100) Mod 256 = 200.
    ''' </summary>
    Private Function DeCode(b As Byte, p As Byte) As Byte
        b = (b + 256 - p) Mod 256
        CRC16 = CRC16 + b
        CRC16 = CRC16 Mod 32768
        Return b
    End Function

    REM   #############################################      #############################################
    REM   #############################################      #############################################
    REM   #############################################      #############################################
    REM   #############################################      End-Binär-Read-Write
    REM   #############################################      #############################################
    REM   #############################################      #############################################
    REM   #############################################      #############################################
    REM   #############################################      #############################################
    REM   #############################################      #############################################
    REM   #############################################      #############################################
    REM   #############################################      #############################################
    REM   #############################################      #############################################
    REM   #############################################      #############################################
    REM   #############################################      #############################################
    REM   #############################################      #############################################
    REM   #############################################      #############################################
    REM   #############################################      #############################################
    REM   #############################################      #############################################




    Private Function FindSerialNumberInData() As String
        Dim ii, jj As Integer
        ' Looks for the first place in Data where s1 appears and returns the characters after it.
        ' The outer bound EndIdx_G - L keeps the marker comparison inside the used range. The
        ' first byte is matched against SNbase before the rest, and a mismatch jumps to Next_ii.
        Dim s1 As String = "LanveVanVersion="
        Dim s2 As String
        Dim SNbase As Byte
        Dim L As Byte
        SNbase = Asc(Microsoft.VisualBasic.Left(s1, 1))
        L = Len(s1)
        Call ShwTxtInfo("FindingSerialNumber...")

        For ii = 0 To EndIdx_G - L
            If Data(ii) = SNbase Then
                For jj = 2 To L
                    If Data(ii + jj - 1) <> Asc(Mid(s1, jj, 1)) Then GoTo Next_ii
                Next
                s2 = ""
                ' The 21 - 16 = 5 chars right after "LanveVanVersion=" are taken as the serial
                ' number.
                For jj = 1 To 21 - L
                    s2 = s2 & Chr(Data(ii + jj + L - 1))
                Next
                Call ShwTxtInfo("SerialNumber=" & s2)
                Return s2
            End If
Next_ii:
        Next

        ' An empty result means the marker was not found.
        FindSerialNumberInData = ""
        Call ShwTxtInfo("SerialNumber not found")

    End Function

    ''' <summary>
    ''' Returns only the file name without its folder (SafeFileName). When the dialog is cancelled
    ''' no value is assigned, so the result is Nothing.
    ''' </summary>
    Public Function GetFileName(Filter As String, Info As String) As String
        Dim FileDlg As New OpenFileDialog
        FileDlg.Filter = Filter
        FileDlg.Title = Info

        If FileDlg.ShowDialog = Windows.Forms.DialogResult.OK Then
            GetFileName = FileDlg.SafeFileName
        End If
    End Function
    Public Sub testFTP()
        Exit Sub

    End Sub

    Private Sub EraseFlash_Click(sender As Object, e As EventArgs)


        Dim StartPage As Integer
        Dim NoOfPages As Integer
        ' Converts the lowest and highest byte offsets above FLASH_START_ADR into 1024-byte page
        ' indices. Example: offsets 2048 and 5000 give pages 2 and 4, so NoOfPages = 4 - 2 + 1 =
        ' 3.
        StartPage = GetPageCnt(Data_LowAdr - FLASH_START_ADR, 1024)
        NoOfPages = GetPageCnt(Data_HighAdr - FLASH_START_ADR, 1024) - StartPage + 1
        MsgBox("StartPage:" & Str(StartPage) & " , NoOfPages: " & Str(NoOfPages), MsgBoxStyle.OkCancel)
        Call EraseFlashPages(StartPage + 35, NoOfPages)

    End Sub
    ''' <summary>
    ''' Erases NoP pages starting at S_P. It sends command &amp;H43 with its complement, then the
    ''' count NoP - 1, then each page number as one byte, then the XOR of all of these. Example: S_P
    ''' = 37, NoP = 3 sends 2, 37, 38, 39 and checksum 38.
    ''' </summary>
    Private Sub EraseFlashPages(S_P As UInt32, NoP As UInt32)
        Dim ii As UInt32

        Call SyncSTM32()
        Call SyncSTM32()
        Call SendCommand(&H43)   '  Erase
        Call Wait4RS232InData(1) ' 1 ACK!!
        If GetRS232Byte() <> ACK Then
            MsgBox("No ACK on Erase Command!!!")
        End If
        Dim CMD_Len As UInt32
        CMD_Len = NoP - 1
        CheckSum = 0
        Call RS232ByteOut(CMD_Len)
        Call CalcCheckSum(CMD_Len)
        For ii = 1 To NoP
            Call RS232ByteOut(CByte(S_P))
            Call CalcCheckSum(CByte(S_P))
            S_P = S_P + 1
        Next
        Call RS232ByteOut(CheckSum)

        ' Wait4RS232InData does not consume bytes, so once the first reply byte has arrived the
        ' remaining calls return at once, and only that one byte is checked for ACK.
        For ii = 1 To NoP
            Call Wait4RS232InData(1) ' 1 ACK!!
        Next
        If GetRS232Byte() <> ACK Then
            MsgBox("No ACK after Erase Command!!!")
        End If
        Call ReadRS232InBuffer()

    End Sub

    ''' <summary>
    ''' Reads L bytes starting at S_A. It sends command &amp;H11, then the four address bytes from
    ''' Make4ByteAdress most significant first with their XOR, then L - 1 and its complement,
    ''' checking for ACK after each step. Example: L = 255 sends 254 and 1. The data bytes end up in
    ''' InQ via ReadRS232InBuffer.
    ''' </summary>
    Private Sub ReadFlash(S_A As UInt32, L As Byte)
        Call SyncSTM32()
        Call SyncSTM32()
        Call SendCommand(&H11)   ' READ Mem
        Call Wait4RS232InData(1) ' 1 ACK!!
        If GetRS232Byte() <> ACK Then
            MsgBox("No ACK on read Command!!!")
        End If

        Dim ii As Integer
        CheckSum = 0

        Call Make4ByteAdress(S_A)
        For ii = 3 To 0 Step -1
            Call RS232ByteOut(AdrBytes(ii))
            Call CalcCheckSum(AdrBytes(ii))
        Next
        Call RS232ByteOut(CheckSum)

        Call Wait4RS232InData(1) ' 1 ACK!!
        If GetRS232Byte() <> ACK Then
            MsgBox("No ACK on readCommand (Adress sent)!!!")
        End If
        Dim CMD_Len As UInt32

        CheckSum = 0
        CMD_Len = L - 1
        Call RS232ByteOut(CMD_Len)
        Call RS232ByteOut(CByte(255 - CMD_Len))

        Call Wait4RS232InData(1) ' 1 ACK!!
        If GetRS232Byte() <> ACK Then
            MsgBox("No ACK after read Command (Number of Bytes sent)!!!")
        End If
        Call Wait4RS232InData(L)
        Call ReadRS232InBuffer()
        Exit Sub

    End Sub

    ''' <summary>
    ''' Returns the index of the page holding byte offset Size, i.e. the number of full pages before
    ''' it. Size is incremented so it counts bytes up to and including that offset: 0 gives 1 byte,
    ''' page 0; 1023 gives 1024, exactly one page, page 0; 1024 gives 1025, page 1.
    ''' </summary>
    Private Function GetPageCnt(Size As UInt32, PAGE_SIZE As UInt32)
        Dim NoP As Integer
        Size = Size + 1
        If (Size Mod PAGE_SIZE) <> 0 Then
            NoP = Int(Size / PAGE_SIZE) + 1
        Else
            NoP = Int(Size / PAGE_SIZE)
        End If
        GetPageCnt = NoP - 1
    End Function
    ''' <summary>
    ''' Test helper that shows the page index of a typed offset, using 1024-byte pages.
    ''' </summary>
    Private Sub Button12_Click(sender As Object, e As EventArgs)
        Dim t As String
        t = InputBox("Zahl:")
        t = Str(GetPageCnt(Val(t), 1024))
        MsgBox("Page:" & t)

    End Sub

    ''' <summary>
    ''' Reads the typed range in 255-byte blocks, then reads 20 bytes at the start again. Example:
    ''' start and end 1000 apart give Int(1000 / 255) = 3 reads, at start, start + 255 and start +
    ''' 510. Equal values give only the 20-byte read.
    ''' </summary>
    Private Sub Button13_Click(sender As Object, e As EventArgs)

        Dim t1, t2 As String
        Dim ii As Integer
        t1 = InputBox("Start-Adresse", "Read StartAdress", "134217728")
        t2 = InputBox("End-Adresse", "Read EndAdress", "134217728")
        For ii = 1 To Int(CInt(Val(t2) - Val(t1)) / 255)
            Call ReadFlash(Val(t1) + (ii - 1) * 255, 255)
        Next ii
        Call ReadFlash(Val(t1), 20)
        Exit Sub

    End Sub

    Private Sub Button11_Click(sender As Object, e As EventArgs)
        Exit Sub
    End Sub
    ''' <summary>
    ''' Splits a into AdrBytes(0) (lowest byte) up to AdrBytes(3) (highest) by repeated division.
    ''' Example: &amp;H08000010 gives 8, 0, 0, &amp;H10 for indices 3 down to 0. Sent from index 3
    ''' down, their XOR is 8 Xor &amp;H10 = &amp;H18.
    ''' </summary>
    Private Sub Make4ByteAdress(a As UInt32)
        Dim ii As Integer

        For ii = 3 To 0 Step -1
            AdrBytes(ii) = Int(a / (256 ^ ii))
            a = a - (256 ^ ii) * AdrBytes(ii)
        Next
    End Sub
End Class
