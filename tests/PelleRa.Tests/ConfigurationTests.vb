''' <summary>The start-up configuration: what Settings writes, LoadConfiguredSettings accepts.</summary>
Public Class ConfigurationTests

    ''' <summary>
    ''' Checks that values entered in the Settings dialog and saved with its OK button come back
    ''' through LoadConfiguredSettings into the g globals, both for a host and for a client. Also
    ''' checks that a missing file, a missing column or an out-of-range value makes
    ''' LoadConfiguredSettings return False.
    ''' </summary>
    <Fact>
    Public Sub HostSettingsAreReadBack()
        NewFolder()
        ' SaveSettings returns False when the dialog is left Canceled after OK, so this assert
        ' also proves the form accepted every value.
        Assert.True(SaveSettings(Sub(s)
                                     s.cmbCommPort.Text = "COM12"
                                     s.cmbDataBits.SelectedItem = "7"
                                     s.cmbStopBits.SelectedItem = "1.5"
                                     s.cmbParity.SelectedItem = "Even"
                                     s.cmbPortSpeed.SelectedItem = "9600"
                                     s.cmbCIDEnableCommand.SelectedItem = "AT#CID=1"
                                 End Sub))

        Assert.True(LoadConfiguredSettings())
        Assert.False(gActingAsClient)
        Assert.Equal("COM12", gConfig_ComPort)
        Assert.Equal(7, gConfig_DataBits)
        Assert.Equal(1.5, gConfig_StopBits)
        Assert.Equal("Even", gConfig_Parity)
        Assert.Equal(9600, gConfig_PortSpeed)
        Assert.Equal("AT#CID=1", gConfig_CIDEnableCommand)
    End Sub

    <Fact>
    Public Sub ClientSettingsAreReadBack()
        NewFolder()
        Assert.True(SaveSettings(Sub(s)
                                     s.chkActAsClient.Checked = True
                                     s.txtRemoteHost.Text = "localhost"
                                     s.txtRemoteUserName.Text = "viewer"
                                     s.txtRemotePassword.Text = "se cret"
                                 End Sub))

        Assert.True(LoadConfiguredSettings())
        Assert.True(gActingAsClient)
        Assert.Equal("localhost", gRemoteHost)
        Assert.Equal("viewer", gRemoteUserName)
        Assert.Equal("se cret", gRemotePassword)
    End Sub

    <Theory>
    <InlineData("no file", Nothing, Nothing)>
    <InlineData("a missing column", "RemotePassword", Nothing)>
    <InlineData("data bits out of range", "<DataBits>8</DataBits>", "<DataBits>9</DataBits>")>
    Public Sub BrokenConfigurationIsRefused(ByVal Fault As String, ByVal Find As String, ByVal ReplaceWith As String)
        NewFolder()
        If Find IsNot Nothing Then
            ' An empty change saves the dialog's defaults to Configuration.xml in the new folder,
            ' and the two faults then edit that file line by line.
            SaveSettings(Sub(s)
                         End Sub)
            Dim Lines() As String = File.ReadAllLines("Configuration.xml")
            If ReplaceWith Is Nothing Then
                ' The column goes from the schema and from the row.
                Lines = Lines.Where(Function(Line) Not Line.Contains(Find)).ToArray()
            Else
                ' Replace turns the saved DataBits value 8 into 9 wherever it appears and leaves
                ' every other line as saved.
                Lines = Lines.Select(Function(Line) Line.Replace(Find, ReplaceWith)).ToArray()
            End If
            File.WriteAllLines("Configuration.xml", Lines)
        End If

        ' The "no file" case reaches here with an empty folder, since NewFolder made that folder
        ' current, and Fault names the case in the failure message.
        Assert.False(LoadConfiguredSettings(), Fault)
    End Sub
End Class
