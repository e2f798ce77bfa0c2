' Shows incoming call records on the main form and drives the recent-calls context menu.
' ProcessClientData splits a pipe-delimited call record and shows the caller for a few seconds. It
' then files the call at the top of the recent list and refreshes the new-call count.
' Right-clicking the list enables menu items based on the clicked row and the selection. Those
' items copy selected rows to the clipboard, remove them, or add a row to the auto-hangup or
' auto-correct table and save it. Two timers refresh the remote-user count and send PING to
' clients.
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading


Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Holds per-connection receive state: the socket, a raw byte buffer and a StringBuilder that
    ''' accumulates received text.
    ''' </summary>
    Public Class StateObject
        ' Client socket.
        Public workSocket As Socket = Nothing
        ' Size of receive buffer.
        Public Const BUFFER_SIZE As Integer = 1024
        ' Receive buffer.
        Public buffer(BUFFER_SIZE) As Byte
        ' Received data string.
        Public sb As New StringBuilder
        ''' <summary>
        ''' Starts False for every new StateObject.
        ''' </summary>
        Public IsAuthenticated As Boolean = False
    End Class ' StateObject

    ''' <summary>
    ''' Expects at least 15 pipe-separated fields in a fixed order, with indexes 0 to 14 mapped onto
    ''' PhoneCallInfo. The Boolean fields go through CBool, so they must read as True/False or
    ''' numbers. A shorter message or an unconvertible value throws, and the Catch skips every later
    ''' display step.
    ''' </summary>
    Private Sub ProcessClientData(ByVal message As String)
        Dim Data() As String
        Dim NewDataFromClient As PhoneCallInfo = Nothing
        Try
            'Remove \0\0 at end of message
            If message.EndsWith(Chr(0) + Chr(0)) Then
                message = message.Substring(0, message.Length - 2)
            End If
            ' For example "True|False|..." gives Data(0) = "True" and Data(1) = "False".
            ' Consecutive pipes yield empty strings, so field positions never shift.
            Data = message.Split("|"c)
            NewDataFromClient.AutoCorrectName = CBool(Data(0))
            NewDataFromClient.AutoCorrectPhoneNumber = CBool(Data(1))
            NewDataFromClient.AutoHangup = CBool(Data(2))
            NewDataFromClient.CallDateTime = Data(3)
            NewDataFromClient.CallerExceededCallLimit = CBool(Data(4))
            NewDataFromClient.CallerName = Data(5)
            NewDataFromClient.CallerPhoneNumber = Data(6)
            NewDataFromClient.EmailRecipients = Data(7)
            NewDataFromClient.EmailSendAttempted = CBool(Data(8))
            NewDataFromClient.EmailSendSuccessful = CBool(Data(9))
            NewDataFromClient.NetMessengerRecipients = Data(10)
            NewDataFromClient.NetMessengerSendAttempted = CBool(Data(11))
            NewDataFromClient.NetMessengerSendSuccessful = CBool(Data(12))
            NewDataFromClient.OriginalName = Data(13)
            NewDataFromClient.OriginalPhoneNumber = Data(14)
            ' ShowStatus is paired with the HideStatus call at the end. An exception in between
            ' skips HideStatus.
            ShowStatus()
            lblCallerName.Text = NewDataFromClient.CallerName
            lblCallerNumber.Text = NewDataFromClient.CallerPhoneNumber
            ' Both logs are updated before the pause, so they already hold the call while the
            ' caller is still on screen.
            UpdateRecentCallLog(NewDataFromClient)
            UpdateHistoryCallLog(NewDataFromClient)
            ' Blocks the calling thread for six seconds so the caller's name and number stay
            ' visible before the labels are reset.
            Thread.Sleep(6000)
            lblCallerName.Text = "Waiting..."
            lblCallerNumber.Text = ""
            ' Inserting at index 0 keeps the newest call on top. A newly created item has only its
            ' first subitem, so the Add branch fills column 1 with the name and column 2 with the
            ' number.
            Dim lvi As ListViewItem = lvwRecentCalls.Items.Insert(0, "")
            If lvi.SubItems.Count < 2 Then
                lvi.SubItems.Add(NewDataFromClient.CallerName)
                lvi.SubItems.Add(NewDataFromClient.CallerPhoneNumber)
            Else
                lvi.SubItems(1).Text = NewDataFromClient.CallerName
                lvi.SubItems(2).Text = NewDataFromClient.CallerPhoneNumber
            End If
            lvi = Nothing
            Me.BackgroundImage = picBGStandard.Image
            ' The row count of the first recent-calls table sets the label, not the list view's
            ' item count. 1 row gives "1 new call" and 3 rows give "3 new calls". A missing
            ' DataSet, no tables, a null first table or zero rows all give "No new calls".
            If Not dsRecentCalls Is Nothing Then
                If dsRecentCalls.Tables.Count > 0 Then
                    If Not dsRecentCalls.Tables(0) Is Nothing Then
                        If dsRecentCalls.Tables(0).Rows.Count > 0 Then
                            If dsRecentCalls.Tables(0).Rows.Count = 1 Then
                                lblNumRecentCalls.Text = "1 new call"
                            ElseIf dsRecentCalls.Tables(0).Rows.Count > 1 Then
                                lblNumRecentCalls.Text = dsRecentCalls.Tables(0).Rows.Count & " new calls"
                            End If
                        Else
                            lblNumRecentCalls.Text = "No new calls"
                        End If
                    Else
                        lblNumRecentCalls.Text = "No new calls"
                    End If
                Else
                    lblNumRecentCalls.Text = "No new calls"
                End If
            Else
                lblNumRecentCalls.Text = "No new calls"
            End If
            Thread.Sleep(1000)
            HideStatus()
        Catch ex As Exception

        End Try
        ' Clearing the local variable runs in its own Try, so it still happens when the block
        ' above failed.
        Try
            NewDataFromClient = Nothing
        Catch ex As Exception

        End Try
    End Sub

    'Display the state of the Client Sockets to the user.
    'as in, give me the number of remote clients tied into this server!
    Private Sub tmrCountRemoteConnections_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrCountRemoteConnections.Tick
        Dim NumRemoteConnections As Integer = 0
        ' Reading Length throws while arryClientSockets is Nothing. The count then stays 0 and the
        ' label is blanked.
        Try
            NumRemoteConnections = arryClientSockets.Length
        Catch ex As Exception

        End Try
        Try
            If NumRemoteConnections > 0 Then
                ' Singular only for exactly one: 1 gives "1 remote user" and 4 gives "4 remote
                ' users".
                lblNumRemoteConnections.Text = CStr(IIf(NumRemoteConnections = 1, NumRemoteConnections & " remote user", NumRemoteConnections & " remote users"))
            Else
                lblNumRemoteConnections.Text = ""
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub lblStatusInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblStatusInfo.Click
        ' Only a red status label reacts to a click, by calling DoWaitForCalls. Any other color
        ' does nothing.
        If lblStatusInfo.ForeColor = Color.Red Then
            DoWaitForCalls()
        End If
    End Sub

    Private Sub tmrPing_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrPing.Tick
        ' Sends the literal text PING to the clients on every tick.
        SendDataToClients("PING")
    End Sub

    ''' <summary>
    ''' Parameterless signature, matching HideImgPing.
    ''' </summary>
    Private Delegate Sub ShowImgPingDelegate()

    ''' <summary>
    ''' Blinks imgPing hidden, shown, then hidden again over about 700 ms, blocking the calling
    ''' thread that long. It always ends with the image hidden.
    ''' </summary>
    Private Sub HideImgPing()
        Thread.Sleep(200)
        imgPing.Visible = False
        Thread.Sleep(200)
        imgPing.Visible = True
        Thread.Sleep(300)
        imgPing.Visible = False
    End Sub

#Region " UI - Context Menu "
    Private Delegate Sub SetRecentCallsPanelTopPosDelegate(ByVal TopPos As Integer)

    Private Sub ContextMenuStrip1_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ContextMenuStrip1.Opening

    End Sub

    Private Sub mnuClearRecentCalls_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuClearRecentCalls.Click
        ' Clears only the list view. Rows in dsRecentCalls are untouched, so the new-call count is
        ' not changed here.
        lvwRecentCalls.Items.Clear()
    End Sub

    Private Sub mnuRemoveCallFromRecent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRemoveCallFromRecent.Click
        Try
            ' Each selected row is removed from the list view only. Errors are swallowed so the
            ' menu click never raises.
            For Each li As ListViewItem In lvwRecentCalls.SelectedItems
                lvwRecentCalls.Items.Remove(li)
            Next
        Catch ex As Exception

        End Try
    End Sub

    Private Sub mnuCopyRecentCallersName_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCopyRecentCallersName.Click
        Dim ClipBoardData As String = ""
        Try
            For Each li As ListViewItem In lvwRecentCalls.SelectedItems
                ' Column 1 holds the name. Rows are joined with CRLF and the last CRLF is trimmed,
                ' so rows "ANN" and "BOB" give "ANN", CRLF, "BOB".
                ClipBoardData += li.SubItems(1).Text & vbCrLf
            Next
            If ClipBoardData.EndsWith(vbCrLf) Then
                ClipBoardData = ClipBoardData.Substring(0, ClipBoardData.Length - 2)
            End If
            ' With no selection the text is empty, and Clipboard.SetText throws on an empty
            ' string. The Catch swallows that and the clipboard is left unchanged.
            Clipboard.SetText(ClipBoardData)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub mnuCopyRecentCallersNumber_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCopyRecentCallersNumber.Click
        Dim ClipBoardData As String = ""
        Try
            For Each li As ListViewItem In lvwRecentCalls.SelectedItems
                ' Same as the name copy, but from column 2, the number.
                ClipBoardData += li.SubItems(2).Text & vbCrLf
            Next
            If ClipBoardData.EndsWith(vbCrLf) Then
                ClipBoardData = ClipBoardData.Substring(0, ClipBoardData.Length - 2)
            End If
            Clipboard.SetText(ClipBoardData)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub mnuCopyRecentCallersNameNumberAndTime_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCopyRecentCallersNameNumberAndTime.Click
        Dim ClipBoardData As String = ""
        Try
            For Each li As ListViewItem In lvwRecentCalls.SelectedItems
                ' Each row gives the name, a space, then the number, for example "ANN 12345".
                ClipBoardData += li.SubItems(1).Text & " " & li.SubItems(2).Text & vbCrLf
            Next
            If ClipBoardData.EndsWith(vbCrLf) Then
                ClipBoardData = ClipBoardData.Substring(0, ClipBoardData.Length - 2)
            End If
            Clipboard.SetText(ClipBoardData)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub lvwRecentCalls_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvwRecentCalls.MouseUp
        Dim lvi As ListViewHitTestInfo = Nothing
        ' Only right clicks open the menu. HitTest decides from the clicked point, not from the
        ' selection, whether row actions are enabled.
        If e.Button = Windows.Forms.MouseButtons.Right Then
            lvi = lvwRecentCalls.HitTest(e.X, e.Y)
            If Not lvi.Item Is Nothing Then
                mnuRemoveCallFromRecent.Enabled = True
                mnuCopyRecent.Enabled = True
                mnuCopyRecentCallersName.Enabled = True
                mnuCopyRecentCallersNumber.Enabled = True
                mnuCopyRecentCallersNameNumberAndTime.Enabled = True
                ' While the app acts as a client, calling-rule creation stays off.
                If gActingAsClient Then
                    mnuCreateCallingRule.Enabled = False
                Else
                    ' The captions are built from the clicked row. The rule handlers read
                    ' SelectedItems(0) instead, which is why rule creation is enabled only with
                    ' exactly one selected row, and turned off again for any other selection.
                    If lvwRecentCalls.SelectedItems.Count = 1 Then
                        ' A row with name "Ann" and number "12345" yields captions such as "Limit
                        ' how often 12345 can call" and "Change ANN to something else".
                        LimitHowOftenNUMBERCanCallToolStripMenuItem.Text = "Limit how often " & lvi.Item.SubItems(2).Text.ToUpper & " can call"
                        LimitHowOftenNAMECanCallToolStripMenuItem.Text = "Limit how often " & lvi.Item.SubItems(1).Text.ToUpper & " can call"
                        ChangeNUMBERToSomethingElseToolStripMenuItem.Text = "Change " & lvi.Item.SubItems(2).Text.ToUpper & " to something else"
                        ChangeNameToSomethingElseToolStripMenuItem.Text = "Change " & lvi.Item.SubItems(1).Text.ToUpper & " to something else"
                        HangUpOnCallersNumberToolStripMenuItem.Text = "Hang up on " & lvi.Item.SubItems(2).Text.ToUpper
                        HangUpOnCallersNameToolStripMenuItem.Text = "Hang up on " & lvi.Item.SubItems(1).Text.ToUpper
                        mnuCreateCallingRule.Enabled = True
                    Else
                        mnuCreateCallingRule.Enabled = False
                    End If
                End If
            Else
                ' Clicking empty space disables all row actions, but the menu is still shown.
                mnuRemoveCallFromRecent.Enabled = False
                mnuCopyRecent.Enabled = False
                mnuCopyRecentCallersName.Enabled = False
                mnuCopyRecentCallersNumber.Enabled = False
                mnuCopyRecentCallersNameNumberAndTime.Enabled = False
                mnuCreateCallingRule.Enabled = False
            End If
            ' Shown at the click point, relative to the list view.
            ctxmnuRecentCalls.Show(lvwRecentCalls, e.X, e.Y)
        End If
    End Sub

    Private Sub HangUpOnCallersNameToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HangUpOnCallersNameToolStripMenuItem.Click
        Dim NewRow As DataRow = Nothing
        Try
            ' SelectedFieldToAnalyze 0 goes with the name column here, and 1 goes with the number
            ' column in the number handlers. Operator 6 is used by all four rule handlers.
            NewRow = dsAutoHangup.Tables.Item(0).NewRow
            If Not NewRow Is Nothing Then
                NewRow.Item("SelectedFieldToAnalyze") = 0
                NewRow.Item("SelectedOperator") = 6
                NewRow.Item("SelectedSearchCriteria") = lvwRecentCalls.SelectedItems(0).SubItems(1).Text.ToUpper
                dsAutoHangup.Tables.Item(0).Rows.Add(NewRow)
                ' The row is added to the table before saving. If saving throws, the row stays in
                ' memory and no message appears.
                SaveAutoHangupConfiguration()
                MsgBox(lvwRecentCalls.SelectedItems(0).SubItems(1).Text.ToUpper & " was successfully added to the Auto Hangup profile.", MsgBoxStyle.Information + MsgBoxStyle.OkOnly)
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub HangUpOnCallersNumberToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HangUpOnCallersNumberToolStripMenuItem.Click
        Dim NewRow As DataRow = Nothing
        Try
            NewRow = dsAutoHangup.Tables.Item(0).NewRow
            If Not NewRow Is Nothing Then
                NewRow.Item("SelectedFieldToAnalyze") = 1
                NewRow.Item("SelectedOperator") = 6
                ' The number is stored as displayed, without the ToUpper the name rule applies.
                NewRow.Item("SelectedSearchCriteria") = lvwRecentCalls.SelectedItems(0).SubItems(2).Text
                dsAutoHangup.Tables.Item(0).Rows.Add(NewRow)
                SaveAutoHangupConfiguration()
                MsgBox(lvwRecentCalls.SelectedItems(0).SubItems(2).Text & " was successfully added to the Auto Hangup profile.", MsgBoxStyle.Information + MsgBoxStyle.OkOnly)
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub ChangeNameToSomethingElseToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeNameToSomethingElseToolStripMenuItem.Click
        Dim NewRow As DataRow = Nothing
        Dim NewNameToUse As String = String.Empty
        Try
            ' InputBox returns an empty string on Cancel, so Cancel and a blank answer both add
            ' nothing. The default answer is the current name in upper case.
            NewNameToUse = InputBox("What name should be displayed when calls from " & lvwRecentCalls.SelectedItems(0).SubItems(1).Text.ToUpper & " arrive?", , lvwRecentCalls.SelectedItems(0).SubItems(1).Text.ToUpper)
            If NewNameToUse.Trim <> "" Then
                ' The output is stored trimmed and upper-cased, so " ann smith " becomes "ANN
                ' SMITH".
                NewNameToUse = NewNameToUse.Trim.ToUpper
                NewRow = dsAutoCorrect.Tables.Item(0).NewRow
                If Not NewRow Is Nothing Then
                    NewRow.Item("SelectedFieldToAnalyze") = 0
                    NewRow.Item("SelectedOperator") = 6
                    NewRow.Item("SelectedSearchCriteria") = lvwRecentCalls.SelectedItems(0).SubItems(1).Text.ToUpper
                    ' Both auto-correct handlers set SelectedFieldToChange to 0. A number match
                    ' therefore writes NewNameToUse into the same target field as a name match.
                    NewRow.Item("SelectedFieldToChange") = 0
                    NewRow.Item("SelectedOutputValue") = NewNameToUse
                    dsAutoCorrect.Tables.Item(0).Rows.Add(NewRow)
                    SaveAutoCorrectConfiguration()
                    MsgBox("When calls from " & lvwRecentCalls.SelectedItems(0).SubItems(1).Text.ToUpper & " arrive, the name will be changed to '" & NewNameToUse & "'.", MsgBoxStyle.Information + MsgBoxStyle.OkOnly)
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Follows the name version, but matches on the upper-cased number with field code 1, and the
    ''' prompt defaults to that number.
    ''' </summary>
    Private Sub ChangeNUMBERToSomethingElseToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeNUMBERToSomethingElseToolStripMenuItem.Click
        Dim NewRow As DataRow = Nothing
        Dim NewNameToUse As String = ""
        Dim DefaultResponse As String = ""
        Try
            DefaultResponse = Me.lvwRecentCalls.SelectedItems(0).SubItems(2).Text.ToUpper
            NewNameToUse = InputBox("What name should be displayed when calls from " & lvwRecentCalls.SelectedItems(0).SubItems(2).Text.ToUpper & " arrive?", , DefaultResponse)
            If NewNameToUse.Trim <> "" Then
                NewNameToUse = NewNameToUse.Trim.ToUpper
                NewRow = dsAutoCorrect.Tables.Item(0).NewRow
                If Not NewRow Is Nothing Then
                    NewRow.Item("SelectedFieldToAnalyze") = 1
                    NewRow.Item("SelectedOperator") = 6
                    NewRow.Item("SelectedSearchCriteria") = lvwRecentCalls.SelectedItems(0).SubItems(2).Text.ToUpper
                    NewRow.Item("SelectedFieldToChange") = 0
                    NewRow.Item("SelectedOutputValue") = NewNameToUse
                    dsAutoCorrect.Tables.Item(0).Rows.Add(NewRow)
                    SaveAutoCorrectConfiguration()
                    MsgBox("When calls from " & lvwRecentCalls.SelectedItems(0).SubItems(2).Text & " arrive, the name will be changed to '" & NewNameToUse & "'.", MsgBoxStyle.Information + MsgBoxStyle.OkOnly)
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub LimitHowOftenNAMECanCallToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LimitHowOftenNAMECanCallToolStripMenuItem.Click

    End Sub

    Private Sub LimitHowOftenNUMBERCanCallToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LimitHowOftenNUMBERCanCallToolStripMenuItem.Click

    End Sub

    Private Sub picMelneNiaAdvertisement_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picMelneNiaAdvertisement.Click, picLandscapeBillingAdvertisement.Click
        Try
            ' Both advertisement pictures open the same address through the default handler. Any
            ' failure to start it is ignored.
            System.Diagnostics.Process.Start("http://www.product-site.example")
        Catch ex As Exception

        End Try
    End Sub
#End Region

End Class
