' Stand-in for mshtml, Internet Explorer's COM HTML engine, which this machine lacks. It holds only
' the members Lyric Grabr calls and hands the parsing to HtmlAgilityPack.
Public Interface IHTMLDocument2
    Sub write(ByVal ParamArray psarray() As Object)
    Sub close()
    ReadOnly Property body As IHTMLElement
End Interface

Public Interface IHTMLElement
    ReadOnly Property all As Object
    ReadOnly Property className As String
    ReadOnly Property id As String
    ReadOnly Property outerHTML As String
    Property outerText As String
End Interface

Public Interface IHTMLElementCollection
    Inherits IEnumerable
    Function tags(ByVal tagName As Object) As Object
End Interface

Public Class HTMLDocumentClass
    Implements IHTMLDocument2
    Private ReadOnly html As New StringBuilder
    Private ReadOnly document As New HtmlDocument

    Public Sub write(ByVal ParamArray psarray() As Object) Implements IHTMLDocument2.write
        For Each part As Object In psarray
            html.Append(part)
        Next
    End Sub

    Public Sub close() Implements IHTMLDocument2.close
        document.LoadHtml(html.ToString())
    End Sub

    ' A written text without a body tag is its own body, as a browser would make it.
    Public ReadOnly Property body As IHTMLElement Implements IHTMLDocument2.body
        Get
            Return New HTMLElementClass(If(document.DocumentNode.SelectSingleNode("//body"), document.DocumentNode))
        End Get
    End Property
End Class

Public Class HTMLElementClass
    Implements IHTMLElement
    Private ReadOnly node As HtmlNode

    Public Sub New(ByVal node As HtmlNode)
        Me.node = node
    End Sub

    Public ReadOnly Property all As Object Implements IHTMLElement.all
        Get
            Return New HTMLElementCollectionClass(node.Descendants().Where(Function(n) n.NodeType = HtmlNodeType.Element))
        End Get
    End Property

    Public ReadOnly Property className As String Implements IHTMLElement.className
        Get
            Return node.GetAttributeValue("class", "")
        End Get
    End Property

    Public ReadOnly Property id As String Implements IHTMLElement.id
        Get
            Return node.GetAttributeValue("id", "")
        End Get
    End Property

    Public ReadOnly Property outerHTML As String Implements IHTMLElement.outerHTML
        Get
            Return node.OuterHtml
        End Get
    End Property

    ' The text a browser shows: a <br> and the end of a p or div give a line break, runs of white
    ' space become one space and entities are decoded. Setting it replaces the content with the text.
    Public Property outerText As String Implements IHTMLElement.outerText
        Get
            Dim text As New StringBuilder
            AppendText(node, text)
            Return text.ToString()
        End Get
        Set(ByVal value As String)
            ' This stub keeps the node and replaces only its children with the text and br
            ' elements, whereas in Internet Explorer setting outerText replaces the whole element,
            ' tag included, with the text.
            node.RemoveAllChildren()
            Dim lines() As String = value.Split(New String() {vbCrLf, vbLf}, StringSplitOptions.None)
            For k As Integer = 0 To lines.Length - 1
                If k > 0 Then node.AppendChild(node.OwnerDocument.CreateElement("br"))
                node.AppendChild(node.OwnerDocument.CreateTextNode(HtmlEntity.Entitize(lines(k), True, True)))
            Next
        End Set
    End Property

    Private Shared Sub AppendText(ByVal parent As HtmlNode, ByVal text As StringBuilder)
        For Each child As HtmlNode In parent.ChildNodes
            If child.NodeType = HtmlNodeType.Text Then
                text.Append(Regex.Replace(HtmlEntity.DeEntitize(child.InnerText), "\s+", " "))
            ElseIf child.Name = "br" Then
                text.Append(vbNewLine)
            ElseIf child.NodeType = HtmlNodeType.Element Then
                AppendText(child, text)
                If child.Name = "p" OrElse child.Name = "div" Then text.Append(vbNewLine)
            End If
        Next
    End Sub
End Class

Public Class HTMLElementCollectionClass
    Implements IHTMLElementCollection
    Private ReadOnly nodes As List(Of HtmlNode)

    Public Sub New(ByVal nodes As IEnumerable(Of HtmlNode))
        Me.nodes = nodes.ToList()
    End Sub

    Public Function tags(ByVal tagName As Object) As Object Implements IHTMLElementCollection.tags
        Return New HTMLElementCollectionClass(nodes.Where(Function(n) n.Name = CStr(tagName).ToLower()))
    End Function

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return nodes.Select(Function(n) New HTMLElementClass(n)).GetEnumerator()
    End Function
End Class
