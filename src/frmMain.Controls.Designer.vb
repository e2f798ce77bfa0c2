Partial Class frmMain
    Inherits System.Windows.Forms.Form

    Friend WithEvents lblCallerNameLabel As System.Windows.Forms.Label
    Friend WithEvents lblCallerNumberLabel As System.Windows.Forms.Label
    Friend WithEvents lblCallerName As System.Windows.Forms.Label
    Friend WithEvents lblCallerNumber As System.Windows.Forms.Label
    Friend WithEvents SerialPort1 As System.IO.Ports.SerialPort
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents cmdClose As System.Windows.Forms.PictureBox
    Friend WithEvents lblStatusInfo As System.Windows.Forms.Label
    Friend WithEvents imgRunning As System.Windows.Forms.PictureBox
    Friend WithEvents cmdMenu As System.Windows.Forms.PictureBox
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents FileMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuExit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ViewMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuViewRecentCalls As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuViewAllCalls As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolsMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HelpMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuToolsAutoHangup As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuToolsNameChange As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuToolsEmailAlerts As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelpIndex As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelpSearch As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuHelpAbout As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTest As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuToolsSettings As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuToolsCallLimitConfig As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDND As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lblDND As System.Windows.Forms.Label
    Friend WithEvents tmrFlashDND As System.Windows.Forms.Timer
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents picBGRed As System.Windows.Forms.PictureBox
    Friend WithEvents picBGStandard As System.Windows.Forms.PictureBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents lvwRecentCalls As System.Windows.Forms.ListView
    Friend WithEvents chStatus As System.Windows.Forms.ColumnHeader
    Friend WithEvents chName As System.Windows.Forms.ColumnHeader
    Friend WithEvents chNumber As System.Windows.Forms.ColumnHeader
    Friend WithEvents picRecentCallsStandard As System.Windows.Forms.PictureBox
    Friend WithEvents picRecentCallsMouseOver As System.Windows.Forms.PictureBox
    Friend WithEvents lblNumRecentCalls As System.Windows.Forms.Label
    Friend WithEvents lblCurrentDateTime As System.Windows.Forms.Label
    Friend WithEvents tmrCurrentDateTime As System.Windows.Forms.Timer
    Friend WithEvents picRecentCalls As System.Windows.Forms.Panel
    Friend WithEvents ToolTip2 As System.Windows.Forms.ToolTip
    Friend WithEvents tmrCountRemoteConnections As System.Windows.Forms.Timer
    Friend WithEvents lblNumRemoteConnections As System.Windows.Forms.Label
    Friend WithEvents tmrPing As System.Windows.Forms.Timer
    Friend WithEvents imgPing As System.Windows.Forms.PictureBox

End Class
