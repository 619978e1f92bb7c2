Imports System.IO
Imports Xunit

''' <summary>
''' Set Up, the row titles editor and the MIB browser, opened as the main window opens them. The
''' edits go into row 6, which the shared JallaLix.ini leaves empty.
''' </summary>
Public Class SetUpTests

    ''' <summary>
    ''' Zero-based index of row 6, used in the grid, in RowTitles and in Options.
    ''' </summary>
    Private Const Row As Integer = 5

    <Fact>
    Public Sub SetUpShowsThePanelsFillsDefaultsDeletesAndSaves()
        ' With no row titles for row 6, its Rows cell stays empty, which the save below refuses.
        RowTitles(Row) = Nothing
        InSetUp(Sub(setUp)
                    Dim grid As DataGridView = setUp.dgvOptions
                    Assert.Equal(10, grid.RowCount)
                    ' Row 0 shows panel 1's first eight ini fields: OID, title, rows, orientation,
                    ' slot, community, address and port.
                    Assert.Equal({Root & "1", "Lights", "3", "V", "1", "public", "127.0.0.1", CStr(DevicePort)}, Enumerable.Range(0, 8).Select(Function(k) CStr(grid(k, 0).Value)))
                    ' Entering an OID in the empty row raises no dialog and fills the defaults
                    ' checked next, in columns 1, 3, 5, 7, 8 and 9.
                    Assert.Empty(Answering(Sub() Enter(grid, 0, Root & "6")))
                    Assert.Equal({"Panel 6", "V", "public", "161", "20", "20"}, {1, 3, 5, 7, 8, 9}.Select(Function(k) CStr(grid(k, Row).Value)))
                    ' The save is refused while the Rows cell is empty, and Set Up stays open.
                    Assert.Equal({"Empty List: Panel 6 Rows needs a value"}, Answering(Sub() setUp.mnuSave.PerformClick(), Press("OK")))
                    Assert.True(setUp.Visible)
                    ' Enter left the current cell in row 6, so Delete, confirmed with Yes, clears
                    ' that row.
                    Answering(Sub() setUp.mnuDelete.PerformClick(), Press("Yes"))
                    Assert.Equal("", CStr(grid(0, Row).Value))
                    Enter(grid, 1, 0, "Lamps")
                    setUp.mnuSave.PerformClick()
                    Assert.False(setUp.Visible)
                End Sub)
        Assert.Equal("Lamps", Options(0, 1))
        ' The file splits on "/" into the panel fields, ten per row joined by commas, followed by
        ' one title entry per panel such as "0,2,Off,Dim,Bright".
        Dim saved() As String = Split(File.ReadAllText(Path.Combine(ProgramFolder, "JallaLix.ini")), "/")
        ' Only the first eight fields of row 0 are compared. Top and left are left out.
        Assert.Equal(Root & "1,Lamps,3,V,1,public,127.0.0.1," & DevicePort, String.Join(",", Split(saved(0), ",").Take(8)))
        Assert.Contains("0,2,Off,Dim,Bright", saved)
        ' The title is set back to Lights, so JallaLix.ini and Options again match what the other
        ' tests expect.
        InSetUp(Sub(setUp)
                    Enter(setUp.dgvOptions, 1, 0, "Lights")
                    setUp.mnuSave.PerformClick()
                End Sub)
    End Sub

    <Fact>
    Public Sub EachCheckedCellRefusesABadValueWithItsMessage()
        ' Each case is a column, a bad value and the one message expected. Columns follow the ini
        ' order, so 0 is the OID, 3 orientation, 4 slot, 6 address and 7 port.
        Dim oid As String = "Entry Needed: The address does not appear to be a valid SNMP Object ID address. Please re-edit it"
        Dim cases As New List(Of Tuple(Of Integer, String, String)) From {
            Tuple.Create(0, "1.3.6.1.4.1.9.3.1", oid),
            Tuple.Create(0, Root & "1.", oid),
            Tuple.Create(3, "X", "Diplay Orientation: The display can only be H (horizontal) or V (vertical)"),
            Tuple.Create(4, "13", "Entry Needed: The Slot number must be in the range of from 1 to 12"),
            Tuple.Create(6, "10.0.0", "Entry Needed: The address does not appear to be a valid IPv4 address. Please re-edit it"),
            Tuple.Create(6, "10.0.0.256", "Entry Needed: The address does not appear to be a valid IPv4 address. Please re-edit it"),
            Tuple.Create(6, "10.a.0.1", "Entry Needed: The address does not appear to be a valid IPv4 address. Please re-edit it"),
            Tuple.Create(7, "99", "Entry Needed: A valid Port number is required here")}
        InSetUp(Sub(setUp)
                    Dim grid As DataGridView = setUp.dgvOptions
                    For Each check In cases
                        ' Leaving the cell with a bad value must show exactly that message,
                        ' answered with OK. Clearing the cell must show none, which readies the
                        ' cell for the next case.
                        Assert.Equal({check.Item3}, Answering(Sub() Enter(grid, check.Item1, check.Item2), Press("OK")))
                        Assert.Empty(Answering(Sub() Enter(grid, check.Item1, "")))
                    Next
                    Assert.Empty(Answering(Sub() Enter(grid, 0, Root & "6")))
                    ' With an OID entered, the boundary values should pass. "h" is stored as "H",
                    ' and slot 12, port 100 and octet 255 pass where 13, 99 and 256 failed.
                    For Each good In {Tuple.Create(3, "h", "H"), Tuple.Create(4, "12", "12"), Tuple.Create(6, "10.0.0.255", "10.0.0.255"), Tuple.Create(7, "100", "100")}
                        Assert.Empty(Answering(Sub() Enter(grid, good.Item1, good.Item2)))
                        Assert.Equal(good.Item3, CStr(grid(good.Item1, Row).Value))
                    Next
                End Sub)
    End Sub

    <Fact>
    Public Sub SaveRefusesAnEmptyListAndExitAsksAboutUnsavedEdits()
        InSetUp(Sub(setUp)
                    Dim grid As DataGridView = setUp.dgvOptions
                    For i As Integer = 0 To 9
                        ' Clearing every OID leaves no panel, so Save is refused with the
                        ' empty-list message.
                        grid(0, i).Value = ""
                    Next
                    Assert.Equal({"Empty List: The list is empty, so the save will not take place"}, Answering(Sub() setUp.mnuSave.PerformClick(), Press("OK")))
                    ' Exit with unsaved edits asks first. No keeps Set Up open, and Yes closes it
                    ' without saving.
                    Assert.Equal({"Changes Not Saved?: Edits have not been saved. Do you still wish exit?"}, Answering(Sub() setUp.mnuExit.PerformClick(), Press("No")))
                    Assert.True(setUp.Visible)
                    Answering(Sub() setUp.mnuExit.PerformClick(), Press("Yes"))
                    Assert.False(setUp.Visible)
                End Sub)
        ' Panel 1's OID is unchanged, which shows the cleared list was never saved.
        Assert.Equal(Root & "1", Options(0, 0))
    End Sub

    <Fact>
    Public Sub RowTitlesAreAddedRenamedDeletedAndSavedAndTheRowsCellShowsTheirCount()
        InSetUp(Sub(setUp)
                    Dim grid As DataGridView = setUp.dgvOptions
                    ' A right click on the Rows cell of row 6 opens the row titles editor as a
                    ' modal dialog, which the answer below handles.
                    Answering(Sub() RightClick(grid, 2),
                              Sub(dialog As Form)
                                  Dim names As frmRowNames = CType(dialog, frmRowNames)
                                  Dim titles As DataGridView = names.dgvRowNames
                                  For Each title As String In {"One", "Two", "Three"}
                                      ' Each title goes into the grid's last row, the one for new
                                      ' entries, so One, Two and Three become rows 0 to 2.
                                      Enter(titles, 1, titles.RowCount - 1, title)
                                  Next
                                  ' Two is renamed Deux, then Three, in row 2, is selected and
                                  ' removed through the grid's Delete key handling.
                                  Enter(titles, 1, 1, "Deux")
                                  titles.Rows(2).Selected = True
                                  CallProtected(titles, "ProcessDeleteKey", Keys.Delete)
                                  names.mnuSave.PerformClick()
                              End Sub)
                    Assert.Equal({"One", "Deux"}, RowTitles(Row))
                    ' The Rows cell shows the number of titles, 2.
                    Assert.Equal("2", CStr(grid(2, Row).Value))
                    Dim asked As List(Of String) = Nothing
                    Answering(Sub() RightClick(grid, 2),
                              Sub(dialog As Form)
                                  Dim names As frmRowNames = CType(dialog, frmRowNames)
                                  Enter(names.dgvRowNames, 1, 0, "Un")
                                  ' Exit with an unsaved rename asks whether to save. The nested
                                  ' Answering presses Yes, so Un is kept.
                                  asked = Answering(Sub() names.mnuExit.PerformClick(), Press("Yes"))
                              End Sub)
                    Assert.Equal({"Save Now?: Edits have not been saved. Do you wish to save then now?"}, asked)
                    Assert.Equal({"Un", "Deux"}, RowTitles(Row))
                End Sub)
    End Sub

    <Fact>
    Public Sub TheMibBrowserListsTheFileAndAPickedSettableEntryIsSavedWithTheRowDefaults()
        ' Two titles give row 6 the Rows count 2 that the saved line expects.
        RowTitles(Row) = {"Off", "On"}
        Dim mibs As String = Path.Combine(ProgramFolder, "Mibs")
        Directory.CreateDirectory(mibs)
        ' The MIB defines one node and three objects under it, whose syntax and access differ so
        ' that each mapping shows in the browser.
        File.WriteAllText(Path.Combine(mibs, "panels.my"), String.Join(vbCrLf, {
            "PANELS-MIB DEFINITIONS ::= BEGIN", "",
            "IMPORTS", "    OBJECT-TYPE FROM RFC-1212", "    fenrovioProducts FROM FENROVIO-MIB;", "",
            "panels OBJECT IDENTIFIER ::= { fenrovioProducts 1 }", "",
            "lightLevel OBJECT-TYPE", "    SYNTAX INTEGER { off(1), dim(2), bright(3) }", "    ACCESS read-write", "    STATUS mandatory",
            "    DESCRIPTION", "        ""The light level.""", "    ::= { panels 1 }", "",
            "modeNumber OBJECT-TYPE", "    SYNTAX INTEGER", "    ACCESS read-write", "    STATUS mandatory",
            "    DESCRIPTION", "        ""The mode.""", "    ::= { panels 2 }", "",
            "upTicks OBJECT-TYPE", "    SYNTAX TimeTicks", "    ACCESS read-only", "    STATUS mandatory",
            "    DESCRIPTION", "        ""Time since start.""", "    ::= { panels 3 }", "", "END", ""}))
        InSetUp(Sub(setUp)
                    Dim grid As DataGridView = setUp.dgvOptions
                    ' A right click on the OID cell opens a file dialog, which ChooseFile answers,
                    ' and then the browser.
                    Answering(Sub() RightClick(grid, 0), ChooseFile(Path.Combine(mibs, "panels.my")),
                              Sub(dialog As Form)
                                  Dim list As ListView = CType(dialog, frmShowMibs2).lvwMibs
                                  ' Each entry lists OID, name, syntax, access and description.
                                  ' INTEGER with named values lists as Enum, TimeTicks as Time,
                                  ' read-write as Both and read-only as Read. The node has no
                                  ' description, hence its trailing space.
                                  Assert.Equal({
                                      "1.3.6.1.4.1.16557.3.1 panels OID None ",
                                      "1.3.6.1.4.1.16557.3.1.1 lightLevel Enum Both The light level.",
                                      "1.3.6.1.4.1.16557.3.1.2 modeNumber Integer Both The mode.",
                                      "1.3.6.1.4.1.16557.3.1.3 upTicks Time Read Time since start."},
                                      Listed(list))
                                  Dim syntax As Rectangle = list.Items(1).SubItems(3).Bounds
                                  ' A left click on lightLevel's syntax cell is expected to fill
                                  ' cmsEnum with its named values.
                                  CallProtected(list, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, syntax.X + 5, syntax.Y + 5, 0))
                                  Dim menu As ContextMenuStrip = CType(dialog, frmShowMibs2).cmsEnum
                                  Assert.Equal({"off(1)", "dim(2)", "bright(3)"}, menu.Items.Cast(Of ToolStripItem)().Select(Function(item) item.Text))
                                  menu.Close()
                                  ' Double-clicking upTicks (read-only) leaves the dialog without
                                  ' a result. Double-clicking modeNumber (read-write) ends it with
                                  ' OK, putting its OID and name into row 6.
                                  For Each picked As Integer In {3, 2}
                                      list.SelectedIndices.Clear()
                                      list.Items(picked).Selected = True
                                      CallProtected(list, "OnDoubleClick", EventArgs.Empty)
                                      Assert.Equal(If(picked = 3, DialogResult.None, DialogResult.OK), dialog.DialogResult)
                                  Next
                              End Sub)
                    ' Slot and address are typed in. The other fields keep the defaults seen
                    ' earlier: V, public, 161, 20 and 20.
                    Enter(grid, 4, "4")
                    Enter(grid, 6, "127.0.0.1")
                    Assert.Empty(Answering(Sub() setUp.mnuSave.PerformClick()))
                    Assert.False(setUp.Visible)
                End Sub)
        Dim saved() As String = Split(Split(File.ReadAllText(Path.Combine(ProgramFolder, "JallaLix.ini")), "/")(0), ",")
        ' Each panel takes ten fields, so row 6 starts at field 10 * 5 = 50 of the first part.
        Assert.Equal(Root & "2,modeNumber,2,V,4,public,127.0.0.1,161,20,20", String.Join(",", saved.Skip(10 * Row).Take(10)))
        InSetUp(Sub(setUp)
                    ' Row 6 is deleted and saved again so later tests find it empty, and panel 1
                    ' is checked to be untouched.
                    setUp.dgvOptions.CurrentCell = setUp.dgvOptions(0, Row)
                    Answering(Sub() setUp.mnuDelete.PerformClick(), Press("Yes"))
                    setUp.mnuSave.PerformClick()
                End Sub)
        Assert.Equal("", Options(Row, 0))
        Assert.Equal(Root & "1", Options(0, 0))
    End Sub

    <Fact>
    Public Sub TheMibBrowserReadsAFileOver32KbWithMoreThan200EntriesAndInteger32()
        ' Eleven header lines, then eight lines for each of 250 Integer32 objects, give a file
        ' over 32768 bytes.
        Dim lines As New List(Of String) From {"BIG-MIB DEFINITIONS ::= BEGIN", "", "panels OBJECT IDENTIFIER ::= { fenrovioProducts 1 }", "",
            "panelGroup OBJECT-GROUP", "    OBJECTS { count1 }", "    STATUS current", "    DESCRIPTION", "        ""The integer objects.""", "    ::= { panels 300 }", ""}
        For n As Integer = 1 To 250
            lines.AddRange({"count" & n & " OBJECT-TYPE", "    SYNTAX Integer32", "    MAX-ACCESS read-write", "    STATUS current",
                            "    DESCRIPTION", "        ""Count " & n & ", one of the panel counters.""", "    ::= { panels " & n & " }", ""})
        Next
        Dim mib As String = Path.Combine(ProgramFolder, "big.my")
        File.WriteAllText(mib, String.Join(vbCrLf, lines) & "END" & vbCrLf)
        Assert.True(New FileInfo(mib).Length > 32768)
        Dim entries As List(Of String) = Nothing
        InSetUp(Sub(setUp)
                    Answering(Sub() RightClick(setUp.dgvOptions, 0), ChooseFile(mib),
                              Sub(dialog As Form)
                                  entries = Listed(CType(dialog, frmShowMibs2).lvwMibs)
                                  dialog.Close()
                              End Sub)
                End Sub)
        ' 252 entries: panels, panelGroup and the 250 counters. Integer32 lists as Integer and
        ' MAX-ACCESS read-write as Both.
        Assert.Equal(252, entries.Count)
        Assert.Equal("1.3.6.1.4.1.16557.3.1.250 count250 Integer Both Count 250, one of the panel counters.", entries(251))
    End Sub

    ''' <summary>
    ''' The MIB browser's entries, each as its OID, name, syntax, access and description.
    ''' </summary>
    Private Function Listed(ByVal list As ListView) As List(Of String)
        ' SubItems(0) is skipped and the rest are joined with single spaces, so an empty
        ' description leaves a trailing space.
        Return list.Items.Cast(Of ListViewItem)().Select(Function(item) String.Join(" ", item.SubItems.Cast(Of ListViewItem.ListViewSubItem)().Skip(1).Select(Function(cell) cell.Text))).ToList()
    End Function

    ''' <summary>
    ''' An answer to the Select MIB dialog that opens this file.
    ''' </summary>
    Private Function ChooseFile(ByVal mib As String) As Action(Of Form)
        Return Sub(files As Form)
                   ' The file name box is the one combo box that accepts typing, searched for
                   ' among all nested controls.
                   Dim name As ComboBox = AllControls(files).OfType(Of ComboBox)().First(Function(box) box.DropDownStyle = ComboBoxStyle.DropDown)
                   name.Text = mib
                   Press("Open")(files)
               End Sub
    End Function

    ''' <summary>
    ''' Opens Set Up from the main window's menu and runs body while it is shown; then closes it,
    ''' dropping unsaved edits.
    ''' </summary>
    Private Sub InSetUp(ByVal body As Action(Of frmOptionsEdit))
        ' When body has already closed Set Up, Dismiss returns at once. Otherwise it closes the
        ' form, and any question about unsaved edits is answered Yes.
        OnUi(Sub() Answering(Sub() MainWindow().mnuSetUp.PerformClick(),
                             Sub(dialog As Form)
                                 body(CType(dialog, frmOptionsEdit))
                                 Dismiss(dialog)
                             End Sub))
    End Sub

    ''' <summary>
    ''' Types text into a cell and leaves it, as a user does with Tab; row 6 of Set Up by default.
    ''' </summary>
    Private Sub Enter(ByVal grid As DataGridView, ByVal column As Integer, ByVal text As String)
        Enter(grid, column, Row, text)
    End Sub

    Private Sub Enter(ByVal grid As DataGridView, ByVal column As Integer, ByVal row As Integer, ByVal text As String)
        ' BeginEdit(True) selects the cell text before it is replaced, and NotifyCurrentCellDirty
        ' marks the change for commit.
        grid.CurrentCell = grid(column, row)
        grid.BeginEdit(True)
        grid.EditingControl.Text = text
        grid.NotifyCurrentCellDirty(True)
        ' Moving to another column ends the edit, which commits and checks the value. Column 1
        ' moves to 0 and every other column to 1, so the cell is always left.
        grid.CurrentCell = grid(If(column = 1, 0, 1), row)
    End Sub

    ''' <summary>
    ''' A right click on the cell of row 6 in the given column.
    ''' </summary>
    Private Sub RightClick(ByVal grid As DataGridView, ByVal column As Integer)
        ' The click lands 5 pixels inside the cell's displayed rectangle, and the grid hit-tests
        ' that point to the cell.
        Dim cell As Rectangle = grid.GetCellDisplayRectangle(column, Row, True)
        CallProtected(grid, "OnMouseClick", New MouseEventArgs(MouseButtons.Right, 1, cell.X + 5, cell.Y + 5, 0))
    End Sub

    Private Function AllControls(ByVal parent As Control) As IEnumerable(Of Control)
        ' Depth first: each child, followed by all of its descendants.
        Return parent.Controls.Cast(Of Control)().SelectMany(Function(child) {child}.Concat(AllControls(child)))
    End Function

End Class
