''' <summary>
''' Holds an HTML text as a document whose img elements can be read and changed. The HTML is
''' loaded at once, so DocStatus is Complete as soon as the object exists.
''' </summary>
Public Class HTMLDOM
    Public Enum eDocStatus
        Loading = 0
        Complete = 1
    End Enum

    Private _Document As mshtml.DispHTMLDocument

    Public Sub New(ByVal HTML As String)
        _Document = New mshtml.DispHTMLDocument(HTML)
    End Sub

    Public ReadOnly Property DocStatus() As eDocStatus
        Get
            Return eDocStatus.Complete
        End Get
    End Property

    Public ReadOnly Property Document() As mshtml.DispHTMLDocument
        Get
            Return _Document
        End Get
    End Property

    Public ReadOnly Property docBodyInnerHtml() As String
        Get
            Return _Document.body.innerHTML
        End Get
    End Property
End Class
