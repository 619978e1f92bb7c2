''' <summary>
''' Lists MibData entries from index 1 up in a details ListView, one row each with its index, dotted
''' OID, name, decoded syntax and access, and description. Entries that are not Integer or Enum
''' syntax with access Both are greyed, and a double-click returns OK only for entries that pass
''' that same test. Releasing the mouse over the Syntax cell of an Enum entry turns its enumeration
''' text into a context menu. List item k maps to MibData(k + 1), and each item's text holds that
''' MibData index.
''' </summary>
Public Class frmShowMibs2

    Private Sub frmShowMibs2_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown

        Dim i As Integer
        Dim cX1 As Windows.Forms.ColumnHeader
        Dim cX2 As Windows.Forms.ColumnHeader
        Dim cX3 As Windows.Forms.ColumnHeader
        Dim cX4 As Windows.Forms.ColumnHeader
        Dim cX5 As Windows.Forms.ColumnHeader
        Dim cX6 As Windows.Forms.ColumnHeader
        Dim x As System.Windows.Forms.ListViewItem
        Dim Access As String
        Dim OID As String
        Dim Syntax As String
        Dim j As Integer

        With lvwMibs
            ' Clear removes the columns as well as the items, so showing the form again rebuilds
            ' the headers instead of adding a second set.
            .Clear()
            .View = View.Details
            .LabelEdit = False
            .AllowColumnReorder = True
            .CheckBoxes = False
            .FullRowSelect = True
            .GridLines = True
            .HideSelection = False

            cX1 = New ColumnHeader
            With cX1
                .Text = ""
                .Width = 40
            End With

            cX2 = New ColumnHeader
            With cX2
                .Text = "OID"
                .Width = 180
            End With

            cX3 = New ColumnHeader
            With cX3
                .Text = "Name"
                .Width = 120
            End With

            cX4 = New ColumnHeader
            With cX4
                .Text = "Syntax"
                .Width = 70
            End With

            cX5 = New ColumnHeader
            With cX5
                .Text = "Access"
                .Width = 60
            End With

            cX6 = New ColumnHeader
            With cX6
                .Text = "Description"
                .Width = 1000
            End With

            .Columns.Add(cX1)
            .Columns.Add(cX2)
            .Columns.Add(cX3)
            .Columns.Add(cX4)
            .Columns.Add(cX5)
            .Columns.Add(cX6)

        End With

        lvwMibs.BeginUpdate()                                           ' set to skip refreshing until EndUpdate executed
        ' Index 0 of MibData is skipped, which gives the offset of one used by the double-click
        ' handler.
        For i = 1 To UBound(MibData)

            ' Element 0 of mtiOID gives the last used index; the text starts with a fixed "1.3"
            ' and appends elements 2 onward, so with mtiOID(0) = 4 and elements 2 to 4 holding 6,
            ' 1, 2 the result is "1.3.6.1.2".
            OID = "1.3"
            For j = 2 To MibData(i).mtiOID(0)
                OID &= "." & MibData(i).mtiOID(j)
            Next


            ' Codes without a name here are shown as their number.
            Select Case MibData(i).mtiSyntax
                Case synOID
                    Syntax = "OID"
                Case synInt
                    Syntax = "Integer"
                Case synStr
                    Syntax = "OCTET"
                Case synSeq
                    Syntax = "Sequence"
                Case synNull
                    Syntax = "Null"
                Case synEnum
                    Syntax = "Enum"
                Case synIP
                    Syntax = "IPAddress"
                Case synCtr
                    Syntax = "Counter"
                Case synTime
                    Syntax = "Time"
                Case synDstr
                    Syntax = "DisplayStr"
                Case synPhys
                    Syntax = "PhysAddress"
                Case Else
                    Syntax = CStr(MibData(i).mtiSyntax)
            End Select

            ' decode access
            Select Case MibData(i).mtiAccess
                Case accNone
                    Access = "None"
                Case accRead
                    Access = "Read"
                Case accBoth
                    Access = "Both"
                Case accWrite
                    Access = "Write"
                Case Else
                    Access = ""
            End Select

            ' The first column holds the MibData index as text, which lvwMibs_MouseUp turns back
            ' into an index with CInt.
            x = New ListViewItem(CStr(i))                   ' set index number on far left of listview
            x.SubItems.Add(OID)
            x.SubItems.Add(MibData(i).mtsName)
            x.SubItems.Add(Syntax)
            x.SubItems.Add(Access)
            x.SubItems.Add(MibData(i).mtsDescription)

            ' Only Integer or Enum entries with access Both stay black; an Enum with Read access,
            ' or a Counter with Both, is greyed.
            If (MibData(i).mtiSyntax <> synEnum And MibData(i).mtiSyntax <> synInt) Or MibData(i).mtiAccess <> accBoth Then x.ForeColor = Color.Gray
            lvwMibs.Items.Add(x)

        Next i

        lvwMibs.EndUpdate()                                             ' attempt to update display

    End Sub

    Private Sub lvwMibs_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lvwMibs.DoubleClick

        ' set dialogresult to OK when item double clicked in mib
        Dim z As Integer

        ' List item k shows MibData(k + 1) because the fill loop starts at 1.
        z = 1 + lvwMibs.SelectedIndices(0)

        ' Setting DialogResult closes a modally shown form; a double-click on a greyed entry does
        ' nothing.
        If (MibData(z).mtiSyntax = synEnum Or MibData(z).mtiSyntax = synInt) And MibData(z).mtiAccess = accBoth Then Me.DialogResult = Windows.Forms.DialogResult.OK

    End Sub

    Private Sub lvwMibs_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvwMibs.MouseUp
        ' Handles when a left mouse is pushed in the listview
        ' displays the available options in a context menu

        Dim OPT As String                                           ' stores options from MIB enum field
        Dim opss() As String
        Dim item As ListViewItem
        Dim subitem As ListViewItem.ListViewSubItem
        Dim i As Integer = 0
        Dim hti As ListViewHitTestInfo


        hti = lvwMibs.HitTest(e.Location)

        If IsNothing(hti.Item) Then Exit Sub                        ' exit if no item clicked on
        ' This is the SubItems index, not the display position, so dragging columns into a new
        ' order does not change which index is Syntax.
        i = hti.Item.SubItems.IndexOf(hti.SubItem)                  ' store the index of the subitem

        ' Index 3 is the Syntax column, after the row index, OID and Name.
        If Not (i = 3) Then Exit Sub                                ' exit unless the syntax parameter is clicked on
        item = hti.Item
        subitem = item.SubItems(i)

        If Not (subitem.Text = "Enum") Then Exit Sub

        ' The item text is the MibData index, so this reads the same entry the row was built from.
        OPT = MibData(CInt(item.Text)).mtsEnum                      ' load operations parameters into opt

        ' Line breaks and other characters below a space become spaces so they do not appear
        ' inside menu entries.
        For i = 1 To Len(OPT)                                       ' strip out any control characters    
            If Mid(OPT, i, 1) < " " Then
                Mid(OPT, i, 1) = " "
            End If
        Next

        ' A comma-separated list gives one menu entry per item, so "up(1), down(2)" gives two
        ' entries after trimming.
        opss = Split(OPT, ",", , CompareMethod.Binary)

        For i = 0 To UBound(opss)                                   ' trim spaces at either end of option
            opss(i) = opss(i).Trim
        Next

        cmsEnum.Items.Clear()

        For i = 0 To UBound(opss)
            cmsEnum.Items.Add(opss(i))
        Next

        ' The menu opens 20 pixels to the right of the pointer, in lvwMibs coordinates.
        cmsEnum.Show(lvwMibs, New Point(e.X + 20, e.Y))             ' show context menu

    End Sub

End Class
