Imports System.Reflection
Imports 瞬札オークション

Public Class BrowseTests
    Inherits WindowTest

    ''' <summary>
    ''' Both the browser and the address box must show the address, so the box has to be updated
    ''' after each navigation.
    ''' </summary>
    Private Sub WaitForPage(ByVal url As String)
        WaitFor(Function() Form.AxWebBrowser1.LocationURL = url AndAlso Form.UrlBox.Text = url)
    End Sub

    <Fact>
    Public Sub TheUrlBoxHistoryButtonsAndCounterLinksNavigate()
        Open()
        LogIn("buyer1", "secret1")
        Form.UrlBox.Text = "http://auctions.yahoo.co.jp/jp/0-all.html"
        ' OnKeyDown is protected, so reflection calls it to simulate pressing Enter in the address
        ' box.
        GetType(Control).GetMethod("OnKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Form.UrlBox, {New KeyEventArgs(Keys.Enter)})
        WaitForPage("http://auctions.yahoo.co.jp/jp/0-all.html")
        Form.UrlBox.Text = "http://www.seltavan.example/nowhere"
        Form.Button10.PerformClick()
        WaitForPage("http://www.seltavan.example/nowhere")
        ' The site answers an unknown host with a not-found page, which still counts as a history
        ' entry.
        Assert.Contains("見つかりませんでした", CStr(Form.AxWebBrowser1.Document.Body.innerText))
        Assert.True(Form.BackButton.Enabled)
        Assert.False(Form.NextButton.Enabled)

        ' Going back enables Next, and Next returns to the later page.
        Form.BackButton.PerformClick()
        WaitForPage("http://auctions.yahoo.co.jp/jp/0-all.html")
        Assert.True(Form.NextButton.Enabled)
        Form.NextButton.PerformClick()
        WaitForPage("http://www.seltavan.example/nowhere")

        ' Button5 opens the watch list page and Button11 opens the bidding page, both for the
        ' logged-in account.
        Form.Button5.PerformClick()
        WaitForPage("http://openwatchlist.auctions.yahoo.co.jp/jp/show/mystatus?select=watchlist&watchclosed=0")
        Form.Button11.PerformClick()
        WaitForPage("http://openuser.auctions.yahoo.co.jp/jp/show/mystatus?select=bidding")
        Form.Button9.PerformClick()
        ' The browser's address carries the version query while the box shows it without, which is
        ' why the browser alone is awaited here.
        WaitFor(Function() Form.AxWebBrowser1.LocationURL = "http://www.seltavan.example/software/shunsatsu/portal/?version=2.40")
        Assert.Equal("http://www.seltavan.example/software/shunsatsu/portal/", Form.UrlBox.Text)
    End Sub

    <Fact>
    Public Sub ALinkForANewWindowOpensOnceInTheMainBrowser()
        Dim a As AuctionServer.Auction = AddAuction(3000, 4321)
        Open()
        ' Single fails unless the browser control holds exactly one link list. Selecting the entry
        ' with the auction's ID and double-clicking it opens that link as a new window would.
        Dim links As ListBox = Form.AxWebBrowser1.Controls.OfType(Of ListBox)().Single()
        links.SelectedIndex = links.Items.Cast(Of String)().ToList().FindIndex(Function(l) l.Contains(a.Id))
        GetType(Control).GetMethod("OnDoubleClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(links, {EventArgs.Empty})
        WaitFor(Function() Form.AucPrice.Text = "4,321円")
        ' Half a second more lets any second navigation arrive, and the log must then show the
        ' auction page fetched exactly once.
        Pump(0.5)
        Assert.Equal(1, Site.Log.Where(Function(l) l = "GET http://page.auctions.yahoo.co.jp/jp/auction/" & a.Id).Count())
        Assert.True(Form.BrowserWrapper.AxWebBrowser.RegisterAsBrowser)
    End Sub

    <Fact>
    Public Sub RightClickMenuWritesThePageAndTheKey()
        Open()
        Form.Button4.PerformClick()
        Assert.Equal("IEの右クリックメニューへリンクを追加しました。", Messages.Single())
        ' Button4 writes IEMenu.htm naming the program's path, and a current-user registry key
        ' pointing at that file with a Contexts value of 51.
        Assert.Contains(Application.StartupPath & "\ShunAuc.exe", IO.File.ReadAllText(IO.Path.Combine(Application.StartupPath, "IEMenu.htm")))
        Dim key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Microsoft\Internet Explorer\MenuExt\瞬札オークションで開く")
        Assert.Equal(Application.StartupPath & "\IEMenu.htm", key.GetValue(""))
        Assert.Equal(51, key.GetValue("Contexts"))

        IO.File.Delete(IO.Path.Combine(Application.StartupPath, "IEMenu.htm"))
        ' A directory with the file's name makes the write fail, and the failure is the second
        ' message. The finally block removes the directory so that later cleanup, which deletes it
        ' as a file, does not find a directory.
        IO.Directory.CreateDirectory(IO.Path.Combine(Application.StartupPath, "IEMenu.htm"))
        Try
            Form.Button4.PerformClick()
            Assert.Equal("右クリックメニューへの追加に失敗しました。", Messages(1))
        Finally
            IO.Directory.Delete(IO.Path.Combine(Application.StartupPath, "IEMenu.htm"))
        End Try
    End Sub
End Class
