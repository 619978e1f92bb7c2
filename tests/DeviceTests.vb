Imports System.Net
Imports System.Net.Sockets
Imports Xunit

Public Class DeviceTests

    <Fact>
    Public Sub ThePollBringsTheDeviceValueIntoTheGreenRow()
        OnUi(Sub()
                 Dim lights As frmCP = ShowPanel(1)
                 Assert.True(WaitFor(Function() lights.CurrentGreen = 1))
                 Assert.Equal(2, Results(0))
             End Sub)
    End Sub

    <Fact>
    Public Sub ClickingARowSetsTheDeviceValueAndTheReplyMovesTheGreenRow()
        OnUi(Sub()
                 Dim modes As frmCP = ShowPanel(2)
                 Assert.True(WaitFor(Function() modes.CurrentGreen = 5))
                 modes.ListBox1.SelectedIndex = 1
                 Assert.True(WaitFor(Function() modes.CurrentGreen = 1))
                 Assert.True(WaitFor(Function() DeviceLog.Contains("set " & Root & "2.0=2")))
             End Sub)
    End Sub

    <Fact>
    Public Sub StatisticsShowCountAndResetForThePanelLastOpened()
        OnUi(Sub()
                 Dim main As frmMain = MainWindow()
                 ShowPanel(1)
                 ' Show toggles: the menu text turns to Hide and the window grows from 150 to 300.
                 ' Statistics are headed for panel 1, the last panel opened.
                 main.mnuStatsShow.PerformClick()
                 Assert.Equal("Hide", main.mnuStatsShow.Text)
                 Assert.Equal(300, main.Height)
                 Assert.Equal("Statistics for Panel 1", main.Label0.Text)
                 Assert.True(WaitFor(Function() Val(main.Label7.Text) > 0))
                 Assert.True(Val(main.Label6.Text) >= Val(main.Label7.Text))
                 main.mnuStatsReset.PerformClick()
                 ' Reset is expected to zero every counter of row 0, from index 0 through
                 ' failures.
                 For k As Integer = 0 To failures
                     Assert.Equal(0, iStats(0, k))
                 Next
                 main.mnuStatsShow.PerformClick()
                 Assert.Equal(150, main.Height)
             End Sub)
    End Sub

    <Fact>
    Public Sub FiveUnansweredPollsAfterAReplyCountOneFailureAndAnUnreachableDeviceStopsNoReception()
        OnUi(Sub()
                 Dim device As Process = StartDevice(DevicePort + 1, Root & "4.0=1")
                 ShowPanel(4)
                 Assert.True(WaitFor(Function() iStats(3, packetsReceived) > 0))
                 ' IP_RECVERR makes Linux report the ICMP port unreachable of each poll to the
                 ' pending receive, as Windows does for every UDP socket.
                 Dim socket As Socket = CType(GetType(frmMain).GetField("MyUDPClient", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(MainWindow()), UdpClient).Client
                 Dim recvErr As Integer = 1
                 ' The option value goes by reference with its 4-byte length, so it lives in a
                 ' variable that is reused to turn the option off.
                 setsockopt(CInt(socket.Handle), 0, 11, recvErr, 4)
                 device.Kill()
                 Assert.True(WaitFor(Function() iStats(3, failures) = 1))
                 Assert.Equal(0, Results(3))
                 Pump(6)
                 Assert.Equal(1, iStats(3, failures))
                 device = StartDevice(DevicePort + 1, Root & "4.0=2")
                 Assert.True(WaitFor(Function() Results(3) = 2))
                 recvErr = 0
                 setsockopt(CInt(socket.Handle), 0, 11, recvErr, 4)
                 device.Kill()
             End Sub)
    End Sub

    <Fact>
    Public Sub AnErrorReplyCountsUnderItsError()
        OnUi(Sub()
                 Dim main As frmMain = MainWindow()
                 ShowPanel(3).ListBox1.SelectedIndex = 1
                 Assert.True(WaitFor(Function() iStats(2, noSuchName) = 1))
                 Assert.True(WaitFor(Function() main.Label2.Text = "1"))
                 Assert.Equal(0, Results(2))
             End Sub)
    End Sub

    <Fact>
    Public Sub OnlyAReplyMatchingOidSlotCommunityAndAddressMovesAPanel()
        OnUi(Sub()
                 ShowPanel(5)
                 Assert.True(WaitFor(Function() Results(4) = 1))
                 PanelInfo(4).ptPanel.Close()
                 Pump(1.5)
                 Dim failed As Integer = iStats(0, failures)
                 ' Each of these five differs from a good reply in one thing: the community, the
                 ' slot before @ (6 for 5), the source address, a NULL value instead of an
                 ' INTEGER, and OID arc 6 instead of 5. None may move the value or add a failure.
                 Send("127.0.0.1", Reply("5@other", {2, 1, 2}))
                 Send("127.0.0.1", Reply("6@public", {2, 1, 2}))
                 Send("127.0.0.2", Reply("5@public", {2, 1, 2}))
                 Send("127.0.0.1", Reply("5@public", {5, 0}))
                 Send("127.0.0.1", Reply("5@public", {2, 1, 2}, 6))
                 Pump(0.5)
                 Assert.Equal(1, Results(4))
                 Assert.Equal(failed, iStats(0, failures))
                 ' With every field matching, the value moves to 2.
                 Send("127.0.0.1", Reply("5@public", {2, 1, 2}))
                 Assert.True(WaitFor(Function() Results(4) = 2))
                 ' Slot 0 goes out as the character "0".
                 Options(4, 4) = "0"
                 Send("127.0.0.1", Reply("0@public", {2, 1, 3}))
                 Assert.True(WaitFor(Function() Results(4) = 3))
                 ' Slot 5 is put back for the tests that follow.
                 Options(4, 4) = "5"
             End Sub)
    End Sub

    <Runtime.InteropServices.DllImport("libc")>
    Private Shared Function setsockopt(ByVal socket As Integer, ByVal level As Integer, ByVal name As Integer, ByRef value As Integer, ByVal length As Integer) As Integer
    End Function

    Private Sub Send(ByVal from As String, ByVal packet() As Byte)
        ' Binding to from as the local address makes it the source of the packet, so a reply can
        ' seem to come from 127.0.0.2.
        Using client As New UdpClient(New IPEndPoint(IPAddress.Parse(from), 0))
            client.Send(packet, packet.Length, "127.0.0.1", 16558)
        End Using
    End Sub

    ''' <summary>
    ''' A GetResponse for the OID 1.3.6.1.4.1.16557.3.1.arc.0, by default panel 5's, carrying the
    ''' value's bytes.
    ''' </summary>
    Private Function Reply(ByVal community As String, ByVal value() As Byte, Optional ByVal arc As Byte = 5) As Byte()
        ' OID tag 6 with length 12, then 2B for 1.3, then 81 81 2D for 16557, since (1 * 128 + 1)
        ' * 128 + 45 = 16557.
        Dim oid() As Byte = {6, 12, &H2B, 6, 1, 4, 1, &H81, &H81, &H2D, 3, 1, arc, 0}
        Dim varbinds() As Byte = Tlv(&H30, Tlv(&H30, oid.Concat(value).ToArray()))
        ' Request ID 1, error status 0 and error index 0, each a one-byte INTEGER.
        Dim pdu() As Byte = Tlv(&HA2, New Byte() {2, 1, 1, 2, 1, 0, 2, 1, 0}.Concat(varbinds).ToArray())
        ' Version 0 (SNMPv1) and the community as an OCTET STRING come before the PDU.
        Return Tlv(&H30, New Byte() {2, 1, 0}.Concat(Tlv(4, Text.Encoding.ASCII.GetBytes(community))).Concat(pdu).ToArray())
    End Function

    Private Function Tlv(ByVal tag As Byte, ByVal content() As Byte) As Byte()
        ' Only the one-byte length form is written, which covers these packets, all under 128
        ' bytes.
        Return New Byte() {tag, CByte(content.Length)}.Concat(content).ToArray()
    End Function

End Class
