''' <summary>The window's own handlers: its menu, its dialogs and the strip at the screen edge.</summary>
Public Class WindowTests

    <Fact>
    Public Sub DemoRunsSampleCallThroughTheLog()
        Dim f As frmMain = UseHost()
        f.Invoke(New MethodInvoker(AddressOf f.mnuTest.PerformClick))

        WaitFor(Function() LoggedCalls("CallHistory.xml", "DEMO CALLER").Length > 0)
        Assert.Equal("(555) 123-4567", LoggedCalls("CallHistory.xml", "DEMO CALLER")(0)("CallerPhoneNumber"))
    End Sub

    <Fact>
    Public Sub CallHistoryViewListsTheLog()
        Dim f As frmMain = UseHost()
        f.BeginInvoke(New MethodInvoker(AddressOf f.mnuViewAllCalls.PerformClick))
        Dim View As Form = OpenForm(Of Form)(Function(Open) Open.Text = "Call History")
        Dim Grid As DataGridView = View.Controls.OfType(Of DataGridView)().Single()

        Assert.True(Grid.ReadOnly)
        Assert.Same(dsHistoryCalls.Tables(0), Grid.DataSource)
        Assert.Equal(dsHistoryCalls.Tables(0).Rows.Count, Grid.Rows.Count)
        CloseForm(View)
    End Sub

    <Fact>
    Public Sub RecentCallsPanelOpensAndCloses()
        Dim f As frmMain = UseHost()
        f.Invoke(New MethodInvoker(AddressOf f.mnuViewRecentCalls.PerformClick))
        WaitFor(Function() f.picRecentCalls.Top = 0)
        Assert.True(f.lvwRecentCalls.Visible)
        Assert.Equal(f.Panel1.Bottom, f.Height)

        f.Invoke(New MethodInvoker(AddressOf f.mnuViewRecentCalls.PerformClick))
        WaitFor(Function() f.picRecentCalls.Top = -318)
        Assert.False(f.lvwRecentCalls.Visible)
        Assert.Equal(154, f.Height)
    End Sub

    <Fact>
    Public Sub MouseShowsAndHidesTheWindow()
        Dim f As frmMain = UseHost()
        Dim Right As Integer = Screen.PrimaryScreen.Bounds.Right
        Cursor.Position = New Point(0, Screen.PrimaryScreen.Bounds.Bottom - 1)
        f.Invoke(New MethodInvoker(Sub() Raise(f, "OnMouseEnter", EventArgs.Empty)))
        Assert.Equal(Right - f.Width, f.Left)

        f.Invoke(New MethodInvoker(Sub() Raise(f, "OnMouseLeave", EventArgs.Empty)))
        Assert.Equal(Right - f.Width, f.Left)
        WaitFor(Function() f.Left = Right - 9, 10)
    End Sub

    <Fact>
    Public Sub DragKeepsThePointWhereTheWindowWasGrabbed()
        Dim f As frmMain = UseHost()
        f.Invoke(New MethodInvoker(Sub() Raise(f, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 5, 30, 0))))
        Cursor.Position = New Point(Screen.PrimaryScreen.Bounds.Right - 5, 300)
        f.Invoke(New MethodInvoker(Sub() Raise(f, "OnMouseMove", New MouseEventArgs(MouseButtons.Left, 0, 5, 30, 0))))

        Assert.Equal(Cursor.Position.Y - 30, f.Top)
    End Sub

    <Fact>
    Public Sub MenuButtonOpensTheMenu()
        Dim f As frmMain = UseHost()
        f.Invoke(New MethodInvoker(Sub() Raise(f.cmdMenu, "OnClick", EventArgs.Empty)))
        Assert.True(f.ContextMenuStrip1.Visible)
        f.Invoke(New MethodInvoker(AddressOf f.ContextMenuStrip1.Close))
    End Sub

    <Fact>
    Public Sub CloseButtonAsksFirst()
        Dim f As frmMain = UseHost()
        f.BeginInvoke(New MethodInvoker(Sub() Raise(f.cmdClose, "OnClick", EventArgs.Empty)))
        Dim Question As Form = OpenForm(Of Form)(Function(Open) Open.GetType().Name = "MessageBoxForm")
        ' Dismissed without Yes, the question keeps the window open.
        CloseForm(Question)

        WaitFor(Function() Application.OpenForms.Count = 1)
        Assert.True(f.Visible)
    End Sub

    <Fact>
    Public Sub AboutShowsItsCloseButton()
        Dim f As frmMain = UseHost()
        f.BeginInvoke(New MethodInvoker(AddressOf f.mnuHelpAbout.PerformClick))
        Dim Box As About = OpenForm(Of About)()
        WaitFor(Function() Box.Visible)

        Assert.True(Box.cmdClose.Visible)
        Box.Invoke(New MethodInvoker(AddressOf Box.cmdClose.PerformClick))
        WaitFor(Function() Application.OpenForms.Count = 1)
    End Sub

    <Fact>
    Public Sub ToolDialogStopsMonitoringWhileOpen()
        Dim f As frmMain = UseHost()
        f.BeginInvoke(New MethodInvoker(AddressOf f.mnuToolsAutoHangup.PerformClick))
        Dim Dialog As ConfigAutoHangup = OpenForm(Of ConfigAutoHangup)()

        Assert.Equal("Not Monitoring Calls - Configuring", f.lblStatusInfo.Text)
        Assert.False(f.SerialPort1.IsOpen)
        CloseForm(Dialog)
        WaitFor(Function() f.lblStatusInfo.Text = "Monitoring calls")
        Assert.True(f.SerialPort1.IsOpen)
    End Sub

    <Fact>
    Public Sub SavedSettingsAreUsedWhenMonitoringRestarts()
        Dim f As frmMain = UseHost()
        f.BeginInvoke(New MethodInvoker(AddressOf f.mnuToolsSettings.PerformClick))
        Dim Dialog As Settings = OpenForm(Of Settings)()
        WaitFor(Function() Dialog.Visible)
        Dialog.Invoke(New MethodInvoker(Sub()
                                            Dialog.cmbPortSpeed.SelectedItem = "19200"
                                            Dialog.cmdOK.PerformClick()
                                        End Sub))

        WaitFor(Function() f.lblStatusInfo.Text = "Monitoring calls")
        Assert.Equal(19200, f.SerialPort1.BaudRate)
    End Sub
End Class
