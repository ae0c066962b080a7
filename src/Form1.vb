Imports System.ComponentModel
Imports System.Text.RegularExpressions
Public Class Form1

    Const VERSION As String = "2.40"
    Const URL_PORTAL As String = "http://www.seltavan.example/software/shunsatsu/portal/"
    Const URL_COUNTER As String = "http://link.seltavan.example/yahoo/?code=1001&link="
    Const URL_WATCH As String = ("http%3A%2F%2Fopenwatchlist.auctions.yahoo.co.jp%2Fjp%2Fshow%2Fmystatus%3Fselect%3Dwatchlist%26watchclosed%3D0")
    Const URL_BIDDING As String = ("http%3A%2F%2Fopenuser.auctions.yahoo.co.jp%2Fjp%2Fshow%2Fmystatus%3Fselect%3Dbidding")
    Const URL_LOGIN As String = ("https://login.yahoo.co.jp/config/login?.lg=jp&.intl=jp&logout=1&.src=auc&.done=http%3A%2F%2Fauctions.yahoo.co.jp%2F")
    Public BrowserWrapper As BrowserWrapper

    Private Yoyaku As Boolean
    ''' <summary>
    ''' FlagCode is the state that tells AxWebBrowser1_DocumentComplete how to treat the page that
    ''' just loaded. Its values are "Reload" (scrape the item), "DataInput" (fill the bid form),
    ''' "Bidding" (handle login or the preview page), "ReLogin", "ReLogin2", "BidFinish",
    ''' "LoginCheck", or "" (do nothing). Every automated navigation sets it before calling
    ''' Navigate, and every manual navigation clears it.
    ''' </summary>
    Private FlagCode As String
    ''' <summary>
    ''' These two are declared without As, so both are Object. AucQuan holds the quantity text
    ''' scraped from the page and is later compared with the number 1 through late binding. HopeQuan
    ''' holds the quantity the user wants to bid for.
    ''' </summary>
    Private AucQuan, HopeQuan
    ''' <summary>
    ''' ServerNo holds the digits taken from a "pageN.auctions" host. It can be empty, which
    ''' rebuilds the plain "page.auctions" host in later URLs.
    ''' </summary>
    Private ServerNo As String
    ''' <summary>
    ''' LastSec is the remaining auction time in seconds. Each Timer1 tick subtracts one, and a
    ''' fresh server value replaces it whenever it reaches a multiple of 300.
    ''' </summary>
    Private LastSec As Integer
    ''' <summary>
    ''' LastTimes holds the days, hours, minutes and seconds split out of LastSec. Only slots 0 to 3
    ''' are written.
    ''' </summary>
    Private LastTimes(4) As Integer
    ''' <summary>
    ''' GetTime chooses how the remaining time is read. "Socket" uses LoadTime's direct HTTP
    ''' request. "Browser" is set at load when gettime.ini exists, and then AxWebBrowser2 loads the
    ''' same time URL instead.
    ''' </summary>
    Private GetTime As String = "Socket"
    ''' <summary>
    ''' CacheTime and CacheTime2 hold the last two browser-mode time readings. They start at
    ''' Int32.MaxValue so the first two readings can never match.
    ''' </summary>
    Private CacheTime As Integer = Int32.MaxValue
    Private CacheTime2 As Integer = Int32.MaxValue
    Private epoch As New Date(1970, 1, 1, 0, 0, 0, 0)

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Declaring frm2 WithEvents lets frmClose handle its MClose event.
    ''' </summary>
    Private WithEvents frm2 As Watch

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' An empty ID stops here. Otherwise "Reload" is set so the page load that follows is
        ' scraped.
        If AucId.Text = "" Then
            MessageBox.Show("オークションIDが入力されていません。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If
        FlagCode = "Reload"
        AxWebBrowser1.Navigate("http://page.auctions.yahoo.co.jp/jp/auction/" & AucId.Text)
    End Sub

    Private Sub AxWebBrowser1_DocumentComplete(ByVal sender As Object, ByVal e As AxSHDocVw.DWebBrowserEvents2_DocumentCompleteEvent) Handles AxWebBrowser1.DocumentComplete
        ' DocumentComplete fires once per frame. Only the top-level document, whose pDisp is the
        ' control itself, carries on.
        If Not (e.pDisp Is AxWebBrowser1.GetOcx()) Then Exit Sub
        ' Blank pages, script URLs, and social, ad and tracking frames are ignored so they cannot
        ' consume the current FlagCode state.
        If (e.uRL = "about:blank") Or _
            Not (e.uRL.ToString.IndexOf("facebook.com") = -1) Or _
            Not (e.uRL.ToString.IndexOf("javascript:") = -1) Or _
            (e.uRL.ToString.IndexOf("yads") > -1) Or _
            (e.uRL.ToString.IndexOf("thebrighttag") > -1) Or _
            (e.uRL.ToString.IndexOf("logql.yahoo.co.jp") > -1) Or _
            (e.uRL.ToString.IndexOf("i.yimg.jp") > -1) Then
            Exit Sub
        End If

        ' Redirect pages through the link counter and the affiliate host are kept out of the
        ' address box. Any portal URL is shown without its query string.
        If e.uRL.ToString.IndexOf("link.seltavan.example") = -1 And e.uRL.ToString.IndexOf("valuecommerce") = -1 Then
            If e.uRL.ToString.StartsWith(URL_PORTAL) Then
                UrlBox.Text = URL_PORTAL
            Else
                UrlBox.Text = AxWebBrowser1.LocationURL
            End If
        End If

        Try
            ' While no bid is scheduled or being filled, browsing to any auction page adopts its
            ' ID and sets "Reload", so this same event continues into the scrape branch below. For
            ' example, ".../jp/auction/x123456" gives AucId "x123456".
            If Not Yoyaku And Not FlagCode = "DataInput" Then
                ' The "入札完了" status is kept after a bid instead of being cleared by the next page
                ' load.
                If StatusBarPanel2.Text <> " 入札完了" Then StatusBarPanel2.Text = ""
                If AxWebBrowser1.LocationURL Like "http://page*.auctions.yahoo.co.jp/jp/auction/*" Then
                    AucId.Text = Regex.Match(AxWebBrowser1.LocationURL, "auction/(?<AID>[0-9a-z]\d+)", RegexOptions.IgnoreCase).Groups("AID").Value
                    FlagCode = "Reload"
                End If
            End If
        Catch Exp As Exception
            MessageBox.Show(Exp.ToString)
        End Try

        If FlagCode = "Reload" Then
            ' FlagCode is cleared first, so a later frame or page completion cannot scrape the
            ' item again.
            FlagCode = ""
            Dim DocBody As String
            DocBody = AxWebBrowser1.Document.Body.InnerHTML
            ' On one of the site's error pages, the item fields are cleared and the countdown is
            ' stopped. A scheduled bid is cancelled with code 2, which shows no message of its own
            ' beyond the one shown here.
            If _
                DocBody Like "*オークションにアクセスできませんでした。*" Or _
                DocBody Like "*このサーバーで操作できません。URLを確認してください。*" Or _
                DocBody Like "*指定したオークションIDは無効です。*" Or _
                DocBody Like "*指定されたドキュメントは存在しません。*" Then
                Me.Text = "札オークション" + VERSION
                AucPrice.Text = ""
                AucTime.Text = ""
                AucQuan = ""
                AucExt.Text = ""
                Timer1.Enabled = False
                MessageBox.Show("指定されたオークションID（" & AucId.Text & "）は無効です。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
                If Yoyaku = True Then
                    Cancel(2)
                End If
            Else
                Try
                    Dim ItemData As Match
                    ' The current price is tried first, then the buy-it-now price. If neither
                    ' matches, the failed Match gives an empty group value, so AucPrice becomes
                    ' "".
                    ItemData = Regex.Match(DocBody, ">現在価格.+?dd.+?>(?<PRICE>[0-9,]+?円)", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
                    If ItemData.Success Then
                        AucPrice.Text = ItemData.Groups("PRICE").Value
                    Else
                        ItemData = Regex.Match(DocBody, ">即決価格.+?dd.+?>(?<PRICE>[0-9,]+?円)", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
                        If Not ItemData.Success Then
                            MessageBox.Show("価格を取得できませんでした。")
                        End If
                        AucPrice.Text = ItemData.Groups("PRICE").Value
                    End If
                    ' Quantity, end time and auto-extension are each scraped separately. A failure
                    ' only shows a message, and the field is set to "". An empty AucQuan makes the
                    ' numeric comparison further down throw, which lands in the Catch.
                    ItemData = Regex.Match(DocBody, ">個数\s*<.+?：</span>(?<QUANTITY>\d+)", RegexOptions.IgnoreCase Or RegexOptions.Multiline Or RegexOptions.Singleline)
                    If Not ItemData.Success Then
                        MessageBox.Show("個数を取得できませんでした。")
                    End If
                    AucQuan = ItemData.Groups("QUANTITY").Value
                    ItemData = Regex.Match(DocBody, ">終了日時\s*<.+?：</span>(?<ENDTIME>.+?)\s*<", RegexOptions.IgnoreCase Or RegexOptions.Multiline Or RegexOptions.Singleline)
                    If Not ItemData.Success Then
                        MessageBox.Show("終了時刻を取得できませんでした")
                    End If
                    ' Spaces are removed from the scraped end-time text before it is shown.
                    AucTime.Text = ItemData.Groups("ENDTIME").Value.Replace(" ", "")
                    ItemData = Regex.Match(DocBody, ">自動延長\s*<.+?：</span>(?<AUTOEXT>あり|なし)", RegexOptions.IgnoreCase Or RegexOptions.Multiline Or RegexOptions.Singleline)
                    If Not ItemData.Success Then
                        MessageBox.Show("自動延長の設定を取得できませんでした")
                    End If
                    ' AucExt is "あり" or "なし". Button6 reads it to warn about automatic extension.
                    AucExt.Text = ItemData.Groups("AUTOEXT").Value

                    ' The pattern uses \d*, so a plain "page.auctions" host still matches and
                    ' gives an empty ServerNo.
                    ItemData = Regex.Match(AxWebBrowser1.LocationURL, "page(?<SERVER_ID>\d*)\.auctions", RegexOptions.IgnoreCase)
                    If Not ItemData.Success Then
                        MessageBox.Show("")
                    End If
                    ServerNo = ItemData.Groups("SERVER_ID").Value

                    ' In browser mode, the time is read later in AxWebBrowser2_DocumentComplete.
                    ' In socket mode it is fetched synchronously here.
                    If GetTime = "Browser" Then
                        AxWebBrowser2.Navigate("http://page" & ServerNo & ".auctions.yahoo.co.jp/now?aID=" & AucId.Text)
                    Else
                        LastSec = LoadTime(AucId.Text)
                        ' Example: LastSec 90061 splits into 1 day, 1 hour, 1 minute and 1 second,
                        ' shown as "(1日+1:1:1)". Parts are not zero-padded, so 3725 shows as
                        ' "(1:2:5)".
                        LastTimes(0) = LastSec \ 86400
                        LastTimes(1) = (LastSec Mod 86400) \ 3600
                        LastTimes(2) = ((LastSec Mod 86400) Mod 3600) \ 60
                        LastTimes(3) = ((LastSec Mod 86400) Mod 3600) Mod 60
                        ' A value of zero or less means the auction has ended. A pending scheduled
                        ' bid is cancelled with code 1.
                        If LastSec > 0 Then
                            Times.Text = LastSec.ToString & "秒"
                            If LastTimes(0) = 0 Then
                                Times2.Text = "(" & LastTimes(1).ToString & ":" & LastTimes(2).ToString & ":" & LastTimes(3).ToString & ")"
                            Else
                                Times2.Text = "(" & LastTimes(0).ToString & "日+" & LastTimes(1).ToString & ":" & LastTimes(2).ToString & ":" & LastTimes(3).ToString & ")"
                            End If
                            Timer1.Enabled = True
                        Else
                            Times.Text = "終了"
                            Times2.Text = ""
                            Timer1.Enabled = False
                            If Yoyaku = True Then Cancel(1)
                        End If
                    End If

                    ' The quantity list is rebuilt only when no bid is scheduled. This keeps the
                    ' chosen quantity through the reload Timer1 triggers 80 seconds before the
                    ' bid. For example, AucQuan "3" gives the items 1, 2 and 3, with the first
                    ' selected.
                    If Yoyaku = False Then
                        If AucQuan <> 1 Then
                            Quanchk.Visible = True
                            Quan.Enabled = True
                            Quan.Items.Clear()
                            For i As Integer = 1 To CInt(AucQuan)
                                Quan.Items.Add(i.ToString)
                            Next
                            Quan.SelectedIndex = 0
                        Else
                            Quanchk.Visible = False
                            Quan.Enabled = True
                            Quan.Items.Clear()
                            Quan.Items.Add("1")
                            Quan.SelectedIndex = 0
                        End If
                        StatusBarPanel2.Text = " 商品情報の取得完了"
                    End If
                Catch Exc As Exception
                    MessageBox.Show(Exc.ToString)
                End Try
            End If
            StatusBarPanel1.Text = ""

        ElseIf FlagCode = "DataInput" Then
            ' Pages over https are skipped, and the state stays "DataInput" until an http page
            ' completes.
            If e.uRL Like "https://*" Then Exit Sub
            ' SelectedIndex is -1 when nothing is selected, which would give 0, so it falls back
            ' to 1.
            HopeQuan = Quan.SelectedIndex + 1
            If HopeQuan = 0 Then HopeQuan = 1
            ' A leading "+" makes the bid relative to the current price. For example, AucPrice
            ' "1,200円" and MaxMoney "+500" give Val("1200円") + 500 = 1700. The box is overwritten
            ' with "1700", so a later pass no longer sees the "+".
            If Mid(MaxMoney.Text, 1, 1) = "+" Then
                MaxMoney.Text = Val(Replace(AucPrice.Text, ",", "")) + Val(MaxMoney.Text)
            End If

            Dim Fm
            ' The bid form is taken as forms(1) when its action points to bid_preview. Otherwise,
            ' or if reading the action throws, forms(2) is used.
            Fm = AxWebBrowser1.Document.forms(1)
            Try
                If Not Fm.action Like "*auctions.yahoo.co.jp/jp/show/bid_preview*" Then
                    Fm = AxWebBrowser1.Document.forms(2)
                End If
            Catch bex As Exception
                Fm = AxWebBrowser1.Document.forms(2)
            End Try

            ' "Bidding" is set before submit, so the page returned by the submission goes to the
            ' Bidding branch.
            FlagCode = "Bidding"
            ' A single-item auction only fills Bid and ignores errors. A multi-item auction also
            ' sets Quantity, and it ticks the second Partial option when Quanchk is checked and
            ' more than one item is wanted.
            If AucQuan = 1 Then
                Try
                    Fm.Bid.value = MaxMoney.Text
                Catch
                End Try
            Else
                Fm.Bid.value = MaxMoney.Text
                Fm.Quantity.value = HopeQuan
                Try
                    If Quanchk.Checked = True And HopeQuan > 1 Then Fm.Partial(1).checked = True
                Catch
                End Try
            End If
            Fm.submit()
            StatusBarPanel1.Text = "入札準備完了"
            Fm = Nothing

        ElseIf FlagCode = "Bidding" Then
            ' If the submission leads to the login page, the stored password is filled in and
            ' submitted. The state goes back to "DataInput" so the form is filled again when the
            ' auction page returns. The 1.5-second Sleep blocks the UI thread before the form is
            ' touched.
            If e.uRL Like "*/login.yahoo.co.jp/*" Then
                FlagCode = "DataInput"
                Try
                    System.Threading.Thread.Sleep(1500)
                    AxWebBrowser1.Document.forms(0).passwd.value = Passwd.Text
                    AxWebBrowser1.Document.forms(0).submit()
                Catch bErr As Exception
                    MessageBox.Show("パスワード確認時にエラーが発生しました。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    GoTo ExitThis
                End Try
            ElseIf e.uRL Like "https://sbid.auctions.yahoo.co.jp/*" Then
                Exit Sub
            Else
' Any other page, normally the bid preview, ends the sequence. For an immediate bid (Yoyaku
' False), the preview's forms(0) is submitted at once and the UI is reset. For a scheduled bid,
' the preview stays open for Timer1 to submit when Zan reaches 0. A failed password fill jumps
' here through the GoTo.
ExitThis:
                FlagCode = ""
                If Not Yoyaku Then
                    AxWebBrowser1.Document.forms(0).submit()
                    BidEnd()
                End If
            End If

        ElseIf FlagCode = "ReLogin" Then
            ' "ReLogin" runs after URL_LOGIN has loaded. It waits one second, then opens the login
            ' form with "ReLogin2" set.
            System.Threading.Thread.Sleep(1000)
            FlagCode = "ReLogin2"
            AxWebBrowser1.Navigate("https://login.yahoo.co.jp/config/login?.src=auc&.pd=&.v=4&.done=http%3A//auctions.yahoo.co.jp/")
            Exit Sub

        ElseIf FlagCode = "ReLogin2" Then
            ' On the character-verification page, FlagCode stays "ReLogin2" so the page that
            ' follows the user's input is handled here again.
            If AxWebBrowser1.Document.title().ToString.IndexOf("文字認証を行います") <> -1 Then
                MessageBox.Show("文字認証を行ってください。", "ログインエラー", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            Else
                FlagCode = ""
                StatusBarPanel1.Text = ""
            End If
            Try
                System.Threading.Thread.Sleep(1500)
                ' FlagCode was cleared above, so the page returned by this login submit is not
                ' processed further.
                AxWebBrowser1.Document.forms(0).username.value = UserId.Text
                AxWebBrowser1.Document.forms(0).passwd.value = Passwd.Text
                AxWebBrowser1.Document.forms(0).submit()
            Catch LErr As Exception
                MessageBox.Show("ログイン中にエラーが発生しました。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try

        ElseIf FlagCode = "BidFinish" Then
            ' "BidFinish" is set by Timer1 just before it submits the preview page. Its completion
            ' only reports success.
            FlagCode = ""
            MessageBox.Show("入札を実行しました。", "入札報告", MessageBoxButtons.OK, MessageBoxIcon.Information)

        ElseIf FlagCode = "LoginCheck" Then
            FlagCode = ""
            Dim DocBody As String
            DocBody = AxWebBrowser1.Document.body.innerHTML
            Dim LoginId As String
            Try
                ' The name in the greeting is compared with UserId. No match gives an empty name,
                ' so the check also fails then and Login() runs. The Catch covers failures while
                ' reading the page.
                LoginId = Regex.Match(DocBody, "<B>こんにちは、\s*(?<YID>.+?)\s*さん</B>", RegexOptions.IgnoreCase).Groups("YID").Value
                If LoginId <> UserId.Text Then
                    StatusBarPanel1.Text = "ログインID切替中"
                    Login()
                    Exit Sub
                Else
                    StatusBarPanel1.Text = "ログインID確認完了"
                End If
            Catch
                StatusBarPanel1.Text = "ログインID切替中"
                Login()
                Exit Sub
            End Try

        End If
    End Sub

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        ' The inputs are locked before validation. Each failed check calls Cancel(2), which
        ' unlocks them again and adds no message, so every check shows its own.
        Yoyaku = True
        Warning.Visible = True
        Button7.Enabled = True
        AucId.Enabled = False
        UserId.Enabled = False
        Passwd.Enabled = False
        MaxMoney.Enabled = False
        BeforeTime.Enabled = False
        Quan.Enabled = False
        Quanchk.Enabled = False
        Button3.Enabled = False
        Button6.Enabled = False

        If UserId.Text = "" Or Passwd.Text = "" Then
            Cancel(2)
            MessageBox.Show("ユーザーIDまたはパスワードが入力されていません。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If
        If AucId.Text = "" Then
            Cancel(2)
            MessageBox.Show("オークションIDが入力されていません。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If
        If MaxMoney.Text = "" Then
            Cancel(2)
            MessageBox.Show("入札金額が入力されていません。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If
        If BeforeTime.Text = "" Then
            Cancel(2)
            MessageBox.Show("入札時刻が入力されていません。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If
        ' Times reads "終了" when the last scrape found the auction ended.
        If Times.Text = "終了" Then
            Cancel(1)
            Exit Sub
        End If
        Try
            Dim NewBeforeTime As Integer
            NewBeforeTime = Int32.Parse(BeforeTime.Text)
            If NewBeforeTime < 0 Then
                Cancel(2)
                MessageBox.Show("入札時刻には0以上の数値を入力して下さい。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If
        Catch Exp As Exception
            Cancel(2)
            MessageBox.Show("入札時刻には半角の数値を入力して下さい。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End Try
        Try
            Dim NewMaxMoney As Integer
            ' The "+" and commas are stripped only for this check. MaxMoney.Text keeps the "+", so
            ' the DataInput branch can add the current price later.
            NewMaxMoney = Int32.Parse(MaxMoney.Text.Replace("+", "").Replace(",", ""))
            If NewMaxMoney <= 0 Then
                Cancel(2)
                MessageBox.Show("入札金額には0より大きい数値を入力して下さい。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If
        Catch Exp As Exception
            Cancel(2)
            MessageBox.Show("入札金額には半角の数値を入力して下さい。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End Try
        ' With auto-extension on and a bid time of 300 seconds or less, the user must confirm, and
        ' "No" cancels the schedule.
        If AucExt.Text = "あり" And Int32.Parse(BeforeTime.Text) <= 300 Then
            If MessageBox.Show("このオークションは自動延長が有効になっているため、残り時間が300秒を切った後に入札すると自動的に延長されます。　　" & ControlChars.Lf & ControlChars.Cr & "それでもよろしいですか？", "自動延長の確認", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
                Cancel(2)
            Else
                StatusBarPanel2.Text = " 入札予約中"
                ' Reloading with Yoyaku True refreshes the price and time and starts Timer1. The
                ' quantity list is left untouched.
                FlagCode = "Reload"
                AxWebBrowser1.Navigate("http://page.auctions.yahoo.co.jp/jp/auction/" & AucId.Text)
            End If
        Else
            StatusBarPanel2.Text = " 入札予約中"
            FlagCode = "Reload"
            AxWebBrowser1.Navigate("http://page.auctions.yahoo.co.jp/jp/auction/" & AucId.Text)
        End If
    End Sub

    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        Cancel(0)
    End Sub

    ''' <summary>
    ''' Cancel shows a message for ErrCode 0 (user cancel), 1 (auction ended) or 3 (bid time
    ''' passed), and stays silent for any other code. It unlocks the inputs but leaves Timer1
    ''' running, so the countdown display continues without bidding.
    ''' </summary>
    Function Cancel(ByVal ErrCode As Integer)
        Me.BrowserWrapper.ScriptOn()
        Yoyaku = False
        Me.Visible = True
        Warning.Visible = False
        StatusBarPanel1.Text = ""
        StatusBarPanel2.Text = ""
        If ErrCode = 0 Then
            MessageBox.Show("入札予約をキャンセルしました。", "キャンセル", MessageBoxButtons.OK, MessageBoxIcon.Information)
        ElseIf ErrCode = 1 Then
            MessageBox.Show("オークションが終了しているため、入札できません。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Information)
        ElseIf ErrCode = 3 Then
            MessageBox.Show("残り時間が入札時刻を過ぎています。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
        Button7.Enabled = False
        AucId.Enabled = True
        UserId.Enabled = True
        Passwd.Enabled = True
        MaxMoney.Enabled = True
        BeforeTime.Enabled = True
        Quan.Enabled = True
        ' Quanchk is enabled only when more than one quantity is offered.
        If Quan.Items.Count > 1 Then
            Quanchk.Enabled = True
        Else
            Quanchk.Enabled = False
        End If
        Button3.Enabled = True
        Button6.Enabled = True
    End Function

    ''' <summary>
    ''' BidStart turns scripts off through BrowserWrapper and sets "DataInput". It then reloads the
    ''' item on the same server so DocumentComplete fills and submits the bid form.
    ''' </summary>
    Function BidStart()
        Me.BrowserWrapper.ScriptOff()
        FlagCode = "DataInput"
        AxWebBrowser1.Navigate("http://page" & ServerNo & ".auctions.yahoo.co.jp/jp/auction/" & AucId.Text)
    End Function

    ''' <summary>
    ''' BidEnd closes a bid. It stops the countdown, hides the tray icon, unlocks the inputs and
    ''' shows "入札完了" in place of the remaining time.
    ''' </summary>
    Function BidEnd()
        Me.BrowserWrapper.ScriptOn()
        Timer1.Enabled = False
        Yoyaku = False
        Me.Visible = True
        Warning.Visible = False
        NotifyIcon1.Visible = False
        StatusBarPanel1.Text = ""
        StatusBarPanel2.Text = " 入札完了"

        Button7.Enabled = False
        AucId.Enabled = True
        UserId.Enabled = True
        Passwd.Enabled = True
        MaxMoney.Enabled = True
        BeforeTime.Enabled = True
        Quan.Enabled = True
        If Quan.Items.Count > 1 Then
            Quanchk.Enabled = True
        Else
            Quanchk.Enabled = False
        End If
        Button3.Enabled = True
        Button6.Enabled = True
        Times.Text = "入札完了"
        Times2.Text = ""
    End Function

    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
        ' The immediate bid uses the same fill-and-submit path as a scheduled one. Yoyaku is
        ' False, so the Bidding branch submits the preview at once instead of waiting for Timer1.
        If AucId.Text = "" Then
            MessageBox.Show("オークションIDが入力されていません。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Cancel(2)
            Exit Sub
        End If
        If MaxMoney.Text = "" Then
            MessageBox.Show("入札額が入力されていません。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Cancel(2)
            Exit Sub
        End If
        If UserId.Text = "" Or Passwd.Text = "" Then
            MessageBox.Show("ユーザーIDまたはパスワードが入力されていません。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Cancel(2)
            Exit Sub
        End If
        If Times.Text = "終了" Then
            Cancel(1)
            Exit Sub
        End If
        If MessageBox.Show("[入札先] " & AucId.Text & ControlChars.CrLf & "[入札金額] " & MaxMoney.Text & "円" & ControlChars.CrLf & ControlChars.CrLf & "この条件で「今すぐ入札」を行ってもよろしいですか？", "確認", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
            Yoyaku = False
            StatusBarPanel2.Text = " 入札実行中"
            BidStart()
        End If
    End Sub

    Private Sub Form1_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' While a bid is scheduled, closing hides the form to the tray and cancels the close. In
        ' that case the Closed handler, and the settings save in it, do not run.
        If Yoyaku = True Then
            MessageBox.Show("入札予約中のためタスクトレイ（デスクトップの右下）に常駐します。" & ControlChars.CrLf & "メイン画面を表示したい時はタスクトレイのアイコンをダブルクリックしてください。　　　" & ControlChars.CrLf & "（パソコンを切ってしまうと入札できません。）", "", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Me.Visible = False
            NotifyIcon1.Visible = True
            e.Cancel = True
        Else
            e.Cancel = False
        End If
    End Sub

    Private Sub TaskTray_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles NotifyIcon1.DoubleClick
        Me.Visible = True
        NotifyIcon1.Visible = False
    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' Each tick takes one second off LastSec, whether or not a bid is scheduled.
        LastSec -= 1
        If Yoyaku Then
            Dim Zan As Integer
            ' Zan is the number of seconds until the bid moment. For example, LastSec 400 and
            ' BeforeTime 10 give Zan 390. The exact checks below act once each: at 120 the login
            ' is verified, at 80 the item is reloaded, at 30 the form is filled, and at 0 the
            ' preview is submitted.
            Zan = LastSec - Int32.Parse(BeforeTime.Text)
            StatusBarPanel2.Text = " 入札まであと " & Zan.ToString & "秒"

            If Zan = 120 Then
                Me.BrowserWrapper.ScriptOn()
                StatusBarPanel1.Text = "ログインID確認中（入札120秒前）"
                FlagCode = "LoginCheck"
                AxWebBrowser1.Navigate("http://auctions.yahoo.co.jp/jp/0-all.html")
            ElseIf Zan = 80 Then
                StatusBarPanel1.Text = "商品情報更新中（入札80秒前）"
                FlagCode = "Reload"
                AxWebBrowser1.Navigate("http://page" & ServerNo & ".auctions.yahoo.co.jp/jp/auction/" & AucId.Text)

            ElseIf Zan = 30 Then
                StatusBarPanel1.Text = "入札準備中（入札30秒前）"
                BidStart()

            ElseIf Zan = 0 Then
                StatusBarPanel1.Text = ""
                ' At Zan 0 the preview is submitted only if the browser is on a bid_preview page.
                ' Otherwise an error is shown and the schedule stays active.
                If AxWebBrowser1.LocationURL Like "http://page*.auctions.yahoo.co.jp/jp/show/bid_preview*" Then
                    FlagCode = "BidFinish"
                    AxWebBrowser1.Document.forms(0).submit()
                    BidEnd()
                    Exit Sub
                Else
                    Me.BrowserWrapper.ScriptOn()
                    MessageBox.Show("入札準備が出来ていません。" & vbCrLf & "現在開いているページ：" & AxWebBrowser1.LocationURL, "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Sub
                End If
            ElseIf Zan < -5 Then
                Cancel(3)
            End If
        End If

        ' When LastSec reaches a multiple of 300, the time is read again from the server. On other
        ' ticks only the display is recomputed from the decremented value.
        If LastSec Mod 300 = 0 Then
            If GetTime = "Browser" Then
                AxWebBrowser2.Navigate("http://page" & ServerNo & ".auctions.yahoo.co.jp/now?aID=" & AucId.Text)
            Else
                LastSec = LoadTime(AucId.Text)
                ' While hidden in the tray, the icon's tooltip shows the seconds left until the
                ' bid.
                If NotifyIcon1.Visible Then NotifyIcon1.Text = "入札まであと " & (LastSec - Int32.Parse(BeforeTime.Text)).ToString & "秒"
                Times.Text = LastSec.ToString & "秒"
                LastTimes(0) = LastSec \ 86400
                LastTimes(1) = (LastSec Mod 86400) \ 3600
                LastTimes(2) = ((LastSec Mod 86400) Mod 3600) \ 60
                LastTimes(3) = ((LastSec Mod 86400) Mod 3600) Mod 60
                If LastTimes(0) = 0 Then
                    Times2.Text = "(" & LastTimes(1).ToString & ":" & LastTimes(2).ToString & ":" & LastTimes(3).ToString & ")"
                Else
                    Times2.Text = "(" & LastTimes(0).ToString & "日+" & LastTimes(1).ToString & ":" & LastTimes(2).ToString & ":" & LastTimes(3).ToString & ")"
                End If
            End If
        Else
            If NotifyIcon1.Visible Then NotifyIcon1.Text = "入札まであと " & (LastSec - Int32.Parse(BeforeTime.Text)).ToString & "秒"
            Times.Text = LastSec.ToString & "秒"
            LastTimes(0) = LastSec \ 86400
            LastTimes(1) = (LastSec Mod 86400) \ 3600
            LastTimes(2) = ((LastSec Mod 86400) Mod 3600) \ 60
            LastTimes(3) = ((LastSec Mod 86400) Mod 3600) Mod 60
            If LastTimes(0) = 0 Then
                Times2.Text = "(" & LastTimes(1).ToString & ":" & LastTimes(2).ToString & ":" & LastTimes(3).ToString & ")"
            Else
                Times2.Text = "(" & LastTimes(0).ToString & "日+" & LastTimes(1).ToString & ":" & LastTimes(2).ToString & ":" & LastTimes(3).ToString & ")"
            End If
        End If
    End Sub

    ''' <summary>
    ''' LoadTime sends a GET to the "/now?aID=" URL with a 10-second timeout and returns the body
    ''' text, which callers assign to the Integer LastSec. If the request fails, it writes
    ''' gettime.ini, starts a new ShunAuc.exe and closes this form, so the next start uses browser
    ''' mode.
    ''' </summary>
    Function LoadTime(ByVal AuctionId As String)
        Dim reader As IO.StreamReader
        Try
            Dim webReq As System.Net.WebRequest
            webReq = System.Net.WebRequest.Create("http://page" & ServerNo & ".auctions.yahoo.co.jp/now?aID=" & AuctionId)
            webReq.Timeout = 10000
            Dim webRes As System.Net.WebResponse
            webRes = webReq.GetResponse()
            Dim stream As System.IO.Stream
            stream = webRes.GetResponseStream()
            reader = New System.IO.StreamReader(stream)
            LoadTime = reader.ReadToEnd
            reader.Close()
        Catch Exp As Exception
            MessageBox.Show("オークションの残り時間が取得できなかったため、取得方法をブラウザ方式に変更します。" & vbCrLf & "ソケット方式に戻したい時は、gettime.iniを削除して下さい。" & Exp.ToString, "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)

            Dim FNum As Integer
            Try
                ' FreeFile supplies an unused file number for the legacy file functions. If
                ' opening or printing fails, the form closes without starting a new process.
                FNum = FreeFile()
                FileOpen(FNum, "./gettime.ini", OpenMode.Output)
                Print(FNum, "オークションの残り時間をブラウザ方式で取得します。")
            Catch
                FileClose(FNum)
                Me.Close()
                Exit Function
            Finally
                FileClose(FNum)
            End Try

            Process.Start(Application.StartupPath & "\ShunAuc.exe")
            Me.Close()
        End Try
    End Function

    Private Sub AxWebBrowser2_DocumentComplete(ByVal sender As Object, ByVal e As AxSHDocVw.DWebBrowserEvents2_DocumentCompleteEvent) Handles AxWebBrowser2.DocumentComplete
        If e.uRL.ToString.IndexOf("seltavan") <> -1 Or _
            e.uRL.ToString.IndexOf("valuecommerce") <> -1 Then
            Return
        End If

        Try
            ' The page body should be only the remaining seconds. If parsing fails, the previous
            ' LastSec is kept and "残り時間取得エラー1" is shown.
            LastSec = Int32.Parse(AxWebBrowser2.Document.body.innertext)
        Catch A As Exception
            StatusBarPanel1.Text = "残り時間取得エラー1"
        End Try
        ' A reading equal to the one from two reads earlier is treated as a cached page. For
        ' example, readings 3000 and then 2700 leave CacheTime2 3000, so a third reading of 3000
        ' shows the browser-settings message, opens the Internet Options panel and exits.
        If CacheTime2 = LastSec Then
            Timer1.Enabled = False
            StatusBarPanel1.Text = "残り時間取得エラー2"
            MessageBox.Show("現在のブラウザの設定ではオークションの残り時間を正確に取得することが出来ません。" + vbCrLf + "インターネットオプションの設定を変更してください。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Try
                Process.Start("http://www.seltavan.example/prog/shun/manual/index.html#option")
                Shell("CONTROL.EXE Inetcpl.cpl", AppWinStyle.NormalFocus)
            Catch A As Exception
                'エラーなんか知らね
            End Try
            Application.Exit()
        Else
            CacheTime2 = CacheTime
            CacheTime = LastSec
        End If
        ' This mirrors the socket-mode display. A positive value restarts the countdown, and zero
        ' or less marks the auction ended and cancels a scheduled bid with code 1.
        If LastSec > 0 Then
            Times.Text = LastSec.ToString & "秒"
            LastTimes(0) = LastSec \ 86400
            LastTimes(1) = (LastSec Mod 86400) \ 3600
            LastTimes(2) = ((LastSec Mod 86400) Mod 3600) \ 60
            LastTimes(3) = ((LastSec Mod 86400) Mod 3600) Mod 60
            If LastTimes(0) = 0 Then
                Times2.Text = "(" & LastTimes(1).ToString & ":" & LastTimes(2).ToString & ":" & LastTimes(3).ToString & ")"
            Else
                Times2.Text = "(" & LastTimes(0).ToString & "日+" & LastTimes(1).ToString & ":" & LastTimes(2).ToString & ":" & LastTimes(3).ToString & ")"
            End If
            Timer1.Enabled = True
        Else
            Times.Text = "終了"
            Times2.Text = ""
            Timer1.Enabled = False
            If Yoyaku = True Then Cancel(1)
        End If
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ' A Watch form is created again when none exists or the previous one was closed and
        ' disposed.
        If frm2 Is Nothing Then
            frm2 = New Watch()
        ElseIf frm2.IsDisposed Then
            frm2 = New Watch()
        End If
        frm2.Show()
    End Sub

    Private Sub frmClose() Handles frm2.MClose
        ' When Watch raises MClose, the second column of its first selected row becomes the
        ' auction ID, which is then loaded with "Reload".
        AucId.Text = frm2.ListView1.Items(frm2.ListView1.SelectedItems(0).Index).SubItems(1).Text
        If AucId.Text = "" Then
            MessageBox.Show("オークションIDが入力されていません。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If
        FlagCode = "Reload"
        AxWebBrowser1.Navigate("http://page.auctions.yahoo.co.jp/jp/auction/" & AucId.Text)
    End Sub

    Private Sub Button10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button10.Click
        ' Manual navigation clears FlagCode, so pages the user opens are neither scraped nor
        ' filled.
        FlagCode = ""
        AxWebBrowser1.Navigate2(UrlBox.Text)
    End Sub

    Private Sub UrlBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles UrlBox.KeyDown
        If e.KeyValue = Keys.Enter Then
            FlagCode = ""
            AxWebBrowser1.Navigate2(UrlBox.Text)
        End If
    End Sub

    Private Sub BackButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BackButton.Click
        FlagCode = ""
        AxWebBrowser1.GoBack()
    End Sub

    Private Sub NextButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles NextButton.Click
        FlagCode = ""
        AxWebBrowser1.GoForward()
    End Sub

    Private Sub AxWebBrowser1_CommandStateChange(ByVal sender As Object, ByVal e As AxSHDocVw.DWebBrowserEvents2_CommandStateChangeEvent) Handles AxWebBrowser1.CommandStateChange
        ' For the SHDocVw command IDs, 2 is back and 1 is forward. The Back and Next buttons
        ' follow the browser's history state.
        If e.command = 2 Then
            BackButton.Enabled = e.enable
        ElseIf e.command = 1 Then
            NextButton.Enabled = e.enable
        End If
    End Sub

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The working directory is set to the program folder so the relative ./setting.ini,
        ' ./gettime.ini and ./IEMenu.htm paths resolve there.
        Environment.CurrentDirectory = Application.StartupPath
        Me.BrowserWrapper = New BrowserWrapper(Me.AxWebBrowser1)
        Dim i As Integer, j As Integer, FNum As Integer
        Dim setstr() As String

        Me.Text = "札オークション" + VERSION

        Try
            If System.IO.File.Exists("./gettime.ini") = True Then
                GetTime = "Browser"
            End If
            If System.IO.File.Exists("./setting.ini") = True Then
                ' The file holds up to 11 lines, in the order Form1_UnLoad writes them. A longer
                ' file overflows the array and lands in the Catch. Each value is the text after
                ' the first "=", so "[UserID]=abc" gives InStr 9 and Mid from 10, which is "abc".
                setstr = New String(10) {}
                i = 0
                FNum = FreeFile()
                FileOpen(FNum, "./setting.ini", OpenMode.Input)
                Do Until EOF(FNum)
                    setstr(i) = LineInput(FNum)
                    i += 1
                Loop
                FileClose(FNum)
                FNum = 0

                j = InStr(setstr(0), "=")
                UserId.Text = Mid(setstr(0), j + 1)
                j = InStr(setstr(1), "=")
                Passwd.Text = Mid(setstr(1), j + 1)
                j = InStr(setstr(2), "=")
                AucId.Text = Mid(setstr(2), j + 1)
                j = InStr(setstr(3), "=")
                MaxMoney.Text = Mid(setstr(3), j + 1)
                j = InStr(setstr(4), "=")
                BeforeTime.Text = Mid(setstr(4), j + 1)
                j = InStr(setstr(5), "=")
                Quanchk.Checked = CType(Mid(setstr(5), j + 1), Boolean)

                j = InStr(setstr(6), "=")
                Me.Width = CInt(Mid(setstr(6), j + 1))
                j = InStr(setstr(7), "=")
                Me.Height = CInt(Mid(setstr(7), j + 1))
                ' The window position is restored only when a ninth line exists. A missing line is
                ' Nothing, which VB compares as equal to "".
                If setstr(8) <> "" Then
                    j = InStr(setstr(8), "=")
                    Me.Left = CInt(Mid(setstr(8), j + 1))
                    j = InStr(setstr(9), "=")
                    Me.Top = CInt(Mid(setstr(9), j + 1))
                End If

                ' The password is decrypted with the three keys in the reverse order of the
                ' encryption in Form1_UnLoad.
                Passwd.Text = DecryptString(Passwd.Text, "Antlers")
                Passwd.Text = DecryptString(Passwd.Text, "Kashima")
                Passwd.Text = DecryptString(Passwd.Text, "KIRIN")
                setstr = Nothing
                j = 0

                i = 0
                Dim Args As String() = Environment.GetCommandLineArgs()
                ' An "install" argument offers the menu extension and opens the portal. Any other
                ' argument, such as the URL passed by IEMenu.htm, is opened directly. Without an
                ' argument, the portal is opened with the saved auction ID.
                If Args.Length > 1 AndAlso Args(1) = "install" Then
                    If MessageBox.Show("IEの右クリックメニューに、瞬札オークションへのリンクを追加しますか？", _
                            "右クリックメニューの追加", _
                            MessageBoxButtons.YesNo, _
                            MessageBoxIcon.Question, _
                            MessageBoxDefaultButton.Button1) = DialogResult.Yes Then
                        makeIEMenuExt()
                    End If
                    AxWebBrowser1.Navigate("http://www.seltavan.example/software/shunsatsu/portal/?version=" & VERSION & "&install")
                ElseIf Args.Length > 1 AndAlso Args(1) <> "" Then
                    AxWebBrowser1.Navigate(Args(1))
                ElseIf AucId.Text <> "" Then
                    AxWebBrowser1.Navigate("http://www.seltavan.example/software/shunsatsu/portal/?version=" & VERSION & "&aid=" & AucId.Text)
                Else
                    AxWebBrowser1.Navigate("http://www.seltavan.example/software/shunsatsu/portal/?version=" & VERSION & "&install")
                End If
            Else
                ' Without setting.ini, the menu extension is offered before the portal opens.
                If MessageBox.Show("IEの右クリックメニューに、瞬札オークションへのリンクを追加しますか？", _
                        "右クリックメニューの追加", _
                        MessageBoxButtons.YesNo, _
                        MessageBoxIcon.Question, _
                        MessageBoxDefaultButton.Button1) = DialogResult.Yes Then
                    makeIEMenuExt()
                End If
                AxWebBrowser1.Navigate("http://www.seltavan.example/software/shunsatsu/portal/?version=" & VERSION & "&install")
            End If
        Catch Exp As Exception
            ' Any failure while loading settings offers to delete the file and restart, and End
            ' then terminates this instance.
            If MessageBox.Show("設定ファイル(setting.ini)の読み込みに失敗しました。" + vbCrLf + "設定ファイルを削除して再起動しますか？", "エラー", MessageBoxButtons.YesNo, MessageBoxIcon.Error) = DialogResult.Yes Then
                System.IO.File.Delete("./setting.ini")
                System.Diagnostics.Process.Start("./ShunAuc.exe")
            End If
            End
        End Try
    End Sub


    ''' <summary>
    ''' makeIEMenuExt writes IEMenu.htm, whose script takes the link under the cursor if it starts
    ''' with http, or else the page URL. It launches ShunAuc.exe with that URL quoted as the first
    ''' argument, which Form1_Load then navigates to. The page is then registered under Internet
    ''' Explorer's MenuExt key for the current user.
    ''' </summary>
    Private Sub makeIEMenuExt()
        'ページ作成
        Try
            Dim JSfile As New System.IO.StreamWriter("./IEMenu.htm")
            JSfile.WriteLine("<SCRIPT LANGUAGE=""JavaScript"" defer>")
            JSfile.WriteLine("var window = external.menuArguments;")
            JSfile.WriteLine("var document = window.document;")
            JSfile.WriteLine("var active = document.activeElement;")
            JSfile.WriteLine("var location = window.location;")
            JSfile.WriteLine("var url = location.href;")
            JSfile.WriteLine("if (active.tagName==""A"") {")
            JSfile.WriteLine("  if(active.href.match(/^http/)) {")
            JSfile.WriteLine("    url = active.href;")
            JSfile.WriteLine("  }")
            JSfile.WriteLine("}")
            JSfile.WriteLine("</SCRIPT>")
            JSfile.WriteLine("<SCRIPT language=""VBScript"" defer>")
            JSfile.WriteLine("Dim WshShell")
            JSfile.WriteLine("Set WshShell = CreateObject(""WScript.Shell"")")
            JSfile.WriteLine("WshShell.Run Chr(34) & """ & Application.StartupPath & "\ShunAuc.exe"" & Chr(34) & "" "" & Chr(34) & url & Chr(34), 1")
            JSfile.WriteLine("</SCRIPT>")
            JSfile.Close()
        Catch e As Exception
            MessageBox.Show("右クリックメニューへの追加に失敗しました。", "ファイル書き込みエラー")
            Exit Sub
        End Try
        'レジストリ書き込み
        Try
            Dim key As Microsoft.Win32.RegistryKey = _
                Microsoft.Win32.Registry.CurrentUser.CreateSubKey( _
                    "Software\Microsoft\Internet Explorer\MenuExt\瞬札オークションで開く")
            key.SetValue("", Application.StartupPath & "\IEMenu.htm")
            key.SetValue("Contexts", 51)
            key.Close()
        Catch e As Exception
            MessageBox.Show("右クリックメニューへの追加に失敗しました。", "レジストリ書き込みエラー")
            Exit Sub
        End Try
        MessageBox.Show("IEの右クリックメニューへリンクを追加しました。", "登録成功")
    End Sub

    ''' <summary>
    ''' On close, the password is encrypted three times and the settings are written one per line,
    ''' in the fixed order Form1_Load reads back by position.
    ''' </summary>
    Private Sub Form1_UnLoad(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        Dim str As Object, FNum As Integer
        Passwd.Text = EncryptString(Passwd.Text, "KIRIN")
        Passwd.Text = EncryptString(Passwd.Text, "Kashima")
        Passwd.Text = EncryptString(Passwd.Text, "Antlers")

        str = "[UserID]=" & UserId.Text & vbCrLf
        str += "[Password]=" & Passwd.Text & vbCrLf
        str += "[AuctionID]=" & AucId.Text & vbCrLf
        str += "[BidValue]=" & MaxMoney.Text & vbCrLf
        str += "[BidTime]=" & BeforeTime.Text & vbCrLf
        str += "[Chkbox]=" & Quanchk.Checked.ToString & vbCrLf
        str += "[WinSizeX]=" & Me.Width.ToString & vbCrLf
        str += "[WinSizeY]=" & Me.Height.ToString & vbCrLf
        str += "[WinPosX]=" & Me.Left.ToString & vbCrLf
        str += "[WinPosY]=" & Me.Top.ToString

        FNum = FreeFile()
        FileOpen(FNum, "./setting.ini", OpenMode.Output)
        Print(FNum, str)
        FileClose(FNum)
        str = Nothing
        FNum = 0
    End Sub

    ''' <summary>
    ''' EncryptString converts the text to UTF-8 and encrypts it with DES, using a key and an IV
    ''' both derived from the same key string by ResizeBytesArray. It returns the ciphertext as
    ''' Base64.
    ''' </summary>
    Public Shared Function EncryptString( _
ByVal str As String, ByVal key As String) As String
        '文字列をバイト型配列に変換する
        Dim strBytes() As Byte = System.Text.Encoding.UTF8.GetBytes(str)
        Dim encBytes() As Byte

        'DESCryptoServiceProviderオブジェクトの作成
        Dim des As New System.Security.Cryptography.DESCryptoServiceProvider()

        Dim KeyByte() As Byte

        KeyByte = System.Text.Encoding.UTF8.GetBytes(key)
        '共有鍵を設定する
        des.Key = ResizeBytesArray(KeyByte, des.Key.Length)
        '初期化ベクタを設定
        des.IV = ResizeBytesArray(KeyByte, des.IV.Length)

        Dim ms As New System.IO.MemoryStream()
        '暗号化用のCryptoStreamオブジェクトの作成
        Dim encStream As System.Security.Cryptography.ICryptoTransform = _
            des.CreateEncryptor()
        Dim cs As New System.Security.Cryptography.CryptoStream(ms, _
            encStream, System.Security.Cryptography.CryptoStreamMode.Write)

        '書き込む
        cs.Write(strBytes, 0, strBytes.Length)
        ' FlushFinalBlock writes the padded last block, and it must come before ms.ToArray to get
        ' the complete ciphertext.
        cs.FlushFinalBlock()
        '暗号化されたデータを取得
        encBytes = ms.ToArray()

        '閉じる
        cs.Close()
        ms.Close()

        ' 破棄する
        strBytes = Nothing
        des = Nothing
        KeyByte = Nothing
        ms = Nothing
        encStream = Nothing
        cs = Nothing

        '暗号化されたデータを文字列に変換して返す
        Return System.Convert.ToBase64String(encBytes)
    End Function

    ''' <summary>
    ''' DecryptString reverses EncryptString with the same key derivation. Input that is not valid
    ''' Base64, or was encrypted with a different key, throws.
    ''' </summary>
    Public Shared Function DecryptString( _
        ByVal str As String, ByVal key As String) As String
        Dim des As New System.Security.Cryptography.DESCryptoServiceProvider()
        Dim KeyByte() As Byte

        KeyByte = System.Text.Encoding.UTF8.GetBytes(key)

        '共有鍵を設定する
        des.Key = ResizeBytesArray(KeyByte, des.Key.Length)
        '初期化ベクタを設定
        des.IV = ResizeBytesArray(KeyByte, des.IV.Length)

        'Base64で文字列をバイト型配列に戻す
        Dim byteStr As Byte() = System.Convert.FromBase64String(str)

        '復号化する
        Dim ms As New System.IO.MemoryStream(byteStr)
        Dim encStream As System.Security.Cryptography.ICryptoTransform = _
            des.CreateDecryptor()
        Dim cs As New System.Security.Cryptography.CryptoStream(ms, _
            encStream, System.Security.Cryptography.CryptoStreamMode.Read)
        Dim sr As New System.IO.StreamReader(cs, _
            System.Text.Encoding.UTF8)
        Dim result As String = sr.ReadToEnd()

        '閉じる
        sr.Close()
        cs.Close()
        ms.Close()

        ' 破棄する
        byteStr = Nothing
        des = Nothing
        KeyByte = Nothing
        ms = Nothing
        encStream = Nothing
        cs = Nothing
        sr = Nothing

        Return result
    End Function

    ''' <summary>
    ''' ResizeBytesArray builds a byte array of exactly newSize bytes. A shorter input is copied
    ''' from the start, so 5 bytes for size 8 fill slots 0 to 4. A longer input XORs only the bytes
    ''' past newSize into the result, wrapping around, so a 10-byte input for size 8 puts bytes 8
    ''' and 9 into slots 0 and 1.
    ''' </summary>
    Private Shared Function ResizeBytesArray(ByVal bytes As Byte(), ByVal newSize As Integer) As Byte()
        Dim newBytes(newSize - 1) As Byte
        Dim i As Integer

        If bytes.Length < newSize Then
            For i = 0 To bytes.Length - 1
                newBytes(i) = bytes(i)
            Next
        Else
            Dim j As Integer = 0
            For i = newSize To bytes.Length - 1
                newBytes(j) = newBytes(j) Xor bytes(i)
                j += 1
                If j >= newBytes.Length Then j = 0
            Next
        End If

        Return newBytes

    End Function

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Login()
    End Sub

    ''' <summary>
    ''' Login turns scripts on and sets "ReLogin". After URL_LOGIN loads, DocumentComplete opens the
    ''' login form and fills in the stored credentials.
    ''' </summary>
    Function Login()
        Me.BrowserWrapper.ScriptOn()
        FlagCode = "ReLogin"
        AxWebBrowser1.Navigate(URL_LOGIN)
    End Function

    Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button9.Click
        FlagCode = ""
        AxWebBrowser1.Navigate("http://www.seltavan.example/software/shunsatsu/portal/?version=" & VERSION)
    End Sub

    Private Sub AxWebBrowser1_NewWindow2(ByVal sender As Object, ByVal e As AxSHDocVw.DWebBrowserEvents2_NewWindow2Event) Handles AxWebBrowser1.NewWindow2
        ' Pop-up windows are kept inside this browser by handing back the control's own
        ' Application object as the new window.
        If Not e.cancel Then
            e.ppDisp = Me.BrowserWrapper.AxWebBrowser.Application
            Me.BrowserWrapper.AxWebBrowser.RegisterAsBrowser = True
        End If
    End Sub

    Private Sub AxWebBrowser1_NewWindow3(ByVal sender As Object, ByVal e As AxSHDocVw.DWebBrowserEvents2_NewWindow3Event) Handles AxWebBrowser1.NewWindow3
        ' NewWindow3 sends the requested URL to the main browser instead of opening another
        ' window.
        AxWebBrowser1.Navigate(e.bstrUrl)
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        makeIEMenuExt()
    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        FlagCode = ""
        ' The encoded watch-list address is appended to the link counter URL as its link
        ' parameter.
        AxWebBrowser1.Navigate2(URL_COUNTER + URL_WATCH)
    End Sub

    Private Sub Button11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button11.Click
        FlagCode = ""
        AxWebBrowser1.Navigate2(URL_COUNTER + URL_BIDDING)
    End Sub
End Class
