' Manages a list of call-correction rules kept in the first table of the dataset dsAutoCorrect,
' showing each rule as a sentence in ListView1. Loading turns each row into a list item whose Tag
' holds that row, so New, Edit and Delete can change the row and its item together through the
' AddEditAutoCorrect dialog. Each change sets IsDirty, and closing the form calls
' SaveAutoCorrectConfiguration only when that flag is set. The Edit and Delete buttons follow the
' current selection through EnableDisableEditDelete.
Option Strict On
Option Explicit On

Imports System.Text

Public Class ConfigNameCorrect

    ''' <summary>
    ''' Scratch copies of the dialog's five values, filled after New or Edit and then written into
    ''' the row and the description.
    ''' </summary>
    Private SelectedFieldToAnalyze As Integer
    Private SelectedOperator As Integer
    Private SelectedSearchCriteria As String
    Private SelectedFieldToChange As Integer
    Private SelectedOutputValue As String
    ''' <summary>
    ''' Set by New, Edit and Delete and read only at closing, so a form opened and closed without
    ''' changes writes nothing.
    ''' </summary>
    Private IsDirty As Boolean

    Private Sub ConfigNameCorrect_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If IsDirty Then
            'Save the changes to the configuration file
            SaveAutoCorrectConfiguration()
            ' Cleared after the save so a second closing pass does not save again.
            IsDirty = False
        End If

    End Sub

    Private Sub ConfigNameCorrect_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Populate the main listview
        PopulateCallCorrectionItems()
        ' Called after filling the list: with nothing selected yet, both Edit and Delete start
        ' disabled.
        EnableDisableEditDelete()
        Me.ListView1.Columns(0).Width = -2 'Autosize column
    End Sub

    Private Sub PopulateCallCorrectionItems()
        Try
            'Load Call Correction Configuration in the Listview
            Dim dr As DataRow
            Dim iFieldToAnalyze, iOperator, iFieldToChange As Integer
            Dim sValue, sSearchCriteria As String
            ' Needs the dataset and its first table to exist; otherwise the list simply stays
            ' empty.
            If dsAutoCorrect IsNot Nothing AndAlso dsAutoCorrect.Tables.Count > 0 AndAlso dsAutoCorrect.Tables(0) IsNot Nothing Then
                For Each dr In dsAutoCorrect.Tables(0).Rows
                    ' Each row starts from -1 sentinels and empty strings, so a DBNull column
                    ' leaves its sentinel in place.
                    iFieldToAnalyze = -1
                    iOperator = -1
                    sSearchCriteria = ""
                    iFieldToChange = -1
                    sValue = ""

                    If Not IsDBNull(dr("SelectedFieldToAnalyze")) Then
                        iFieldToAnalyze = CInt(dr("SelectedFieldToAnalyze"))
                    End If
                    If Not IsDBNull(dr("SelectedOperator")) Then
                        iOperator = CInt(dr("SelectedOperator"))
                    End If
                    If Not IsDBNull(dr("SelectedSearchCriteria")) Then
                        sSearchCriteria = CStr(dr("SelectedSearchCriteria"))
                    End If
                    If Not IsDBNull(dr("SelectedFieldToChange")) Then
                        iFieldToChange = CInt(dr("SelectedFieldToChange"))
                    End If
                    If Not IsDBNull(dr("SelectedOutputValue")) Then
                        sValue = CStr(dr("SelectedOutputValue"))

                    End If
                    'Add the items only if the field items are populated; each item keeps its row
                    If Not iFieldToAnalyze = -1 And Not iOperator = -1 And Not iFieldToChange = -1 Then
                        ' The Tag is the DataRow itself, which Edit and Delete use to reach the
                        ' row for an item without matching indices. A row with DBNull in any of
                        ' the three integer columns gets no item but stays in the table.
                        Me.ListView1.Items.Add(GetAutoCorrectDescription(iFieldToAnalyze, iOperator, sSearchCriteria, iFieldToChange, sValue)).Tag = dr
                    End If
                Next
            End If
        Catch ex As Exception
            'Do nothing, we just won't load the configuration
        End Try

    End Sub

    Private Sub tbNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbNew.Click
        Dim f As AddEditAutoCorrect
        Dim lvi As ListViewItem
        Dim dr As DataRow
        Try
            ' A fresh dialog per click, so no values carry over from an earlier rule.
            f = New AddEditAutoCorrect
            If f IsNot Nothing Then
                f.ShowDialog(Me)
                ' Nothing is added to the table or list when the dialog reports Canceled.
                If Not f.Canceled Then
                    'Configuration was not canceled, get values
                    SelectedFieldToAnalyze = f.SelectedFieldToAnalyze
                    SelectedOperator = f.SelectedOperator
                    SelectedSearchCriteria = f.SelectedSearchCriteria
                    SelectedFieldToChange = f.SelectedFieldToChange
                    SelectedOutputValue = f.SelectedOutputValue

                    'Add a new row in the dataset
                    dr = dsAutoCorrect.Tables(0).NewRow
                    If dr IsNot Nothing Then
                        dr("SelectedFieldToAnalyze") = SelectedFieldToAnalyze
                        dr("SelectedOperator") = SelectedOperator
                        dr("SelectedSearchCriteria") = SelectedSearchCriteria
                        dr("SelectedFieldToChange") = SelectedFieldToChange
                        dr("SelectedOutputValue") = SelectedOutputValue
                        dsAutoCorrect.Tables(0).Rows.Add(dr)
                        IsDirty = True
                    End If
                    'Add this record to the listview
                    lvi = Me.ListView1.Items.Add(GetAutoCorrectDescription(SelectedFieldToAnalyze, SelectedOperator, SelectedSearchCriteria, SelectedFieldToChange, SelectedOutputValue))
                    If lvi IsNot Nothing Then
                        ' Links the new item to its row, just as the loader does.
                        lvi.Tag = dr
                        'Select the new item
                        Me.ListView1.SelectedItems.Clear()
                        ' Selecting the item also raises ItemSelectionChanged, so the buttons are
                        ' refreshed there as well.
                        lvi.Selected = True
                        EnableDisableEditDelete()
                    End If
                End If
            End If
        Catch ex As Exception
            'Do nothing
        End Try
        Try
            dr = Nothing
        Catch ex As Exception
            'Do nothing
        End Try
        Try
            lvi = Nothing
        Catch ex As Exception
            'Do nothing
        End Try
        Try
            ' Disposes the dialog after ShowDialog has returned; the Try blocks mean a failure
            ' here cannot reach the caller.
            f.Dispose()
        Catch ex As Exception
            'Do nothing
        End Try
        Try
            f = Nothing
        Catch ex As Exception
            'Do nothing
        End Try
    End Sub


    Private Sub tbEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbEdit.Click
        Dim dr As DataRow
        Dim f As AddEditAutoCorrect
        Try
            ' Reading SelectedItems(0) throws when nothing is selected; the Catch then leaves the
            ' row and list untouched.
            If dsAutoCorrect IsNot Nothing AndAlso dsAutoCorrect.Tables.Count > 0 AndAlso dsAutoCorrect.Tables(0) IsNot Nothing _
                AndAlso dsAutoCorrect.Tables(0).Rows.Count >= Me.ListView1.SelectedItems(0).Index Then
                'Get the row that the item keeps
                dr = CType(Me.ListView1.SelectedItems(0).Tag, DataRow)
                f = New AddEditAutoCorrect
                If f IsNot Nothing Then
                    'Populate the items
                    If Not IsDBNull(dr("SelectedFieldToAnalyze")) Then
                        f.SelectedFieldToAnalyze = CInt(dr("SelectedFieldToAnalyze"))
                    End If
                    If Not IsDBNull(dr("SelectedOperator")) Then
                        f.SelectedOperator = CInt(dr("SelectedOperator"))
                    End If
                    If Not IsDBNull(dr("SelectedSearchCriteria")) Then
                        f.SelectedSearchCriteria = CStr(dr("SelectedSearchCriteria"))
                    End If
                    If Not IsDBNull(dr("SelectedFieldToChange")) Then
                        f.SelectedFieldToChange = CInt(dr("SelectedFieldToChange"))
                    End If
                    If Not IsDBNull(dr("SelectedOutputValue")) Then
                        f.SelectedOutputValue = CStr(dr("SelectedOutputValue"))
                    End If
                    ' Set before ShowDialog so the dialog opens in edit mode with the values
                    ' copied above.
                    f.EditMode = True
                    f.ShowDialog(Me)
                    If Not f.Canceled Then
                        'Configuration was not canceled, get values
                        SelectedFieldToAnalyze = f.SelectedFieldToAnalyze
                        SelectedOperator = f.SelectedOperator
                        SelectedSearchCriteria = f.SelectedSearchCriteria
                        SelectedFieldToChange = f.SelectedFieldToChange
                        SelectedOutputValue = f.SelectedOutputValue

                        'Update the original dataset
                        dr("SelectedFieldToAnalyze") = SelectedFieldToAnalyze
                        dr("SelectedOperator") = SelectedOperator
                        dr("SelectedSearchCriteria") = SelectedSearchCriteria
                        dr("SelectedFieldToChange") = SelectedFieldToChange
                        dr("SelectedOutputValue") = SelectedOutputValue
                        IsDirty = True

                        'Update the listview item
                        Me.ListView1.SelectedItems(0).Text = GetAutoCorrectDescription(SelectedFieldToAnalyze, SelectedOperator, SelectedSearchCriteria, SelectedFieldToChange, SelectedOutputValue)
                        EnableDisableEditDelete()
                    End If
                End If
                dr = Nothing
            End If
        Catch ex As Exception
            'Do nothing
        End Try
        ' Runs whether or not the edit succeeded, so the buttons match the selection afterwards.
        EnableDisableEditDelete()
        Try
            f.Dispose()
        Catch ex As Exception
            'Do nothing
        End Try
        Try
            f = Nothing
        Catch ex As Exception

        End Try

    End Sub

    Private Sub tbDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbDelete.Click
        Try
            'Delete the selected item only if one or more is selected
            Dim i, iIndex As Integer
            ' Walk the selection from last to first so removing a higher index never shifts the
            ' lower indices still to be deleted. Each item's row leaves the table at once, so
            ' HandleAutoCorrect never meets a deleted row.
            For i = Me.ListView1.SelectedItems.Count - 1 To 0 Step -1
                iIndex = Me.ListView1.SelectedItems(i).Index
                'Delete the index item
                dsAutoCorrect.Tables(0).Rows.Remove(CType(Me.ListView1.Items(iIndex).Tag, DataRow))
                Me.ListView1.Items(iIndex).Remove()
            Next i
            ' Set even when the selection was empty, so the next closing still calls the save.
            IsDirty = True
        Catch ex As Exception
            'Do nothing
        End Try
        EnableDisableEditDelete()
    End Sub

    ''' <summary>
    ''' Builds a sentence from the rule's codes: fields 0 to 3 map to Caller's Name, Phone Number,
    ''' Date and Time; operators 0 to 7 to the listed tests. For example (1, 2, "555", 0, "Office")
    ''' gives "Each time a telephone call arrives, analyze the Phone Number. If it contains '555',
    ''' change the Caller's Name to 'Office'." A code outside its range adds no words for that part.
    ''' </summary>
    Private Function GetAutoCorrectDescription(ByVal iSelectedFieldToAnalyze As Integer, ByVal iSelectedOperator As Integer, ByVal sSelectedSearchCriteria As String, _
                                         ByVal iSelectedFieldToChange As Integer, ByVal sSelectedOutputValue As String) As String
        Dim sResult As String
        Dim sb As New StringBuilder
        Try
            sb.Append("Each time a telephone call arrives, analyze the ")
            Select Case iSelectedFieldToAnalyze
                Case 0 : sb.Append("Caller's Name")
                Case 1 : sb.Append("Phone Number")
                Case 2 : sb.Append("Date")
                Case 3 : sb.Append("Time")
            End Select
            sb.Append(". If it ")
            Select Case iSelectedOperator
                Case 0 : sb.Append("begins with")
                Case 1 : sb.Append("does not begin with")
                Case 2 : sb.Append("contains")
                Case 3 : sb.Append("does not contain")
                Case 4 : sb.Append("ends with")
                Case 5 : sb.Append("does not end with")
                Case 6 : sb.Append("equals")
                Case 7 : sb.Append("does not equal")
            End Select
            ' Criteria and output are quoted as they stand, so an empty value shows as ''.
            sb.Append(" '" & sSelectedSearchCriteria & "', change the ")
            Select Case iSelectedFieldToChange
                Case 0 : sb.Append("Caller's Name")
                Case 1 : sb.Append("Phone Number")
                Case 2 : sb.Append("Date")
                Case 3 : sb.Append("Time")
            End Select
            sb.Append(" to '" & sSelectedOutputValue & "'.")
            sResult = sb.ToString
        Catch ex As Exception
            'Leave string empty
            GoTo FuncError
        End Try
        ' The normal path returns here and skips the FuncError block.
        Return sResult
' Reached only from the Catch; sResult was never assigned there, so the function returns Nothing.
FuncError:
        Try
            sb = Nothing
        Catch ex As Exception

        End Try
        Return sResult
    End Function

    Private Sub ConfigNameCorrect_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' Width -2 is applied again on each resize so the single column keeps fitting the list as
        ' the form changes size.
        Me.ListView1.Columns(0).Width = -2 'Autosize column
    End Sub

    ''' <summary>
    ''' Edit works on SelectedItems(0) alone, so it is enabled only for exactly one selected item,
    ''' while Delete loops over the whole selection and needs at least one.
    ''' </summary>
    Private Sub EnableDisableEditDelete()
        If Me.ListView1.SelectedIndices.Count = 0 Then
            'Disable both buttons
            Me.tbEdit.Enabled = False
            Me.tbDelete.Enabled = False

        ElseIf Me.ListView1.SelectedIndices.Count = 1 Then
            'Enable both buttons
            Me.tbEdit.Enabled = True
            Me.tbDelete.Enabled = True
        ElseIf Me.ListView1.SelectedIndices.Count >= 2 Then
            'Disable only edit button
            Me.tbEdit.Enabled = False
            Me.tbDelete.Enabled = True
        End If
    End Sub
    Private Sub ListView1_ItemSelectionChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.ListViewItemSelectionChangedEventArgs) Handles ListView1.ItemSelectionChanged
        ' Keeps the buttons in step with each selection change, including one made by code.
        EnableDisableEditDelete()
    End Sub

End Class
