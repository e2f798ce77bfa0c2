Public Class frmGetCredentials
    ''' <summary>
    ''' Starts True so closing with the title-bar button counts as a cancel; only OK sets it False.
    ''' </summary>
    Public Canceled As Boolean = True
    Public UserName As String
    Public Password As String

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Canceled = True
        Me.Close()
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        UserName = txtUserName.Text
        Password = txtPassword.Text
        Canceled = False
        Me.Close()
    End Sub
End Class
