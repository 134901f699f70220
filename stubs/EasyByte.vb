' Stand-in for EasyByte's RTF2HTMLv8 converter. ConvertHTML2RTF turns the HTML's text into RTF with
' its paragraphs, line breaks, bold, italic and underline (no served package converts HTML to RTF);
' ConvertRTF2HTML hands on to RtfPipe. The licence key is stored and not checked.
Imports HtmlAgilityPack

Namespace EasyByte
    Public Class RTF2HTMLv8
        Public HTML_Text, RTF_Text, Generator, CleanRTF, CleanHTML, XHTMLOutput, Links, DoDebug As String
        Public ConvertImages, ImageFolder, ImageFormat, ImageName, LicenseKey As String

        ''' <summary>
        ''' None of the option fields, such as ConvertImages, ImageFolder, CleanHTML or XHTMLOutput,
        ''' are read here, so the output is whatever RtfPipe produces for RTF_Text.
        ''' </summary>
        Public Function ConvertRTF2HTML() As String
            Return RtfPipe.Rtf.ToHtml(RTF_Text)
        End Function

        Public Function ConvertHTML2RTF() As String
            Dim doc As New HtmlDocument
            doc.LoadHtml(HTML_Text)
            Dim rtf As New Text.StringBuilder("{\rtf1\ansi\deff0{\fonttbl{\f0 Arial;}}\f0\fs20 ")
            Dim root As HtmlNode = If(doc.DocumentNode.SelectSingleNode("//body"), doc.DocumentNode)
            WriteNodes(root, rtf)
            Return rtf.Append("}").ToString()
        End Function

        Private Sub WriteNodes(ByVal parent As HtmlNode, ByVal rtf As Text.StringBuilder)
            For Each node As HtmlNode In parent.ChildNodes
                Select Case node.Name.ToLower()
                    Case "#text"
                        Dim s As String = HtmlEntity.DeEntitize(node.InnerText)
                        s = Text.RegularExpressions.Regex.Replace(s, "\s+", " ")
                        If s.Trim() = "" AndAlso (rtf.Length = 0 OrElse rtf(rtf.Length - 1) = " "c) Then Continue For
                        For Each c As Char In s
                            Select Case c
                                Case "\"c, "{"c, "}"c : rtf.Append("\" & c)
                                Case Else
                                    If AscW(c) > 127 Then rtf.Append("\u" & AscW(c).ToString() & "?") Else rtf.Append(c)
                            End Select
                        Next
                    Case "script", "style", "head", "title", "#comment"
                    Case "br"
                        rtf.Append("\line ")
                    Case "b", "strong" : Styled(node, rtf, "\b")
                    Case "i", "em" : Styled(node, rtf, "\i")
                    Case "u" : Styled(node, rtf, "\ul")
                    Case "h1", "h2", "h3", "h4", "h5", "h6"
                        Styled(node, rtf, "\b")
                        rtf.Append("\par ")
                    Case "p", "div", "li", "tr", "table", "ul", "ol"
                        WriteNodes(node, rtf)
                        rtf.Append("\par ")
                    Case Else
                        WriteNodes(node, rtf)
                End Select
            Next
        End Sub

        Private Sub Styled(ByVal node As HtmlNode, ByVal rtf As Text.StringBuilder, ByVal style As String)
            rtf.Append("{" & style & " ")
            WriteNodes(node, rtf)
            rtf.Append("}")
        End Sub
    End Class
End Namespace
