' Wraps one blocking IPv4 TCP socket as a designer component that polls for incoming bytes on a
' Windows Forms timer rather than a reader thread. Connect replaces the socket and creates a
' stopped 100 ms timer, so Connect must succeed before StartReceive, DisConnect or any tick. Each
' tick stops the timer, reads what is waiting into one shared buffer, appends it to a circular
' receive queue, raises OnDataArrival and restarts the timer, so the next poll is timed from the
' end of this one. Consumers drain the queue with FetchData; socket errors are stored in
' LastSockErr instead of thrown.
Imports System.IO
Imports System.IO.Ports
Imports System.Net.Sockets
Imports FarPoint.Win.Spread.CellType
Imports FarPoint.Win.Spread
Imports System.ComponentModel


Public Class compTCP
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
            If Not (sockTimer Is Nothing) Then sockTimer.Dispose()
            ' ReceiveLoop tests this field before restarting the timer, which is why it is cleared
            ' here and not only disposed.
            sockTimer = Nothing
            If Not (tcpSock Is Nothing) Then tcpSock.Close()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Component Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Component Designer

    'It can be modified using the Component Designer
    'Do not modify it using the code editor.

    Public LastSockErr As SocketException
    Public SocketName As String = ""

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        SocketName = "NoName"
        tcpSock = CreateSocket()
    End Sub


    Private WithEvents RecQueue As CirQueue = New CirQueue(5000)
    ''' <summary>
    ''' Created in InitializeComponent and replaced by each Connect, so it is not Nothing after
    ''' construction; Dispose closes whichever instance is current.
    ''' </summary>
    Dim tcpSock As Socket
    Private WithEvents sockTimer As System.Windows.Forms.Timer
    ''' <summary>
    ''' Upper bound 10000 gives 10001 bytes; every tick reuses it, and only the first NoRecvByte
    ''' bytes are appended to the queue.
    ''' </summary>
    Dim MsgArr(10000) As Byte
    Dim TotBytes As Integer
    Public ReceiveThread As System.Threading.Thread            'Ado√ÉÂ§th√É¬®·∫Ω√É¬¨√°¬ª¬±nh nhuÃ£Ã£n bao coÃÅ nhiÕây√™ÃÅu caÃÅc- mu√¥ÃÅ√ÉÀÜt thaÃÅm √¥Ãâ c∆°√ÉÀÜ

#Region "Communication"

    Public Event OnDataArrival(ByVal NoBytes As Integer, ByVal QLen As Integer)

    ''' <summary>
    ''' Returns False and keeps the exception in LastSockErr when connecting fails with a
    ''' SocketException; other exceptions, such as one for an out-of-range port, reach the caller.
    ''' </summary>
    Public Function Connect(ByVal ConnIP As String, ByVal ConnPort As Integer) As Boolean
        Try
            ' A Socket that has been connected or shut down cannot connect again, so every call
            ' closes the old one and builds a fresh one from CreateSocket.
            If tcpSock.Connected Then DisConnect()
            tcpSock.Close()
            tcpSock = CreateSocket()
            tcpSock.Connect(ConnIP, ConnPort)
            ' Assigning the WithEvents field is what attaches sockTimer_Tick; the timer stays
            ' stopped until StartReceive.
            sockTimer = New System.Windows.Forms.Timer
            sockTimer.Stop()
            sockTimer.Interval = 100
            Return True
        Catch SockExep As SocketException
            Me.LastSockErr = SockExep
            Return False
        End Try
    End Function

    Private Function CreateSocket() As Socket
        Dim s As New System.Net.Sockets.Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp)
        s.ExclusiveAddressUse = False
        s.Blocking = True
        ' With blocking on, a Receive that finds nothing would hold the UI thread for up to half a
        ' second and then throw; ReceiveLoop avoids that by reading only when Available is above
        ' zero.
        s.ReceiveTimeout = 500
        s.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReuseAddress, True)
        s.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.KeepAlive, True)
        s.ReceiveBufferSize = 100000
        Return s
    End Function

    Public Function DisConnect() As Boolean
        sockTimer.Stop()
        ' Shuts down both directions without closing; the next Connect closes and replaces the
        ' socket. Shutdown on a socket that never connected throws, and this method does not catch
        ' it.
        tcpSock.Shutdown(SocketShutdown.Both)
        Return True
    End Function

    Public ReadOnly Property BytesAvaliable() As Integer
        Get
            Dim tot As Integer = -1
            Try
                tot = tcpSock.Available
            Catch SockExcep As SocketException
                Me.LastSockErr = SockExcep
            End Try
            Return tot
        End Get
    End Property

    Public ReadOnly Property ConnStatus() As Boolean
        Get
            Return tcpSock.Connected
        End Get
    End Property
    '--Fuction Send Data: Khi send xong thi tr·∫£ v·ªÅ s·ªë bytes ƒë√£ g·ª≠i ƒëi
    Public Function SendData(ByVal SendArr() As Byte) As Integer

        Dim TotByteSent As Integer
        Try
            TotByteSent = tcpSock.Send(SendArr)
        Catch SendErr As SocketException
            TotByteSent = 0
            Me.LastSockErr = SendErr
        End Try

        Return TotByteSent

    End Function

    Public ReadOnly Property ReqThreadState() As System.Threading.ThreadState
        Get
            Return ReceiveThread.ThreadState
        End Get
    End Property

    Private Sub ReceiveLoop()
        sockTimer.Stop()

        Dim NoRecvByte As Integer = 0
        Try
            If BytesAvaliable > 0 Then
                ' Above 700 waiting bytes, one read is capped at Init.RepPacketSize_New and
                ' anything left waits for a later tick; at 700 or fewer, the whole backlog fits in
                ' MsgArr and is taken at once. With 1500 bytes waiting, this tick reads at most
                ' Init.RepPacketSize_New of them.
                If BytesAvaliable > 700 Then
                    NoRecvByte = tcpSock.Receive(MsgArr, Init.RepPacketSize_New, SocketFlags.None)
                Else
                    NoRecvByte = tcpSock.Receive(MsgArr)
                End If
            End If
        Catch x As System.Net.Sockets.SocketException
            Me.LastSockErr = x

        End Try

        If NoRecvByte > 0 Then
            Debug.Print("From compTCP: Avaliable Bytes: " & BytesAvaliable.ToString & " Received Bytes: " & NoRecvByte.ToString & " Message Type: " & Utility.GetNumber(MsgArr, 0, 4).ToString & " " & Now.Minute.ToString & ":" & Now.Second.ToString)
            RecQueue.CQ_Append(MsgArr, NoRecvByte)
            RaiseEvent OnDataArrival(NoRecvByte, RecQueue.CQ_Length)
        End If

        ' A handler of OnDataArrival may have disposed this component; polling then stays stopped.
        If Not (sockTimer Is Nothing) Then sockTimer.Start()
    End Sub

    Public Sub StartReceive()
        sockTimer.Start()
    End Sub

    Public Sub StopReceive()
        If Not (sockTimer Is Nothing) Then sockTimer.Stop()
    End Sub

    Private Sub RecQueue_Err_CQ_Full() Handles RecQueue.Err_CQ_Full
        Debug.Print("REceive Queue full")
    End Sub

    Public Function FetchData(ByRef FetchArr() As Byte, ByVal NoBytes As Integer) As Integer
        ' When CQ_Fetch yields Nothing, GetLength throws NullReferenceException and 0 is returned;
        ' the caller's array reference is replaced either way.
        FetchArr = RecQueue.CQ_Fetch(NoBytes, False)
        Try
            Return FetchArr.GetLength(0)
        Catch NullExcept As NullReferenceException
            Return 0
        End Try
    End Function

#End Region


    Private Sub sockTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles sockTimer.Tick
        ReceiveLoop()
    End Sub

End Class
