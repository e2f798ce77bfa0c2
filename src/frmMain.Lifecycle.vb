Imports System.Data.OleDb
Imports System.IO.Ports
Imports System.Net
Imports System.Threading
Imports System.Net.Sockets
Imports System.Media

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region " Declarations "


    ' These are used to keep track of if the user shuts down the computer.  When
    ' the computer is shutting down, we don't want to hangup on calls that we are
    ' supposed to.
#End Region
    Private Sub frmMain_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Click
        ' Perform these functions if the mouse is clicked on the row
        ' This is used to baypass when someone prematurely moves to the next screen
        ' before the timer fires to autohide this toolbar.
        Dim X As Integer = Me.PointToClient(Cursor.Position).X

        If X < 16 Then ShowStatus()
    End Sub

    Private Sub frmMain_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Clean up all resources, since objects might be preserved in memory.

        Try
            ' Remove subscription to the session ending event.
            RemoveHandler Microsoft.Win32.SystemEvents.SessionEnding, AddressOf SessionEnding
        Catch ex As Exception
        End Try

        ' Each step has its own Try, so a dataset that is still Nothing (settings never loaded)
        ' does not stop the ones after it from being released.
        Try
            dsAutoCorrect.Dispose()
        Catch ex As Exception
        End Try
        Try
            dsAutoCorrect = Nothing
        Catch ex As Exception
        End Try
        Try
            dsAutoHangup.Dispose()
        Catch ex As Exception
        End Try
        Try
            dsAutoHangup = Nothing
        Catch ex As Exception
        End Try
        Try
            dsRecentCalls.Dispose()
        Catch ex As Exception
        End Try
        Try
            dsRecentCalls = Nothing
        Catch ex As Exception
        End Try
        Try
            dsHistoryCalls.Dispose()
        Catch ex As Exception
        End Try
        Try
            dsHistoryCalls = Nothing
        Catch ex As Exception
        End Try


        Application.Exit()
        Try
            Me.Dispose()
        Catch ex As Exception
        End Try
        Try
            Me.Finalize()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub frmMain_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Arguments to TickCount are 1000 for seconds, 60000 for minutes.
        Dim ShutdownTime As Integer = 0

        ' During logoff or system shutdown there is no prompt and none of the steps below run, so
        ' the close is never held up.
        If Not WindowsIsShuttingDown Then
            If MsgBox("Are you sure you want to exit " & Application.ProductName & "?", _
                      vbQuestion + vbYesNo) = vbYes Then
                ' Prevent the embedded transparent browser from continuously rerequesting its url.
                AppIsShuttingDown = True

                ' Since most of these calls are on a different thread, set this to false before they 
                ' get a chance to execute again.
                tmrPing.Enabled = False

                ' If we are logging on as a clien, our status doesn't matter.
                If Not gActingAsClient Then
                    SendDataToClients("STATUS_EXIT")
                    ShutdownTime = System.Environment.TickCount
                    ' Pump window messages for 5 seconds (5 * 1000 ms) so the STATUS_EXIT notice
                    ' and other queued work can go out to clients before End stops the process.
                    Do While System.Environment.TickCount < ShutdownTime + (5 * 1000)
                        System.Windows.Forms.Application.DoEvents()
                    Loop
                End If

                Try
                    ' HostRequest may never have been created; the empty Catch covers that case as
                    ' well as an abort that fails.
                    HostRequest.Abort()
                Catch ex As Exception
                End Try

                Try
                    SerialPort1.Close()
                Catch ex As Exception
                End Try

                End
            Else
                ' Answering No cancels the close, so the monitor keeps running.
                e.Cancel = True
            End If
        End If
    End Sub

    Private Sub SessionEnding(ByVal sender As Object, ByVal e As Microsoft.Win32.SessionEndingEventArgs)
        Select Case e.Reason
            ' Logoff and SystemShutdown both set the flag that FormClosing checks to skip the exit
            ' prompt.
            Case Microsoft.Win32.SessionEndReasons.Logoff : WindowsIsShuttingDown = True
            Case Microsoft.Win32.SessionEndReasons.SystemShutdown : WindowsIsShuttingDown = True
        End Select
    End Sub

    Private Sub frmMain_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim ipLocal As System.Net.IPEndPoint
        Dim ipLocalAddress As System.Net.IPAddress
        Dim rkApp As Microsoft.Win32.RegistryKey
        Dim YPos As Integer = 40
        Dim SettingsAreCorrect As Boolean

        Dim About As PelleRa.About = Nothing
        About = New About()
        About.FormBorderStyle = Windows.Forms.FormBorderStyle.None
        About.cmdClose.Visible = False
        About.ShowDialog(Me)
        About.Dispose()
        About = Nothing

        ' Track when Windows is shutting down.
        Try
            AddHandler Microsoft.Win32.SystemEvents.SessionEnding, AddressOf SessionEnding
        Catch ex As Exception
        End Try

        ' The listener binds to the first address returned, on port 1743; remote viewers must
        ' connect to that port.
        ipLocalAddress = System.Net.Dns.Resolve(System.Net.IPAddress.Any.ToString).AddressList(0)
        ipLocal = New IPEndPoint(ipLocalAddress, 1743)

        ' Keep the window off-screen while its height and position are worked out.
        Me.Left = -1000
        gApplicationStartTime = Now.ToString("M/dd/yyyy h:mm tt")

        Control.CheckForIllegalCrossThreadCalls = False

        ' Retrieve the most recent Y coordinate for the window.
        Try
            rkApp = Microsoft.Win32.Registry.ClassesRoot.CreateSubKey("Elsalix Software")
            rkApp = rkApp.CreateSubKey("Settings")
            ' Falls back to 40 when no position has been saved yet.
            YPos = CInt(rkApp.GetValue("YPosition", 40))
            rkApp.Close()
            rkApp = Nothing
        Catch ex As Exception
        End Try

        ' Just incase, make sure the window appears on the screen.
        If YPos + Me.Height > System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height Then
            ' Pull the window up so its bottom edge stays on screen. With a 1080-pixel screen, a
            ' 300-pixel form and a saved Y of 900, Y becomes 780. Only the bottom edge is checked.
            YPos = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height - Me.Height
        End If

        Me.Top = YPos
        Me.Visible = True

        Try
            Call SaveLastPosition()
        Catch ex As Exception
        End Try

        ' Leave only a 9-pixel strip at the right edge. On a 1920-pixel-wide screen, Left becomes
        ' 1911.
        Me.Left = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Right - 9

        lblCurrentDateTime.Text = Format(Now, "MMM dd, yyyy h:mm tt")

        ' Loop while the user chooses to configure the settings.
        Do
            ' Load the configured settings.
            SettingsAreCorrect = LoadConfiguredSettings()

            ' The loop ends on one of three things: settings load, the user declines to configure,
            ' or the settings dialog is canceled.
            If Not SettingsAreCorrect Then
                ' Loop only if the user chooses to configure their settings.
                If MsgBox("There was a problem while reading the " & Application.ProductName & " configuration - it is either incomplete or contains errors." & vbCrLf & vbCrLf & "Would you like to configure your settings now?", vbYesNo + vbQuestion) = vbYes Then
                    Settings.ShowDialog()
                    If Settings.Canceled = True Then
                        ' We just want to get rid of the object
                        Settings.Dispose()
                        Exit Do
                    End If
                    Settings.Dispose()
                Else
                    Exit Do
                End If
            Else
                Exit Do
            End If
        Loop

        ' When settings never load, no datasets, listener or call monitoring are set up, but the
        ' timers below are still enabled.
        If SettingsAreCorrect Then
            ' A client only views calls from the host, so menu items that change local call
            ' handling are turned off.
            If gActingAsClient Then
                mnuTest.Enabled = False
                mnuDND.Enabled = False
                mnuToolsAutoHangup.Enabled = False
                mnuToolsNameChange.Enabled = False
                mnuToolsCallLimitConfig.Enabled = False
                mnuToolsEmailAlerts.Enabled = False
            Else
                mnuTest.Enabled = True
                mnuDND.Enabled = True
                mnuToolsAutoHangup.Enabled = True
                mnuToolsNameChange.Enabled = True
                mnuToolsCallLimitConfig.Enabled = True
                mnuToolsEmailAlerts.Enabled = True
            End If

            Call SetupToolTips()

            ' The datasets must exist before the listener accepts viewers and before monitoring
            ' starts.
            dsRecentCalls = New DataSet("Recent Calls")
            dsHistoryCalls = New DataSet("History Calls")
            dsAutoCorrect = New DataSet("Auto Call Corrections")
            dsAutoHangup = New DataSet("Auto Call Disconnects")

            InitializeRecentCalls()
            InitializeHistoryCalls()
            InitializeAutoCorrect()
            InitializeAutoHangup()

            ' Allow other computers to connect with this computer on the X-12 port.
            Try
                If gAllowRemoteConnections Then
                    sckListener = New System.Net.Sockets.Socket(System.Net.Sockets.AddressFamily.InterNetwork, System.Net.Sockets.SocketType.Stream, System.Net.Sockets.ProtocolType.Tcp)

                    If sckListener IsNot Nothing Then
                        sckListener.Bind(ipLocal)
                        ' Up to 4 connection requests can wait in the queue. BeginAccept passes
                        ' the listener as its state so the callback can reach it.
                        sckListener.Listen(4)
                        ' Listen for other computers wanting to connect to this computer.
                        sckListener.BeginAccept(New AsyncCallback(AddressOf sckListener_ConnectRequest), sckListener)
                    End If
                End If
            Catch ex As Exception
            End Try

            ' Caller-ID records are read from the serial port on this thread for as long as the
            ' program runs, across every close and reopen of the port.
            Dim tPollSerialPort As New Thread(AddressOf PollSerialPort)
            tPollSerialPort.IsBackground = True
            tPollSerialPort.Start()

            Call DoWaitForCalls()
        End If

        DoneLoading = True
        tmrCountRemoteConnections.Enabled = True
        tmrPing.Enabled = True
    End Sub

    Private Sub ThreadedConnectToHost()
        ConnectToHost(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' The argument must be "user" &amp; Chr(0) &amp; "password". Anything that does not split into
    ''' exactly two parts, such as a password that holds Chr(0), is dropped and no connection is
    ''' tried.
    ''' </summary>
    Private Sub ThreadedConnectToHostWithArgs(ByVal UsernameAndPassword)
        Dim Username As String = ""
        Dim Pword As String = ""
        Dim Temp() As String

        Temp = UsernameAndPassword.ToString().Split(Chr(0))
        If Temp IsNot Nothing Then
            If Temp.Length = 2 Then
                Username = Temp(0)
                Pword = Temp(1)
                ConnectToHost(Username, Pword)
            End If
        End If
    End Sub


    Private Sub DoWaitForCalls()
        Dim ErrorMessage As String
        Dim DontHideStatus As Boolean = False
        Dim WebClientThread As Thread

        Do
            ' The order of these is important.
            lblStatusInfo.Text = "Initializing"
            lblStatusInfo.ForeColor = Color.LimeGreen

            If Not gActingAsClient Then
                If Not WaitForCalls(SerialPort1, ErrorMessage) Then
                    lblStatusInfo.Text = "Not Monitoring Calls - Error"
                    lblStatusInfo.ForeColor = Color.Red
                    imgRunning.Visible = False

                    ShowStatus()
                    Me.Visible = True

                    ' With no error text there is nothing to ask the user, so the status stays on
                    ' the error and the routine returns.
                    If ErrorMessage Is Nothing OrElse ErrorMessage = "" Then Exit Sub

                    ' We need to get their configuration settings.
                    If MsgBox("The following problem occured while trying to monitor calls:" & vbCrLf & vbCrLf & ErrorMessage & vbCrLf & vbCrLf & "Would you like to change the configuration settings now?", vbQuestion + vbYesNo) <> vbYes Then Exit Do

                    ' Stop monitoring before the settings dialog opens, so the serial port is free
                    ' to be reconfigured.
                    DoStopWaitForCalls("Not Monitoring Calls - Configuring")

                    Settings.ShowDialog()
                    If Settings.Canceled Then
                        Settings.Dispose()
                        Exit Do
                    End If

                    Settings.Dispose()
                Else
                    lblStatusInfo.Text = "Monitoring calls"
                    lblStatusInfo.ForeColor = Color.LimeGreen
                    imgRunning.Visible = True
                    If DontHideStatus Then
                        Call DelayHideStatus()
                    End If

                    Exit Sub
                End If

                ' Set after a failed pass, so a later successful retry calls DelayHideStatus.
                DontHideStatus = True
            Else
                ' Set before the thread starts so ConnectToHost sees the first-connect state.
                WebClientFirstTimeConnect = True
                ' Connecting runs on its own thread so Load is not blocked while the host is
                ' reached.
                WebClientThread = New Thread(AddressOf ThreadedConnectToHost)
                WebClientThread.Start()
                WebClientThread = Nothing
                imgRunning.Visible = False
                lblStatusInfo.ForeColor = Color.LimeGreen
                Exit Sub
            End If
        Loop

        ' Reached only when the user declines or cancels configuration after a monitoring error.
        Call DelayHideStatus()
    End Sub

    Private Sub DoStopWaitForCalls(ByVal StatusText As String)
        Try
            SerialPort1.Close()
        Catch ex As Exception
        End Try
        Try
            ' A client's request to the host ends here, so that DoWaitForCalls does not leave it
            ' reading beside the new one. HostRequest may never have been created.
            HostRequest.Abort()
        Catch ex As Exception
        End Try
        ' A red status lets a click on it start monitoring again.
        lblStatusInfo.Text = StatusText
        lblStatusInfo.ForeColor = Color.Red
        imgRunning.Visible = False
    End Sub

#Region " WindowForm Controls "

    Private Sub ShowStatus()
        ' Worker threads hand this to the window's own thread.
        If MyBase.InvokeRequired Then
            Me.Invoke(New MethodInvoker(AddressOf ShowStatus))
            Exit Sub
        End If
        ' The whole window comes on screen against the right edge.
        IsLegitShowHide = True
        Me.Left = Screen.PrimaryScreen.Bounds.Right - Me.Width
        IsLegitShowHide = False
    End Sub

    Private Sub HideStatus()
        ' Worker threads hand this to the window's own thread.
        If MyBase.InvokeRequired Then
            Me.Invoke(New MethodInvoker(AddressOf HideStatus))
            Exit Sub
        End If
        ' Only the 9-pixel strip that Load leaves stays on screen.
        IsLegitShowHide = True
        Me.Left = Screen.PrimaryScreen.Bounds.Right - 9
        IsLegitShowHide = False
    End Sub

    Private Sub DelayHideStatus()
        ' One waiting thread at a time, so calls made while it waits do not pile up.
        If InDelayHideStatusFunction Then Exit Sub
        InDelayHideStatusFunction = True
        Dim tDelayHideStatus As New Thread(AddressOf DelayHideStatusActual)
        tDelayHideStatus.IsBackground = True
        tDelayHideStatus.Start()
    End Sub

    Private Sub DelayHideStatusActual()
        Dim IdleTime As Integer = 0
        ' The window hides once it has been left alone for three seconds: the mouse away from it,
        ' its menu closed and no dialog of the program open.
        Do While IdleTime < 3000
            Thread.Sleep(250)
            If Me.Bounds.Contains(Cursor.Position) OrElse ContextMenuStrip1.Visible OrElse Application.OpenForms.Count > 1 Then
                IdleTime = 0
            Else
                IdleTime += 250
            End If
        Loop
        HideStatus()
        InDelayHideStatusFunction = False
    End Sub

    Private Sub frmMain_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseEnter
        If Not IgnoreMeMouseInOutEvents Then ShowStatus()
    End Sub

    Private Sub frmMain_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseLeave
        If Not IgnoreMeMouseInOutEvents Then DelayHideStatus()
    End Sub

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click, mnuExit.Click
        ' FormClosing asks first and tells the viewers that this host exits.
        Me.Close()
    End Sub

    Private Sub cmdClose_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdClose.MouseLeave
        cmdClose.Image = ImageList1.Images("Close_Flat.gif")
    End Sub

    Private Sub cmdClose_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdClose.MouseUp
        cmdClose.Image = ImageList1.Images("Close_PoppedUp.gif")
    End Sub

    Private Sub cmdMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdMenu.Click
        ContextMenuStrip1.Show(cmdMenu, 0, cmdMenu.Height)
    End Sub

    Private Sub cmdMenu_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdMenu.MouseLeave
        cmdMenu.Image = ImageList1.Images("Menu_Flat.gif")
    End Sub

    Private Sub cmdMenu_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdMenu.MouseUp
        cmdMenu.Image = ImageList1.Images("Menu_PoppedUp.gif")
    End Sub

    Private Sub mnuHelpAbout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHelpAbout.Click
        Dim About As New About()
        About.ShowDialog(Me)
        About.Dispose()
    End Sub

    Private Sub mnuHelpIndex_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHelpIndex.Click
        Help.ShowHelpIndex(Me, "http://www.product-site.example")
    End Sub

    Private Sub mnuHelpSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHelpSearch.Click
        Help.ShowHelp(Me, "http://www.product-site.example", HelpNavigator.Find, "")
    End Sub

    Private Sub mnuTest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTest.Click
        ' A sample record takes the path of one from the modem, on its own thread.
        Dim tDemoCall As New Thread(AddressOf ProcessCallerIDData)
        tDemoCall.Start("DATE=" & Format(Now, "MMdd") & vbCrLf & "TIME=" & Format(Now, "HHmm") & vbCrLf & "NMBR=5551234567" & vbCrLf & "NAME=DEMO CALLER")
    End Sub

    Private Sub mnuToolsSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuToolsSettings.Click
        DoStopWaitForCalls("Not Monitoring Calls - Configuring")
        Settings.ShowDialog()
        ' Saved settings are read again so that monitoring restarts with them.
        If Not Settings.Canceled Then LoadConfiguredSettings()
        Settings.Dispose()
        DoWaitForCalls()
    End Sub

    Private Sub mnuViewAllCalls_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuViewAllCalls.Click
        ' A plain read-only grid over the call log that CallHistory.xml holds.
        Dim frmCallHistory As New Form
        Dim dgvCallHistory As New DataGridView
        dgvCallHistory.Dock = DockStyle.Fill
        dgvCallHistory.ReadOnly = True
        dgvCallHistory.AllowUserToAddRows = False
        dgvCallHistory.AllowUserToDeleteRows = False
        dgvCallHistory.DataSource = dsHistoryCalls.Tables(0)
        frmCallHistory.Text = "Call History"
        frmCallHistory.Size = New Size(700, 400)
        frmCallHistory.StartPosition = FormStartPosition.CenterScreen
        frmCallHistory.Controls.Add(dgvCallHistory)
        frmCallHistory.ShowDialog(Me)
        frmCallHistory.Dispose()
    End Sub

#End Region

End Class
