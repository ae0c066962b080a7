Imports 瞬札オークション

Public Class BidTests
    Inherits WindowTest

    ' Answers yes to the confirmation and waits until the site has the account's bid.
    Private Sub BidNow(ByVal a As AuctionServer.Auction, ByVal user As String, Optional ByVal seconds As Integer = 30)
        ' The Yes is queued before the click so that the Watcher answers the confirmation with it,
        ' and the wait ends only when the site records this account as the high bidder.
        Answers.Enqueue(DialogResult.Yes)
        Form.Button8.PerformClick()
        WaitFor(Function() a.HighBidder = user, seconds)
    End Sub

    <Fact>
    Public Sub LoginLogsOutThenLogsInAndTheSiteGreetsTheAccount()
        Open()
        LogIn("buyer2", "secret2")
        ' The site may log the logout request as http or https, so entries are normalised before
        ' matching, which shows that logging in starts with a logout.
        Assert.Contains("GET https://login.yahoo.co.jp/config/login?.lg=jp&.intl=jp&logout=1&.src=auc&.done=http%3A%2F%2Fauctions.yahoo.co.jp%2F", Site.Log.Select(Function(l) l.Replace("http://login", "https://login")))
        Assert.Equal(&H40000010, Form.AxWebBrowser1.DownloadControl)
    End Sub

    <Fact>
    Public Sub BidNowBidsThePricePlusNAndEndsWithScriptsOn()
        Dim a As AuctionServer.Auction = AddAuction(3000, 1000)
        Open()
        LogIn("buyer1", "secret1")
        LoadAuction(a.Id)
        ' A leading plus makes the amount relative to the current price: 1000 + 150 bids 1150.
        Form.MaxMoney.Text = "+150"
        BidNow(a, "buyer1")
        Assert.Equal(1150, a.Price)
        Assert.Equal("入札完了", Form.Times.Text)
        Assert.Equal(" 入札完了", Form.StatusBarPanel2.Text)
        Assert.Equal(&H40000010, Form.AxWebBrowser1.DownloadControl)
    End Sub

    <Fact>
    Public Sub AMultiItemBidSendsTheQuantityAndPartialWin()
        Dim a As AuctionServer.Auction = AddAuction(3000, 300, 5)
        Open()
        LogIn("buyer1", "secret1")
        LoadAuction(a.Id)
        ' Index 2 selects quantity 3 of the five choices, and the checked box makes the site
        ' record a partial win.
        Form.Quan.SelectedIndex = 2
        Form.Quanchk.Checked = True
        Form.MaxMoney.Text = "400"
        BidNow(a, "buyer1")
        Assert.Equal({400, 3}, {a.Price, a.BidQuantity})
        Assert.True(a.PartialWin)
    End Sub

    <Fact>
    Public Sub WithTheSessionEndedThePasswordIsEnteredAgain()
        Dim a As AuctionServer.Auction = AddAuction(3000, 1000)
        Open()
        LogIn("buyer2", "secret2")
        LoadAuction(a.Id)
        ' Logging out through the browser ends the session while the form still holds the
        ' credentials.
        Form.UrlBox.Text = "https://login.yahoo.co.jp/config/login?logout=1"
        Form.Button10.PerformClick()
        WaitFor(Function() Form.AxWebBrowser1.LocationURL.Contains("logout=1"))
        ' Only requests after this point are searched, so the login POST must come from the bid.
        ' The bid also gets 40 seconds to allow for the extra login.
        Dim before As Integer = Site.Log.Count
        Form.MaxMoney.Text = "1200"
        BidNow(a, "buyer2", 40)
        Assert.Equal(1200, a.Price)
        Assert.Contains(Site.Log.Skip(before), Function(l) l Like "POST http://login.yahoo.co.jp/config/login*")
    End Sub

    <Fact>
    Public Sub BidNowRefusesEmptyFieldsAndEndedAuctions()
        ' Each click fails one check and adds exactly one message, and the exact list below proves
        ' that no confirmation box appears: the amount is checked before the credentials, then the
        ' ended state, and an empty ID is reported even with everything else filled.
        Open()
        LoadAuction("a100000003")
        Form.Button8.PerformClick()
        Form.MaxMoney.Text = "100"
        Form.Button8.PerformClick()
        Form.UserId.Text = "buyer1"
        Form.Passwd.Text = "secret1"
        Form.Button8.PerformClick()
        Form.AucId.Text = ""
        Form.Button8.PerformClick()
        Assert.Equal({"入札額が入力されていません。", "ユーザーIDまたはパスワードが入力されていません。",
                      "オークションが終了しているため、入札できません。", "オークションIDが入力されていません。"}, Messages)
    End Sub
End Class
