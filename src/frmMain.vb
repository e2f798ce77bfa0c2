' Windows Forms main window that declares a recent-calls context menu with copy, remove and
' rule-creating items, two picture boxes, and private state: status flags, a serial data string,
' an HTTP request, a listening socket with an array of per-client StateObject entries, and two
' client user name and password pairs. Dispose releases the component container before the base
' form.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Container for non-control components; it is only disposed when it is not Nothing.
    ''' </summary>
    Private components As System.ComponentModel.IContainer

    Friend WithEvents ctxmnuRecentCalls As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuClearRecentCalls As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCopyRecent As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuRemoveCallFromRecent As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCopyRecentCallersName As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCopyRecentCallersNumber As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCopyRecentCallersNameNumberAndTime As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCreateCallingRule As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HangUpOnCallersNameToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HangUpOnCallersNumberToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ChangeNameToSomethingElseToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ChangeNUMBERToSomethingElseToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents LimitHowOftenNAMECanCallToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LimitHowOftenNUMBERCanCallToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents picLandscapeBillingAdvertisement As System.Windows.Forms.PictureBox
    Friend WithEvents picMelneNiaAdvertisement As System.Windows.Forms.PictureBox

    Private DoneLoading As Boolean

    Private WindowsIsShuttingDown As Boolean = False

    Private SerialData As String
    Private InDelayHideStatusFunction As Boolean
    Private IgnoreMeMouseInOutEvents As Boolean = False

    Dim HostRequest As System.Net.HttpWebRequest

    Private sckListener As System.Net.Sockets.Socket

    ''' <summary>
    ''' Holds one StateObject for each client socket; the array starts as Nothing until it is sized.
    ''' </summary>
    Private arryClientSockets() As StateObject

    Private IsLegitShowHide As Boolean
    Private IsMovingWindow As Boolean

    Private WebClientFirstTimeConnect As Boolean = False
    Private LastMouseDownY As Integer = 0

    Private LastAttemptedClientUserName As String
    Private LastAttemptedClientPassword As String

    Private LastValidClientUserName As String
    Private LastValidClientPassword As String

    ''' <summary>
    ''' InitializeComponent must run first, because every WithEvents control field is Nothing until
    ''' it is assigned there.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' A disposing value of False means the call comes from the finalizer, so managed
            ' objects such as the container are left alone.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Because this is in Finally, the base form is still disposed if components.Dispose
            ' throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
