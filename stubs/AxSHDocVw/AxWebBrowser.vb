' Stand-in for AxSHDocVw, the interop assembly of Internet Explorer's WebBrowser control, which
' can't be had here (no COM, no Windows). It fetches pages through WebRequest (under Mono the
' proxy named in http_proxy), shows their text and links, and answers the late-bound calls that
' the program makes on IE's document and forms and the OLE interfaces it casts to. It runs no
' scripts and loads no images; a page's frames are fetched only to raise their DocumentComplete.
Imports System.ComponentModel
Imports System.Dynamic
Imports System.Net
Imports System.Runtime.InteropServices
Imports System.Runtime.Remoting
Imports System.Runtime.Remoting.Messaging
Imports System.Runtime.Remoting.Proxies
Imports System.Text.RegularExpressions
Imports HtmlAgilityPack

Public Class AxWebBrowser
    Inherits UserControl
    Implements ISupportInitialize

    Public Event DocumentComplete(ByVal sender As Object, ByVal e As DWebBrowserEvents2_DocumentCompleteEvent)
    Public Event NewWindow2(ByVal sender As Object, ByVal e As DWebBrowserEvents2_NewWindow2Event)
    Public Event NewWindow3(ByVal sender As Object, ByVal e As DWebBrowserEvents2_NewWindow3Event)
    Public Event CommandStateChange(ByVal sender As Object, ByVal e As DWebBrowserEvents2_CommandStateChangeEvent)

    ' One cookie store for every browser in the process, as IE has.
    Private Shared ReadOnly Cookies As New CookieContainer()
    Private Shared Navigations As Integer
    Private ReadOnly Ocx As Object
    Private WithEvents Loader As New Timer With {.Interval = 1}
    Private PendingUrl As String, PendingPost As String, PendingHistory As Integer = -1
    Private ReadOnly History As New List(Of String)
    Private HistoryIndex As Integer = -1
    Private Anchors As New List(Of HtmlNode)
    Private ReadOnly Info As New Label With {.Dock = DockStyle.Top, .Height = 16, .UseMnemonic = False}
    Private ReadOnly View As New TextBox With {.Multiline = True, .ReadOnly = True, .ScrollBars = ScrollBars.Vertical, .Dock = DockStyle.Fill}
    Private WithEvents Links As New ListBox With {.Dock = DockStyle.Bottom, .Height = 80}
    Private Dlcontrol As Integer

    Public Property OcxState As AxHost.State
    Public Property RegisterAsBrowser As Boolean
    Public ReadOnly Property LocationURL As String = ""
    Public ReadOnly Property Document As Object

    Public Sub New()
        Ocx = New OcxProxy(Me).GetTransparentProxy()
        Controls.Add(View)
        Controls.Add(Links)
        Controls.Add(Info)
    End Sub

    Public ReadOnly Property Application As Object
        Get
            Return Ocx
        End Get
    End Property

    Public Function GetOcx() As Object
        Return Ocx
    End Function

    ''' <summary>The DLCONTROL ambient property last read from the client site.</summary>
    Public Property DownloadControl As Integer
        Get
            Return Dlcontrol
        End Get
        Friend Set(ByVal value As Integer)
            Dlcontrol = value
            Info.Text = "DLCONTROL &H" & Hex(value) & If((value And &H80) <> 0, " (scripts off)", " (scripts on)")
        End Set
    End Property

    Public Sub BeginInit() Implements ISupportInitialize.BeginInit
    End Sub

    Public Sub EndInit() Implements ISupportInitialize.EndInit
    End Sub

    Public Sub Navigate(ByVal URL As String)
        Go(URL, Nothing, -1)
    End Sub

    Public Sub Navigate2(ByVal URL As Object)
        Go(CStr(URL), Nothing, -1)
    End Sub

    Public Sub GoBack()
        If HistoryIndex > 0 Then Go(History(HistoryIndex - 1), Nothing, HistoryIndex - 1)
    End Sub

    Public Sub GoForward()
        If HistoryIndex < History.Count - 1 Then Go(History(HistoryIndex + 1), Nothing, HistoryIndex + 1)
    End Sub

    ' Returns at once; the page is loaded from the message loop, as IE does.
    Friend Sub Go(ByVal url As String, ByVal post As String, ByVal historyAt As Integer)
        PendingUrl = url
        PendingPost = post
        PendingHistory = historyAt
        Navigations += 1
        Loader.Stop()
        Loader.Start()
    End Sub

    Private Sub Loader_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Loader.Tick
        Loader.Stop()
        Dim final As String = PendingUrl
        Dim html As String = Fetch(PendingUrl, PendingPost, final)
        Dim page As New HtmlDocument()
        page.LoadHtml(html)
        _Document = New HtmlDocumentObject(Me, page)
        _LocationURL = final
        If PendingHistory >= 0 Then
            HistoryIndex = PendingHistory
        Else
            If HistoryIndex < History.Count - 1 Then History.RemoveRange(HistoryIndex + 1, History.Count - HistoryIndex - 1)
            History.Add(final)
            HistoryIndex = History.Count - 1
        End If
        View.Text = Regex.Replace(WebUtility.HtmlDecode(_Document.Body.innerText), "\s*\n\s*", vbCrLf).Trim()
        Anchors = page.DocumentNode.Descendants("a").Where(Function(a) a.Attributes("href") IsNot Nothing).ToList()
        Links.Items.Clear()
        For Each a As HtmlNode In Anchors
            Links.Items.Add(WebUtility.HtmlDecode(a.InnerText).Trim() & "  <" & Href(a) & ">")
        Next
        RaiseEvent CommandStateChange(Me, New DWebBrowserEvents2_CommandStateChangeEvent(2, HistoryIndex > 0))
        RaiseEvent CommandStateChange(Me, New DWebBrowserEvents2_CommandStateChangeEvent(1, HistoryIndex < History.Count - 1))
        ' Each frame is loaded and completes first, with its own browser object as pDisp, as in IE.
        For Each frame As HtmlNode In page.DocumentNode.Descendants("iframe").ToList()
            Dim frameUrl As String = Href(frame, "src")
            Fetch(frameUrl, Nothing, frameUrl)
            RaiseEvent DocumentComplete(Me, New DWebBrowserEvents2_DocumentCompleteEvent(New Object(), frameUrl))
        Next
        RaiseEvent DocumentComplete(Me, New DWebBrowserEvents2_DocumentCompleteEvent(Ocx, final))
    End Sub

    ' An address as written on the page at base, made absolute.
    Friend Shared Function Resolve(ByVal base As String, ByVal url As String) As String
        If base = "" OrElse url Like "http*://*" Then Return url
        Return New Uri(New Uri(base), url).AbsoluteUri
    End Function

    Private Function Href(ByVal a As HtmlNode, Optional ByVal attribute As String = "href") As String
        Return Resolve(LocationURL, HtmlEntity.DeEntitize(a.GetAttributeValue(attribute, "")))
    End Function

    ' There is no TLS here: an https address is fetched as http through the same proxy, and the
    ' address keeps its https. Redirects are followed here so that https ones work too.
    Private Shared Function Fetch(ByVal url As String, ByVal post As String, ByRef final As String) As String
        Try
            For hop As Integer = 1 To 20
                final = url
                Dim req As HttpWebRequest = CType(WebRequest.Create(Regex.Replace(url, "^https:", "http:")), HttpWebRequest)
                req.CookieContainer = Cookies
                req.AllowAutoRedirect = False
                req.Timeout = 15000
                If post IsNot Nothing Then
                    req.Method = "POST"
                    req.ContentType = "application/x-www-form-urlencoded"
                    Dim body As Byte() = System.Text.Encoding.UTF8.GetBytes(post)
                    Using s As IO.Stream = req.GetRequestStream()
                        s.Write(body, 0, body.Length)
                    End Using
                End If
                Dim res As HttpWebResponse
                Try
                    res = CType(req.GetResponse(), HttpWebResponse)
                Catch ex As WebException When ex.Response IsNot Nothing
                    res = CType(ex.Response, HttpWebResponse)
                End Try
                Using res
                    Dim location As String = res.Headers("Location")
                    If CInt(res.StatusCode) \ 100 = 3 AndAlso location IsNot Nothing Then
                        url = Resolve(url, location)
                        post = Nothing
                        Continue For
                    End If
                    Using reader As New IO.StreamReader(res.GetResponseStream(), System.Text.Encoding.UTF8)
                        Return reader.ReadToEnd()
                    End Using
                End Using
            Next
            Throw New WebException("Too many redirects: " & url)
        Catch ex As Exception
            Return "<html><head><title>" & WebUtility.HtmlEncode(ex.Message) & "</title></head><body><p>" & WebUtility.HtmlEncode(ex.Message) & "</p></body></html>"
        End Try
    End Function

    ' A double-click opens the link; one whose target is _blank asks the handlers for the window.
    Private Sub Links_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles Links.DoubleClick
        If Links.SelectedIndex < 0 Then Return
        Dim a As HtmlNode = Anchors(Links.SelectedIndex)
        Dim url As String = Href(a)
        If a.GetAttributeValue("target", "") <> "_blank" Then
            Navigate(url)
            Return
        End If
        Dim before As Integer = Navigations
        Dim e2 As New DWebBrowserEvents2_NewWindow2Event()
        RaiseEvent NewWindow2(Me, e2)
        Dim e3 As New DWebBrowserEvents2_NewWindow3Event() With {.ppDisp = e2.ppDisp, .cancel = e2.cancel, .bstrUrlContext = LocationURL, .bstrUrl = url}
        RaiseEvent NewWindow3(Me, e3)
        If e3.cancel OrElse e3.ppDisp Is Nothing OrElse Navigations <> before Then Return
        CType(RemotingServices.GetRealProxy(e3.ppDisp), OcxProxy).Browser.Navigate(url)
    End Sub

    ' The control's COM object: it answers every interface cast, as QueryInterface would, keeps
    ' the client site that IOleObject.SetClientSite hands it and reads the site's ambient
    ' property of the DispId that IOleControl.OnAmbientPropertyChange names.
    Private Class OcxProxy
        Inherits RealProxy
        Implements IRemotingTypeInfo

        Friend ReadOnly Browser As AxWebBrowser
        Private Site As Object

        Sub New(ByVal browser As AxWebBrowser)
            MyBase.New(GetType(MarshalByRefObject))
            Me.Browser = browser
        End Sub

        Public Property TypeName As String Implements IRemotingTypeInfo.TypeName

        Public Function CanCastTo(ByVal fromType As Type, ByVal o As Object) As Boolean Implements IRemotingTypeInfo.CanCastTo
            Return True
        End Function

        Public Overrides Function Invoke(ByVal msg As IMessage) As IMessage
            Dim c As IMethodCallMessage = CType(msg, IMethodCallMessage)
            If c.MethodName = "SetClientSite" Then
                Site = c.Args(0)
            ElseIf c.MethodName = "OnAmbientPropertyChange" AndAlso Site IsNot Nothing Then
                For Each m As Reflection.MethodInfo In Site.GetType().GetMethods()
                    Dim id As DispIdAttribute = CType(Attribute.GetCustomAttribute(m, GetType(DispIdAttribute)), DispIdAttribute)
                    If id IsNot Nothing AndAlso id.Value = CInt(c.Args(0)) Then Browser.DownloadControl = CInt(m.Invoke(Site, Nothing))
                Next
            End If
            Return New ReturnMessage(Nothing, Nothing, 0, c.LogicalCallContext, c)
        End Function
    End Class
End Class
