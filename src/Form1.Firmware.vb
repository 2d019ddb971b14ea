' Talks to a connected ECU over a serial port to identify it, show its boot and flash details, and
' write a firmware file to it page by page. Connect_Button_Click waits for the link, sends an
' identity request and reads the reply with AssignInQData2Buff, which fills the shared ByteArray
' and checks its checksum. AssignBuffer2ID and AssignBuf2UUID then decode that buffer into the
' ECU_* globals. ShwFileInfo reads the same kind of fields from the 28-byte trailer of the chosen
' file into FILE_* globals. ProgramECU compares both sets and streams the file through ByteArray,
' so Connect_Button_Click must run first to set ECU_connected_G, FileName_G and the IDs.
Partial Public Class Form1

    Private Sub Connect_Button_Click(sender As System.Object, e As System.EventArgs) Handles Connect_Button.Click 'CONNECT BUTTON
        Dim Rslt As Byte
        Dim ToUseFilename As String

        ' Restore checkbox is locked while connecting and unlocked again at EndJmp, so its state
        ' cannot change between the identity read and the Button5 decision at the end.
        AutoRestoreLimits.Enabled = False
        ECU_file_assigned_G = False

        PictureBox2.Visible = True
        RS232Sent_TextBox.Text = ""
        TextBox_Info.Text = ""

        AbortButtonPressed_G = False

        Connect_Button.Enabled = False
        ECUProgram_Button.Enabled = False
        CodeBox.Enabled = False

        Status_Label.Text = "connecting..."

' Every failed or malformed identity reply jumps back here, so connecting repeats until a valid
' 57-byte reply arrives or the abort flag is set by Abort_Button_Click.
ReConnectJmp:

        BootInfo_Label.Text = ""
        FlashInfo_Label.Text = ""
        ClrInQ()

        ' An index of 0 means no port is in use, so the attempt ends at once with the controls
        ' restored.
        If Actual_UsedComIdx_G = 0 Then GoTo EndJmp
        SeqTimer_STATE_G = 0
        SendInitSeqTimer.Enabled = True
        TimeOut_Cnt = 20

        ' The loop body never changes SeqTimer_STATE_G or TimeOut_Cnt, so both must be changed by
        ' timer handlers that run during DoEvents; the port is reopened whenever a 20-count wait
        ' runs out without a state change.
        Do While SeqTimer_STATE_G = 0
            Erg = SerialPort1.BytesToRead
            My.Application.DoEvents()
            If AbortButtonPressed_G Then GoTo EndJmp

            If TimeOut_Cnt = 0 Then
                OpenSerialPort(Actual_UsedComIdx_G + 1)
                TimeOut_Cnt = 20
            End If

        Loop

        ' Short settle delay, with TimeOut_Cnt again counted down elsewhere, before the receive
        ' queue is cleared and the request is sent.
        TimeOut_Cnt = 3
        Do While TimeOut_Cnt <> 0
            My.Application.DoEvents()
        Loop

        ClrInQ()
        Rslt = TransmitDataBlock(1, 0, 0, 5)
        If Rslt = 1 Then  'No Tx Error
            Rslt = AssignInQData2Buff()
            ' An identity reply is accepted only with a good checksum, sub-command 0 and exactly
            ' 57 payload bytes, the length AssignBuffer2ID needs to reach ByteArray(60).
            If Rslt = 1 And SubCmd_G = 0 And AnzBytes_G = 57 Then
                AssignBuffer2ID()
            Else
                GoTo ReConnectJmp
            End If
        Else
            MsgBox("3) Power Down/Up ECU again", MsgBoxStyle.OkCancel, AppName_G)
            GoTo ReConnectJmp
        End If

        ' Only boots above 12.2 are asked for a UUID; a boot reporting 12.21 sends the request
        ' with first argument 6, while one reporting 12.1 gets the fixed all-F text instead. A
        ' UUID failure only shows a message and does not stop the connection.
        If Val(ECU_BootSoftVersion_G) > 12.2 Then
            ClrInQ()
            Rslt = TransmitDataBlock(6, 0, 0, 5)
            If Rslt = 1 Then  'No Tx Error
                Rslt = AssignInQData2Buff()

                If Rslt = 1 And SubCmd_G = 0 And AnzBytes_G = 24 Then
                    AssignBuf2UUID()
                    Boot_UUID_Label.Text = ECU_UUID_Text_G
                Else
                    MsgBox("UUID, wrong subcommand:" & Str(SubCmd_G) & " AnzB:" & Str(AnzBytes_G), MsgBoxStyle.OkCancel, AppName_G)
                End If
            Else
                MsgBox("No UUID response:" & Str(Rslt), MsgBoxStyle.OkCancel, AppName_G)
            End If

        Else
            ECU_UUID_Text_G = "FFFFFFFFFFFFFFFFFFFFFFFF"
        End If

        BootInfo_Label.Text = ECU_BootVersionText_G _
                            & " IdHi:" & Hex(ECU_Boot_Id_Lb_G) & " IdLo:" & Hex(ECU_Boot_Id_Hb_G) & " SWlo:" & Str(ECU_BootSoftwareVersionLo_G) & " SWhi:" & Str(ECU_BootSoftwareVersionHi_G) & " CRC:" & Hex(ECU_BootCRC_G) & " " & Str(ECU_BootSoftVersion_G)

        FlashInfo_Label.Text = ECU_FlashVersionText_G _
                               & " IdHi:" & Hex(ECU_Flash_Id_Lb_G) & " IdLo:" & Hex(ECU_Flash_Id_Hb_G) & " SWlo:" & Str(ECU_FlashSoftwareVersionLo_G) & " SWHi:" & Str(ECU_FlashSoftwareVersionHi_G) & " CRC:" & Hex(ECU_FlashCRC_G) & " " & Str(ECU_FlashSoftVersion_G) _
        & " Valid:" & Str(ECU_FlashValid_G)

        Boot_Info_Label.Text = ECU_BootVersionText_G
        Boot_Version_Label.Text = ECU_BootSoftVersion_G
        Boot_ID_Label.Text = Make2DigitHex(ECU_Boot_Id_Lb_G, ECU_Boot_Id_Hb_G, ECU_Boot_HARDWARE_AND_SUBCODE_Lb_G, ECU_Boot_HARDWARE_AND_SUBCODE_Hb_G)
        Boot_CRC_Label.Text = Hex(ECU_BootCRC_G)

        Flash_Info_Label.Text = ECU_FlashVersionText_G
        Flash_Version_Label.Text = ECU_FlashSoftVersion_G
        Flash_ID_Label.Text = Make2DigitHex(ECU_Flash_Id_Lb_G, ECU_Flash_Id_Hb_G, ECU_Flash_HARDWARE_AND_SUBCODE_Lb_G, ECU_Flash_HARDWARE_AND_SUBCODE_Hb_G)
        Flash_CRC_Label.Text = Hex(ECU_FlashCRC_G)
        Flash_Valid_Label.Text = ECU_FlashValid_G

        ' Example: boot ID low byte 8 and high byte 1 give "FuelStation 0108 connected!".
        Status_Label.Text = Get_EngIdText(ECU_Boot_Id_Lb_G, ECU_Boot_Id_Hb_G)
        Status_Label.Text = Status_Label.Text & " connected!"
        ECU_connected_G = True

        ' The data file name comes from the boot ID and hardware bytes, for example "JC-0108.bin"
        ' when both hardware bytes are 0 or 255.
        ToUseFilename = "JC-" & Make2DigitHex(ECU_Boot_Id_Lb_G, ECU_Boot_Id_Hb_G, ECU_Boot_HARDWARE_AND_SUBCODE_Lb_G, ECU_Boot_HARDWARE_AND_SUBCODE_Hb_G) & ".bin" 'construct filename

        If CopyFileFromWeb2Local(ToUseFilename) Then
            Beep()
            ' The full path is built only when the copy succeeds; otherwise FileName_G keeps the
            ' bare name, and ShwFileInfo shows dashes because ECU_file_assigned_G stays False.
            ToUseFilename = Application.StartupPath & "\" & ToUseFilename
            FileFound_Label.Text = "DataFile loaded"
            ECU_file_assigned_G = True
        Else
            FileFound_Label.Text = "DataFile not found"
        End If
        TextBox_Info.Text = TextBox_Info.Text & vbLf & "Using:" & ToUseFilename & vbLf

        FileName_G = ToUseFilename
        ShwFileInfo()

' Shared exit for success and abort; it leaves AbortButtonPressed_G set and the init timer
' stopped, so any waits still running stop too.
EndJmp:
        ProgressBar1.Visible = False
        Percent_Label.Visible = False

        Connect_Button.Enabled = True
        AbortButtonPressed_G = True
        SeqTimer_STATE_G = 0
        SendInitSeqTimer.Enabled = False
        My.Application.DoEvents()
        PictureBox2.Visible = False

        If ECU_connected_G = False Then
            Status_Label.Text = "not connected!"
            ECUProgram_Button.Enabled = False
            CodeBox.Enabled = False
        Else
            ECUProgram_Button.Enabled = True
            CodeBox.Enabled = True
            My.Application.DoEvents()
            ' Mail goes out once while AllowEmail_G is set, which this code clears afterward, or
            ' on every connect when neither auto-restore option is checked.
            If (AllowEmail_G = True) Or ((AutoRestoreStats.Checked = False) And (AutoRestoreLimits.Checked = False)) Then
                SendMail("Device-connected", 0, 0)
                SendMail("Device-connected", 0, 1)
                AllowEmail_G = False
            End If
        End If

        AutoRestoreLimits.Enabled = True                            'allow to avoid default-data limits to restore via button-5  

        ' With a valid flash image and either auto-restore option checked, Button5 is clicked from
        ' code to continue without user action.
        If (AutoRestoreStats.Checked = True Or AutoRestoreLimits.Checked = True) And ECU_FlashValid_G = 1 Then Button5.PerformClick()

    End Sub

    ''' <summary>
    ''' Names the unit after its boot ID: low byte 8 is a fuel station (as in AssignBuffer2ID).
    ''' </summary>
    Private Function Get_EngIdText(lb As Byte, hb As Byte) As String
        If lb = 8 Then Return "FuelStation " & Make2DigitHex(lb, hb, 0, 0)
        Return "Turbine-ECU " & Make2DigitHex(lb, hb, 0, 0)
    End Function

    Private Sub Abort_Button_Click(sender As Object, e As EventArgs) Handles Abort_Button.Click
        AbortButtonPressed_G = True
    End Sub

    ''' <summary>
    ''' Builds a hex ID as high byte, then low byte, then the two hardware/subcode bytes, each
    ''' padded to two digits. For example lb=&amp;H08, hb=&amp;H01, lb2=3, hb2=&amp;H10 give
    ''' "01080310"; with lb2 and hb2 both 0 or 255 only "0108" is returned.
    ''' </summary>
    Private Function Make2DigitHex(lb As Byte, hb As Byte, lb2 As Byte, hb2 As Byte) As String
        Dim LbHex As String
        Dim HbHex As String
        Dim Lb2Hex As String
        Dim Hb2Hex As String

        LbHex = "00" + Hex(lb)   'lowbyte 1st part of version
        LbHex = Strings.Right(LbHex, 2)

        HbHex = Strings.Right("00" + Hex(hb), 2) 'hybrid or adc

        ' 255 is treated like 0 here, so both values count as "no subcode" in the check below.
        If lb2 = 255 Then lb2 = 0
        If hb2 = 255 Then hb2 = 0

        Lb2Hex = "00" + Hex(lb2) 'SubCode
        Lb2Hex = Strings.Right(Lb2Hex, 2)

        Hb2Hex = "00" + Hex(hb2) 'version 3 byte part of version
        Hb2Hex = Strings.Right(Hb2Hex, 2)

        ' The subcode part is dropped only when both bytes are zero; if just one is zero, both are
        ' still printed, as in "010800A5".
        If (lb2 = 0) And (hb2 = 0) Then
            Lb2Hex = ""
            Hb2Hex = ""
        End If

        Make2DigitHex = HbHex & LbHex & Lb2Hex & Hb2Hex
    End Function

    ''' <summary>
    ''' Writes FileName_G to the ECU in PAGESIZE chunks, then sends the finishing requests and
    ''' optionally restarts the device. It needs the identity and file globals set by
    ''' Connect_Button_Click and ShwFileInfo.
    ''' </summary>
    Private Sub ProgramECU()
        Dim ByteToWrite As Byte
        Dim AnzDataBytes As UInt32
        Dim AnzBlocks As Int32
        Dim Rslt As Byte
        Dim Inp As Byte
        Dim IxBlock As UInt16
        Dim LastPageLen As Int32
        Dim BytesDone As UInt32
        Dim NumPageErr As Int16 = 0

        ' Abort stays disabled for the whole write, so the page loop cannot be interrupted from
        ' the UI.
        Abort_Button.Enabled = False

        Connect_Button.Enabled = False
        ECUProgram_Button.Enabled = False
        CodeBox.Enabled = False


        ' Warns only when the file version is not newer, the flash is marked valid and the CRCs
        ' match, meaning the same image is probably already installed.
        If (FILE_FlashSoftVersion_G <= ECU_FlashSoftVersion_G) And (ECU_FlashValid_G = 1) And (FILE_FlashCRC_G = ECU_FlashCRC_G) Then
            Beep()
            Dim Answer = MsgBox("WARNING: Current version of ECU is greater or equal to version to be programmed!" & vbLf & "Press OK to confirm and overwrite ECU anyway...", MsgBoxStyle.OkCancel, AppName_G)
            If Answer = vbOK Then
            Else
                ' On Cancel the file stays assigned only when CheckBox1 is checked; either way
                ' programming is skipped.
                If CheckBox1.Checked = True Then GoTo EndWOCheckJumpLabel2
                ECU_file_assigned_G = False
                GoTo EndWOCheckJumpLabel2
            End If
        End If

        ' The file's flash ID must match the ECU's boot ID; on a mismatch the file is unassigned,
        ' which stops the write at the check below.
        If ECU_Boot_Id_Hb_G <> FILE_Flash_Id_Hb_G Or ECU_Boot_Id_Lb_G <> FILE_Flash_Id_Lb_G Then
            Beep()
            MsgBox("Selected file is not compatible with hardware!" & vbLf & "Press OK to abort...", MsgBoxStyle.OkOnly, AppName_G)
            ECU_file_assigned_G = False
        End If

        If ECU_connected_G = False Then GoTo EndWOCheckJumpLabel2
        If ECU_file_assigned_G = False Then GoTo EndWOCheckJumpLabel2

        Status_Label.Text = "programming Device..."

        AnzDataBytes = My.Computer.FileSystem.GetFileInfo(FileName_G).Length
        FileOpen(1, FileName_G, OpenMode.Binary, OpenAccess.Read, OpenShare.Default, 1)

        ' Int floors the division, so the file splits into whole pages plus a remainder; with a
        ' page size of 256, a 1000-byte file gives 3 full pages and a 232-byte last page.
        AnzBlocks = Int(AnzDataBytes / PAGESIZE)
        LastPageLen = AnzDataBytes - AnzBlocks * PAGESIZE

        ProgressBar1.Visible = True
        Percent_Label.Visible = True

        BytesDone = 0
        RS232Sent_TextBox.Text = ""

        For IxBlock = 0 To AnzBlocks - 1
            My.Application.DoEvents()

            ' FileGet on a Byte reads one byte at the current position, so each page continues
            ' where the last one ended.
            For Ix = 0 To PAGESIZE - 1   'fill dataStream
                FileGet(1, ByteToWrite)
                ByteArray(Ix) = ByteToWrite
            Next
            ' A page is sent from ByteArray with its block index; any failed page stops the loop
            ' and jumps to closing the file with NumPageErr above zero.
            Rslt = TransmitDataBlock(2, IxBlock, PAGESIZE, 4)
            If Rslt = 1 Then
                RS232Sent_TextBox.Text = RS232Sent_TextBox.Text & vbLf & "Page:" & Str(IxBlock) & " prg ok!"
            Else
                NumPageErr = NumPageErr + 1
                RS232Sent_TextBox.Text = RS232Sent_TextBox.Text & vbLf & "Page:" & Str(IxBlock) & " prg ERR"
                GoTo WorkEndJmp
            End If


            BytesDone = BytesDone + PAGESIZE
            ' The percentage is based on bytes sent so far; after the last full page of the
            ' 1000-byte example it reads 76.
            ProgressBar1.Value = BytesDone / AnzDataBytes * 100
            Percent_Label.Text = Str(ProgressBar1.Value) & "%"

        Next

        ' A nonzero remainder counts as True, so a file whose length is an exact multiple of the
        ' page size sends no extra block.
        If LastPageLen Then 'send rest of data
            For Ix = 0 To LastPageLen - 1   'fill dataStream
                FileGet(1, ByteToWrite)
                ByteArray(Ix) = ByteToWrite
            Next
            Rslt = TransmitDataBlock(2, AnzBlocks, LastPageLen, 4)
            If Rslt = 1 Then
                RS232Sent_TextBox.Text = RS232Sent_TextBox.Text & vbLf & "Page:" & Str(IxBlock) & " prg ok!"
            Else
                NumPageErr = NumPageErr + 1
                RS232Sent_TextBox.Text = RS232Sent_TextBox.Text & vbLf & "Page:" & Str(IxBlock) & " prg ERR"
            End If

            BytesDone = BytesDone + LastPageLen
            ProgressBar1.Value = BytesDone / AnzDataBytes * 100
            Percent_Label.Text = Str(ProgressBar1.Value) & "%"

        End If

WorkEndJmp:
        FileClose(1)

        ' Zero page errors leads to the request with first argument 5, then a wait of up to 40
        ' counts for one reply byte; no reply still continues to oNeXt.
        If NumPageErr = 0 Then
            Beep()
            'checksum ok, so copy data from bootsector back to flash-part
            Status_Label.Text = "Copy data..."
            Rslt = TransmitDataBlock(5, 0, 0, 1)
            TimeOut_Cnt = 40
            While SerialPort1.BytesToRead = 0
                My.Application.DoEvents()
                If TimeOut_Cnt = 0 Then GoTo oNeXt
            End While
            Inp = SerialPort1.ReadByte()
oNeXt:
            Status_Label.Text = "finishing..."

            ' When auto-restore applies, saved settings are written back and the restart question
            ' is skipped.
            If (AutoRestoreStats.Checked = True Or AutoRestoreLimits.Checked = True) And ECU_FlashValid_G = 1 Then
                ReWriteOldSettings2ECU(ECU_savFile_G)
                Status_Label.Text = "Device programmed, data restored!"
            Else
                ' AutoRestart acts like answering Yes.
                If AutoRestart.Checked = True Then Inp = vbYes Else Inp = MsgBox("Re-Start device now ?", MsgBoxStyle.YesNo, "Reboot Device")
                If Inp = vbYes Then
                    ' After the restart request the ECU counts as disconnected, and the early
                    ' Return skips the success mails and the shared exit block, so its cleanup is
                    ' repeated here.
                    Rslt = TransmitDataBlock(4, 0, 0, 2)
                    ProgressBar1.Visible = False
                    Percent_Label.Visible = False
                    Connect_Button.Enabled = True
                    ECU_connected_G = False
                    AbortButtonPressed_G = True
                    SeqTimer_STATE_G = 0
                    SendInitSeqTimer.Enabled = False
                    My.Application.DoEvents()
                    Status_Label.Text = "disconnected!"
                    Abort_Button.Enabled = True
                    Return
                End If
                Status_Label.Text = Get_EngIdText(ECU_Boot_Id_Lb_G, ECU_Boot_Id_Hb_G)
                Status_Label.Text = Status_Label.Text & " connected!"
            End If

            My.Application.DoEvents()

            SendMail("Programming ok", 1, 0)
            SendMail("Programming ok", 1, 1)
        Else
            Beep()
            MsgBox("Error on ECU programming!!!", MsgBoxStyle.OkCancel, AppName_G)
            Status_Label.Text = "disconnected!"

            My.Application.DoEvents()
            SendMail("Programming failed", 1, 0)
            SendMail("Programming failed", 1, 1)
        End If

' Shared exit: it unlocks the buttons and stops the init timer whether programming ran, failed or
' was skipped.
EndWOCheckJumpLabel2:

        ProgressBar1.Visible = False
        Percent_Label.Visible = False

        Connect_Button.Enabled = True
        AbortButtonPressed_G = True
        SeqTimer_STATE_G = 0
        SendInitSeqTimer.Enabled = False
        My.Application.DoEvents()

        Abort_Button.Enabled = True
    End Sub

    ''' <summary>
    ''' Reads the file's version fields from its last 28 bytes: 16 text bytes, 2 ID bytes, 2+2
    ''' version words, 2 hardware bytes and 4 CRC bytes, all little-endian.
    ''' </summary>
    Private Sub ShwFileInfo()
        Dim Inb As Byte
        Dim Ix As UInt32
        Dim TrailerPos As UInt32
        Dim IFlt As Single

        ' Without an assigned file, or on any read error after the handler is set, all four file
        ' labels show "---".
        If Not ECU_file_assigned_G Then GoTo FileInfoErr

        AnzDataBytesFILE_G = My.Computer.FileSystem.GetFileInfo(FileName_G).Length
        On Error GoTo FileInfoErr
        FileOpen(2, FileName_G, OpenMode.Binary, OpenAccess.Read, OpenShare.Default)

        TrailerPos = AnzDataBytesFILE_G - 28
        ' Reads and discards bytes one at a time to reach the trailer start; for a 1028-byte file
        ' that skips 1000 bytes.
        For Ix = 1 To TrailerPos
            FileGet(2, Inb)
        Next

        FILE_FlashVersionText_G = ""
        For Ix = 1 To 16
            FileGet(2, Inb)
            ' Zero bytes are skipped, so shorter names padded with zeros give trimmed text.
            If Inb Then FILE_FlashVersionText_G = FILE_FlashVersionText_G & Chr(Inb)
        Next

        FileGet(2, Inb)
        FILE_Flash_Id_Lb_G = Inb

        FileGet(2, Inb)
        FILE_Flash_Id_Hb_G = Inb

        FileGet(2, Inb)
        FILE_FlashSoftwareVersionLo_G = Inb
        FileGet(2, Inb)
        FILE_FlashSoftwareVersionLo_G = FILE_FlashSoftwareVersionLo_G Or (CInt(Inb) << 8)

        FileGet(2, Inb)
        FILE_FlashSoftwareVersionHi_G = Inb
        FileGet(2, Inb)
        FILE_FlashSoftwareVersionHi_G = FILE_FlashSoftwareVersionHi_G Or (CInt(Inb) << 8)

        ' Version is major + high byte of Lo/100 + low byte of Lo/10000; Hi=12 and Lo=&H1405 give
        ' 12.2005.
        FILE_FlashSoftVersion_G = FILE_FlashSoftwareVersionHi_G

        Ix = FILE_FlashSoftwareVersionLo_G
        Ix = Ix And &HFF00
        Ix = Ix / 256
        IFlt = Ix
        FILE_FlashSoftVersion_G = FILE_FlashSoftVersion_G + (IFlt * 0.01)

        Ix = FILE_FlashSoftwareVersionLo_G 'revision
        Ix = Ix And &HFF
        IFlt = Ix
        FILE_FlashSoftVersion_G = FILE_FlashSoftVersion_G + (IFlt * 0.0001)

        FileGet(2, Inb)
        FILE_Flash_HARDWARE_AND_SUBCODE_Lb_G = Inb
        FileGet(2, Inb)
        FILE_Flash_HARDWARE_AND_SUBCODE_Hb_G = Inb

        FileGet(2, Inb)
        FILE_FlashCRC_G = Inb
        FileGet(2, Inb)
        FILE_FlashCRC_G = FILE_FlashCRC_G Or (CULng(Inb) << 8)
        FileGet(2, Inb)
        FILE_FlashCRC_G = FILE_FlashCRC_G Or (CULng(Inb) << 16)
        FileGet(2, Inb)
        FILE_FlashCRC_G = FILE_FlashCRC_G Or (CULng(Inb) << 24)

        FileClose(2)

        File_Info_Label.Text = FILE_FlashVersionText_G
        File_Version_Label.Text = FILE_FlashSoftVersion_G
        File_ID_Label.Text = Make2DigitHex(FILE_Flash_Id_Lb_G, FILE_Flash_Id_Hb_G, FILE_Flash_HARDWARE_AND_SUBCODE_Lb_G, FILE_Flash_HARDWARE_AND_SUBCODE_Hb_G)
        File_CRC_Label.Text = Hex(FILE_FlashCRC_G)

        Exit Sub

FileInfoErr:
        On Error GoTo 0
        FileClose(2)
        File_Info_Label.Text = "---"
        File_Version_Label.Text = "---"
        File_ID_Label.Text = "---"
        File_CRC_Label.Text = "---"

    End Sub

    ''' <summary>
    ''' Sets every boot, flash and file label to the same "---" placeholder used by ShwFileInfo on
    ''' error.
    ''' </summary>
    Public Sub ClearInfoLabels()
        Boot_Info_Label.Text = "---"
        Boot_Version_Label.Text = "---"
        Boot_ID_Label.Text = "---"
        Boot_CRC_Label.Text = "---"

        Flash_Info_Label.Text = "---"
        Flash_Version_Label.Text = "---"
        Flash_ID_Label.Text = "---"
        Flash_CRC_Label.Text = "---"
        Flash_Valid_Label.Text = "---"

        File_Info_Label.Text = "---"
        File_Version_Label.Text = "---"
        File_ID_Label.Text = "---"
        File_CRC_Label.Text = "---"

    End Sub

    ''' <summary>
    ''' Decodes the 57-byte identity reply kept in ByteArray, whose payload starts at index 4 after
    ''' the length and command bytes. Flash data sits at 4-32, boot data at 33-60, and multi-byte
    ''' values are little-endian.
    ''' </summary>
    Private Sub AssignBuffer2ID()
        Dim Ix As UInt16
        Dim IFlt As Single

        ECU_FlashVersionText_G = ""
        For Ix = 4 To 19
            If ByteArray(Ix) Then ECU_FlashVersionText_G = ECU_FlashVersionText_G & Chr(ByteArray(Ix))
        Next
        ECU_Flash_Id_Lb_G = ByteArray(20)
        ECU_Flash_Id_Hb_G = ByteArray(21)

        ECU_FlashSoftwareVersionLo_G = ByteArray(22)
        ECU_FlashSoftwareVersionLo_G = ECU_FlashSoftwareVersionLo_G Or (CInt(ByteArray(23)) << 8)
        ECU_FlashSoftwareVersionHi_G = ByteArray(24)
        ECU_FlashSoftwareVersionHi_G = ECU_FlashSoftwareVersionHi_G Or (CInt(ByteArray(25)) << 8)

        ' Both version words are capped at 65000 before the combined version is built from them.
        If ECU_FlashSoftwareVersionHi_G > 65000 Then ECU_FlashSoftwareVersionHi_G = 65000
        If ECU_FlashSoftwareVersionLo_G > 65000 Then ECU_FlashSoftwareVersionLo_G = 65000

        ECU_FlashSoftVersion_G = ECU_FlashSoftwareVersionHi_G 'major
        Ix = ECU_FlashSoftwareVersionLo_G
        Ix = Ix And &HFF00
        Ix = Ix / 256
        IFlt = Ix
        ECU_FlashSoftVersion_G = ECU_FlashSoftVersion_G + (IFlt * 0.01)
        Ix = ECU_FlashSoftwareVersionLo_G 'revision
        Ix = Ix And &HFF
        IFlt = Ix
        ECU_FlashSoftVersion_G = ECU_FlashSoftVersion_G + (IFlt * 0.0001)

        ECU_Flash_HARDWARE_AND_SUBCODE_Lb_G = ByteArray(26)
        ECU_Flash_HARDWARE_AND_SUBCODE_Hb_G = ByteArray(27)

        ECU_FlashCRC_G = ByteArray(28)
        ECU_FlashCRC_G = ECU_FlashCRC_G Or (CULng(ByteArray(29)) << 8)
        ECU_FlashCRC_G = ECU_FlashCRC_G Or (CULng(ByteArray(30)) << 16)
        ECU_FlashCRC_G = ECU_FlashCRC_G Or (CULng(ByteArray(31)) << 24)
        ECU_FlashValid_G = ByteArray(32)

        ECU_BootVersionText_G = ""
        For Ix = 33 To 48
            If ByteArray(Ix) Then ECU_BootVersionText_G = ECU_BootVersionText_G & Chr(ByteArray(Ix))
        Next
        ECU_Boot_Id_Lb_G = ByteArray(49)
        ECU_Boot_Id_Hb_G = ByteArray(50)

        ' Boot ID low byte 8 selects the six fuel-station menu names and leaves Men_Used
        ' untouched; any other ID sets turbine names and per-menu used flags.
        If ECU_Boot_Id_Lb_G = 8 Then 'only menu 0 + submenus + ...
            FuelStation_Flag = True
            Men_MenName(0) = "Run"
            Men_MenName(1) = "FillUp"
            Men_MenName(2) = "SystemSettings"
            Men_MenName(3) = "Statistics"
            Men_MenName(4) = "Test"
            Men_MenName(5) = "Basic"
            AnzMenus = 6
        Else
            AnzMenus = 8
            FuelStation_Flag = False
            Men_MenName(0) = "Run-Menu"
            Men_Used(0) = False
            Men_MenName(1) = "Pump Adjust"
            Men_Used(1) = False
            Men_MenName(2) = "Min/Max Menu"
            Men_Used(2) = False
            Men_MenName(3) = "Turbine Limits"
            Men_Used(3) = True
            Men_MenName(4) = "BASIC - Menu"
            Men_Used(4) = False
            Men_MenName(5) = "INFO - Menu"
            Men_Used(5) = True
            Men_MenName(6) = "RC-Check Menu"
            Men_Used(6) = False
            Men_MenName(7) = "Statistics Menu"
            Men_Used(7) = True
            Men_MenName(8) = "Test-Functions"
            Men_Used(8) = False
            Men_MenName(9) = "GPS-Menu"
            Men_Used(9) = False
        End If

        ECU_BootSoftwareVersionLo_G = ByteArray(51)
        ECU_BootSoftwareVersionLo_G = ECU_BootSoftwareVersionLo_G Or (CInt(ByteArray(52)) << 8)
        ECU_BootSoftwareVersionHi_G = ByteArray(53)
        ECU_BootSoftwareVersionHi_G = ECU_BootSoftwareVersionHi_G Or (CInt(ByteArray(54)) << 8)

        ' Same major.minor.revision scheme as the flash version; ECU_BootSoftVersion_G is the
        ' value Connect_Button_Click tests against 12.2.
        ECU_BootSoftVersion_G = ECU_BootSoftwareVersionHi_G 'major
        Ix = ECU_BootSoftwareVersionLo_G
        Ix = Ix And &HFF00
        Ix = Ix / 256
        IFlt = Ix
        ECU_BootSoftVersion_G = ECU_BootSoftVersion_G + (IFlt * 0.01)
        Ix = ECU_BootSoftwareVersionLo_G 'revision
        Ix = Ix And &HFF
        IFlt = Ix
        ECU_BootSoftVersion_G = ECU_BootSoftVersion_G + (IFlt * 0.0001)

        ECU_Boot_HARDWARE_AND_SUBCODE_Lb_G = ByteArray(55)
        ECU_Boot_HARDWARE_AND_SUBCODE_Hb_G = ByteArray(56)

        ECU_BootCRC_G = ByteArray(57)
        ECU_BootCRC_G = ECU_BootCRC_G Or (CULng(ByteArray(58)) << 8)
        ECU_BootCRC_G = ECU_BootCRC_G Or (CULng(ByteArray(59)) << 16)
        ECU_BootCRC_G = ECU_BootCRC_G Or (CULng(ByteArray(60)) << 24)

    End Sub

    ''' <summary>
    ''' Takes the 24 UUID characters from indices 4-27 of a 24-byte reply, skipping zero bytes.
    ''' </summary>
    Private Sub AssignBuf2UUID()
        Dim Ix As Int32

        ECU_UUID_Text_G = ""
        For Ix = 4 To 27
            If ByteArray(Ix) Then ECU_UUID_Text_G = ECU_UUID_Text_G & Chr(ByteArray(Ix))
        Next
    End Sub

    ''' <summary>
    ''' Waits briefly, then drains the serial input into ByteArray and checks the frame: bytes 0-1
    ''' are the little-endian payload length, byte 3 the sub-command, and the two bytes after the
    ''' payload a 16-bit sum. Returns 1 when the sum matches, otherwise 0, and sets AnzBytes_G and
    ''' SubCmd_G either way.
    ''' </summary>
    Private Function AssignInQData2Buff() As Byte
        Dim Rslt As Byte
        Dim Ix As Int16
        Dim AnzBytes As Int16
        Dim Cs As UInt32
        Dim CsLb As Byte
        Dim CsHb As Byte
        Dim RxCsLb As Byte
        Dim RxCsHb As Byte

        TimeOut_Cnt = 2
        Do While TimeOut_Cnt <> 0
            My.Application.DoEvents()
        Loop

        ' Prefilling with 128 gives a short or missing reply predictable contents for the checksum
        ' and length reads below.
        For Ix = 0 To PAGESIZE + 2
            ByteArray(Ix) = 128
        Next
        Ix = 0

        While SerialPort1.BytesToRead
            ByteArray(Ix) = SerialPort1.ReadByte
            Ix = Ix + 1
        End While

        ' The length high byte is capped at 11 and the total at PAGESIZE, which limits how far
        ' past the received data the checksum indexes can reach.
        If ByteArray(1) > 11 Then ByteArray(1) = 11
        AnzBytes = ByteArray(0) + (ByteArray(1) * 256)
        If AnzBytes > PAGESIZE Then AnzBytes = PAGESIZE
        AnzBytes_G = AnzBytes

        Cs = 0
        ' For a 57-byte reply the sum covers indices 2 through 60, and the received checksum is
        ' read from 61 (low) and 62 (high).
        For Ix = 2 To AnzBytes + 2 + 1 'only payload +cmdbyte
            Cs = Cs + ByteArray(Ix)
        Next
        ' Only the low 16 bits of the sum are compared, so the sum may wrap past 65535.
        Cs = Cs And 65535

        CsLb = Cs And 255
        CsHb = (Cs >> 8) And 255
        RxCsLb = ByteArray(AnzBytes + 4)
        RxCsHb = ByteArray(AnzBytes + 5)
        SubCmd_G = ByteArray(3)

        If CsLb = RxCsLb And CsHb = RxCsHb Then
            Rslt = 1
        Else
            Rslt = 0
        End If

        Return Rslt
    End Function

End Class
