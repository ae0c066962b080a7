Imports System.Reflection
Imports 瞬札オークション

Public Class WatchTests
    Inherits WindowTest

    ''' <summary>
    ''' Button3 opens a Watch dialog, Single fails unless exactly one is open, and the dialog is
    ''' used only after its browser has navigated.
    ''' </summary>
    Private Function OpenList() As Watch
        Form.Button3.PerformClick()
        Dim w As Watch = Application.OpenForms.OfType(Of Watch)().Single()
        WaitFor(Function() w.AxWebBrowser1.LocationURL <> "")
        Return w
    End Function

    Private Shared Function Rows(ByVal w As Watch) As String()
        ' Joins each row's cells with slashes. The first cell is empty, so rows read like
        ' /id/title/price/bidder/time.
        Return w.ListView1.Items.Cast(Of ListViewItem)().Select(Function(i) String.Join("/", i.SubItems.Cast(Of ListViewItem.ListViewSubItem)().Select(Function(s) s.Text))).ToArray()
    End Function

    <Fact>
    Public Sub TheListsShowTheAccountsAuctionsAndTheChosenOneIsLoaded()
        Dim a As AuctionServer.Auction = AddAuction(3030, 900)
        Open()
        LogIn("buyer1", "secret1")
        Dim w As Watch = OpenList()
        ' buyer1's watch list comes from the site data, and its two rows are in this order.
        Assert.Equal({"/a100000001/Watch one/1,200/-/23時間", "/a100000002/Three cups/500/-/1日"}, Rows(w))

        ' Making buyer1 a bidder and the high bidder puts the auction on the bidding list that
        ' Button4 switches to. 3030 seconds is 50 minutes 30 seconds and shows as the minutes
        ' followed by a space.
        a.Bidders.Add("buyer1")
        a.HighBidder = "buyer1"
        w.Button4.PerformClick()
        WaitFor(Function() w.ListView1.Items.Count > 0)
        Assert.Contains("/" & a.Id & "/" & a.Title & "/900/buyer1/50分 ", Rows(w))
        Assert.Equal("入札中のオークション", w.Text)

        w.ListView1.Items.Cast(Of ListViewItem)().First(Function(i) i.SubItems(1).Text = a.Id).Selected = True
        ' Double-clicking the selected row closes the dialog at once, and the main form then loads
        ' that auction.
        GetType(Control).GetMethod("OnDoubleClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(w.ListView1, {EventArgs.Empty})
        Assert.True(w.IsDisposed)
        WaitFor(Function() Form.AucPrice.Text = "900円")
        Assert.Equal(a.Id, Form.AucId.Text)
    End Sub

    <Fact>
    Public Sub TheDialogChecksSelectionEmptyListsAndTheSession()
        Open()
        ' empty1 has no watched or bid auctions, so each list reports that it is empty once the
        ' site answers.
        LogIn("empty1", "secret3")
        Dim w As Watch = OpenList()
        WaitFor(Function() Messages.Count = 1)
        Assert.Equal("ウォッチリストに登録しているオークションはありません。", Messages(0))
        w.Button4.PerformClick()
        WaitFor(Function() Messages.Count = 2)
        Assert.Equal("入札中のオークションはありません。", Messages(1))
        ' Button1 with no row selected is refused during the click, and Button2 closes the dialog.
        w.Button1.PerformClick()
        Assert.Equal("オークションが選択されていません。", Messages(2))
        w.Button2.PerformClick()
        Assert.True(w.IsDisposed)

        ' After a logout, opening the list makes the dialog close itself and ask for a login.
        Form.UrlBox.Text = "https://login.yahoo.co.jp/config/login?logout=1"
        Form.Button10.PerformClick()
        WaitFor(Function() Form.AxWebBrowser1.LocationURL.Contains("logout=1"))
        w = OpenList()
        WaitFor(Function() w.IsDisposed)
        Assert.Equal("ヤフオク!にログインしてください。", Messages(3))
    End Sub
End Class
