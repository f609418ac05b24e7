' Stand-in for the mshtml DOM (Microsoft HTML Object Library) that Internet Explorer's WebBrowser hands
' out through Document.DomDocument. There is no COM here: the page is parsed with HtmlAgilityPack, the
' markup kept as received, and only the members that Form1 and HtmlUtil call are written.
Imports System.Net
Imports HtmlAgilityPack

Namespace Global.mshtml

    ''' <summary>
    ''' 要素
    ''' </summary>
    Public Interface IHTMLElement
        Property innerText As String
        ReadOnly Property innerHTML As String
        ReadOnly Property outerHTML As String
        Sub click()
    End Interface

    ''' <summary>
    ''' 要素のコレクション(For Each で列挙します)
    ''' </summary>
    Public Interface IHTMLElementCollection
        Inherits IEnumerable
    End Interface

    ''' <summary>
    ''' ドキュメント
    ''' </summary>
    Public Class HTMLDocument

        Private ReadOnly browser As WebBrowser
        Private ReadOnly html As New HtmlAgilityPack.HtmlDocument With {.OptionOutputOriginalCase = True}

        ''' <summary>
        ''' リダイレクト後の最終アドレス
        ''' </summary>
        Public ReadOnly Property url As String

        Friend Sub New(ByVal browser As WebBrowser, ByVal url As String, ByVal text As String)
            Me.browser = browser
            Me.url = url
            html.LoadHtml(text)
        End Sub

        Public ReadOnly Property title As String
            Get
                Dim node As HtmlNode = html.DocumentNode.SelectSingleNode("//title")
                Return If(node Is Nothing, "", HtmlEntity.DeEntitize(node.InnerText))
            End Get
        End Property

        Public ReadOnly Property body As IHTMLElement
            Get
                Return Wrap(html.DocumentNode.SelectSingleNode("//body"))
            End Get
        End Property

        Public Function getElementsByTagName(ByVal name As String) As IHTMLElementCollection
            Dim list As New HTMLElementCollection
            ' A snapshot list taken at call time, unlike the live collection IE returns; "*"
            ' matches no element here, whereas IE gives every element.
            list.AddRange(html.DocumentNode.Descendants(name.ToLowerInvariant()).Select(AddressOf Wrap))
            Return list
        End Function

        Public Function getElementById(ByVal id As String) As IHTMLElement
            Return Wrap(html.GetElementbyId(id))
        End Function

        Private Function Wrap(ByVal node As HtmlNode) As IHTMLElement
            If node Is Nothing Then
                Return Nothing
            ElseIf node.Name = "a" Then
                Return New HTMLAnchorElement(Me, node)
            End If
            Return New HTMLElement(Me, node)
        End Function

        ''' <summary>
        ''' 送信ボタンのクリック: IE と同じく、名前のある入力欄をフォームの action へ GET で送り、そこへ移動します。
        ''' </summary>
        Friend Sub Submit(ByVal button As HtmlNode)
            Dim form As HtmlNode = button.Ancestors("form").FirstOrDefault()
            If form Is Nothing Then
                Return
            End If
            Dim fields As New List(Of String)
            ' Only textarea and input fields are sent, and a checkbox or radio input is sent
            ' whatever its checked state; IE leaves out unchecked ones and also sends select
            ' values.
            For Each field As HtmlNode In form.Descendants().Where(Function(n) n.GetAttributeValue("name", "") <> "")
                Dim value As String
                If field.Name = "textarea" Then
                    value = field.InnerText
                ElseIf field.Name = "input" AndAlso (field Is button OrElse
                    Not {"submit", "button", "image", "reset"}.Contains(field.GetAttributeValue("type", "").ToLowerInvariant())) Then
                    value = field.GetAttributeValue("value", "")
                Else
                    Continue For
                End If
                fields.Add(WebUtility.UrlEncode(field.GetAttributeValue("name", "")) & "=" & WebUtility.UrlEncode(HtmlEntity.DeEntitize(value)))
            Next
            Dim action As New Uri(Resolve(form.GetAttributeValue("action", "")))
            ' Always GET, whatever the form's method; IE posts the fields when the method is post.
            browser.Navigate(New Uri(action.GetLeftPart(UriPartial.Path) & "?" & String.Join("&", fields)))
        End Sub

        ''' <summary>
        ''' ページからの相対アドレスを、IE と同じく絶対アドレスにします。
        ''' </summary>
        Friend Function Resolve(ByVal href As String) As String
            Return New Uri(New Uri(url), HtmlEntity.DeEntitize(href)).AbsoluteUri
        End Function

    End Class

    ''' <summary>
    ''' 要素(HtmlAgilityPack のノードを包みます)
    ''' </summary>
    Public Class HTMLElement
        Implements IHTMLElement

        Protected ReadOnly document As HTMLDocument
        Protected ReadOnly node As HtmlNode

        Friend Sub New(ByVal document As HTMLDocument, ByVal node As HtmlNode)
            Me.document = document
            Me.node = node
        End Sub

        ''' <summary>
        ''' 文字参照を戻したテキスト。設定すると子要素をそのテキストに置き換えます。
        ''' </summary>
        Public Property innerText As String Implements IHTMLElement.innerText
            Get
                Return HtmlEntity.DeEntitize(node.InnerText)
            End Get
            Set(ByVal value As String)
                node.RemoveAllChildren()
                node.AppendChild(node.OwnerDocument.CreateTextNode(HtmlEntity.Entitize(value)))
            End Set
        End Property

        Public ReadOnly Property innerHTML As String Implements IHTMLElement.innerHTML
            Get
                Return node.InnerHtml
            End Get
        End Property

        Public ReadOnly Property outerHTML As String Implements IHTMLElement.outerHTML
            Get
                Return node.OuterHtml
            End Get
        End Property

        Public Sub click() Implements IHTMLElement.click
            Dim type As String = node.GetAttributeValue("type", If(node.Name = "button", "submit", "")).ToLowerInvariant()
            ' Only submit and image buttons do anything; IE's click() on a link would also follow
            ' its href, which this stub never does.
            If (node.Name = "input" OrElse node.Name = "button") AndAlso (type = "submit" OrElse type = "image") Then
                document.Submit(node)
            End If
        End Sub

    End Class

    ''' <summary>
    ''' リンク
    ''' </summary>
    Public Class HTMLAnchorElement
        Inherits HTMLElement

        Friend Sub New(ByVal document As HTMLDocument, ByVal node As HtmlNode)
            MyBase.New(document, node)
        End Sub

        ''' <summary>
        ''' 絶対アドレス(href がなければ空文字列)
        ''' </summary>
        Public ReadOnly Property href As String
            Get
                Dim value As String = node.GetAttributeValue("href", "")
                Return If(value = "", "", document.Resolve(value))
            End Get
        End Property

    End Class

    ''' <summary>
    ''' 要素のコレクション
    ''' </summary>
    Friend Class HTMLElementCollection
        Inherits List(Of IHTMLElement)
        Implements IHTMLElementCollection
    End Class

End Namespace
