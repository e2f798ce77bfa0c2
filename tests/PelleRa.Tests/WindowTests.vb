''' <summary>The window's own handlers: its menu, its dialogs and the strip at the screen edge.</summary>
Public Class WindowTests

    <Fact>
    Public Sub DemoRunsSampleCallThroughTheLog()
        Dim f As frmMain = UseHost()
        ' The click runs on the window's thread, and Invoke waits for it to return. The logged
        ' call is still only awaited on the next line rather than asserted at once.
        f.Invoke(New MethodInvoker(AddressOf f.mnuTest.PerformClick))

        ' Polls until the log holds at least one call under that name. Indexing the result with
        ' (0) on the next line would fail on an empty array.
        WaitFor(Function() LoggedCalls("CallHistory.xml", "DEMO CALLER").Length > 0)
        Assert.Equal("(555) 123-4567", LoggedCalls("CallHistory.xml", "DEMO CALLER")(0)("CallerPhoneNumber"))
    End Sub

    <Fact>
    Public Sub CallHistoryViewListsTheLog()
        Dim f As frmMain = UseHost()
        ' BeginInvoke queues the click and returns at once. This thread can then go on to find the
        ' view the click opens instead of waiting for the handler to finish.
        f.BeginInvoke(New MethodInvoker(AddressOf f.mnuViewAllCalls.PerformClick))
        Dim View As Form = OpenForm(Of Form)(Function(Open) Open.Text = "Call History")
        Dim Grid As DataGridView = View.Controls.OfType(Of DataGridView)().Single()

        Assert.True(Grid.ReadOnly)
        ' Assert.Same checks that the grid is bound to the very table held in dsHistoryCalls, not
        ' to a copy of it.
        Assert.Same(dsHistoryCalls.Tables(0), Grid.DataSource)
        Assert.Equal(dsHistoryCalls.Tables(0).Rows.Count, Grid.Rows.Count)
        CloseForm(View)
    End Sub

    <Fact>
    Public Sub RecentCallsPanelOpensAndCloses()
        Dim f As frmMain = UseHost()
        f.Invoke(New MethodInvoker(AddressOf f.mnuViewRecentCalls.PerformClick))
        ' The panel slides into place over time. Top reaching 0 marks it as fully shown, and only
        ' then are the list and the window height checked.
        WaitFor(Function() f.picRecentCalls.Top = 0)
        Assert.True(f.lvwRecentCalls.Visible)
        ' With the panel open, the window grows until its height equals the bottom edge of Panel1.
        Assert.Equal(f.Panel1.Bottom, f.Height)

        ' A second click on the same menu item toggles the panel shut. It slides back to a Top of
        ' -318, and the window returns to a height of 154.
        f.Invoke(New MethodInvoker(AddressOf f.mnuViewRecentCalls.PerformClick))
        WaitFor(Function() f.picRecentCalls.Top = -318)
        Assert.False(f.lvwRecentCalls.Visible)
        Assert.Equal(154, f.Height)
    End Sub

    <Fact>
    Public Sub MouseShowsAndHidesTheWindow()
        Dim f As frmMain = UseHost()
        Dim Right As Integer = Screen.PrimaryScreen.Bounds.Right
        ' The cursor is parked in the bottom-left corner of the primary screen. This keeps it
        ' outside a window that sits at the right edge.
        Cursor.Position = New Point(0, Screen.PrimaryScreen.Bounds.Bottom - 1)
        f.Invoke(New MethodInvoker(Sub() Raise(f, "OnMouseEnter", EventArgs.Empty)))
        ' Entering brings the whole window onto the screen, flush with the right edge. For
        ' example, with a right edge of 1920 and a width of 300, Left becomes 1620.
        Assert.Equal(Right - f.Width, f.Left)

        f.Invoke(New MethodInvoker(Sub() Raise(f, "OnMouseLeave", EventArgs.Empty)))
        ' Leaving does not move the window at once. It stays fully shown at first and only later
        ' slides back until 9 pixels remain on screen.
        Assert.Equal(Right - f.Width, f.Left)
        WaitFor(Function() f.Left = Right - 9, 10)
    End Sub

    <Fact>
    Public Sub DragKeepsThePointWhereTheWindowWasGrabbed()
        Dim f As frmMain = UseHost()
        ' The left button goes down at client point (5, 30). That offset is the grab point the
        ' drag must keep under the cursor.
        f.Invoke(New MethodInvoker(Sub() Raise(f, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 5, 30, 0))))
        Cursor.Position = New Point(Screen.PrimaryScreen.Bounds.Right - 5, 300)
        ' The move handler places the window from the cursor's screen position minus the grab
        ' offset. With the cursor at y 300, Top becomes 300 - 30 = 270.
        f.Invoke(New MethodInvoker(Sub() Raise(f, "OnMouseMove", New MouseEventArgs(MouseButtons.Left, 0, 5, 30, 0))))

        ' Cursor.Position is read back rather than the literal 300, because the screen can clamp
        ' the position that was set.
        Assert.Equal(Cursor.Position.Y - 30, f.Top)
    End Sub

    <Fact>
    Public Sub MenuButtonOpensTheMenu()
        Dim f As frmMain = UseHost()
        f.Invoke(New MethodInvoker(Sub() Raise(f.cmdMenu, "OnClick", EventArgs.Empty)))
        Assert.True(f.ContextMenuStrip1.Visible)
        ' The menu is closed on the window's thread so it does not stay open into later tests.
        f.Invoke(New MethodInvoker(AddressOf f.ContextMenuStrip1.Close))
    End Sub

    <Fact>
    Public Sub CloseButtonAsksFirst()
        Dim f As frmMain = UseHost()
        ' Queued with BeginInvoke so this thread can find and dismiss the question while the close
        ' handler waits for its answer.
        f.BeginInvoke(New MethodInvoker(Sub() Raise(f.cmdClose, "OnClick", EventArgs.Empty)))
        Dim Question As Form = OpenForm(Of Form)(Function(Open) Open.GetType().Name = "MessageBoxForm")
        ' Dismissed without Yes, the question keeps the window open.
        CloseForm(Question)

        ' One open form means only the main window is left, so the question has closed without
        ' closing the window.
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
        ' Pressing the box's own close button must remove it, leaving only the main window open.
        Box.Invoke(New MethodInvoker(AddressOf Box.cmdClose.PerformClick))
        WaitFor(Function() Application.OpenForms.Count = 1)
    End Sub

    <Fact>
    Public Sub ToolDialogStopsMonitoringWhileOpen()
        Dim f As frmMain = UseHost()
        f.BeginInvoke(New MethodInvoker(AddressOf f.mnuToolsAutoHangup.PerformClick))
        Dim Dialog As ConfigAutoHangup = OpenForm(Of ConfigAutoHangup)()

        ' While the dialog is open, monitoring is stopped, so the status text changes and the
        ' serial port is closed.
        Assert.Equal("Not Monitoring Calls - Configuring", f.lblStatusInfo.Text)
        Assert.False(f.SerialPort1.IsOpen)
        CloseForm(Dialog)
        ' Closing the dialog restarts monitoring. The status text returning marks that point, and
        ' only after it is the port expected to be open again.
        WaitFor(Function() f.lblStatusInfo.Text = "Monitoring calls")
        Assert.True(f.SerialPort1.IsOpen)
    End Sub

    <Fact>
    Public Sub SavedSettingsAreUsedWhenMonitoringRestarts()
        Dim f As frmMain = UseHost()
        f.BeginInvoke(New MethodInvoker(AddressOf f.mnuToolsSettings.PerformClick))
        Dim Dialog As Settings = OpenForm(Of Settings)()
        WaitFor(Function() Dialog.Visible)
        ' The selection and the OK click both run on the dialog's thread in one call, so OK sees
        ' the new speed.
        Dialog.Invoke(New MethodInvoker(Sub()
                                            Dialog.cmbPortSpeed.SelectedItem = "19200"
                                            Dialog.cmdOK.PerformClick()
                                        End Sub))

        WaitFor(Function() f.lblStatusInfo.Text = "Monitoring calls")
        ' The saved speed is applied when monitoring restarts and the port reopens, so BaudRate
        ' reflects the value chosen in the dialog.
        Assert.Equal(19200, f.SerialPort1.BaudRate)
    End Sub

    ''' <summary>
    ''' Opens a rule dialog on the window's thread, deletes its first rule, then presses Edit on the
    ''' next one, and returns the edit dialog.
    ''' </summary>
    Private Function EditAfterDelete(Of TDialog As {Form, New}, TEdit As Form)(ByVal f As frmMain, ByRef Dialog As TDialog, ByVal List As Func(Of TDialog, ListView), ByVal Delete As Func(Of TDialog, ToolStripButton), ByVal Edit As Func(Of TDialog, ToolStripButton)) As TEdit
        ' The dialog is created, shown and driven inside the Invoke on the window's thread. Opened
        ' carries the dialog out to the test thread after Invoke returns.
        Dim Opened As TDialog = Nothing
        f.Invoke(New MethodInvoker(Sub()
                                       Opened = New TDialog
                                       Opened.Show()
                                       List(Opened).Items(0).Selected = True
                                       Delete(Opened).PerformClick()
                                       ' After the delete, the former second entry is now item 0.
                                       ' It is selected again so that Edit acts on it.
                                       List(Opened).Items(0).Selected = True
                                   End Sub))
        ' Dialog is ByRef so the caller receives the dialog and can close it once the edit is
        ' done.
        Dialog = Opened
        ' BeginInvoke lets this thread wait for the edit form that the click opens rather than
        ' block on the handler.
        f.BeginInvoke(New MethodInvoker(AddressOf Edit(Opened).PerformClick))
        Dim Shown As TEdit = OpenForm(Of TEdit)()
        WaitFor(Function() Shown.Visible)
        Return Shown
    End Function

    ''' <summary>One column of the rules as their file holds them.</summary>
    Private Function SavedRules(ByVal FileName As String, ByVal Column As String) As String()
        Dim Rules As New DataSet
        Rules.ReadXml(FileName)
        ' Values come back in the file's row order. This lets callers compare the whole saved
        ' sequence, including rows the dialog does not list.
        Return Rules.Tables(0).Rows.Cast(Of DataRow)().Select(Function(r) CStr(r(Column))).ToArray()
    End Function

    ''' <summary>
    ''' The rules are loaded as at start, with one that lacks a field and is not listed. After the
    ''' first is deleted, Edit on the next one opens that rule and saves over it alone.
    ''' </summary>
    <Fact>
    Public Sub HangupDialogEditsTheRuleItListsAfterADelete()
        Dim f As frmMain = UseHost()
        ' The shared dataset is kept so the Finally block can restore it for other tests.
        Dim Saved As DataSet = dsAutoHangup
        NewFolder()
        dsAutoHangup = New DataSet
        Try
            ' A fresh dataset is initialized so its first table exists before rows are added to
            ' it.
            InitializeAutoHangup()
            For Each Criteria As String In New String() {"FIRST", "SKIPPED", "THIRD", "FOURTH"}
                ' SKIPPED gets Nothing in its second field. This is the rule that lacks a field
                ' and is left out of the list.
                dsAutoHangup.Tables(0).Rows.Add("0", If(Criteria = "SKIPPED", Nothing, "6"), Criteria)
            Next
            ' The rules are saved and then loaded into a new dataset, so the dialog sees them
            ' exactly as a start-up load would give them.
            SaveAutoHangupConfiguration()
            dsAutoHangup = New DataSet
            InitializeAutoHangup()

            Dim Dialog As ConfigAutoHangup = Nothing
            ' The list shows FIRST, THIRD and FOURTH. After FIRST is deleted, THIRD is item 0 in
            ' the list, yet it is row 1 in the table, behind the unlisted SKIPPED.
            Dim Edit As AddEditAutoHangup = EditAfterDelete(Of ConfigAutoHangup, AddEditAutoHangup)(f, Dialog, Function(d) d.ListView1, Function(d) d.tbDelete, Function(d) d.tbEdit)
            Assert.Equal("THIRD", Edit.txtSearchCriteria.Text)
            Edit.Invoke(New MethodInvoker(Sub()
                                              Edit.txtSearchCriteria.Text = "CHANGED"
                                              Edit.cmdOK.PerformClick()
                                          End Sub))
            ' The edit form must be gone before the rule dialog is closed.
            WaitFor(Function() Edit.IsDisposed)
            CloseForm(Dialog)

            ' The test waits until the file actually holds the change before reading it back.
            WaitFor(Function() File.ReadAllText("AutoDisconnectConfig.xml").Contains("CHANGED"))
            ' FIRST is gone, THIRD is replaced in place, and the unlisted SKIPPED is still saved
            ' ahead of it.
            Assert.Equal(New String() {"SKIPPED", "CHANGED", "FOURTH"}, SavedRules("AutoDisconnectConfig.xml", "SelectedSearchCriteria"))
        Finally
            ' Restored even when an assertion fails, so the shared dataset is not left pointing at
            ' this test's rules.
            dsAutoHangup = Saved
        End Try
    End Sub

    <Fact>
    Public Sub CorrectionDialogEditsTheRuleItListsAfterADelete()
        Dim f As frmMain = UseHost()
        Dim Saved As DataSet = dsAutoCorrect
        NewFolder()
        dsAutoCorrect = New DataSet
        Try
            InitializeAutoCorrect()
            For Each Criteria As String In New String() {"FIRST", "SKIPPED", "THIRD", "FOURTH"}
                ' Each row holds the fields shown in order. Only SKIPPED has Nothing in its fourth
                ' field, which keeps it out of the list. Each output value is "NEW " plus the
                ' criteria.
                dsAutoCorrect.Tables(0).Rows.Add("0", "6", Criteria, If(Criteria = "SKIPPED", Nothing, "0"), "NEW " & Criteria)
            Next
            SaveAutoCorrectConfiguration()
            dsAutoCorrect = New DataSet
            InitializeAutoCorrect()

            Dim Dialog As ConfigNameCorrect = Nothing
            Dim Edit As AddEditAutoCorrect = EditAfterDelete(Of ConfigNameCorrect, AddEditAutoCorrect)(f, Dialog, Function(d) d.ListView1, Function(d) d.tbDelete, Function(d) d.tbEdit)
            Assert.Equal("THIRD", Edit.txtSearchCriteria.Text)
            Edit.Invoke(New MethodInvoker(Sub()
                                              Edit.txtOutputValue.Text = "CHANGED"
                                              Edit.cmdOK.PerformClick()
                                          End Sub))
            WaitFor(Function() Edit.IsDisposed)
            CloseForm(Dialog)

            WaitFor(Function() File.ReadAllText("AutoCallCorrections.xml").Contains("CHANGED"))
            ' The output column shows the same outcome as the hangup test: the deleted row is
            ' dropped, the edited row changes in place, and the unlisted row is kept.
            Assert.Equal(New String() {"NEW SKIPPED", "CHANGED", "NEW FOURTH"}, SavedRules("AutoCallCorrections.xml", "SelectedOutputValue"))
        Finally
            dsAutoCorrect = Saved
        End Try
    End Sub

    <Fact>
    Public Sub RuleMenuNeedsOneSelectedCall()
        Dim f As frmMain = UseHost()
        ' The helper selects the first Selected items of the two calls. It then right-clicks
        ' inside the first item, closes the menu that opens, and reports whether rule creation was
        ' enabled.
        Dim RightClickFirstCall As Func(Of Integer, Boolean) = Function(Selected)
                                                                   f.Invoke(New MethodInvoker(Sub()
                                                                                                  For i As Integer = 0 To 1
                                                                                                      f.lvwRecentCalls.Items(i).Selected = i < Selected
                                                                                                  Next
                                                                                                  Dim At As Rectangle = f.lvwRecentCalls.Items(0).Bounds
                                                                                                  ' The click point is 5 pixels in from the item's
                                                                                                  ' left edge and halfway down it, so it lands on item
                                                                                                  ' 0.
                                                                                                  Raise(f.lvwRecentCalls, "OnMouseUp", New MouseEventArgs(MouseButtons.Right, 1, At.X + 5, At.Y + At.Height \ 2, 0))
                                                                                                  f.ctxmnuRecentCalls.Close()
                                                                                              End Sub))
                                                                   Return f.mnuCreateCallingRule.Enabled
                                                               End Function
        f.Invoke(New MethodInvoker(AddressOf f.mnuViewRecentCalls.PerformClick))
        WaitFor(Function() f.picRecentCalls.Top = 0)
        f.Invoke(New MethodInvoker(Sub()
                                       ' Each insert goes to index 0, so FIRST CALLER ends up
                                       ' above SECOND CALLER. The name sits in the first subitem.
                                       f.lvwRecentCalls.Items.Insert(0, "").SubItems.AddRange(New String() {"SECOND CALLER", "555-0002"})
                                       f.lvwRecentCalls.Items.Insert(0, "").SubItems.AddRange(New String() {"FIRST CALLER", "555-0001"})
                                   End Sub))
        Try
            Assert.True(RightClickFirstCall(1))
            ' The menu text is built from the name of the single selected call.
            Assert.Equal("Hang up on FIRST CALLER", f.HangUpOnCallersNameToolStripMenuItem.Text)
            ' With both calls selected, the rule item is disabled.
            Assert.False(RightClickFirstCall(2))
        Finally
            ' The two inserted calls are removed and the panel is closed, so later tests find the
            ' window as it was.
            f.Invoke(New MethodInvoker(Sub()
                                           f.lvwRecentCalls.Items.RemoveAt(0)
                                           f.lvwRecentCalls.Items.RemoveAt(0)
                                           f.mnuViewRecentCalls.PerformClick()
                                       End Sub))
            WaitFor(Function() f.picRecentCalls.Top = -318)
        End Try
    End Sub
End Class
