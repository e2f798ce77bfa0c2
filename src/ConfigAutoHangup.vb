''' <summary>
''' Lets the user list, add, edit and delete auto-hangup rules, each a row in the first table of
''' dsAutoHangup holding a field index, an operator index and a search text. On load, rows with both
''' indices set fill ListView1, and each item keeps its DataRow in Tag so that edits and deletes
''' reach the table row directly instead of matching by position. New and Edit open
''' AddEditAutoHangup as a modal dialog, then copy its values into the row and rebuild the item's
''' text with GetAutoHangupDescription. Delete removes both the row and the item. Each change sets
''' IsDirty, and closing the form calls SaveAutoHangupConfiguration only when it is set.
''' </summary>
Public Class ConfigAutoHangup

    ''' <summary>
    ''' Set by each add, edit or delete and read on close, so a form opened and closed without
    ''' changes skips the save.
    ''' </summary>
    Private IsDirty As Boolean

    Private Sub ConfigAutoHangup_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If IsDirty Then
            SaveAutoHangupConfiguration()
            ' Cleared after saving so a further FormClosing with no new changes does not save
            ' again.
            IsDirty = False
        End If
    End Sub

    Private Sub ConfigAutoHangup_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        PopulateAutoHangupItems()
        EnableDisableEditDelete()
        ' A width of -2 asks the ListView to size the column to its header, which for the last or
        ' only column stretches it across the remaining width of the control.
        ListView1.Columns.Item(0).Width = -2
    End Sub

    Private Sub PopulateAutoHangupItems()
        Try
            ' With no data set, no table or a null first table, the list simply stays empty.
            If (Not (dsAutoHangup Is Nothing) AndAlso _
                dsAutoHangup.Tables.Count > 0 AndAlso _
                Not (dsAutoHangup.Tables(0) Is Nothing)) Then
                For Each oDataRow As Data.DataRow In dsAutoHangup.Tables(0).Rows
                    ' -1 marks a missing index; a DBNull column leaves this value, and the check
                    ' below then skips the row.
                    Dim iSelectedFieldToAnalyze As Integer = -1
                    Dim iSelectedOperator As Integer = -1
                    Dim sSelectedSearchCriteria As String = ""
                    If Not IsDBNull(oDataRow.Item("SelectedFieldToAnalyze")) Then iSelectedFieldToAnalyze = CInt(oDataRow.Item("SelectedFieldToAnalyze"))
                    If Not IsDBNull(oDataRow.Item("SelectedOperator")) Then iSelectedOperator = CInt(oDataRow.Item("SelectedOperator"))
                    If Not IsDBNull(oDataRow.Item("SelectedSearchCriteria")) Then sSelectedSearchCriteria = CStr(oDataRow.Item("SelectedSearchCriteria"))
                    ' Both indices must be present, but the search text may be empty. For example,
                    ' field 1, operator 2 and text 555 list as "analyze the Phone Number. If it
                    ' contains '555'".
                    If (Not iSelectedFieldToAnalyze = -1 And Not iSelectedOperator = -1) Then
                        ' Each item keeps its row, since the rows not listed leave the list and table
                        ' positions apart.
                        ListView1.Items.Add(GetAutoHangupDescription(iSelectedFieldToAnalyze, iSelectedOperator, sSelectedSearchCriteria)).Tag = oDataRow
                    End If
                Next
            End If
        Catch ex As System.Exception
            ' ignore errors populating the list
        End Try
    End Sub

    ''' <summary>
    ''' Hold the values read back from the last accepted dialog, shared by the New and Edit
    ''' handlers.
    ''' </summary>
    Private SelectedFieldToAnalyze As Integer
    Private SelectedOperator As Integer
    Private SelectedSearchCriteria As String

    Private Sub tbNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbNew.Click
        Dim frmAddEditAutoHangup As AddEditAutoHangup = Nothing
        Dim oNewListViewItem As ListViewItem = Nothing
        Dim oNewDataRow As DataRow = Nothing
        Try
            frmAddEditAutoHangup = New AddEditAutoHangup
            If Not frmAddEditAutoHangup Is Nothing Then
                ' ShowDialog blocks until the dialog closes, so Canceled and the selected values
                ' are read only after the user has finished.
                frmAddEditAutoHangup.ShowDialog(Me)
                If (Not frmAddEditAutoHangup.Canceled) Then
                    SelectedFieldToAnalyze = frmAddEditAutoHangup.SelectedFieldToAnalyze
                    SelectedOperator = frmAddEditAutoHangup.SelectedOperator
                    SelectedSearchCriteria = frmAddEditAutoHangup.SelectedSearchCriteria

                    ' The row is appended to the table and the item to the list, which keeps the
                    ' row in its Tag.
                    oNewDataRow = dsAutoHangup.Tables(0).NewRow
                    ' The row's columns take the same names that PopulateAutoHangupItems reads
                    ' back.
                    If Not oNewDataRow Is Nothing Then
                        oNewDataRow.Item("SelectedFieldToAnalyze") = SelectedFieldToAnalyze
                        oNewDataRow.Item("SelectedOperator") = SelectedOperator
                        oNewDataRow.Item("SelectedSearchCriteria") = SelectedSearchCriteria
                        dsAutoHangup.Tables(0).Rows.Add(oNewDataRow)
                        IsDirty = True
                    End If

                    oNewListViewItem = ListView1.Items.Add(GetAutoHangupDescription(SelectedFieldToAnalyze, SelectedOperator, SelectedSearchCriteria))
                    If Not oNewListViewItem Is Nothing Then
                        oNewListViewItem.Tag = oNewDataRow
                        ' Clearing first leaves the new item as the only selection, so the buttons
                        ' settle into the one-item state.
                        ListView1.SelectedItems.Clear()
                        oNewListViewItem.Selected = True
                        EnableDisableEditDelete()
                    End If
                End If
            End If
        Catch ex As System.Exception
            ' error
        End Try

        Try
            oNewDataRow = Nothing
        Catch ex As System.Exception
            ' ignore errors
        End Try
        Try
            oNewListViewItem = Nothing
        Catch ex As System.Exception
            ' ignore errors
        End Try

        Try
            ' A form shown with ShowDialog is not disposed when it closes, so it is disposed here;
            ' if the dialog was never created, the exception is swallowed.
            frmAddEditAutoHangup.Dispose()
        Catch ex As System.Exception
            ' ignore errors when disposing
        End Try
        Try
            frmAddEditAutoHangup = Nothing
        Catch ex As System.Exception
            ' ignore errors when disposing
        End Try
    End Sub

    Private Sub tbEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbEdit.Click
        Dim frmAddEditAutoHangup As AddEditAutoHangup = Nothing
        Try
            ' Reading SelectedItems(0) throws when nothing is selected, and the Catch below
            ' absorbs it; the Edit button is enabled only for exactly one selection.
            If Not dsAutoHangup Is Nothing _
                AndAlso dsAutoHangup.Tables.Count > 0 _
                AndAlso Not dsAutoHangup.Tables(0) Is Nothing _
                AndAlso dsAutoHangup.Tables(0).Rows.Count >= ListView1.SelectedItems.Item(0).Index Then
                ' The selected item carries its row in Tag.
                Dim oODR As Data.DataRow = CType(ListView1.SelectedItems.Item(0).Tag, DataRow)
                frmAddEditAutoHangup = New AddEditAutoHangup
                If Not frmAddEditAutoHangup Is Nothing Then
                    ' The dialog is prefilled from the row; a DBNull column leaves the dialog's
                    ' own default for that value.
                    If Not IsDBNull(oODR.Item("SelectedFieldToAnalyze")) Then frmAddEditAutoHangup.SelectedFieldToAnalyze = CInt(oODR.Item("SelectedFieldToAnalyze"))
                    If Not IsDBNull(oODR.Item("SelectedOperator")) Then frmAddEditAutoHangup.SelectedOperator = CInt(oODR.Item("SelectedOperator"))
                    If Not IsDBNull(oODR.Item("SelectedSearchCriteria")) Then frmAddEditAutoHangup.SelectedSearchCriteria = CStr(oODR.Item("SelectedSearchCriteria"))
                    frmAddEditAutoHangup.EditMode = True
                    frmAddEditAutoHangup.ShowDialog(Me)
                    If Not frmAddEditAutoHangup.Canceled Then
                        SelectedFieldToAnalyze = frmAddEditAutoHangup.SelectedFieldToAnalyze
                        SelectedOperator = frmAddEditAutoHangup.SelectedOperator
                        SelectedSearchCriteria = frmAddEditAutoHangup.SelectedSearchCriteria

                        ' Writing through the DataRow taken from Tag updates the table row in
                        ' place, with no lookup by index.
                        oODR.Item("SelectedFieldToAnalyze") = SelectedFieldToAnalyze
                        oODR.Item("SelectedOperator") = SelectedOperator
                        oODR.Item("SelectedSearchCriteria") = SelectedSearchCriteria
                        IsDirty = True
                        ' The item's text is rebuilt so the list shows the edited rule.
                        ListView1.SelectedItems.Item(0).Text = GetAutoHangupDescription(SelectedFieldToAnalyze, SelectedOperator, SelectedSearchCriteria)
                        EnableDisableEditDelete()
                    End If
                End If
                oODR = Nothing
            End If
        Catch ex As System.Exception
            ' ignore errors
        End Try

        ' Runs whatever the outcome, including after an error, to bring the buttons back in line
        ' with the selection.
        EnableDisableEditDelete()

        Try
            frmAddEditAutoHangup.Dispose()
        Catch ex As System.Exception
            ' ignore errors when disposing
        End Try
        Try
            frmAddEditAutoHangup = Nothing
        Catch ex As System.Exception
            ' ignore errors when disposing
        End Try
    End Sub

    ''' <summary>
    ''' Selected items are visited from the last to the first, so removing one does not shift the
    ''' indices of those still to be removed. Each item's row leaves the table at once, so the rules
    ''' that run on a call never meet a deleted row.
    ''' </summary>
    Private Sub tbDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbDelete.Click
        Try
            For n As Integer = ListView1.SelectedItems.Count - 1 To 0 Step -1
                Dim iIndex As Integer = ListView1.SelectedItems.Item(n).Index
                ' The row is removed by the reference stored in the item's Tag, so a gap between
                ' list and table positions does not matter.
                dsAutoHangup.Tables(0).Rows.Remove(CType(ListView1.Items.Item(iIndex).Tag, DataRow))
                ListView1.Items.Item(iIndex).Remove()
            Next
            IsDirty = True
        Catch ex As System.Exception
            ' ignore errors deleting
        End Try

        EnableDisableEditDelete()
    End Sub

    ''' <summary>
    ''' Builds the sentence shown for a rule from its two indices and text; an index outside the
    ''' listed cases adds nothing for that part, for example "analyze the . If it".
    ''' </summary>
    Private Function GetAutoHangupDescription(ByVal iSelectedFieldToAnalyze As Integer, ByVal iSelectedOperator As Integer, ByVal sSelectedSearchCriteria As String) As String
        Dim oSB As New System.Text.StringBuilder
        Try
            oSB.Append("Each time a telephone call arrives, analyze the ")
            Select Case iSelectedFieldToAnalyze
                Case 0
                    oSB.Append("Caller's Name")
                Case 1
                    oSB.Append("Phone Number")
                Case 2
                    oSB.Append("Date")
                Case 3
                    oSB.Append("Time")
            End Select

            oSB.Append(". If it ")

            Select Case iSelectedOperator
                Case 0
                    oSB.Append("begins with")
                Case 1
                    oSB.Append("does not begin with")
                Case 2
                    oSB.Append("contains")
                Case 3
                    oSB.Append("does not contain")
                Case 4
                    oSB.Append("ends with")
                Case 5
                    oSB.Append("does not end with")
                Case 6
                    oSB.Append("equals")
                Case 7
                    oSB.Append("does not equal")
            End Select

            ' The search text is quoted as given, so an empty criterion shows as ''.
            oSB.Append(" '" + sSelectedSearchCriteria + "', then hang up on the caller.")
            Return oSB.ToString
        Catch ex As System.Exception
            ' ignore errors here
        End Try
        Try
            oSB = Nothing
        Catch ex As System.Exception
            ' ignore errors
        End Try
    End Function

    Private Sub ConfigAutoHangup_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' The -2 width is applied again so the single column follows the new width of the form.
        ListView1.Columns.Item(0).Width = -2
    End Sub

    Private Sub EnableDisableEditDelete()
        ' No selection disables both buttons, one enables both, and two or more enable only
        ' Delete, since Edit works on SelectedItems(0) alone.
        If ListView1.SelectedIndices.Count = 0 Then
            tbEdit.Enabled = False
            tbDelete.Enabled = False
        ElseIf ListView1.SelectedIndices.Count = 1 Then
            tbEdit.Enabled = True
            tbDelete.Enabled = True
        ElseIf ListView1.SelectedIndices.Count >= 2 Then
            tbEdit.Enabled = False
            tbDelete.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Fires for each item that gains or loses selection, keeping the buttons in step with every
    ''' change.
    ''' </summary>
    Private Sub ListView1_ItemSelectionChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.ListViewItemSelectionChangedEventArgs) Handles ListView1.ItemSelectionChanged
        EnableDisableEditDelete()
    End Sub
End Class
