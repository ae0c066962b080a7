Imports 瞬札オークション

Public Class StartTests
    Inherits WindowTest

    ''' <summary>Starts ShunAuc.exe as its own process, against the same site.</summary>
    Private Shared Function Run(ByVal args As String) As Process
        ' The child runs under mono in the test directory and inherits the environment, including
        ' the http_proxy that StartSite set, so it talks to the same site.
        Return Process.Start(New ProcessStartInfo("mono", "ShunAuc.exe " & args) With {.UseShellExecute = False, .WorkingDirectory = AppDomain.CurrentDomain.BaseDirectory})
    End Function

    Private Shared Function Xdo(ByVal args As String) As String
        ' Output is read to the end before waiting for exit, so a full output pipe cannot block
        ' xdotool.
        Dim p As Process = Process.Start(New ProcessStartInfo("xdotool", args) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        Xdo = p.StandardOutput.ReadToEnd()
        p.WaitForExit()
    End Function

    ''' <summary>Presses Enter on the other process's window of this title.</summary>
    Private Sub Answer(ByVal title As String)
        ' Searches every named window, skips the empty piece after the last newline, and presses
        ' Return on the first window whose name equals the title. The IsNot Nothing only makes the
        ' key press run inside Any, and WaitFor retries until such a window exists.
        WaitFor(Function() Xdo("search --name .").Split(ChrW(10)).Any(Function(id) id <> "" AndAlso Xdo("getwindowname " & id).Trim() = title AndAlso Xdo("windowfocus " & id & " key Return") IsNot Nothing))
    End Sub

    <Fact>
    Public Sub TheFirstStartOffersTheMenuAndOpensThePortalForInstall()
        ' Clean removed setting.ini, so Open is a first start, and the queued Yes accepts its
        ' right-click menu question; the page then opens with the install query.
        Answers.Enqueue(DialogResult.Yes)
        Open()
        Assert.True(IO.File.Exists(IO.Path.Combine(Application.StartupPath, "IEMenu.htm")))
        Assert.Equal("http://www.seltavan.example/software/shunsatsu/portal/?version=2.40&install", Form.AxWebBrowser1.LocationURL)
        Assert.Contains("インストールありがとうございます。", CStr(Form.AxWebBrowser1.Document.Body.innerText))
    End Sub

    <Fact>
    Public Sub LaterStartsOpenTheSavedAuctionTheArgumentOrTheInstallPortal()
        Dim a As AuctionServer.Auction = AddAuction(3000)
        Open()
        Form.AucId.Text = "a100000001"
        Form.Close()
        Dim here As String = AppDomain.CurrentDomain.BaseDirectory
        ' Closing saved the settings beside the test runner, and the child reads them from the
        ' base directory, so they are copied there. IEMenu.htm is removed so that the install run
        ' must write it again.
        IO.File.Copy(IO.Path.Combine(Application.StartupPath, "setting.ini"), IO.Path.Combine(here, "setting.ini"), True)
        IO.File.Delete(IO.Path.Combine(here, "IEMenu.htm"))
        ' Requests made by the in-process form are excluded from the later search, so the install
        ' page must be requested by a child.
        Dim seen As Integer = Site.Log.Count
        ' With no argument, the child opens the portal with the saved auction ID.
        Dim p As Process = Run("")
        Try
            WaitForRequest("GET http://www.seltavan.example/software/shunsatsu/portal/?version=2.40&aid=a100000001")
        Finally
            p.Kill()
        End Try
        ' With an auction page as the argument, the child loads that auction and asks for its
        ' remaining time.
        p = Run("http://page.auctions.yahoo.co.jp/jp/auction/" & a.Id)
        Try
            WaitForRequest("GET http://page4.auctions.yahoo.co.jp/now?aID=" & a.Id)
        Finally
            p.Kill()
        End Try
        p = Run("install")
        Try
            ' Enter presses the default button of the menu question and then of the success box,
            ' after which the install portal is requested and IEMenu.htm exists.
            Answer("右クリックメニューの追加")
            Answer("登録成功")
            WaitForRequest("GET http://www.seltavan.example/software/shunsatsu/portal/?version=2.40&install", seen)
            Assert.True(IO.File.Exists(IO.Path.Combine(here, "IEMenu.htm")))
        Finally
            p.Kill()
            IO.File.Delete(IO.Path.Combine(here, "setting.ini"))
        End Try
    End Sub

    <Fact>
    Public Sub SettingsAreKeptAcrossACloseAndAStart()
        Open()
        Assert.Equal("札オークション2.40", Form.Text)
        Form.UserId.Text = "buyer1"
        ' A password with a space and a mark shows that the value comes back exactly while the
        ' file never holds it as typed.
        Form.Passwd.Text = "pass word!"
        Form.AucId.Text = "a100000001"
        Form.MaxMoney.Text = "1500"
        Form.BeforeTime.Text = "10"
        Form.Quanchk.Checked = True
        ' The position and size are saved on close and applied on the next open.
        Form.SetBounds(31, 42, 900, 600)
        Form.Close()
        Dim saved As String = IO.File.ReadAllText(IO.Path.Combine(Application.StartupPath, "setting.ini"))
        Assert.Contains("[UserID]=buyer1", saved)
        Assert.DoesNotContain("pass word!", saved)

        Open()
        Assert.Equal({"buyer1", "pass word!", "a100000001", "1500", "10"}, {Form.UserId.Text, Form.Passwd.Text, Form.AucId.Text, Form.MaxMoney.Text, Form.BeforeTime.Text})
        Assert.True(Form.Quanchk.Checked)
        Assert.Equal(New Drawing.Rectangle(31, 42, 900, 600), Form.Bounds)
        Assert.Equal("札オークション2.40", Form.Text)
    End Sub

    <Fact>
    Public Sub AnUnreadableSettingFileIsDeletedAndTheProgramRestarts()
        Dim settings As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "setting.ini")
        ' A file with only the UserID entry cannot be read as settings, so the child shows an
        ' error and then, as on a first start, the menu question.
        IO.File.WriteAllText(settings, "[UserID]=buyer1")
        Dim p As Process = Run("")
        Try
            Answer("エラー")
            Answer("右クリックメニューの追加")
            ' The settings file is gone and the first process exits within 5 seconds, while a
            ' newly started copy may still be running, hence the pkill by command line.
            Assert.False(IO.File.Exists(settings))
            Assert.True(p.WaitForExit(5000))
        Finally
            Process.Start("pkill", "-f ShunAuc.exe").WaitForExit()
        End Try
    End Sub
End Class
