<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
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
        Me.txtResult = New System.Windows.Forms.TextBox()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.ts_Port = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ts_RemoteIP = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ts_TCP_Status = New System.Windows.Forms.ToolStripStatusLabel()
        Me.btSetup = New System.Windows.Forms.Button()
        Me.btClose = New System.Windows.Forms.Button()
        Me.btOpen = New System.Windows.Forms.Button()
        Me.btNetClose = New System.Windows.Forms.Button()
        Me.btConnect = New System.Windows.Forms.Button()
        Me.btClear = New System.Windows.Forms.Button()
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtResult
        '
        Me.txtResult.Font = New System.Drawing.Font("宋体", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.txtResult.ForeColor = System.Drawing.Color.Blue
        Me.txtResult.Location = New System.Drawing.Point(15, 12)
        Me.txtResult.Multiline = True
        Me.txtResult.Name = "txtResult"
        Me.txtResult.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtResult.Size = New System.Drawing.Size(379, 259)
        Me.txtResult.TabIndex = 4
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ts_Port, Me.ts_RemoteIP, Me.ts_TCP_Status})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 309)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(407, 24)
        Me.StatusStrip1.SizingGrip = False
        Me.StatusStrip1.Stretch = False
        Me.StatusStrip1.TabIndex = 15
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'ts_Port
        '
        Me.ts_Port.AutoSize = False
        Me.ts_Port.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.All
        Me.ts_Port.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
        Me.ts_Port.Name = "ts_Port"
        Me.ts_Port.Size = New System.Drawing.Size(100, 19)
        Me.ts_Port.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ts_RemoteIP
        '
        Me.ts_RemoteIP.AutoSize = False
        Me.ts_RemoteIP.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.All
        Me.ts_RemoteIP.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
        Me.ts_RemoteIP.Name = "ts_RemoteIP"
        Me.ts_RemoteIP.Size = New System.Drawing.Size(180, 19)
        Me.ts_RemoteIP.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ts_TCP_Status
        '
        Me.ts_TCP_Status.AutoSize = False
        Me.ts_TCP_Status.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.All
        Me.ts_TCP_Status.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
        Me.ts_TCP_Status.Name = "ts_TCP_Status"
        Me.ts_TCP_Status.Size = New System.Drawing.Size(112, 19)
        Me.ts_TCP_Status.Spring = True
        Me.ts_TCP_Status.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btSetup
        '
        Me.btSetup.Location = New System.Drawing.Point(17, 282)
        Me.btSetup.Name = "btSetup"
        Me.btSetup.Size = New System.Drawing.Size(55, 22)
        Me.btSetup.TabIndex = 16
        Me.btSetup.Text = "Setup"
        Me.btSetup.UseVisualStyleBackColor = True
        '
        'btClose
        '
        Me.btClose.Location = New System.Drawing.Point(145, 282)
        Me.btClose.Name = "btClose"
        Me.btClose.Size = New System.Drawing.Size(55, 22)
        Me.btClose.TabIndex = 17
        Me.btClose.Text = "Close"
        Me.btClose.UseVisualStyleBackColor = True
        '
        'btOpen
        '
        Me.btOpen.Location = New System.Drawing.Point(84, 282)
        Me.btOpen.Name = "btOpen"
        Me.btOpen.Size = New System.Drawing.Size(55, 22)
        Me.btOpen.TabIndex = 18
        Me.btOpen.Text = "Open"
        Me.btOpen.UseVisualStyleBackColor = True
        '
        'btNetClose
        '
        Me.btNetClose.Location = New System.Drawing.Point(273, 282)
        Me.btNetClose.Name = "btNetClose"
        Me.btNetClose.Size = New System.Drawing.Size(55, 22)
        Me.btNetClose.TabIndex = 19
        Me.btNetClose.Text = "Close"
        Me.btNetClose.UseVisualStyleBackColor = True
        '
        'btConnect
        '
        Me.btConnect.Location = New System.Drawing.Point(212, 282)
        Me.btConnect.Name = "btConnect"
        Me.btConnect.Size = New System.Drawing.Size(55, 22)
        Me.btConnect.TabIndex = 20
        Me.btConnect.Text = "Connect"
        Me.btConnect.UseVisualStyleBackColor = True
        '
        'btClear
        '
        Me.btClear.Location = New System.Drawing.Point(339, 282)
        Me.btClear.Name = "btClear"
        Me.btClear.Size = New System.Drawing.Size(55, 22)
        Me.btClear.TabIndex = 21
        Me.btClear.Text = "Clear"
        Me.btClear.UseVisualStyleBackColor = True
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(407, 333)
        Me.Controls.Add(Me.btClear)
        Me.Controls.Add(Me.btConnect)
        Me.Controls.Add(Me.btNetClose)
        Me.Controls.Add(Me.btOpen)
        Me.Controls.Add(Me.btClose)
        Me.Controls.Add(Me.btSetup)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.txtResult)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Serial Port to TCP Port"
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtResult As TextBox
    Friend WithEvents ts_Port As ToolStripStatusLabel
    Friend WithEvents btSetup As Button
    Friend WithEvents btClose As Button
    Friend WithEvents btOpen As Button
    Friend WithEvents btNetClose As Button
    Friend WithEvents btConnect As Button
    Friend WithEvents btClear As Button
    Friend WithEvents ts_RemoteIP As ToolStripStatusLabel
    Friend WithEvents ts_TCP_Status As ToolStripStatusLabel
    Friend WithEvents StatusStrip1 As StatusStrip
End Class
