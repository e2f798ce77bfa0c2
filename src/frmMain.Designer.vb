Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.lblCallerNameLabel = New System.Windows.Forms.Label
        Me.lblCallerNumberLabel = New System.Windows.Forms.Label
        Me.lblCallerName = New System.Windows.Forms.Label
        Me.lblCallerNumber = New System.Windows.Forms.Label
        Me.SerialPort1 = New System.IO.Ports.SerialPort(Me.components)
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.cmdClose = New System.Windows.Forms.PictureBox
        Me.lblStatusInfo = New System.Windows.Forms.Label
        Me.imgRunning = New System.Windows.Forms.PictureBox
        Me.cmdMenu = New System.Windows.Forms.PictureBox
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.FileMenu = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuTest = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuExit = New System.Windows.Forms.ToolStripMenuItem
        Me.ViewMenu = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuViewRecentCalls = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuViewAllCalls = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolsMenu = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuToolsSettings = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuDND = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuToolsAutoHangup = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuToolsNameChange = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuToolsCallLimitConfig = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuToolsEmailAlerts = New System.Windows.Forms.ToolStripMenuItem
        Me.HelpMenu = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuHelpIndex = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuHelpSearch = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuHelpAbout = New System.Windows.Forms.ToolStripMenuItem
        Me.lblDND = New System.Windows.Forms.Label
        Me.tmrFlashDND = New System.Windows.Forms.Timer(Me.components)
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.picMelneNiaAdvertisement = New System.Windows.Forms.PictureBox
        Me.picBGRed = New System.Windows.Forms.PictureBox
        Me.picBGStandard = New System.Windows.Forms.PictureBox
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.lvwRecentCalls = New System.Windows.Forms.ListView
        Me.chStatus = New System.Windows.Forms.ColumnHeader
        Me.chName = New System.Windows.Forms.ColumnHeader
        Me.chNumber = New System.Windows.Forms.ColumnHeader
        Me.picRecentCalls = New System.Windows.Forms.Panel
        Me.picRecentCallsStandard = New System.Windows.Forms.PictureBox
        Me.picRecentCallsMouseOver = New System.Windows.Forms.PictureBox
        Me.lblNumRecentCalls = New System.Windows.Forms.Label
        Me.lblCurrentDateTime = New System.Windows.Forms.Label
        Me.tmrCurrentDateTime = New System.Windows.Forms.Timer(Me.components)
        Me.ToolTip2 = New System.Windows.Forms.ToolTip(Me.components)
        Me.tmrCountRemoteConnections = New System.Windows.Forms.Timer(Me.components)
        Me.lblNumRemoteConnections = New System.Windows.Forms.Label
        Me.tmrPing = New System.Windows.Forms.Timer(Me.components)
        Me.imgPing = New System.Windows.Forms.PictureBox
        Me.ctxmnuRecentCalls = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuClearRecentCalls = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuRemoveCallFromRecent = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuCopyRecent = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuCopyRecentCallersName = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuCopyRecentCallersNumber = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuCopyRecentCallersNameNumberAndTime = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuCreateCallingRule = New System.Windows.Forms.ToolStripMenuItem
        Me.HangUpOnCallersNameToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.HangUpOnCallersNumberToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripSeparator
        Me.ChangeNameToSomethingElseToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ChangeNUMBERToSomethingElseToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem4 = New System.Windows.Forms.ToolStripSeparator
        Me.LimitHowOftenNAMECanCallToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.LimitHowOftenNUMBERCanCallToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        CType(Me.cmdClose, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgRunning, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmdMenu, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContextMenuStrip1.SuspendLayout()
        CType(Me.picMelneNiaAdvertisement, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picBGRed, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picBGStandard, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        CType(Me.picRecentCallsStandard, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picRecentCallsMouseOver, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgPing, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ctxmnuRecentCalls.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblCallerNameLabel
        '
        Me.lblCallerNameLabel.AutoSize = True
        Me.lblCallerNameLabel.BackColor = System.Drawing.Color.Transparent
        Me.lblCallerNameLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCallerNameLabel.ForeColor = System.Drawing.Color.LightBlue
        Me.lblCallerNameLabel.Location = New System.Drawing.Point(40, 64)
        Me.lblCallerNameLabel.Name = "lblCallerNameLabel"
        Me.lblCallerNameLabel.Size = New System.Drawing.Size(107, 19)
        Me.lblCallerNameLabel.TabIndex = 1
        Me.lblCallerNameLabel.Text = "Caller Name:"
        Me.lblCallerNameLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblCallerNumberLabel
        '
        Me.lblCallerNumberLabel.AutoSize = True
        Me.lblCallerNumberLabel.BackColor = System.Drawing.Color.Transparent
        Me.lblCallerNumberLabel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCallerNumberLabel.ForeColor = System.Drawing.Color.LightBlue
        Me.lblCallerNumberLabel.Location = New System.Drawing.Point(23, 83)
        Me.lblCallerNumberLabel.Name = "lblCallerNumberLabel"
        Me.lblCallerNumberLabel.Size = New System.Drawing.Size(124, 19)
        Me.lblCallerNumberLabel.TabIndex = 2
        Me.lblCallerNumberLabel.Text = "Caller Number:"
        Me.lblCallerNumberLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblCallerName
        '
        Me.lblCallerName.BackColor = System.Drawing.Color.Transparent
        Me.lblCallerName.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCallerName.ForeColor = System.Drawing.Color.LightBlue
        Me.lblCallerName.Location = New System.Drawing.Point(172, 64)
        Me.lblCallerName.Name = "lblCallerName"
        Me.lblCallerName.Size = New System.Drawing.Size(162, 19)
        Me.lblCallerName.TabIndex = 3
        Me.lblCallerName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblCallerNumber
        '
        Me.lblCallerNumber.BackColor = System.Drawing.Color.Transparent
        Me.lblCallerNumber.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCallerNumber.ForeColor = System.Drawing.Color.LightBlue
        Me.lblCallerNumber.Location = New System.Drawing.Point(172, 83)
        Me.lblCallerNumber.Name = "lblCallerNumber"
        Me.lblCallerNumber.Size = New System.Drawing.Size(162, 19)
        Me.lblCallerNumber.TabIndex = 4
        Me.lblCallerNumber.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'SerialPort1
        '
        Me.SerialPort1.BaudRate = 57600
        Me.SerialPort1.PortName = "COM3"
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Green
        Me.ImageList1.Images.SetKeyName(0, "Close_Flat.gif")
        Me.ImageList1.Images.SetKeyName(1, "Close_PoppedUp.gif")
        Me.ImageList1.Images.SetKeyName(2, "Close_Depressed.gif")
        Me.ImageList1.Images.SetKeyName(3, "Menu_Flat.gif")
        Me.ImageList1.Images.SetKeyName(4, "Menu_PoppedUp.gif")
        Me.ImageList1.Images.SetKeyName(5, "Menu_Depressed.gif")
        '
        'cmdClose
        '
        Me.cmdClose.BackColor = System.Drawing.Color.Transparent
        Me.cmdClose.Image = CType(resources.GetObject("cmdClose.Image"), System.Drawing.Image)
        Me.cmdClose.Location = New System.Drawing.Point(323, 6)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(15, 15)
        Me.cmdClose.TabIndex = 6
        Me.cmdClose.TabStop = False
        '
        'lblStatusInfo
        '
        Me.lblStatusInfo.BackColor = System.Drawing.Color.Transparent
        Me.lblStatusInfo.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStatusInfo.ForeColor = System.Drawing.Color.LimeGreen
        Me.lblStatusInfo.Location = New System.Drawing.Point(21, 28)
        Me.lblStatusInfo.Name = "lblStatusInfo"
        Me.lblStatusInfo.Size = New System.Drawing.Size(317, 19)
        Me.lblStatusInfo.TabIndex = 7
        Me.lblStatusInfo.Text = "Incoming Call !"
        Me.lblStatusInfo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'imgRunning
        '
        Me.imgRunning.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.imgRunning.Image = CType(resources.GetObject("imgRunning.Image"), System.Drawing.Image)
        Me.imgRunning.Location = New System.Drawing.Point(21, 28)
        Me.imgRunning.Name = "imgRunning"
        Me.imgRunning.Size = New System.Drawing.Size(15, 15)
        Me.imgRunning.TabIndex = 8
        Me.imgRunning.TabStop = False
        Me.imgRunning.Visible = False
        '
        'cmdMenu
        '
        Me.cmdMenu.BackColor = System.Drawing.Color.Transparent
        Me.cmdMenu.Image = CType(resources.GetObject("cmdMenu.Image"), System.Drawing.Image)
        Me.cmdMenu.Location = New System.Drawing.Point(298, 6)
        Me.cmdMenu.Name = "cmdMenu"
        Me.cmdMenu.Size = New System.Drawing.Size(15, 15)
        Me.cmdMenu.TabIndex = 9
        Me.cmdMenu.TabStop = False
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileMenu, Me.ViewMenu, Me.ToolsMenu, Me.HelpMenu})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(104, 92)
        '
        'FileMenu
        '
        Me.FileMenu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuTest, Me.ToolStripSeparator2, Me.mnuExit})
        Me.FileMenu.Name = "FileMenu"
        Me.FileMenu.Size = New System.Drawing.Size(103, 22)
        Me.FileMenu.Text = "File"
        '
        'mnuTest
        '
        Me.mnuTest.Name = "mnuTest"
        Me.mnuTest.Size = New System.Drawing.Size(106, 22)
        Me.mnuTest.Text = "Demo"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(103, 6)
        '
        'mnuExit
        '
        Me.mnuExit.Name = "mnuExit"
        Me.mnuExit.Size = New System.Drawing.Size(106, 22)
        Me.mnuExit.Text = "E&xit"
        '
        'ViewMenu
        '
        Me.ViewMenu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuViewRecentCalls, Me.mnuViewAllCalls})
        Me.ViewMenu.Name = "ViewMenu"
        Me.ViewMenu.Size = New System.Drawing.Size(103, 22)
        Me.ViewMenu.Text = "View"
        '
        'mnuViewRecentCalls
        '
        Me.mnuViewRecentCalls.Name = "mnuViewRecentCalls"
        Me.mnuViewRecentCalls.Size = New System.Drawing.Size(147, 22)
        Me.mnuViewRecentCalls.Text = "Recent Calls..."
        '
        'mnuViewAllCalls
        '
        Me.mnuViewAllCalls.Name = "mnuViewAllCalls"
        Me.mnuViewAllCalls.Size = New System.Drawing.Size(147, 22)
        Me.mnuViewAllCalls.Text = "Call History..."
        '
        'ToolsMenu
        '
        Me.ToolsMenu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuToolsSettings, Me.ToolStripSeparator3, Me.mnuDND, Me.mnuToolsAutoHangup, Me.mnuToolsNameChange, Me.mnuToolsCallLimitConfig, Me.mnuToolsEmailAlerts})
        Me.ToolsMenu.Name = "ToolsMenu"
        Me.ToolsMenu.Size = New System.Drawing.Size(103, 22)
        Me.ToolsMenu.Text = "Tools"
        '
        'mnuToolsSettings
        '
        Me.mnuToolsSettings.Name = "mnuToolsSettings"
        Me.mnuToolsSettings.Size = New System.Drawing.Size(240, 22)
        Me.mnuToolsSettings.Text = "Application Configuration..."
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(237, 6)
        '
        'mnuDND
        '
        Me.mnuDND.Name = "mnuDND"
        Me.mnuDND.Size = New System.Drawing.Size(240, 22)
        Me.mnuDND.Text = "Do Not Disturb"
        '
        'mnuToolsAutoHangup
        '
        Me.mnuToolsAutoHangup.Name = "mnuToolsAutoHangup"
        Me.mnuToolsAutoHangup.Size = New System.Drawing.Size(240, 22)
        Me.mnuToolsAutoHangup.Text = "Auto Hangup..."
        '
        'mnuToolsNameChange
        '
        Me.mnuToolsNameChange.Name = "mnuToolsNameChange"
        Me.mnuToolsNameChange.Size = New System.Drawing.Size(240, 22)
        Me.mnuToolsNameChange.Text = "Name/Number Modifications..."
        '
        'mnuToolsCallLimitConfig
        '
        Me.mnuToolsCallLimitConfig.Name = "mnuToolsCallLimitConfig"
        Me.mnuToolsCallLimitConfig.Size = New System.Drawing.Size(240, 22)
        Me.mnuToolsCallLimitConfig.Text = "Call Limiting..."
        Me.mnuToolsCallLimitConfig.Visible = False
        '
        'mnuToolsEmailAlerts
        '
        Me.mnuToolsEmailAlerts.Name = "mnuToolsEmailAlerts"
        Me.mnuToolsEmailAlerts.Size = New System.Drawing.Size(240, 22)
        Me.mnuToolsEmailAlerts.Text = "Email Alerts..."
        Me.mnuToolsEmailAlerts.Visible = False
        '
        'HelpMenu
        '
        Me.HelpMenu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuHelpIndex, Me.mnuHelpSearch, Me.ToolStripSeparator1, Me.mnuHelpAbout})
        Me.HelpMenu.Name = "HelpMenu"
        Me.HelpMenu.Size = New System.Drawing.Size(103, 22)
        Me.HelpMenu.Text = "Help"
        '
        'mnuHelpIndex
        '
        Me.mnuHelpIndex.Name = "mnuHelpIndex"
        Me.mnuHelpIndex.Size = New System.Drawing.Size(152, 22)
        Me.mnuHelpIndex.Text = "Index"
        Me.mnuHelpIndex.Visible = False
        '
        'mnuHelpSearch
        '
        Me.mnuHelpSearch.Name = "mnuHelpSearch"
        Me.mnuHelpSearch.Size = New System.Drawing.Size(152, 22)
        Me.mnuHelpSearch.Text = "Search"
        Me.mnuHelpSearch.Visible = False
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(149, 6)
        Me.ToolStripSeparator1.Visible = False
        '
        'mnuHelpAbout
        '
        Me.mnuHelpAbout.Name = "mnuHelpAbout"
        Me.mnuHelpAbout.Size = New System.Drawing.Size(152, 22)
        Me.mnuHelpAbout.Text = "About"
        '
        'lblDND
        '
        Me.lblDND.BackColor = System.Drawing.Color.Transparent
        Me.lblDND.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDND.ForeColor = System.Drawing.Color.Red
        Me.lblDND.Location = New System.Drawing.Point(310, 28)
        Me.lblDND.Name = "lblDND"
        Me.lblDND.Size = New System.Drawing.Size(28, 15)
        Me.lblDND.TabIndex = 10
        Me.lblDND.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'tmrFlashDND
        '
        Me.tmrFlashDND.Interval = 750
        '
        'picMelneNiaAdvertisement
        '
        Me.picMelneNiaAdvertisement.Cursor = System.Windows.Forms.Cursors.Hand
        Me.picMelneNiaAdvertisement.Image = CType(resources.GetObject("picMelneNiaAdvertisement.Image"), System.Drawing.Image)
        Me.picMelneNiaAdvertisement.Location = New System.Drawing.Point(124, 105)
        Me.picMelneNiaAdvertisement.Name = "picMelneNiaAdvertisement"
        Me.picMelneNiaAdvertisement.Size = New System.Drawing.Size(112, 25)
        Me.picMelneNiaAdvertisement.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picMelneNiaAdvertisement.TabIndex = 24
        Me.picMelneNiaAdvertisement.TabStop = False
        Me.ToolTip1.SetToolTip(Me.picMelneNiaAdvertisement, "Visit MelneNia.example")
        '
        'picBGRed
        '
        Me.picBGRed.Image = CType(resources.GetObject("picBGRed.Image"), System.Drawing.Image)
        Me.picBGRed.Location = New System.Drawing.Point(1, 500)
        Me.picBGRed.Name = "picBGRed"
        Me.picBGRed.Size = New System.Drawing.Size(94, 50)
        Me.picBGRed.TabIndex = 11
        Me.picBGRed.TabStop = False
        '
        'picBGStandard
        '
        Me.picBGStandard.Image = CType(resources.GetObject("picBGStandard.Image"), System.Drawing.Image)
        Me.picBGStandard.Location = New System.Drawing.Point(101, 500)
        Me.picBGStandard.Name = "picBGStandard"
        Me.picBGStandard.Size = New System.Drawing.Size(100, 50)
        Me.picBGStandard.TabIndex = 12
        Me.picBGStandard.TabStop = False
        '
        'Panel1
        '
        Me.Panel1.AutoScroll = True
        Me.Panel1.BackColor = System.Drawing.Color.Transparent
        Me.Panel1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.Panel1.Controls.Add(Me.lvwRecentCalls)
        Me.Panel1.Controls.Add(Me.picRecentCalls)
        Me.Panel1.Location = New System.Drawing.Point(13, 137)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(300, 335)
        Me.Panel1.TabIndex = 17
        '
        'lvwRecentCalls
        '
        Me.lvwRecentCalls.BackColor = System.Drawing.Color.Black
        Me.lvwRecentCalls.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lvwRecentCalls.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.chStatus, Me.chName, Me.chNumber})
        Me.lvwRecentCalls.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lvwRecentCalls.ForeColor = System.Drawing.Color.LightBlue
        Me.lvwRecentCalls.FullRowSelect = True
        Me.lvwRecentCalls.HideSelection = False
        Me.lvwRecentCalls.LabelWrap = False
        Me.lvwRecentCalls.Location = New System.Drawing.Point(8, 1)
        Me.lvwRecentCalls.Name = "lvwRecentCalls"
        Me.lvwRecentCalls.Size = New System.Drawing.Size(284, 309)
        Me.lvwRecentCalls.TabIndex = 15
        Me.lvwRecentCalls.UseCompatibleStateImageBehavior = False
        Me.lvwRecentCalls.View = System.Windows.Forms.View.Details
        Me.lvwRecentCalls.Visible = False
        '
        'chStatus
        '
        Me.chStatus.Text = ""
        Me.chStatus.Width = 23
        '
        'chName
        '
        Me.chName.Text = "Name"
        Me.chName.Width = 120
        '
        'chNumber
        '
        Me.chNumber.Text = "Number"
        Me.chNumber.Width = 120
        '
        'picRecentCalls
        '
        Me.picRecentCalls.BackgroundImage = CType(resources.GetObject("picRecentCalls.BackgroundImage"), System.Drawing.Image)
        Me.picRecentCalls.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.picRecentCalls.CausesValidation = False
        Me.picRecentCalls.Location = New System.Drawing.Point(0, -318)
        Me.picRecentCalls.Name = "picRecentCalls"
        Me.picRecentCalls.Size = New System.Drawing.Size(300, 335)
        Me.picRecentCalls.TabIndex = 19
        '
        'picRecentCallsStandard
        '
        Me.picRecentCallsStandard.BackColor = System.Drawing.Color.Transparent
        Me.picRecentCallsStandard.Image = CType(resources.GetObject("picRecentCallsStandard.Image"), System.Drawing.Image)
        Me.picRecentCallsStandard.Location = New System.Drawing.Point(207, 500)
        Me.picRecentCallsStandard.Name = "picRecentCallsStandard"
        Me.picRecentCallsStandard.Size = New System.Drawing.Size(100, 50)
        Me.picRecentCallsStandard.TabIndex = 18
        Me.picRecentCallsStandard.TabStop = False
        '
        'picRecentCallsMouseOver
        '
        Me.picRecentCallsMouseOver.BackColor = System.Drawing.Color.Transparent
        Me.picRecentCallsMouseOver.Image = CType(resources.GetObject("picRecentCallsMouseOver.Image"), System.Drawing.Image)
        Me.picRecentCallsMouseOver.Location = New System.Drawing.Point(313, 500)
        Me.picRecentCallsMouseOver.Name = "picRecentCallsMouseOver"
        Me.picRecentCallsMouseOver.Size = New System.Drawing.Size(100, 50)
        Me.picRecentCallsMouseOver.TabIndex = 19
        Me.picRecentCallsMouseOver.TabStop = False
        '
        'lblNumRecentCalls
        '
        Me.lblNumRecentCalls.BackColor = System.Drawing.Color.Transparent
        Me.lblNumRecentCalls.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblNumRecentCalls.Location = New System.Drawing.Point(22, 114)
        Me.lblNumRecentCalls.Name = "lblNumRecentCalls"
        Me.lblNumRecentCalls.Size = New System.Drawing.Size(100, 17)
        Me.lblNumRecentCalls.TabIndex = 20
        Me.lblNumRecentCalls.Text = "No new calls"
        Me.lblNumRecentCalls.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'lblCurrentDateTime
        '
        Me.lblCurrentDateTime.BackColor = System.Drawing.Color.Transparent
        Me.lblCurrentDateTime.ForeColor = System.Drawing.Color.DarkGray
        Me.lblCurrentDateTime.Location = New System.Drawing.Point(21, 45)
        Me.lblCurrentDateTime.Name = "lblCurrentDateTime"
        Me.lblCurrentDateTime.Size = New System.Drawing.Size(317, 21)
        Me.lblCurrentDateTime.TabIndex = 21
        Me.lblCurrentDateTime.Text = "Jan 25, 2008 4:15pm"
        Me.lblCurrentDateTime.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'tmrCurrentDateTime
        '
        Me.tmrCurrentDateTime.Enabled = True
        Me.tmrCurrentDateTime.Interval = 1000
        '
        'ToolTip2
        '
        Me.ToolTip2.IsBalloon = True
        '
        'tmrCountRemoteConnections
        '
        Me.tmrCountRemoteConnections.Interval = 500
        '
        'lblNumRemoteConnections
        '
        Me.lblNumRemoteConnections.BackColor = System.Drawing.Color.Transparent
        Me.lblNumRemoteConnections.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblNumRemoteConnections.Location = New System.Drawing.Point(213, 114)
        Me.lblNumRemoteConnections.Name = "lblNumRemoteConnections"
        Me.lblNumRemoteConnections.Size = New System.Drawing.Size(125, 17)
        Me.lblNumRemoteConnections.TabIndex = 22
        Me.lblNumRemoteConnections.Text = "0 remote users"
        Me.lblNumRemoteConnections.TextAlign = System.Drawing.ContentAlignment.BottomRight
        '
        'tmrPing
        '
        Me.tmrPing.Interval = 5000
        '
        'imgPing
        '
        Me.imgPing.BackColor = System.Drawing.Color.Transparent
        Me.imgPing.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.imgPing.Image = CType(resources.GetObject("imgPing.Image"), System.Drawing.Image)
        Me.imgPing.Location = New System.Drawing.Point(21, 28)
        Me.imgPing.Name = "imgPing"
        Me.imgPing.Size = New System.Drawing.Size(15, 15)
        Me.imgPing.TabIndex = 23
        Me.imgPing.TabStop = False
        Me.imgPing.Visible = False
        '
        'ctxmnuRecentCalls
        '
        Me.ctxmnuRecentCalls.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuClearRecentCalls, Me.mnuRemoveCallFromRecent, Me.mnuCopyRecent, Me.ToolStripMenuItem1, Me.mnuCreateCallingRule})
        Me.ctxmnuRecentCalls.Name = "ctxmnuRecentCalls"
        Me.ctxmnuRecentCalls.Size = New System.Drawing.Size(170, 98)
        '
        'mnuClearRecentCalls
        '
        Me.mnuClearRecentCalls.Name = "mnuClearRecentCalls"
        Me.mnuClearRecentCalls.Size = New System.Drawing.Size(169, 22)
        Me.mnuClearRecentCalls.Text = "Clear All"
        '
        'mnuRemoveCallFromRecent
        '
        Me.mnuRemoveCallFromRecent.Name = "mnuRemoveCallFromRecent"
        Me.mnuRemoveCallFromRecent.Size = New System.Drawing.Size(169, 22)
        Me.mnuRemoveCallFromRecent.Text = "Remove"
        '
        'mnuCopyRecent
        '
        Me.mnuCopyRecent.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuCopyRecentCallersName, Me.mnuCopyRecentCallersNumber, Me.mnuCopyRecentCallersNameNumberAndTime})
        Me.mnuCopyRecent.Name = "mnuCopyRecent"
        Me.mnuCopyRecent.Size = New System.Drawing.Size(169, 22)
        Me.mnuCopyRecent.Text = "Copy"
        '
        'mnuCopyRecentCallersName
        '
        Me.mnuCopyRecentCallersName.Name = "mnuCopyRecentCallersName"
        Me.mnuCopyRecentCallersName.Size = New System.Drawing.Size(264, 22)
        Me.mnuCopyRecentCallersName.Text = "Caller name"
        '
        'mnuCopyRecentCallersNumber
        '
        Me.mnuCopyRecentCallersNumber.Name = "mnuCopyRecentCallersNumber"
        Me.mnuCopyRecentCallersNumber.Size = New System.Drawing.Size(264, 22)
        Me.mnuCopyRecentCallersNumber.Text = "Caller number"
        '
        'mnuCopyRecentCallersNameNumberAndTime
        '
        Me.mnuCopyRecentCallersNameNumberAndTime.Name = "mnuCopyRecentCallersNameNumberAndTime"
        Me.mnuCopyRecentCallersNameNumberAndTime.Size = New System.Drawing.Size(264, 22)
        Me.mnuCopyRecentCallersNameNumberAndTime.Text = "Caller's name, number and call time"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(166, 6)
        '
        'mnuCreateCallingRule
        '
        Me.mnuCreateCallingRule.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.HangUpOnCallersNameToolStripMenuItem, Me.HangUpOnCallersNumberToolStripMenuItem, Me.ToolStripMenuItem3, Me.ChangeNameToSomethingElseToolStripMenuItem, Me.ChangeNUMBERToSomethingElseToolStripMenuItem, Me.ToolStripMenuItem4, Me.LimitHowOftenNAMECanCallToolStripMenuItem, Me.LimitHowOftenNUMBERCanCallToolStripMenuItem})
        Me.mnuCreateCallingRule.Name = "mnuCreateCallingRule"
        Me.mnuCreateCallingRule.Size = New System.Drawing.Size(169, 22)
        Me.mnuCreateCallingRule.Text = "Create calling rule"
        '
        'HangUpOnCallersNameToolStripMenuItem
        '
        Me.HangUpOnCallersNameToolStripMenuItem.Name = "HangUpOnCallersNameToolStripMenuItem"
        Me.HangUpOnCallersNameToolStripMenuItem.Size = New System.Drawing.Size(263, 22)
        Me.HangUpOnCallersNameToolStripMenuItem.Text = "Hang up on Callers Name"
        '
        'HangUpOnCallersNumberToolStripMenuItem
        '
        Me.HangUpOnCallersNumberToolStripMenuItem.Name = "HangUpOnCallersNumberToolStripMenuItem"
        Me.HangUpOnCallersNumberToolStripMenuItem.Size = New System.Drawing.Size(263, 22)
        Me.HangUpOnCallersNumberToolStripMenuItem.Text = "Hang up on Callers Number"
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(260, 6)
        '
        'ChangeNameToSomethingElseToolStripMenuItem
        '
        Me.ChangeNameToSomethingElseToolStripMenuItem.Name = "ChangeNameToSomethingElseToolStripMenuItem"
        Me.ChangeNameToSomethingElseToolStripMenuItem.Size = New System.Drawing.Size(263, 22)
        Me.ChangeNameToSomethingElseToolStripMenuItem.Text = "Change Name to something else"
        '
        'ChangeNUMBERToSomethingElseToolStripMenuItem
        '
        Me.ChangeNUMBERToSomethingElseToolStripMenuItem.Name = "ChangeNUMBERToSomethingElseToolStripMenuItem"
        Me.ChangeNUMBERToSomethingElseToolStripMenuItem.Size = New System.Drawing.Size(263, 22)
        Me.ChangeNUMBERToSomethingElseToolStripMenuItem.Text = "Change NUMBER to something else"
        '
        'ToolStripMenuItem4
        '
        Me.ToolStripMenuItem4.Name = "ToolStripMenuItem4"
        Me.ToolStripMenuItem4.Size = New System.Drawing.Size(260, 6)
        Me.ToolStripMenuItem4.Visible = False
        '
        'LimitHowOftenNAMECanCallToolStripMenuItem
        '
        Me.LimitHowOftenNAMECanCallToolStripMenuItem.Name = "LimitHowOftenNAMECanCallToolStripMenuItem"
        Me.LimitHowOftenNAMECanCallToolStripMenuItem.Size = New System.Drawing.Size(263, 22)
        Me.LimitHowOftenNAMECanCallToolStripMenuItem.Text = "Limit how often NAME can call"
        Me.LimitHowOftenNAMECanCallToolStripMenuItem.Visible = False
        '
        'LimitHowOftenNUMBERCanCallToolStripMenuItem
        '
        Me.LimitHowOftenNUMBERCanCallToolStripMenuItem.Name = "LimitHowOftenNUMBERCanCallToolStripMenuItem"
        Me.LimitHowOftenNUMBERCanCallToolStripMenuItem.Size = New System.Drawing.Size(263, 22)
        Me.LimitHowOftenNUMBERCanCallToolStripMenuItem.Text = "Limit how often NUMBER can call"
        Me.LimitHowOftenNUMBERCanCallToolStripMenuItem.Visible = False
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Fuchsia
        Me.BackgroundImage = CType(resources.GetObject("$this.BackgroundImage"), System.Drawing.Image)
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.ClientSize = New System.Drawing.Size(346, 154)
        Me.Controls.Add(Me.picMelneNiaAdvertisement)
        Me.Controls.Add(Me.imgRunning)
        Me.Controls.Add(Me.imgPing)
        Me.Controls.Add(Me.lblNumRemoteConnections)
        Me.Controls.Add(Me.lblDND)
        Me.Controls.Add(Me.lblStatusInfo)
        Me.Controls.Add(Me.lblCallerNumber)
        Me.Controls.Add(Me.lblCallerName)
        Me.Controls.Add(Me.lblCallerNumberLabel)
        Me.Controls.Add(Me.lblCallerNameLabel)
        Me.Controls.Add(Me.lblCurrentDateTime)
        Me.Controls.Add(Me.lblNumRecentCalls)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.cmdMenu)
        Me.Controls.Add(Me.picBGRed)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.picBGStandard)
        Me.Controls.Add(Me.picRecentCallsStandard)
        Me.Controls.Add(Me.picRecentCallsMouseOver)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmMain"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "PelleRa"
        Me.TopMost = True
        Me.TransparencyKey = System.Drawing.Color.Fuchsia
        CType(Me.cmdClose, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgRunning, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmdMenu, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextMenuStrip1.ResumeLayout(False)
        CType(Me.picMelneNiaAdvertisement, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picBGRed, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picBGStandard, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        CType(Me.picRecentCallsStandard, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picRecentCallsMouseOver, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgPing, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ctxmnuRecentCalls.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
