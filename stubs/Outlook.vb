' Stand-in for Outlook (Outlook.Application, reached through CreateObject) and the Redemption
' classes SafeMailItem, SafeContactItem and MAPIUtils, with just the members the program calls.
' The mailbox is a folder on this machine, named by GARMERIA_OUTLOOK_STORE (default: Garmeria/
' Personal Folders under the user's application data). Each *.csv file in it is a contacts folder
' (header: contact property names such as FullName, Email1Address); each subfolder is a mail folder
' of .eml files (Inbox, Drafts, Outbox, Sent). An EntryID is the path inside the mailbox. Send puts
' the message into Outbox, and delivery moves it to Sent unless the mailbox is offline (a file
' "offline" in it). Messages are read and written with MimeKit.
Imports System.IO
Imports System.Linq
Imports System.Reflection
Imports System.Runtime.InteropServices

Namespace Outlook
    <ProgId("Outlook.Application")>
    Public Class Application
        ''' <summary>
        ''' The Type argument is ignored and a new namespace is returned on each call. Outlook
        ''' supports only "MAPI" here.
        ''' </summary>
        Public Function GetNamespace(ByVal Type As String) As [NameSpace]
            Return New [NameSpace]
        End Function

        Public ReadOnly Property Session As [NameSpace]
            Get
                Return New [NameSpace]
            End Get
        End Property

        ''' <summary>Item type 0 is a mail item.</summary>
        Public Function CreateItem(ByVal ItemType As Integer) As Object
            ' Outlook's CreateItem also makes contacts, appointments, tasks and other item types,
            ' but this stub throws for every type except 0.
            If ItemType <> 0 Then Throw New ArgumentException("Only mail items (0) can be created")
            Return New MailItem
        End Function

        Public Function ActiveExplorer() As Explorer
            ' Outlook's ActiveExplorer gives Nothing when no explorer window is open. This stub
            ' always returns an Explorer, so a caller's Nothing check never fires.
            Return New Explorer("")
        End Function
    End Class

    Public Class [NameSpace]
        ''' <summary>The mailbox folder, created when missing.</summary>
        Friend Shared Function Store() As String
            Dim root As String = Environment.GetEnvironmentVariable("GARMERIA_OUTLOOK_STORE")
            If String.IsNullOrEmpty(root) Then root = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "Garmeria", "Personal Folders")
            Return Directory.CreateDirectory(root).FullName
        End Function

        Friend Shared Function MailFolder(ByVal Name As String) As String
            Return Directory.CreateDirectory(Path.Combine(Store(), Name)).FullName
        End Function

        ''' <summary>Moves the Outbox to Sent, unless offline.</summary>
        Friend Shared Sub Deliver()
            If New [NameSpace]().Offline Then Exit Sub
            For Each f As String In Directory.GetFiles(MailFolder("Outbox"), "*.eml")
                File.Move(f, Path.Combine(MailFolder("Sent"), Path.GetFileName(f)))
            Next
        End Sub

        Public ReadOnly Property Folders As Items
            Get
                Return New Items({New MAPIFolder("")})
            End Get
        End Property

        Public ReadOnly Property Offline As Boolean
            Get
                Return File.Exists(Path.Combine(Store(), "offline"))
            End Get
        End Property

        Public Function GetFolderFromID(ByVal EntryID As String) As MAPIFolder
            If Not File.Exists(Path.Combine(Store(), EntryID)) AndAlso Not Directory.Exists(Path.Combine(Store(), EntryID)) Then Throw New COMException("No folder " & EntryID)
            Return New MAPIFolder(EntryID)
        End Function

        ''' <summary>Only 6, the Inbox, is a default folder here.</summary>
        Public Function GetDefaultFolder(ByVal FolderType As Integer) As MAPIFolder
            ' Outlook also has default folders such as Outbox, Sent Items, Drafts and Contacts,
            ' but here every type except 6 throws, even though Drafts, Outbox and Sent exist as
            ' mail folders.
            If FolderType <> 6 Then Throw New COMException("No default folder " & FolderType)
            MailFolder("Inbox")
            Return New MAPIFolder("Inbox")
        End Function

        Public Function GetItemFromID(ByVal EntryID As String) As Object
            ' An EntryID that names no file fails inside MimeKit's Load with a file error, not
            ' with the COMException that Outlook raises for an unknown id.
            Return New MailItem(EntryID)
        End Function
    End Class

    ''' <summary>A contacts file (DefaultItemType 2) or a mail folder (0).</summary>
    Public Class MAPIFolder
        Public ReadOnly EntryID As String

        Friend Sub New(ByVal EntryID As String)
            Me.EntryID = EntryID
        End Sub

        Private ReadOnly Property FullPath As String
            Get
                Return Path.Combine([NameSpace].Store(), EntryID)
            End Get
        End Property

        Public ReadOnly Property Name As String
            Get
                If File.Exists(FullPath) Then Return Path.GetFileNameWithoutExtension(FullPath)
                Return Path.GetFileName(FullPath.TrimEnd(Path.DirectorySeparatorChar))
            End Get
        End Property

        Public ReadOnly Property Parent As Object
            Get
                If EntryID = "" Then Return New [NameSpace]
                Return New MAPIFolder(Path.GetDirectoryName(EntryID))
            End Get
        End Property

        Public ReadOnly Property DefaultItemType As Integer
            Get
                Return If(File.Exists(FullPath), 2, 0)
            End Get
        End Property

        Public ReadOnly Property Folders As Items
            Get
                Dim list As New List(Of Object)
                If Directory.Exists(FullPath) Then
                    For Each p As String In Directory.GetDirectories(FullPath).Concat(Directory.GetFiles(FullPath, "*.csv")).OrderBy(Function(x) x)
                        list.Add(New MAPIFolder(Path.Combine(EntryID, Path.GetFileName(p))))
                    Next
                End If
                Return New Items(list)
            End Get
        End Property

        Public ReadOnly Property Items As Items
            Get
                Dim list As New List(Of Object)
                If File.Exists(FullPath) Then
                    Using csv As New FileIO.TextFieldParser(FullPath)
                        csv.SetDelimiters(",")
                        Dim names() As String = csv.ReadFields()
                        Do Until csv.EndOfData
                            list.Add(New ContactItem(names, csv.ReadFields()))
                        Loop
                    End Using
                Else
                    For Each p As String In Directory.GetFiles(FullPath, "*.eml").OrderBy(Function(x) x)
                        list.Add(New MailItem(Path.Combine(EntryID, Path.GetFileName(p))))
                    Next
                End If
                Return New Items(list)
            End Get
        End Property
    End Class

    ''' <summary>Folders, Items and Attachments: Count, a 1-based index and For Each.</summary>
    Public Class Items
        Implements IEnumerable
        Protected ReadOnly List As New List(Of Object)

        Friend Sub New(ByVal Members As IEnumerable(Of Object))
            List.AddRange(Members)
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return List.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal Index As Integer) As Object
            Get
                Return List(Index - 1)
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return List.GetEnumerator()
        End Function
    End Class

    Public Class Attachments
        Inherits Items

        Friend Sub New()
            MyBase.New({})
        End Sub

        Public Function Add(ByVal Source As String) As Attachment
            Dim a As New Attachment With {.FileName = Path.GetFileName(Source), .Data = File.ReadAllBytes(Source)}
            List.Add(a)
            Return a
        End Function

        Friend Sub Include(ByVal a As Attachment)
            List.Add(a)
        End Sub
    End Class

    Public Class Attachment
        Friend Const PR_ATTACH_MIME_TAG As Integer = &H370E001E, PR_ATTACH_CONTENT_ID As Integer = &H3712001E
        Public FileName As String
        Friend Data() As Byte
        Private ReadOnly Values As New Dictionary(Of Integer, Object)

        ''' <summary>MAPI properties by tag; the MIME type and content id go into the message.</summary>
        Public Property Fields(ByVal Tag As Integer) As Object
            Get
                Return If(Values.ContainsKey(Tag), Values(Tag), Nothing)
            End Get
            Set(ByVal value As Object)
                Values(Tag) = value
            End Set
        End Property

        Public Sub SaveAsFile(ByVal Target As String)
            File.WriteAllBytes(Target, Data)
        End Sub
    End Class

    ''' <summary>A mail (Class 43) or a delivery report (46) held as an .eml file once saved.</summary>
    Public Class MailItem
        Public [To], Subject, Body, HTMLBody, SenderEmailAddress, EntryID As String
        Public Importance As Integer = 1
        Public [Class] As Integer = 43
        Public Attachments As New Attachments
        Private Values As New Dictionary(Of Integer, Object)
        Private Shared ReadOnly NamedIDs As New List(Of String)

        Public Sub New()
        End Sub

        Friend Sub New(ByVal EntryID As String)
            Me.EntryID = EntryID
            Dim m As MimeKit.MimeMessage = MimeKit.MimeMessage.Load(Path.Combine([NameSpace].Store(), EntryID))
            [To] = String.Join("; ", m.To.Mailboxes.Select(Function(x) x.Address))
            Subject = m.Subject
            ' Outlook gives bodies with CRLF line ends (the bounce scan splits on them).
            Body = If(m.TextBody, "").Replace(vbCrLf, vbLf).Replace(vbLf, vbCrLf)
            HTMLBody = m.HtmlBody
            SenderEmailAddress = m.From.Mailboxes.Select(Function(x) x.Address).FirstOrDefault()
            Importance = m.Importance
            If TypeOf m.Body Is MimeKit.MultipartReport Then [Class] = 46
            For Each part As MimeKit.MimeEntity In m.BodyParts
                ' A report's status and returned message (message/*) are attachments as well.
                If Not part.IsAttachment AndAlso part.ContentId Is Nothing AndAlso part.ContentType.MediaType <> "message" Then Continue For
                Dim a As New Attachment With {.FileName = If(part.ContentDisposition?.FileName, If(part.ContentType.Name, "attachment" & Attachments.Count + 1 & If(TypeOf part Is MimeKit.MessagePart, ".eml", ".txt")))}
                Using s As New MemoryStream
                    If TypeOf part Is MimeKit.MessagePart Then CType(part, MimeKit.MessagePart).Message.WriteTo(s) Else CType(part, MimeKit.MimePart).Content.DecodeTo(s)
                    a.Data = s.ToArray()
                End Using
                a.Fields(Attachment.PR_ATTACH_MIME_TAG) = part.ContentType.MimeType
                a.Fields(Attachment.PR_ATTACH_CONTENT_ID) = part.ContentId
                Attachments.Include(a)
            Next
        End Sub

        Public Property Fields(ByVal Tag As Integer) As Object
            Get
                Return If(Values.ContainsKey(Tag), Values(Tag), Nothing)
            End Get
            Set(ByVal value As Object)
                Values(Tag) = value
            End Set
        End Property

        ''' <summary>The tag of a named property: its number in the high word, type bits left 0.</summary>
        Public Function GetIDsFromNames(ByVal PropSet As String, ByVal ID As Object) As Integer
            Dim name As String = PropSet.ToUpper & "/" & ID.ToString
            If Not NamedIDs.Contains(name) Then NamedIDs.Add(name)
            Return (&H8000 + NamedIDs.IndexOf(name)) << 16
        End Function

        ''' <summary>Saves into Drafts (or where the item already is).</summary>
        Public Sub Save()
            If EntryID = "" Then EntryID = Path.Combine("Drafts", Guid.NewGuid.ToString("N") & ".eml")
            [NameSpace].MailFolder(Path.GetDirectoryName(EntryID))
            Write(Path.Combine([NameSpace].Store(), EntryID))
        End Sub

        ''' <summary>No window here: the item is saved into Drafts to be looked at.</summary>
        Public Sub Display()
            Save()
        End Sub

        Public Sub Send()
            If String.IsNullOrEmpty([To]) Then Throw New COMException("There must be at least one name in the To box")
            Write(Path.Combine([NameSpace].MailFolder("Outbox"), Guid.NewGuid.ToString("N") & ".eml"))
            If EntryID <> "" Then Delete()
            ' Delivery here is immediate: when Send returns, the message is already in Sent unless
            ' the mailbox is offline, whereas Outlook sends from the Outbox in the background.
            [NameSpace].Deliver()
        End Sub

        Public Sub Delete()
            File.Delete(Path.Combine([NameSpace].Store(), EntryID))
        End Sub

        Private Sub Write(ByVal Target As String)
            Dim b As New MimeKit.BodyBuilder With {.TextBody = Body, .HtmlBody = HTMLBody}
            For Each a As Attachment In Attachments
                Dim cid As Object = a.Fields(Attachment.PR_ATTACH_CONTENT_ID)
                Dim type As MimeKit.ContentType = MimeKit.ContentType.Parse(If(a.Fields(Attachment.PR_ATTACH_MIME_TAG), MimeKit.MimeTypes.GetMimeType(a.FileName)))
                ' Until there is an HTML body, an image with a content id is kept as an attachment.
                Dim part As MimeKit.MimeEntity = If(cid Is Nothing OrElse HTMLBody Is Nothing, b.Attachments.Add(a.FileName, a.Data, type), b.LinkedResources.Add(a.FileName, a.Data, type))
                If cid IsNot Nothing Then part.ContentId = cid
            Next
            Dim m As New MimeKit.MimeMessage With {.Subject = If(Subject, ""), .Importance = Importance, .Body = b.ToMessageBody()}
            If Not String.IsNullOrEmpty([To]) Then m.To.AddRange(MimeKit.InternetAddressList.Parse([To].Replace(";", ",")))
            If Not String.IsNullOrEmpty(SenderEmailAddress) Then m.From.Add(MimeKit.MailboxAddress.Parse(SenderEmailAddress))
            m.WriteTo(Target)
        End Sub
    End Class

    ''' <summary>A row of a contacts file (Class 40); columns not named here are left out.</summary>
    Public Class ContactItem
        Public [Class] As Integer = 40
        ''' <summary>
        ''' Outlook's Birthday is a Date, but here it is a String like every other field, filled
        ''' from the CSV text as it stands.
        ''' </summary>
        Public Birthday, BusinessAddress, BusinessAddressCity, BusinessAddressCountry, BusinessAddressPostalCode,
            BusinessAddressState, BusinessAddressStreet, BusinessTelephoneNumber, CompanyMainTelephoneNumber, CompanyName,
            Department, Email1Address, Email1DisplayName, Email2Address, Email2DisplayName, FirstName, FullName, Gender,
            Hobby, Home2TelephoneNumber, HomeAddress, HomeAddressCity, HomeAddressCountry, HomeAddressPostalCode,
            HomeAddressState, HomeAddressStreet, HomeTelephoneNumber, Initials, JobTitle, LastName, MailingAddress,
            MailingAddressCity, MailingAddressCountry, MailingAddressPostalCode, MailingAddressPostOfficeBox,
            MailingAddressState, MailingAddressStreet, MobileTelephoneNumber, Title, WebPage As String

        Public Sub New()
        End Sub

        Friend Sub New(ByVal Names() As String, ByVal Values() As String)
            For i As Integer = 0 To Math.Min(Names.Length, Values.Length) - 1
                Dim f As FieldInfo = GetType(ContactItem).GetField(Names(i).Trim, BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.IgnoreCase)
                If f IsNot Nothing AndAlso f.FieldType Is GetType(String) Then f.SetValue(Me, Values(i))
            Next
        End Sub
    End Class

    ''' <summary>ActiveExplorer, its CommandBars and their Controls; only File / Work Offline acts.</summary>
    Public Class Explorer
        Private ReadOnly Name As String

        Friend Sub New(ByVal Name As String)
            Me.Name = Name
        End Sub

        Public Function CommandBars(ByVal Bar As String) As Explorer
            Return New Explorer(Bar)
        End Function

        Public Function Controls(ByVal Control As String) As Explorer
            Return New Explorer(Name & "/" & Control)
        End Function

        ''' <summary>Work Offline toggles the mode; going online delivers the Outbox.</summary>
        Public Sub Execute()
            If Name <> "File/Work Offline" Then Throw New COMException("No command " & Name)
            Dim marker As String = Path.Combine([NameSpace].Store(), "offline")
            If File.Exists(marker) Then File.Delete(marker) Else File.WriteAllText(marker, "")
            [NameSpace].Deliver()
        End Sub
    End Class
End Namespace

Namespace Redemption
    ''' <summary>Reads and writes the mail item it is given (Item), without security prompts.</summary>
    <ProgId("Redemption.SafeMailItem")>
    Public Class SafeMailItem
        Inherits Outlook.MailItem
        Private Wrapped As Object

        Public Property Item As Object
            Get
                Return Wrapped
            End Get
            Set(ByVal value As Object)
                Wrapped = value
                ' The fields are copied once, when Item is set. Later changes to the wrapped item
                ' do not show here, and changes made here do not reach it. Redemption's safe items
                ' differ: they read and write the wrapped item itself.
                For Each f As FieldInfo In GetType(Outlook.MailItem).GetFields(BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Instance)
                    f.SetValue(Me, f.GetValue(value))
                Next
            End Set
        End Property
    End Class

    <ProgId("Redemption.SafeContactItem")>
    Public Class SafeContactItem
        Inherits Outlook.ContactItem
        Private Wrapped As Object

        Public Property Item As Object
            Get
                Return Wrapped
            End Get
            Set(ByVal value As Object)
                Wrapped = value
                ' As in SafeMailItem, the public fields are copied only when Item is set and are
                ' not kept in step with the wrapped contact.
                For Each f As FieldInfo In GetType(Outlook.ContactItem).GetFields()
                    f.SetValue(Me, f.GetValue(value))
                Next
            End Set
        End Property
    End Class

    <ProgId("Redemption.MAPIUtils")>
    Public Class MAPIUtils
        Public Sub DeliverNow()
            ' This only moves the Outbox into Sent, and does nothing while offline. Nothing is
            ' fetched into the Inbox, whereas Redemption's DeliverNow also downloads new messages.
            Outlook.NameSpace.Deliver()
        End Sub
    End Class
End Namespace
