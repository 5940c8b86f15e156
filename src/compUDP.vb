' Joins one multicast group on every local IPv4 address, opening three UdpClient sockets per
' address on three ports, and merges every datagram they receive into one circular queue polled
' from a Windows Forms timer. Connect resolves the machine's own addresses, builds parallel socket
' and endpoint arrays indexed by address, and creates a stopped 100 ms timer, so it must run
' before StartReceive or DisConnect. Each tick drains the sockets one datagram per pass, writes
' each into the queue behind a 4-byte length and raises OnDataArrival. Callers read that framed
' stream through FetchData; socket errors are kept in LastSockErr rather than thrown.
Imports System.IO.Ports
Imports System.Net.Sockets
Imports FarPoint.Win.Spread.CellType
Imports FarPoint.Win.Spread
Imports System.Runtime.InteropServices
Imports System.ComponentModel

Public Class compUDP
    Inherits System.ComponentModel.Component

    Public Sub New(ByVal Container As System.ComponentModel.IContainer)
        MyClass.New()

        'Required for Windows.Forms Class Composition Designer support
        Container.Add(Me)
    End Sub

    Public Sub New()
        MyBase.New()

        'This call is required by the Component Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    'Component overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Component Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Component Designer

    'It can be modified using the Component Designer
    'Do not modify it using the code editor.

    Public LastSockErr As SocketException

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private WithEvents RecQueue As CirQueue = New CirQueue(20000)
    ''' <summary>
    ''' These three arrays and the three RemoteEP arrays share one index per local IPv4 address;
    ''' DisConnect and ReceiveLoop take udpSock.Length as the count for all six.
    ''' </summary>
    Private udpSock() As UdpClient = {}
    Private udpSock_S() As UdpClient = {}
    Private udpSock_T() As UdpClient = {}

    ''' <summary>
    ''' Passed ByRef to UdpClient.Receive, which overwrites each with the sender of the datagram, so
    ''' the addresses set in Connect are only starting values.
    ''' </summary>
    Dim RemoteEP() As Net.IPEndPoint
    Dim RemoteEP_S() As Net.IPEndPoint
    Dim RemoteEP_T() As Net.IPEndPoint
    Private WithEvents sockTimer As System.Windows.Forms.Timer
    Public ReceiveThread As System.Threading.Thread            'Ado√ÉÂ§th√É¬®·∫Ω√É¬¨√°¬ª¬±nh nhuÃ£Ã£n bao coÃÅ nhiÕây√™ÃÅu caÃÅc- mu√¥ÃÅ√ÉÀÜt thaÃÅm √¥Ãâ c∆°√ÉÀÜ
    Private Enum udpType
        utUDP = 0
        utTick = 1
        utSpot = 2
    End Enum

#Region "Communication"

    Public Event OnDataArrival(ByVal NoBytes As Integer, ByVal QLen As Integer)

    ''' <summary>
    ''' The host lookup runs outside the Try, so a failure there reaches the caller; a
    ''' SocketException while opening sockets is stored in LastSockErr and returns False.
    ''' </summary>
    Public Function Connect(ByVal ConnIP As String, ByVal ConnPort As Integer, ByVal ConnPort_S As Integer, ByVal ConnPort_T As Integer) As Boolean
        Dim hostentry As Net.IPHostEntry = Net.Dns.GetHostEntry(Environment.MachineName)
        Try
            Dim ipaddr As Net.IPAddress
            Dim cnt As Integer
            ' Counting IPv4 addresses first sizes the arrays. With two IPv4 addresses and one IPv6
            ' address, cnt is 2, each array gets indices 0 and 1, and six sockets are opened; with
            ' none, cnt - 1 is -1 and the arrays end up empty.
            For Each ipaddr In hostentry.AddressList
                If ipaddr.AddressFamily = AddressFamily.InterNetwork Then
                    cnt = cnt + 1
                End If
            Next
            Dim ipctr As Integer = 0
            ReDim Preserve udpSock(cnt - 1), udpSock_T(cnt - 1), udpSock_S(cnt - 1), RemoteEP(cnt - 1), RemoteEP_T(cnt - 1), RemoteEP_S(cnt - 1)
            For Each ipaddr In hostentry.AddressList
                If ipaddr.AddressFamily = AddressFamily.InterNetwork Then
                    ' Each socket joins the group on this interface. It binds to the port on any
                    ' address: on Linux a socket bound to a unicast address gets no multicast.
                    udpSock(ipctr) = New UdpClient(New Net.IPEndPoint(Net.IPAddress.Any, ConnPort))
                    ' Non-blocking mode does not cause failed reads because ReceiveLoop calls
                    ' Receive only after Available reports data.
                    udpSock(ipctr).Client.Blocking = False
                    udpSock(ipctr).Client.ReceiveTimeout = 500
                    udpSock(ipctr).Client.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReuseAddress, True)
                    ' The second argument picks the local interface for the join, so each index
                    ' receives the group through its own address.
                    udpSock(ipctr).JoinMulticastGroup(Net.IPAddress.Parse(ConnIP), Net.IPAddress.Parse(ipaddr.ToString))
                    udpSock(ipctr).EnableBroadcast = True
                    udpSock(ipctr).Ttl = 31

                    ' Unlike the _T and _S endpoints this one starts from IPAddress.Any; Receive
                    ' replaces it anyway.
                    RemoteEP(ipctr) = New Net.IPEndPoint(Net.IPAddress.Any, ConnPort)

                    udpSock_T(ipctr) = New UdpClient(New Net.IPEndPoint(Net.IPAddress.Any, ConnPort_T))
                    udpSock_T(ipctr).Client.Blocking = False
                    udpSock_T(ipctr).Client.ReceiveTimeout = 500
                    udpSock_T(ipctr).Client.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReuseAddress, True)
                    udpSock_T(ipctr).JoinMulticastGroup(Net.IPAddress.Parse(ConnIP), Net.IPAddress.Parse(ipaddr.ToString))
                    udpSock_T(ipctr).EnableBroadcast = True
                    udpSock_T(ipctr).Ttl = 31
                    RemoteEP_T(ipctr) = New Net.IPEndPoint(Net.IPAddress.Parse(ipaddr.ToString), ConnPort_T)

                    udpSock_S(ipctr) = New UdpClient(New Net.IPEndPoint(Net.IPAddress.Any, ConnPort_S))
                    udpSock_S(ipctr).Client.Blocking = False
                    udpSock_S(ipctr).Client.ReceiveTimeout = 500
                    udpSock_S(ipctr).Client.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReuseAddress, True)
                    udpSock_S(ipctr).JoinMulticastGroup(Net.IPAddress.Parse(ConnIP), Net.IPAddress.Parse(ipaddr.ToString))
                    udpSock_S(ipctr).EnableBroadcast = True
                    udpSock_S(ipctr).Ttl = 31
                    RemoteEP_S(ipctr) = New Net.IPEndPoint(Net.IPAddress.Parse(ipaddr.ToString), ConnPort_S)

                    ipctr = ipctr + 1
                End If
            Next

            ' Assigning the WithEvents field attaches sockTimer_Tick; the timer stays stopped
            ' until StartReceive.
            sockTimer = New System.Windows.Forms.Timer
            sockTimer.Stop()
            sockTimer.Interval = 100
            Return True
        Catch SockExep As SocketException
            Me.LastSockErr = SockExep
            Return False
        End Try
    End Function

    Public Function DisConnect() As Boolean
        sockTimer.Stop()
        With udpSock
            Dim ctr As Integer
            ' One bound serves all three arrays because Connect sizes them together.
            For ctr = 0 To udpSock.Length - 1
                udpSock(ctr).Close()
                udpSock_S(ctr).Close()
                udpSock_T(ctr).Close()
            Next
        End With
        Return True
    End Function

    ''' <summary>
    ''' Declared Default, so indexing an instance as x(k) reads this. A k outside the arrays throws
    ''' instead of giving -1, which marks only a SocketException.
    ''' </summary>
    Default Public ReadOnly Property BytesAvaliable(ByVal k As Integer) As Integer
        Get
            Dim tot As Integer = -1
            Try
                tot = udpSock(k).Available
            Catch SockExcep As SocketException
                Me.LastSockErr = SockExcep
            End Try
            Return tot
        End Get
    End Property

    Public ReadOnly Property BytesAvaliable_T(ByVal k As Integer) As Integer
        Get
            Dim tot As Integer = -1
            Try
                tot = udpSock_T(k).Available
            Catch SockExcep As SocketException
                Me.LastSockErr = SockExcep
            End Try
            Return tot
        End Get
    End Property
    Public ReadOnly Property BytesAvaliable_S(ByVal k As Integer) As Integer
        Get
            Dim tot As Integer = -1
            Try
                tot = udpSock_S(k).Available
            Catch SockExcep As SocketException
                Me.LastSockErr = SockExcep
            End Try
            Return tot
        End Get
    End Property
    Public ReadOnly Property ConnStatus() As Boolean
        Get
            Return True
        End Get
    End Property

    Public Function SendData(ByVal SendArr() As Byte) As Integer
        Dim TotByteSent As Integer
        Return TotByteSent
    End Function


    Public ReadOnly Property ReqThreadState() As System.Threading.ThreadState
        Get
            Return ReceiveThread.ThreadState
        End Get
    End Property

    Private Sub ReceiveLoop()
        Dim AryRecvByte() As Byte
        ' Stopping the timer first lets the drain loop, handlers included, finish before the next
        ' poll is scheduled.
        sockTimer.Stop()


        Dim NoRecvByte As Integer = 0
        Dim NoRecvByte_S As Integer = 0
        Dim NoRecvByte_T As Integer = 0
        Dim AryRecvByte2() As Byte = Nothing
        Dim dummy As IntPtr = Nothing
        ' With interface 0's ConnPort socket holding two datagrams and interface 1's _S socket
        ' one, the passes read 0 main, 0 main, 1 _S, and a fourth pass finds nothing, leaves
        ' NoRecvByte at 0 and ends the loop.
        Do
            NoRecvByte = 0
            Try
                Dim ctr As Integer
                ' One datagram is taken per pass, and the passes go on while any socket has one, so
                ' a tick empties them all. Per interface the ConnPort socket is read first, then _T,
                ' then _S.
                For ctr = 0 To udpSock.Length - 1
                    If BytesAvaliable(ctr) > 0 Then
                        AryRecvByte = udpSock(ctr).Receive(RemoteEP(ctr))
                        AryRecvByte2 = AryRecvByte
                        NoRecvByte = AryRecvByte.GetLength(0)
                    Else
                        If BytesAvaliable_T(ctr) > 0 Then
                            AryRecvByte = udpSock_T(ctr).Receive(RemoteEP_T(ctr))
                            AryRecvByte2 = AryRecvByte
                            NoRecvByte = AryRecvByte.GetLength(0)
                        Else
                            If BytesAvaliable_S(ctr) > 0 Then
                                AryRecvByte = udpSock_S(ctr).Receive(RemoteEP_S(ctr))
                                AryRecvByte2 = AryRecvByte
                                NoRecvByte = AryRecvByte.GetLength(0)
                            End If
                        End If
                    End If
                    ' NoRecvByte stays 0 until a read succeeds, so the pass stops at the first
                    ' datagram.
                    If NoRecvByte > 0 Then Exit For
                Next

            Catch x As System.Net.Sockets.SocketException
                ' A SocketException can only come before NoRecvByte is set in a pass, so it ends
                ' this tick's draining; the next tick tries again.
                Me.LastSockErr = x
            End Try
            If NoRecvByte > 0 Then
                ' The queue alone would run datagrams from all sockets together, so each is framed
                ' by a 4-byte length from Utility.GetInt2ByteArrLE ahead of its bytes.
                RecQueue.CQ_Append(Utility.GetInt2ByteArrLE(AryRecvByte2.Length), 4) 'LetÔå≥u chi·ªâ s√¥Ãâ bytes c·ªßa tin nh·∫Øn, ƒëi·ªÅu n√†y ƒë·ªÉ bi·∫øt c√≥ th·ªÉ x√°c ƒë·ªãnh ƒë∆∞·ª£c  s·ª± kh√°c nhau gi·ªØa d·ªØ li·ªáu ƒë·∫øn m·ªói giao th·ª©c
                RecQueue.CQ_Append(AryRecvByte2, AryRecvByte2.Length)
                ' Handlers run synchronously here, once per datagram, before the next pass reads;
                ' NoBytes includes the prefix, so a 120-byte datagram reports 124 and grows the
                ' queue by 124.
                RaiseEvent OnDataArrival(AryRecvByte2.Length + 4, RecQueue.CQ_Length)
            End If
        Loop While NoRecvByte > 0

        sockTimer.Start()
    End Sub

    Public Sub StartReceive()
        sockTimer.Start()
    End Sub
    Public Sub StopReceive()
        If Not (sockTimer Is Nothing) Then sockTimer.Stop()
    End Sub
    ''' <summary>
    ''' Queue-full events are received and ignored here, whereas compTCP prints a debug line.
    ''' </summary>
    Private Sub RecQueue_Err_CQ_Full() Handles RecQueue.Err_CQ_Full
    End Sub
    Public Function FetchData(ByRef FetchArr() As Byte, ByVal NoBytes As Integer) As Integer
        ' As in compTCP, a Nothing result from CQ_Fetch becomes 0 through the caught
        ' NullReferenceException. Readers split the fetched stream by taking a 4-byte length and
        ' then that many bytes.
        FetchArr = RecQueue.CQ_Fetch(NoBytes, False)
        Try
            Return FetchArr.GetLength(0)
        Catch NullExcept As NullReferenceException
            Return 0
        End Try
    End Function

#End Region

    ''' <summary>
    ''' Runs on the UI thread, so socket reads and OnDataArrival handlers share it with the form.
    ''' </summary>
    Private Sub sockTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles sockTimer.Tick
        ReceiveLoop()
    End Sub
End Class
