' Button7 saves the InfoText contents to ECU.dat in the application's startup folder.
Imports System.IO
Imports Renci.SshNet

Public Class RS232

    Private Sub BytesSent_Click(sender As Object, e As EventArgs) Handles BytesSent.Click

    End Sub

    Private Sub Button7_Click(sender As Object, e As EventArgs) Handles Button7.Click
        Dim fileNameStr As String = Application.StartupPath + "\ECU.dat"
        Dim fW As StreamWriter
        ' Because append is False, each save replaces any existing ECU.dat instead of adding to
        ' it.
        fW = My.Computer.FileSystem.OpenTextFileWriter(fileNameStr, False)
        fW.WriteLine(InfoText.Text)
        fW.Close()

    End Sub

    Private Sub InfoText_TextChanged(sender As Object, e As EventArgs) Handles InfoText.TextChanged

    End Sub
End Class
