Imports Xunit

Public Class PanelTests

    <Fact>
    Public Sub ShowOpensThePanelWithItsTitlePositionAndRowsAndASecondClickKeepsIt()
        OnUi(Sub()
                 Dim lights As frmCP = ShowPanel(1)
                 Assert.Equal("Lights", lights.Text)
                 ' The ini row gives top 40 and left 30, so the location is (30, 40).
                 Assert.Equal(New Point(30, 40), lights.Location)
                 Assert.Equal({"Off", "Dim", "Bright"}, lights.ListBox1.Items.Cast(Of String)())
                 Assert.False(lights.ListBox1.MultiColumn)
                 Assert.Equal(frmCP.RowWidth, lights.ListBox1.Width)
                 ' A second click returns the same form, still shown, rather than a new one.
                 Assert.Same(lights, ShowPanel(1))
                 Assert.True(lights.Visible)
             End Sub)
    End Sub

    <Fact>
    Public Sub APanelWithoutRowTitlesOpensWithNoRows()
        Dim titles() As String = RowTitles(3)
        ' The titles are emptied for this test and put back in Finally, so later tests still see
        ' panel 4's rows.
        RowTitles(3) = Nothing
        Try
            OnUi(Sub()
                     ' A panel 4 left open by another test is closed first, so that ShowPanel
                     ' builds a new one from the emptied titles.
                     If PanelInfo(3).ptPanel IsNot Nothing Then PanelInfo(3).ptPanel.Close()
                     Dim silent As frmCP = ShowPanel(4)
                     Assert.Empty(silent.ListBox1.Items)
                     silent.Close()
                 End Sub)
        Finally
            RowTitles(3) = titles
        End Try
    End Sub

    <Fact>
    Public Sub MoreThanFiveRowsWithHGiveColumnsOfFive()
        OnUi(Sub()
                 Dim modes As frmCP = ShowPanel(2)
                 Assert.Equal(7, modes.ListBox1.Items.Count)
                 Assert.True(modes.ListBox1.MultiColumn)
                 ' Modes has seven titles and orientation H, giving two columns of five, so the
                 ' list is two row widths plus 10 wide.
                 Assert.Equal(2 * frmCP.RowWidth + 10, modes.ListBox1.Width)
             End Sub)
    End Sub

    <Fact>
    Public Sub TrayIconClickShowsTheMenuWhoseEntryOpensItsPanel()
        OnUi(Sub()
                 Dim main As frmMain = MainWindow()
                 Dim menu As ContextMenu = main.notifyIcon1.ContextMenu
                 Dim shown As Boolean = False
                 ' The menu runs its own loop while it is shown; the entry is picked from inside it.
                 AddHandler menu.Popup, Sub()
                                            shown = True
                                            main.BeginInvoke(Sub()
                                                                 ' Entry 4 is Tray, panel 5, whose form is
                                                                 ' PanelInfo(4). Hide ends the menu's loop, which
                                                                 ' lets OnClick return.
                                                                 menu.MenuItems(4).PerformClick()
                                                                 CallProtected(menu, "Hide")
                                                             End Sub)
                                        End Sub
                 CallProtected(main.notifyIcon1, "OnClick", EventArgs.Empty)
                 Assert.True(shown)
                 Dim tray As frmCP = PanelInfo(4).ptPanel
                 Assert.NotNull(tray)
                 Assert.Equal("Tray", tray.Text)
                 Assert.True(tray.Visible)
             End Sub)
    End Sub

End Class
