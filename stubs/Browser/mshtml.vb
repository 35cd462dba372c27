' Stand-in for the mshtml DOM of Internet Explorer: the document and element types that the
' program uses, over a page parsed by HtmlAgilityPack. Values and text come decoded, as a
' browser gives them; a submit input's click submits its form, an anchor's click follows its href.
Namespace Global.mshtml

    Public Interface IHTMLElementCollection
        Inherits IEnumerable
    End Interface

    Friend Class ElementCollection
        Inherits List(Of Object)
        Implements IHTMLElementCollection
    End Class

    Public Class HTMLDocument
        Friend ReadOnly Node As HtmlAgilityPack.HtmlDocument
        Friend ReadOnly Browser As Browser.WebBrowser
        Friend ReadOnly Values As New Dictionary(Of HtmlNode, String)
        Public ReadOnly Property url As String

        Friend Sub New(html As String, url As String, browser As Browser.WebBrowser)
            Node = New HtmlAgilityPack.HtmlDocument()
            Node.LoadHtml(html)
            Me.url = url
            Me.Browser = browser
        End Sub

        ''' <summary>The DOM object itself, as WebBrowser.Document.DomDocument gives it.</summary>
        Public ReadOnly Property DomDocument As Object
            Get
                Return Me
            End Get
        End Property

        Public ReadOnly Property title As String
            Get
                Dim titleNode = Node.DocumentNode.SelectSingleNode("//title")
                Return If(titleNode Is Nothing, "", HtmlEntity.DeEntitize(titleNode.InnerText).Trim())
            End Get
        End Property

        Public ReadOnly Property body As HTMLElement
            Get
                Dim bodyNode = Node.DocumentNode.SelectSingleNode("//body")
                Return If(bodyNode Is Nothing, Nothing, Wrap(bodyNode))
            End Get
        End Property

        Public Function getElementsByTagName(tagName As String) As IHTMLElementCollection
            Dim list As New ElementCollection()
            For Each found In Node.DocumentNode.Descendants(tagName.ToLowerInvariant())
                list.Add(Wrap(found))
            Next
            Return list
        End Function

        Public Function getElementById(id As String) As Object
            Dim found = Node.GetElementbyId(id)
            Return If(found Is Nothing, Nothing, Wrap(found))
        End Function

        Friend Function Wrap(element As HtmlNode) As HTMLElement
            Select Case element.Name
                Case "input" : Return New HTMLInputElement(Me, element)
                Case "a" : Return New HTMLAnchorElement(Me, element)
                Case "textarea" : Return New HTMLTextAreaElement(Me, element)
                Case "form" : Return New HTMLFormElement(Me, element)
                Case Else : Return New HTMLElement(Me, element)
            End Select
        End Function

        Friend Function Resolve(address As String) As Uri
            Return New Uri(New Uri(url), HtmlEntity.DeEntitize(address))
        End Function

        ''' <summary>Sends the form's fields, with the clicked submit input, by its method to its action.</summary>
        Friend Sub Submit(form As HtmlNode, submitter As HtmlNode)
            Dim fields As New List(Of String)
            ' Only input and textarea elements are sent here, whereas a browser also sends select
            ' elements and leaves out disabled controls and reset and button inputs.
            For Each field In form.Descendants().Where(Function(n) n.Name = "input" OrElse n.Name = "textarea")
                Dim element As Object = Wrap(field)
                Dim type = field.GetAttributeValue("type", "text").ToLowerInvariant()
                ' Whether a checkbox or radio is checked comes only from the markup attribute. A
                ' checked one with no value attribute sends an empty value here, where a browser
                ' sends "on".
                If element.name = "" OrElse (type = "submit" AndAlso field IsNot submitter) OrElse
                   ((type = "checkbox" OrElse type = "radio") AndAlso Not field.Attributes.Contains("checked")) Then Continue For
                ' Names and values are percent-escaped as UTF-8, so a space becomes %20, where a
                ' browser's urlencoded form sends + for a space.
                fields.Add(Uri.EscapeDataString(element.name) + "=" + Uri.EscapeDataString(element.value))
            Next
            Dim query = String.Join("&", fields)
            Dim action = Resolve(form.GetAttributeValue("action", url))
            If form.GetAttributeValue("method", "get").ToLowerInvariant() = "post" Then
                Browser.Load(action, query)
            Else
                Browser.Load(New Uri(action.GetLeftPart(UriPartial.Path) + "?" + query), Nothing)
            End If
        End Sub
    End Class

    Public Class HTMLElement
        Protected ReadOnly Document As HTMLDocument
        Protected ReadOnly Node As HtmlNode

        Friend Sub New(document As HTMLDocument, node As HtmlNode)
            Me.Document = document
            Me.Node = node
        End Sub

        Public ReadOnly Property id As String
            Get
                Return Attribute("id")
            End Get
        End Property

        Public ReadOnly Property name As String
            Get
                Return Attribute("name")
            End Get
        End Property

        Public ReadOnly Property innerText As String
            Get
                Return HtmlEntity.DeEntitize(Node.InnerText)
            End Get
        End Property

        Protected Function Attribute(attributeName As String) As String
            Return HtmlEntity.DeEntitize(Node.GetAttributeValue(attributeName, ""))
        End Function

        ''' <summary>The value that the page set or, before that, the one in the markup.</summary>
        Protected Property FormValue(initial As String) As String
            Get
                Dim changed As String = Nothing
                Return If(Document.Values.TryGetValue(Node, changed), changed, initial)
            End Get
            Set(value As String)
                Document.Values(Node) = value
            End Set
        End Property
    End Class

    Public Class HTMLInputElement
        Inherits HTMLElement

        Friend Sub New(document As HTMLDocument, node As HtmlNode)
            MyBase.New(document, node)
        End Sub

        Public Property value As String
            Get
                Return FormValue(Attribute("value"))
            End Get
            Set(newValue As String)
                FormValue(Nothing) = newValue
            End Set
        End Property

        Public Sub click()
            Dim form = Node.Ancestors("form").FirstOrDefault()
            ' Only a submit input inside a form reacts here, whereas in a browser a click also
            ' toggles a checkbox or selects a radio.
            If Attribute("type").ToLowerInvariant() = "submit" AndAlso form IsNot Nothing Then Document.Submit(form, Node)
        End Sub
    End Class

    Public Class HTMLTextAreaElement
        Inherits HTMLElement

        Friend Sub New(document As HTMLDocument, node As HtmlNode)
            MyBase.New(document, node)
        End Sub

        Public Property value As String
            Get
                Return FormValue(innerText)
            End Get
            Set(newValue As String)
                FormValue(Nothing) = newValue
            End Set
        End Property
    End Class

    Public Class HTMLAnchorElement
        Inherits HTMLElement

        Friend Sub New(document As HTMLDocument, node As HtmlNode)
            MyBase.New(document, node)
        End Sub

        ''' <summary>The address made absolute against the page, as a browser gives it.</summary>
        Public ReadOnly Property href As String
            Get
                Return If(Node.Attributes.Contains("href"), Document.Resolve(Node.GetAttributeValue("href", "")).AbsoluteUri, Nothing)
            End Get
        End Property

        Public Sub click()
            If href IsNot Nothing Then Document.Browser.Load(New Uri(href), Nothing)
        End Sub
    End Class

    Public Class HTMLFormElement
        Inherits HTMLElement

        Friend Sub New(document As HTMLDocument, node As HtmlNode)
            MyBase.New(document, node)
        End Sub
    End Class
End Namespace
