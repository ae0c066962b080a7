' Shows the user's auction watch list or bidding list in an embedded browser, scrapes the rows out
' of the page HTML with regular expressions and fills ListView1 so one auction can be picked. Form
' load and Button3/Button4 start navigation, and AxWebBrowser1_DocumentComplete parses the
' finished page. ListType is the shared state between them: it is set before navigating and later
' chooses which row pattern is applied. Choosing a row raises MClose before the form closes.
Imports System.Text.RegularExpressions

Public Class Watch
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'この呼び出しは Windows フォーム デザイナで必要です。
        InitializeComponent()

        'InitializeComponent() 呼び出しの後で初期化処理を追加します。

    End Sub

    ''' <summary>
    ''' Raised only when exactly one row is selected, while the form and its selection still exist.
    ''' </summary>
    Public Event MClose()

    ''' <summary>
    ''' Either "Watch" or "Bidding". Any other value makes DocumentComplete add no rows.
    ''' </summary>
    Private ListType As String = "Watch"

    Private Sub Watch_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        AxWebBrowser1.Navigate2("http://openwatchlist.auctions.yahoo.co.jp/jp/show/mystatus?select=watchlist&watchclosed=0")
    End Sub

    ''' <summary>
    ''' Builds the columns as a blank first column, then AID, TITLE, PRICE, WINNER and TIME. WINNER
    ''' and TIME have tags stripped with a lazy pattern, so "&lt;b&gt;abc&lt;/b&gt;" becomes "abc".
    ''' TITLE and PRICE are kept exactly as captured.
    ''' </summary>
    Private Function MakeAuctionListViewItem(ByVal item As Match)
        ' オークションIDを抽出してListViewItemを生成

        Return _
            New System.Windows.Forms.ListViewItem( _
                New String() _
                { _
                    "", _
                     item.Groups("AID").Value, _
                    item.Groups("TITLE").Value, _
                        item.Groups("PRICE").Value, _
                         Regex.Replace(item.Groups("WINNER").Value, "<.+?>", String.Empty), _
                         Regex.Replace(item.Groups("TIME").Value, "<.+?>", String.Empty) _
                         })
    End Function

    Private Sub AxWebBrowser1_DocumentComplete( _
        ByVal sender As System.Object, _
        ByVal e As AxSHDocVw.DWebBrowserEvents2_DocumentCompleteEvent _
        ) Handles AxWebBrowser1.DocumentComplete


        ' DocumentComplete also fires for frames and embedded sub-documents. Only the top-level
        ' document, excluding blank, script and ad or tracking URLs, goes on to be parsed, so the
        ' list is filled once per page.
        If _
            Not (e.pDisp Is AxWebBrowser1.GetOcx()) Or _
            e.uRL = "about:blank" Or _
            e.uRL.ToString.IndexOf("facebook.com") <> -1 Or _
            e.uRL.ToString.IndexOf("javascript:") <> -1 Or _
            e.uRL.ToString.IndexOf("yads") > -1 Or _
            e.uRL.ToString.IndexOf("thebrighttag") > -1 Or _
            e.uRL.ToString.IndexOf("logql.yahoo.co.jp") > -1 _
            Then
            Exit Sub
        End If


        Dim html As String = AxWebBrowser1.Document.Body.InnerHTML

        ' The empty-list cases leave the form open, so the user can still switch to the other
        ' list.
        If html.IndexOf(">ウォッチリストに登録しているオークションはありません。<") >= 0 Then
            MessageBox.Show("ウォッチリストに登録しているオークションはありません。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        If html.IndexOf(">入札中のオークションはありません。<") >= 0 Then
            MessageBox.Show("入札中のオークションはありません。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        ' A login form or password prompt means the list cannot be read, so the form closes.
        If html.IndexOf("<LEGEND>ログインフォーム</LEGEND>") >= 0 _
            Or html.IndexOf("パスワードを再入力してください") >= 0 Then
            MessageBox.Show("ヤフオク!にログインしてください。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Me.Close()
            Exit Sub
        End If

        ' Narrows the HTML to the block between the LISTING comments, so the row patterns cannot
        ' match other tables on the page. Singleline lets "." span line breaks.
        Dim matchTable As Match = _
            Regex.Match(html, "<!--\s+LISTING\s+-->.+?<!--\s+/LISTING\s+-->", RegexOptions.Singleline Or RegexOptions.Compiled Or RegexOptions.IgnoreCase)
        If matchTable.Success Then
            html = matchTable.Value
        Else
            MessageBox.Show( _
                "リストの取得に失敗しました。" & vbCrLf & vbCrLf & _
                "こちらのエラーが繰り返し表示される場合は、ヤフオク!の仕様が変更されている可能性があります。" & vbCrLf & _
                "確認を行いますので、support@contact.example までお問い合わせください。", _
                "解析エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.Close()
            Exit Sub
        End If

        Select Case ListType
            Case "Watch"
                ' In a watch-list row the ID comes from a value attribute: a digit 1-9 or a
                ' lowercase letter, followed by digits, such as "x123456". PRICE is the digits and
                ' commas inside the first bold cell.
                Dim matchCollection As MatchCollection = _
                   Regex.Matches( _
                    html, _
                        "<TR.+?>\s*" & _
                        "<TD.+?value=""?(?<AID>[1-9a-z]\d+)""?.+?</TD>\s*" & _
                        "<TD.+?><A.+?>(?<TITLE>.+?)</A>.+?</TD>\s*" & _
                        "<TD.+?><B>(?<PRICE>[0-9,]+).+?" & _
                        "<TD.+?>.+?<TD.+?>.+?<TD.+?>(?<WINNER>.+?)</TD>\s*" & _
                        "<TD.+?>(?<TIME>.+?)</TD>\s*" & _
                        "</TR>" _
                        , RegexOptions.Singleline Or RegexOptions.Compiled _
                        )

                For Each item As Match In matchCollection
                    ListView1.Items.Add(MakeAuctionListViewItem(item))
                Next

            Case "Bidding"
                ' In a bidding row the ID follows "auction/" in the link URL and the title is that
                ' link's text. TIME stops before the link inside its cell.
                Dim matchCollection As MatchCollection = _
                   Regex.Matches( _
                    html, _
                        "<TR.+?>\s*" & _
                        "<TD.+?href=.+?auction/(?<AID>[1-9a-z]\d+).+?>(?<TITLE>.+?)</A>.+?" & _
                        "<TD.+?><B>(?<PRICE>[0-9,]+).+?" & _
                        "<TD.+?>.+?<TD.+?>.+?<TD.+?>(?<WINNER>.+?)</TD>\s*" & _
                        "<TD.+?>(?<TIME>.+?)<A.+?</TD>\s*" & _
                        "</TR>" _
                        , RegexOptions.Singleline Or RegexOptions.Compiled _
                        )

                For Each item As Match In matchCollection
                    ListView1.Items.Add(MakeAuctionListViewItem(item))
                Next

        End Select
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click, ListView1.DoubleClick
        ' Also reached by double-clicking the list. Zero or several selected rows only show an
        ' error.
        If ListView1.SelectedItems.Count = 1 Then
            RaiseEvent MClose()
            Me.Close()
        Else
            MessageBox.Show("オークションが選択されていません。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ListType = "Watch"
        Me.Text = "ウォッチリスト"
        ' Clearing is needed because DocumentComplete only appends rows.
        ListView1.Items.Clear()
        AxWebBrowser1.Navigate2("http://openwatchlist.auctions.yahoo.co.jp/jp/show/mystatus?select=watchlist&watchclosed=0")
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        ListType = "Bidding"
        Me.Text = "入札中のオークション"
        ListView1.Items.Clear()
        AxWebBrowser1.Navigate2("http://openuser.auctions.yahoo.co.jp/jp/show/mystatus?select=bidding")
    End Sub
End Class
