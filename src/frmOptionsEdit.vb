''' <summary>
''' Edits a table of monitored panels held in the shared Options array, one grid row per panel,
''' where the columns hold an SNMP Object ID, a title, a count of row titles, orientation, slot,
''' community, IPv4 address, port and two hidden position values. Load copies Options and the
''' RowTitles counts into the grid. CellValidating rejects bad entries, and CellValidated fills
''' defaults once a row has an Object ID. A right click fills a row from a MIB file parsed into the
''' shared MibData array, or opens frmRowNames for the row's titles. Any value change sets Edited,
''' which drives the unsaved-changes prompt on closing, and mnuSave_Click runs SaveOptions, which
''' checks the rows, writes them back into Options and then into the ini file in the application
''' folder. Saved tells mnuSave_Click whether the write succeeded, so the form closes only then.
''' </summary>
Friend Class frmOptionsEdit
    Inherits System.Windows.Forms.Form
    Private Edited As Boolean
    Private Saved As Boolean
    Private Sub frmOptionsEdit_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' Ten columns, one per second-dimension slot of Options. Columns 8 and 9 are hidden and
        ' take the panel Top and Left positions at save time.
        Me.dgvOptions.ColumnCount = 10
        Me.dgvOptions.EnableHeadersVisualStyles = False
        Dim i As Integer
        Dim j As Integer
        With Me.dgvOptions.ColumnHeadersDefaultCellStyle
            .BackColor = System.Drawing.Color.Navy
            .ForeColor = System.Drawing.Color.White
            .Font = New System.Drawing.Font(Me.dgvOptions.Font, System.Drawing.FontStyle.Bold)
        End With
        With Me.dgvOptions
            .Name = "dgvOptions"
            .ColumnHeadersBorderStyle = DataGridViewHeaderBorderStyle.Single
            .CellBorderStyle = DataGridViewCellBorderStyle.Single
            .GridColor = Color.LightGray
            .RowHeadersVisible = False
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            .SelectionMode = DataGridViewSelectionMode.CellSelect
            .EditMode = DataGridViewEditMode.EditOnKeystrokeOrF2
            .DefaultCellStyle.BackColor = System.Drawing.Color.FromArgb(255, 255, 192)
            .Columns(0).Name = "Object ID"
            .Columns(0).Width = 180
            .Columns(0).SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns(1).Name = "Panel Title"
            .Columns(1).Width = 180
            .Columns(1).SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns(2).Name = "Rows"
            .Columns(2).Width = 40
            .Columns(2).SortMode = DataGridViewColumnSortMode.NotSortable
            ' Rows is derived from RowTitles, so it is read-only here and changed only through a
            ' right click and frmRowNames.
            .Columns(2).ReadOnly = True
            .Columns(3).Name = "H/V"
            .Columns(3).Width = 40
            .Columns(3).SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns(4).Name = "Slot"
            .Columns(4).Width = 40
            .Columns(4).SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns(5).Name = "Community"
            .Columns(5).Width = 180
            .Columns(5).SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns(6).Name = "IP Address"
            .Columns(6).Width = 150
            .Columns(6).SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns(7).Name = "Port"
            .Columns(7).Width = 100
            .Columns(7).SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns(8).Visible = False
            .Columns(9).Visible = False
            .MultiSelect = False
            ' Grid row i mirrors Options row i. The grid never gains or loses rows, because user
            ' add and delete are off, which keeps row indices aligned with Options, RowTitles and
            ' PanelInfo.
            For i = 0 To UBound(Options, 1)
                With .Rows
                    .Add(Options(i, 0), Options(i, 1), Options(i, 2), Options(i, 3), Options(i, 4), Options(i, 5), Options(i, 6), Options(i, 7), Options(i, 8), Options(i, 9))
                End With
            Next i
            For i = 0 To UBound(Options, 1)
                If IsNothing(RowTitles(i)) Then
                    Me.dgvOptions.Rows(i).Cells(2).Value = ""
                Else
                    ' A row's RowTitles entry is an array, so the count is its upper bound plus
                    ' one; for example, titles at indices 0 to 2 show as "3". A row with no titles
                    ' shows blank.
                    Me.dgvOptions.Rows(i).Cells(2).Value = CStr(UBound(RowTitles(i), 1) + 1)
                End If
            Next i
            For j = 0 To .RowCount - 1
                .Rows(j).Cells(0).ToolTipText = "Right Click for Selection List"
                .Rows(j).Cells(2).ToolTipText = "Right Click to edit Row titles"
            Next j
        End With
        ' Adding rows and setting the Rows cells raise CellValueChanged, which sets Edited, so
        ' both flags are reset last, after the grid is filled.
        Edited = False
        Saved = False
    End Sub
    Private Sub dgvOptions_CellValidated(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvOptions.CellValidated, dgvOptions.CellEndEdit
        ' Also runs on CellEndEdit and by a direct call from the MIB picker. A cleared cell is
        ' stored as "" so the Len and ToString checks below, and those in SaveOptions, always have
        ' a string.
        If Me.dgvOptions.Item(e.ColumnIndex, e.RowIndex).Value Is Nothing Then Me.dgvOptions.Item(e.ColumnIndex, e.RowIndex).Value = ""
        If Len(Me.dgvOptions.Item(0, e.RowIndex).Value) > 0 Then
            Select Case e.ColumnIndex
                Case 0
                    ' Defaults are set only when a row has an Object ID and only into empty cells.
                    ' For example, editing column 0 on row index 2 with an empty title gives
                    ' "Panel 3", with orientation V, community public, port 161 and 20 for both
                    ' hidden position columns.
                    If Len(Me.dgvOptions.Item(1, e.RowIndex).Value.ToString) = 0 Then Me.dgvOptions.Item(1, e.RowIndex).Value = "Panel " & e.RowIndex + 1
                    If Len(Me.dgvOptions.Item(3, e.RowIndex).Value) = 0 Then Me.dgvOptions.Item(3, e.RowIndex).Value = "V"
                    If Len(Me.dgvOptions.Item(5, e.RowIndex).Value) = 0 Then Me.dgvOptions.Item(5, e.RowIndex).Value = "public"
                    If Len(Me.dgvOptions.Item(7, e.RowIndex).Value) = 0 Then Me.dgvOptions.Rows(e.RowIndex).Cells(7).Value = "161"
                    If Len(Me.dgvOptions.Item(8, e.RowIndex).Value.ToString) = 0 Then Me.dgvOptions.Item(8, e.RowIndex).Value = "20"
                    If Len(Me.dgvOptions.Item(9, e.RowIndex).Value.ToString) = 0 Then Me.dgvOptions.Item(9, e.RowIndex).Value = "20"
                Case 3
                    ' Orientation is stored uppercase, since validation accepts h and v in either
                    ' case.
                    Me.dgvOptions.Item(3, e.RowIndex).Value = Me.dgvOptions.Item(3, e.RowIndex).Value.ToString.ToUpper
            End Select
        End If
    End Sub
    Private Sub dgvOptions_CellValidating(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellValidatingEventArgs) Handles dgvOptions.CellValidating
        Dim i As Integer
        ' Setting e.Cancel keeps the user in the cell until the value passes. An empty value
        ' passes in every column, so a cell can always be cleared.
        If e.ColumnIndex = 0 Then
            If Len(e.FormattedValue) > 0 Then
                ' The value must start with this prefix, and every dot-separated part must be a
                ' number from 1 to 65535. A 0 part, a non-numeric part or an empty part (from a
                ' doubled or trailing dot) stops the loop early.
                If Not e.FormattedValue.ToString.StartsWith("1.3.6.1.4.1.16557.3.") Then
                Else
                    Dim OidParts() As String = Split(CStr(e.FormattedValue), ".")
                    For i = 0 To UBound(OidParts)
                        If Val(OidParts(i)) > 65535 Or _
                                  Val(OidParts(i)) = 0 Then Exit For
                    Next i
                    ' The loop reaches UBound plus one only when every part passed, which is the
                    ' only way to skip the message. A wrong prefix falls through to it.
                    If i = UBound(OidParts) + 1 Then
                        Exit Sub
                    End If
                End If
                MsgBox("The address does not appear to be a valid SNMP Object ID address. Please re-edit it", MsgBoxStyle.Exclamation, "Entry Needed")
                e.Cancel = True
            End If
        ElseIf e.ColumnIndex = 3 Then
            ' Only H or V, in any case, or an empty value, is accepted.
            If (e.FormattedValue.ToString.ToUpper <> "H" And e.FormattedValue.ToString.ToUpper <> "V") And e.FormattedValue <> "" Then
                MsgBox("The display can only be H (horizontal) or V (vertical)", MsgBoxStyle.Exclamation, "Diplay Orientation")
                e.Cancel = True
            End If
        ElseIf e.ColumnIndex = 4 Then
            If Len(e.FormattedValue) > 0 Then
                If Val(e.FormattedValue) < 1 Or Val(e.FormattedValue) > 12 Then
                    MsgBox("The Slot number must be in the range of from 1 to 12", MsgBoxStyle.Exclamation, "Entry Needed")
                    e.Cancel = True
                End If
            End If
        ElseIf e.ColumnIndex = 6 Then
            If Len(e.FormattedValue) > 0 Then
                ' Exactly four parts are needed, each from 0 to 255. A part that Val reads as 0
                ' must be literally "0", so "a" or an empty part fails. With a wrong part count
                ' the loop never runs and i stays 0.
                Dim IPtest() As String = Split(CStr(e.FormattedValue), ".")
                If UBound(IPtest) = 3 Then
                    For i = 0 To UBound(IPtest)
                        If Val(IPtest(i)) > 255 Then
                            Exit For
                        ElseIf Val(IPtest(i)) = 0 And IPtest(i) <> "0" Then
                            Exit For
                        End If
                    Next i
                End If
                If i <> 4 Then
                    MsgBox("The address does not appear to be a valid IPv4 address. Please re-edit it", MsgBoxStyle.Exclamation, "Entry Needed")
                    e.Cancel = True
                End If
            End If
        ElseIf e.ColumnIndex = 7 Then
            If Len(e.FormattedValue) > 0 Then
                ' Accepted ports run from 100 to 65535, so the default of 161 passes.
                If Val(e.FormattedValue.ToString) < 100 Or _
                    Val(e.FormattedValue.ToString) > 65535 Then
                    MsgBox("A valid Port number is required here", MsgBoxStyle.Exclamation, "Entry Needed")
                    e.Cancel = True
                End If
            End If
        End If
    End Sub
    Private Sub dgvOptions_CellValueChanged(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvOptions.CellValueChanged
        ' Any change marks the form dirty, including values set from code and by the MIB picker.
        Edited = True
    End Sub
    Private Sub dgvOptions_MouseClick(ByVal sender As Object, _
                                  ByVal e As System.Windows.Forms.MouseEventArgs) Handles dgvOptions.MouseClick
        If e.Button = Windows.Forms.MouseButtons.Right Then
            Dim hti As System.Windows.Forms.DataGridView.HitTestInfo = dgvOptions.HitTest(e.X, e.Y)
            ' A right click on the Object ID column fills the row from an entry picked out of a
            ' MIB file, and a right click on the Rows column edits that row's titles.
            If hti.ColumnIndex = 0 Then
                Dim i As Integer
                Dim j As Integer
                Dim k As Short
                Dim Flag As Integer
                Dim Start As Integer
                Dim Finish As Integer
                Dim Last As Integer
                Dim MibLine As Short
                Dim MibTest As Short
                Dim DlgMib As New OpenFileDialog
                Dim MibPos() As MibPosType
                Dim MibChar() As Char
                Dim MIBout As String
                Dim MibEntry As String
                Dim mibString As String

                Dim Offset As Integer
                Offset = 0
                With dgvOptions
                    ' The clicked cell becomes current, since a right click alone does not move
                    ' the selection.
                    .CurrentCell = .Rows.Item(hti.RowIndex).Cells(hti.ColumnIndex)
                End With
                With DlgMib
                    .Title = "Select MIB"
                    .InitialDirectory = My.Application.Info.DirectoryPath & "\Mibs\"
                    .Filter = "All files (*.*)|*.*|Mib Files (*.my)|*.my"
                    .FilterIndex = 2
                    If Not .ShowDialog() = DialogResult.OK Then
                        MsgBox("No useable file was selected.", MsgBoxStyle.Information, "No File Selected")
                        Exit Sub
                    End If
                End With
                ' MibData is rebuilt on every pick. Entry 0 is a root node that parent lookups can
                ' reach, and element 0 of mtiOID holds how many components follow it.
                ReDim MibData(0)
                Call MibData(0).Initialize()
                MibData(0).mtiSyntax = synOID
                MibData(0).mtsName = "fenrovioProducts"
                MibData(0).mtiOID(0) = 7
                MibData(0).mtiOID(1) = 43
                MibData(0).mtiOID(2) = 6
                MibData(0).mtiOID(3) = 1
                MibData(0).mtiOID(4) = 4
                MibData(0).mtiOID(5) = 1
                MibData(0).mtiOID(6) = 16557
                MibData(0).mtiOID(7) = 3
                MibData(0).mtiAccess = accRead
                MibData(0).mtsDescription = ""

                FileOpen(1, DlgMib.FileName, OpenMode.Binary, OpenAccess.Read)
                ' The buffer is sized from the file length so that FileGet reads the whole file
                ' into it in one call.
                MIBout = Space(LOF(1) + 1)
                FileGet(1, MIBout)
                FileClose(1)

                i = 0
                j = 0
                ' Index 0 is unused; the scan below makes room as it finds more OBJECT entries.
                ReDim MibPos(200)
                MIBout = Replace(MIBout, ChrW(9), " ")
                ReDim MibChar(MIBout.Length - 1)
                Flag = 0
                For i = 0 To MIBout.Length - 1
                    ' Flag holds the code of the last kept character, so spaces that follow a line
                    ' feed are dropped. This strips line indentation, which the search for a blank
                    ' line as a double CR LF needs.
                    If Not (Flag = 10 And MIBout(i) = " ") Then
                        MibChar(j) = MIBout(i)
                        j = j + 1
                        Flag = Asc(MIBout(i))
                    End If
                Next i
                ' Resizing to j leaves one more char than was copied, which stays the default char
                ' at the end of the string.
                ReDim Preserve MibChar(j)
                MIBout = New String(MibChar)
                Start = 0
                Finish = 0
                Start = InStr(1, MIBout, "IMPORTS")
                If Start <> 0 Then
                    Finish = InStr(Start, MIBout, ";")
                    ' The IMPORTS clause up to its semicolon is blanked in place, keeping the
                    ' string length, so OBJECT words in it do not start entries.
                    Mid(MIBout, Start, (Finish - Start) + 1) = Space((Finish - Start) + 1)
                End If
                Flag = 0
                MibLine = 0
                ' Each " OBJECT" match starts an entry. The scan back over characters above code
                ' 33 finds the start of the name before it, and the entry runs to the next blank
                ' line, or to the end of the file when no blank line follows.
                Do While InStr(Flag + 1, MIBout, " OBJECT", 0) <> 0
                    MibLine += 1
                    ' MibPos doubles when it fills, so many entries cost few reallocations.
                    If MibLine > UBound(MibPos) Then ReDim Preserve MibPos(2 * MibLine)
                    Flag = InStr(Flag + 1, MIBout, " OBJECT", vbBinaryCompare)
                    Last = Flag - 1
                    Do While Asc(Mid(MIBout, Last, 1)) > 33
                        Last -= 1
                    Loop
                    Last += 1
                    MibPos(MibLine).otiStart = Last
                    Flag = InStr(Last, MIBout, vbCrLf & vbCrLf, vbBinaryCompare)
                    If Flag = 0 Then Flag = Len(MIBout) + 1
                    MibPos(MibLine).otiFinish = Flag
                Loop
                ' MibData gets one slot per entry found, after the root at index 0. Offset stays 0
                ' here, so entry j maps to MibPos(j).
                ReDim Preserve MibData(MibLine + Offset)
                For j = Offset + 1 To MibLine + Offset
                    Call MibData(j).Initialize()
                Next j
                For j = 1 + Offset To MibLine + Offset
                    MibEntry = Mid(MIBout, MibPos(j - Offset).otiStart, MibPos(j - Offset).otiFinish - MibPos(j - Offset).otiStart)
                    Flag = InStr(1, MibEntry, " ")
                    ' The entry name is the text before its first space.
                    MibData(j).mtsName = Mid(MibEntry, 1, Flag - 1)
                    Start = InStrRev(MibEntry, "{")
                    Last = InStr(Start + 2, MibEntry, " ")
                    ' The parent name and the sub-identifier come from the last brace pair. For "{
                    ' myParent 5 }", Start is at the brace, Last at the space after the name,
                    ' mibString is "myParent", and Val of the rest gives 5.
                    mibString = Trim(Mid(MibEntry, Start + 1, Last - (Start + 1)))
                    MibTest = 0
                    For i = Offset To MibLine + Offset
                        If mibString = MibData(i).mtsName Then
                            MibTest = 1
                            Exit For
                        End If
                    Next i
                    If MibTest = 0 Then
                        For i = 0 To MibLine + Offset
                            If mibString = MibData(i).mtsName Then
                                MibTest = 1
                                Exit For
                            End If
                        Next i
                    End If
                    ' If no entry has the parent's name, the entry keeps the OID left by
                    ' Initialize. The parent's OID is copied as it stands at that moment, so a
                    ' parent that appears later in the file has not been filled yet.
                    If MibTest = 1 Then
                        For k = 0 To MibData(i).mtiOID(0)
                            MibData(j).mtiOID(k) = MibData(i).mtiOID(k)
                        Next k
                        ' After the copy loop k is one past the parent's count, so the
                        ' sub-identifier is appended there and k becomes the new count. For a
                        ' parent count of 7, elements 0 to 7 are copied, and the new component
                        ' goes in element 8 with a count of 8.
                        MibData(j).mtiOID(k) = CShort(Val(Mid(MibEntry, Last)))
                        MibData(j).mtiOID(0) = k
                    End If
                    With MibData(j)
                        ' The first space sits right after the name, so this matches entries of
                        ' the form "name OBJECT IDENTIFIER", which are tree nodes with no access.
                        If Mid(MibEntry, Flag + 1, 17) = "OBJECT IDENTIFIER" Then
                            .mtiSyntax = synOID
                            .mtiAccess = accNone
                        Else
                            ' The first match wins, and the whole entry is searched, description
                            ' included, so a word like INTEGER in the description decides the
                            ' syntax.
                            If InStr(1, MibEntry, "INTEGER", CompareMethod.Text) <> 0 Then
                                .mtiSyntax = synInt
                            ElseIf InStr(1, MibEntry, "SEQUENCE", CompareMethod.Text) <> 0 Then
                                .mtiSyntax = synSeq
                            ElseIf InStr(1, MibEntry, "DisplayString", CompareMethod.Text) <> 0 Then
                                .mtiSyntax = synDstr
                            ElseIf InStr(1, MibEntry, "OCTET STRING", CompareMethod.Text) <> 0 Then
                                .mtiSyntax = synStr
                            ElseIf InStr(1, MibEntry, "OBJECT IDENTIFIER", CompareMethod.Text) <> 0 Then
                                .mtiSyntax = synOID
                            ElseIf InStr(1, MibEntry, "TimeTicks", CompareMethod.Text) <> 0 Then
                                .mtiSyntax = synTime
                            ElseIf InStr(1, MibEntry, "IpAddress", CompareMethod.Text) <> 0 Then
                                .mtiSyntax = synIP
                            ElseIf InStr(1, MibEntry, "Counter", CompareMethod.Text) <> 0 Then
                                .mtiSyntax = synCtr
                            ElseIf InStr(1, MibEntry, "PhysAddress", CompareMethod.Text) <> 0 Then
                                .mtiSyntax = synPhys
                            End If
                            ' The access words are searched from just after "ACCESS " to the end
                            ' of the entry, and read-only is tested first.
                            Flag = InStr(1, MibEntry, "ACCESS ", CompareMethod.Text)
                            If Flag <> 0 Then
                                Flag += 7
                                If InStr(Flag, MibEntry, "read-only") <> 0 Then
                                    .mtiAccess = accRead
                                ElseIf InStr(Flag, MibEntry, "read-write") <> 0 Then
                                    .mtiAccess = accBoth
                                ElseIf InStr(Flag, MibEntry, "write-only") <> 0 Then
                                    .mtiAccess = accWrite
                                Else
                                    .mtiAccess = accNone
                                End If
                            End If
                            Flag = InStr(1, MibEntry, "DESCRIPTION")
                            If Flag <> 0 Then
                                ' The description is the text between the first two double quotes
                                ' in the entry, wherever they appear.
                                Flag = InStr(1, MibEntry, Chr(34))
                                Last = InStr(Flag + 1, MibEntry, Chr(34))
                                MibData(j).mtsDescription = Mid(MibEntry, Flag + 1, Last - (Flag + 1))
                            End If
                            If MibData(j).mtiSyntax = synInt Then
                                Flag = InStr(1, MibEntry, "INTEGER", CompareMethod.Text)
                                Last = InStr(Flag, MibEntry, "ACCESS")
                                ' An INTEGER with "{" before ACCESS is enumerated; without ACCESS
                                ' after it, it is not. The text between the entry's first braces
                                ' is kept, for example " up(1), down(2) ".
                                If Last > Flag AndAlso InStr(1, Mid(MibEntry, Flag, Last - Flag), "{") <> 0 Then
                                    .mtiSyntax = synEnum
                                    Flag = InStr(1, MibEntry, "{")
                                    Last = InStr(1, MibEntry, "}")
                                    MibData(j).mtsEnum = Mid(MibEntry, Flag + 1, Last - Flag - 1)
                                End If
                            End If
                        End If
                    End With
                Next j
                Dim MibItem As Integer = -1
                If frmShowMibs2.ShowDialog() = DialogResult.OK Then
                    Dim OID_str As String = "1.3"
                    ' The selected list index plus one is taken as the MibData index, which skips
                    ' the root at 0.
                    MibItem = frmShowMibs2.lvwMibs.SelectedIndices(0) + 1
                    ' The string starts with "1.3", and components are appended from element 2 up
                    ' to the count held in element 0, so element 1 is never printed.
                    For Flag = 2 To MibData(MibItem).mtiOID(0)
                        OID_str &= "." & CStr(MibData(MibItem).mtiOID(Flag))
                    Next Flag
                    With Me.dgvOptions
                        .Rows.Item(hti.RowIndex).Cells(0).Value = OID_str
                        ' Selecting the title cell moves the focus away from the Object ID cell.
                        .Rows.Item(hti.RowIndex).Cells(1).Selected = True
                        .Rows.Item(hti.RowIndex).Cells(1).Value = MibData(MibItem).mtsName
                    End With
                    ' The row gets the defaults of a typed Object ID; Mono raises CellValidated
                    ' only when an edit is committed, not for a value set here.
                    dgvOptions_CellValidated(dgvOptions, New DataGridViewCellEventArgs(0, hti.RowIndex))
                End If
                ' The picker is a default form instance, and disposing it gives a fresh instance
                ' on the next pick.
                My.Forms.frmShowMibs2.Dispose()
            ElseIf hti.ColumnIndex = 2 Then
                Dim Selected As Int32
                Dim msg As DialogResult
                Selected = hti.RowIndex
                ' Making the cell current selects it in CellSelect mode, so OptionsIndex reports
                ' this row while frmRowNames is open.
                dgvOptions.CurrentCell = dgvOptions.Item(hti.ColumnIndex, Selected)
                msg = frmRowNames.ShowDialog
                ' Only a Yes result marks the form edited; the count cell is refreshed either way.
                If msg = DialogResult.Yes Then Edited = True
                If IsNothing(RowTitles(Selected)) Then
                    Me.dgvOptions(2, Selected).Value = ""
                Else
                    Me.dgvOptions(2, Selected).Value = CStr(UBound(RowTitles(Selected), 1) + 1)
                End If
                frmRowNames.Dispose()
            End If
        End If
    End Sub
    Private Sub frmOptionsEdit_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim msg As DialogResult
        ' Edited is cleared only by a successful SaveOptions, so answering No keeps the form open.
        If Edited Then
            msg = MessageBox.Show("Edits have not been saved. Do you still wish exit?", _
                                  "Changes Not Saved?", MessageBoxButtons.YesNo, _
                                  MessageBoxIcon.Question, _
                                  MessageBoxDefaultButton.Button2)
            If msg = DialogResult.No Then
                e.Cancel = True
            End If
        End If
    End Sub
    Private Sub mnuExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuExit.Click
        Me.Close()
    End Sub
    Public Sub mnuSave_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuSave.Click
        Dim i As Integer
        ' A panel that exists for any row makes the save run even without grid edits, since panel
        ' positions are written into the hidden columns during the save.
        For i = 0 To Me.dgvOptions.Rows.Count - 1
            If Not IsNothing(PanelInfo(i).ptPanel) Then
                Edited = True
                Exit For
            End If
        Next i
        If Edited = True Then
            SaveOptions()
            ' The form closes only if SaveOptions succeeded; a failed check or write leaves it
            ' open for correction.
            If Saved = True Then Me.Close()
        Else
            Me.Close()
        End If
    End Sub
    Private Sub SaveOptions()
        Dim i As Integer
        Dim k As Short
        ' A save needs at least one row with an Object ID; if the loop runs to the end, every row
        ' is empty.
        For i = 0 To Me.dgvOptions.Rows.Count - 1
            If Len(Me.dgvOptions.Item(0, i).Value) <> 0 Then Exit For
        Next i
        If i = Me.dgvOptions.Rows.Count Then
            MsgBox("The list is empty, so the save will not take place", MsgBoxStyle.Information, "Empty List")
            Saved = False
            Exit Sub
        Else
            For i = 0 To Me.dgvOptions.Rows.Count - 1
                If Len(Me.dgvOptions.Item(0, i).Value.ToString) > 0 Then
                    ' Columns 1 to 8 of each row with an Object ID must be filled; column 9 is not
                    ' checked. The loop reaches Columns.Count - 1 only when none were empty, so an
                    ' earlier k names the first empty column.
                    For k = 1 To Me.dgvOptions.Columns.Count - 2
                        If Len(Me.dgvOptions.Item(k, i).Value.ToString) = 0 Then Exit For
                    Next k
                    If k <> Me.dgvOptions.Columns.Count - 1 Then Exit For
                End If
            Next i
            If i <> Me.dgvOptions.Rows.Count Then
                ' The first empty cell is selected, and the message gives the one-based row number
                ' and that column's header.
                Me.dgvOptions.Rows(i).Cells(k).Selected = True
                MsgBox("Panel " & i + 1 & " " & Me.dgvOptions.Columns(k).HeaderText & " needs a value", MsgBoxStyle.Information, "Empty List")
                Saved = False
                Exit Sub
            End If
        End If
        For i = 0 To Me.dgvOptions.Rows.Count - 1
            If Not IsNothing(PanelInfo(i).ptPanel) Then
                ' The current Top and Left of each panel overwrite the hidden columns, so saved
                ' positions follow where the panels now are.
                Me.dgvOptions.Rows(i).Cells(8).Value = CStr(PanelInfo(i).ptPanel.Top)
                Me.dgvOptions.Rows(i).Cells(9).Value = CStr(PanelInfo(i).ptPanel.Left)
            End If
        Next
        ' The grid is copied back into Options only after every check has passed.
        For i = 0 To UBound(Options, 1)
            For k = 0 To UBound(Options, 2)
                Options(i, k) = CStr(Me.dgvOptions.Item(k, i).Value)
            Next k
        Next i
        Dim OutStr As String
        Dim OutP1 As String
        OutStr = ""
        Try
            ' An existing file is deleted before the binary write at position 1, so a shorter save
            ' leaves none of the old content at the end.
            If Len(Dir(My.Application.Info.DirectoryPath & "\" & "JallaLix.ini")) > 0 Then
                Kill(My.Application.Info.DirectoryPath & "\" & "JallaLix.ini")
            End If
            FileOpen(1, My.Application.Info.DirectoryPath & "\" & "JallaLix.ini", OpenMode.Binary)
            Dim x, y As Integer
            For x = 0 To UBound(Options, 1)
                For y = 0 To UBound(Options, 2)
                    ' Values are joined row by row with commas, and the leading comma is removed
                    ' after the loop.
                    OutStr &= "," & Options(x, y)
                Next y
            Next x
            OutStr = OutStr.Substring(1)
            OutP1 = ""
            For x = 0 To LastCP
                If Not IsNothing(RowTitles(x)) Then
                    ' Each row with titles adds "/", its row index, the titles' upper bound (not
                    ' the count), then the titles. For example, row 1 with titles A and B adds
                    ' "/1,1,A,B".
                    OutP1 &= "/" & x & "," & UBound(RowTitles(x), 1)
                    For y = 0 To UBound(RowTitles(x), 1)
                        OutP1 &= "," & RowTitles(x)(y)
                    Next y
                End If
            Next x
            OutStr &= OutP1
            FilePut(1, OutStr, 1)
            FileClose(1)
            Saved = True
            Edited = False
        Catch excpt As Exception
            ' Any failure leaves Saved false and Edited unchanged, so the form stays open and
            ' keeps warning on close.
            MsgBox("The changes to Options has NOT been saved due to an unknown error", MsgBoxStyle.Information, "Error in Saving Options")
            Saved = False
        End Try
    End Sub
    Public ReadOnly Property OptionsIndex() As Integer
        Get
            ' The row of the first selected cell, which is the current row since MultiSelect is
            ' off.
            Return dgvOptions.SelectedCells(0).RowIndex
        End Get
    End Property

    Private Sub mnuDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDelete.Click
        Dim msg As DialogResult
        msg = MessageBox.Show("Are you sure you wish to delete this row?", _
                              "Delete Row", MessageBoxButtons.YesNo, _
                              MessageBoxIcon.Question, _
                              MessageBoxDefaultButton.Button2)
        If msg = Windows.Forms.DialogResult.Yes Then
            ' The row is emptied rather than removed, so row indices stay aligned with Options and
            ' RowTitles. Its titles are dropped, and the cleared cells set Edited through
            ' CellValueChanged.
            Dim i As Integer = dgvOptions.SelectedCells(0).RowIndex
            RowTitles(i) = Nothing
            For j As Integer = 0 To dgvOptions.ColumnCount - 1
                dgvOptions.Item(j, i).Value = ""
            Next
        End If
    End Sub

End Class
