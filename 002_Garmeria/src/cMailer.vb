' Builds one email at a time and sends it by SMTP in the background, recording each outcome in
' result tables and writing an XML log when a batch is done. NewMail creates the message held in
' MailMessage and Recip and raises iMailCount; AddRecipient, AddAttachments, AddBodyFromTemplate
' and EmbedImages then change that same message, so they must follow NewMail and precede SendMail.
' SendMail either records a refusal or passes the message to SendMailNow, which starts an
' asynchronous send whose completion SendComplete handles. Callers raise iFail or iSuccess, and
' when their sum reaches iMailCount, State returns to Ready and SaveLog writes ResTbl.
Imports System.Net.Mail
Imports System.Net
Imports mshtml
Public Class cMailer

    ''' <summary>
    ''' Supplied by the caller with the contact columns; AddError copies a failed contact's fields
    ''' into it by column name and sets its Result column, and skips the copy without error when the
    ''' table is Nothing.
    ''' </summary>
    Public Property ErrContacts As DataTable


    ''' <summary>
    ''' Busy is set when a send starts; Ready once every counted message has been processed.
    ''' </summary>
    Public Enum eState
        Busy = 1
        Ready = 2
    End Enum

    Public Property State As eState

    ''' <summary>
    ''' Recipient of the message NewMail built last; a later NewMail replaces it, which is why
    ''' SendMailNow stores it with each send.
    ''' </summary>
    Private Property Recip As MailAddress 'Message Recipient
    ''' <summary>
    ''' Counts the messages built by NewMail and the contacts refused before one was built. When
    ''' MailsProcessed reaches this number the batch is finished and the results log is written.
    ''' </summary>
    Public Property iMailCount As Integer 'Recipient Count
    Public Property ErrTbl As DataTable
    ''' <summary>
    ''' Unlike ErrTbl, Result here holds "Success" or "Fail" and Status holds the failure reason;
    ''' Body holds the logged message body.
    ''' </summary>
    Public Property ResTbl As DataTable
    ''' <summary>
    ''' iSuccess and iFail are raised only by SendComplete and the blocked branch of SendMail;
    ''' MailsProcessed adds them.
    ''' </summary>
    Public Property iSuccess As Integer
    Public Property iFail As Integer
    ''' <summary>
    ''' Zero or less leaves the port to SmtpClient's default; see GetMailer.
    ''' </summary>
    Public Property Port As Integer

    ''' <summary>
    ''' These setters only store a changed value; nothing else reacts to the change.
    ''' </summary>
    Public Property Server As String
        Get
            Return Me._Server
        End Get
        Set(ByVal value As String)
            If Me._Server <> value Then
                Me._Server = value

            End If
        End Set
    End Property
    Public Property Username As String
        Get
            Return Me._Username
        End Get
        Set(ByVal value As String)
            If Me._Username <> value Then
                Me._Username = value
            End If
        End Set
    End Property
    Public Property Password As String
        Get
            Return Me._Password
        End Get
        Set(ByVal value As String)
            If Me._Password <> value Then

                Me._Password = value
            End If
        End Set
    End Property
    Public Property Domain As String
        Get
            Return Me._Domain
        End Get
        Set(ByVal value As String)
            If Me._Domain <> value Then

                Me._Domain = value

            End If
        End Set
    End Property

    Public Property MailMessage As System.Net.Mail.MailMessage
        Get
            Return Me._MailMessage
        End Get
        Set(ByVal value As System.Net.Mail.MailMessage)
            If Not Me._MailMessage Is value Then
                Me._MailMessage = value

            End If
        End Set
    End Property

    Public Property MailServer As eMailServer
        Get
            Return Me._MailServer
        End Get
        Set(ByVal value As eMailServer)
            If Me._MailServer <> value Then
                Me._MailServer = value

            End If
        End Set
    End Property


    Private _Server As String
    Private _Username As String
    Private _Password As String
    Private _Domain As String

    Private _MailMessage As MailMessage
    Private _MailServer As eMailServer
    Public Enum eMailServer
        Exchange = 1
        General = 2
    End Enum

    ''' <summary>
    ''' Created again on each UploadImagesLocal call; its Tick handler advances T.
    ''' </summary>
    Private WithEvents Timer1 As Timer


    Public Enum eEmailType

        Text = 1
        HTML = 2

    End Enum
    'Function to create a new Email
    Public Sub NewMail(ByVal SenderName As String, ByVal SenderEmail As String, ByVal ToName As String, ByVal ToAddress As String, _
    ByVal Subject As String, Optional ByVal Body As String = "", Optional EmailType As eEmailType = eEmailType.Text)
        ' An invalid address makes MailAddress throw here, before the message is built and before
        ' iMailCount is raised, so this method does not count a rejected contact.
        Recip = New MailAddress(ToAddress, ToName)
        Dim Sender As New MailAddress(SenderEmail, SenderName)

        MailMessage = New MailMessage(Sender, Recip)

        With MailMessage

            ' Only CR-LF pairs are removed; a bare CR or LF is left as is.
            .Subject = Replace(Subject, vbCrLf, "")
            .Body = Body
        End With

        ' Any other EmailType value leaves IsBodyHtml at its default of False.
        Select Case EmailType
            Case eEmailType.Text
                MailMessage.IsBodyHtml = False
            Case eEmailType.HTML
                MailMessage.IsBodyHtml = True

        End Select

        iMailCount += 1 'increment Email Count
    End Sub
    Public Sub EmbedImages(Images As Collection)


        ' The HTML view is made from the body as it is now, so Body must be final before this
        ' call; later body changes do not reach this view. Each image's ContentId must match a
        ' "cid:" reference in that HTML for the image to show inline.
        Dim alternateView2 As AlternateView = AlternateView.CreateAlternateViewFromString(MailMessage.Body, Nothing, Net.Mime.MediaTypeNames.Text.Html)

        Dim I As frmMain.EmbeddedImage

        For Each I In Images

            ' A missing image file makes LinkedResource throw; nothing here catches it.
            Dim res As LinkedResource = New LinkedResource(I.Path)

            res.ContentId = I.ContentId
            alternateView2.LinkedResources.Add(res)
        Next
        MailMessage.AlternateViews.Add(alternateView2)

    End Sub
    'Function to send a new Email
    Public Function SendMail(ByVal R As DataRow) As String
        ' Needs a message built by NewMail: its first To address decides whether the contact is
        ' refused, and a refused message is counted as failed without being sent.
        If IsEmailBlocked(MailMessage.To(0).Address) = True Then
            iFail += 1
            AddError(MailMessage.Subject, Recip.DisplayName.ToString, Recip.Address.ToString, "Email Blocked", MailMessage.Body, R)
            ' A refused message gets no SendComplete, so the batch end is checked here. Example:
            ' iMailCount 3, iSuccess 2, this refusal makes iFail 1, the sum is 3, so State becomes
            ' Ready and the log is written.
            If MailsProcessed() = iMailCount Then
                State = eState.Ready
                SaveLog(ResTbl)
            End If

        Else
            State = eState.Busy
            If MailMessage Is Nothing Then
                If MailsProcessed() = iMailCount Then
                    State = eState.Ready
                    SaveLog(ResTbl)
                End If
                Return "Email not instantiated"

            End If
            ' Returns as soon as the send starts; SendComplete records the outcome later. This
            ' path and the blocked path return Nothing, since only the missing-message case has a
            ' Return.
            SendMailNow(R)
        End If
    End Function
    'Adds Attachments to Mail Object
    Public Sub AddAttachments(Attachments As Collection)
        ' Without a message this does nothing. A path that cannot be attached raises error 902 and
        ' ends the loop, leaving earlier attachments on the message.
        If MailMessage Is Nothing Then Exit Sub

        Dim A As frmMain.Attachment

        For Each A In Attachments
            Dim attachment As System.Net.Mail.Attachment
            Try
                attachment = New System.Net.Mail.Attachment(A.Path)
                MailMessage.Attachments.Add(attachment)
            Catch ex As Exception
                Err.Raise(902, ex.Source, "Error adding attchments")

            End Try
        Next
    End Sub
    'Adds Recipient to Mail Object
    Public Sub AddRecipient(ByVal Name As String, ByVal Address As String)
        If MailMessage Is Nothing Then Exit Sub

        Try
            ' This local Recip hides the property, so Recip keeps the NewMail recipient and only
            ' that one is named in the results.
            Dim Recip As New MailAddress(Address, Name)
            MailMessage.To.Add(Recip)
        Catch ex As Exception
            Err.Raise(903, ex.Source, "Error adding recipient")
        End Try
    End Sub

    'Adds Body to mail object
    Public Sub AddBodyFromTemplate(ByVal FileName As String)
        If MailMessage Is Nothing Then Exit Sub

        Try
            ' An unreadable template raises error 904.
            MailMessage.Body = ReadFile(FileName)
        Catch ex As Exception
            Err.Raise(904, ex.Source, "Error adding body from template")
        End Try
    End Sub
    ''' <summary>
    ''' Returns the whole file text; an error opening or reading it reaches the caller.
    ''' </summary>
    Private Function ReadFile(ByVal FileName As String)
        Try
            Dim sr As System.IO.StreamReader
            ' File.OpenText reads the file as UTF-8.
            sr = System.IO.File.OpenText(FileName)
            Dim Body As String = sr.ReadToEnd
            sr.Close()
            Return Body
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Port, MailServer and ErrContacts are not set here and keep their defaults until the caller
    ''' assigns them.
    ''' </summary>
    Public Sub New(ByVal Server As String, ByVal Username As String, ByVal Password As String, Optional ByVal Domain As String = "")
        Me.Server = Server
        Me.Username = Username
        Me.Password = Password
        Me.Domain = Domain

        CreateErrTbl()
        CreateResTbl()
    End Sub


    Public Sub CreateErrTbl()
        ErrTbl = New DataTable
        ErrTbl.Columns.Add("Subject")
        ErrTbl.Columns.Add("Name")
        ErrTbl.Columns.Add("Email")
        ErrTbl.Columns.Add("Result")

    End Sub

    Public Sub CreateResTbl()
        ResTbl = New DataTable
        ResTbl.Columns.Add("Subject")
        ResTbl.Columns.Add("Name")
        ResTbl.Columns.Add("Email")
        ResTbl.Columns.Add("Result")
        ResTbl.Columns.Add("Status")

        ResTbl.Columns.Add("Body")
    End Sub

    Public Sub AddError(Subject As String, ByVal Name As String, ByVal Email As String, ByVal Result As String, Optional Body As String = "", Optional ByVal R As DataRow = Nothing)
        Dim DC As DataColumn

        ' Each failure gives up to three rows: one in ErrTbl, one in ResTbl marked "Fail" with the
        ' reason in Status, and a copy of the contact in ErrContacts.
        Dim NewRow As DataRow = ErrTbl.NewRow
        NewRow.Item("Subject") = Subject
        NewRow.Item("Name") = Name
        NewRow.Item("Email") = Email
        NewRow.Item("Result") = Result
        ErrTbl.Rows.Add(NewRow) 'Add to error table

        NewRow = ResTbl.NewRow

        NewRow.Item("Subject") = Subject
        NewRow.Item("Name") = Name
        NewRow.Item("Email") = Email
        NewRow.Item("Status") = Result
        NewRow.Item("Result") = "Fail"
        Try
            ' The logged body is the mail's own (the passed Body, else the message body) with its
            ' images copied locally; failing that, the passed Body, the message body, or "".
            NewRow.Item("Body") = UploadImagesLocal(If(Body <> "", Body, MailMessage.Body))
        Catch ex As Exception
            If Body <> "" Then
                NewRow.Item("Body") = Body
            Else
                Try
                    NewRow.Item("Body") = MailMessage.Body
                Catch ex1 As Exception
                    NewRow.Item("Body") = ""
                End Try
            End If
        End Try
        ResTbl.Rows.Add(NewRow)
        Try
            Try
                ' If ErrContacts is Nothing, NewRow throws and the outer Catch skips the copy. If
                ' R is Nothing or lacks a column, the column loop stops at that column but the row
                ' is still added with Result set.
                NewRow = ErrContacts.NewRow
                Try
                    For Each DC In ErrContacts.Columns
                        NewRow(DC.ColumnName) = R(DC.ColumnName).ToString
                    Next
                Catch ex As Exception

                End Try
                NewRow.Item("Result") = Result

                ErrContacts.Rows.Add(NewRow)
            Catch ex As Exception

            End Try

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' The body is logged with its images copied locally when UploadImagesLocal succeeds, else as
    ''' passed.
    ''' </summary>
    Public Sub AddSuccess(Subject As String, ByVal Name As String, ByVal Email As String, ByVal Body As String)
        Dim NewRow As DataRow = ResTbl.NewRow

        NewRow.Item("Subject") = Subject
        NewRow.Item("Name") = Name
        NewRow.Item("Email") = Email
        NewRow.Item("Status") = ""

        NewRow.Item("Result") = "Success"
        Try
            NewRow.Item("Body") = UploadImagesLocal(Body)
        Catch ex As Exception
            NewRow.Item("Body") = Body
        End Try

        Try
            ResTbl.Rows.Add(NewRow)
        Catch ex As Exception
            ' A failed row add is shown to the user instead of being raised.
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Counts finished messages of both outcomes, including refusals recorded by SendMail.
    ''' </summary>
    Friend Function MailsProcessed() As Integer
        Return iFail + iSuccess
    End Function

    Public Sub SaveLog(ByVal ResTbl As DataTable)

        Dim Ds As New DataSet
        ' A copy is added because a DataTable can belong to only one DataSet; ResTbl itself stays
        ' free to be logged again.
        Ds.Tables.Add(ResTbl.Copy)

        ' The name has minute resolution, so two logs saved in the same minute share one file
        ' name. Failures to create the folder or write the file are ignored.
        Dim Path As String = GetLogPath() & GetTimeStamp() & ".log"

        If IO.Directory.Exists(GetLogPath) = False Then
            Try
                IO.Directory.CreateDirectory(GetLogPath)
            Catch ex As Exception

            End Try

        End If


        Try
            Ds.WriteXml(Path)
        Catch ex As Exception

        End Try

    End Sub
    Public Sub SaveTemplate(Body As String)
        Dim Path As String = GetLogPath() & GetTimeStamp() & ".tpl"

        If IO.Directory.Exists(GetLogPath) = False Then
            Try
                IO.Directory.CreateDirectory(GetLogPath)
            Catch ex As Exception

            End Try

        End If

        ' Unlike SaveLog, an error writing the template reaches the caller.
        IO.File.WriteAllText(Path, Body)

    End Sub
    Public Function GetTimeStamp() As String

        ' Month and day parts are not zero-padded. For example, March gives "_3_", so names do not
        ' sort in time order.
        Return Now.Year & "_" & Now.Month & "_" & Now.Day & "_" & _
                             Format(Now, "HHmm")
    End Function

    Public Function GetLogPath() As String
        ' The trailing backslash lets callers append a file name directly.
        Return System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\Garmeria\logs\"

    End Function


    Public Function UploadImagesLocal(ByVal HTML As String) As String

        Dim H As New HTMLDOM(HTML)

        ' T counts one-second ticks. The loop waits about 11 seconds for the document to load,
        ' then stops the timer, gives up and returns Nothing.
        T = 0
        Timer1 = New Timer
        Timer1.Interval = 1000
        Timer1.Enabled = True
        ' DoEvents lets the pending timer ticks run on this thread; without it T would not grow
        ' and the limit of 10 ticks could never be reached.
        Do While H.DocStatus <> HTMLDOM.eDocStatus.Complete

            Application.DoEvents()
            If T > 10 Then
                MsgBox("Unable to embed imags", MsgBoxStyle.Information)
                Timer1.Enabled = False
                Exit Function
            End If
        Loop

        Timer1.Enabled = False

        Dim I As HTMLImg
        For Each I In H.Document.getElementsByTagName("img")

            Dim ImgPath As String = GetFile(I.getAttribute("src").ToString)
            Dim SrcPath As String
            ' Example: an ImgPath of "cid:logo" gives the temp folder's images\logo.png as the
            ' source.
            If ImgPath.IndexOf("cid:") >= 0 Then
                SrcPath = IO.Path.GetTempPath & "images\" & ImgPath.Replace("cid:", "") & ".png"

            Else
                SrcPath = IO.Path.GetTempPath & "images\" & GetFile(I.getAttribute("src"))

            End If

            Dim ImageUrl As String
            Dim ImgDir As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\garmeria\images\"
            ' Collapses a doubled separator if the application-data path already ends with one.
            ImgDir = ImgDir.Replace("\\", "\")
            Dim FileName As String
            If IO.Directory.Exists(ImgDir) = False Then
                Try
                    IO.Directory.CreateDirectory(ImgDir)

                Catch ex As Exception

                End Try
            End If
            ImgDir = ImgDir & GetUniqueImgName()


            FileName = ImgDir

            Try
                ' A failed copy is ignored, and the src below still points at the intended target
                ' path.
                IO.File.Copy(SrcPath, FileName)
            Catch ex As Exception

            End Try

            ImageUrl = My.Settings.UploadURL.Trim & GetFile(FileName)

            I.setAttribute("src", "File:///" & FileName, 1)
        Next

        Return H.docBodyInnerHtml

    End Function
    ''' <summary>
    ''' Shared between UploadImagesLocal, which resets it, and Timer1_Tick, which raises it.
    ''' </summary>
    Dim T As Integer
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        T += 1
    End Sub

    'Function to get Client mailer
    Public Function GetMailer() As SmtpClient
        ' A new client is built for each send; SmtpClient allows only one pending SendAsync at a
        ' time, so a fresh client lets sends overlap.
        Dim client As SmtpClient

        If Port > 0 Then
            client = New SmtpClient(Server, Port)
        Else
            client = New SmtpClient(Server)
        End If

        client.Credentials = New NetworkCredential(Username, Password, Domain)

        client.DeliveryMethod = SmtpDeliveryMethod.Network
        Try
            ' If the SSL setting cannot be read, EnableSsl keeps its default of False.
            client.EnableSsl = My.Settings.SSL
        Catch ex As Exception

        End Try

        ' 60000 milliseconds is one minute.
        client.Timeout = 60000
        GetMailer = client

    End Function

    'Function to send a Mail Now
    Public Sub SendMailNow(ByVal R As DataRow)

        ' The user state carries this send's recipient, row and message, since the next NewMail
        ' replaces Recip and MailMessage before this send ends.
        Dim UserState As New Collection
        Dim Client As SmtpClient = GetMailer()
        ' VB Collections are 1-based: item 1 is the recipient, item 2 the source row and item 3
        ' the message. SendComplete reads them back in that order.
        UserState.Add(Recip)
        UserState.Add(R)
        UserState.Add(MailMessage)

        ' The handler is attached before the send starts: attached after it, a send that ends at
        ' once (a refused connection) finished unseen and the run waited for it for ever.
        AddHandler Client.SendCompleted, AddressOf SendComplete
        Client.SendAsync(MailMessage, UserState)


    End Sub

    Public Sub SendComplete(ByVal Sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)
        ' Sends started on the sending thread end on pool threads, several at once: one at a time
        ' here, or they add rows and copy the tables for the log together and fail.
        SyncLock Me
        Dim recipient As Mail.MailAddress
        Dim R As DataRow
        Dim Message As MailMessage = Nothing
        Try
            Dim ClientUserState As Object = e.UserState
            ' The recipient and the message are read from the user state because Recip and
            ' MailMessage may already point at a later message.
            recipient = CType(ClientUserState(1), System.Net.Mail.MailAddress)
            Message = CType(ClientUserState(3), MailMessage)
        Catch ex As Exception

        End Try
        Try
            Dim ClientUserState As Object = e.UserState
            ' Read in its own Try so a failure reading the row does not lose the recipient and
            ' message read above, and vice versa.
            R = CType(ClientUserState(2), DataRow)
        Catch ex As Exception

        End Try

        Try
            ' A cancelled send counts as failed with "Cancelled" as its reason; GoTo skips the
            ' success branch.
            If e.Cancelled Then
                iFail += 1
                AddError(Message.Subject, recipient.DisplayName.ToString, recipient.Address.ToString, "Cancelled", Message.Body, R)
                GoTo Done
            End If
        Catch ex As Exception

        End Try

        Try
            ' A failed send records the exception's message as the reason, for example the
            ' SmtpException from a refused connection.
            If Not (e.Error Is Nothing) Then
                iFail += 1
                AddError(Message.Subject, recipient.DisplayName.ToString, recipient.Address.ToString, e.Error.Message, Message.Body, R)
                GoTo Done
            End If
        Catch ex As Exception

        End Try

        iSuccess += 1
        AddSuccess(Message.Subject, recipient.DisplayName.ToString, recipient.Address.ToString, Message.Body)
Done:
        ' Example: with iMailCount 4, the completion that makes iSuccess plus iFail reach 4 sets
        ' State to Ready and writes the log.
        If MailsProcessed() >= iMailCount Then
            State = eState.Ready
            SaveLog(ResTbl)
        End If
        End SyncLock
    End Sub
End Class
