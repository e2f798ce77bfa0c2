' Holds the shared state and helpers of a modem caller-ID monitor. Configuration.xml is read into
' module-level globals, the serial modem is set up to report caller ID, and four DataSets backed
' by XML files hold recent calls, call history, auto-correct rules and auto-hangup rules.
' LoadConfiguredSettings must run before WaitForCalls, which opens the port from those globals.
' Each Initialize routine must run after its DataSet is assigned and before any handler reads
' Tables(0). A PhoneCallInfo passed by reference carries one call through HandleAutoCorrect,
' HandleAutoHangup and the two log updaters, and each updater rewrites its whole XML file. Errors
' are mostly swallowed, so failure shows only as a False result or unchanged data.
Imports System.IO
Imports System.IO.Ports
Imports System.Windows.Forms
Imports Microsoft.Win32
Imports System.Text

Module modGeneral
    'SENTRY
    Public gApplicationStartTime As String
    ''' <summary>
    ''' When True, WaitForCalls leaves the serial port alone, and LoadConfiguredSettings requires
    ''' only a non-blank RemoteHost.
    ''' </summary>
    Public gActingAsClient As Boolean
    Public gRemoteHost As String
    Public gProxyAddress As String
    ''' <summary>
    ''' Set to 0 when the configured value is not numeric; left unchanged when the column is null.
    ''' </summary>
    Public gProxyPort As Integer
    Public gProxyUsername As String
    Public gProxyPassword As String

    'Configuration Settings
    Public gConfig_ComPort As String
    Public gConfig_DataBits As Integer
    ''' <summary>
    ''' A Double so that 1.5 can be held. Validation and WaitForCalls both compare it exactly
    ''' against 0, 1, 1.5 and 2.
    ''' </summary>
    Public gConfig_StopBits As Double
    Public gConfig_Parity As String
    Public gConfig_PortSpeed As Integer
    ''' <summary>
    ''' Written to the modem right after the port opens. LoadConfiguredSettings accepts only eight
    ''' exact strings here.
    ''' </summary>
    Public gConfig_CIDEnableCommand As String

    'Application Data Pools
    Public dsRecentCalls As DataSet
    ''' <summary>
    ''' These DataSets are declared without New, so each must be assigned an instance before its
    ''' Initialize routine or any handler runs. All code here uses only Tables(0) of each.
    ''' </summary>
    Public dsHistoryCalls As DataSet
    Public dsAutoCorrect As DataSet
    Public dsAutoHangup As DataSet

    'ALLOW REMOTE MAINTENANCE
    Public gAllowRemoteConnections As Boolean = False
    Public gRemoteUserName As String = ""
    ''' <summary>
    ''' Holds the decoded text, not the Base64 form stored in Configuration.xml.
    ''' </summary>
    Public gRemotePassword As String = ""

    'Application Shutdown Values
    Public AppIsShuttingDown As Boolean = False

    ''' <summary>
    ''' Carries one call through the handlers here, which take it ByRef so that their changes reach
    ''' the caller. Its field names match the log columns one for one, and the Update routines copy
    ''' each field into the column of the same name.
    ''' </summary>
    Structure PhoneCallInfo
        Public CallerName As String
        Public CallerPhoneNumber As String
        ''' <summary>
        ''' Kept as text and parsed with CDate whenever a date or time part is needed, so it must
        ''' stay in a form the current culture can parse.
        ''' </summary>
        Public CallDateTime As String
        'Application Control
        Public AutoHangup As Boolean
        Public CallerExceededCallLimit As Boolean
        Public AutoCorrectName As Boolean
        Public AutoCorrectPhoneNumber As Boolean
        ''' <summary>
        ''' Filled only when an auto-correct rule rewrites the name or number, and then holds the
        ''' value from just before that rule.
        ''' </summary>
        Public OriginalName As String
        Public OriginalPhoneNumber As String
        Public EmailSendAttempted As Boolean
        Public EmailRecipients As String
        Public EmailSendSuccessful As Boolean
        Public NetMessengerSendAttempted As Boolean
        Public NetMessengerRecipients As String
        Public NetMessengerSendSuccessful As Boolean
    End Structure

    ''' <summary>
    ''' Its five field names match the columns that InitializeAutoCorrect creates and
    ''' HandleAutoCorrect reads.
    ''' </summary>
    Structure AutoCorrectInfo
        Public SelectedFieldToAnalyze As Int32
        Public SelectedOperator As Int32
        Public SelectedSearchCriteria As String
        Public SelectedFieldToChange As Int32
        Public SelectedOutputValue As String
    End Structure

    ''' <summary>
    ''' Configures the serial port from the loaded globals, opens it and sends the caller-ID enable
    ''' command. Returns True once that command was written, or at once in client mode. On an
    ''' exception, such as a port that is missing or in use, it returns False and passes the
    ''' exception message back through ReturnErrorText. If the port opens but the command is not
    ''' sent, it returns False with ReturnErrorText unchanged and the port left open.
    ''' </summary>
    Public Function WaitForCalls(ByRef MSCommCtrl As SerialPort, Optional ByRef ReturnErrorText As String = "") As Boolean
        'Clear The SERIAL PORT Buffer If NEEDED
        Try
            ' Closing first lets PortName and the other settings below be changed, which
            ' SerialPort refuses while the port is open.
            If MSCommCtrl.IsOpen Then
                MSCommCtrl.Close()
            End If
        Catch ex As Exception
            'DO NOTHING SINCE THE PORT IS CREATED
            'AT THE START OF THE THREAD/METHOD CALL
        End Try

        'LISTEN FOR CALLS
        Try
            ' In client mode the serial port is not touched and the call reports success.
            If gActingAsClient = False Then
                With MSCommCtrl
                    .PortName = gConfig_ComPort
                    .BaudRate = gConfig_PortSpeed
                    .DataBits = gConfig_DataBits
                    ' LoadConfiguredSettings accepts any casing, so the name is matched as
                    ' "Even", whatever its casing.
                    Select Case StrConv(gConfig_Parity, VbStrConv.ProperCase)
                        Case "Even"
                            .Parity = Parity.Even
                        Case "Odd"
                            .Parity = Parity.Odd
                        Case "None"
                            .Parity = Parity.None
                        Case "Mark"
                            .Parity = Parity.Mark
                        Case "Space"
                            .Parity = Parity.Space
                        Case Else
                            .Parity = Parity.None
                    End Select
                    ' Select Case on a Double compares exactly, so a value read as 1.5 matches
                    ' Case 1.5.
                    Select Case gConfig_StopBits
                        Case 0
                            .StopBits = StopBits.None
                        Case 1
                            .StopBits = StopBits.One
                        Case 1.5
                            .StopBits = StopBits.OnePointFive
                        Case 2
                            .StopBits = StopBits.Two
                        Case Else
                            .StopBits = StopBits.None
                    End Select
                    ' Open must follow all the property settings so that they take effect on this
                    ' connection.
                    .Open()
                    ' Success is reported only when the enable command was written; otherwise the
                    ' function falls through with its default False.
                    If SendATCommand(MSCommCtrl, gConfig_CIDEnableCommand) = True Then
                        WaitForCalls = True
                        Exit Function
                    End If
                End With
            Else
                WaitForCalls = True
            End If
        Catch ex As Exception
            'ERROR CONNECTING TO SERIAL PORT
            ReturnErrorText = ex.Message
        End Try


    End Function


    ''' <summary>
    ''' Writes one command to an open port and returns True. A closed port or a write exception
    ''' gives False. Nothing is read back from the modem, so True means only that the text was
    ''' handed to the port.
    ''' </summary>
    Public Function SendATCommand(ByRef MSCommCtrl As SerialPort, ByVal ATCommand As String, Optional ByRef ReturnError As String = "") As Boolean
        Try
            'SEND A AT-COMMAND TO THE SPECIFIED MODEM
            If MSCommCtrl.IsOpen = True Then
                ' WriteLine appends the port's NewLine after the given text, so with the default
                ' NewLine a line feed follows the CR LF added here.
                MSCommCtrl.WriteLine(ATCommand & vbCrLf)
                SendATCommand = True
            End If
        Catch ex As Exception
            'HANDLE THE ERROR
        End Try
    End Function

    ''' <summary>
    ''' Reads the first row of the Configuration table in Configuration.xml into the globals, then
    ''' returns True only if the settings pass validation. In client mode that means a non-blank
    ''' RemoteHost; otherwise it means a complete set of serial settings from fixed lists. Any
    ''' exception returns False, such as a missing file, a missing column, an empty table or an
    ''' unconvertible number. Globals read before the failure keep their new values.
    ''' </summary>
    Public Function LoadConfiguredSettings() As Boolean
        Dim dsTmp As New DataSet
        Dim tmpTable As DataTable
        Dim tmpRow As DataRow

        LoadConfiguredSettings = False

        If Not (dsTmp Is Nothing) Then
            Try
                'Load Default Configuration Values
                dsTmp.ReadXml("Configuration.xml", XmlReadMode.Auto)
                If dsTmp.Tables.Count > 0 Then
                    If dsTmp.Tables.Contains("Configuration") = True Then
                        tmpTable = dsTmp.Tables("Configuration")
                        If Not (tmpTable Is Nothing) Then
                            ' Only Rows(0) is read; an empty table throws here and further rows
                            ' are ignored.
                            tmpRow = tmpTable.Rows(0)
                            ' A DBNull value leaves the global at whatever it held before, so a
                            ' repeated call keeps earlier values for empty fields. Each named
                            ' column must exist in the table, or the lookup throws.
                            If Not (IsDBNull(tmpRow("CommPort"))) Then
                                gConfig_ComPort = tmpRow("CommPort").ToString
                            End If
                            If Not (IsDBNull(tmpRow("DataBits"))) Then
                                gConfig_DataBits = CInt(tmpRow("DataBits").ToString)
                            End If
                            If Not (IsDBNull(tmpRow("StopBits"))) Then
                                gConfig_StopBits = CDbl(tmpRow("StopBits").ToString)
                            End If
                            If Not (IsDBNull(tmpRow("Parity"))) Then
                                gConfig_Parity = tmpRow("Parity").ToString
                            End If
                            If Not (IsDBNull(tmpRow("PortSpeed"))) Then
                                gConfig_PortSpeed = CInt(tmpRow("PortSpeed").ToString)
                            End If
                            If Not (IsDBNull(tmpRow("CIDEnableCommand"))) Then
                                gConfig_CIDEnableCommand = tmpRow("CIDEnableCommand").ToString
                            End If
                            If Not (IsDBNull(tmpRow("ActAsClient"))) Then
                                ' CBool accepts "True" or "False" text and numeric text, where "0"
                                ' gives False and any other number gives True.
                                gActingAsClient = CBool(tmpRow("ActAsClient").ToString)
                            End If
                            If Not (IsDBNull(tmpRow("RemoteHost"))) Then
                                gRemoteHost = tmpRow("RemoteHost").ToString
                            End If
                            If Not (IsDBNull(tmpRow("ProxyAddress"))) Then
                                gProxyAddress = tmpRow("ProxyAddress").ToString
                            End If
                            If Not (IsDBNull(tmpRow("ProxyPort"))) Then
                                ' A non-numeric port such as "none" becomes 0 instead of throwing
                                ' as CInt would, so a bad proxy port does not fail the load.
                                If IsNumeric(tmpRow("ProxyPort").ToString) Then
                                    gProxyPort = CInt(tmpRow("ProxyPort").ToString)
                                Else
                                    gProxyPort = 0
                                End If
                            End If
                            If Not (IsDBNull(tmpRow("ProxyUsername"))) Then
                                gProxyUsername = tmpRow("ProxyUsername").ToString
                            End If
                            If Not (IsDBNull(tmpRow("ProxyPassword"))) Then
                                gProxyPassword = tmpRow("ProxyPassword").ToString
                            End If
                            If Not (IsDBNull(tmpRow("AllowRemoteConnections"))) Then
                                gAllowRemoteConnections = CBool(tmpRow("AllowRemoteConnections"))
                            End If
                            If Not (IsDBNull(tmpRow("RemoteUserName"))) Then
                                gRemoteUserName = tmpRow("RemoteUserName").ToString
                            End If
                            If Not (IsDBNull(tmpRow("RemotePassword"))) Then
                                ' The stored value is Base64 text, decoded to bytes that are then
                                ' read as ASCII. Blank or whitespace-only text gives an empty
                                ' password. Invalid Base64 throws, which fails the whole load
                                ' before validation runs.
                                If tmpRow("RemotePassword").ToString.Trim <> "" Then
                                    gRemotePassword = Encoding.ASCII.GetString(System.Convert.FromBase64String(tmpRow("RemotePassword").ToString))
                                Else
                                    gRemotePassword = ""
                                End If
                            Else
                                gRemotePassword = ""
                            End If
                            ' Validation runs only after every column has been read, and each
                            ' nested check must pass for the result to become True.
                            If gActingAsClient = True Then
                                If gRemoteHost.Trim <> "" Then
                                    LoadConfiguredSettings = True
                                End If
                            Else
                                If gConfig_ComPort <> "" Then
                                    ' In Like, # matches exactly one digit. After trimming and
                                    ' upper-casing, " com12" passes as COM12, while "COM" and
                                    ' "COM1000" fail.
                                    If gConfig_ComPort.Trim.ToUpper Like "COM#" Or _
                                    gConfig_ComPort.Trim.ToUpper Like "COM##" Or _
                                    gConfig_ComPort.Trim.ToUpper Like "COM###" Then
                                        ' Data bits must be 4 to 8, and stop bits one of 0, 1, 1.5
                                        ' or 2. Parity is compared upper-cased, so "even" passes.
                                        If gConfig_DataBits = 4 Or gConfig_DataBits = 5 Or gConfig_DataBits = 6 Or gConfig_DataBits = 7 Or gConfig_DataBits = 8 Then
                                            If gConfig_StopBits = 0 Or gConfig_StopBits = 1 Or gConfig_StopBits = 1.5 Or gConfig_StopBits = 2 Then
                                                If gConfig_Parity.ToUpper = "EVEN" Or gConfig_Parity.ToUpper = "ODD" Or gConfig_Parity.ToUpper = "NONE" Or gConfig_Parity.ToUpper = "MARK" Or gConfig_Parity.ToUpper = "SPACE" Then
                                                    ' The speed must be one of these ten standard baud
                                                    ' rates; for example, 14400 fails.
                                                    If gConfig_PortSpeed = 300 Or gConfig_PortSpeed = 600 Or gConfig_PortSpeed = 1200 Or gConfig_PortSpeed = 2400 Or gConfig_PortSpeed = 4800 Or gConfig_PortSpeed = 9600 Or gConfig_PortSpeed = 19200 Or gConfig_PortSpeed = 38400 Or gConfig_PortSpeed = 57600 Or gConfig_PortSpeed = 115200 Then
                                                        ' The caller-ID command must equal one of these
                                                        ' eight strings exactly, including case, so
                                                        ' "at+vcid=1" fails.
                                                        If gConfig_CIDEnableCommand = "AT+VCID=1" Or gConfig_CIDEnableCommand = "AT%CCID=1" Or gConfig_CIDEnableCommand = "AT%CCID=2" Or gConfig_CIDEnableCommand = "AT#CID=1" Or gConfig_CIDEnableCommand = "AT#CID=2" Or gConfig_CIDEnableCommand = "AT+CID=1" Or gConfig_CIDEnableCommand = "AT#CC1" Or gConfig_CIDEnableCommand = "AT*ID1" Then
                                                            LoadConfiguredSettings = True
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                            'DEALLOCATE MEMORY
                            tmpRow = Nothing
                        End If
                    End If
                End If
            Catch ex As Exception
                'ERROR READING CONFIGURATION DATA
            End Try
        End If

        'CLEAN MEMORY ALLOCATIONS
        Try
            ' Each cleanup step has its own Try so that one failure does not skip the rest. When
            ' the read failed before tmpTable was assigned, Dispose throws and the exception is
            ' ignored.
            tmpTable.Dispose()
        Catch ex As Exception
            'DO NOTHING
        End Try
        Try
            tmpTable = Nothing
        Catch ex As Exception
            'DO NOTHING
        End Try
        Try
            dsTmp.Dispose()
        Catch ex As Exception
            'DO NOTHING
        End Try
        Try
            dsTmp = Nothing
        Catch ex As Exception
            'DO NOTHING
        End Try
    End Function

    ''' <summary>
    ''' Copies the embedded RING resource stream into Ring.wav in the user's temp folder and plays
    ''' that file. All errors are swallowed, so a failure simply means no sound.
    ''' </summary>
    Public Sub PlayRingTone()
        Dim bBuffer() As Byte
        Dim fs As FileStream

        ' Length is a Long. The buffer is sized to the whole resource, so a 40000-byte stream
        ' gives indices 0 to 39999.
        ReDim bBuffer(CInt(My.Resources.Resource1.RING.Length - 1))

        Try
            ' OpenOrCreate reuses an existing Ring.wav and writes from its start.
            fs = New FileStream(My.Computer.FileSystem.SpecialDirectories.Temp & "\Ring.wav", FileMode.OpenOrCreate)
            If Not (fs Is Nothing) Then
                ' Read may return fewer bytes than requested. In that case nothing is written or
                ' played, and only the cleanup below runs.
                If My.Resources.Resource1.RING.Read(bBuffer, 0, bBuffer.Length) = bBuffer.Length Then
                    fs.Write(bBuffer, 0, bBuffer.Length)

                    'RELEASE MEMORY ALLOCATIONS
                    Try
                        bBuffer = Nothing
                    Catch ex As Exception
                        'DO NOTHING
                    End Try
                    Try
                        ' The file is closed before Play so the player finds the complete data on
                        ' disk.
                        fs.Close()
                    Catch ex As Exception
                        'DO NOTHING
                    End Try
                    Try
                        fs.Dispose()
                    Catch ex As Exception
                        'DO NOTHING
                    End Try
                    Try
                        fs = Nothing
                    Catch ex As Exception
                        'DO NOTHING
                    End Try

                    ' Audio.Play with only a path plays in the background, so this returns without
                    ' waiting for the sound to finish.
                    My.Computer.Audio.Play(My.Computer.FileSystem.SpecialDirectories.Temp & "\Ring.wav")
                End If
            End If
        Catch ex As Exception

        End Try

        'RELEASE MEMORY ALLOCATIONS
        Try
            bBuffer = Nothing
        Catch ex As Exception
            'DO NOTHING
        End Try
        ' Runs on every path. After the success path fs is already Nothing, so Close and Dispose
        ' throw and are ignored. After an earlier failure, these steps release the file.
        Try
            fs.Close()
        Catch ex As Exception
            'DO NOTHING
        End Try
        Try
            fs.Dispose()
        Catch ex As Exception
            'DO NOTHING
        End Try
        Try
            fs = Nothing
        Catch ex As Exception
            'DO NOTHING
        End Try

    End Sub

    Public Sub InitializeRecentCalls()
        ' Nothing is loaded from disk here. The columns are added whether or not the table already
        ' existed, so a second call on the same DataSet throws a DuplicateNameException. Columns
        ' added by name alone are String columns.
        If dsRecentCalls.Tables.Count = 0 Then
            dsRecentCalls.Tables.Add(New DataTable("Recent_Calls"))
        End If
        '+BUILD FRONT-END COLUMNS
        dsRecentCalls.Tables(0).Columns.Add("CallerName")
        dsRecentCalls.Tables(0).Columns.Add("CallerPhoneNumber")
        dsRecentCalls.Tables(0).Columns.Add("CallDateTime")
        '+APPLICATION CONTROL COLUMNS
        dsRecentCalls.Tables(0).Columns.Add("AutoHangup")
        dsRecentCalls.Tables(0).Columns.Add("CallerExceededCallLimit")
        dsRecentCalls.Tables(0).Columns.Add("AutoCorrectName")
        dsRecentCalls.Tables(0).Columns.Add("AutoCorrectPhoneNumber")
        dsRecentCalls.Tables(0).Columns.Add("OriginalName")
        dsRecentCalls.Tables(0).Columns.Add("OriginalPhoneNumber")
        dsRecentCalls.Tables(0).Columns.Add("EmailSendAttempted")
        dsRecentCalls.Tables(0).Columns.Add("EmailRecipients")
        dsRecentCalls.Tables(0).Columns.Add("EmailSendSuccessful")
        dsRecentCalls.Tables(0).Columns.Add("NetMessengerSendAttempted")
        dsRecentCalls.Tables(0).Columns.Add("NetMessengerRecipients")
        dsRecentCalls.Tables(0).Columns.Add("NetMessengerSendSuccessful")
    End Sub

    ''' <summary>
    ''' Loads the saved call history, or builds an empty table with the same fifteen columns as the
    ''' recent-calls table when no table could be read.
    ''' </summary>
    Public Sub InitializeHistoryCalls()
        'LOAD CONFIGURED DATA
        Try
            ' XmlReadMode.Auto reads the inline schema that UpdateHistoryCallLog writes, so a
            ' reloaded table keeps its column names and types.
            dsHistoryCalls.ReadXml("CallHistory.xml", XmlReadMode.Auto)
        Catch ex As Exception
            ' A log that is there but cannot be read is kept under another name, since the next
            ' call writes a new CallHistory.xml.
            Try
                If File.Exists("CallHistory.xml") Then File.Copy("CallHistory.xml", "CallHistory.unreadable.xml", True)
            Catch
            End Try
        End Try
        ' Columns are built only for a fresh table. A table loaded from file keeps its saved
        ' columns, and UpdateHistoryCallLog writes by column name into Tables(0).
        If dsHistoryCalls.Tables.Count = 0 Then
            dsHistoryCalls.Tables.Add(New DataTable("Call_History"))
            '+BUILD FRONT-END COLUMNS
            dsHistoryCalls.Tables(0).Columns.Add("CallerName")
            dsHistoryCalls.Tables(0).Columns.Add("CallerPhoneNumber")
            dsHistoryCalls.Tables(0).Columns.Add("CallDateTime")
            '+APPLICATION CONTROL COLUMNS
            dsHistoryCalls.Tables(0).Columns.Add("AutoHangup")
            dsHistoryCalls.Tables(0).Columns.Add("CallerExceededCallLimit")
            dsHistoryCalls.Tables(0).Columns.Add("AutoCorrectName")
            dsHistoryCalls.Tables(0).Columns.Add("AutoCorrectPhoneNumber")
            dsHistoryCalls.Tables(0).Columns.Add("OriginalName")
            dsHistoryCalls.Tables(0).Columns.Add("OriginalPhoneNumber")
            dsHistoryCalls.Tables(0).Columns.Add("EmailSendAttempted")
            dsHistoryCalls.Tables(0).Columns.Add("EmailRecipients")
            dsHistoryCalls.Tables(0).Columns.Add("EmailSendSuccessful")
            dsHistoryCalls.Tables(0).Columns.Add("NetMessengerSendAttempted")
            dsHistoryCalls.Tables(0).Columns.Add("NetMessengerRecipients")
            dsHistoryCalls.Tables(0).Columns.Add("NetMessengerSendSuccessful")
        End If
    End Sub

    ''' <summary>
    ''' Loads the saved auto-correct rules, or an empty five-column rule table, for
    ''' HandleAutoCorrect to read by column name.
    ''' </summary>
    Public Sub InitializeAutoCorrect()
        'LOAD CONFIGURED DATA
        Try
            dsAutoCorrect.ReadXml("AutoCallCorrections.xml", XmlReadMode.Auto)
        Catch ex As Exception
            'IGNORE ANY ERRORS HERE
        End Try
        ' The rule table is built only when the file gave no table; read errors are treated the
        ' same as a missing file.
        If dsAutoCorrect.Tables.Count = 0 Then
            dsAutoCorrect.Tables.Add(New DataTable("Call_Corrections"))
            '+BUILD FRONT-END COLUMNS
            dsAutoCorrect.Tables(0).Columns.Add("SelectedFieldToAnalyze")
            dsAutoCorrect.Tables(0).Columns.Add("SelectedOperator")
            dsAutoCorrect.Tables(0).Columns.Add("SelectedSearchCriteria")
            dsAutoCorrect.Tables(0).Columns.Add("SelectedFieldToChange")
            dsAutoCorrect.Tables(0).Columns.Add("SelectedOutputValue")
        End If
    End Sub

    ''' <summary>
    ''' Loads the saved auto-hangup rules, or an empty three-column rule table, for HandleAutoHangup
    ''' to read by column name.
    ''' </summary>
    Public Sub InitializeAutoHangup()
        'LOAD CONFIGURED DATA
        Try
            dsAutoHangup.ReadXml("AutoDisconnectConfig.xml", XmlReadMode.Auto)
        Catch ex As Exception
            'IGNORE ANY ERRORS HERE
        End Try
        If dsAutoHangup.Tables.Count = 0 Then
            dsAutoHangup.Tables.Add(New DataTable("AutoDisconnect"))
            '+BUILD FRONT-END COLUMNS
            dsAutoHangup.Tables(0).Columns.Add("SelectedFieldToAnalyze")
            dsAutoHangup.Tables(0).Columns.Add("SelectedOperator")
            dsAutoHangup.Tables(0).Columns.Add("SelectedSearchCriteria")
        End If
    End Sub

    ''' <summary>
    ''' Applies every auto-correct rule in table order to the call passed ByRef. Each matching rule
    ''' replaces the name, number, date or time with its output value. Later rules test the values
    ''' left by earlier ones, so rule order matters.
    ''' </summary>
    Public Sub HandleAutoCorrect(ByRef PCI As PhoneCallInfo)
        Dim tmpCheckValue As String
        Dim fieldToCheck As Integer
        Dim tmpOperator As Integer
        Dim tmpCriteria As String
        Dim tmpFieldToChange As Integer
        Dim tmpOutputValue As String
        Dim runAutoCorrect As Boolean
        Dim tmpDR As DataRow

        Try
            ' Any exception inside this loop is caught outside it, so one bad rule or an
            ' unparsable date stops every remaining rule for this call.
            For Each tmpDR In dsAutoCorrect.Tables(0).Rows

                fieldToCheck = -1
                tmpOperator = -1
                tmpCriteria = ""
                tmpFieldToChange = -1
                tmpOutputValue = ""
                runAutoCorrect = False

                'GET DATA FROM THE AUTO-CORRECT ROW
                If Not (IsDBNull(tmpDR("SelectedFieldToAnalyze"))) Then
                    ' Columns built by InitializeAutoCorrect are String columns, so CType converts
                    ' text such as "2" to 2. Text that is not a number throws.
                    fieldToCheck = CType(tmpDR("SelectedFieldToAnalyze"), Int32)
                End If
                If Not (IsDBNull(tmpDR("SelectedOperator"))) Then
                    tmpOperator = CType(tmpDR("SelectedOperator"), Int32)
                End If
                If Not (IsDBNull(tmpDR("SelectedSearchCriteria"))) Then
                    tmpCriteria = CType(tmpDR("SelectedSearchCriteria"), String)
                End If
                If Not (IsDBNull(tmpDR("SelectedFieldToChange"))) Then
                    tmpFieldToChange = CType(tmpDR("SelectedFieldToChange"), Int32)
                End If
                If Not (IsDBNull(tmpDR("SelectedOutputValue"))) Then
                    tmpOutputValue = CType(tmpDR("SelectedOutputValue"), String)
                End If

                ' A rule whose field, operator or target value is missing keeps -1 and is skipped.
                ' The criteria and output may be empty.
                If fieldToCheck > -1 And tmpOperator > -1 And tmpFieldToChange > -1 Then
                    ' Codes 0 to 3 select the name, the number, the date part or the time part of
                    ' CallDateTime.
                    Select Case fieldToCheck
                        Case 0
                            tmpCheckValue = PCI.CallerName
                        Case 1
                            tmpCheckValue = PCI.CallerPhoneNumber
                        Case 2
                            ' CDate parses the text in the current culture, and the date is
                            ' compared in M/dd/yyyy form, so criteria must use that layout.
                            tmpCheckValue = Format(CDate(PCI.CallDateTime), "M/dd/yyyy")
                        Case 3
                            tmpCheckValue = Format(CDate(PCI.CallDateTime), "h:mm:ss tt")
                    End Select

                    Select Case tmpOperator
                        Case 0  'STARTS WITH
                            ' Both sides are upper-cased, so matching ignores case. Like treats
                            ' characters such as *, ?, # and [ in the criteria as wildcards.
                            ' Criteria "555" becomes the pattern "555*", which matches "5551234"
                            ' but not "1555".
                            If tmpCheckValue.ToUpper Like tmpCriteria.ToUpper & "*" Then runAutoCorrect = True
                        Case 1  'DOES NOT START WITH
                            If Not tmpCheckValue.ToUpper Like tmpCriteria.ToUpper & "*" Then runAutoCorrect = True
                        Case 2  'CONTAINS STRING
                            ' InStr returns a 1-based position, or 0 when the text is absent. An
                            ' empty criteria returns 1, so "contains" then matches every value and
                            ' "does not contain" matches none.
                            If InStr(tmpCheckValue.ToUpper, tmpCriteria.ToUpper, CompareMethod.Binary) > 0 Then runAutoCorrect = True
                        Case 3  'DOES NOT CONTAIN STRING
                            If InStr(tmpCheckValue.ToUpper, tmpCriteria.ToUpper, CompareMethod.Binary) = 0 Then runAutoCorrect = True
                        Case 4  'ENDS WITH
                            If tmpCheckValue.ToUpper Like "*" & tmpCriteria.ToUpper Then runAutoCorrect = True
                        Case 5  'DOES NOT END WITH
                            If Not tmpCheckValue.ToUpper Like "*" & tmpCriteria.ToUpper Then runAutoCorrect = True
                        Case 6  'EXACTLY MATCHES
                            If tmpCheckValue.ToUpper = tmpCriteria.ToUpper Then runAutoCorrect = True
                        Case 7  'DOES NOT EQUAL
                            If tmpCheckValue.ToUpper <> tmpCriteria.ToUpper Then runAutoCorrect = True
                    End Select

                    If runAutoCorrect = True Then
                        Select Case tmpFieldToChange
                            Case 0
                                PCI.AutoCorrectName = True
                                ' The current name is saved first. With two matching name rules,
                                ' OriginalName holds the result of the first rule, not the name
                                ' the modem reported.
                                PCI.OriginalName = PCI.CallerName
                                PCI.CallerName = tmpOutputValue
                            Case 1
                                PCI.AutoCorrectPhoneNumber = True
                                PCI.OriginalPhoneNumber = PCI.CallerPhoneNumber
                                PCI.CallerPhoneNumber = tmpOutputValue
                            Case 2
                                ' When the output parses as a date, a call time other than exactly
                                ' midnight is kept: a call at 2:15:00 PM becomes the output date
                                ' followed by " 2:15:00 PM". A midnight call, or an output that is
                                ' not a date, takes the output as given. A non-date value makes
                                ' later date or time rules throw.
                                If IsDate(tmpOutputValue) Then
                                    If CType(PCI.CallDateTime, DateTime).Hour > 0 Or CType(PCI.CallDateTime, DateTime).Minute > 0 Or CType(PCI.CallDateTime, DateTime).Second > 0 Then
                                        PCI.CallDateTime = tmpOutputValue & " " & Format((CDate(PCI.CallDateTime)), "h:mm:ss tt")
                                    Else
                                        PCI.CallDateTime = tmpOutputValue
                                    End If
                                Else
                                    PCI.CallDateTime = tmpOutputValue
                                End If
                            Case 3
                                ' A time output is appended to the call's date in M/dd/yyyy form.
                                ' A new time of 9:00 AM gives that date followed by " 9:00 AM".
                                If IsDate(tmpOutputValue) Then
                                    If CType(PCI.CallDateTime, DateTime).Month > 0 Or CType(PCI.CallDateTime, DateTime).Day > 0 Or CType(PCI.CallDateTime, DateTime).Year > 0 Then
                                        PCI.CallDateTime = Format((CDate(PCI.CallDateTime)), "M/dd/yyyy") & " " & tmpOutputValue
                                    Else
                                        PCI.CallDateTime = tmpOutputValue
                                    End If
                                Else
                                    PCI.CallDateTime = tmpOutputValue
                                End If
                        End Select
                    End If
                End If

            Next
        Catch ex As Exception
            'APPLICATION ERROR
        End Try

    End Sub

    ''' <summary>
    ''' Evaluates auto-hangup rules with the same field and operator codes as HandleAutoCorrect. On
    ''' the first match it answers and then drops the line through SerialPort1, and returns True.
    ''' Returns False when no rule matches or an exception stops the loop.
    ''' </summary>
    Public Function HandleAutoHangup(ByVal SerialPort1 As SerialPort, ByRef f As frmMain, ByRef PCI As PhoneCallInfo) As Boolean
        Dim tmpCheckValue As String
        Dim fieldToCheck As Integer
        Dim tmpOperator As Integer
        Dim tmpCriteria As String
        Dim runAutoHangup As Boolean
        Dim tmpDR As DataRow

        Try
            For Each tmpDR In dsAutoHangup.Tables(0).Rows

                fieldToCheck = -1
                tmpOperator = -1
                tmpCriteria = ""
                runAutoHangup = False

                'GET DATA FROM THE AUTO-HANGUP ROW
                If Not (IsDBNull(tmpDR("SelectedFieldToAnalyze"))) Then
                    fieldToCheck = CType(tmpDR("SelectedFieldToAnalyze"), Int32)
                End If
                If Not (IsDBNull(tmpDR("SelectedOperator"))) Then
                    tmpOperator = CType(tmpDR("SelectedOperator"), Int32)
                End If
                If Not (IsDBNull(tmpDR("SelectedSearchCriteria"))) Then
                    tmpCriteria = CType(tmpDR("SelectedSearchCriteria"), String)
                End If

                ' A rule with no field or no operator keeps -1 and is skipped.
                If fieldToCheck > -1 And tmpOperator > -1 Then
                    Select Case fieldToCheck
                        Case 0
                            tmpCheckValue = PCI.CallerName
                        Case 1
                            tmpCheckValue = PCI.CallerPhoneNumber
                        Case 2
                            tmpCheckValue = Format(CDate(PCI.CallDateTime), "M/dd/yyyy")
                        Case 3
                            tmpCheckValue = Format(CDate(PCI.CallDateTime), "h:mm:ss tt")
                    End Select

                    Select Case tmpOperator
                        Case 0  'STARTS WITH
                            If tmpCheckValue.ToUpper Like tmpCriteria.ToUpper & "*" Then runAutoHangup = True
                        Case 1  'DOES NOT START WITH
                            If Not tmpCheckValue.ToUpper Like tmpCriteria.ToUpper & "*" Then runAutoHangup = True
                        Case 2  'CONTAINS STRING
                            If InStr(tmpCheckValue.ToUpper, tmpCriteria.ToUpper, CompareMethod.Binary) > 0 Then runAutoHangup = True
                        Case 3  'DOES NOT CONTAIN STRING
                            If InStr(tmpCheckValue.ToUpper, tmpCriteria.ToUpper, CompareMethod.Binary) = 0 Then runAutoHangup = True
                        Case 4  'ENDS WITH
                            If tmpCheckValue.ToUpper Like "*" & tmpCriteria.ToUpper Then runAutoHangup = True
                        Case 5  'DOES NOT END WITH
                            If Not tmpCheckValue.ToUpper Like "*" & tmpCriteria.ToUpper Then runAutoHangup = True
                        Case 6  'EXACTLY MATCHES
                            If tmpCheckValue.ToUpper = tmpCriteria.ToUpper Then runAutoHangup = True
                        Case 7  'DOES NOT EQUAL
                            If tmpCheckValue.ToUpper <> tmpCriteria.ToUpper Then runAutoHangup = True
                    End Select

                    If runAutoHangup = True Then
                        Try
                            ' The form's background is switched to the picBGRed image before the
                            ' modem commands are sent.
                            f.BackgroundImage = f.picBGRed.Image
                            ' ATA and ATH are the Hayes answer and hang-up commands. The line is
                            ' answered, held for two seconds, then dropped, and Sleep blocks the
                            ' calling thread for that whole time.
                            SendATCommand(SerialPort1, "ATA")
                            System.Threading.Thread.Sleep(2000)
                            SendATCommand(SerialPort1, "ATH")
                            PCI.AutoHangup = True
                        Catch ex As Exception

                        End Try
                        ' The result is True once a rule matched, even if the form or modem steps
                        ' threw. PCI.AutoHangup is set only when all the steps before it finished.
                        HandleAutoHangup = True
                        ' Leaving after the first match means later rules are never evaluated, and
                        ' the line is dropped at most once per call.
                        GoTo ExitMethod
                    End If
                End If
            Next
ExitMethod:
        Catch ex As Exception
            'APPLICATION ERROR
        End Try
    End Function

    Public Function HandleLimitCaller(ByVal SerialPort1 As SerialPort, ByRef PCI As PhoneCallInfo) As Boolean

    End Function

    Public Sub HandleEmailNotify(ByRef PCI As PhoneCallInfo)

    End Sub

    Public Sub HandleNetMessengerNotify(ByRef PCI As PhoneCallInfo)

    End Sub

    ''' <summary>
    ''' Appends one row built from every PhoneCallInfo field, then rewrites RecentCalls.xml in full
    ''' with its schema. A write failure is ignored, and the row then exists only in memory.
    ''' </summary>
    Public Sub UpdateRecentCallLog(ByRef PCI As PhoneCallInfo)
        Dim tmpNewRow As DataRow

        tmpNewRow = dsRecentCalls.Tables(0).NewRow
        If Not (tmpNewRow Is Nothing) Then
            tmpNewRow("CallerName") = PCI.CallerName
            tmpNewRow("CallerPhoneNumber") = PCI.CallerPhoneNumber
            tmpNewRow("CallDateTime") = PCI.CallDateTime
            ' The columns built by InitializeRecentCalls are String columns, so Boolean fields are
            ' stored as the text "True" or "False".
            tmpNewRow("AutoHangup") = PCI.AutoHangup
            tmpNewRow("CallerExceededCallLimit") = PCI.CallerExceededCallLimit
            tmpNewRow("AutoCorrectName") = PCI.AutoCorrectName
            tmpNewRow("AutoCorrectPhoneNumber") = PCI.AutoCorrectPhoneNumber
            tmpNewRow("OriginalName") = PCI.OriginalName
            tmpNewRow("OriginalPhoneNumber") = PCI.OriginalPhoneNumber
            tmpNewRow("EmailSendAttempted") = PCI.EmailSendAttempted
            tmpNewRow("EmailRecipients") = PCI.EmailRecipients
            tmpNewRow("EmailSendSuccessful") = PCI.EmailSendSuccessful
            tmpNewRow("NetMessengerSendAttempted") = PCI.NetMessengerSendAttempted
            tmpNewRow("NetMessengerRecipients") = PCI.NetMessengerRecipients
            tmpNewRow("NetMessengerSendSuccessful") = PCI.NetMessengerSendSuccessful

            dsRecentCalls.Tables(0).Rows.Add(tmpNewRow)
        End If

        Try
            dsRecentCalls.WriteXml("RecentCalls.xml", XmlWriteMode.WriteSchema)
        Catch ex As Exception

        End Try

        'CLEAR MEMORY ALLOCATION
        Try
            tmpNewRow = Nothing
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Works like UpdateRecentCallLog, but for the history table and CallHistory.xml. Because the
    ''' schema is written too, InitializeHistoryCalls gets the same columns back when it next reads
    ''' the file.
    ''' </summary>
    Public Sub UpdateHistoryCallLog(ByRef PCI As PhoneCallInfo)
        Dim tmpNewRow As DataRow

        tmpNewRow = dsHistoryCalls.Tables(0).NewRow
        If Not (tmpNewRow Is Nothing) Then
            tmpNewRow("CallerName") = PCI.CallerName
            tmpNewRow("CallerPhoneNumber") = PCI.CallerPhoneNumber
            tmpNewRow("CallDateTime") = PCI.CallDateTime
            tmpNewRow("AutoHangup") = PCI.AutoHangup
            tmpNewRow("CallerExceededCallLimit") = PCI.CallerExceededCallLimit
            tmpNewRow("AutoCorrectName") = PCI.AutoCorrectName
            tmpNewRow("AutoCorrectPhoneNumber") = PCI.AutoCorrectPhoneNumber
            tmpNewRow("OriginalName") = PCI.OriginalName
            tmpNewRow("OriginalPhoneNumber") = PCI.OriginalPhoneNumber
            tmpNewRow("EmailSendAttempted") = PCI.EmailSendAttempted
            tmpNewRow("EmailRecipients") = PCI.EmailRecipients
            tmpNewRow("EmailSendSuccessful") = PCI.EmailSendSuccessful
            tmpNewRow("NetMessengerSendAttempted") = PCI.NetMessengerSendAttempted
            tmpNewRow("NetMessengerRecipients") = PCI.NetMessengerRecipients
            tmpNewRow("NetMessengerSendSuccessful") = PCI.NetMessengerSendSuccessful

            dsHistoryCalls.Tables(0).Rows.Add(tmpNewRow)
        End If

        Try
            dsHistoryCalls.WriteXml("CallHistory.xml", XmlWriteMode.WriteSchema)
        Catch ex As Exception

        End Try

        'CLEAR MEMORY ALLOCATION
        Try
            tmpNewRow = Nothing
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Rewrites the rule file that InitializeAutoCorrect reads, including the schema so the column
    ''' layout survives the reload. Failures are ignored.
    ''' </summary>
    Public Sub SaveAutoCorrectConfiguration()
        Try
            dsAutoCorrect.WriteXml("AutoCallCorrections.xml", XmlWriteMode.WriteSchema)
        Catch ex As Exception
            'ERROR SAVING DATA
        End Try
    End Sub

    ''' <summary>
    ''' Rewrites the rule file that InitializeAutoHangup reads, with its schema. A failed write
    ''' leaves the earlier file in place without any notice.
    ''' </summary>
    Public Sub SaveAutoHangupConfiguration()
        Try
            dsAutoHangup.WriteXml("AutoDisconnectConfig.xml", XmlWriteMode.WriteSchema)
        Catch ex As Exception
            'ERROR SAVING DATA
        End Try
    End Sub
End Module
