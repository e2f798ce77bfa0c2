Imports System.IO.Ports
Imports System.Reflection

''' <summary>Calls from the modem: the port, the records, the rules that act on a call.</summary>
Public Class ModemTests

    ''' <summary>
    ''' Drives the shared host window through the modem's text files. SendToHost writes caller
    ''' records that the host reads from its port, and the assertions read back CallHistory.xml,
    ''' RecentCalls.xml, the window's labels and the commands in modem.out. Some tests swap
    ''' dsAutoCorrect, dsAutoHangup or dsHistoryCalls for a fresh DataSet, call a handler directly
    ''' and restore the shared one in Finally. Rules added to the host's own tables are deleted in
    ''' Finally, so later tests see the host's rules unchanged.
    ''' </summary>
    <Fact>
    Public Sub RecordOnThePortBecomesOneLoggedCall()
        UseHost()
        ' The OK, RING and blank lines around the record must be skipped, since the assertions
        ' expect one logged call, not one per RING.
        SendToHost("OK" & vbCrLf & "RING" & vbCrLf & vbCrLf & CallerRecord("PORT CALLER", "5551230001") & vbCrLf & "RING" & vbCrLf)

        WaitFor(Function() LoggedCalls("CallHistory.xml", "PORT CALLER").Length = 1)
        ' Ten digits are shown as the area code in parentheses, then three digits, a hyphen and
        ' four digits.
        Assert.Equal("(555) 123-0001", LoggedCalls("CallHistory.xml", "PORT CALLER")(0)("CallerPhoneNumber"))
        Assert.Single(LoggedCalls("RecentCalls.xml", "PORT CALLER"))
    End Sub

    ''' <summary>
    ''' Seven digits get only the hyphen, an eleven-digit number loses its leading 1 before taking
    ''' the ten-digit form, and text that is not a number is logged as sent.
    ''' </summary>
    <Theory>
    <InlineData("5551234", "555-1234")>
    <InlineData("5551230002", "(555) 123-0002")>
    <InlineData("15551230003", "(555) 123-0003")>
    <InlineData("PRIVATE", "PRIVATE")>
    Public Sub NumbersAreFormatted(ByVal Number As String, ByVal Shown As String)
        UseHost()
        SendToHost(CallerRecord("FORMAT " & Number, Number))

        WaitFor(Function() LoggedCalls("CallHistory.xml", "FORMAT " & Number).Length = 1)
        Assert.Equal(Shown, LoggedCalls("CallHistory.xml", "FORMAT " & Number)(0)("CallerPhoneNumber"))
    End Sub

    <Fact>
    Public Sub NameCorrectionChangesLoggedAndShownName()
        Dim f As frmMain = UseHost()
        Dim Rule As DataRow = dsAutoCorrect.Tables(0).Rows.Add("1", "6", "(555) 123-0004", "0", "KNOWN FRIEND")
        Try
            SendToHost(CallerRecord("STRANGER", "5551230004"))

            WaitFor(Function() f.lblCallerName.Text = "KNOWN FRIEND")
            WaitFor(Function() LoggedCalls("CallHistory.xml", "KNOWN FRIEND").Length = 1)
            ' The log keeps the name from the modem as OriginalName, while CallerName carries the
            ' corrected name.
            Assert.Equal("STRANGER", LoggedCalls("CallHistory.xml", "KNOWN FRIEND")(0)("OriginalName"))
        Finally
            Rule.Delete()
        End Try
    End Sub

    <Fact>
    Public Sub AutoHangupRuleAnswersAndHangsUp()
        UseHost()
        Dim Rule As DataRow = dsAutoHangup.Tables(0).Rows.Add("0", "6", "UNWANTED CALLER")
        ' Only text the host writes after this point is checked, because modem.out keeps the
        ' commands from every earlier test.
        Dim Before As Integer = ModemOutput().Length
        Try
            SendToHost(CallerRecord("UNWANTED CALLER", "5551230005"))

            WaitFor(Function() LoggedCalls("CallHistory.xml", "UNWANTED CALLER").Length = 1)
            Dim Written As String = ModemOutput().Substring(Before)
            ' The host must answer with ATA before it hangs up with ATH, and Written is shown as
            ' the failure message.
            Assert.True(Written.IndexOf("ATA") > -1 AndAlso Written.IndexOf("ATH") > Written.IndexOf("ATA"), Written)
            Assert.Equal("True", LoggedCalls("CallHistory.xml", "UNWANTED CALLER")(0)("AutoHangup"))
        Finally
            Rule.Delete()
        End Try
    End Sub

    ''' <summary>
    ''' Against the name JOHN SMITH, operators 0, 2, 4 and 6 match with JOHN, N SM, SMITH and john
    ''' smith, while 1, 3 and 5 do not match with the same text. Operator 7 matches JANE DOE but not
    ''' JOHN SMITH.
    ''' </summary>
    <Theory>
    <InlineData(0, "JOHN", True)>
    <InlineData(1, "JOHN", False)>
    <InlineData(2, "N SM", True)>
    <InlineData(3, "N SM", False)>
    <InlineData(4, "SMITH", True)>
    <InlineData(5, "SMITH", False)>
    <InlineData(6, "john smith", True)>
    <InlineData(7, "JOHN SMITH", False)>
    <InlineData(7, "JANE DOE", True)>
    Public Sub CorrectionOperators(ByVal SelectedOperator As Integer, ByVal Criteria As String, ByVal Matches As Boolean)
        Dim Saved As DataSet = dsAutoCorrect
        Dim Call1 As New PhoneCallInfo With {.CallerName = "JOHN SMITH", .CallerPhoneNumber = "555-1234", .CallDateTime = "12/15/2026 9:30:00 AM"}
        ' A fresh DataSet keeps the host's own rules out of the result, and after
        ' InitializeAutoCorrect the test adds its one row to Tables(0).
        dsAutoCorrect = New DataSet
        Try
            InitializeAutoCorrect()
            dsAutoCorrect.Tables(0).Rows.Add("0", SelectedOperator.ToString, Criteria, "0", "CHANGED")
            HandleAutoCorrect(Call1)
        Finally
            dsAutoCorrect = Saved
        End Try

        ' HandleAutoCorrect changes CallerName on the PhoneCallInfo it is given, so that object
        ' alone shows whether the rule fired.
        Assert.Equal(Matches, Call1.CallerName = "CHANGED")
    End Sub

    <Theory>
    <InlineData("JOHN SMITH", False)>
    <InlineData("JANE DOE", True)>
    Public Sub HangupOnDoesNotEqual(ByVal CallerName As String, ByVal HangsUp As Boolean)
        Dim f As frmMain = UseHost()
        Dim Saved As DataSet = dsAutoHangup
        Dim Call1 As New PhoneCallInfo With {.CallerName = CallerName, .CallerPhoneNumber = "555-1234", .CallDateTime = "12/15/2026 9:30:00 AM"}
        dsAutoHangup = New DataSet
        Try
            InitializeAutoHangup()
            dsAutoHangup.Tables(0).Rows.Add("0", "7", "JOHN SMITH")
            ' The test never opens this SerialPort and checks only the returned flag.
            Assert.Equal(HangsUp, HandleAutoHangup(New SerialPort(), f, Call1))
        Finally
            dsAutoHangup = Saved
        End Try
    End Sub

    <Fact>
    Public Sub PortThatCannotOpenIsReported()
        Dim f As frmMain = UseHost()
        Dim ErrorText As String = ""
        ' The host folder holds the modem's port as COM3 and has no COM9, so opening COM9 fails.
        gConfig_ComPort = "COM9"
        Try
            Assert.False(WaitForCalls(New SerialPort(), ErrorText))
            Assert.NotEqual("", ErrorText)

            ' BeginInvoke is used because DoWaitForCalls shows a message box that holds the window
            ' thread until CloseForm shuts it, and Invoke would wait on it.
            f.BeginInvoke(New MethodInvoker(Sub() CallPrivate(f, "DoWaitForCalls")))
            Dim Question As Form = OpenForm(Of Form)(Function(Open) Open.GetType().Name = "MessageBoxForm")
            Assert.Equal("Not Monitoring Calls - Error", f.lblStatusInfo.Text)
            Assert.Equal(Color.Red, f.lblStatusInfo.ForeColor)
            CloseForm(Question)
        Finally
            ' Reloading the settings puts COM3 back, and DoWaitForCalls reopens it so later tests
            ' find the host monitoring.
            LoadConfiguredSettings()
            f.Invoke(New MethodInvoker(Sub() CallPrivate(f, "DoWaitForCalls")))
        End Try
        Assert.Equal("Monitoring calls", f.lblStatusInfo.Text)
    End Sub

    <Theory>
    <InlineData(True)>
    <InlineData(False)>
    Public Sub DoNotDisturbHangsUpOnRing(ByVal DoNotDisturb As Boolean)
        Dim f As frmMain = UseHost()
        ' SerialPort raises PinChanged through a non-public method that takes
        ' SerialPinChangedEventArgs, whose constructor is non-public too. Both are reached by
        ' reflection to fake a ring on the host's port.
        Dim RaisePinChanged As MethodInfo = GetType(SerialPort).GetMethods(BindingFlags.NonPublic Or BindingFlags.Instance).First(Function(m) m.GetParameters().Length = 1 AndAlso m.GetParameters()(0).ParameterType Is GetType(SerialPinChangedEventArgs))
        Dim Ring As Object = Activator.CreateInstance(GetType(SerialPinChangedEventArgs), BindingFlags.NonPublic Or BindingFlags.Instance, Nothing, New Object() {SerialPinChange.Ring}, Nothing)
        Dim Before As Integer = ModemOutput().Length
        ' Checked is first set to the opposite, so the click through the menu's own handler is
        ' expected to flip it to DoNotDisturb.
        f.Invoke(New MethodInvoker(Sub() f.mnuDND.Checked = Not DoNotDisturb))
        f.Invoke(New MethodInvoker(Sub() f.mnuDND.PerformClick()))
        Try
            RaisePinChanged.Invoke(f.SerialPort1, New Object() {Ring})

            If DoNotDisturb Then
                WaitFor(Function() ModemOutput().Substring(Before).Contains("ATH0"), 10)
                ' With Do Not Disturb on, the host must go off hook with ATH1 and then hang up
                ' with ATH0.
                Assert.True(ModemOutput().Substring(Before).IndexOf("ATH1") > -1)
                Assert.True(ModemOutput().Substring(Before).IndexOf("ATH0") > ModemOutput().Substring(Before).IndexOf("ATH1"))
            Else
                ' This case has nothing to wait for, so the three seconds are the time in which no
                ' ATH may appear.
                Thread.Sleep(3000)
                Assert.DoesNotContain("ATH", ModemOutput().Substring(Before))
            End If
        Finally
            f.Invoke(New MethodInvoker(Sub() f.mnuDND.Checked = False))
        End Try
    End Sub

    <Fact>
    Public Sub RecordWithoutDateAndTimeIsLoggedAtArrival()
        UseHost()
        ' The record has no DATE or TIME lines, and the call must still be logged with its number
        ' formatted.
        SendToHost("RING" & vbCrLf & "NMBR=5551230009" & vbCrLf & "NAME=NO DATE" & vbCrLf)

        WaitFor(Function() LoggedCalls("CallHistory.xml", "NO DATE").Length = 1)
        Assert.Equal("(555) 123-0009", LoggedCalls("CallHistory.xml", "NO DATE")(0)("CallerPhoneNumber"))
    End Sub

    <Fact>
    Public Sub UnreadableHistoryIsKeptBesideTheNewLog()
        UseHost()
        Dim Saved As DataSet = dsHistoryCalls
        NewFolder()
        ' The file is cut off in the middle of an element, so it cannot be read as XML.
        File.WriteAllText("CallHistory.xml", "<History><Call_History><CallerName>OLD CALLER</CallerName>")
        dsHistoryCalls = New DataSet
        Try
            InitializeHistoryCalls()
            UpdateHistoryCallLog(New PhoneCallInfo With {.CallerName = "NEW CALLER", .CallerPhoneNumber = "555-1234", .CallDateTime = "12/15/2026 9:30:00 AM"})
        Finally
            dsHistoryCalls = Saved
        End Try

        Assert.Single(LoggedCalls("CallHistory.xml", "NEW CALLER"))
        ' The unreadable text must survive in CallHistory.unreadable.xml, while CallHistory.xml is
        ' written anew holding the new call.
        Assert.Contains("OLD CALLER", File.ReadAllText("CallHistory.unreadable.xml"))
    End Sub
End Class
