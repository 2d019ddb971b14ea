<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RS232
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.send = New System.Windows.Forms.TextBox()
        Me.RS232InfoL = New System.Windows.Forms.Label()
        Me.RS232_R_Txt = New System.Windows.Forms.Label()
        Me.BytesRec = New System.Windows.Forms.Label()
        Me.Received = New System.Windows.Forms.Label()
        Me.BytesSent = New System.Windows.Forms.Label()
        Me.Sent = New System.Windows.Forms.Label()
        Me.RS232_S_Txt = New System.Windows.Forms.Label()
        Me.InfoText = New System.Windows.Forms.TextBox()
        Me.Button7 = New System.Windows.Forms.Button()
        Me.TotalErrCnt_Label = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'send
        '
        Me.send.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.send.Location = New System.Drawing.Point(11, 8)
        Me.send.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.send.Multiline = True
        Me.send.Name = "send"
        Me.send.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.send.Size = New System.Drawing.Size(293, 318)
        Me.send.TabIndex = 14
        Me.send.Text = "Send"
        '
        'RS232InfoL
        '
        Me.RS232InfoL.AutoSize = True
        Me.RS232InfoL.Location = New System.Drawing.Point(710, 81)
        Me.RS232InfoL.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.RS232InfoL.Name = "RS232InfoL"
        Me.RS232InfoL.Size = New System.Drawing.Size(64, 13)
        Me.RS232InfoL.TabIndex = 34
        Me.RS232InfoL.Text = "RS232InfoL"
        '
        'RS232_R_Txt
        '
        Me.RS232_R_Txt.AutoSize = True
        Me.RS232_R_Txt.Location = New System.Drawing.Point(710, 107)
        Me.RS232_R_Txt.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.RS232_R_Txt.Name = "RS232_R_Txt"
        Me.RS232_R_Txt.Size = New System.Drawing.Size(75, 13)
        Me.RS232_R_Txt.TabIndex = 35
        Me.RS232_R_Txt.Text = "RS232_R_Txt"
        '
        'BytesRec
        '
        Me.BytesRec.AutoSize = True
        Me.BytesRec.Location = New System.Drawing.Point(710, 137)
        Me.BytesRec.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.BytesRec.Name = "BytesRec"
        Me.BytesRec.Size = New System.Drawing.Size(53, 13)
        Me.BytesRec.TabIndex = 36
        Me.BytesRec.Text = "BytesRec"
        '
        'Received
        '
        Me.Received.AutoSize = True
        Me.Received.Location = New System.Drawing.Point(710, 165)
        Me.Received.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Received.Name = "Received"
        Me.Received.Size = New System.Drawing.Size(53, 13)
        Me.Received.TabIndex = 37
        Me.Received.Text = "Received"
        '
        'BytesSent
        '
        Me.BytesSent.AutoSize = True
        Me.BytesSent.Location = New System.Drawing.Point(710, 194)
        Me.BytesSent.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.BytesSent.Name = "BytesSent"
        Me.BytesSent.Size = New System.Drawing.Size(55, 13)
        Me.BytesSent.TabIndex = 38
        Me.BytesSent.Text = "BytesSent"
        '
        'Sent
        '
        Me.Sent.AutoSize = True
        Me.Sent.Location = New System.Drawing.Point(710, 219)
        Me.Sent.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Sent.Name = "Sent"
        Me.Sent.Size = New System.Drawing.Size(29, 13)
        Me.Sent.TabIndex = 39
        Me.Sent.Text = "Sent"
        '
        'RS232_S_Txt
        '
        Me.RS232_S_Txt.AutoSize = True
        Me.RS232_S_Txt.Location = New System.Drawing.Point(710, 249)
        Me.RS232_S_Txt.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.RS232_S_Txt.Name = "RS232_S_Txt"
        Me.RS232_S_Txt.Size = New System.Drawing.Size(74, 13)
        Me.RS232_S_Txt.TabIndex = 40
        Me.RS232_S_Txt.Text = "RS232_S_Txt"
        '
        'InfoText
        '
        Me.InfoText.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.InfoText.Location = New System.Drawing.Point(308, 8)
        Me.InfoText.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.InfoText.Multiline = True
        Me.InfoText.Name = "InfoText"
        Me.InfoText.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.InfoText.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.InfoText.Size = New System.Drawing.Size(398, 318)
        Me.InfoText.TabIndex = 41
        Me.InfoText.Text = "InfoText"
        '
        'Button7
        '
        Me.Button7.Location = New System.Drawing.Point(713, 293)
        Me.Button7.Margin = New System.Windows.Forms.Padding(2)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(96, 33)
        Me.Button7.TabIndex = 63
        Me.Button7.Text = "SaveTextBox"
        Me.Button7.UseVisualStyleBackColor = True
        '
        'TotalErrCnt_Label
        '
        Me.TotalErrCnt_Label.AutoSize = True
        Me.TotalErrCnt_Label.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TotalErrCnt_Label.Location = New System.Drawing.Point(755, 9)
        Me.TotalErrCnt_Label.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.TotalErrCnt_Label.Name = "TotalErrCnt_Label"
        Me.TotalErrCnt_Label.Size = New System.Drawing.Size(64, 16)
        Me.TotalErrCnt_Label.TabIndex = 64
        Me.TotalErrCnt_Label.Text = "TotErrCnt"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(710, 9)
        Me.Label1.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(47, 16)
        Me.Label1.TabIndex = 65
        Me.Label1.Text = "ErrCnt:"
        '
        'RS232
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(830, 338)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.TotalErrCnt_Label)
        Me.Controls.Add(Me.Button7)
        Me.Controls.Add(Me.InfoText)
        Me.Controls.Add(Me.RS232_S_Txt)
        Me.Controls.Add(Me.Sent)
        Me.Controls.Add(Me.BytesSent)
        Me.Controls.Add(Me.Received)
        Me.Controls.Add(Me.BytesRec)
        Me.Controls.Add(Me.RS232_R_Txt)
        Me.Controls.Add(Me.RS232InfoL)
        Me.Controls.Add(Me.send)
        Me.Name = "RS232"
        Me.Text = "RS232-info"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents send As System.Windows.Forms.TextBox
    Friend WithEvents RS232InfoL As System.Windows.Forms.Label
    Friend WithEvents RS232_R_Txt As System.Windows.Forms.Label
    Friend WithEvents BytesRec As System.Windows.Forms.Label
    Friend WithEvents Received As System.Windows.Forms.Label
    Friend WithEvents BytesSent As System.Windows.Forms.Label
    Friend WithEvents Sent As System.Windows.Forms.Label
    Friend WithEvents RS232_S_Txt As System.Windows.Forms.Label
    Friend WithEvents InfoText As System.Windows.Forms.TextBox
    Friend WithEvents Button7 As System.Windows.Forms.Button
    Friend WithEvents TotalErrCnt_Label As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
End Class
