' Edits the row names kept in RowTitles for the panel chosen by frmOptionsEdit.OptionsIndex, shown
' as a grid with a read-only 1-based row number and an editable name. Load copies the stored array
' into the grid, and the edit, delete and remove handlers keep the numbering in step and set
' Edited. SaveRows writes the grid back. Both the Save menu and the closing prompt call it and set
' DialogResult to Yes, so the caller can tell that names were stored.
Imports System.ComponentModel
Public Class frmRowNames

    ''' <summary>
    ''' Set by any cell edit or row removal and cleared only by SaveRows, so closing after a save
    ''' does not ask again.
    ''' </summary>
    Private Edited As Boolean = False

    Private Sub frmRowNames_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Edited = True Then
            Dim x As Windows.Forms.DialogResult
            x = MessageBox.Show("Edits have not been saved. Do you wish to save then now?", "Save Now?", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)
            If x = Windows.Forms.DialogResult.Yes Then
                SaveRows()
                ' Yes tells the form that opened this one that RowTitles was rewritten; answering
                ' No leaves DialogResult as it was and the edits are dropped.
                Me.DialogResult = Windows.Forms.DialogResult.Yes
            End If
        End If
    End Sub

    '________________________________________________________________________________
    ' Name        : frmRowNames_Load
    ' Description : Initialize Datagridview
    '_______________________________________________________________________________
    Private Sub frmRowNames_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim r As Integer

        Me.BackColor = Color.FromArgb(255, 255, 192)

        dgvRowNames.ColumnCount = 2

        dgvRowNames.EnableHeadersVisualStyles = False

        With dgvRowNames.ColumnHeadersDefaultCellStyle
            .BackColor = Color.Navy
            .ForeColor = Color.White
            .Font = New Font(dgvRowNames.Font, FontStyle.Bold)
        End With

        With dgvRowNames
            .Name = "dgvRowNames"
            .ColumnHeadersBorderStyle = DataGridViewHeaderBorderStyle.Single
            .CellBorderStyle = DataGridViewCellBorderStyle.Single
            .GridColor = Color.LightGray                                                    ' set color of gridlines
            .RowHeadersVisible = True
            .RowHeadersWidth = 25                                                           ' set width of row headers
            .RowHeadersDefaultCellStyle.BackColor = Color.FromArgb(255, 255, 192)
            ' With adding allowed the grid ends in an empty new row, which is why the other
            ' methods treat Rows.Count - 2 as the last real row.
            .AllowUserToAddRows = True
            .AllowUserToDeleteRows = True
            .EditMode = DataGridViewEditMode.EditOnKeystroke
            .DefaultCellStyle.BackColor = Color.FromArgb(255, 255, 192)
            .BackgroundColor = Color.FromArgb(255, 255, 192)
            .Columns(0).ReadOnly = True                                                     ' read only
            .Columns(0).Name = "Row"
            .Columns(0).Width = 40
            .Columns(0).SortMode = DataGridViewColumnSortMode.NotSortable                   ' don't allow sort
            .Columns(1).Name = "Row Name"
            .Columns(1).Width = 130
            .Columns(1).SortMode = DataGridViewColumnSortMode.NotSortable                   ' don't allow sort
            .MultiSelect = False

            ' A panel with no stored names leaves the grid empty but still styled; SaveRows stores
            ' Nothing when every row was deleted.
            If IsNothing(RowTitles(frmOptionsEdit.OptionsIndex)) Then Exit Sub

            ' Populate Datagridview table with the panel options

            For r = 0 To UBound(RowTitles(frmOptionsEdit.OptionsIndex))
                ' Shown numbers are 1-based while the array is 0-based, so name r sits in grid row
                ' r and is labelled r + 1.
                .Rows.Add(CStr(r + 1), RowTitles(frmOptionsEdit.OptionsIndex)(r))
            Next

        End With


    End Sub

    ''' <summary>
    ''' Typing into the new row makes the grid append a fresh new row, so the edited row becomes
    ''' Rows.Count - 2 and then gets its number; with 3 names, a fourth row typed in gets "4".
    ''' </summary>
    Private Sub dgvRowNames_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvRowNames.CellEndEdit
        ' editing has been completed for a cell
        If e.RowIndex = Me.dgvRowNames.Rows.Count - 2 Then sender(0, e.RowIndex).Value = CStr(e.RowIndex + 1)
        Edited = True
    End Sub

    Private Sub dgvRowNames_RowsRemoved(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowsRemovedEventArgs) Handles dgvRowNames.RowsRemoved
        ' rows have been removed; the rows left are numbered again from 1
        For r As Integer = 0 To Me.dgvRowNames.Rows.Count - 2
            ' Renumbers each real row and skips the trailing new row, so removing row 2 of 4
            ' leaves 1, 2, 3.
            Me.dgvRowNames(0, r).Value = CStr(r + 1)
        Next
        Edited = True
    End Sub

    Private Sub dgvRowNames_UserDeletingRow(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowCancelEventArgs) Handles dgvRowNames.UserDeletingRow
        ' Handle the request to delete a row
        ' use e.cancel = True to stop the deletion of the row
        If e.Row.IsNewRow = False Then
            ' not the final new row
            Dim x As Windows.Forms.DialogResult
            x = MessageBox.Show("Are you sure you want to delete this row?", "Delete row?", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)
            ' Cancelling keeps the row and leaves Edited as it was; the final new row is never
            ' confirmed.
            If x = Windows.Forms.DialogResult.No Then
                e.Cancel = True
            Else
                Edited = True
            End If
        End If
    End Sub

    Private Sub mnuExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuExit.Click
        Me.Close()
    End Sub

    Private Sub mnuSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSave.Click
        If Edited = True Then
            SaveRows()
            Me.DialogResult = Windows.Forms.DialogResult.Yes
        End If
        Me.Close()
    End Sub

    Private Sub SaveRows()
        Dim x As Integer
        Dim r As Integer

        ' Index of the last real row: with 3 names plus the new row, Rows.Count is 4 and x is 2,
        ' so the ReDim gives 3 elements.
        x = Me.dgvRowNames.Rows.Count - 2
        If x >= 0 Then
            ReDim RowTitles(frmOptionsEdit.OptionsIndex)(x)
            For r = 0 To x
                RowTitles(frmOptionsEdit.OptionsIndex)(r) = CStr(dgvRowNames.Item(1, r).Value)
            Next
        ElseIf x = -1 Then
            ' Only the new row is left, so the panel's names are cleared rather than kept as an
            ' empty array.
            RowTitles(frmOptionsEdit.OptionsIndex) = Nothing
        End If
        Edited = False
    End Sub
End Class
