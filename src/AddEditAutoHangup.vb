''' <summary>
''' Dialog that collects a field index, an operator index and trimmed search text. The caller sets
''' EditMode and the Selected fields before showing it to prefill the controls, then reads Canceled
''' and those fields after it closes.
''' </summary>
Public Class AddEditAutoHangup
    ''' <summary>
    ''' Starts True, so closing with the title-bar button counts as a cancel; only a complete OK
    ''' sets it False.
    ''' </summary>
    Public Canceled As Boolean = True
    Public EditMode As Boolean
    ''' <summary>
    ''' The Integer fields hold positions in the designer's item lists, the same lists and order as
    ''' in AddEditAutoCorrect.
    ''' </summary>
    Public SelectedFieldToAnalyze As Integer
    Public SelectedOperator As Integer
    Public SelectedSearchCriteria As String

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Canceled = True
        Me.Close()
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        ' Text that is only spaces counts as empty.
        If cmbFieldToAnalyze.SelectedIndex > -1 And cmbOperator.SelectedIndex > -1 And txtSearchCriteria.Text.Trim().Length > 0 Then
            SelectedFieldToAnalyze = cmbFieldToAnalyze.SelectedIndex
            SelectedOperator = cmbOperator.SelectedIndex
            SelectedSearchCriteria = txtSearchCriteria.Text.Trim()
            Canceled = False
            Me.Close()
        Else
            MsgBox("One or more fields are incomplete.", MsgBoxStyle.Exclamation)
        End If
    End Sub

    Private Sub AddEditAutoHangup_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        If EditMode Then
            ' Each value is set in its own Try, so an index that is out of range leaves that box
            ' unselected without skipping the rest.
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
        End If
    End Sub
End Class
