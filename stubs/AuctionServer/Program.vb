' Stand-in for the auction site and the maker's portal: `mono AuctionServer.exe PORT [DATA_FILE]`
' answers the program as the proxy named in http_proxy.
Module Program
    Sub Main(ByVal args() As String)
        Dim data As String = If(args.Length > 1, args(1), IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "auctions.txt"))
        Dim site As New Site(data)
        site.Start(CInt(args(0)))
        Console.WriteLine("AuctionServer: proxy on port " & args(0))
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
    End Sub
End Module
