' Stand-in for mshtml, Internet Explorer's HTML engine: the document, its body and img elements
' with just the members the program calls. Parsing and attribute changes are handed on to
' HtmlAgilityPack.
Imports HtmlAgilityPack

Namespace mshtml
    Public Class DispHTMLDocument
        Private ReadOnly Doc As New HtmlDocument

        Public Sub New(ByVal html As String)
            Doc.LoadHtml(html)
        End Sub

        Public ReadOnly Property body As HTMLBody
            Get
                Return New HTMLBody(If(Doc.DocumentNode.SelectSingleNode("//body"), Doc.DocumentNode))
            End Get
        End Property

        Public Function getElementsByTagName(ByVal tagName As String) As List(Of HTMLImg)
            Return body.FindAll(Doc.DocumentNode, tagName)
        End Function
    End Class

    Public Class HTMLBody
        Private ReadOnly Node As HtmlNode

        Friend Sub New(ByVal node As HtmlNode)
            Me.Node = node
        End Sub

        Public ReadOnly Property innerHTML As String
            Get
                Return Node.InnerHtml
            End Get
        End Property

        Public Function GetElementsByTagName(ByVal tagName As String) As List(Of HTMLImg)
            Return FindAll(Node, tagName)
        End Function

        Friend Function FindAll(ByVal root As HtmlNode, ByVal tagName As String) As List(Of HTMLImg)
            Dim found As New List(Of HTMLImg)
            ' Every match becomes an HTMLImg in a List, whatever its tag; mshtml returns a live
            ' element collection.
            For Each n As HtmlNode In root.Descendants(tagName.ToLower())
                found.Add(New HTMLImg(n))
            Next
            Return found
        End Function
    End Class

    Public Class HTMLImg
        Private ReadOnly Node As HtmlNode

        Friend Sub New(ByVal node As HtmlNode)
            Me.Node = node
        End Sub

        Public Function getAttribute(ByVal name As String, Optional ByVal flags As Integer = 0) As Object
            ' flags is ignored, and a missing attribute gives an empty string here but null in
            ' mshtml.
            Return Node.GetAttributeValue(name, "")
        End Function

        Public Sub setAttribute(ByVal name As String, ByVal value As Object, Optional ByVal flags As Integer = 1)
            Node.SetAttributeValue(name, CStr(value))
        End Sub

        Public Property src As String
            Get
                Return getAttribute("src")
            End Get
            Set(ByVal value As String)
                setAttribute("src", value)
            End Set
        End Property
    End Class
End Namespace
