' Stand-in exchange server: numbers, text and times written at offsets in the byte orders the
' workstation reads (big-endian on TCP, little-endian in the broadcast), and the market picture of
' a contract as the replies and the broadcast carry it.

Public Module Packets

    ''' <summary>
    ''' Value as a big-endian number of Len bytes, as Utility.GetNumber reads it.
    ''' </summary>
    Public Sub PutNum(ByVal Arr() As Byte, ByVal Offset As Integer, ByVal Value As Long, Optional ByVal Len As Integer = 4)
        For i As Integer = 0 To Len - 1
            Arr(Offset + i) = CByte((Value >> (8 * (Len - 1 - i))) And 255)
        Next
    End Sub

    ''' <summary>
    ''' Value as a little-endian number, as Utility.GetNumberLE and BitConverter read it.
    ''' </summary>
    Public Sub PutNumLE(ByVal Arr() As Byte, ByVal Offset As Integer, ByVal Value As Long, Optional ByVal Len As Integer = 4)
        For i As Integer = 0 To Len - 1
            Arr(Offset + i) = CByte((Value >> (8 * i)) And 255)
        Next
    End Sub

    ''' <summary>
    ''' Text left-aligned in a space-padded field of Len bytes, cut to the field.
    ''' </summary>
    Public Sub PutText(ByVal Arr() As Byte, ByVal Offset As Integer, ByVal Text As String, ByVal Len As Integer)
        Dim Bytes() As Byte = System.Text.Encoding.UTF8.GetBytes(Left(If(Text, ""), Len).PadRight(Len))
        Array.Copy(Bytes, 0, Arr, Offset, Len)
    End Sub

    ''' <summary>
    ''' A time in the 8 bytes Utility.GetTimeStr reads: hour, minute, second, year / 100,
    ''' year Mod 100, month, day.
    ''' </summary>
    Public Sub PutTime(ByVal Arr() As Byte, ByVal Offset As Integer, ByVal T As Date)
        Dim Parts() As Integer = {T.Hour, T.Minute, T.Second, T.Year \ 100, T.Year Mod 100, T.Month, T.Day, 0}
        For i As Integer = 0 To 7
            Arr(Offset + i) = CByte(Parts(i))
        Next
    End Sub

    ''' <summary>
    ''' Trimmed text of a request field.
    ''' </summary>
    Public Function GetText(ByVal Arr() As Byte, ByVal Offset As Integer, ByVal Len As Integer) As String
        Return System.Text.Encoding.UTF8.GetString(Arr, Offset, Len).Replace(Chr(0), " ").Trim
    End Function

End Module

''' <summary>
''' The market picture of one contract: its day from the trades, its depth from the book.
''' </summary>
Public Class MarketPicture
    Public ContractId, LastPrice, LastQty, HighPrice, LowPrice, OpenPrice, ClosePrice As Integer
    Public NoOfTrades, TotVol As Integer
    Public TotValue As Long
    Public LastTime As Date
    Public Trend As String = " "
    Public Bids, Offers As List(Of ExOrder)
    Public BidLevels, OfferLevels As List(Of KeyValuePair(Of Integer, Integer))

    Public Sub New(ByVal D As ExchangeData, ByVal C As ExContract)
        Dim Trades = D.Trades.Where(Function(T) T.ContractId = C.Id).OrderBy(Function(T) T.Time).ToList
        ContractId = C.Id
        ClosePrice = C.ClosePrice
        If Trades.Count > 0 Then
            LastPrice = Trades.Last.Price
            LastQty = Trades.Last.Qty
            LastTime = Trades.Last.Time
            OpenPrice = Trades.First.Price
            HighPrice = Trades.Max(Function(T) T.Price)
            LowPrice = Trades.Min(Function(T) T.Price)
            NoOfTrades = Trades.Count
            TotVol = Trades.Sum(Function(T) T.Qty)
            TotValue = Trades.Sum(Function(T) CLng(T.Qty) * T.Price)
            Trend = If(LastPrice > ClosePrice, "U", If(LastPrice < ClosePrice, "D", "N"))
        End If
        Bids = D.Book(C.Id, "B")
        Offers = D.Book(C.Id, "S")
        BidLevels = Levels(Bids)
        OfferLevels = Levels(Offers)
    End Sub

    ''' <summary>
    ''' The book's price levels with their quantities, best first.
    ''' </summary>
    Private Shared Function Levels(ByVal Side As List(Of ExOrder)) As List(Of KeyValuePair(Of Integer, Integer))
        Return Side.GroupBy(Function(O) O.Price).Select(Function(G) New KeyValuePair(Of Integer, Integer)(G.Key, G.Sum(Function(O) O.PendQty))).ToList
    End Function

    Public Shared Function AvgPrice(ByVal Side As List(Of ExOrder)) As Integer
        If Side.Count = 0 Then Return 0
        Return CInt(Side.Sum(Function(O) CLng(O.PendQty) * O.Price) \ Side.Sum(Function(O) O.PendQty))
    End Function

End Class
