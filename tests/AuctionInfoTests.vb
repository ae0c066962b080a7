Imports 瞬札オークション

Public Class AuctionInfoTests
    Inherits WindowTest

    <Fact>
    Public Sub ButtonReadsPriceQuantityEndTimeAndCountsDown()
        ' The auction ends in 4000 seconds at 2,500 yen, with a quantity of 3 and automatic
        ' extension on, so the form shows the formatted price, the extension text, three quantity
        ' choices and a visible partial-win box.
        Dim a As AuctionServer.Auction = AddAuction(4000, 2500, 3, True)
        Open()
        LoadAuction(a.Id)
        Assert.Equal("2,500円", Form.AucPrice.Text)
        Assert.Equal(a.EndsAt.ToString("M月d日H時m分"), Form.AucTime.Text)
        Assert.Equal("あり", Form.AucExt.Text)
        Assert.Equal({"1", "2", "3"}, Form.Quan.Items.Cast(Of String)())
        Assert.True(Form.Quanchk.Visible)
        ' The countdown is whole seconds followed by 秒, and the range allows up to five seconds
        ' for loading. Times2 splits the same count: 4000 seconds is 1:06:40, so 3998 left shows
        ' (1:6:38), the seconds past 3960.
        Dim seconds As Integer = CInt(Form.Times.Text.TrimEnd("秒"c))
        Assert.InRange(seconds, 3995, 4000)
        Assert.Equal("(1:6:" & (seconds - 3960) & ")", Form.Times2.Text)
        ' Waits at most 5 seconds for the display to read exactly two less, so the timer must keep
        ' counting down.
        WaitFor(Function() Form.Times.Text = (seconds - 2) & "秒", 5)
    End Sub

    <Fact>
    Public Sub AnAuctionPageOpenedInTheBrowserIsRead()
        Dim a As AuctionServer.Auction = AddAuction(100000, 700)
        Open()
        Form.UrlBox.Text = "http://page.auctions.yahoo.co.jp/jp/auction/" & a.Id
        Form.Button10.PerformClick()
        WaitFor(Function() Form.AucPrice.Text = "700円")
        Assert.Equal(a.Id, Form.AucId.Text)
        ' After reading the page, the address box moves to the page host numbered by the auction's
        ' server, which AddAuction sets to 4.
        Assert.Equal("http://page4.auctions.yahoo.co.jp/jp/auction/" & a.Id, Form.UrlBox.Text)
        ' 100000 seconds is one day plus 13600 seconds, that is 3 hours 46 minutes 40 seconds, so
        ' only the part up to the minutes is stable.
        Assert.StartsWith("(1日+3:46:", Form.Times2.Text)
        Assert.Equal({"1"}, Form.Quan.Items.Cast(Of String)())
        Assert.False(Form.Quanchk.Visible)
    End Sub

    <Fact>
    Public Sub EmptyUnknownAndEndedAuctionsAreReported()
        Open()
        Form.Button1.PerformClick()
        ' The empty ID is reported during the click itself, while the unknown ID needs a site
        ' round trip, hence the wait for the second message.
        Assert.Equal("オークションIDが入力されていません。", Messages.Last())
        Form.AucId.Text = "z999"
        Form.Button1.PerformClick()
        WaitFor(Function() Messages.Count = 2)
        Assert.Equal("指定されたオークションID（z999）は無効です。", Messages.Last())
        ' a100000003 is already over on the site, so the countdown shows the ended text and Timer1
        ' is stopped.
        LoadAuction("a100000003")
        Assert.Equal("終了", Form.Times.Text)
        Assert.False(Form.Timer1.Enabled)
    End Sub

    <Fact>
    Public Sub InBrowserModeTheSecondsComeThroughTheSecondBrowser()
        ' An empty gettime.ini beside the program is enough to send the time reading through
        ' AxWebBrowser2, and Clean deletes it after the test.
        IO.File.WriteAllText(IO.Path.Combine(Application.StartupPath, "gettime.ini"), "")
        Dim a As AuctionServer.Auction = AddAuction(500)
        Open()
        Form.AucId.Text = a.Id
        Form.Button1.PerformClick()
        WaitFor(Function() Form.Times.Text <> "")
        Assert.Equal("http://page4.auctions.yahoo.co.jp/now?aID=" & a.Id, Form.AxWebBrowser2.LocationURL)
        Assert.InRange(CInt(Form.Times.Text.TrimEnd("秒"c)), 495, 500)
        Assert.True(Form.Timer1.Enabled)
    End Sub
End Class
