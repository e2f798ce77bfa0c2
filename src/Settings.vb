''' <summary>
''' Settings edits the modem and remote-access options stored in Configuration.xml, a path relative
''' to the current working directory. On load it fills each control from the first row of the
''' Configuration table, and ReadValue supplies a default for anything absent. On OK it builds a new
''' one-row DataSet from the controls and writes it with its schema, replacing the whole file.
''' Canceled turns False only after that write succeeds, so the caller should check it before
''' reloading settings.
''' </summary>
Public Class Settings
    ''' <summary>
    ''' Starts True so closing with the title-bar button counts as a cancel; only OK, once
    ''' Configuration.xml is written, sets it False.
    ''' </summary>
    Public Canceled As Boolean = True

    Private Sub Settings_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim dsTmp As New DataSet
        Dim tmpRow As DataRow = Nothing

        Try
            ' Start from the saved values. A missing file or column leaves the default.
            dsTmp.ReadXml("Configuration.xml", XmlReadMode.Auto)
            ' A file with no Configuration table or no rows throws here. tmpRow then stays
            ' Nothing, so every ReadValue below returns its default.
            tmpRow = dsTmp.Tables("Configuration").Rows(0)
        Catch ex As Exception
            'NO CONFIGURATION SAVED YET
        End Try

        ' The fields share one Try, in this order. The password is last, so bad Base64 in it
        ' leaves every other control already filled.
        Try
            cmbCommPort.Text = ReadValue(tmpRow, "CommPort", "COM3")
            cmbDataBits.SelectedItem = ReadValue(tmpRow, "DataBits", "8")
            cmbStopBits.SelectedItem = ReadValue(tmpRow, "StopBits", "1")
            cmbParity.SelectedItem = ReadValue(tmpRow, "Parity", "None")
            cmbPortSpeed.SelectedItem = ReadValue(tmpRow, "PortSpeed", "57600")
            cmbCIDEnableCommand.SelectedItem = ReadValue(tmpRow, "CIDEnableCommand", "AT+VCID=1")
            chkActAsClient.Checked = CBool(ReadValue(tmpRow, "ActAsClient", "False"))
            txtRemoteHost.Text = ReadValue(tmpRow, "RemoteHost", "")
            txtProxyAddress.Text = ReadValue(tmpRow, "ProxyAddress", "")
            txtProxyPort.Text = ReadValue(tmpRow, "ProxyPort", "")
            txtProxyUsername.Text = ReadValue(tmpRow, "ProxyUsername", "")
            txtProxyPassword.Text = ReadValue(tmpRow, "ProxyPassword", "")
            chkAllowRemoteConnections.Checked = CBool(ReadValue(tmpRow, "AllowRemoteConnections", "False"))
            txtRemoteUserName.Text = ReadValue(tmpRow, "RemoteUserName", "")
            ' The password is kept as Base64 of its ASCII bytes, as LoadConfiguredSettings reads it.
            txtRemotePassword.Text = System.Text.Encoding.ASCII.GetString(Convert.FromBase64String(ReadValue(tmpRow, "RemotePassword", "")))
        Catch ex As Exception
            'A VALUE THAT DOES NOT FIT LEAVES THE REST AS THEY ARE
        End Try

        Try
            dsTmp.Dispose()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Returns the column's text. A DBNull value, an unknown column name or a Nothing row all end
    ''' in the default, so a fresh install shows "COM3", "8", "1" and so on.
    ''' </summary>
    Private Function ReadValue(ByVal tmpRow As DataRow, ByVal ColumnName As String, ByVal DefaultValue As String) As String
        Try
            If Not IsDBNull(tmpRow(ColumnName)) Then
                Return tmpRow(ColumnName).ToString
            End If
        Catch ex As Exception
        End Try
        Return DefaultValue
    End Function

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Canceled = True
        Me.Close()
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Dim dsTmp As New DataSet
        ' Columns added without a type hold strings, so the Checked values below are stored as
        ' "True" or "False", which CBool reads back on load.
        Dim tmpTable As DataTable = dsTmp.Tables.Add("Configuration")
        Dim tmpRow As DataRow

        ' One row in the Configuration table, with every column that LoadConfiguredSettings reads.
        For Each ColumnName As String In New String() {"CommPort", "DataBits", "StopBits", "Parity", "PortSpeed", "CIDEnableCommand", "ActAsClient", "RemoteHost", "ProxyAddress", "ProxyPort", "ProxyUsername", "ProxyPassword", "AllowRemoteConnections", "RemoteUserName", "RemotePassword"}
            tmpTable.Columns.Add(ColumnName)
        Next
        tmpRow = tmpTable.NewRow
        tmpRow("CommPort") = cmbCommPort.Text.Trim
        tmpRow("DataBits") = cmbDataBits.Text
        tmpRow("StopBits") = cmbStopBits.Text
        tmpRow("Parity") = cmbParity.Text
        tmpRow("PortSpeed") = cmbPortSpeed.Text
        tmpRow("CIDEnableCommand") = cmbCIDEnableCommand.Text
        tmpRow("ActAsClient") = chkActAsClient.Checked
        tmpRow("RemoteHost") = txtRemoteHost.Text.Trim
        tmpRow("ProxyAddress") = txtProxyAddress.Text.Trim
        tmpRow("ProxyPort") = txtProxyPort.Text.Trim
        tmpRow("ProxyUsername") = txtProxyUsername.Text
        tmpRow("ProxyPassword") = txtProxyPassword.Text
        tmpRow("AllowRemoteConnections") = chkAllowRemoteConnections.Checked
        tmpRow("RemoteUserName") = txtRemoteUserName.Text
        ' ASCII encoding turns any non-ASCII character into "?" before the Base64 step, so such a
        ' password does not survive the round trip.
        tmpRow("RemotePassword") = Convert.ToBase64String(System.Text.Encoding.ASCII.GetBytes(txtRemotePassword.Text))
        tmpTable.Rows.Add(tmpRow)

        Try
            ' WriteSchema embeds the column definitions in the file, and XmlReadMode.Auto on load
            ' uses them to rebuild the table.
            dsTmp.WriteXml("Configuration.xml", XmlWriteMode.WriteSchema)
            Canceled = False
        Catch ex As Exception
            'ERROR SAVING DATA - THE DIALOG COUNTS AS CANCELED
        End Try
        Try
            dsTmp.Dispose()
        Catch ex As Exception
        End Try
        ' The dialog closes even when the write fails. Canceled, still True in that case, is the
        ' caller's only signal.
        Me.Close()
    End Sub
End Class
