' Stand-in for the SNMP device that the control panels talk to; it is not that device. A small
' SNMPv1 agent on 127.0.0.1 that keeps one INTEGER per OID, so the program can be run and tested
' on a machine without the device.
'   mono SnmpDevice.exe <port> <oid>=<value> ...
'   mono SnmpDevice.exe 16161 1.3.6.1.4.1.16557.3.1.1.0=2
' It answers a GetRequest with the value, a SetRequest by storing the value and answering with it,
' and an OID it does not hold with noSuchName (2) and the request's varbind. Each set is printed.
Module SnmpDevice

    Private ReadOnly Values As New Dictionary(Of String, Integer)

    Sub Main(ByVal args() As String)
        For Each pair As String In args.Skip(1)
            Dim parts() As String = pair.Split("="c)
            Values(parts(0)) = CInt(parts(1))
        Next
        Using udp As New UdpClient(New IPEndPoint(IPAddress.Loopback, CInt(args(0))))
            Console.WriteLine("listening on 127.0.0.1:" & args(0))
            Do
                Dim sender As New IPEndPoint(IPAddress.Any, 0)
                Dim reply() As Byte = Answer(udp.Receive(sender))
                If reply IsNot Nothing Then udp.Send(reply, reply.Length, sender)
            Loop
        End Using
    End Sub

    ''' <summary>
    ''' Builds the GetResponse to one request, echoing version, community and request ID; Nothing
    ''' for a packet that is not a GetRequest or SetRequest with one varbind.
    ''' </summary>
    Function Answer(ByVal request() As Byte) As Byte()
        Try
            Dim pos, start, length As Integer
            ReadTlv(request, pos, start, length)                ' message
            pos = start
            ReadTlv(request, pos, start, length)
            Dim version() As Byte = Slice(request, start, length)
            ReadTlv(request, pos, start, length)
            Dim community() As Byte = Slice(request, start, length)
            Dim pduType As Byte = ReadTlv(request, pos, start, length)
            If pduType <> &HA0 And pduType <> &HA3 Then Return Nothing
            pos = start
            ReadTlv(request, pos, start, length)
            Dim requestId() As Byte = Slice(request, start, length)
            ReadTlv(request, pos, start, length)                ' error status
            ReadTlv(request, pos, start, length)                ' error index
            ReadTlv(request, pos, start, length)                ' varbind list
            pos = start
            ReadTlv(request, pos, start, length)                ' varbind
            pos = start
            ReadTlv(request, pos, start, length)
            Dim oid() As Byte = Slice(request, start, length)
            Dim valueAt As Integer = pos
            ReadTlv(request, pos, start, length)
            Dim name As String = OidText(oid)
            Dim status As Byte = 0
            Dim value() As Byte
            If Not Values.ContainsKey(name) Then
                status = 2
                value = Slice(request, valueAt, pos - valueAt)
            Else
                If pduType = &HA3 Then
                    Values(name) = IntegerValue(Slice(request, start, length))
                    Console.WriteLine("set " & name & "=" & Values(name))
                End If
                value = Tlv(2, IntegerBytes(Values(name)))
            End If
            Dim varbinds() As Byte = Tlv(&H30, Tlv(&H30, Tlv(6, oid).Concat(value).ToArray()))
            Dim pdu() As Byte = Tlv(&HA2, Tlv(2, requestId).Concat(Tlv(2, {status})).Concat(Tlv(2, {CByte(If(status = 0, 0, 1))})).Concat(varbinds).ToArray())
            Return Tlv(&H30, Tlv(2, version).Concat(Tlv(4, community)).Concat(pdu).ToArray())
        Catch ex As IndexOutOfRangeException
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Reads the tag and length at pos, in short form or long form (0x81, 0x82), sets start and
    ''' length to the content and moves pos past it.
    ''' </summary>
    Private Function ReadTlv(ByVal data() As Byte, ByRef pos As Integer, ByRef start As Integer, ByRef length As Integer) As Byte
        Dim tag As Byte = data(pos)
        length = data(pos + 1)
        pos += 2
        If length > &H80 Then
            Dim count As Integer = length - &H80
            length = 0
            For i As Integer = 1 To count
                length = length * 256 + data(pos)
                pos += 1
            Next
        End If
        start = pos
        pos += length
        If pos > data.Length Then Throw New IndexOutOfRangeException()
        Return tag
    End Function

    Private Function Slice(ByVal data() As Byte, ByVal start As Integer, ByVal length As Integer) As Byte()
        Dim part(length - 1) As Byte
        Array.Copy(data, start, part, 0, length)
        Return part
    End Function

    Private Function Tlv(ByVal tag As Byte, ByVal content() As Byte) As Byte()
        Dim head() As Byte
        If content.Length < &H80 Then
            head = {tag, CByte(content.Length)}
        Else
            head = {tag, &H82, CByte(content.Length \ 256), CByte(content.Length Mod 256)}
        End If
        Return head.Concat(content).ToArray()
    End Function

    ''' <summary>
    ''' Dotted text of a BER object identifier, for example 2B 06 01 gives "1.3.6.1".
    ''' </summary>
    Private Function OidText(ByVal oid() As Byte) As String
        Dim text As String = CStr(oid(0) \ 40) & "." & CStr(oid(0) Mod 40)
        Dim arc As Integer = 0
        For i As Integer = 1 To oid.Length - 1
            arc = arc * 128 + (oid(i) And &H7F)
            If oid(i) < &H80 Then
                text &= "." & CStr(arc)
                arc = 0
            End If
        Next
        Return text
    End Function

    Private Function IntegerValue(ByVal content() As Byte) As Integer
        Dim value As Integer = If(content(0) >= &H80, -1, 0)
        For Each b As Byte In content
            value = (value << 8) Or b
        Next
        Return value
    End Function

    ''' <summary>
    ''' The shortest two's complement bytes of value, most significant first.
    ''' </summary>
    Private Function IntegerBytes(ByVal value As Integer) As Byte()
        Dim bytes As List(Of Byte) = BitConverter.GetBytes(value).Reverse().ToList()
        Do While bytes.Count > 1 AndAlso ((bytes(0) = 0 And bytes(1) < &H80) Or (bytes(0) = &HFF And bytes(1) >= &H80))
            bytes.RemoveAt(0)
        Loop
        Return bytes.ToArray()
    End Function

End Module
