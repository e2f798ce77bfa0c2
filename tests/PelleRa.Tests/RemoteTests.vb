Imports System.Net.Sockets

''' <summary>Remote viewing: the host's listener on port 1743 and the viewer's side of it.</summary>
Public Class RemoteTests

    ''' <summary>Speaks to the host as ConnectToHost does, and returns what the host answers.</summary>
    Private Function Connect(ByVal Body As String, ByRef Viewer As TcpClient) As NetworkStream
        ' Connects to the host's listener on port 1743 and runs other PelleRa windows as viewers.
        ' It checks that calls the modem reports reach viewers and that wrong or missing
        ' credentials end the connection after STATUS_CREDENTIALS_REQUIRED. It also checks that a
        ' viewer whose host-side socket is closed connects again. Connect writes a POST whose body
        ' follows a blank line, the form ServerSocket_Receive takes apart, and ReadUntil collects
        ' the reply. Tests watch a viewer from both ends: its own CallHistory.xml and, through
        ' HostSideSockets, the host's arryClientSockets.
        Viewer = New TcpClient("localhost", 1743)
        ' Content-Length counts characters, which here equals bytes because the request is encoded
        ' as ASCII.
        Dim Request() As Byte = System.Text.Encoding.ASCII.GetBytes("POST / HTTP/1.1" & vbCrLf & "Content-Length: " & Body.Length & vbCrLf & vbCrLf & Body)
        Viewer.GetStream().Write(Request, 0, Request.Length)
        ' With the 40-second ReadTimeout, a host that never answers makes Read throw an
        ' IOException, so the test fails instead of hanging.
        Viewer.GetStream().ReadTimeout = 40000
        Return Viewer.GetStream()
    End Function

    Private Function ReadUntil(ByVal Stream As NetworkStream, ByVal Text As String) As String
        Dim Received As String = ""
        Dim Buffer(4095) As Byte
        Dim Count As Integer
        ' The loop stops at the awaited text or when Read returns 0 because the host closed the
        ' connection, so text that never comes means reading until that close.
        Do Until Received.Contains(Text)
            Count = Stream.Read(Buffer, 0, Buffer.Length)
            If Count = 0 Then Exit Do
            Received &= System.Text.Encoding.ASCII.GetString(Buffer, 0, Count)
        Loop
        Return Received
    End Function

    ''' <summary>Starts PelleRa as a client of the host in a new folder of its own.</summary>
    Private Function StartViewer(ByRef ViewerFolder As String) As Process
        ViewerFolder = NewFolder()
        SaveSettings(Sub(s)
                         s.chkActAsClient.Checked = True
                         s.txtRemoteHost.Text = "localhost"
                     End Sub)
        ' After SaveSettings wrote the viewer's Configuration.xml, UseHost moves the current
        ' folder back to the host folder and reloads the host's globals.
        UseHost()
        ' The viewer runs under mono as its own process, with ViewerFolder as its working folder.
        Return Process.Start(New ProcessStartInfo("mono", Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "PelleRa.exe")) With {.WorkingDirectory = ViewerFolder, .UseShellExecute = False})
    End Function

    <Fact>
    Public Sub ViewerWithoutCredentialsLogsTheHostsCalls()
        Dim f As frmMain = UseHost()
        Dim ViewerFolder As String = ""
        Dim Viewer As Process = StartViewer(ViewerFolder)
        Try
            ' The label shows that the host accepted the viewer's connection before any call is
            ' sent.
            WaitFor(Function() f.lblNumRemoteConnections.Text = "1 remote user")
            SendToHost(CallerRecord("REMOTE CALLER", "5551230006"))

            ' The viewer logs into its own folder, so this file shows what the viewer received,
            ' not what the host logged.
            WaitFor(Function() LoggedCalls(Path.Combine(ViewerFolder, "CallHistory.xml"), "REMOTE CALLER").Length = 1)
            Assert.Equal("(555) 123-0006", LoggedCalls(Path.Combine(ViewerFolder, "CallHistory.xml"), "REMOTE CALLER")(0)("CallerPhoneNumber"))
        Finally
            Viewer.Kill()
        End Try
    End Sub

    <Fact>
    Public Sub ViewerThatSavesItsSettingsLogsTheNextCallOnce()
        Dim f As frmMain = UseHost()
        NewFolder()
        SaveSettings(Sub(s)
                         s.chkActAsClient.Checked = True
                         s.txtRemoteHost.Text = "localhost"
                     End Sub)
        ' The viewer runs in this process beside the host, on the host's window thread, so both
        ' log into the same DataSet and Mono has one thread with windows.
        Dim Viewer As frmMain = Nothing
        f.Invoke(New MethodInvoker(Sub()
                                       Viewer = New frmMain
                                       Viewer.Show()
                                   End Sub))
        Try
            ' The viewer must be monitoring before Settings opens, and the second wait below
            ' requires the same status again after OK saves the settings.
            WaitFor(Function() Viewer.lblStatusInfo.Text = "Monitoring remote calls")
            Viewer.BeginInvoke(New MethodInvoker(Sub() CallPrivate(Viewer, "mnuToolsSettings_Click", Viewer, EventArgs.Empty)))
            Dim s As Settings = OpenForm(Of Settings)()
            s.Invoke(New MethodInvoker(AddressOf s.cmdOK.PerformClick))
            WaitFor(Function() Viewer.lblStatusInfo.Text = "Monitoring remote calls")
            SendToHost(CallerRecord("SAVED VIEWER", "5551230008"))

            ' Host and viewer log into the same dsHistoryCalls, so exactly two rows are expected,
            ' and the two-second sleep gives a duplicate time to appear.
            WaitFor(Function() dsHistoryCalls.Tables(0).Select("CallerName = 'SAVED VIEWER'").Length >= 2)
            Thread.Sleep(2000)
            Assert.Equal(2, dsHistoryCalls.Tables(0).Select("CallerName = 'SAVED VIEWER'").Length)
        Finally
            Viewer.Invoke(New MethodInvoker(Sub() CallPrivate(Viewer, "DoStopWaitForCalls", "")))
            Viewer.Invoke(New MethodInvoker(AddressOf Viewer.Dispose))
        End Try
    End Sub

    <Theory>
    <InlineData("CREDENTIALS:Username=&Password=")>
    <InlineData("CREDENTIALS:Username=viewer&Password=wrong")>
    Public Sub WrongOrMissingCredentialsAreCutOff(ByVal Body As String)
        UseHost()
        gRemoteUserName = "viewer"
        gRemotePassword = "secret"
        Dim Viewer As TcpClient = Nothing
        ' "never sent" is text the host does not send, so ReadUntil reads until the host closes
        ' the connection, and Answer holds everything it wrote.
        Dim Answer As String = ReadUntil(Connect(Body, Viewer), "never sent")

        ' An empty user name fails against "viewer" and "wrong" fails against "secret", so both
        ' bodies must end the same way.
        Assert.True(Answer.EndsWith("STATUS_CREDENTIALS_REQUIRED"), Answer)
        Viewer.Close()
    End Sub

    <Fact>
    Public Sub RightCredentialsReceiveTheCall()
        UseHost()
        gRemoteUserName = "viewer"
        gRemotePassword = "secret"
        Dim Viewer As TcpClient = Nothing
        Dim Stream As NetworkStream = Connect("CREDENTIALS:Username=viewer&Password=secret", Viewer)
        Dim Answer As String = ReadUntil(Stream, "STATUS_CONNECTED")
        ' The brackets make stray whitespace around the answer visible in the failure message.
        Assert.True(Answer.EndsWith("STATUS_CONNECTED"), "[" & Answer & "]")

        SendToHost(CallerRecord("AUTHORIZED CALLER", "5551230007"))
        ' A call reaches an authenticated viewer as fields joined by |, with the number already
        ' formatted.
        Assert.Contains("|AUTHORIZED CALLER|(555) 123-0007|", ReadUntil(Stream, "AUTHORIZED CALLER|"))
        Viewer.Close()
    End Sub

    <Theory>
    <InlineData("")>
    <InlineData("True|False|False|12/15/2026 9:30:00 AM")>
    <InlineData("yes|no|False|12/15/2026 9:30:00 AM|False|NAME|555-1234||False|False||False|False||")>
    Public Sub ShortOrMalformedMessageLogsNothing(ByVal Message As String)
        UseHost()
        Dim Logged As Integer = dsHistoryCalls.Tables(0).Rows.Count
        ' A new frmMain parses the message, while the count comes from the shared dsHistoryCalls,
        ' so any row it logged would show as a change.
        CallPrivate(New frmMain, "ProcessClientData", Message)

        Assert.Equal(Logged, dsHistoryCalls.Tables(0).Rows.Count)
    End Sub

    ''' <summary>The host's side of each viewer connection that is open now.</summary>
    Private Function HostSideSockets(ByVal f As frmMain) As Socket()
        ' arryClientSockets is private and is read by reflection, and it is Nothing once
        ' ServerSocket_Close removes its last entry.
        Dim Clients() As frmMain.StateObject = CType(GetType(frmMain).GetField("arryClientSockets", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f), frmMain.StateObject())
        If Clients Is Nothing Then Return New Socket() {}
        ' Entries that are Nothing or whose socket is no longer connected are left out, so only
        ' live connections count.
        Return Clients.Where(Function(c) c IsNot Nothing AndAlso c.workSocket IsNot Nothing AndAlso c.workSocket.Connected).Select(Function(c) c.workSocket).ToArray()
    End Function

    <Fact>
    Public Sub ViewerWhoseConnectionDropsConnectsAgain()
        Dim f As frmMain = UseHost()
        ' Sockets already open belong to earlier connections and are subtracted below, so only the
        ' viewer's socket is counted.
        Dim Before() As Socket = HostSideSockets(f)
        Dim ViewerFolder As String = ""
        Dim Viewer As Process = StartViewer(ViewerFolder)
        Try
            ' A call that reaches the viewer shows that it is reading the host's stream.
            WaitFor(Function() HostSideSockets(f).Except(Before).Count() = 1)
            SendToHost(CallerRecord("BEFORE DROP", "5551230011"))
            WaitFor(Function() LoggedCalls(Path.Combine(ViewerFolder, "CallHistory.xml"), "BEFORE DROP").Length = 1)
            Dim Dropped As Socket = HostSideSockets(f).Except(Before).Single()
            ' Closing the host's side of the viewer's connection is the drop, and the viewer has
            ' to notice it and connect again.
            Dropped.Shutdown(SocketShutdown.Both)
            Dropped.Close()

            ' A new live socket other than Dropped shows that the viewer reconnected.
            WaitFor(Function() HostSideSockets(f).Except(Before).Except(New Socket() {Dropped}).Count() = 1)
            ' UseHost waits until the window has finished showing BEFORE DROP and reloads the
            ' globals before the next call is sent.
            UseHost()
            SendToHost(CallerRecord("DROPPED VIEWER", "5551230012"))
            WaitFor(Function() LoggedCalls(Path.Combine(ViewerFolder, "CallHistory.xml"), "DROPPED VIEWER").Length = 1)
        Finally
            Viewer.Kill()
        End Try
    End Sub
End Class
