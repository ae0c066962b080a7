' Stand-in for the document, element and form objects of Internet Explorer that the program
' reaches by late binding through AxWebBrowser.Document.
Imports System.Dynamic
Imports HtmlAgilityPack

Public Class HtmlDocumentObject
    Private ReadOnly Browser As AxWebBrowser
    Private ReadOnly Page As HtmlDocument
    Private Forms_ As List(Of HtmlFormObject)

    Shared Sub New()
        ' Keep form fields inside their form.
        HtmlNode.ElementsFlags.Remove("form")
    End Sub

    Friend Sub New(ByVal browser As AxWebBrowser, ByVal page As HtmlDocument)
        Me.Browser = browser
        Me.Page = page
    End Sub

    Public ReadOnly Property Body As HtmlElementObject
        Get
            ' IE always gives a body element, even when the page has no body tag; this stub falls
            ' back to the whole document node instead, head text included.
            Return New HtmlElementObject(If(Page.DocumentNode.SelectSingleNode("//body"), Page.DocumentNode))
        End Get
    End Property

    Public ReadOnly Property title As String
        Get
            Dim node As HtmlNode = Page.DocumentNode.SelectSingleNode("//title")
            Return If(node Is Nothing, "", HtmlEntity.DeEntitize(node.InnerText))
        End Get
    End Property

    ''' <summary>The page's forms, counted from 0 as IE does.</summary>
    Public ReadOnly Property forms(ByVal index As Integer) As HtmlFormObject
        Get
            If Forms_ Is Nothing Then Forms_ = Page.DocumentNode.Descendants("form").Select(Function(f) New HtmlFormObject(Browser, f)).ToList()
            ' IE's forms collection gives Nothing for an index past the last form, while this
            ' stub's list throws ArgumentOutOfRangeException.
            Return Forms_(index)
        End Get
    End Property
End Class

Public Class HtmlElementObject
    Private ReadOnly Node As HtmlNode

    Friend Sub New(ByVal node As HtmlNode)
        Me.Node = node
    End Sub

    Public ReadOnly Property InnerHTML As String
        Get
            ' As the server sent it: the parser would rewrite the tags in lower case.
            If Node.NodeType = HtmlNodeType.Document Then Return Node.OwnerDocument.Text
            Return Node.OwnerDocument.Text.Substring(Node.InnerStartIndex, Node.InnerLength)
        End Get
    End Property

    Public ReadOnly Property innerText As String
        Get
            Return Node.InnerText
        End Get
    End Property
End Class

''' <summary>A form: each named field is a member (a radio group by index), as in IE.</summary>
Public Class HtmlFormObject
    Inherits DynamicObject

    Private ReadOnly Browser As AxWebBrowser
    Private ReadOnly Node As HtmlNode
    Private ReadOnly Fields As New List(Of HtmlFieldObject)

    Friend Sub New(ByVal browser As AxWebBrowser, ByVal node As HtmlNode)
        Me.Browser = browser
        Me.Node = node
        For Each f As HtmlNode In node.Descendants().Where(Function(n) (n.Name = "input" Or n.Name = "select" Or n.Name = "textarea") AndAlso n.GetAttributeValue("name", "") <> "")
            Fields.Add(New HtmlFieldObject(f, Fields))
        Next
    End Sub

    Public ReadOnly Property action As String
        Get
            Return HtmlEntity.DeEntitize(Node.GetAttributeValue("action", ""))
        End Get
    End Property

    ''' <summary>Sends the fields by the form's method to its action, as a navigation.</summary>
    Public Sub submit()
        ' Unlike IE, this stub escapes a space as %20 rather than +, and it sends disabled fields,
        ' which IE leaves out.
        Dim data As String = String.Join("&", Fields.Where(Function(f) f.Sent).Select(Function(f) Uri.EscapeDataString(f.Name) & "=" & Uri.EscapeDataString(CStr(f.value))))
        Dim target As String = AxWebBrowser.Resolve(Browser.LocationURL, If(action = "", Browser.LocationURL, action))
        If Node.GetAttributeValue("method", "get").ToLower() = "post" Then
            Browser.Go(target, data, -1)
        Else
            Browser.Go(target.Split("?"c)(0) & "?" & data, Nothing, -1)
        End If
    End Sub

    ' A field that the form lacks throws, as IE's late binding does.
    Public Overrides Function TryInvokeMember(ByVal binder As InvokeMemberBinder, ByVal args() As Object, ByRef result As Object) As Boolean
        Dim named As List(Of HtmlFieldObject) = Fields.Where(Function(f) String.Equals(f.Name, binder.Name, StringComparison.OrdinalIgnoreCase)).ToList()
        Dim index As Integer = If(args.Length > 0, CInt(args(0)), 0)
        If index >= named.Count Then Return False
        result = named(index)
        Return True
    End Function
End Class

Public Class HtmlFieldObject
    Friend ReadOnly Name As String
    Private ReadOnly Kind As String
    Private ReadOnly Group As List(Of HtmlFieldObject)
    Private IsChecked As Boolean

    Public Property value As Object

    Friend Sub New(ByVal node As HtmlNode, ByVal group As List(Of HtmlFieldObject))
        Name = node.GetAttributeValue("name", "")
        Kind = If(node.Name = "input", node.GetAttributeValue("type", "text").ToLower(), node.Name)
        Me.Group = group
        IsChecked = node.Attributes("checked") IsNot Nothing
        If node.Name = "textarea" Then
            value = HtmlEntity.DeEntitize(node.InnerText)
        ElseIf node.Name = "select" Then
            Dim opt As HtmlNode = If(node.Descendants("option").FirstOrDefault(Function(o) o.Attributes("selected") IsNot Nothing), node.Descendants("option").FirstOrDefault())
            value = If(opt Is Nothing, "", HtmlEntity.DeEntitize(opt.GetAttributeValue("value", opt.InnerText)))
        Else
            value = HtmlEntity.DeEntitize(node.GetAttributeValue("value", If(Kind = "checkbox" Or Kind = "radio", "on", "")))
        End If
    End Sub

    ''' <summary>Checking a radio button unchecks the rest of its group.</summary>
    Public Property checked As Boolean
        Get
            Return IsChecked
        End Get
        Set(ByVal v As Boolean)
            If v And Kind = "radio" Then
                For Each other As HtmlFieldObject In Group.Where(Function(f) f.Name = Name)
                    other.IsChecked = False
                Next
            End If
            IsChecked = v
        End Set
    End Property

    Friend ReadOnly Property Sent As Boolean
        Get
            If Kind = "radio" Or Kind = "checkbox" Then Return IsChecked
            Return Kind <> "submit" And Kind <> "button" And Kind <> "reset" And Kind <> "image"
        End Get
    End Property
End Class
