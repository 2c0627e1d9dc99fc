Imports System.IO.Ports

Public Class frmSetup

    Private Sub LoadProperties()
        ' Load the properties and state 
        If nDisplayMode = CommonParity.DisplayMode.CharMode Then
            rb_DisplayChar.Checked = True
        Else
            rb_DisplayHex.Checked = True
        End If
        'load selected port
        Dim ix As Integer
        With frmMain.comPort
            Select Case .Handshake
                Case Is = Handshake.None
                    rb_FlowNone.Checked = True
                Case Is = Handshake.XOnXOff
                    rb_FlowXOnXOff.Checked = True
                Case Is = Handshake.RequestToSend
                    rb_FlowRequestToSend.Checked = True
                Case Is = Handshake.RequestToSendXOnXOff
                    rb_FlowAll.Checked = True
            End Select

            'select preselected port
            For ix = 0 To cmbPort.Items.Count - 1
                If (.PortName) = cmbPort.Items(ix) Then
                    Me.cmbPort.SelectedIndex = ix
                    Exit For
                End If
            Next
            ' A port that is not in the list, such as a typed path, is shown as it is named.
            If Me.cmbPort.SelectedIndex = -1 Then Me.cmbPort.Text = .PortName

            'Load the baud rate
            Me.cmbBaudRate.Text = (.BaudRate)
            ' Parity.ToString gives enum names like "Even", which match the combo items that
            ' btOK_Click maps back to Parity.
            Me.cmbParity.Text = .Parity.ToString
            Me.cmbDataBits.Text = (.DataBits)
            Me.cmbStopBits.Text = (.StopBits)
            If .StopBits = StopBits.OnePointFive Then Me.cmbStopBits.Text = "1.5"
        End With
        'end of comport  settings
        'TCP settings
        Me.txtRemoteHost.Text = strRemoteHost
        Me.txtRemotePort.Text = nRemotePort
        Me.txtLocalPort.Text = nLocalPort

        ' If nWorkMode is neither value, no mode button is checked and the text boxes keep their
        ' current enabled state.
        Select Case nWorkMode
            Case Is = TCP_WorkMode.Server
                Me.rb_Server.Checked = True
                Me.txtLocalPort.Enabled = True
                Me.txtRemoteHost.Enabled = False
                Me.txtRemotePort.Enabled = False

            Case Is = TCP_WorkMode.Client
                Me.rb_Client.Checked = True
                Me.txtRemoteHost.Enabled = True
                Me.txtRemotePort.Enabled = True
                Me.txtLocalPort.Enabled = False
        End Select
    End Sub

    ''' <summary>
    ''' Reads the shared variables and frmMain.comPort, not the controls, so the caller must apply
    ''' the dialog's values first.
    ''' </summary>
    Private Sub SaveSettings()
        'Stores all settings in mysetting class
        'display
        My.Settings.DisplayMode = nDisplayMode
        My.Settings.RemoteHost = strRemoteHost
        My.Settings.RemotePort = nRemotePort
        My.Settings.LocalPort = nLocalPort
        My.Settings.WorkMode = nWorkMode

        'COM
        With frmMain.comPort
            My.Settings.PortName = .PortName
            My.Settings.BaudRate = .BaudRate
            My.Settings.Parity = .Parity
            My.Settings.DataBits = .DataBits
            My.Settings.StopBits = .StopBits
            My.Settings.Handshake = .Handshake
        End With
        'TCP
        My.Settings.RemoteHost = strRemoteHost
        My.Settings.RemotePort = nRemotePort
        My.Settings.LocalPort = nLocalPort
        My.Settings.WorkMode = nWorkMode
        'save to file
        My.Settings.Save()
    End Sub

    ''' <summary>
    ''' The port list must be filled before LoadProperties runs, or the current port name has
    ''' nothing to match.
    ''' </summary>
    Private Sub frmSetup_Load(sender As Object, e As EventArgs) Handles Me.Load
        Me.Icon = My.Resources.Network
        'get available ports
        PortsProcess.AddPortNameToComboBox(cmbPort)

        'load properties
        LoadProperties()

        'get local ip address
        Me.lab_LocalIP.Text = "Local IP: " & GetLocalIPString(Net.Sockets.AddressFamily.InterNetwork)
    End Sub

    Private Sub btCancel_Click(sender As Object, e As EventArgs) Handles btCancel.Click
        'do not save anything, just leave setup
        Me.Close()
    End Sub

    Private Sub btOK_Click(sender As Object, e As EventArgs) Handles btOK.Click
        '-----------------Display------------------
        If rb_DisplayChar.Checked Then
            nDisplayMode = CommonParity.DisplayMode.CharMode
        Else
            nDisplayMode = CommonParity.DisplayMode.HexMode
        End If

        'close port
        Dim isOpened As Boolean
        Dim comPort As SerialPort = frmMain.comPort
        isOpened = comPort.IsOpen
        ' PortName and the other settings are applied while the port is closed, because SerialPort
        ' refuses a new PortName on an open port. The port is reopened afterwards only if it was
        ' open before, also when a setting is rejected; then the dialog stays open to correct it.
        If isOpened Then PortsProcess.ClosePort(frmMain.comPort)

        Try
            'COM
            comPort.PortName = Me.cmbPort.Text
            'Baud rate
            comPort.BaudRate = Integer.Parse(Me.cmbBaudRate.Text)
            'Parity
            Select Case (Me.cmbParity.Text)
                ' Any text other than these four names, including "None", gives Parity.None.
                Case Is = "Odd"
                    comPort.Parity = Parity.Odd
                Case Is = "Even"
                    comPort.Parity = Parity.Even
                Case Is = "Mark"
                    comPort.Parity = Parity.Mark
                Case Is = "Space"
                    comPort.Parity = Parity.Space
                Case Else
                    comPort.Parity = Parity.None

            End Select

            'Set Handshake
            If rb_FlowNone.Checked Then _
                comPort.Handshake = Handshake.None
            If rb_FlowXOnXOff.Checked Then _
                comPort.Handshake = Handshake.XOnXOff
            If rb_FlowRequestToSend.Checked Then _
                comPort.Handshake = Handshake.RequestToSend
            If rb_FlowAll.Checked Then _
                comPort.Handshake = Handshake.RequestToSendXOnXOff

            'Data bits
            comPort.DataBits = Integer.Parse(Me.cmbDataBits.Text)
            'Stop Bits
            If Me.cmbStopBits.Text = "1.5" Then
                comPort.StopBits = StopBits.OnePointFive
            Else
                ' Only "1" and "2" reach this cast, and they match StopBits.One and StopBits.Two.
                ' "1.5" is handled above because Integer.Parse would reject it.
                comPort.StopBits = CType(Integer.Parse(Me.cmbStopBits.Text), StopBits)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        Finally
            'open port
            If isOpened Then PortsProcess.OpenPort(frmMain.comPort, 50)
        End Try

        'TCP
        strRemoteHost = Me.txtRemoteHost.Text
        nRemotePort = ParseInteger(Me.txtRemotePort.Text)
        ' For a numeric port, Nothing is zero, so a zero result falls back to 110.
        If nRemotePort = Nothing Then nRemotePort = 110    'use default port
        nLocalPort = ParseInteger(Me.txtLocalPort.Text)
        ' Same rule as above: a zero local port becomes 1024.
        If nLocalPort = Nothing Then nLocalPort = 1024      'use default port

        If rb_Server.Checked Then
            nWorkMode = TCP_WorkMode.Server
            frmMain.btConnect.Text = "Listen"
        Else
            nWorkMode = TCP_WorkMode.Client
            frmMain.btConnect.Text = "Connect"
        End If

        'save settings
        SaveSettings()

        'close the form
        Me.Close()
    End Sub

    ''' <summary>
    ''' In server mode only the local port is used, so the remote fields are disabled.
    ''' </summary>
    Private Sub rb_Server_CheckedChanged(sender As Object, e As EventArgs) Handles rb_Server.CheckedChanged
        Me.txtLocalPort.Enabled = True
        Me.txtRemoteHost.Enabled = False
        Me.txtRemotePort.Enabled = False
    End Sub

    Private Sub rb_Client_CheckedChanged(sender As Object, e As EventArgs) Handles rb_Client.CheckedChanged
        Me.txtRemoteHost.Enabled = True
        Me.txtRemotePort.Enabled = True
        Me.txtLocalPort.Enabled = False
    End Sub
End Class
