Imports System.Reflection

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' What the tests share: one host PelleRa window, started once through its own Load on a UI
''' thread of its own, with the modem stand-in at COM3 in the host's working folder.
''' </summary>
Friend Module Support
    Friend ReadOnly Repo As String = FindRepo(AppDomain.CurrentDomain.BaseDirectory)
    Friend HostFolder As String
    Private HostForm As frmMain

    Private Function FindRepo(ByVal Folder As String) As String
        Do Until File.Exists(Path.Combine(Folder, "stubs/modem/modem"))
            Folder = Path.GetDirectoryName(Folder.TrimEnd("/"c))
        Loop
        Return Folder
    End Function

    Friend Function NewFolder() As String
        Dim Folder As String = Path.Combine(Path.GetTempPath(), "pellera-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Folder)
        Directory.SetCurrentDirectory(Folder)
        Return Folder
    End Function

    ''' <summary>Fills in the Settings dialog and presses its OK button.</summary>
    Friend Function SaveSettings(ByVal Change As Action(Of Settings)) As Boolean
        Dim s As New Settings
        s.Show()
        Change(s)
        s.cmdOK.PerformClick()
        SaveSettings = Not s.Canceled
        s.Dispose()
    End Function

    ''' <summary>The host window, with the globals read again from its Configuration.xml.</summary>
    Friend Function UseHost() As frmMain
        If HostForm Is Nothing Then
            HostFolder = NewFolder()
            SaveSettings(Sub(s) s.chkAllowRemoteConnections.Checked = True)
            Process.Start(New ProcessStartInfo("bash", Path.Combine(Repo, "stubs/modem/modem")) With {.WorkingDirectory = HostFolder, .UseShellExecute = False})
            WaitFor(Function() File.Exists(Path.Combine(HostFolder, "COM3")))
            HostForm = StartForm()
            WaitFor(Function() HostForm.lblStatusInfo.Text = "Monitoring calls")
        End If
        ' One call at a time: a test starts once the last call has left the window.
        WaitFor(Function() HostForm.lblCallerName.Text = "" OrElse HostForm.lblCallerName.Text = "Waiting...")
        Directory.SetCurrentDirectory(HostFolder)
        LoadConfiguredSettings()
        gRemoteUserName = ""
        gRemotePassword = ""
        Return HostForm
    End Function

    Friend Function StartForm() As frmMain
        Dim f As frmMain = Nothing
        Dim Shown As New ManualResetEvent(False)
        Dim UIThread As New Thread(Sub()
                                       f = New frmMain
                                       AddHandler f.Shown, Sub() Shown.Set()
                                       Application.Run(f)
                                   End Sub)
        UIThread.SetApartmentState(ApartmentState.STA)
        UIThread.IsBackground = True
        UIThread.Start()
        Assert.True(Shown.WaitOne(60000), "PelleRa did not start")
        Return f
    End Function

    Friend Sub WaitFor(ByVal Condition As Func(Of Boolean), Optional ByVal Seconds As Integer = 40)
        Dim Deadline As DateTime = Now.AddSeconds(Seconds)
        Do
            Try
                If Condition() Then Exit Sub
            Catch ex As Exception
                ' A file that is being rewritten is read again on the next pass.
            End Try
            Thread.Sleep(100)
        Loop While Now < Deadline
        Assert.True(False, "timed out")
    End Sub

    ''' <summary>Hands text to the host as if the modem sent it.</summary>
    Friend Sub SendToHost(ByVal Text As String)
        File.AppendAllText(Path.Combine(HostFolder, "modem.in"), Text)
    End Sub

    Friend Function ModemOutput() As String
        Return File.ReadAllText(Path.Combine(HostFolder, "modem.out"))
    End Function

    Friend Function CallerRecord(ByVal Name As String, ByVal Number As String) As String
        Return "DATE=1215" & vbCrLf & "TIME=0930" & vbCrLf & "NMBR=" & Number & vbCrLf & "NAME=" & Name & vbCrLf
    End Function

    ''' <summary>The rows of a call log file that carry the caller's name.</summary>
    Friend Function LoggedCalls(ByVal LogFile As String, ByVal Name As String) As DataRow()
        Dim ds As New DataSet
        ds.ReadXml(LogFile)
        Return ds.Tables(0).Select("CallerName = '" & Name & "'")
    End Function

    Friend Function OpenForm(Of T As Form)(Optional ByVal Match As Func(Of T, Boolean) = Nothing) As T
        Dim Found As T = Nothing
        WaitFor(Function()
                    Found = Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(Open) Match Is Nothing OrElse Match(Open))
                    Return Found IsNot Nothing
                End Function)
        Return Found
    End Function

    Friend Sub CloseForm(ByVal f As Form)
        f.Invoke(New MethodInvoker(AddressOf f.Close))
    End Sub

    Friend Function CallPrivate(ByVal Target As Object, ByVal Name As String, ByVal ParamArray Args() As Object) As Object
        Return Target.GetType().GetMethod(Name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Target, Args)
    End Function

    Friend Sub Raise(ByVal Target As Control, ByVal Name As String, ByVal Args As EventArgs)
        GetType(Control).GetMethod(Name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Target, New Object() {Args})
    End Sub
End Module
