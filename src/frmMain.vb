Imports System.Net
Imports System.Net.Sockets

Public Class frmMain

    Dim WithEvents Panel1 As prjControlPanel.frmCP
    Dim WithEvents Panel2 As prjControlPanel.frmCP
    Dim WithEvents Panel3 As prjControlPanel.frmCP
    Dim WithEvents Panel4 As prjControlPanel.frmCP
    Dim WithEvents Panel5 As prjControlPanel.frmCP
    Dim WithEvents Panel6 As prjControlPanel.frmCP
    Dim WithEvents Panel7 As prjControlPanel.frmCP
    Dim WithEvents Panel8 As prjControlPanel.frmCP
    Dim WithEvents Panel9 As prjControlPanel.frmCP
    Dim WithEvents Panel10 As prjControlPanel.frmCP
    Dim ContextMenu1 As ContextMenu
    Friend WithEvents notifyIcon1 As System.Windows.Forms.NotifyIcon

    Private udpReceived() As Byte    'Used to Receive Data from Udp Client
    Dim MyUDPClient As UdpClient     'UdpClient Object, receives into the specified port
    Dim RemoteEndPoint As New System.Net.IPEndPoint(0, 0)

    Dim PanelCounter As Integer = 0
    Dim btnIndex As Integer = 0
    Delegate Sub CallUdp_DataArrival()

    Private Sub btnShowCP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        'Shows the control panel for the Button that was clicked,
        'Converts the ASCII based OID from helper table to BER based OID and stores into array.
        Dim btnSender As Button = CType(sender, Button)

        ' "btnShowCP" is 9 characters, so "btnShowCP10" gives 10 - 1 = 9, the zero-based panel
        ' index.
        btnIndex = CInt(Val(btnSender.Name.Substring(9)) - 1)
        ' The OID is re-encoded on every click, so an edited OID takes effect here.
        strOIDtoBER(btnIndex)

        If IsNothing(PanelInfo(btnIndex).ptPanel) = False Then
            'Test to see if PanelInfo(btnIndex) is pointing to an Existing Panel
            'If not then we have not yet created one for this Panel, so create one
            If PanelInfo(btnIndex).ptPanel.IsDisposed = False Then
                'IsDisposed Returns True if the Form has been closed do this and checking will catch it
                PanelInfo(btnIndex).ptPanel.WindowState = FormWindowState.Normal
                PanelInfo(btnIndex).ptPanel.BringToFront()

            Else

                PanelInfo(btnIndex).ptPanel = New frmCP
                PanelInfo(btnIndex).ptPanel.Name = PanelInfo(btnIndex).ptName
                PanelInfo(btnIndex).ptPanel.Text = Options(btnIndex, 1)
                ' Options 8 and 9 hold top and left and must be numeric.
                PanelInfo(btnIndex).ptPanel.Top = CType(Options(btnIndex, 8), Integer)
                PanelInfo(btnIndex).ptPanel.Left = CType(Options(btnIndex, 9), Integer)
                PanelInfo(btnIndex).ptPanel.Tag = btnIndex
                ' Clears any pending set so a new panel does not send a stale value.
                SendValue(btnIndex) = 0
                PanelInfo(btnIndex).ptPanel.Show()

            End If

        Else
            PanelInfo(btnIndex).ptPanel = New frmCP
            PanelInfo(btnIndex).ptPanel.Name = PanelInfo(btnIndex).ptName
            PanelInfo(btnIndex).ptPanel.Text = Options(btnIndex, 1)
            PanelInfo(btnIndex).ptPanel.Top = CType(Options(btnIndex, 8), Integer)
            PanelInfo(btnIndex).ptPanel.Left = CType(Options(btnIndex, 9), Integer)
            PanelInfo(btnIndex).ptPanel.Tag = btnIndex
            SendValue(btnIndex) = 0
            PanelInfo(btnIndex).ptPanel.Show()
        End If
        ' btnIndex also picks which panel's statistics the timer shows and Reset clears.
        Label0.Text = ("Statistics for Panel " & CStr(btnIndex + 1))
    End Sub

    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim i As Integer
        ContextMenu1 = New ContextMenu()
        'create a context menu and add entries for each object defined in our ini file
        For i = 0 To UBound(Options)
            ' Each item's Index is its position i, which ContextMenu1_Click maps back to button
            ' i + 1.
            ContextMenu1.MenuItems.Add(CStr(i + 1), AddressOf ContextMenu1_Click)
        Next
        'Init the icon for the message tray
        notifyIcon1 = New System.Windows.Forms.NotifyIcon(Me.components)
        notifyIcon1.Icon = GetEmbeddedIcon("prjControlPanel.IRTsnmp2.ico")
        notifyIcon1.Text = "Right click to launch an FENROVIO Control Panel"
        notifyIcon1.ContextMenu = ContextMenu1
        notifyIcon1.Visible = True
        'Init The form Icon for the form
        Me.Icon = GetEmbeddedIcon("prjControlPanel.IRTsnmp2.ico")
        PanelInfo(0).ptName = "PANEL1"
        PanelInfo(0).ptIndex = 0
        PanelInfo(0).ptPanel = Panel1
        PanelInfo(1).ptName = "PANEL2"
        PanelInfo(1).ptIndex = 1
        PanelInfo(1).ptPanel = Panel2
        PanelInfo(2).ptName = "PANEL3"
        PanelInfo(2).ptIndex = 2
        PanelInfo(2).ptPanel = Panel3
        PanelInfo(3).ptName = "PANEL4"
        PanelInfo(3).ptIndex = 3
        PanelInfo(3).ptPanel = Panel4
        PanelInfo(4).ptName = "PANEL5"
        PanelInfo(4).ptIndex = 4
        PanelInfo(4).ptPanel = Panel5
        PanelInfo(5).ptName = "PANEL6"
        PanelInfo(5).ptIndex = 5
        PanelInfo(5).ptPanel = Panel6
        PanelInfo(6).ptName = "PANEL7"
        PanelInfo(6).ptIndex = 6
        PanelInfo(6).ptPanel = Panel7
        PanelInfo(7).ptName = "PANEL8"
        PanelInfo(7).ptIndex = 7
        PanelInfo(7).ptPanel = Panel8
        PanelInfo(8).ptName = "PANEL9"
        PanelInfo(8).ptIndex = 8
        PanelInfo(8).ptPanel = Panel9
        PanelInfo(9).ptName = "PANEL10"
        PanelInfo(9).ptIndex = 9
        PanelInfo(9).ptPanel = Panel10
        ReadOptions()
        AddHandler btnShowCP1.Click, AddressOf btnShowCP_Click
        AddHandler btnShowCP2.Click, AddressOf btnShowCP_Click
        AddHandler btnShowCP3.Click, AddressOf btnShowCP_Click
        AddHandler btnShowCP4.Click, AddressOf btnShowCP_Click
        AddHandler btnShowCP5.Click, AddressOf btnShowCP_Click
        AddHandler btnShowCP6.Click, AddressOf btnShowCP_Click
        AddHandler btnShowCP7.Click, AddressOf btnShowCP_Click
        AddHandler btnShowCP8.Click, AddressOf btnShowCP_Click
        AddHandler btnShowCP9.Click, AddressOf btnShowCP_Click
        AddHandler btnShowCP10.Click, AddressOf btnShowCP_Click
        BackColor = Color.FromArgb(255, 255, 192)
        ' Needs ReadOptions done and one menu item per Options row, both above.
        SetButtonEnables()
        Dim sLocalIP As String = ""
        ' Takes the first IPv4 address of this host; left blank if there is none.
        Dim HostEntry As IPHostEntry = Dns.GetHostEntry("")
        For Each HostClient As Object In HostEntry.AddressList
            If HostClient.AddressFamily = AddressFamily.InterNetwork Then
                sLocalIP = HostClient.ToString()
                Exit For
            End If
        Next

        'Populate the About Menu Item.
        mnuAbout.DropDownItems.Add(My.Application.Info.CompanyName)
        mnuAbout.DropDownItems.Add(My.Application.Info.ProductName)
        mnuAbout.DropDownItems.Add(My.Application.Info.AssemblyName)
        mnuAbout.DropDownItems.Add(My.Application.Info.DirectoryPath)
        mnuAbout.DropDownItems.Add("Version " & CStr(My.Application.Info.Version.Major) & ":" & CStr(My.Application.Info.Version.Minor) & ":" & CStr(My.Application.Info.Version.Revision))
        mnuAbout.DropDownItems.Add("Local IP is  " & sLocalIP)
        Me.Height = 150

    End Sub

    Private Sub frmMain_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Shown

        Try
            ' Binding after the form is shown means its handle exists when UdpHandling calls
            ' Me.Invoke. If the bind fails, MyUDPClient stays Nothing and nothing is received.
            MyUDPClient = New UdpClient(16558)
            MyUDPClient.BeginReceive(AddressOf UdpHandling, 0)

        Catch ex As System.Exception
            MsgBox("Port 16558 is already in use on this computer : " & ex.Message, MsgBoxStyle.Information, " Port In Use")
        End Try
    End Sub

    Private Sub ReadOptions()
        Dim s As Short
        Dim l As Short
        Dim InputLine As String
        Dim OptionLine() As String
        Dim RowData() As String
        Dim RowLength As Integer
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        'Init the Options Array
        For s = 0 To UBound(Options)
            For l = 0 To UBound(Options, 2)
                Options(s, l) = ""
            Next
        Next
        'Read In the ini file created by the Hosting machine
        If Len(Dir(My.Application.Info.DirectoryPath & "\JallaLix.ini")) <> 0 Then
            FileOpen(1, My.Application.Info.DirectoryPath & "\JallaLix.ini", OpenMode.Binary)
            InputLine = Space(CInt(LOF(1) + 1)) 'Make the String the required length.
            FileGet(1, InputLine)
            FileClose(1)

            ' Records are separated by "/". The first is a flat comma list of all options, row by
            ' row: with 10 fields per row, panel 3's field 1 is item 21. It must hold a full row
            ' for every panel or the read throws.
            OptionLine = Split(InputLine, ("/"))
            RowData = Split(OptionLine(0), ",")
            For s = 0 To UBound(Options)
                RowLength = UBound(Options, 2) + 1
                For l = 0 To RowLength - 1
                    Options(s, l) = RowData(RowLength * s + l)
                Next
            Next
            ' Each later record is "i,j,title,..." and gives RowTitles(i) j + 1 slots; more titles
            ' than that throws.
            For s = 1 To UBound(OptionLine)
                RowData = Split(OptionLine(s), ",")
                i = CType(RowData(0), Integer)
                j = CType(RowData(1), Integer)
                ReDim RowTitles(i)(j)
                For k = 2 To UBound(RowData)
                    RowTitles(i)(k - 2) = RowData(k)
                Next
            Next
        End If

    End Sub

    Public Sub ContextMenu1_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim sndr As Button
        sndr = CType(Me.Controls("btnShowCP" & CStr(sender.Index + 1)), Button)
        btnShowCP_Click(sndr, EventArgs.Empty)
    End Sub


    Private Function SetButtonEnables()
        'Set the enable property of the Panel Show buttons according to wether a configuration is specified in the ini file
        'or not.  Also will set the Popup menu for the notify icon with the appropriate panel name.
        Dim i As Integer
        Dim sndr As Button
        For i = 0 To UBound(Options)
            sndr = CType(Me.Controls("btnShowCP" & CStr(i + 1)), Button)
            ' Options(i, 0) is the OID; blank means unconfigured, and its tray entry is hidden.
            If Len(Options(i, 0)) = 0 Then
                sndr.Enabled = False
                ContextMenu1.MenuItems(i).Visible = False
            Else
                sndr.Enabled = True
                ContextMenu1.MenuItems(i).Text = Options(i, 1)
                ContextMenu1.MenuItems(i).Visible = True
            End If
        Next
        Return 0
    End Function

    Private Sub notifyIcon1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles notifyIcon1.Click
        ContextMenu1.Show(Me, Me.PointToClient(Cursor.Position))
    End Sub

    ''' <summary>
    ''' Each tick sends pending sets, then polls one panel with a get, cycling through the ten. At
    ''' the default 100 ms interval each panel is polled about once a second.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Dim i As Integer

        For i = 0 To UBound(Options)
            ' SendValue 0 means nothing pending, so 0 itself is never sent; a value equal to the
            ' last reply is not resent.
            If SendValue(i) > 0 And SendValue(i) <> Results(i) Then
                If IsNothing(PanelInfo(i).ptPanel) = False Then
                    If PanelInfo(i).ptPanel.IsDisposed = False Then
                        SendPacket(lrSet, i)
                        SendValue(i) = 0
                        ' Moves the poll below to the panel after the one just set.
                        PanelCounter = i + 1
                    End If
                End If
            End If
        Next i

        If IsNothing(PanelInfo(PanelCounter).ptPanel) = False Then
            If PanelInfo(PanelCounter).ptPanel.IsDisposed = False Then
                SendPacket(lrGet, PanelCounter)
                ' Counts down per poll and is reset to 5 by each reply, so a failure is counted
                ' once when it reaches 0 and not again until a reply arrives.
                If ReceiveTimeout(PanelCounter) > 0 Then
                    ReceiveTimeout(PanelCounter) -= 1
                    If ReceiveTimeout(PanelCounter) = 0 Then
                        Results(PanelCounter) = 0
                        iStats(PanelCounter, failures) = (iStats(PanelCounter, failures) + 1) Mod &H100000000
                    End If
                End If
            End If
        End If
        ' Shows the panel last opened: Label1 to Label5 are error counts, Label6 to Label9 sent,
        ' received, sets and failures.
        Label1.Text = CStr(iStats(btnIndex, tooBig))
        Label2.Text = CStr(iStats(btnIndex, noSuchName))
        Label3.Text = CStr(iStats(btnIndex, badValue))
        Label4.Text = CStr(iStats(btnIndex, onlyRead))
        Label5.Text = CStr(iStats(btnIndex, genErr))
        Label6.Text = CStr(iStats(btnIndex, packetsSent))
        Label7.Text = CStr(iStats(btnIndex, packetsReceived))
        Label8.Text = CStr(iStats(btnIndex, operations))
        Label9.Text = CStr(iStats(btnIndex, failures))

        PanelCounter = (PanelCounter + 1) Mod 10
        If MyUDPClient IsNot Nothing AndAlso MyUDPClient.Available > 511 Then
            MyUDPClient.BeginReceive(AddressOf UdpHandling, 0)
        End If
    End Sub

    Private Sub mnuSetUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSetUp.Click
        frmOptionsEdit.ShowDialog()
        ' Disposing the default instance makes the next access create a fresh form.
        frmOptionsEdit.Dispose()
        SetButtonEnables()
    End Sub

    ''' <summary>
    ''' Builds an SNMPv1 message from two templates, bUdpPa (header) and bUdpPb (PDU), each with its
    ''' byte count in element 0. PType 160 sends a GetRequest, 163 a SetRequest of SendValue.
    ''' </summary>
    Private Sub SendPacket(ByRef PType As Integer, ByVal PanelIndex As Integer)
        Dim i As Short
        Dim j As Short
        Dim q As Short
        Dim newPacketA(511) As Byte
        Dim newPacketB() As Byte
        Dim k As Integer
        Dim p As Integer
        Dim e As System.Exception
        'First we create the main structure

        For i = 0 To CType(bUdpPa(0), Short) - 1
            newPacketA(i) = bUdpPa(i + 1)
        Next
        ' The community goes out as "<host char>@<community>", hence length + 2.
        newPacketA(i) = CType(Len(Options(PanelIndex, 5)) + 2, Byte)
        i += 1

        ' The host number becomes one character: 0 to 9 give '0' to '9', 10 gives 'A' (10 + 55 =
        ' 65).
        If Val(Options(PanelIndex, 4)) > 9 Then
            newPacketA(i) = CType(Val(Options(PanelIndex, 4)) + 55, Byte)
        Else
            newPacketA(i) = CType(Val(Options(PanelIndex, 4)) + 48, Byte)
        End If
        i += 1
        newPacketA(i) = &H40
        i += 1
        For k = 0 To Len(Options(PanelIndex, 5)) - 1
            newPacketA(i) = CType(Asc(Options(PanelIndex, 5).Substring(k, 1)), Byte)
            i += 1
        Next
        ' Index 3 holds the count of bytes after it, so far the header only.
        newPacketA(3) = CType(i - 4, Byte)

        'Now add the BerOid and the send value.
        'Build the Body

        ReDim newPacketB(511)
        For j = 0 To CType(bUdpPb(0), Short) - 1
            newPacketB(j) = bUdpPb(j + 1)
        Next

        ' Copies BerOid(PanelIndex, 0) as the OID length byte, then the encoded OID ending in 0.
        For p = 0 To BerOid(PanelIndex, 0)
            newPacketB(j) = BerOid(PanelIndex, p)
            j += 1
        Next

        ' A set carries INTEGER, length 1, one byte, so SendValue must be 0 to 255; a get carries
        ' NULL (05 00) and keeps the template's first byte as the PDU tag.
        If PType = lrSet Then
            newPacketB(j) = 2
            j += 1
            newPacketB(j) = 1
            j += 1
            newPacketB(j) = CType(SendValue(PanelIndex), Byte)
            newPacketB(0) = lrSet
        ElseIf PType = lrGet Then
            newPacketB(j) = 5
            j += 1
            newPacketB(j) = 0
        End If

        ' j + 1 is the body length. Example: j = 40 gives 37, 24 and 20. Each is a single
        ' short-form length byte, so each must stay under 128.
        newPacketB(3) = CType(j + 1 - 4, Byte)  'This is the Length of the Whole Packet excluding the message type and the first length
        newPacketB(16) = CType(j + 1 - 17, Byte) 'This is the Length of the variable portion of the PDU excluding the message type and the first length
        newPacketB(20) = CType(j + 1 - 21, Byte) 'This is the Length of the variables portion of the PDU, excluding the message type and the first length- Includes the first two variable definition bytes

        ReDim Preserve newPacketB(j)

        'Now we have to Join it to the Main Packet

        q = newPacketA(3)
        ' Example: a header with i = 20 leaves 16 here; a 41-byte body makes it 57 and the packet
        ' 61 bytes. The total sits in one byte, so it must stay under 256.
        newPacketA(3) = CType(q + j + 1, Byte)

        'increment the request ID counter for this panel by one
        RequestID(PanelIndex) = (RequestID(PanelIndex) + 1) Mod &H80
        newPacketB(6) = CType(RequestID(PanelIndex), Byte)
        For q = 0 To j
            newPacketA(i + q) = newPacketB(q)
        Next

        ReDim Preserve newPacketA(newPacketA(3) + 3)
        ' Send failures, including no socket after the port bind failed, are swallowed and not
        ' counted as sent.
        Try
            MyUDPClient.Send(newPacketA, UBound(newPacketA) + 1, Options(PanelIndex, 6), CType(Val(Options(PanelIndex, 7)), Integer))
            iStats(PanelIndex, packetsSent) = (iStats(PanelIndex, packetsSent) + 1) Mod &H100000000
            If PType = lrSet Then
                iStats(PanelIndex, operations) = (iStats(PanelIndex, operations) + 1) Mod &H100000000
            End If
        Catch e
        End Try
    End Sub

    ''' <summary>
    ''' Encodes Options(PanelIndex, 0) into BerOid. The first two components are taken as 1.3 and
    ''' written as 0x2B (40 * 1 + 3); the rest go base 128 with the top bit set on every byte but
    ''' the last.
    ''' </summary>
    Private Sub strOIDtoBER(ByVal PanelIndex As Integer)
        Dim j As Integer
        Dim i As Byte
        Dim k As Integer
        Dim strOIDBuf() As String
        i = 2

        strOIDBuf = Split(Options(PanelIndex, 0), ".")
        BerOid(PanelIndex, 1) = &H2B
        For j = 2 To UBound(strOIDBuf)
            k = CInt(Val(strOIDBuf(j)))
            Select Case k
                ' Example: 20000 gives 81 9C 20 (1 * 16384 + 28 * 128 + 32). Only components from
                ' 0 to 32767 have a case.
                Case 16384 To &H7FFF '32767
                    BerOid(PanelIndex, i) = CType(k \ &H4000 + &H80, Byte)
                    k = k Mod &H4000
                    i += 1
                    BerOid(PanelIndex, i) = CType(k \ &H80 + &H80, Byte)
                    k = k Mod &H80
                    i += 1
                    BerOid(PanelIndex, i) = CType(k, Byte)
                ' Example: 300 gives 82 2C.
                Case &H80 To &H3FFF '16383
                    BerOid(PanelIndex, i) = CType(k \ &H80 + &H80, Byte)
                    k = k Mod &H80
                    i += 1
                    BerOid(PanelIndex, i) = CType(k, Byte)
                Case &H0 To &H7F '127
                    BerOid(PanelIndex, i) = CType(k, Byte)
            End Select
            i += 1
        Next
        ' i counts bytes 1 to i, so it doubles as the BER length, including the 0 sub-identifier
        ' added last. Example: "1.3.6.1.4" gives 05 2B 06 01 04 00.
        BerOid(PanelIndex, 0) = i
        BerOid(PanelIndex, i) = &H0
    End Sub

    Public Sub UdpHandling(ByVal Result As System.IAsyncResult)
        Dim d As New CallUdp_DataArrival(AddressOf Udp_DataArrival)
        Try
            ' EndReceive sets RemoteEndPoint to the sender, which matching uses. If the client was
            ' disposed, udpReceived keeps its previous contents. A socket error, such as an ICMP
            ' unreachable from an offline device, leaves nothing to read, and Udp_DataArrival only
            ' re-arms the receive.
            udpReceived = MyUDPClient.EndReceive(Result, RemoteEndPoint)
        Catch ex As ObjectDisposedException
        Catch ex As SocketException
            udpReceived = Nothing
        End Try
        'Invoke is Used here rather than BeginInvoke as there is no reason to 
        'Allow the rest of this function to proceed until the Form has been invoked
        'by the Main Thread
        Me.Invoke(d)
    End Sub
    Private Sub Udp_DataArrival()

        Dim sBufHost As String = ""
        Dim sBufCom As String = ""
        Dim ReceivedOid() As Byte
        Dim sysBufIndex As Integer = 4
        Dim reqID As UInt32 = 0
        Dim errStatus As Integer = 0
        Dim errIndex As Integer = 0
        Dim CharIndex As Integer
        Dim sdresult As Integer = 0
        Dim hostIP As String = RemoteEndPoint.Address.ToString
        Dim iIndex As Integer = -1 'Used to determine if a sysname matches.

        Try
        ' Walks an SNMPv1 message byte by byte. udpReceived(1) is the message length byte: in
        ' short form the version value is at 4, with 0x81 it is at 5, with 0x82 at 6.
        If udpReceived IsNot Nothing AndAlso UBound(udpReceived) > 0 Then
            Select Case udpReceived(1)
                Case &H82 'Message length takes two bytes, incoming packet Long
                    sysBufIndex = 6
                Case &H81 'Message length takes one byte
                    sysBufIndex = 5
            End Select

            'Test to see if this response is for Presence or to Sysname
            If udpReceived(sysBufIndex) = &H0 Then
                sysBufIndex = sysBufIndex + 2
                ' The community is "<host char>@<name>", as SendPacket writes it, so it holds at
                ' least 3 bytes.
                If udpReceived(sysBufIndex) >= 3 Then
                    If udpReceived(sysBufIndex + 2) = &H40 Then
                        'Handles the difference between ASCII numerals and ASCII letters
                        'Called at the 03 index of newPacket and loads the value of ASCII <index>
                        Select Case udpReceived(sysBufIndex + 1)
                            Case &H30 To &H39 '48 To 57
                                sBufHost = Chr(udpReceived(sysBufIndex + 1))
                            Case &H41, &H61 '"A", "a"
                                sBufHost = "10"
                            Case &H42, &H62 '"B", "b"
                                sBufHost = "11"
                            Case &H43, &H63 '"C", "c"
                                sBufHost = "12"
                        End Select

                        If sBufHost = "" Then GoTo NoStats

                        sysBufIndex = sysBufIndex + 3   'Index the sysname

                        ' Takes length - 2 characters, dropping the host char and '@'.
                        For CharIndex = 0 To udpReceived(sysBufIndex - 3) - 3
                            sBufCom = sBufCom & Chr(udpReceived(sysBufIndex))
                            sysBufIndex += 1
                        Next

                        ' 162 (0xA2) is the GetResponse tag; anything else is not counted.
                        If udpReceived(sysBufIndex) <> lrResponse Then GoTo NoStats
                        sysBufIndex += 1  'Index the PDU

                        ' Steps from the PDU length over the length bytes and the request-id tag,
                        ' landing on the request-id length.
                        Select Case udpReceived(sysBufIndex)
                            Case &H82
                                sysBufIndex += 4
                            Case &H81
                                sysBufIndex += 3
                            Case Else
                                sysBufIndex += 2
                        End Select

                        ' The request ID is 1 to 4 bytes. Each case lands on the error status
                        ' value, past its 02 01 header. Replies are matched to panels by OID,
                        ' host, community and sender IP below, not by this ID.
                        Select Case udpReceived(sysBufIndex)
                            Case 1
                                reqID = udpReceived(sysBufIndex + 1)
                                sysBufIndex += 4
                            Case 2
                                reqID = CType(256.0 * udpReceived(sysBufIndex + 1) + udpReceived(sysBufIndex + 2), UInt32)
                                sysBufIndex += 5
                            Case 3
                                reqID = CType(65536.0 * udpReceived(sysBufIndex + 1) + 256.0 * udpReceived(sysBufIndex + 2) + udpReceived(sysBufIndex + 3), UInt32)
                                sysBufIndex += 6
                            Case 4
                                reqID = CType(16777216.0 * udpReceived(sysBufIndex + 1) + 65536.0 * udpReceived(sysBufIndex + 2) + 256.0 * udpReceived(sysBufIndex + 3) + udpReceived(sysBufIndex + 4), UInt32)
                                sysBufIndex = sysBufIndex + 7
                        End Select

                        errStatus = udpReceived(sysBufIndex)    'Get the error Status
                        ' +3 skips status, tag and length to the error index; +2 then skips it and
                        ' the varbind list tag.
                        sysBufIndex = sysBufIndex + 3
                        errIndex = udpReceived(sysBufIndex)     'Get the error Index...Store it in the errIndex
                        sysBufIndex = sysBufIndex + 2           'Index the Value sequence in the PDU

                        ' Each select moves from one length byte to the next, first of the varbind
                        ' list, then of the varbind, ending on the OID length.
                        Select Case udpReceived(sysBufIndex)
                            Case &H82
                                sysBufIndex = sysBufIndex + 4
                            Case &H81
                                sysBufIndex = sysBufIndex + 3
                            Case Else
                                sysBufIndex = sysBufIndex + 2
                        End Select
                        Select Case udpReceived(sysBufIndex)
                            Case &H82
                                sysBufIndex = sysBufIndex + 4
                            Case &H81
                                sysBufIndex = sysBufIndex + 3
                            Case Else
                                sysBufIndex = sysBufIndex + 2
                        End Select


                        If sysBufIndex + udpReceived(sysBufIndex) > UBound(udpReceived) Then GoTo NoStats
                        ReDim ReceivedOid(udpReceived(sysBufIndex))
                        ' Copies the length byte and all but the last content byte.
                        ' ReceivedOid(len) stays 0, the same as the trailing 0x00 strOIDtoBER
                        ' writes, so the comparison below runs over l = 0 to len on both arrays.
                        Array.Copy(udpReceived, sysBufIndex, ReceivedOid, 0, udpReceived(sysBufIndex))
                        'The Above will copy the content of udpReceived BEGINNING With udpReceived(sysBufIndex), into ReceivedOid(0)
                        'For the length of bytes specified by udpReceived(sysBufIndex).

                        sysBufIndex = sysBufIndex + udpReceived(sysBufIndex)

                        sysBufIndex = sysBufIndex + 1
                        ' Only INTEGER values (tag 2) of 1 to 4 bytes update a panel; other types
                        ' go to NoStats.
                        If udpReceived(sysBufIndex) = 2 Then
                            sysBufIndex += 1
                            If sysBufIndex > Short.MaxValue OrElse udpReceived(sysBufIndex) < 1 OrElse udpReceived(sysBufIndex) > 4 _
                                OrElse sysBufIndex + udpReceived(sysBufIndex) > UBound(udpReceived) Then GoTo NoStats
                            sdresult = BERtoSInt(CType(sysBufIndex, Short), udpReceived)
                            Dim k As Integer = 0
                            Dim l As Integer = 0
                            For k = 0 To LastCP 'Step through all the control panels.
                                For l = 0 To ReceivedOid(0)
                                    ' BerOid(k, 0) is the OID length, so matching l = 0 also
                                    ' requires equal lengths.
                                    If ReceivedOid(l) <> BerOid(k, l) Then
                                        Exit For
                                    End If
                                Next
                                If l = ReceivedOid(0) + 1 Then
                                    ' Host number, sender IP and community must all equal the
                                    ' panel's options; the first matching panel wins.
                                    If sBufHost = Options(k, 4) AndAlso hostIP = Options(k, 6) AndAlso sBufCom = Options(k, 5) Then
                                        iIndex = k
                                    End If
                                End If
                                If iIndex >= 0 Then Exit For
                            Next
                            If iIndex >= 0 Then
                                ' An error reply zeroes Results, so a pending SendValue no longer
                                ' compares equal to it.
                                If errStatus = 0 Then
                                    Results(iIndex) = sdresult
                                Else
                                    Results(iIndex) = 0
                                End If
                            End If
                            'the above routine will test to see if the return packet
                            'is the same as one of the panels, using individual BerOid
                            'test each byte against the respective byte for each of the
                            'possible sends and set a receivedIndicator for the specific
                            'array if they do.

                            If iIndex >= 0 Then
                                ' errStatus 1 to 5 (tooBig, noSuchName, badValue, readOnly,
                                ' genErr) go to iStats 0 to 4, shown beside those labels.
                                Select Case errStatus
                                    Case 1
                                        iStats(iIndex, tooBig) = (iStats(iIndex, tooBig) + 1) Mod &H100000000
                                    Case 2
                                        iStats(iIndex, noSuchName) = (iStats(iIndex, noSuchName) + 1) Mod &H100000000
                                    Case 3
                                        iStats(iIndex, badValue) = (iStats(iIndex, badValue) + 1) Mod &H100000000
                                    Case 4
                                        iStats(iIndex, onlyRead) = (iStats(iIndex, onlyRead) + 1) Mod &H100000000
                                    Case 5
                                        iStats(iIndex, genErr) = (iStats(iIndex, genErr) + 1) Mod &H100000000
                                End Select
                                iStats(iIndex, packetsReceived) = (iStats(iIndex, packetsReceived) + 1) Mod &H100000000
                                ' Five more polls of this panel without a reply count one failure
                                ' in Timer1_Tick.
                                ReceiveTimeout(iIndex) = RxTimeout
                            End If
                            ' Every path re-arms exactly one receive, here or after NoStats;
                            ' leaving without it would stop all reception.
                            MyUDPClient.BeginReceive(AddressOf UdpHandling, 0)
                            Exit Sub
                        End If
                    End If
                End If
            End If
        End If
        Catch ex As IndexOutOfRangeException
        End Try
' Reached by GoTo for unusable replies and after an IndexOutOfRangeException from a truncated
' packet.
NoStats:
        If iIndex >= 0 Then
            iStats(iIndex, failures) = (iStats(iIndex, failures) + 1) Mod &H100000000
        End If
        MyUDPClient.BeginReceive(AddressOf UdpHandling, 0)
    End Sub

    Private Sub mnuStatsShow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuStatsShow.Click
        Static StatsShowing As Boolean = False
        If StatsShowing Then
            mnuStatsShow.Text = "Show"
            Me.Height = 150
            StatsShowing = False
        Else
            mnuStatsShow.Text = "Hide"
            Me.Height = 300
            StatsShowing = True
        End If
    End Sub

    Private Sub mnuStatsReset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuStatsReset.Click
        Dim i As Integer
        ' Resets only the panel whose statistics are displayed.
        For i = 0 To UBound(iStats, 2)
            iStats(btnIndex, i) = 0
        Next

    End Sub

    ''' <summary>
    ''' Index points at the INTEGER length byte, which must be 1 to 4; the caller checks that.
    ''' </summary>
    Public Function BERtoSInt(ByVal Index As Short, ByRef BerInt() As Byte) As Integer
        Dim intBytes(3) As Byte
        Dim i As Short
        'BerInt(index) = length (number of bytes following BerInt(index)
        'If the first data byte is Negative, Then fill the new bytes with ones
        If BerInt(Index + 1) > &H7F Then
            intBytes(1) = &HFF
            intBytes(2) = &HFF
            intBytes(3) = &HFF
        End If

        'Aranges the bytes in the integer so that they can then be converted using
        'BitConverter.
        For i = 1 To BerInt(Index)
            intBytes(BerInt(Index) - i) = BerInt(i + Index)
        Next

        'Returns a signed Int32 value, becomes negative and the sign bit is set in the
        'first data byte.
        BERtoSInt = BitConverter.ToInt32(intBytes, 0)
    End Function

End Class
