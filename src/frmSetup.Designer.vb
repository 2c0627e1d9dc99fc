<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSetup
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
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

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cmbStopBits = New System.Windows.Forms.ComboBox()
        Me.cmbParity = New System.Windows.Forms.ComboBox()
        Me.cmbDataBits = New System.Windows.Forms.ComboBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.rb_FlowAll = New System.Windows.Forms.RadioButton()
        Me.rb_FlowXOnXOff = New System.Windows.Forms.RadioButton()
        Me.rb_FlowRequestToSend = New System.Windows.Forms.RadioButton()
        Me.rb_FlowNone = New System.Windows.Forms.RadioButton()
        Me.cmbBaudRate = New System.Windows.Forms.ComboBox()
        Me.cmbPort = New System.Windows.Forms.ComboBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.txtLocalPort = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.rb_Client = New System.Windows.Forms.RadioButton()
        Me.rb_Server = New System.Windows.Forms.RadioButton()
        Me.txtRemotePort = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txtRemoteHost = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.rb_DisplayHex = New System.Windows.Forms.RadioButton()
        Me.rb_DisplayChar = New System.Windows.Forms.RadioButton()
        Me.btOK = New System.Windows.Forms.Button()
        Me.btCancel = New System.Windows.Forms.Button()
        Me.lab_LocalIP = New System.Windows.Forms.Label()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Location = New System.Drawing.Point(8, 6)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(361, 167)
        Me.TabControl1.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.Label4)
        Me.TabPage1.Controls.Add(Me.GroupBox2)
        Me.TabPage1.Controls.Add(Me.GroupBox1)
        Me.TabPage1.Controls.Add(Me.cmbBaudRate)
        Me.TabPage1.Controls.Add(Me.cmbPort)
        Me.TabPage1.Controls.Add(Me.Label5)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(353, 141)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "COM"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(219, 119)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(35, 12)
        Me.Label4.TabIndex = 7
        Me.Label4.Text = "Speed"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Controls.Add(Me.cmbStopBits)
        Me.GroupBox2.Controls.Add(Me.cmbParity)
        Me.GroupBox2.Controls.Add(Me.cmbDataBits)
        Me.GroupBox2.Location = New System.Drawing.Point(183, 9)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(159, 100)
        Me.GroupBox2.TabIndex = 4
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Connection Preferences"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(9, 75)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(59, 12)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "Stop Bits"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(9, 49)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(41, 12)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Parity"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(9, 23)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(59, 12)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Data Bits"
        '
        'cmbStopBits
        '
        Me.cmbStopBits.FormattingEnabled = True
        Me.cmbStopBits.Items.AddRange(New Object() {"1", "1.5", "2"})
        Me.cmbStopBits.Location = New System.Drawing.Point(73, 71)
        Me.cmbStopBits.Name = "cmbStopBits"
        Me.cmbStopBits.Size = New System.Drawing.Size(76, 20)
        Me.cmbStopBits.TabIndex = 2
        Me.cmbStopBits.Text = "1"
        '
        'cmbParity
        '
        Me.cmbParity.FormattingEnabled = True
        Me.cmbParity.Items.AddRange(New Object() {"None", "Even", "Odd", "Mark", "Space"})
        Me.cmbParity.Location = New System.Drawing.Point(73, 45)
        Me.cmbParity.Name = "cmbParity"
        Me.cmbParity.Size = New System.Drawing.Size(76, 20)
        Me.cmbParity.TabIndex = 1
        Me.cmbParity.Text = "None"
        '
        'cmbDataBits
        '
        Me.cmbDataBits.FormattingEnabled = True
        Me.cmbDataBits.Items.AddRange(New Object() {"8", "7"})
        Me.cmbDataBits.Location = New System.Drawing.Point(72, 19)
        Me.cmbDataBits.Name = "cmbDataBits"
        Me.cmbDataBits.Size = New System.Drawing.Size(76, 20)
        Me.cmbDataBits.TabIndex = 0
        Me.cmbDataBits.Text = "8"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.rb_FlowAll)
        Me.GroupBox1.Controls.Add(Me.rb_FlowXOnXOff)
        Me.GroupBox1.Controls.Add(Me.rb_FlowRequestToSend)
        Me.GroupBox1.Controls.Add(Me.rb_FlowNone)
        Me.GroupBox1.Location = New System.Drawing.Point(10, 9)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(162, 100)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Flow Control"
        '
        'rb_FlowAll
        '
        Me.rb_FlowAll.AutoSize = True
        Me.rb_FlowAll.Location = New System.Drawing.Point(12, 74)
        Me.rb_FlowAll.Name = "rb_FlowAll"
        Me.rb_FlowAll.Size = New System.Drawing.Size(143, 16)
        Me.rb_FlowAll.TabIndex = 3
        Me.rb_FlowAll.Text = "RequestToSendXOnXOff"
        Me.rb_FlowAll.UseVisualStyleBackColor = True
        '
        'rb_FlowXOnXOff
        '
        Me.rb_FlowXOnXOff.AutoSize = True
        Me.rb_FlowXOnXOff.Location = New System.Drawing.Point(12, 38)
        Me.rb_FlowXOnXOff.Name = "rb_FlowXOnXOff"
        Me.rb_FlowXOnXOff.Size = New System.Drawing.Size(65, 16)
        Me.rb_FlowXOnXOff.TabIndex = 2
        Me.rb_FlowXOnXOff.Text = "XOnXOff"
        Me.rb_FlowXOnXOff.UseVisualStyleBackColor = True
        '
        'rb_FlowRequestToSend
        '
        Me.rb_FlowRequestToSend.AutoSize = True
        Me.rb_FlowRequestToSend.Location = New System.Drawing.Point(12, 56)
        Me.rb_FlowRequestToSend.Name = "rb_FlowRequestToSend"
        Me.rb_FlowRequestToSend.Size = New System.Drawing.Size(101, 16)
        Me.rb_FlowRequestToSend.TabIndex = 1
        Me.rb_FlowRequestToSend.Text = "RequestToSend"
        Me.rb_FlowRequestToSend.UseVisualStyleBackColor = True
        '
        'rb_FlowNone
        '
        Me.rb_FlowNone.AutoSize = True
        Me.rb_FlowNone.Location = New System.Drawing.Point(12, 21)
        Me.rb_FlowNone.Name = "rb_FlowNone"
        Me.rb_FlowNone.Size = New System.Drawing.Size(47, 16)
        Me.rb_FlowNone.TabIndex = 0
        Me.rb_FlowNone.Text = "None"
        Me.rb_FlowNone.UseVisualStyleBackColor = True
        '
        'cmbBaudRate
        '
        Me.cmbBaudRate.FormattingEnabled = True
        Me.cmbBaudRate.Items.AddRange(New Object() {"110", "300", "600", "1200", "2400", "4800", "9600", "14400", "19200", "28800", "38400", "56000", "57600", "115200", "128000", "256000"})
        Me.cmbBaudRate.Location = New System.Drawing.Point(255, 115)
        Me.cmbBaudRate.Name = "cmbBaudRate"
        Me.cmbBaudRate.Size = New System.Drawing.Size(76, 20)
        Me.cmbBaudRate.TabIndex = 6
        Me.cmbBaudRate.Text = "9600"
        '
        'cmbPort
        '
        Me.cmbPort.FormattingEnabled = True
        Me.cmbPort.Location = New System.Drawing.Point(96, 115)
        Me.cmbPort.Name = "cmbPort"
        Me.cmbPort.Size = New System.Drawing.Size(76, 20)
        Me.cmbPort.Sorted = True
        Me.cmbPort.TabIndex = 8
        Me.cmbPort.Text = "COM1"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(64, 120)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(29, 12)
        Me.Label5.TabIndex = 9
        Me.Label5.Text = "Port"
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.txtLocalPort)
        Me.TabPage2.Controls.Add(Me.Label6)
        Me.TabPage2.Controls.Add(Me.GroupBox4)
        Me.TabPage2.Controls.Add(Me.txtRemotePort)
        Me.TabPage2.Controls.Add(Me.Label7)
        Me.TabPage2.Controls.Add(Me.txtRemoteHost)
        Me.TabPage2.Controls.Add(Me.Label8)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(353, 141)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "TCP"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'txtLocalPort
        '
        Me.txtLocalPort.Location = New System.Drawing.Point(87, 76)
        Me.txtLocalPort.Name = "txtLocalPort"
        Me.txtLocalPort.Size = New System.Drawing.Size(72, 21)
        Me.txtLocalPort.TabIndex = 28
        Me.txtLocalPort.Text = "1024"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(21, 81)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(65, 12)
        Me.Label6.TabIndex = 27
        Me.Label6.Text = "Local Port"
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.rb_Client)
        Me.GroupBox4.Controls.Add(Me.rb_Server)
        Me.GroupBox4.Location = New System.Drawing.Point(16, 16)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(323, 39)
        Me.GroupBox4.TabIndex = 26
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Work Mode"
        '
        'rb_Client
        '
        Me.rb_Client.AutoSize = True
        Me.rb_Client.Location = New System.Drawing.Point(207, 17)
        Me.rb_Client.Name = "rb_Client"
        Me.rb_Client.Size = New System.Drawing.Size(59, 16)
        Me.rb_Client.TabIndex = 1
        Me.rb_Client.TabStop = True
        Me.rb_Client.Text = "Client"
        Me.rb_Client.UseVisualStyleBackColor = True
        '
        'rb_Server
        '
        Me.rb_Server.AutoSize = True
        Me.rb_Server.Location = New System.Drawing.Point(70, 17)
        Me.rb_Server.Name = "rb_Server"
        Me.rb_Server.Size = New System.Drawing.Size(59, 16)
        Me.rb_Server.TabIndex = 0
        Me.rb_Server.TabStop = True
        Me.rb_Server.Text = "Server"
        Me.rb_Server.UseVisualStyleBackColor = True
        '
        'txtRemotePort
        '
        Me.txtRemotePort.Location = New System.Drawing.Point(264, 78)
        Me.txtRemotePort.Name = "txtRemotePort"
        Me.txtRemotePort.Size = New System.Drawing.Size(75, 21)
        Me.txtRemotePort.TabIndex = 24
        Me.txtRemotePort.Text = "110"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(192, 83)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(71, 12)
        Me.Label7.TabIndex = 23
        Me.Label7.Text = "Remote Port"
        '
        'txtRemoteHost
        '
        Me.txtRemoteHost.Location = New System.Drawing.Point(86, 103)
        Me.txtRemoteHost.Name = "txtRemoteHost"
        Me.txtRemoteHost.Size = New System.Drawing.Size(253, 21)
        Me.txtRemoteHost.TabIndex = 22
        Me.txtRemoteHost.Text = "pop3.sina.com"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(14, 108)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(71, 12)
        Me.Label8.TabIndex = 21
        Me.Label8.Text = "Remote Host"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.rb_DisplayHex)
        Me.GroupBox3.Controls.Add(Me.rb_DisplayChar)
        Me.GroupBox3.Location = New System.Drawing.Point(10, 181)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(118, 38)
        Me.GroupBox3.TabIndex = 1
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Display Mode"
        '
        'rb_DisplayHex
        '
        Me.rb_DisplayHex.AutoSize = True
        Me.rb_DisplayHex.Location = New System.Drawing.Point(65, 17)
        Me.rb_DisplayHex.Name = "rb_DisplayHex"
        Me.rb_DisplayHex.Size = New System.Drawing.Size(41, 16)
        Me.rb_DisplayHex.TabIndex = 1
        Me.rb_DisplayHex.Text = "Hex"
        Me.rb_DisplayHex.UseVisualStyleBackColor = True
        '
        'rb_DisplayChar
        '
        Me.rb_DisplayChar.AutoSize = True
        Me.rb_DisplayChar.Location = New System.Drawing.Point(12, 17)
        Me.rb_DisplayChar.Name = "rb_DisplayChar"
        Me.rb_DisplayChar.Size = New System.Drawing.Size(47, 16)
        Me.rb_DisplayChar.TabIndex = 0
        Me.rb_DisplayChar.Text = "Char"
        Me.rb_DisplayChar.UseVisualStyleBackColor = True
        '
        'btOK
        '
        Me.btOK.Location = New System.Drawing.Point(303, 198)
        Me.btOK.Name = "btOK"
        Me.btOK.Size = New System.Drawing.Size(64, 21)
        Me.btOK.TabIndex = 1
        Me.btOK.Text = "OK"
        Me.btOK.UseVisualStyleBackColor = True
        '
        'btCancel
        '
        Me.btCancel.Location = New System.Drawing.Point(230, 198)
        Me.btCancel.Name = "btCancel"
        Me.btCancel.Size = New System.Drawing.Size(64, 21)
        Me.btCancel.TabIndex = 2
        Me.btCancel.Text = "Cancel"
        Me.btCancel.UseVisualStyleBackColor = True
        '
        'lab_LocalIP
        '
        Me.lab_LocalIP.Location = New System.Drawing.Point(159, 9)
        Me.lab_LocalIP.Name = "lab_LocalIP"
        Me.lab_LocalIP.Size = New System.Drawing.Size(165, 12)
        Me.lab_LocalIP.TabIndex = 8
        '
        'frmSetup
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(378, 227)
        Me.Controls.Add(Me.lab_LocalIP)
        Me.Controls.Add(Me.btCancel)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.btOK)
        Me.Controls.Add(Me.TabControl1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "frmSetup"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Setup"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents TabControl1 As TabControl
    Friend WithEvents TabPage1 As TabPage
    Friend WithEvents TabPage2 As TabPage
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents rb_FlowXOnXOff As RadioButton
    Friend WithEvents rb_FlowRequestToSend As RadioButton
    Friend WithEvents rb_FlowNone As RadioButton
    Friend WithEvents btOK As Button
    Friend WithEvents btCancel As Button
    Friend WithEvents rb_FlowAll As RadioButton
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents cmbStopBits As ComboBox
    Friend WithEvents cmbParity As ComboBox
    Friend WithEvents cmbDataBits As ComboBox
    Friend WithEvents Label4 As Label
    Friend WithEvents cmbBaudRate As ComboBox
    Friend WithEvents Label3 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents cmbPort As ComboBox
    Friend WithEvents GroupBox3 As GroupBox
    Friend WithEvents rb_DisplayHex As RadioButton
    Friend WithEvents rb_DisplayChar As RadioButton
    Friend WithEvents txtLocalPort As TextBox
    Friend WithEvents Label6 As Label
    Friend WithEvents GroupBox4 As GroupBox
    Friend WithEvents rb_Client As RadioButton
    Friend WithEvents rb_Server As RadioButton
    Friend WithEvents txtRemotePort As TextBox
    Friend WithEvents Label7 As Label
    Friend WithEvents txtRemoteHost As TextBox
    Friend WithEvents Label8 As Label
    Friend WithEvents lab_LocalIP As Label
End Class
