''' <summary>
''' A pick-list panel: it fills ListBox1 with this panel's RowTitles entry, chosen by Me.Tag, and
''' owner-draws each row as a rounded box, painting the row at CurrentGreen light green. A click
''' writes the 1-based choice into SendValue and starts the Elapsed countdown. Timer1 polls Results,
''' moves the green mark and repaints only the old and new rows, then clears the selection once the
''' countdown runs out. Layout and repainting share one rule: more than five rows with Options(Tag,
''' 3) set to "H" or "h" gives columns of five rows.
''' </summary>
Public Class frmCP

    Public Const RowHeight As Integer = 30
    Public Const RowWidth As Integer = 150
    ''' <summary>
    ''' Zero-based index of the green row. A Results value of 0 becomes -1 here, so no row is green.
    ''' </summary>
    Public CurrentGreen As Integer = 0
    ''' <summary>
    ''' Ticks left after a click before Timer1_Tick clears the selection. Zero means idle.
    ''' </summary>
    Private Elapsed As Integer = 0
    Private Const Elapse As Integer = 400

    Private Sub ListBox1_ControlRemoved(ByVal sender As Object, ByVal e As System.Windows.Forms.ControlEventArgs) Handles ListBox1.ControlRemoved
    End Sub

    Private Sub frmCP_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim i As Integer
        AddHandler Me.ListBox1.DrawItem, AddressOf Me.DrawItemHandler
        AddHandler Me.ListBox1.MeasureItem, AddressOf Me.MeasureItemHandler

        ' Me.Tag must hold an integer that indexes RowTitles, Options, Results and SendValue. It
        ' has to be set before the form loads. A panel without titles (Nothing) gets no rows.
        If Not IsNothing(RowTitles(CInt(Me.Tag))) Then
            For i = 0 To UBound(RowTitles(CInt(Me.Tag)))
                Me.ListBox1.Items.Add(RowTitles(CInt(Me.Tag))(i))
            Next i
        End If


        'This Sets up the box
        ListBox1.HorizontalScrollbar = False
        ListBox1.ItemHeight = RowHeight
        If (ListBox1.Items.Count > 5) And ((Options(CInt(Me.Tag), 3) = "H") Or (Options(CInt(Me.Tag), 3) = "h")) Then
            'Multi-column (five items)
            ListBox1.MultiColumn = True
            ListBox1.Height = 155
            ListBox1.ColumnWidth = RowWidth
            ' Whole columns of five rows, rounded up: 12 items give (12 + 4) \ 5 = 3 columns, so
            ' the width is 3 * 150 + 10 = 460.
            ListBox1.Width = ListBox1.ColumnWidth * ((ListBox1.Items.Count + 4) \ 5) + 10
        Else
            ListBox1.Width = RowWidth
            ' One 30-pixel row per item plus 5 pixels, so 4 items give 125.
            ListBox1.Height = ListBox1.Items.Count * RowHeight + 5
        End If
        Me.Height = ListBox1.Height + 50
        Me.Width = ListBox1.Width + 26
        Me.BackColor = Color.FromArgb(255, 255, 192)
        ListBox1.SelectionMode = SelectionMode.One

    End Sub

    Private Sub DrawItemHandler(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs)
        Dim c As Drawing.Color
        Dim b As Brush
        Dim BorderPen As Pen
        Dim TextFont As Font
        Dim TextBrush As Brush

        c = Color.White


        BorderPen = New Pen(Color.Blue, 1)

        ' Green is tested first, so a row that is both green and selected shows green.
        If (Me.CurrentGreen = e.Index) Then 'Currently Selected Value
            c = Color.LightGreen
        ElseIf ((e.State And DrawItemState.Selected) = DrawItemState.Selected) Then
            c = Color.FromArgb(255, 255, 200)
        End If

        b = New SolidBrush(c)

        'Fill Background
        e.Graphics.FillRectangle(b, e.Bounds.Left + 2, e.Bounds.Top + 2, e.Bounds.Width - 4, e.Bounds.Height - 4)

        'Draw text
        TextFont = New Font(System.Drawing.FontFamily.GenericSansSerif, 10, FontStyle.Bold)
        TextBrush = New SolidBrush(Color.CornflowerBlue)
        e.Graphics.DrawString(RowTitles(CInt(Me.Tag))(e.Index), TextFont, TextBrush, e.Bounds.Left + 8, e.Bounds.Top + 8)
        'Draw Corners
        e.Graphics.DrawArc(BorderPen, e.Bounds.Left + 2, e.Bounds.Top + 2, 10, 10, 180, 90)  'Top Left
        e.Graphics.DrawArc(BorderPen, e.Bounds.Right - 12, e.Bounds.Top + 2, 10, 10, 270, 90) 'Top Right
        e.Graphics.DrawArc(BorderPen, e.Bounds.Left + 2, e.Bounds.Bottom - 12, 10, 10, 90, 90) 'Bottom Left
        e.Graphics.DrawArc(BorderPen, e.Bounds.Right - 12, e.Bounds.Bottom - 12, 10, 10, 0, 90) 'Bottom Right
        'Draw Edges
        e.Graphics.DrawLine(BorderPen, e.Bounds.Left + 7, e.Bounds.Top + 2, e.Bounds.Right - 7, e.Bounds.Top + 2) 'Top
        e.Graphics.DrawLine(BorderPen, e.Bounds.Left + 7, e.Bounds.Bottom - 2, e.Bounds.Right - 7, e.Bounds.Bottom - 2) 'Bottom
        e.Graphics.DrawLine(BorderPen, e.Bounds.Left + 2, e.Bounds.Top + 7, e.Bounds.Left + 2, e.Bounds.Bottom - 7) 'Left
        e.Graphics.DrawLine(BorderPen, e.Bounds.Right - 2, e.Bounds.Top + 7, e.Bounds.Right - 2, e.Bounds.Bottom - 7) 'Right


        ' Every brush, pen and font is created on each draw call, so each is disposed here.
        b.Dispose()
        b = Nothing
        BorderPen.Dispose()
        BorderPen = Nothing
        TextFont.Dispose()
        TextBrush.Dispose()

    End Sub

    Private Sub MeasureItemHandler(ByVal sender As Object, ByVal e As System.Windows.Forms.MeasureItemEventArgs)
        ' A fixed height keeps each row at index * ItemHeight, which the repaint rectangles in
        ' Timer1_Tick rely on.
        e.ItemHeight = RowHeight
    End Sub


    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Dim PrevGreen As Integer
        Dim pressed As Integer
        'Get new value ( -1 based )
        pressed = Results(CInt(Me.Tag)) - 1
        'Only process if data is different
        If (Me.CurrentGreen <> pressed) And (pressed >= -1) Then
            PrevGreen = Me.CurrentGreen
            Me.CurrentGreen = pressed
            Dim ColWidth As Integer
            ' This local hides the RowHeight constant and takes the list's real ItemHeight.
            Dim RowHeight As Integer
            ColWidth = Me.ListBox1.ColumnWidth
            RowHeight = Me.ListBox1.ItemHeight

            If (ListBox1.Items.Count > 5) And ((Options(CInt(Me.Tag), 3) = "H") Or (Options(CInt(Me.Tag), 3) = "h")) Then
                'Multi-column
                Me.ListBox1.Invalidate(New Rectangle(ColWidth * (PrevGreen \ 5), RowHeight * (PrevGreen Mod 5), ColWidth, RowHeight))
                Me.ListBox1.Invalidate(New Rectangle(ColWidth * (Me.CurrentGreen \ 5), RowHeight * (Me.CurrentGreen Mod 5), ColWidth, RowHeight))
            Else
                'Single column
                Me.ListBox1.Invalidate(New Rectangle(0, RowHeight * PrevGreen, ColWidth, RowHeight))
                Me.ListBox1.Invalidate(New Rectangle(0, RowHeight * Me.CurrentGreen, ColWidth, RowHeight))
            End If
        End If
        'Reset value (listbox can read value for frmMain)
        If Elapsed = 1 Then
            ListBox1.SelectedIndex = -1
        End If
        'Remove Highlight
        If (Elapsed > 0) Then
            Elapsed = Elapsed - 1
        End If

    End Sub

    Private Sub ListBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBox1.SelectedIndexChanged
        'selectedIndex is 0 based, cp is 1 based.
        If ListBox1.SelectedIndex <> Me.CurrentGreen Then
            ' A cleared selection (-1) sends 0.
            SendValue(CInt(Me.Tag)) = ListBox1.SelectedIndex + 1
            Me.Elapsed = Elapse
        End If


    End Sub


End Class
