' Stands in for the exchange's servers that the trader workstation (src/) works against, which
' can't be had here: the port allocator, the trading server and the market broadcast. All listen
' on this machine only (127.0.0.1) and answer from the data file ExchangeData.xml beside the
' program (or the file named as the first argument).

Module Program

    Sub Main(ByVal Args() As String)
        Dim DataFile As String = If(Args.Length > 0, Args(0), IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ExchangeData.xml"))
        TradingServer.Data = ExchangeData.Load(DataFile)
        Allocator.Start(Data.AllocatorPort)
        TradingServer.Start(Data.TradingPort)
        Broadcast.Start()
        Console.WriteLine("Stand-in exchange running with {0}; stop it with Ctrl+C.", DataFile)
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
    End Sub

End Module
