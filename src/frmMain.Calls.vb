' Reads caller-ID records from a modem and turns each into a handled call for the main form. A
' polling loop gathers DATE=, TIME=, NMBR= and NAME= lines from the serial port into one record
' and passes it to ProcessCallerIDData, which extracts and formats the fields and then calls
' HandlePhoneCall. HandlePhoneCall fills a PhoneCallInfo, runs it through the auto-correct, limit,
' hang-up, notification and logging handlers, shows it on the form and sends it to network
' clients. The shared arryClientSockets array is grown by sckListener_ConnectRequest on each
' accepted connection and cut back to the still-connected sockets after every broadcast. Other
' handlers run Do Not Disturb, dragging the window up and down the right edge of the primary
' screen, and the sliding recent-calls panel, marshalling control changes to the form's thread
' when they come from worker threads.
Imports System.IO.Ports
Imports System.Threading

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form


    Private Sub ProcessCallerIDData(ByVal CallerIDData As String)

        ' The four date and time parts stay empty unless the Try below fills them, and a combined
        ' string that fails IsDate sends the call down the Now fallback.
        Dim CallHour As String = ""
        Dim CallMinute As String
        Dim CallMonth As String
        Dim CallDay As String
        CallMinute = ""
        CallDay = ""
        CallMonth = ""

        ' Upper-casing once makes the marker searches case-insensitive and also leaves the
        ' extracted name in upper case.
        CallerIDData = CallerIDData.ToUpper
        'Returns :
        'DATE=0822
        'TIME=0245
        'NMBR=
        'NAME=
        Dim DatePosStart As Integer, DatePosEnd As Integer
        Dim TimePosStart As Integer, TimePosEnd As Integer
        Dim NamePosStart As Integer, NamePosEnd As Integer
        Dim NumberPosStart As Integer, NumberPosEnd As Integer
        ' InStr is 1-based and returns 0 when a marker is absent, and that 0 is what gates the
        ' extraction further down.
        DatePosStart = InStr(UCase(CallerIDData), "DATE=")
        TimePosStart = InStr(UCase(CallerIDData), "TIME=")
        NamePosStart = InStr(UCase(CallerIDData), "NAME=")
        NumberPosStart = InStr(UCase(CallerIDData), "NMBR=")

        'Determine the end positions
        If InStr(DatePosStart + 5, CallerIDData, "=") > 0 Then
            'Find the next "=" so we know where the date data ends
            DatePosEnd = InStr(DatePosStart + 5, CallerIDData, "=")
            ' Each field ends where the next "=" after its own value begins, whichever key that
            ' "=" belongs to, so the fields may arrive in any order.
            If DatePosEnd > 0 Then
                ' Stepping back 4 lands on the first letter of the following four-letter key. In
                ' "DATE=0822" CR LF "TIME=0245", the next "=" is at 16 and 16 - 4 = 12, the "T" of
                ' TIME.
                DatePosEnd -= 4
            End If
        Else
            'Couldn't find another "=" sign so just use the end of the string
            DatePosEnd = CallerIDData.Length + 1
        End If
        ' The time, name and number ends are found the same way as the date end.
        If InStr(TimePosStart + 5, CallerIDData, "=") > 0 Then
            'Find the next "=" so we know where the date data ends
            TimePosEnd = InStr(TimePosStart + 5, CallerIDData, "=")
            If TimePosEnd > 0 Then
                TimePosEnd -= 4
            End If
        Else
            'Couldn't find another "=" sign so just use the end of the string
            TimePosEnd = CallerIDData.Length + 1
        End If
        ' A name holding its own "=" would end the name field at the letters before that sign.
        If InStr(NamePosStart + 5, CallerIDData, "=") > 0 Then
            'Find the next "=" so we know where the date data ends
            NamePosEnd = InStr(NamePosStart + 5, CallerIDData, "=")
            If NamePosEnd > 0 Then
                NamePosEnd -= 4
            End If
        Else
            'Couldn't find another "=" sign so just use the end of the string
            NamePosEnd = CallerIDData.Length + 1
        End If
        ' When NMBR= is the last field, no later "=" exists and the end becomes Length + 1, so Mid
        ' reads to the end of the record.
        If InStr(NumberPosStart + 5, CallerIDData, "=") > 0 Then
            'Find the next "=" so we know where the date data ends
            NumberPosEnd = InStr(NumberPosStart + 5, CallerIDData, "=")
            If NumberPosEnd > 0 Then
                NumberPosEnd -= 4
            End If
        Else
            'Couldn't find another "=" sign so just use the end of the string
            NumberPosEnd = CallerIDData.Length + 1
        End If

        ' A field that the record lacks stays empty.
        Dim CallDate As String = ""
        Dim CallTime As String = ""
        Dim CallName As String = ""
        Dim CallNumber As String = ""

        ' Length is end - start - 5. With the date at 1 and its end at 12 this gives 6 characters,
        ' "0822" plus the CR LF that came before TIME, which the next lines strip.
        If DatePosStart > 0 Then CallDate = Mid(CallerIDData, DatePosStart + 5, DatePosEnd - DatePosStart - 5)
        If TimePosStart > 0 Then CallTime = Mid(CallerIDData, TimePosStart + 5, TimePosEnd - TimePosStart - 5)
        If NamePosStart > 0 Then CallName = Mid(CallerIDData, NamePosStart + 5, NamePosEnd - NamePosStart - 5)
        If NumberPosStart > 0 Then CallNumber = Mid(CallerIDData, NumberPosStart + 5, NumberPosEnd - NumberPosStart - 5)


        ' Only CR and LF are removed from the date and time, so other stray characters stay and
        ' later make the date test fail.
        CallDate = CallDate.Replace(vbCr, "")
        CallDate = CallDate.Replace(vbLf, "")
        CallTime = CallTime.Replace(vbCr, "")
        CallTime = CallTime.Replace(vbLf, "")
        'Clean up the call name data
        CallName = CallName.Replace(vbCr, "")
        CallName = CallName.Replace(vbLf, "")
        ' One pass shortens each run of spaces but does not collapse it. Three spaces become two.
        CallName = CallName.Replace("  ", " ")

        CallNumber = CallNumber.Replace(vbCr, "")
        CallNumber = CallNumber.Replace(vbLf, "")
        ' All spaces go, so "555 1234" becomes "5551234" before the numeric test and the length
        ' switch.
        CallNumber = CallNumber.Replace(" ", "")
        CallNumber = CallNumber.Trim

        ' A number that is not numeric after cleanup skips all formatting and is passed on as
        ' received.
        If IsNumeric(CallNumber) Then
            ' An 11-digit number starting with 1 drops to 10 digits and an 8-digit one to 7, so
            ' Case 11 is reached only by 11 digits that do not start with 1.
            If (CallNumber.Length = 11 And CallNumber.StartsWith("1")) Or (CallNumber.Length = 8 And CallNumber.StartsWith("1")) Then
                'If the call number is 11 chars and starts with a 1 then chop the 1 off. (8 length for testing with home phone, old service)
                CallNumber = CallNumber.Substring(1, CallNumber.Length - 1)
            End If
            ' CLng drops leading zeros, and the 0 placeholders pad them back in. "0123456789"
            ' becomes 123456789, and "(000) ###-####" fills from the right to give "(012)
            ' 345-6789".
            Select Case CallNumber.Length
                Case 1
                    Dim lngCallNumber As Long = CLng(CallNumber)
                    ' Lengths 1 to 4 are written back with no separators, and any leading zero is
                    ' lost in the Long conversion.
                    CallNumber = lngCallNumber.ToString("#")
                Case 2
                    Dim lngCallNumber As Long = CLng(CallNumber)
                    CallNumber = lngCallNumber.ToString("##")
                Case 3
                    Dim lngCallNumber As Long = CLng(CallNumber)
                    CallNumber = lngCallNumber.ToString("###")
                Case 4
                    Dim lngCallNumber As Long = CLng(CallNumber)
                    CallNumber = lngCallNumber.ToString("####")
                Case 5
                    Dim lngCallNumber As Long = CLng(CallNumber)
                    ' Five digits are padded to a seven-digit pattern, so 12345 becomes
                    ' "001-2345".
                    CallNumber = lngCallNumber.ToString("00#-####")
                Case 6
                    Dim lngCallNumber As Long = CLng(CallNumber)
                    CallNumber = lngCallNumber.ToString("0##-####")
                Case 7
                    Dim lngCallNumber As Long = CLng(CallNumber)
                    ' Seven digits map straight onto the pattern: 5551234 becomes "555-1234".
                    CallNumber = lngCallNumber.ToString("###-####")
                Case 8
                    Dim lngCallNumber As Long = CLng(CallNumber)
                    ' Eight digits are padded to ten, so the area-code brackets begin with a zero.
                    CallNumber = lngCallNumber.ToString("(00#) ###-####")
                Case 9
                    Dim lngCallNumber As Long = CLng(CallNumber)
                    CallNumber = lngCallNumber.ToString("(0##) ###-####")
                Case 10
                    Dim lngCallNumber As Long = CLng(CallNumber)
                    CallNumber = lngCallNumber.ToString("(000) ###-####")
                Case 11
                    Dim lngCallNumber As Long = CLng(CallNumber)
                    ' An 11-digit number that keeps its first digit is shown with that digit set
                    ' apart before the bracketed area code.
                    CallNumber = lngCallNumber.ToString("# (###) ###-####")
            End Select
        End If

        'Get the values needed to try to derive the time of the call
        Try
            ' The day is the last two characters of the date and the month the rest, so "0822"
            ' gives day "22" and month "08". A date shorter than two characters makes Mid throw.
            ' The Catch then leaves the parts empty, and the call falls back to Now.
            CallDay = Mid(CallDate, Len(CallDate) - 1)
            ' With a two-character day, 4 - 2 = 2 characters are taken for the month, so a
            ' four-digit MMDD value is assumed.
            CallMonth = Mid(CallDate, 1, 4 - Len(CallDay))

            ' The time is split the same way: "0245" gives minute "45" and hour "02".
            CallMinute = Mid(CallTime, Len(CallTime) - 1)
            ' The same four-digit assumption holds for HHMM. A three-digit time such as "245"
            ' gives minute "45" and hour "24".
            CallHour = Mid(CallTime, 1, 4 - Len(CallMinute))
        Catch ex As Exception

        End Try
        ' The year is not in the record, so the current year is joined in. The string is then
        ' checked against the current culture's date rules.
        If IsDate(CallMonth & "/" & CallDay & "/" & Year(Now()) & " " & CallHour & ":" & CallMinute) Then
            ' The same string is handed to the DateTime parameter and converted there by VB's
            ' implicit conversion.
            HandlePhoneCall(CallMonth & "/" & CallDay & "/" & Year(Now()) & " " & CallHour & ":" & CallMinute, CallName, CallNumber)
        Else
            ' Any malformed, missing or unparsable date or time leaves the call stamped with the
            ' moment it was processed.
            HandlePhoneCall(Now(), CallName, CallNumber)
        End If

    End Sub

    Private Sub SerialPort1_ErrorReceived(ByVal sender As Object, ByVal e As System.IO.Ports.SerialErrorReceivedEventArgs) Handles SerialPort1.ErrorReceived

    End Sub

    ''' <summary>
    ''' Runs for the life of the program. Mono's SerialPort never raises DataReceived, so the port
    ''' is polled while it is open. Each complete line is looked at once: the DATE=, TIME=, NMBR=
    ''' and NAME= lines make up one record, which goes to ProcessCallerIDData when its NAME= line
    ''' ends, and chatter such as OK and RING is dropped.
    ''' </summary>
    Private Sub PollSerialPort()
        ' The loop never exits, so it must run on its own thread and not on the form's thread.
        Dim LineEnd As Integer
        Dim Line As String
        Dim CallerIDRecord As String = ""

        ' SerialData is a form field that carries a partial line from one poll to the next until
        ' its terminator arrives.
        SerialData = ""
        Do
            Try
                ' When the port is closed, reading is skipped, but text already buffered is still
                ' split into lines.
                If SerialPort1.IsOpen AndAlso SerialPort1.BytesToRead > 0 Then
                    SerialData &= SerialPort1.ReadExisting()
                End If
                ' Either CR or LF ends a line. A CR LF pair therefore yields an empty line between
                ' them, which matches no key and is dropped.
                LineEnd = SerialData.IndexOfAny(New Char() {ControlChars.Cr, ControlChars.Lf})
                Do While LineEnd > -1
                    Line = SerialData.Substring(0, LineEnd).Trim
                    ' Exactly one terminator character is removed with the line, and the rest
                    ' stays in the buffer for the next pass.
                    SerialData = SerialData.Substring(LineEnd + 1)
                    ' A new DATE= throws away any earlier record that never reached its NAME=
                    ' line.
                    If Line.StartsWith("DATE=") Then CallerIDRecord = ""
                    If Line.StartsWith("DATE=") Or Line.StartsWith("TIME=") Or Line.StartsWith("NMBR=") Or Line.StartsWith("NAME=") Then
                        CallerIDRecord &= Line & vbCrLf
                    End If
                    ' A record without a DATE= line is still sent once NAME= ends it, carrying
                    ' whatever TIME= and NMBR= lines came before.
                    If Line.StartsWith("NAME=") Then
                        ' This runs on the polling thread, so the pauses inside HandlePhoneCall
                        ' hold up reading, and incoming bytes wait in the port until it returns.
                        ProcessCallerIDData(CallerIDRecord)
                        CallerIDRecord = ""
                    End If
                    LineEnd = SerialData.IndexOfAny(New Char() {ControlChars.Cr, ControlChars.Lf})
                Loop
            Catch ex As Exception
            End Try
            ' Exceptions are swallowed so one bad read or parse does not stop polling, and a 100
            ' ms pause separates passes.
            Thread.Sleep(100)
        Loop
    End Sub

    Private Sub SerialPort1_PinChanged(ByVal sender As System.Object, ByVal e As System.IO.Ports.SerialPinChangedEventArgs) Handles SerialPort1.PinChanged

        Select Case e.EventType
            Case SerialPinChange.Ring

                ' A separate thread runs HandleRING so the pin event returns at once, even though
                ' the Do Not Disturb path waits two seconds.
                Dim tHandleRING As New Threading.Thread(AddressOf HandleRING)
                tHandleRING.Start()

            Case SerialPinChange.DsrChanged

            Case SerialPinChange.CtsChanged

            Case SerialPinChange.CDChanged

            Case SerialPinChange.Break

        End Select

    End Sub


    ''' <summary>
    ''' Each ring tells clients about it and plays the tone. In Do Not Disturb mode the line is also
    ''' taken and dropped while the background shows red.
    ''' </summary>
    Private Sub HandleRING()
        Try
            SendDataToClients("STATUS_RING") 'Send status to clients
            PlayRingTone()
            If mnuDND.Checked Then

                Me.BackgroundImage = picBGRed.Image


                Try
                    'Send an ATH1 to the port
                    SendATCommand(SerialPort1, "ATH1", "")
                    System.Threading.Thread.Sleep(2000) 'Wait two seconds
                    'Send an ATH0 to the port
                    SendATCommand(SerialPort1, "ATH0", "")
                Catch ex As Exception
                End Try

                ' The standard background is restored even if the AT commands threw, because their
                ' errors are caught in the inner Try.
                Me.BackgroundImage = picBGStandard.Image


            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Call monitoring is paused for as long as the modal dialog is open and resumed after it
    ''' closes and is disposed. The other configuration items follow the same order.
    ''' </summary>
    Private Sub mnuToolsCallLimitConfig_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuToolsCallLimitConfig.Click
        DoStopWaitForCalls("Not Monitoring Calls - Configuring")
        ConfigCallerLimits.ShowDialog()
        ConfigCallerLimits.Dispose()
        DoWaitForCalls()
    End Sub

    Private Sub mnuToolsAutoHangup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuToolsAutoHangup.Click
        DoStopWaitForCalls("Not Monitoring Calls - Configuring")
        ConfigAutoHangup.ShowDialog()
        ConfigAutoHangup.Dispose()
        DoWaitForCalls()
    End Sub

    Private Sub mnuToolsNameChange_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuToolsNameChange.Click
        DoStopWaitForCalls("Not Monitoring Calls - Configuring")
        ConfigNameCorrect.ShowDialog()
        ConfigNameCorrect.Dispose()
        DoWaitForCalls()
    End Sub

    Private Sub mnuToolsEmailAlerts_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuToolsEmailAlerts.Click
        DoStopWaitForCalls("Not Monitoring Calls - Configuring")
        ConfigEmailAlerts.ShowDialog()
        ConfigEmailAlerts.Dispose()
        DoWaitForCalls()
    End Sub

    ''' <summary>
    ''' The steps run in a fixed order: status shown, call info filled, auto-correct applied before
    ''' display, filters and notifications run, logs updated, clients told, then a pause, list
    ''' update and reset. An exception at any step silently skips all later steps, including
    ''' HideStatus.
    ''' </summary>
    Private Sub HandlePhoneCall(ByVal CallDateTime As DateTime, ByVal CallerName As String, ByVal CallerNumber As String)

        Dim PCI As PhoneCallInfo
        PCI = New PhoneCallInfo

        Try

            ShowStatus()

            ' The stored time is always the moment of handling, formatted as "M/dd/yyyy h:mm:ss
            ' tt".
            PCI.CallDateTime = Now.ToString("M/dd/yyyy h:mm:ss tt")

            PCI.CallerName = CallerName
            PCI.CallerPhoneNumber = CallerNumber

            'Determine if the call matches an auto-correct call listing
            'If so, set the values to the auto correct values.
            HandleAutoCorrect(PCI)

            ' The labels are set after HandleAutoCorrect, so they show the corrected name and
            ' number when a correction applies.
            lblCallerName.Text = PCI.CallerName
            lblCallerNumber.Text = PCI.CallerPhoneNumber

            ' HandleLimitCaller and HandleAutoHangup both get the serial port and run before any
            ' notification or log step sees the call info.
            HandleLimitCaller(SerialPort1, PCI)

            'Auto hang up capability
            HandleAutoHangup(SerialPort1, Me, PCI)



            'Try to send notification of the incoming call if configured to do so
            HandleEmailNotify(PCI)
            HandleNetMessengerNotify(PCI)

            'Update the recent and history call logs
            UpdateRecentCallLog(PCI)
            UpdateHistoryCallLog(PCI)

            'Notify all the connected clients with caller info
            NotifyClientsOfCallDetails(PCI)

            ' The caller stays on screen for six seconds, and the calling thread is blocked for
            ' that time.
            Threading.Thread.Sleep(6000)

            lblCallerName.Text = "Waiting..."
            lblCallerNumber.Text = ""

            'Add the call as a new item at the top of the list
            Dim NewLItem As ListViewItem = lvwRecentCalls.Items.Insert(0, "")
            ' A new item holds only its own text as subitem 0, so the name and number are added.
            ' The Else covers an item that already has three subitems.
            If NewLItem.SubItems.Count < 2 Then
                NewLItem.SubItems.Add(PCI.CallerName)
                NewLItem.SubItems.Add(PCI.CallerPhoneNumber)
            Else
                NewLItem.SubItems(1).Text = PCI.CallerName
                NewLItem.SubItems(2).Text = PCI.CallerPhoneNumber
            End If
            NewLItem = Nothing

            Me.BackgroundImage = picBGStandard.Image

            'Update the number of recent calls on the screen
            If Not dsRecentCalls Is Nothing Then
                If dsRecentCalls.Tables.Count > 0 Then
                    If Not dsRecentCalls.Tables(0) Is Nothing Then
                        If dsRecentCalls.Tables(0).Rows.Count > 0 Then
                            ' One row gives the singular text and more rows give, for example, "3
                            ' new calls".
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

            'Sleep for just a second to make sure everything can catch up
            System.Threading.Thread.Sleep(1000)

            'Send status to clients
            SendDataToClients("STATUS_CONNECTED")

            HideStatus()

        Catch ex As Exception

        End Try

        Try
            PCI = Nothing
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' The message is built only when at least one client socket exists. Its 15 fields are joined
    ''' with "|" in a fixed order, so clients must read them by position and any change of order
    ''' changes what they receive.
    ''' </summary>
    Private Sub NotifyClientsOfCallDetails(ByVal PCI As PhoneCallInfo)
        'Notify all clients
        If Not arryClientSockets Is Nothing Then
            If arryClientSockets.Length > 0 Then

                Dim CallInfoMessage As String
                'Create the call info message
                CallInfoMessage = PCI.AutoCorrectName & "|" & PCI.AutoCorrectPhoneNumber & "|" & PCI.AutoHangup & "|" & _
                PCI.CallDateTime & "|" & PCI.CallerExceededCallLimit & "|" & PCI.CallerName & "|" & PCI.CallerPhoneNumber & "|" & _
                PCI.EmailRecipients & "|" & PCI.EmailSendAttempted & "|" & PCI.EmailSendSuccessful & "|" & PCI.NetMessengerRecipients & "|" & _
                PCI.NetMessengerSendAttempted & "|" & PCI.NetMessengerSendSuccessful & "|" & PCI.OriginalName & "|" & PCI.OriginalPhoneNumber

                SendDataToClients(CallInfoMessage)

            End If
        End If
    End Sub

    ''' <summary>
    ''' Turning the mode on starts the blinking timer. Turning it off stops the timer and clears the
    ''' label so it does not stay stuck on "DND".
    ''' </summary>
    Private Sub mnuDND_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDND.Click

        'Toggle the checkbox
        mnuDND.Checked = Not mnuDND.Checked

        If mnuDND.Checked Then
            ToolTip1.SetToolTip(lblDND, Application.ProductName & " is in Do Not Disturb mode." & vbNewLine & "All incoming calls will be hung up on and Caller ID information will not be displayed")
            tmrFlashDND.Enabled = True
        Else
            ToolTip1.SetToolTip(lblDND, "")
            tmrFlashDND.Enabled = False
            lblDND.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' Each tick swaps the label between "DND" and empty text, which makes it blink.
    ''' </summary>
    Private Sub tmrFlashDND_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrFlashDND.Tick
        If lblDND.Text = "" Then
            lblDND.Text = "DND"
        Else
            lblDND.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' The recent-calls tooltip embeds gApplicationStartTime as text, so this must run after that
    ''' value is set.
    ''' </summary>
    Private Sub SetupToolTips()

        ToolTip1.SetToolTip(lblDND, "")
        ToolTip1.SetToolTip(cmdClose, "Exit " & Application.ProductName)
        ToolTip1.SetToolTip(cmdMenu, "Menu")
        ToolTip1.SetToolTip(imgRunning, Application.ProductName & " is running")
        ToolTip1.SetToolTip(imgPing, "Communicating with the server")
        mnuTest.ToolTipText = "Test your configured settings."
        mnuExit.ToolTipText = "Exit " & Application.ProductName & "."
        mnuViewAllCalls.ToolTipText = "View all calls in the call log."
        mnuViewRecentCalls.ToolTipText = "View all calls received since the last time " & Application.ProductName & " was started (" & gApplicationStartTime & ")."
        mnuDND.ToolTipText = "Toggle between Normal and Do Not Disturb modes" & vbCrLf & "In Do Not Disturb mode, all incoming calls will be hung up on and Caller ID information will not be displayed."
        mnuToolsSettings.ToolTipText = "Configure modem and other settings that affect the behavior of " & Application.ProductName & "."
        mnuToolsAutoHangup.ToolTipText = "Filter who should be allowed to call."
        mnuToolsCallLimitConfig.ToolTipText = "Limit the number of times a given call should be allowed."
        mnuToolsEmailAlerts.ToolTipText = "Configure email notifications of received calls."
        mnuToolsNameChange.ToolTipText = "Configure custom display info for given callers."
        mnuHelpAbout.ToolTipText = "View info about " & Application.ProductName & "."
        mnuHelpIndex.ToolTipText = "View help regarding the use of " & Application.ProductName & "."
        mnuHelpSearch.ToolTipText = "Search for help regarding the use of " & Application.ProductName & "."

    End Sub

    Private Sub picRecentCallsTab_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        mnuViewRecentCalls_Click(sender, e)
    End Sub

    ''' <summary>
    ''' Only a click inside the rectangle X 35 to 110, Y 319 to 333 of the picture opens the panel.
    ''' This is the same area that MouseMove highlights.
    ''' </summary>
    Private Sub picRecentCalls_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picRecentCalls.Click
        'Handle the div selection screen if one exists.  Will ask if the user wants to see recent calls or history calls
        If (CType(e, MouseEventArgs).X <= 110 And CType(e, MouseEventArgs).Y <= 333) AndAlso (CType(e, MouseEventArgs).X >= 35 And CType(e, MouseEventArgs).Y >= 319) Then
            mnuViewRecentCalls_Click(sender, e)
        End If
    End Sub

    Private Sub picRecentCalls_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles picRecentCalls.MouseLeave
        picRecentCalls.BackgroundImage = picRecentCallsStandard.Image
    End Sub

    Private Sub picRecentCalls_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picRecentCalls.MouseMove
        Dim IsSpecialMouseOver As Boolean = False
        ' The image is swapped only when it differs from the current one, so moving inside the
        ' same area does not force repeated repaints.
        If (e.X <= 110 And e.Y <= 333) AndAlso (e.X >= 35 And e.Y >= 319) Then IsSpecialMouseOver = True
        If IsSpecialMouseOver Then
            If picRecentCalls.BackgroundImage IsNot picRecentCallsMouseOver.Image Then
                picRecentCalls.BackgroundImage = picRecentCallsMouseOver.Image
                Application.DoEvents()
            End If
        Else
            If picRecentCalls.BackgroundImage IsNot picRecentCallsStandard.Image Then
                picRecentCalls.BackgroundImage = picRecentCallsStandard.Image
                Application.DoEvents()
            End If
        End If
    End Sub

    Private Sub tmrCurrentDateTime_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrCurrentDateTime.Tick
        ' The clock shows minutes only, for example "Aug 22, ... 2:45 PM" style, with no seconds.
        lblCurrentDateTime.Text = Format(Now, "MMM dd, yyyy h:mm tt")
    End Sub

    Private Sub picRecentCalls_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs)

    End Sub

    ''' <summary>
    ''' Dragging moves the window only up and down. X is pinned so the right edge meets the primary
    ''' screen's right edge, and Y is the cursor's screen Y minus the point where the window was
    ''' grabbed.
    ''' </summary>
    Private Sub frmMain_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove

        'Only move if the mouse is held down
        If e.Button = Windows.Forms.MouseButtons.Left Then
            IsMovingWindow = True
            Dim pt As New Point
            pt.X = Screen.PrimaryScreen.Bounds.Right - MyBase.Width
            pt.Y = Cursor.Position.Y - LastMouseDownY

            'The form position needs to be onscreen
            If pt.Y > 0 And (pt.Y + MyBase.Height) < Screen.PrimaryScreen.Bounds.Height Then
                IsLegitShowHide = True
                MyBase.Location = pt
                SaveLastPosition()
                IsLegitShowHide = False
            ElseIf pt.Y < 0 Then
                IsLegitShowHide = True
                pt.Y = 0
                MyBase.Location = pt
                SaveLastPosition()
                IsLegitShowHide = False
            ElseIf (pt.Y + MyBase.Height) > Screen.PrimaryScreen.Bounds.Height Then
                ' IsLegitShowHide is True only for the span of the move and the save in each
                ' branch.
                IsLegitShowHide = True
                pt.Y = Screen.PrimaryScreen.Bounds.Height - MyBase.Height
                MyBase.Location = pt
                SaveLastPosition()
                IsLegitShowHide = False
            End If


        End If

    End Sub

    Private Sub frmMain_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        ' The drag keeps the point where the window was grabbed.
        If e.Button = Windows.Forms.MouseButtons.Left Then LastMouseDownY = e.Y
    End Sub

    Private Sub frmMain_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp

        IsMovingWindow = False

    End Sub

    ''' <summary>
    ''' Only the top position is stored, as "YPosition" under a Settings subkey of
    ''' HKEY_CLASSES_ROOT, since X is always recomputed from the screen edge. It is written on every
    ''' drag step, and any registry error is ignored.
    ''' </summary>
    Private Sub SaveLastPosition()
        'Save the current location
        Dim rkSoftware, rkSettings As Microsoft.Win32.RegistryKey
        Try
            rkSoftware = Microsoft.Win32.Registry.ClassesRoot.CreateSubKey("Elsalix Software")
            rkSettings = rkSoftware.CreateSubKey("Settings")
            rkSettings.SetValue("YPosition", Me.Top)
            rkSettings.Close()
            rkSettings = Nothing
            rkSoftware.Close()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' A negative top means the panel is hidden, so it slides down to 0. Otherwise it slides up to
    ''' -318, and the window shrinks once the panel arrives there.
    ''' </summary>
    Private Sub mnuViewRecentCalls_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuViewRecentCalls.Click
        Dim tSlide As New Thread(AddressOf SlideRecentCallsPanel)
        If picRecentCalls.Top < 0 Then
            ' The window grows to hold Panel1 before the list slides down into it.
            Me.Height = Panel1.Top + Panel1.Height
            ' The target goes in as an Object because the thread runs a method that takes one
            ' parameter.
            tSlide.Start(0)
        Else
            tSlide.Start(-318)
        End If
    End Sub

    ''' <summary>
    ''' From -318 to 0, the panel takes 15 steps of 20 pixels to reach -18, where the gap of 18 ends
    ''' the loop, and the last call snaps it to 0.
    ''' </summary>
    Private Sub SlideRecentCallsPanel(ByVal TopPos As Object)
        Dim CurrentPos As Integer = picRecentCalls.Top
        ' The panel moves 20 pixels a step, then lands on TopPos.
        Do While Math.Abs(CInt(TopPos) - CurrentPos) > 20
            CurrentPos += CInt(IIf(CInt(TopPos) > CurrentPos, 20, -20))
            SetRecentCallsPanelTopPos(CurrentPos)
            Thread.Sleep(10)
        Loop
        SetRecentCallsPanelTopPos(CInt(TopPos))
    End Sub

    ''' <summary>
    ''' Invoke runs the change on the form's thread and waits for it, so each slide step finishes
    ''' before the next sleep.
    ''' </summary>
    Private Sub SetRecentCallsPanelTopPos(ByVal TopPos As Integer)
        'This is the thread-safe call
        If MyBase.InvokeRequired Then
            'Marshal the call from this thread to the main thread
            Dim args(0) As Object
            args(0) = TopPos
            Me.Invoke(New SetRecentCallsPanelTopPosDelegate(AddressOf SetRecentCallsPanelTopPosActual), args)
        Else
            SetRecentCallsPanelTopPosActual(TopPos)
        End If

    End Sub

    ''' <summary>
    ''' The list is shown only when the panel rests fully at 0. The window height of 154 is restored
    ''' only at exactly -318.
    ''' </summary>
    Private Sub SetRecentCallsPanelTopPosActual(ByVal TopPos As Integer)
        picRecentCalls.Top = TopPos
        If TopPos = 0 Then
            lvwRecentCalls.Visible = True
        Else
            If lvwRecentCalls.Visible = True Then lvwRecentCalls.Visible = False
            If TopPos = -318 Then
                Me.Height = 154
            End If
        End If
    End Sub

    ''' <summary>
    ''' The same marshalling pattern as the panel setter, with no arguments to pass.
    ''' </summary>
    Private Sub ShowImgPing()
        'This is the thread-safe call
        If MyBase.InvokeRequired Then
            'Marshal the call from this thread to the main thread
            Me.Invoke(New ShowImgPingDelegate(AddressOf ShowImgPingActual))
        Else
            ShowImgPingActual()
        End If
    End Sub

    Private Sub ShowImgPingActual()
        imgPing.Visible = True
    End Sub

    ''' <summary>
    ''' Only authenticated clients receive the message. A client whose send fails is disconnected,
    ''' shut down, closed and set to Nothing, each step in its own Try so one failure does not skip
    ''' the rest.
    ''' </summary>
    Private Sub SendDataToClients(ByVal sMessage As String)
        Try
            ' The loop runs from the last index to the first. A Nothing array throws on Length,
            ' the outer Try catches it, and cleanup still runs.
            For i As Integer = arryClientSockets.Length - 1 To 0 Step -1
                If arryClientSockets(i).IsAuthenticated AndAlso Not SendDataToClient(arryClientSockets(i).workSocket, sMessage) Then
                    Try
                        arryClientSockets(i).workSocket.Disconnect(False)
                    Catch ex As Exception

                    End Try
                    Try
                        arryClientSockets(i).workSocket.Shutdown(System.Net.Sockets.SocketShutdown.Both)
                    Catch ex As Exception

                    End Try
                    Try
                        arryClientSockets(i).workSocket.Close()
                    Catch ex As Exception

                    End Try
                    Try
                        arryClientSockets(i).workSocket = Nothing
                    Catch ex As Exception

                    End Try
                End If
            Next
        Catch ex As Exception

        End Try
        ' Cleanup runs after every broadcast and drops the sockets that were just closed, along
        ' with any others that are no longer connected.
        CleanUpClientSocketObjects()
    End Sub

    ''' <summary>
    ''' True means only that the socket reported itself connected and Send did not throw. ASCII
    ''' encoding turns any non-ASCII character, such as an accented name, into "?".
    ''' </summary>
    Private Function SendDataToClient(ByVal s As System.Net.Sockets.Socket, ByVal sMessage As String) As Boolean
        Dim bytes() As Byte
        Try
            bytes = System.Text.Encoding.ASCII.GetBytes(sMessage)
            If s.Connected Then
                s.Send(bytes, bytes.Length, System.Net.Sockets.SocketFlags.None)
                Return True
            End If
            Return False
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The array is rebuilt in the same order, keeping only entries whose socket exists and is
    ''' connected. If none remain, arryClientSockets becomes Nothing, which the callers check for.
    ''' Only ExecutionEngineException is caught here, so any other exception reaches the caller.
    ''' </summary>
    Private Sub CleanUpClientSocketObjects()
        Dim i As Integer
        Dim tmpClientSockets() As StateObject = Nothing
        Try
            If Not arryClientSockets Is Nothing AndAlso arryClientSockets.Length > 0 Then
                For i = 0 To arryClientSockets.Length - 1
                    If Not arryClientSockets(i) Is Nothing AndAlso Not arryClientSockets(i).workSocket Is Nothing AndAlso arryClientSockets(i).workSocket.Connected Then
                        If Not tmpClientSockets Is Nothing Then
                            If tmpClientSockets.Length > 0 Then
                                ' The new upper bound equals the old Length, so each kept socket
                                ' grows the temporary array by one.
                                ReDim Preserve tmpClientSockets(tmpClientSockets.Length)
                            Else
                                ReDim tmpClientSockets(0)
                            End If
                        Else
                            ReDim tmpClientSockets(0)
                        End If
                        tmpClientSockets(UBound(tmpClientSockets)) = arryClientSockets(i)
                    End If
                Next
                arryClientSockets = tmpClientSockets
            End If
        Catch ex As ExecutionEngineException

        End Try
        tmpClientSockets = Nothing
    End Sub

    Private Sub sckListener_ConnectRequest(ByVal IAR As IAsyncResult)
        Dim ListenerSocket As System.Net.Sockets.Socket = Nothing
        Dim NewSocket As System.Net.Sockets.Socket
        NewSocket = Nothing
        Dim sResponse As String = ""
        Try
            ListenerSocket = CType(IAR.AsyncState, System.Net.Sockets.Socket)
            ' EndAccept completes this accept. Any failure before the re-arm below is caught so
            ' the re-arm still runs.
            NewSocket = sckListener.EndAccept(IAR)
            If Not NewSocket Is Nothing Then
                If Not arryClientSockets Is Nothing Then
                    If arryClientSockets.Length > 0 Then
                        ' Each accepted socket is appended at the new last index, next to the
                        ' entries already held.
                        ReDim Preserve arryClientSockets(arryClientSockets.Length)
                    Else
                        ReDim arryClientSockets(0)
                    End If
                Else
                    ReDim arryClientSockets(0)
                End If
                Dim NewClient As New StateObject
                NewClient.workSocket = NewSocket
                arryClientSockets(UBound(arryClientSockets)) = NewClient
                ' The header ends with a blank line, so anything sent after it reaches the client
                ' as body text.
                sResponse = "HTTP/1.1 200 OK" & vbCrLf & "Content-encoding: text/html" & vbCrLf & "Content-Length: 99999999999" & vbCrLf & vbCrLf
                Dim State As StateObject
                ' Every connection gets the header. When no remote user name or password is set, the
                ' client is authenticated at once and STATUS_CONNECTED follows, so SendDataToClients
                ' reaches it. Both branches start receiving before sending, each into a separate
                ' StateObject from the one stored in the array.
                If Not (gRemoteUserName = "") Or Not (gRemotePassword = "") Then
                    State = New StateObject
                    State.workSocket = NewSocket
                    NewSocket.BeginReceive(State.buffer, 0, State.buffer.Length, System.Net.Sockets.SocketFlags.None, New AsyncCallback(AddressOf ServerSocket_Receive), State)
                    SendDataToClient(NewSocket, sResponse)
                Else
                    NewClient.IsAuthenticated = True
                    sResponse &= "STATUS_CONNECTED"
                    State = New StateObject
                    State.workSocket = NewSocket
                    NewSocket.BeginReceive(State.buffer, 0, State.buffer.Length, System.Net.Sockets.SocketFlags.None, New AsyncCallback(AddressOf ServerSocket_Receive), State)
                    SendDataToClient(NewSocket, sResponse)
                End If
            End If
        Catch ex As Exception

        End Try
        Try
            ' Accepting is re-armed after each connection, so only one accept is pending at a
            ' time, and the listener socket is passed back as the state for the next callback.
            ListenerSocket.BeginAccept(New AsyncCallback(AddressOf sckListener_ConnectRequest), sckListener)
        Catch ex As Exception

        End Try
    End Sub


End Class
