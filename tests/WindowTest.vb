Imports System.Reflection
Imports 瞬札オークション

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs Form1 on the test's thread against the site stand-in, which starts once in this process
''' as the proxy named in http_proxy. Message boxes are recorded and answered: Yes/No ones from
''' Answers (No when it is empty), the rest with OK.
''' </summary>
Public MustInherit Class WindowTest
    Implements IDisposable

    ''' <summary>
    ''' Shared fields initialise in declaration order, so Port is set before StartSite reads it. The
    ''' site then starts once for all tests in the process.
    ''' </summary>
    Protected Shared ReadOnly Port As Integer = FreePort()
    Protected Shared ReadOnly Site As AuctionServer.Site = StartSite()
    ''' <summary>
    ''' Each test gets a new instance, so the recorded messages and queued answers start empty.
    ''' </summary>
    Protected ReadOnly Messages As New List(Of String)
    Protected ReadOnly Answers As New Queue(Of DialogResult)
    ''' <summary>
    ''' A Forms timer ticks only while messages are pumped, either in WaitFor's DoEvents or in a
    ''' message box's own modal loop, so a box shown during a click is recorded and answered before
    ''' the click returns.
    ''' </summary>
    Private WithEvents Watcher As New Timer With {.Interval = 50, .Enabled = True}
    Protected Form As Form1
    ''' <summary>
    ''' Incremented before use, so the first auction is t200001001. The counter is shared, so IDs
    ''' never repeat within the process.
    ''' </summary>
    Private Shared Serial As Integer = 1000

    Private Shared Function FreePort() As Integer
        ' Port 0 lets the system choose a free port, and stopping the listener leaves the port for
        ' the site to bind.
        Dim l As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        l.Start()
        FreePort = CType(l.LocalEndpoint, Net.IPEndPoint).Port
        l.Stop()
    End Function

    Private Shared Function StartSite() As AuctionServer.Site
        ' The proxy variable is set before the site and any form exist, so the program's requests,
        ' in-process and in child processes, reach the site.
        Environment.SetEnvironmentVariable("http_proxy", "http://localhost:" & Port & "/")
        Dim s As New AuctionServer.Site(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "site.txt"))
        s.Start(Port)
        Return s
    End Function

    Protected Sub New()
        ' Running Clean before every test makes each Open a first start without saved settings.
        Clean()
    End Sub

    ' Removes the files that Form1 writes beside the program.
    Private Shared Sub Clean()
        For Each f As String In {"setting.ini", "gettime.ini", "IEMenu.htm"}
            ' File.Delete does nothing for a missing file, so clean and dirty states both work.
            IO.File.Delete(IO.Path.Combine(Application.StartupPath, f))
        Next
    End Sub

    ''' <summary>A new auction on the site, ending in the given seconds.</summary>
    Protected Shared Function AddAuction(ByVal seconds As Integer, Optional ByVal price As Integer = 1000, Optional ByVal quantity As Integer = 1, Optional ByVal ext As Boolean = False) As AuctionServer.Auction
        Serial += 1
        ' Every test auction sits on server 4 with the same seller and ends relative to the time
        ' of the call.
        Dim a As New AuctionServer.Auction With {.Id = "t" & (200000000 + Serial), .Server = 4, .Title = "Item " & Serial, .Seller = "seller1",
            .Price = price, .Quantity = quantity, .AutoExtension = ext, .EndsAt = DateTime.Now.AddSeconds(seconds)}
        Site.Auctions(a.Id) = a
        Return a
    End Function

    Private Sub Watcher_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Watcher.Tick
        Const Hidden As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance
        ' A copy of the list is walked because answering a box closes it and changes OpenForms.
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If f.GetType().Name = "MessageBoxForm" AndAlso f.Visible Then
                ' The box's text and buttons are private fields, read by reflection.
                Messages.Add(CStr(f.GetType().GetField("msgbox_text", Hidden).GetValue(f)))
                Dim answer As DialogResult = DialogResult.OK
                If CType(f.GetType().GetField("msgbox_buttons", Hidden).GetValue(f), MessageBoxButtons) = MessageBoxButtons.YesNo Then
                    answer = If(Answers.Count > 0, Answers.Dequeue(), DialogResult.No)
                End If
                ' The answer's name plus Click names the box's private button handler, such as
                ' YesClick; IgnoreCase allows for any difference in case.
                f.GetType().GetMethod(answer.ToString() & "Click", Hidden Or BindingFlags.IgnoreCase).Invoke(f, {f, EventArgs.Empty})
            End If
        Next
    End Sub

    Protected Sub WaitFor(ByVal condition As Func(Of Boolean), Optional ByVal seconds As Integer = 30)
        Dim limit As DateTime = DateTime.Now.AddSeconds(seconds)
        Do Until condition()
            ' On timeout the exception carries the messages so far, the browser's address and the
            ' site's last six requests.
            If DateTime.Now > limit Then Throw New TimeoutException("messages: " & String.Join(" | ", Messages) & " at " & If(Form Is Nothing, "", Form.AxWebBrowser1.LocationURL) & " after " & String.Join(" | ", Site.Log.Skip(Site.Log.Count - 6)))
            ' DoEvents lets the form's timers, the browser and the Watcher run between checks.
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop
    End Sub

    ''' <summary>Lets the window run for the given time.</summary>
    Protected Sub Pump(ByVal seconds As Double)
        Dim limit As DateTime = DateTime.Now.AddSeconds(seconds)
        ' The timeout is the pump time plus 5 seconds, so WaitFor never fails before the time
        ' passes; 0.5 rounds to 0, giving 5.
        WaitFor(Function() DateTime.Now > limit, CInt(seconds) + 5)
    End Sub

    ''' <summary>Opens Form1 as the program does and waits for its first page.</summary>
    Protected Function Open() As Form1
        Form = New Form1()
        Form.Show()
        ' Opening counts as done once the browser has any address, and messages from start-up
        ' boxes are cleared so that tests count only their own.
        WaitFor(Function() Form.AxWebBrowser1.LocationURL <> "")
        Messages.Clear()
        Return Form
    End Function

    ''' <summary>Waits until the site has been asked for a page like the pattern.</summary>
    Protected Sub WaitForRequest(ByVal pattern As String, Optional ByVal after As Integer = 0)
        WaitFor(Function()
                    ' The site writes its log from its own threads, so the log is locked while
                    ' read, and after skips entries already present.
                    SyncLock Site.Log
                        Return Site.Log.Skip(after).Any(Function(l) l Like pattern)
                    End SyncLock
                End Function)
    End Sub

    Protected Sub LoadAuction(ByVal id As String)
        Form.AucId.Text = id
        Form.Button1.PerformClick()
        ' Waits until the status shows the item information is loaded and the ID box still holds
        ' id.
        WaitFor(Function() Form.StatusBarPanel2.Text = " 商品情報の取得完了" AndAlso Form.AucId.Text = id)
    End Sub

    Protected Sub LogIn(ByVal user As String, ByVal password As String)
        Form.UserId.Text = user
        Form.Passwd.Text = password
        Form.Button2.PerformClick()
        ' Login is done once the browser is on the top page and the page greets this user.
        WaitFor(Function() Form.AxWebBrowser1.LocationURL = "http://auctions.yahoo.co.jp/" AndAlso CStr(Form.AxWebBrowser1.Document.Body.InnerHTML).Contains("こんにちは、 " & user & " さん"))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Watcher.Dispose()
        ' Disposing every open form also closes Watch dialogs and hidden windows, and Clean then
        ' removes the files they wrote.
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
            f.Dispose()
        Next
        Clean()
    End Sub
End Class
