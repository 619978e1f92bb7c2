Imports System.IO
Imports System.Reflection

''' <summary>
''' Shared state for all panels; per-panel arrays are indexed 0 to LastCP.
''' </summary>
Module GlobalThings

    ' ASN.1 Syntaxes

    Public Const synOID As Short = 6 ' Object Identifier
    Public Const synInt As Short = 2 ' Integer
    Public Const synStr As Short = 4 ' Octet String
    Public Const synSeq As Short = 22 ' Sequence
    Public Const synNull As Short = 5 ' Null
    ''' <summary>
    ''' synEnum or synInt together with accBoth is the only combination the MIB list lets the user
    ''' pick.
    ''' </summary>
    Public Const synEnum As Short = 16
    Public Const synIP As Short = 64 ' Internet Address
    Public Const synCtr As Short = 65 ' Counter
    Public Const synTime As Short = 67 ' Timeticks
    Public Const synDstr As Short = 254
    Public Const synPhys As Short = 255

    ' Access type

    Public Const accNone As Short = 0
    Public Const accRead As Short = 1
    Public Const accBoth As Short = 2
    Public Const accWrite As Short = 3

    Public Const MaxPanelSize = 20                              ' Max number of entries in each control panel
    ''' <summary>
    ''' Arrays declared with LastCP have ten slots, 0 to 9, one per control panel.
    ''' </summary>
    Public Const LastCP = 9                                     ' Last Control Panel

    Public Structure MibType                                   ' Mib structure 
        ''' <summary>
        ''' Element 0 holds the last used index; arcs start at element 2.
        ''' </summary>
        Public mtiOID() As Short                                ' object id
        Public mtsName As String
        Public mtiSyntax As Short                               ' Syntax
        Public mtiAccess As Short                               ' read/write
        Public mtsDescription As String                         ' description from mib file
        Public mtsEnum As String 'list of ennumerations
        ''' <summary>
        ''' Must be called before mtiOID is filled, since a new structure has mtiOID as Nothing;
        ''' ReDim(24) gives 25 elements, 0 to 24.
        ''' </summary>
        Public Sub Initialize()                                 ' there is a vb bug in Express Edition that
            ReDim mtiOID(24)                                    ' allows an array with undefined sub boundary
        End Sub                                                 ' allocated if a structure is Dimmed and Initialized
    End Structure

    Public Structure MibPosType
        Public otiStart As Integer                              ' index to start of row
        Public otiFinish As Integer                             ' index to end of row
    End Structure

    Public Structure PanelType
        Public ptName As String
        Public ptIndex As Integer
        Public ptPanel As frmCP
    End Structure


    ''' <summary>
    ''' SNMP PDU type tags.
    ''' </summary>
    Public Const lrSet = &HA3
    Public Const lrGet = &HA0
    Public Const lrResponse = &HA2
    Public Const RxTimeout = 5

    ' Errors

    Public Const tooBig = 0
    Public Const noSuchName = 1
    Public Const badValue = 2
    Public Const onlyRead = 3
    Public Const genErr = 4

    ' Numbers are offsets into iStats... not real MIB addresses
    Public Const packetsSent = 5
    Public Const packetsReceived = 6
    Public Const operations = 7
    Public Const failures = 8

    Public MibData() As MibType                                 ' contains mib data stored in structure
    Public PanelInfo(LastCP) As PanelType
    Public Options(LastCP, LastCP) As String
    ''' <summary>
    ''' 25 bytes per panel, indices 0 to 24.
    ''' </summary>
    Public BerOid(LastCP, 24) As Byte                           ' stores the OID Ber in byte form for each cp
    ''' <summary>
    ''' Each panel's title array stays Nothing until titles are saved; frmRowNames reads Nothing as
    ''' no titles and stores Nothing when every row is deleted.
    ''' </summary>
    Public RowTitles(LastCP)() As String                        ' style of panelstring() As String 
    Public RequestID(LastCP) As Integer                         ' returned request id from each panel
    Public Results(LastCP) As Integer
    Public SendValue(LastCP) As Integer                         ' value to be either got or set by user
    Public ReceiveTimeout(LastCP) As Integer
    ''' <summary>
    ''' The second dimension runs 0 to failures (8), so the statistic offsets 5 to 8 fit; a
    ''' statistic numbered past failures needs this bound raised.
    ''' </summary>
    Public iStats(LastCP, failures) As Integer

    ' y = request id
    ' x packetssent = 5
    ' x packetsreceived = 6
    ' x operations = 7
    ' x failures = 8

    ' SendPacket's templates: the message header (bUdpPa) and the PDU (bUdpPb), each with its byte
    ' count in element 0.
    Public bUdpPa() As Byte = {&H8, &H30, &H82, 0, &H0, &H2, &H1, &H0, &H4}
    Public bUdpPb() As Byte = {&H16, lrGet, &H82, 0, 25, 2, 1, 7, 2, 1, 0, 2, 1, 0, 48, 130, 0, 16, 48, 130, 0, 12, 6}

    'resource reader

    ''' <summary>
    ''' Obtains a list of embedded resources that can be accessed within an assembly
    ''' </summary>
    ''' <returns>String Array </returns>
    ''' <remarks>Prefixed in front of the embedded resources for windows forms is the namespace, the dot, the folder name, the dot, then the resource
    ''' Namespace.foldername.resource; use array name(x) to request prefix or use last portion to issue the name of reference of resource</remarks>
    Public Function GetListOfEmbeddedResources() As Array

        Dim vaResources As Array

        Dim assInfo As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()  ' gets embedded resources in the resource values
        vaResources = assInfo.GetManifestResourceNames()                          ' load up array vaResources with the embedded resource names

        Return vaResources

        ' end of region for getting embedded resources
    End Function

    ''' <summary>
    ''' strName must be the full manifest name as returned by GetListOfEmbeddedResources. A name
    ''' that matches no resource makes GetManifestResourceStream return Nothing, and the Icon
    ''' constructor then throws.
    ''' </summary>
    Public Function GetEmbeddedIcon(ByVal strName As String) As Icon
        Dim asm As Assembly = Assembly.GetExecutingAssembly()
        Dim s As Stream = asm.GetManifestResourceStream(strName)
        Dim ic As Icon = New Icon(s)
        Return ic
    End Function

End Module
