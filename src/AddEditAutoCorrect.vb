''' <summary>
''' Collects one auto-correct rule in a dialog: a field to analyze, an operator, search text, a
''' field to change and an output value. To edit an existing rule, the caller sets EditMode and the
''' Selected fields before showing the dialog, and Load copies them into the controls. After the
''' dialog closes, the caller reads Canceled and the Selected fields. Canceled starts True and
''' becomes False only when OK passes validation.
''' </summary>
Public Class AddEditAutoCorrect
    ''' <summary>
    ''' Defaults to True, so closing the window any way other than a valid OK reports a cancel.
    ''' </summary>
    Public Canceled As Boolean = True
    Public EditMode As Boolean
    Public SelectedFieldToAnalyze As Integer
    Public SelectedOperator As Integer
    Public SelectedSearchCriteria As String
    Public SelectedFieldToChange As Integer
    Public SelectedOutputValue As String

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Canceled = True
        Me.Close()
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        ' All five inputs must be chosen or non-blank after trimming. For example, search text "
        ' " trims to length 0. Any missing input shows the warning and leaves the dialog open with
        ' nothing stored.
        If cmbFieldToAnalyze.SelectedIndex > -1 Then
            If cmbOperator.SelectedIndex > -1 Then
                If txtSearchCriteria.Text.Trim().Length > 0 Then
                    If cmbFieldToChange.SelectedIndex > -1 Then
                        If txtOutputValue.Text.Trim().Length > 0 Then
                            ' Combo choices are stored as indices, not text, so they depend on the
                            ' list order.
                            SelectedFieldToAnalyze = cmbFieldToAnalyze.SelectedIndex
                            SelectedOperator = cmbOperator.SelectedIndex
                            SelectedSearchCriteria = txtSearchCriteria.Text.Trim()
                            SelectedFieldToChange = cmbFieldToChange.SelectedIndex
                            SelectedOutputValue = txtOutputValue.Text.Trim()
                            Canceled = False
                            Me.Close()
                        Else
                            MsgBox("One or more fields are incomplete.", MsgBoxStyle.Exclamation)
                        End If
                    Else
                        MsgBox("One or more fields are incomplete.", MsgBoxStyle.Exclamation)
                    End If
                Else
                    MsgBox("One or more fields are incomplete.", MsgBoxStyle.Exclamation)
                End If
            Else
                MsgBox("One or more fields are incomplete.", MsgBoxStyle.Exclamation)
            End If
        Else
            MsgBox("One or more fields are incomplete.", MsgBoxStyle.Exclamation)
        End If
    End Sub

    Private Sub AddEditAutoCorrect_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Each assignment has its own Try, so an out-of-range index is skipped and the remaining
        ' fields still load.
        If EditMode Then
            Try
                cmbFieldToAnalyze.SelectedIndex = SelectedFieldToAnalyze
            Catch ex As Exception
            End Try
            Try
                cmbOperator.SelectedIndex = SelectedOperator
            Catch ex As Exception
            End Try
            Try
                txtSearchCriteria.Text = SelectedSearchCriteria
            Catch ex As Exception
            End Try
            Try
                cmbFieldToChange.SelectedIndex = SelectedFieldToChange
            Catch ex As Exception
            End Try
            Try
                txtOutputValue.Text = SelectedOutputValue
            Catch ex As Exception
            End Try
        End If
    End Sub
End Class
