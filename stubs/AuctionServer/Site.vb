' Stand-in for the auction site and the maker's portal, which can't be reached here. The program
' reaches it as its HTTP proxy: each request comes with its absolute address and the Host header
' names the site. Its state comes from a plain data file, and every page is computed from that
' state at the time it is asked for.
Imports System.Net
Imports System.Text.RegularExpressions

''' <summary>
''' Holds auction records and the Site that serves them. The constructor fills the account, auction
''' and watch tables from whitespace-separated data lines. Start runs one background thread that
''' takes requests one at a time and hands each to Answer. Answer rebuilds the absolute address,
''' logs it, and merges the query with any posted form fields. It then finds the signed-in account
''' from cookie Y and picks a page by host and path. An auction page's form leads through a bid
''' preview to placebid, which updates the auction's price, high bidder and bidders in place, and
''' sometimes its end time, so later pages and the my-status lists show the bid.
''' </summary>
Public Class Auction
    Public Id, Title, Seller As String
    Public Server, Price, Quantity, Bids As Integer
    Public AutoExtension As Boolean
    Public EndsAt As DateTime
    Public HighBidder As String = ""
    Public BidQuantity As Integer
    Public PartialWin As Boolean
    Public ReadOnly Bidders As New HashSet(Of String)

    Public Function SecondsLeft() As Integer
        Return Math.Max(0, CInt(Math.Ceiling((EndsAt - DateTime.Now).TotalSeconds)))
    End Function

    Public Function TimeLeft() As String
        Dim s As Integer = SecondsLeft()
        If s = 0 Then Return "終了"
        If s >= 86400 Then Return (s \ 86400) & "日"
        If s >= 3600 Then Return (s \ 3600) & "時間"
        If s >= 60 Then Return (s \ 60) & "分"
        Return s & "秒"
    End Function
End Class

Public Class Site
    Public ReadOnly Accounts As New Dictionary(Of String, String)
    Public ReadOnly Auctions As New Dictionary(Of String, Auction)
    Public ReadOnly Watches As New Dictionary(Of String, List(Of String))
    ' Cookie Y names a login: the account it remembers, and whether it is signed in now.
    Private ReadOnly Logins As New Dictionary(Of String, KeyValuePair(Of String, Boolean))
    ' Every address asked for, in order, as the site's access log.
    Public ReadOnly Log As New List(Of String)
    Private ReadOnly Listener As New HttpListener()

    Public Sub New(ByVal dataFile As String)
        For Each line As String In IO.File.ReadAllLines(dataFile, Text.Encoding.UTF8)
            Dim f As String() = Regex.Split(line.Trim(), "\s+")
            If f(0) = "account" Then
                Accounts(f(1)) = f(2)
            ElseIf f(0) = "auction" Then
                Auctions(f(1)) = New Auction With {.Id = f(1), .Server = CInt(f(2)), .EndsAt = DateTime.Now.AddSeconds(CInt(f(3))),
                    .Price = CInt(f(4)), .Quantity = CInt(f(5)), .AutoExtension = f(6) = "あり", .Seller = f(7), .Title = String.Join(" ", f.Skip(8))}
            ElseIf f(0) = "watch" Then
                Watches(f(1)) = f.Skip(2).ToList()
            End If
        Next
    End Sub

    Public Sub Start(ByVal port As Integer)
        Listener.Prefixes.Add("http://+:" & port & "/")
        Listener.Start()
        Dim t As New Threading.Thread(AddressOf Serve) With {.IsBackground = True}
        t.Start()
    End Sub

    Public Sub [Stop]()
        Listener.Close()
    End Sub

    Private Sub Serve()
        Do While Listener.IsListening
            Dim ctx As HttpListenerContext
            Try
                ctx = Listener.GetContext()
            Catch
                Exit Do
            End Try
            Try
                Answer(ctx)
            Catch ex As Exception
                Console.Error.WriteLine(ex)
            End Try
        Loop
    End Sub

    Private Shared Function Parse(ByVal query As String) As Dictionary(Of String, String)
        Dim q As New Dictionary(Of String, String)
        For Each pair As String In query.TrimStart("?"c).Split("&"c).Where(Function(p) p <> "")
            Dim kv As String() = pair.Split("="c)
            q(Uri.UnescapeDataString(kv(0).Replace("+", " "))) = If(kv.Length > 1, Uri.UnescapeDataString(kv(1).Replace("+", " ")), "")
        Next
        Return q
    End Function

    Private Shared Function H(ByVal s As String) As String
        Return If(s, "").Replace("&", "&amp;").Replace("<", "&lt;").Replace(">", "&gt;").Replace("""", "&quot;")
    End Function

    Private Shared Function Page(ByVal title As String, ByVal body As String) As String
        Return "<html><head><meta charset=""utf-8""><title>" & H(title) & "</title></head><body>" & vbLf & body & vbLf &
            "<iframe src=""http://share.example/button.html""></iframe></body></html>"
    End Function

    Private Shared Function AuctionUrl(ByVal a As Auction) As String
        Return "http://page" & a.Server & ".auctions.yahoo.co.jp/jp/auction/" & a.Id
    End Function

    Private Sub Answer(ByVal ctx As HttpListenerContext)
        Dim req As HttpListenerRequest = ctx.Request
        Dim url As New Uri(If(req.RawUrl.StartsWith("/"), "http://" & req.Headers("Host") & req.RawUrl, req.RawUrl))
        SyncLock Log
            Log.Add(req.HttpMethod & " " & url.AbsoluteUri)
        End SyncLock
        Console.WriteLine(req.HttpMethod & " " & url.AbsoluteUri)
        Dim host As String = url.Host.ToLower()
        Dim path As String = url.AbsolutePath
        Dim q As Dictionary(Of String, String) = Parse(url.Query)
        If req.HttpMethod = "POST" Then
            Using r As New IO.StreamReader(req.InputStream, Text.Encoding.UTF8)
                Dim body As String = r.ReadToEnd()
                For Each kv As KeyValuePair(Of String, String) In Parse(body)
                    q(kv.Key) = kv.Value
                Next
            End Using
        End If
        Dim token As String = Regex.Match(If(req.Headers("Cookie"), ""), "(?:^|;\s*)Y=([^;]*)").Groups(1).Value
        Dim login As KeyValuePair(Of String, Boolean) = Nothing
        If token <> "" Then Logins.TryGetValue(token, login)
        Dim account As String = If(login.Value, login.Key, Nothing)
        Dim status As Integer = 200, location As String = Nothing, html As String
        Dim m As Match = Regex.Match(host, "^page(\d*)\.auctions\.yahoo\.co\.jp$")
        Dim a As Auction = Nothing
        If q.ContainsKey("aID") Then Auctions.TryGetValue(q("aID"), a)
        If q.ContainsKey("ItemID") Then Auctions.TryGetValue(q("ItemID"), a)

        If host = "link.seltavan.example" AndAlso q.ContainsKey("link") Then
            status = 302 : location = q("link") : html = ""
        ElseIf host = "www.seltavan.example" AndAlso path.StartsWith("/software/shunsatsu/portal/") Then
            html = Page("瞬札オークション ポータル", "<h1>瞬札オークション ポータル</h1>" & vbLf &
                "<p>バージョン " & H(If(q.ContainsKey("version"), q("version"), "")) & "</p>" & vbLf &
                If(q.ContainsKey("install"), "<p>インストールありがとうございます。</p>" & vbLf, "") &
                If(q.ContainsKey("aid"), "<p>前回のオークション: <a href=""http://page.auctions.yahoo.co.jp/jp/auction/" & H(q("aid")) & """>" & H(q("aid")) & "</a></p>" & vbLf, "") &
                "<ul>" & String.Concat(Auctions.Values.Select(Function(x) "<li><a href=""http://page.auctions.yahoo.co.jp/jp/auction/" & x.Id & """ target=""_blank"">" & H(x.Title) & "</a></li>" & vbLf)) & "</ul>")
        ElseIf host = "auctions.yahoo.co.jp" AndAlso (path = "/" Or path = "/jp/0-all.html") Then
            html = Page("Yahoo!オークション", If(account Is Nothing,
                "<p><a href=""https://login.yahoo.co.jp/config/login?.src=auc&amp;.done=http%3A%2F%2Fauctions.yahoo.co.jp%2F"">ログイン</a></p>",
                "<p><B>こんにちは、 " & H(account) & " さん</B></p>") &
                "<ul>" & String.Concat(Auctions.Values.Select(Function(x) "<li><a href=""" & AuctionUrl(x) & """>" & H(x.Title) & "</a> " & x.Price.ToString("N0") & "円</li>" & vbLf)) & "</ul>")
        ElseIf host = "login.yahoo.co.jp" AndAlso path = "/config/login" Then
            Dim done As String = If(q.ContainsKey(".done"), q(".done"), "http://auctions.yahoo.co.jp/")
            If q.ContainsKey("logout") AndAlso q("logout") = "1" AndAlso login.Key IsNot Nothing Then
                Logins(token) = New KeyValuePair(Of String, Boolean)(login.Key, False)
            End If
            Dim err As String = ""
            If req.HttpMethod = "POST" Then
                ' A remembered account needs the password alone.
                Dim user As String = If(q.ContainsKey("username") AndAlso q("username") <> "", q("username"), login.Key)
                If user IsNot Nothing AndAlso Accounts.ContainsKey(user) AndAlso q.ContainsKey("passwd") AndAlso Accounts(user) = q("passwd") Then
                    If token = "" Then token = Guid.NewGuid().ToString("N")
                    Logins(token) = New KeyValuePair(Of String, Boolean)(user, True)
                    ctx.Response.AppendHeader("Set-Cookie", "Y=" & token & "; Domain=.yahoo.co.jp; Path=/")
                    status = 302 : location = done
                Else
                    err = "<p>IDまたはパスワードが正しくありません。</p>"
                End If
            End If
            html = LoginPage(err, done, login.Key)
        ElseIf m.Success AndAlso path.StartsWith("/jp/auction/") Then
            Auctions.TryGetValue(path.Substring(12), a)
            If a Is Nothing Then
                html = Page("エラー - Yahoo!オークション", "<p>指定したオークションIDは無効です。</p>")
            ElseIf m.Groups(1).Value = "" Then
                status = 302 : location = AuctionUrl(a) : html = ""
            Else
                html = Page(a.Title & " - Yahoo!オークション",
                    "<form action=""http://auctions.yahoo.co.jp/jp/search"" method=""get""><input type=""text"" name=""p""><input type=""submit"" value=""検索""></form>" & vbLf &
                    "<h1>" & H(a.Title) & "</h1>" & vbLf &
                    "<dl><dt>現在価格</dt><dd><span class=""price"">" & a.Price.ToString("N0") & "円</span></dd></dl>" & vbLf & "<table>" & vbLf &
                    "<tr><td>個数</td><td><span>：</span>" & a.Quantity & "</td></tr>" & vbLf &
                    "<tr><td>終了日時</td><td><span>：</span>" & a.EndsAt.ToString("M月d日 H時m分") & "</td></tr>" & vbLf &
                    "<tr><td>自動延長</td><td><span>：</span>" & If(a.AutoExtension, "あり", "なし") & "</td></tr>" & vbLf &
                    "<tr><td>出品者</td><td><span>：</span>" & H(a.Seller) & "</td></tr>" & vbLf &
                    "<tr><td>最高額入札者</td><td><span>：</span>" & If(a.HighBidder = "", "なし", H(a.HighBidder)) & "</td></tr>" & vbLf &
                    "<tr><td>残り時間</td><td><span>：</span>" & a.TimeLeft() & "</td></tr></table>" & vbLf &
                    "<form action=""http://page" & a.Server & ".auctions.yahoo.co.jp/jp/show/bid_preview"" method=""post"">" & vbLf &
                    "<input type=""hidden"" name=""ItemID"" value=""" & a.Id & """>" & vbLf &
                    "入札額 <input type=""text"" name=""Bid"" value="""">円 数量 <input type=""text"" name=""Quantity"" value=""1"">" & vbLf &
                    "<input type=""radio"" name=""Partial"" value=""0"" checked>希望数のみ <input type=""radio"" name=""Partial"" value=""1"">希望数に満たなくても落札" & vbLf &
                    "<input type=""submit"" value=""入札する""></form>")
            End If
        ElseIf m.Success AndAlso path = "/now" Then
            html = If(a Is Nothing, 0, a.SecondsLeft()).ToString()
        ElseIf m.Success AndAlso (path = "/jp/show/bid_preview" Or path = "/jp/config/placebid") AndAlso a IsNot Nothing AndAlso account Is Nothing Then
            status = 302 : html = ""
            location = "https://login.yahoo.co.jp/config/login?.src=auc&.done=" & Uri.EscapeDataString(AuctionUrl(a))
        ElseIf m.Success AndAlso path = "/jp/show/bid_preview" AndAlso a IsNot Nothing Then
            Dim quantity As String = If(q.ContainsKey("Quantity"), q("Quantity"), "1")
            Dim partialWin As String = If(q.ContainsKey("Partial"), q("Partial"), "0")
            html = Page("入札内容の確認 - Yahoo!オークション",
                "<form action=""http://page" & a.Server & ".auctions.yahoo.co.jp/jp/config/placebid"" method=""post"">" & vbLf &
                "<input type=""hidden"" name=""ItemID"" value=""" & a.Id & """><input type=""hidden"" name=""Bid"" value=""" & H(q("Bid")) & """>" &
                "<input type=""hidden"" name=""Quantity"" value=""" & H(quantity) & """><input type=""hidden"" name=""Partial"" value=""" & H(partialWin) & """>" & vbLf &
                "<p>" & H(a.Title) & "</p><p>入札額: " & H(q("Bid")) & "円</p><p>数量: " & H(quantity) & "</p>" &
                If(partialWin = "1", "<p>希望数に満たなくても落札</p>", "") & vbLf &
                "<input type=""submit"" value=""入札する""></form>")
        ElseIf m.Success AndAlso path = "/jp/config/placebid" AndAlso a IsNot Nothing Then
            Dim bid As Integer
            Integer.TryParse(q("Bid").Replace(",", ""), bid)
            If a.SecondsLeft() = 0 Then
                html = Page("入札できません", "<p>このオークションは終了しています。入札できません。</p>")
            ElseIf bid < a.Price Then
                html = Page("入札できません", "<p>入札額が現在価格（" & a.Price.ToString("N0") & "円）を下回っています。</p>")
            Else
                a.Price = bid
                a.HighBidder = account
                a.Bids += 1
                a.Bidders.Add(account)
                a.BidQuantity = If(a.Quantity > 1, CInt(q("Quantity")), 1)
                a.PartialWin = a.Quantity > 1 AndAlso q("Partial") = "1"
                If a.AutoExtension AndAlso a.SecondsLeft() < 300 Then a.EndsAt = a.EndsAt.AddSeconds(300)
                html = Page("入札完了", "<p>入札を受け付けました。あなたが現在の最高額入札者です。</p><p>" & H(a.Title) & " " & bid.ToString("N0") & "円 × " & a.BidQuantity & "</p>" &
                    "<p><a href=""" & AuctionUrl(a) & """>オークションへ戻る</a></p>")
            End If
        ElseIf (host = "openwatchlist.auctions.yahoo.co.jp" Or host = "openuser.auctions.yahoo.co.jp") AndAlso path = "/jp/show/mystatus" Then
            html = MyStatus(account, If(q.ContainsKey("select"), q("select"), ""))
        Else
            status = 404
            html = Page("ページが見つかりません", "<p>指定されたページ（" & H(url.AbsoluteUri) & "）は見つかりませんでした。</p>")
        End If

        Dim res As HttpListenerResponse = ctx.Response
        res.StatusCode = status
        If location IsNot Nothing Then res.RedirectLocation = location
        res.ContentType = If(path = "/now", "text/plain", "text/html") & "; charset=utf-8"
        Dim bytes As Byte() = Text.Encoding.UTF8.GetBytes(html)
        res.ContentLength64 = bytes.Length
        res.OutputStream.Write(bytes, 0, bytes.Length)
        res.Close()
    End Sub

    ' The login form, its ID filled in with the account that the cookie remembers.
    Private Shared Function LoginPage(ByVal err As String, ByVal done As String, ByVal user As String) As String
        Return Page("ログイン - Yahoo! JAPAN", err & "<form method=""post"" action=""https://login.yahoo.co.jp/config/login?.src=auc""><fieldset><LEGEND>ログインフォーム</LEGEND>" & vbLf &
            "<input type=""hidden"" name="".done"" value=""" & H(done) & """>" & vbLf &
            "ユーザーID <input type=""text"" name=""username"" value=""" & H(user) & """><br>" & vbLf &
            "パスワード <input type=""password"" name=""passwd""><br>" & vbLf &
            "<input type=""submit"" value=""ログイン""></fieldset></form>")
    End Function

    ' The watch list and the bidding list, as rows inside the LISTING block.
    Private Function MyStatus(ByVal account As String, ByVal kind As String) As String
        If account Is Nothing Then Return LoginPage("", "http://auctions.yahoo.co.jp/", Nothing)
        Dim watch As Boolean = kind = "watchlist"
        Dim ids As IEnumerable(Of String) = If(watch, If(Watches.ContainsKey(account), Watches(account), New List(Of String)),
            Auctions.Values.Where(Function(x) x.Bidders.Contains(account)).Select(Function(x) x.Id))
        Dim items As List(Of Auction) = ids.Where(Function(id) Auctions.ContainsKey(id)).Select(Function(id) Auctions(id)).Where(Function(x) x.SecondsLeft() > 0).ToList()
        If items.Count = 0 Then
            Return Page("マイ・オークション", If(watch, "<p>ウォッチリストに登録しているオークションはありません。</p>", "<p>入札中のオークションはありません。</p>"))
        End If
        Dim rows As String = String.Concat(items.Select(Function(x) "<TR class=""row"">" & vbLf &
            If(watch, "<TD class=""c""><input type=""checkbox"" name=""ids"" value=""" & x.Id & """></TD>" & vbLf, "") &
            "<TD class=""t""><A href=""http://page.auctions.yahoo.co.jp/jp/auction/" & x.Id & """>" & H(x.Title) & "</A><br>" & H(x.Seller) & "</TD>" & vbLf &
            "<TD class=""p""><B>" & x.Price.ToString("N0") & "</B>円</TD>" & vbLf &
            "<TD class=""n"">" & x.Bids & "</TD>" & vbLf &
            "<TD class=""q"">" & x.Quantity & "</TD>" & vbLf &
            "<TD class=""w"">" & If(x.HighBidder = "", "-", H(x.HighBidder)) & "</TD>" & vbLf &
            "<TD class=""e""><b>" & x.TimeLeft() & "</b>" & If(watch, "", " <A href=""" & AuctionUrl(x) & """>入札</A>") & "</TD>" & vbLf &
            "</TR>" & vbLf))
        Return Page(If(watch, "ウォッチリスト", "入札中のオークション"), "<!-- LISTING -->" & vbLf & "<table>" & vbLf & rows & "</table>" & vbLf & "<!-- /LISTING -->")
    End Function
End Class
