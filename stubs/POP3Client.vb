' Stand-in for the outside POP3 component (POP3Client and EMail) with just the members the program
' calls; the POP3 session is handed on to MailKit's Pop3Client. RemoteServerAddress may name a
' port ("host:port"); without one, port 110 is used. The UID list is read once, at Login: message
' numbers keep to it for the session, while a UIDL after a DELE leaves the deleted message out.
Public Class POP3Client
    Public RemoteServerAddress, UserName, Password As String
    Public IncreaseNetworkCompatible As Boolean
    Private ReadOnly Client As New MailKit.Net.Pop3.Pop3Client
    Private Uids As IList(Of String)

    Public Function Login() As Boolean
        Try
            Dim parts() As String = RemoteServerAddress.Split(":"c)
            Client.Connect(parts(0), If(parts.Length > 1, CInt(parts(1)), 110), MailKit.Security.SecureSocketOptions.None)
            Client.Authenticate(UserName, Password)
            Uids = Client.GetMessageUids()
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>Headers of every message on the server; Body and Attachments come with RetrieveMail.</summary>
    Public Function GetMailList(ByVal HeadersOnly As Boolean) As List(Of EMail)
        Dim list As New List(Of EMail)
        For i As Integer = 0 To Client.Count - 1
            list.Add(New EMail(Client.GetMessage(i), Uids(i)))
        Next
        Return list
    End Function

    Public Function RetrieveMail(ByVal UniqueID As String) As EMail
        Dim index As Integer = Uids.IndexOf(UniqueID)
        Return New EMail(Client.GetMessage(index), UniqueID)
    End Function

    Public Sub DeleteMail(ByVal UniqueID As String)
        Client.DeleteMessage(Uids.IndexOf(UniqueID))
    End Sub

    Public Sub Quit()
        Client.Disconnect(True)
    End Sub
End Class

Public Class EMail
    Public Subject, From, [To], UniqueID, Body As String
    Public Attachments As New List(Of EMailAttachment)

    Friend Sub New(ByVal message As MimeKit.MimeMessage, ByVal uid As String)
        Subject = If(message.Subject, "")
        From = message.From.ToString()
        [To] = message.To.ToString()
        UniqueID = uid
        ' Lines end in CRLF as in the mail (the program splits on it); MailKit hands on LF alone.
        Body = If(message.TextBody, If(message.HtmlBody, "")).Replace(vbCrLf, vbLf).Replace(vbLf, vbCrLf)
        For Each part As MimeKit.MimeEntity In message.Attachments
            Attachments.Add(New EMailAttachment(part))
        Next
    End Sub
End Class

Public Class EMailAttachment
    Private ReadOnly Part As MimeKit.MimeEntity

    Friend Sub New(ByVal part As MimeKit.MimeEntity)
        Me.Part = part
    End Sub

    Public ReadOnly Property Filename As String
        Get
            Return If(Part.ContentDisposition?.FileName, If(Part.ContentType.Name, "attachment"))
        End Get
    End Property

    Public Sub SaveToFile(ByVal Path As String)
        Using stream As IO.Stream = IO.File.Create(Path)
            If TypeOf Part Is MimeKit.MimePart Then
                DirectCast(Part, MimeKit.MimePart).Content.DecodeTo(stream)
            Else
                DirectCast(Part, MimeKit.MessagePart).Message.WriteTo(stream)
            End If
        End Using
    End Sub
End Class
