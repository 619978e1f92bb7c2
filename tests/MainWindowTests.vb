Imports System.Net.NetworkInformation
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class MainWindowTests

    <Fact>
    Public Sub StartEnablesOneButtonAndTrayEntryPerConfiguredPanelAndListens()
        OnUi(Sub()
                 Dim main As frmMain = MainWindow()
                 Assert.Equal("SNMP Control Panels", main.Text)
                 Assert.NotNull(main.notifyIcon1.Icon)
                 Dim menu As ContextMenu = main.notifyIcon1.ContextMenu
                 Dim titles() As String = {"Lights", "Modes", "Missing", "Silent", "Tray"}
                 ' JallaLix.ini holds ten panel rows and only the first five are filled. Buttons
                 ' and tray entries 1 to 5 should therefore be enabled and visible, and 6 to 10
                 ' not, each entry showing its panel's title.
                 For i As Integer = 0 To 9
                     Dim button As Control = main.Controls("btnShowCP" & (i + 1))
                     Assert.Equal(i < 5, button.Enabled)
                     Assert.Equal(i < 5, menu.MenuItems(i).Visible)
                     If i < 5 Then Assert.Equal(titles(i), menu.MenuItems(i).Text)
                 Next
                 ' 16558 is the port that DeviceTests sends its replies to.
                 Assert.Contains(IPGlobalProperties.GetIPGlobalProperties().GetActiveUdpListeners(), Function(listener) listener.Port = 16558)
             End Sub)
    End Sub

    <Fact>
    Public Sub AboutListsCompanyProductAssemblyFolderVersionAndAddress()
        OnUi(Sub()
                 Dim entries As List(Of String) = MainWindow().mnuAbout.DropDownItems.Cast(Of ToolStripItem)().Select(Function(item) item.Text).ToList()
                 Assert.Equal(6, entries.Count)
                 Assert.Equal("FENROVIO", entries(0))
                 Assert.Equal("SNMP Control Panels", entries(1))
                 Assert.Equal("prjControlPanel", entries(2))
                 ' The folder entry is the directory holding the program's assembly, where
                 ' JallaLix.ini is also written.
                 Assert.Equal(ProgramFolder, entries(3))
                 Assert.Equal("Version 1:0:0", entries(4))
                 ' Two spaces follow "is" in the expected text.
                 Assert.Matches("^Local IP is  \d+\.\d+\.\d+\.\d+$", entries(5))
             End Sub)
    End Sub

End Class
