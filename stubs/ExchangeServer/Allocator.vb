' Stand-in exchange server: the port allocator (the "CTS") that Start.OpenPMBConnection connects to.
' On each connection it sends one answer, read by Start.TempTCP_OnDataArrival, and closes it:
' little-endian, 0 its length, 8 the code (0 allocated), 12 a message (100), 112 the trading
' server's address (15) and 127 its port, text NUL-padded. The data's Allocator Open="N" refuses.

Imports System.Net
Imports System.Net.Sockets

Public Module Allocator

    Public Const AnswerLen As Integer = 131

    Public Sub Start(ByVal Port As Integer)
        Dim Listener As New TcpListener(IPAddress.Loopback, Port)
        Listener.Start()
        Console.WriteLine("Port allocator on 127.0.0.1:{0}", Port)
        Dim T As New Threading.Thread(Sub()
                                         Do
                                             Using C As TcpClient = Listener.AcceptTcpClient
                                                 Dim A() As Byte = Answer()
                                                 C.GetStream.Write(A, 0, A.Length)
                                                 C.Client.Shutdown(SocketShutdown.Send)
                                             End Using
                                         Loop
                                     End Sub) With {.IsBackground = True}
        T.Start()
    End Sub

    Public Function Answer() As Byte()
        Dim A(AnswerLen - 1) As Byte
        PutNumLE(A, 0, AnswerLen)
        SyncLock TradingServer.Data
            With TradingServer.Data
                PutNumLE(A, 8, If(.AllocatorOpen, 0, 1))
                PutPadded(A, 12, If(.AllocatorOpen, .AllocatorMessage, .AllocatorRefusal), 100)
                If .AllocatorOpen Then
                    PutPadded(A, 112, IPAddress.Loopback.ToString, 15)
                    PutNumLE(A, 127, .TradingPort)
                End If
            End With
        End SyncLock
        Console.WriteLine("{0:HH:mm:ss} port allocation answered with code {1}", Date.Now, A(8))
        Return A
    End Function

    Private Sub PutPadded(ByVal Arr() As Byte, ByVal Offset As Integer, ByVal Text As String, ByVal Len As Integer)
        Dim Bytes() As Byte = System.Text.Encoding.UTF8.GetBytes(Left(Text, Len))
        Array.Copy(Bytes, 0, Arr, Offset, Bytes.Length)
    End Sub

End Module
