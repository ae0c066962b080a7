Imports System.Reflection
Imports 瞬札オークション

Public Class ReserveTests
    Inherits WindowTest

    ''' <summary>
    ''' Loads the auction first, so the amount and the seconds-before-end apply to it before Button6
    ''' starts the reservation.
    ''' </summary>
    Private Sub Reserve(ByVal a As AuctionServer.Auction, ByVal amount As String, ByVal seconds As String)
        LoadAuction(a.Id)
        Form.MaxMoney.Text = amount
        Form.BeforeTime.Text = seconds
        Form.Button6.PerformClick()
    End Sub

    <Fact>
    Public Sub AReservedBidChecksTheLoginWaitsInTheTrayAndBidsOnTime()
        ' The auction ends in 133 seconds and the bid is 5 seconds before the end, so the wait
        ' starts at 128 seconds; the pattern accepts 120 to 127 once the countdown has ticked.
        Dim a As AuctionServer.Auction = AddAuction(133, 2000)
        Open()
        LogIn("buyer2", "secret2")
        ' The fields name a different account from the logged-in one, so the reservation must
        ' switch the login, which the status and the greeting below confirm.
        Form.UserId.Text = "buyer1"
        Form.Passwd.Text = "secret1"
        Reserve(a, "2100", "5")
        WaitFor(Function() Form.StatusBarPanel2.Text Like " 入札まであと 12[0-7]秒")
        Assert.True(Form.Warning.Visible)
        Assert.False(Form.Button6.Enabled)

        ' With a reservation pending, closing hides the window behind the tray icon instead of
        ' ending it, and the login switch continues while it is hidden.
        Form.Close()
        Assert.False(Form.Visible)
        Assert.True(Form.NotifyIcon1.Visible)
        WaitFor(Function() Form.StatusBarPanel1.Text = "ログインID切替中")
        WaitFor(Function() CStr(Form.AxWebBrowser1.Document.Body.InnerHTML).Contains("こんにちは、 buyer1 さん"))
        ' OnDoubleClick is not public, so reflection raises it to restore the window and hide the
        ' icon.
        GetType(NotifyIcon).GetMethod("OnDoubleClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Form.NotifyIcon1, {EventArgs.Empty})
        Assert.True(Form.Visible)
        Assert.False(Form.NotifyIcon1.Visible)

        ' Preparation may take up to 100 seconds. Once ready, the browser sits on the bid preview
        ' with a different DownloadControl value, and the site still has no bidder.
        WaitFor(Function() Form.StatusBarPanel1.Text = "入札準備完了", 100)
        WaitFor(Function() Form.AxWebBrowser1.LocationURL Like "http://page4.auctions.yahoo.co.jp/jp/show/bid_preview*")
        Assert.Equal(&H40000090, Form.AxWebBrowser1.DownloadControl)
        Assert.Equal("", a.HighBidder)
        WaitFor(Function() Messages.Contains("入札を実行しました。"), 40)
        Assert.Equal({"buyer1", "2100"}, {a.HighBidder, a.Price.ToString()})
        ' The site must record the bid 3 to 7 seconds before the end, around the requested 5, and
        ' DownloadControl returns to the value used after a direct bid.
        Assert.InRange(a.SecondsLeft(), 3, 7)
        Assert.Equal(&H40000010, Form.AxWebBrowser1.DownloadControl)
        Assert.Equal(" 入札完了", Form.StatusBarPanel2.Text)
    End Sub

    <Fact>
    Public Sub CancelStopsTheReservation()
        Dim a As AuctionServer.Auction = AddAuction(3000)
        Open()
        Form.UserId.Text = "buyer1"
        Form.Passwd.Text = "secret1"
        Reserve(a, "1500", "10")
        WaitFor(Function() Form.StatusBarPanel2.Text Like " 入札まであと *秒")
        ' Button7 cancels with exactly one message. The 1.5-second pump is longer than one
        ' countdown tick, so a countdown still running would have rewritten the status.
        Form.Button7.PerformClick()
        Assert.Equal("入札予約をキャンセルしました。", Messages.Single())
        Pump(1.5)
        Assert.Equal("", Form.StatusBarPanel2.Text)
        Assert.False(Form.Warning.Visible)
        Assert.True(Form.Button6.Enabled)
    End Sub

    <Fact>
    Public Sub AReservationChecksItsFields()
        ' Automatic extension is on here, which the fourth message below warns about.
        Dim a As AuctionServer.Auction = AddAuction(3000, 500, 1, True)
        Open()
        Form.UserId.Text = "buyer1"
        Form.Passwd.Text = "secret1"
        ' Each click fails one check in turn: non-numeric seconds, negative seconds, then a zero
        ' amount. A relative +100 passes these but meets the extension warning.
        Reserve(a, "1500", "abc")
        Form.BeforeTime.Text = "-1"
        Form.Button6.PerformClick()
        Form.BeforeTime.Text = "10"
        Form.MaxMoney.Text = "0"
        Form.Button6.PerformClick()
        Form.MaxMoney.Text = "+100"
        Form.Button6.PerformClick()
        Assert.Equal({"入札時刻には半角の数値を入力して下さい。", "入札時刻には0以上の数値を入力して下さい。",
                      "入札金額には0より大きい数値を入力して下さい。"}, Messages.Take(3))
        Assert.StartsWith("このオークションは自動延長が有効になっているため", Messages(3))
        ' Whether the warning is an OK box or a question answered No from the empty Answers, no
        ' reservation starts.
        Assert.True(Form.Button6.Enabled)
        Assert.False(Form.Warning.Visible)

        Reserve(Site.Auctions("a100000003"), "1500", "10")
        Assert.Equal("オークションが終了しているため、入札できません。", Messages.Last())
        Assert.True(Form.Button6.Enabled)
    End Sub

    <Fact>
    Public Sub AReservationTooLateOrNotReadyAtTheBidTimeIsReported()
        Open()
        Form.UserId.Text = "buyer1"
        Form.Passwd.Text = "secret1"
        ' An auction with 20 seconds left cannot take a bid 30 seconds before its end, which is
        ' reported within 5 seconds.
        Reserve(AddAuction(20), "1500", "30")
        WaitFor(Function() Messages.Count = 1, 5)
        Assert.Equal("残り時間が入札時刻を過ぎています。", Messages(0))
        Assert.True(Form.Button6.Enabled)

        ' With 9 seconds left and the bid at 5, the bid time comes about 4 seconds later, before
        ' the preparation is done.
        Reserve(AddAuction(9), "1500", "5")
        WaitFor(Function() Messages.Count = 2, 10)
        Assert.StartsWith("入札準備が出来ていません。", Messages(1))
    End Sub
End Class
