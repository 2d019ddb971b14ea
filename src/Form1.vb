Imports System.IO.Ports
Imports System.Threading


<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Public AnzDefines(50) As Integer
    Public DefinesText(50, 400) As String
    Public DefinesValues(50, 400) As String
    Public AktS(50, 400) As Boolean
    Public LastUndefS(50, 400) As Boolean


    Private CmdS As String
    Private DefS As String
    Private ValS As String

    Public NACK As Byte = &H1F
    Public ACK As Byte = &H79
    Public SYNC As Byte = &H7F
    Public Wait4SyncFlag As Boolean = False
    Public STM32_Present As Boolean = False

    Public HalfSecondDelay As Integer
    Public InQ(3000) As Byte
    Public InQ_Len As Integer
    Public CheckSum As Byte

    Public MAXBUFLEN As Integer = 256 * 1024

    Public Data(MAXBUFLEN) As Byte
    Public DataAdr(MAXBUFLEN) As UInt32
    Public DataPtr As UInt32
    Public Data_LowAdr As UInt32
    Public Data_HighAdr As UInt32
    Public LinStartAdress As UInt32
    Public EndIdx_G As UInt32
    Public EMPTY_ADRESS As UInt32 = &HFFFFFFFFUI
    Public SerialNo_G As String
    Public OutFile_G As String = ""
    Public CRC16 As UInt32
    Public FLASH_START_ADR As UInt32 = 128 * 1024 * 1024
    Public LanveVanSpecialCode As Single = 0
    Public LanveVanSpecialCode_lock As Boolean = True
    Public Pos_G As Byte
    Public AdrBytes(4) As Byte
    Public FastBaud115 As Integer = 115200

    Const CRLF As String = Chr(13) & Chr(10)

    Const SLAVE_ACK As Byte = &H55
    Const PAGESIZE As UInt16 = 2048

    Const ADRESSOVERLAP_ERR As Byte = &H1
    Const ADRESSRANGE_ERR As Byte = &H2

    Const AppName_G As String = "LanveVan ECU Update Utility V1.0/2017"

    Public TimeOut_Cnt As UInt16
    Public ReadLineTimer_TimeOut As Boolean

    Public SystemCode_G As String
    Public ComPorts_found_G As Integer
    Public ComPort_names_G(20) As String
    Public Actual_UsedComIdx_G As Integer
    Public ComPort_Valid_G(20) As Boolean
    Public All_Menus_Enabled_Flag As Boolean

    Public FILE_Flash_HARDWARE_AND_SUBCODE_Lb_G, FILE_Flash_HARDWARE_AND_SUBCODE_Hb_G As Object
    Public FILE_Flash_Id_Lb_G, FILE_Flash_Id_Hb_G As Byte
    Public FILE_FlashVersionText_G As String
    Public FILE_FlashSoftwareVersionLo_G, FILE_FlashSoftwareVersionHi_G As UInt16
    Public FILE_FlashSoftVersion_G As Single
    Public FILE_FlashCRC_G As UInt32
    Public FILE_FlashValid_G As Byte

    Public ECU_Flash_HARDWARE_AND_SUBCODE_Lb_G, ECU_Flash_HARDWARE_AND_SUBCODE_Hb_G As Object
    Public ECU_Flash_Id_Lb_G, ECU_Flash_Id_Hb_G As Byte
    Public ECU_FlashVersionText_G As String
    Public ECU_UUID_Text_G As String
    Public ECU_FlashSoftwareVersionLo_G, ECU_FlashSoftwareVersionHi_G As UInt16
    Public ECU_FlashSoftVersion_G As Single
    Public ECU_FlashCRC_G As UInt32
    Public ECU_FlashValid_G As Byte

    Public ECU_Boot_HARDWARE_AND_SUBCODE_Lb_G, ECU_Boot_HARDWARE_AND_SUBCODE_Hb_G As Object
    Public ECU_Boot_Id_Lb_G, ECU_Boot_Id_Hb_G As Byte
    Public ECU_BootVersionText_G As String
    Public ECU_BootSoftwareVersionLo_G, ECU_BootSoftwareVersionHi_G As UInt16
    Public ECU_BootSoftVersion_G As Single
    Public ECU_BootCRC_G As UInt32

    Public SeqTimer_STATE_G As Integer
    Public remoteUri As String = "http://www.firmware-host.example/hexfiles/"

    Public AbortButtonPressed_G As Boolean

    Public ByteArray() As Byte = New Byte(3000) {}
    Public ByteArray_c() As Char = New Char(3000) {}
    Public AnzBytes_G As Short
    Public Cmd_G As Byte
    Public SubCmd_G As Byte
    Public FileName_G As String
    Public ECU_connected_G As Boolean
    Public ECU_file_assigned_G As Boolean
    Public GeneralTimer2_Cnt As Int16
    Public Echo_Err_Cnt As Integer
    Public Total_Err_Cnt As Integer
    Public Bad_Err_Cnt As Integer
    Public FuelStation_Flag As Boolean
    Public ECU_savFile_G As String
    Public ECU_Environment_File_G As String
    Public ControlFileName_G As String
    Public ProgressPointerValue As Double
    Public NewVersion_g As Boolean
    Public GPSVersion_g As Boolean
    Public HARDWARE_TEST_Version_g As Boolean
    Public VersionType_g As String
    Public VersionNr_g As Double
    Public SerialNoTxt_g As String
    Public TurbineType_g As String
    Public LastRunTime_g As Double
    Public TotalRunTime_g As Double

    Public PilotName_g As String
    Public SysCode_g As String = "9876"
    Public RS232TimeOut As Integer
    Public ECU_Error_g As Integer
    Public ErrCode_g As Integer
    Public ComPar_s(10) As String
    Public ComPar_val(10) As Double
    Public ComPar_Anz As Integer
    Public ECU_Present_Flag As Boolean
    Public LogDat_AnzItems As Integer
    Public ShowCom_g As Boolean
    Public AllowEmail_G As Boolean = False
    Public ShowRs232_g As Boolean
    Public ParameterAccessControl_g As Integer
    Public TurbineState_g(22) As String
    Public GeneralTimer_Flag As Integer
    Public DoDelayTimer_Flag As Boolean
    Public StartTime_g As Double
    Public FileInfo_G As String
    Public Erg As Integer
    Public AnzDataBytesFILE_G As UInt32


    Public Men_ParName(11, 100) As String
    Public Men_ParVal(11, 100) As Double
    Public Men_ParVal_s(11, 100) As String
    Public Men_ParMin(11, 100) As Double
    Public Men_ParMax(11, 100) As Double
    Public Men_ChEn(11, 100) As Boolean
    Public Men_ItSel(11, 100) As Boolean
    Public Men_AnzMenPar(11) As Integer
    Public Men_MenName(11) As String
    Public Men_Used(11) As Boolean
    Public Men_ParItNam(11, 100, 100) As String

    Public Men(11) As MenuData
    Public AnzMenus As Integer = 8
    Public Act_Menu_g As Integer
    Public Act_Par_g(20) As Integer

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        All_Menus_Enabled_Flag = False
        ECU_savFile_G = Application.StartupPath & "\ECU.dat"
        ECU_Environment_File_G = Application.StartupPath & "\ECU_env.dat"

        'change red-line below buttons (Form) to that color!
        Button3.Text = ""
        Button3.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Button3.FlatAppearance.BorderColor = Me.BackColor
        Button3.FlatAppearance.MouseOverBackColor = Me.BackColor
        Button3.FlatAppearance.MouseDownBackColor = Me.BackColor

        'change red-line below buttons (Form) to that color!
        Button2.Text = ""
        Button2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Button2.FlatAppearance.BorderColor = Me.BackColor
        Button2.FlatAppearance.MouseOverBackColor = Me.BackColor
        Button2.FlatAppearance.MouseDownBackColor = Me.BackColor

        ShowLimited()

        OpenSerialPort(0)

        ClrDataBuffer()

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

        Status_Label.Text = "---"

        ClearInfoLabels()

        EmailAdress.Text = GetSetting("LorriViaUpdater", "Settings", "email", "")
    End Sub

    Private Sub ClrDataBuffer()

        Dim i As Integer = 0
        Do
            Data(i) = &HFF
            DataAdr(i) = EMPTY_ADRESS
            i = i + 1
        Loop While i <= MAXBUFLEN - 1
        DataPtr = 0

    End Sub

    Private Sub ShwDataBuffer(ByVal s As String)
        ShwTxtInfo(s)
    End Sub

    Private Sub ShwTxtInfo(s As String)
        Application.DoEvents()
    End Sub

    Private Declare Sub keybd_event Lib "user32" _
    (ByVal bVk As Byte, ByVal bScan As Byte,
    ByVal dwFlags As Long, ByVal dwExtraInfo As Long)

End Class
