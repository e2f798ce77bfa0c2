<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Settings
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
        Me.Label1 = New System.Windows.Forms.Label
        Me.cmbCommPort = New System.Windows.Forms.ComboBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.cmbDataBits = New System.Windows.Forms.ComboBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.cmbStopBits = New System.Windows.Forms.ComboBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.cmbParity = New System.Windows.Forms.ComboBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.cmbPortSpeed = New System.Windows.Forms.ComboBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.cmbCIDEnableCommand = New System.Windows.Forms.ComboBox
        Me.chkActAsClient = New System.Windows.Forms.CheckBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.txtRemoteHost = New System.Windows.Forms.TextBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.txtProxyAddress = New System.Windows.Forms.TextBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.txtProxyPort = New System.Windows.Forms.TextBox
        Me.Label10 = New System.Windows.Forms.Label
        Me.txtProxyUsername = New System.Windows.Forms.TextBox
        Me.Label11 = New System.Windows.Forms.Label
        Me.txtProxyPassword = New System.Windows.Forms.TextBox
        Me.chkAllowRemoteConnections = New System.Windows.Forms.CheckBox
        Me.Label12 = New System.Windows.Forms.Label
        Me.txtRemoteUserName = New System.Windows.Forms.TextBox
        Me.Label13 = New System.Windows.Forms.Label
        Me.txtRemotePassword = New System.Windows.Forms.TextBox
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(100, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Serial port:"
        '
        'cmbCommPort
        '
        Me.cmbCommPort.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDown
        Me.cmbCommPort.FormattingEnabled = True
        Me.cmbCommPort.Items.AddRange(New Object() {"COM1", "COM2", "COM3", "COM4", "COM5", "COM6", "COM7", "COM8"})
        Me.cmbCommPort.Location = New System.Drawing.Point(130, 12)
        Me.cmbCommPort.Name = "cmbCommPort"
        Me.cmbCommPort.Size = New System.Drawing.Size(200, 21)
        Me.cmbCommPort.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 41)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(100, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Data bits:"
        '
        'cmbDataBits
        '
        Me.cmbDataBits.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDataBits.FormattingEnabled = True
        Me.cmbDataBits.Items.AddRange(New Object() {"4", "5", "6", "7", "8"})
        Me.cmbDataBits.Location = New System.Drawing.Point(130, 38)
        Me.cmbDataBits.Name = "cmbDataBits"
        Me.cmbDataBits.Size = New System.Drawing.Size(200, 21)
        Me.cmbDataBits.TabIndex = 3
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 67)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(100, 13)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Stop bits:"
        '
        'cmbStopBits
        '
        Me.cmbStopBits.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbStopBits.FormattingEnabled = True
        Me.cmbStopBits.Items.AddRange(New Object() {"0", "1", "1.5", "2"})
        Me.cmbStopBits.Location = New System.Drawing.Point(130, 64)
        Me.cmbStopBits.Name = "cmbStopBits"
        Me.cmbStopBits.Size = New System.Drawing.Size(200, 21)
        Me.cmbStopBits.TabIndex = 5
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(12, 93)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(100, 13)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "Parity:"
        '
        'cmbParity
        '
        Me.cmbParity.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbParity.FormattingEnabled = True
        Me.cmbParity.Items.AddRange(New Object() {"Even", "Odd", "None", "Mark", "Space"})
        Me.cmbParity.Location = New System.Drawing.Point(130, 90)
        Me.cmbParity.Name = "cmbParity"
        Me.cmbParity.Size = New System.Drawing.Size(200, 21)
        Me.cmbParity.TabIndex = 7
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(12, 119)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(100, 13)
        Me.Label5.TabIndex = 8
        Me.Label5.Text = "Port speed:"
        '
        'cmbPortSpeed
        '
        Me.cmbPortSpeed.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbPortSpeed.FormattingEnabled = True
        Me.cmbPortSpeed.Items.AddRange(New Object() {"300", "600", "1200", "2400", "4800", "9600", "19200", "38400", "57600", "115200"})
        Me.cmbPortSpeed.Location = New System.Drawing.Point(130, 116)
        Me.cmbPortSpeed.Name = "cmbPortSpeed"
        Me.cmbPortSpeed.Size = New System.Drawing.Size(200, 21)
        Me.cmbPortSpeed.TabIndex = 9
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(12, 145)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(100, 13)
        Me.Label6.TabIndex = 10
        Me.Label6.Text = "Caller ID command:"
        '
        'cmbCIDEnableCommand
        '
        Me.cmbCIDEnableCommand.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbCIDEnableCommand.FormattingEnabled = True
        Me.cmbCIDEnableCommand.Items.AddRange(New Object() {"AT+VCID=1", "AT%CCID=1", "AT%CCID=2", "AT#CID=1", "AT#CID=2", "AT+CID=1", "AT#CC1", "AT*ID1"})
        Me.cmbCIDEnableCommand.Location = New System.Drawing.Point(130, 142)
        Me.cmbCIDEnableCommand.Name = "cmbCIDEnableCommand"
        Me.cmbCIDEnableCommand.Size = New System.Drawing.Size(200, 21)
        Me.cmbCIDEnableCommand.TabIndex = 11
        '
        'chkActAsClient
        '
        Me.chkActAsClient.AutoSize = True
        Me.chkActAsClient.Location = New System.Drawing.Point(15, 170)
        Me.chkActAsClient.Name = "chkActAsClient"
        Me.chkActAsClient.Size = New System.Drawing.Size(180, 17)
        Me.chkActAsClient.TabIndex = 12
        Me.chkActAsClient.Text = "Act as a client of a remote host"
        Me.chkActAsClient.UseVisualStyleBackColor = True
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(12, 197)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(100, 13)
        Me.Label7.TabIndex = 13
        Me.Label7.Text = "Remote host:"
        '
        'txtRemoteHost
        '
        Me.txtRemoteHost.Location = New System.Drawing.Point(130, 194)
        Me.txtRemoteHost.Name = "txtRemoteHost"
        Me.txtRemoteHost.Size = New System.Drawing.Size(200, 20)
        Me.txtRemoteHost.TabIndex = 14
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(12, 223)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(100, 13)
        Me.Label8.TabIndex = 15
        Me.Label8.Text = "Proxy address:"
        '
        'txtProxyAddress
        '
        Me.txtProxyAddress.Location = New System.Drawing.Point(130, 220)
        Me.txtProxyAddress.Name = "txtProxyAddress"
        Me.txtProxyAddress.Size = New System.Drawing.Size(200, 20)
        Me.txtProxyAddress.TabIndex = 16
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(12, 249)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(100, 13)
        Me.Label9.TabIndex = 17
        Me.Label9.Text = "Proxy port:"
        '
        'txtProxyPort
        '
        Me.txtProxyPort.Location = New System.Drawing.Point(130, 246)
        Me.txtProxyPort.Name = "txtProxyPort"
        Me.txtProxyPort.Size = New System.Drawing.Size(200, 20)
        Me.txtProxyPort.TabIndex = 18
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(12, 275)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(100, 13)
        Me.Label10.TabIndex = 19
        Me.Label10.Text = "Proxy user name:"
        '
        'txtProxyUsername
        '
        Me.txtProxyUsername.Location = New System.Drawing.Point(130, 272)
        Me.txtProxyUsername.Name = "txtProxyUsername"
        Me.txtProxyUsername.Size = New System.Drawing.Size(200, 20)
        Me.txtProxyUsername.TabIndex = 20
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(12, 301)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(100, 13)
        Me.Label11.TabIndex = 21
        Me.Label11.Text = "Proxy password:"
        '
        'txtProxyPassword
        '
        Me.txtProxyPassword.Location = New System.Drawing.Point(130, 298)
        Me.txtProxyPassword.Name = "txtProxyPassword"
        Me.txtProxyPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtProxyPassword.Size = New System.Drawing.Size(200, 20)
        Me.txtProxyPassword.TabIndex = 22
        '
        'chkAllowRemoteConnections
        '
        Me.chkAllowRemoteConnections.AutoSize = True
        Me.chkAllowRemoteConnections.Location = New System.Drawing.Point(15, 326)
        Me.chkAllowRemoteConnections.Name = "chkAllowRemoteConnections"
        Me.chkAllowRemoteConnections.Size = New System.Drawing.Size(180, 17)
        Me.chkAllowRemoteConnections.TabIndex = 23
        Me.chkAllowRemoteConnections.Text = "Allow remote connections"
        Me.chkAllowRemoteConnections.UseVisualStyleBackColor = True
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(12, 353)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(100, 13)
        Me.Label12.TabIndex = 24
        Me.Label12.Text = "Remote user name:"
        '
        'txtRemoteUserName
        '
        Me.txtRemoteUserName.Location = New System.Drawing.Point(130, 350)
        Me.txtRemoteUserName.Name = "txtRemoteUserName"
        Me.txtRemoteUserName.Size = New System.Drawing.Size(200, 20)
        Me.txtRemoteUserName.TabIndex = 25
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(12, 379)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(100, 13)
        Me.Label13.TabIndex = 26
        Me.Label13.Text = "Remote password:"
        '
        'txtRemotePassword
        '
        Me.txtRemotePassword.Location = New System.Drawing.Point(130, 376)
        Me.txtRemotePassword.Name = "txtRemotePassword"
        Me.txtRemotePassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtRemotePassword.Size = New System.Drawing.Size(200, 20)
        Me.txtRemotePassword.TabIndex = 27
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(174, 408)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(75, 23)
        Me.cmdOK.TabIndex = 28
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(255, 408)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(75, 23)
        Me.cmdCancel.TabIndex = 29
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'Settings
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(342, 442)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.txtRemotePassword)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.txtRemoteUserName)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.chkAllowRemoteConnections)
        Me.Controls.Add(Me.txtProxyPassword)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.txtProxyUsername)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.txtProxyPort)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.txtProxyAddress)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.txtRemoteHost)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.chkActAsClient)
        Me.Controls.Add(Me.cmbCIDEnableCommand)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.cmbPortSpeed)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.cmbParity)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.cmbStopBits)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.cmbDataBits)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.cmbCommPort)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Settings"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Application Configuration"
        Me.TopMost = True
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cmbCommPort As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cmbDataBits As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cmbStopBits As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cmbParity As System.Windows.Forms.ComboBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents cmbPortSpeed As System.Windows.Forms.ComboBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents cmbCIDEnableCommand As System.Windows.Forms.ComboBox
    Friend WithEvents chkActAsClient As System.Windows.Forms.CheckBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtRemoteHost As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txtProxyAddress As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents txtProxyPort As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents txtProxyUsername As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents txtProxyPassword As System.Windows.Forms.TextBox
    Friend WithEvents chkAllowRemoteConnections As System.Windows.Forms.CheckBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents txtRemoteUserName As System.Windows.Forms.TextBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents txtRemotePassword As System.Windows.Forms.TextBox
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
End Class
