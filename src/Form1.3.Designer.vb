Partial Class Form1
    Inherits System.Windows.Forms.Form

    Friend WithEvents StartupRS232Timer As Timer
    Friend WithEvents RS232Timer As Timer
    Friend WithEvents GeneralTimer As Timer
    Friend WithEvents AutoRestoreStats As CheckBox
    Friend WithEvents Button6 As Button
    Friend WithEvents GeneralTimer2 As Timer
    Friend WithEvents AutoRestoreLimits As CheckBox
    Friend WithEvents LoadFile2Box As Button
    Friend WithEvents Button7 As Button
    Friend WithEvents CodeBox As TextBox
    Friend WithEvents ControlFile As Label
    Friend WithEvents Button8 As Button
    Friend WithEvents EchoErrCnt_Label As Label
    Friend WithEvents SaveBasicPump As CheckBox
    Friend WithEvents DoDelayTimer As Timer
    Friend WithEvents ReadLineTimer As Timer
    Friend WithEvents EmailAdress As TextBox
    Friend WithEvents Label1 As Label
    Friend WithEvents Button9 As Button
    Friend WithEvents Button10 As Button
    Friend WithEvents Label2 As Label
    Friend WithEvents AutoRestart As CheckBox
    Friend WithEvents RadioButton1 As RadioButton
    Friend WithEvents RadioButton2 As RadioButton
    Friend WithEvents RadioButton4 As RadioButton
    Friend WithEvents RadioButton3 As RadioButton
    Friend WithEvents RadioButton5 As RadioButton
    Friend WithEvents Label13 As Label
    Friend WithEvents Boot_UUID_Label As Label
    Friend WithEvents Button11 As Button
End Class
