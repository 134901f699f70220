''' <summary>
''' Scans a mailbox for bounce reports and subscribe or unsubscribe requests, and keeps them as an
''' XML table under the user's application-data folder. RetrieveBounces starts RetrieveMailJob on a
''' background thread, which reads mail over POP3 or from the Outlook object's default folder, per
''' the RetrievalMethod setting, and then calls AddBounces. AddBounces classifies each message by
''' subject prefix or keyword lists, extracts failed addresses through GetArrEmails, and merges the
''' rows into the stored file. AddBouncesToBlocked and ProcessSubscriptions later reload that file,
''' apply and remove the rows they handle, and save the rest.
''' </summary>
Public Class cBounces


    ''' <summary>
    ''' Created and logged in only by the POP3 branch of RetrieveMailJob; AddBounces then uses the
    ''' same open connection to fetch and delete messages, so it must run before Quit.
    ''' </summary>
    Private Mailreceiver As POP3Client
    ''' <summary>
    ''' Header list from GetMailList; AddBounces iterates it as EMail objects and uses its Count for
    ''' progress.
    ''' </summary>
    Private ArrEmails As Object

    ''' <summary>
    ''' Filled only in the Outlook branch with the folder items whose Class matched, and read back
    ''' by AddBounces.
    ''' </summary>
    Private OutlookMails As Collection

    ''' <summary>
    ''' Nothing until AddBounces finishes or a caller assigns it, so Bounces and Subscriptions
    ''' cannot be read before then.
    ''' </summary>
    Private _BounceBacks As DataTable


    ''' <summary>
    ''' Sets the filter on the table's shared DefaultView, so it stays on that view after the call;
    ''' ToTable returns a copy holding only rows whose Action is Bounced.
    ''' </summary>
    Public ReadOnly Property Bounces() As DataTable
        Get
            Dim dv As DataView = BounceBacks.DefaultView
            dv.RowFilter = "Action = 'Bounced'"

            Return dv.ToTable
        End Get
    End Property
    ''' <summary>
    ''' Uses the same shared DefaultView as Bounces, so whichever property was read last decides the
    ''' view's filter; returns a copy of the remaining rows.
    ''' </summary>
    Public ReadOnly Property Subscriptions() As DataTable
        Get
            Dim dv As DataView = BounceBacks.DefaultView
            dv.RowFilter = "Action <> 'Bounced'"

            Return dv.ToTable
        End Get
    End Property

    Public Property BounceBacks() As DataTable
        Get
            Return _BounceBacks
        End Get
        Set(ByVal value As DataTable)
            _BounceBacks = value
        End Set
    End Property

    Private _Outlook As Object
    ''' <summary>
    ''' Must be set to an object exposing GetNameSpace before RetrieveBounces when RetrievalMethod
    ''' is not POP3; otherwise the Outlook branch catches the failure and shows its message.
    ''' </summary>
    Public Property Outlook() As Object
        Get
            Return _Outlook
        End Get
        Set(ByVal value As Object)
            _Outlook = value
        End Set
    End Property

    ''' <summary>
    ''' Returns at once; the end of the work is signalled by BouncesAddedComplete, or by LoginFail
    ''' when the POP3 login fails.
    ''' </summary>
    Public Sub RetrieveBounces()
        Dim jobStart As Threading.ThreadStart
        jobStart = AddressOf RetrieveMailJob
        Me.Job = New Threading.Thread(jobStart)
        Me.Job.Start()

    End Sub

    Private _PercComplete As Double
    ''' <summary>
    ''' A fraction from 0 to 1, not a percentage: after 3 of 12 messages it holds 0.25.
    ''' </summary>
    Public Property PercComplete() As Double
        Get
            Return _PercComplete
        End Get
        Set(ByVal value As Double)
            _PercComplete = value
        End Set
    End Property

    Private _StopNow As Boolean
    ''' <summary>
    ''' Checked only by AddBouncesToBlocked and ProcessSubscriptions between rows; the mail
    ''' retrieval loop never reads it.
    ''' </summary>
    Public Property StopNow() As Boolean
        Get
            Return _StopNow
        End Get
        Set(ByVal value As Boolean)
            _StopNow = value
        End Set
    End Property

    ''' <summary>
    ''' Holds the last thread started by RetrieveBounces; a second call replaces the reference
    ''' without waiting for the first thread.
    ''' </summary>
    Public WithEvents Job As Threading.Thread

    Public Event BouncesAddedComplete()
    ''' <summary>
    ''' These events are raised from the worker thread running RetrieveMailJob, so their handlers
    ''' run there rather than on the thread that called RetrieveBounces.
    ''' </summary>
    Public Event EmailAdded(ByVal Email As String, ByVal Action As String, ByVal MailingList As String, ByVal Details As String)
    Public Event PComplete(ByVal Perc As Double)
    Public Event LoginFail()
    ''' <summary>
    ''' Fetches the mail list and hands it to AddBounces; each early exit here returns without
    ''' raising BouncesAddedComplete.
    ''' </summary>
    Private Sub RetrieveMailJob()


        'Login to Server
        If My.MySettings.Default.RetrievalMethod = "POP3" Then

            Try
                Mailreceiver = New POP3Client

                Mailreceiver.RemoteServerAddress = My.MySettings.Default.POPServer
                ' Val turns a blank or non-numeric port into 0, leaving the address without a
                ' suffix; a port of 995 gives "server:995".
                If Val(My.MySettings.Default.POPPort) > 0 Then Mailreceiver.RemoteServerAddress &= ":" & Val(My.MySettings.Default.POPPort)
                Mailreceiver.UserName = My.MySettings.Default.POPUser
                Mailreceiver.Password = My.MySettings.Default.POPPass
                Mailreceiver.IncreaseNetworkCompatible = True


            Catch ex As Exception
                RaiseEvent LoginFail()
                MsgBox("Error logging on to remote server", MsgBoxStyle.Information)
                Exit Sub
            End Try


            ' Login is outside the Try, so only a False result is handled here.
            If Not Mailreceiver.Login Then
                RaiseEvent LoginFail()
                MsgBox("Error logging on to remote server", MsgBoxStyle.Information)
                Exit Sub
            End If

            ' Headers only; bodies are fetched later in AddBounces, and only for messages that
            ' match a rule.
            ArrEmails = Mailreceiver.GetMailList(True)
            'Get List of Mail

        Else
            OutlookMails = New Collection

            Dim f As Object
            Try
                ' GetDefaultFolder(6) of the MAPI namespace supplies the items; a failure reaching
                ' it is shown to the user and ends the job without raising LoginFail.
                f = Outlook.GetNameSpace("MAPI").GetDefaultFolder(6)
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Information)
                Exit Sub
            End Try

            For Each MailItem As Object In f.Items

                If MailItem.Class = 43 Or MailItem.class = 46 Then
                    OutlookMails.Add(MailItem)
                End If
            Next



        End If

        ' Runs on this same thread while the POP3 session is still open.
        AddBounces()

        Try
            ' The Outlook branch never sets Mailreceiver, so this call fails there and the empty
            ' Catch absorbs it.
            Mailreceiver.Quit()
        Catch ex As Exception

        End Try

    End Sub


    ''' <summary>
    ''' Classifies each message in a POP3 loop or an Outlook loop and collects rows in a local table
    ''' before replacing BounceBacks. Subscribe and Unsubscribe rows go straight into that table;
    ''' bounce addresses first go into EmailsArr keyed by address, so an address reported by several
    ''' bounces becomes a single Bounced row.
    ''' </summary>
    Private Sub AddBounces()
        Dim I As Integer
        Dim Dx As Collection
        Dim EmailsArr As New Collection
        Dim PopMail As EMail
        Dim EMailX As EMail
        Dim x As Integer
        Dim Emailitem As Object
        Dim dr As DataRow
        Dim MailinglistText As String
        Dim SubjectText As String
        Dim ds As DataSet
        Dim bi As String
        Dim dsm As DataSet

        ' Column names must match NewBouncesTable, because ImportRow in AddBounceBacks copies
        ' values by column name.
        Dim ba As New DataTable
        ba.Columns.Add("Email")
        ba.Columns.Add("Action")
        ba.Columns.Add("Mailing List")
        ba.Columns.Add("Details")

        ds = New DataSet
        dsm = New DataSet


        Dx = New Collection

        Dim Bw As New bounceinfo.bounceinfo

        Try

            ' If either list fails to load, its DataSet stays empty and the Tables(0) lookups
            ' below throw inside their Try blocks, so that test simply never matches.
            ds = Bw.GetList(Garmeria.bounceinfo.ListType.Subject)
        Catch ex As Exception

        End Try
        Try

            dsm = Bw.GetList(Garmeria.bounceinfo.ListType.Sender)
        Catch ex As Exception

        End Try
        If My.MySettings.Default.RetrievalMethod = "POP3" Then
            ' Exits without setting BounceBacks or raising BouncesAddedComplete.
            If ArrEmails Is Nothing Then Exit Sub

            ' The subject must start with the keyword after trimming, ignoring case: " Unsubscribe
            ' list" matches, while "Re: unsubscribe" does not and goes on to the bounce tests. A
            ' subject starting with "unsubscribe" never starts with "subscribe", so the two
            ' branches cannot both match.
            For Each EMailX In ArrEmails

                'Check Subject for Subscribe / Unsubscribe
                If EMailX.Subject.Trim.ToLower.IndexOf("unsubscribe") = 0 Then
                    ' GetEmail returns Nothing when no token qualifies, and VB compares Nothing as
                    ' equal to "", so messages without a usable sender are skipped but still
                    ' counted for progress.
                    If GetEmail(EMailX.From) = "" Then GoTo NextPopEmail

                    ' The full message is fetched only now, because its body supplies both the
                    ' list name and the Details text.
                    PopMail = Mailreceiver.RetrieveMail(EMailX.UniqueID)

                    dr = ba.NewRow
                    dr("Email") = GetEmail(EMailX.From)
                    dr("Action") = "Unsubscribe"
                    ' GetMailingList looks for a "Mailing List: name" line in the body; without
                    ' one the list name is empty.
                    dr("Mailing List") = GetMailingList(PopMail.Body)
                    dr("Details") = PopMail.Body
                    ba.Rows.Add(dr)

                    Try
                        If My.MySettings.Default.AutoRemoveFromServer Then
                            ' A failed delete is ignored, so the row is still reported and the
                            ' scan goes on.
                            Mailreceiver.DeleteMail(EMailX.UniqueID)

                        End If
                    Catch ex As Exception

                    End Try

                    RaiseEvent EmailAdded(dr("Email").ToString, dr("Action").ToString, dr("Mailing List").ToString, dr("Details").ToString)
                    GoTo NextPopEmail
                ElseIf EMailX.Subject.Trim.ToLower.IndexOf("subscribe") = 0 Then
                    If GetEmail(EMailX.From) = "" Then GoTo NextPopEmail

                    PopMail = Mailreceiver.RetrieveMail(EMailX.UniqueID)

                    dr = ba.NewRow
                    dr("Email") = GetEmail(EMailX.From)
                    dr("Action") = "Subscribe"
                    dr("Mailing List") = GetMailingList(PopMail.Body)
                    dr("Details") = PopMail.Body
                    ba.Rows.Add(dr)

                    Try
                        If My.MySettings.Default.AutoRemoveFromServer Then
                            Mailreceiver.DeleteMail(EMailX.UniqueID)
                        End If
                    Catch ex As Exception
                    End Try

                    RaiseEvent EmailAdded(dr("Email").ToString, dr("Action").ToString, dr("Mailing List").ToString, dr("Details").ToString)
                    GoTo NextPopEmail

                End If




                'Check Subject for bounce back
                Try
                    ' dr is reused as the loop variable over keyword rows; it is reassigned before
                    ' its next use as a result row. The test is a substring match against the
                    ' lowercased subject, so a keyword of "undeliverable" matches "Mail
                    ' Undeliverable: ...".
                    For Each dr In ds.Tables(0).Rows

                        MailinglistText = dr("item").ToString.Trim.ToLower

                        ' Blank keywords are skipped, because IndexOf of an empty string returns 0
                        ' and would mark every message as a bounce.
                        If MailinglistText = "" Then Continue For
                        SubjectText = EMailX.Subject.ToLower
                        If SubjectText.IndexOf(MailinglistText) > -1 Then GoTo ConfirmedBounce
                    Next
                Catch
                End Try

                'Check sender for bounce back
                Try
                    For Each dr In dsm.Tables(0).Rows

                        MailinglistText = dr("item").ToString.Trim.ToLower

                        If MailinglistText = "" Then Continue For
                        SubjectText = EMailX.From.ToLower
                        If SubjectText.IndexOf(MailinglistText) > -1 Then GoTo ConfirmedBounce
                    Next
                Catch
                End Try

                ' Neither keyword list matched, so the message stays on the server untouched.
                GoTo NextPopEmail

ConfirmedBounce:
                PopMail = Mailreceiver.RetrieveMail(EMailX.UniqueID)

                ' GetArrEmails returns the distinct addresses found in the body and attachments,
                ' excluding the bounce's own sender.
                Dx = GetArrEmails(PopMail)

                For x = 1 To Dx.Count
                    Try
                        ' The address is also the key, so a second bounce naming the same address
                        ' throws here and the Catch skips its delete and EmailAdded event.
                        EmailsArr.Add(CStr(Dx(x)), Dx(x))

                        Try
                            ' This can delete the same message once per new address; failed repeat
                            ' deletes fall into the empty Catch.
                            If My.MySettings.Default.AutoRemoveFromServer Then Mailreceiver.DeleteMail(PopMail.UniqueID)

                        Catch
                        End Try

                        RaiseEvent EmailAdded(Dx(x), "Bounced", "", "")

                    Catch

                    End Try
                Next

                If Dx.Count > 0 Then
                    Try

                        ' Deletes the bounce once more by its header ID; a bounce that yields no
                        ' addresses stays on the server.
                        If My.MySettings.Default.AutoRemoveFromServer Then Mailreceiver.DeleteMail(EMailX.UniqueID)

                    Catch

                    End Try

                End If

NextPopEmail:
                ' Skipped, matched and bounced messages all reach this label, so the ratio reaches
                ' 1 after the last header.
                I += 1
                PercComplete = (I / ArrEmails.Count)
                RaiseEvent PComplete(PercComplete)

            Next
        Else
            For Each Emailitem In OutlookMails
                ' Each item is wrapped in a SafeMailItem created by late binding, and all later
                ' reads and deletes go through the wrapper.
                Dim ae As Object = CreateObject("Redemption.SafeMailItem")
                ' The empty Unsubscribe branch below falls through past End If to the Unsubscribe
                ' handling, while Subscribe and all other subjects jump away with GoTo before
                ' reaching it.
                ae.item = Emailitem

                'Check Subject for subscribe/unsubscribe
                If ae.Subject.Trim.ToLower.IndexOf("unsubscribe") = 0 Then
                    'Unsubscribe request, handled below
                ElseIf ae.Subject.Trim.ToLower.IndexOf("subscribe") = 0 Then

                    If GetEmail(ae.senderemailaddress) = "" Then GoTo NextEmail
                    dr = ba.NewRow
                    dr("Email") = GetEmail(ae.senderemailaddress)
                    dr("Action") = "Subscribe"
                    dr("Mailing List") = GetMailingList(ae.Body)
                    dr("Details") = ae.Body
                    ba.Rows.Add(dr)

                    Try
                        If My.MySettings.Default.AutoRemoveFromServer Then ae.Delete()
                    Catch ex As Exception
                    End Try

                    ' Unlike the other paths, this event passes an empty Details value although
                    ' the row stores the body.
                    RaiseEvent EmailAdded(dr("Email").ToString, dr("Action").ToString, dr("Mailing List").ToString, "")
                    GoTo NextEmail

                Else
                    Try
                        ' Same keyword tests as the POP3 loop, using SenderEmailAddress in place
                        ' of the From header.
                        For Each dr In ds.Tables(0).Rows

                            MailinglistText = dr("item").ToString.Trim.ToLower

                            If MailinglistText = "" Then Continue For
                            SubjectText = ae.Subject.ToLower
                            If SubjectText.IndexOf(MailinglistText) > -1 Then GoTo ConfirmedOutlookBounce


                        Next
                    Catch
                    End Try
                    'Check sender for bounce back
                    Try
                        For Each dr In dsm.Tables(0).Rows

                            MailinglistText = dr("item").ToString.Trim.ToLower

                            If MailinglistText = "" Then Continue For
                            SubjectText = ae.SenderEmailAddress.ToLower
                            If SubjectText.IndexOf(MailinglistText) > -1 Then GoTo ConfirmedOutlookBounce
                        Next
                    Catch
                    End Try

                    ' No keyword matched, so the item stays in the folder.
                    GoTo NextEmail

                End If


                ' Reached only from the Unsubscribe branch above.
                If GetEmail(ae.SenderEmailAddress) = "" Then GoTo NextEmail
                dr = ba.NewRow
                dr("Email") = GetEmail(ae.SenderEmailAddress)
                dr("Action") = "Unsubscribe"
                dr("Mailing List") = GetMailingList(ae.Body)
                dr("Details") = ae.Body
                ba.Rows.Add(dr)

                Try
                    If My.MySettings.Default.AutoRemoveFromServer Then ae.Delete()
                Catch ex As Exception
                End Try

                RaiseEvent EmailAdded(dr("Email").ToString, dr("Action").ToString, dr("Mailing List").ToString, dr("Details").ToString)
                GoTo NextEmail
ConfirmedOutlookBounce:
                ' The wrapper is passed on, so GetArrEmails reads SenderEmailAddress, Body and
                ' Attachments through it.
                Dx = GetArrEmails(ae)

                For x = 1 To Dx.Count
                    Try
                        EmailsArr.Add(CStr(Dx(x)), Dx(x))

                        Try
                            ' Delete is attempted once per new address and again below; once the
                            ' item is gone, later calls fall into the empty Catch blocks.
                            If My.MySettings.Default.AutoRemoveFromServer Then ae.Delete()
                        Catch
                        End Try

                        RaiseEvent EmailAdded(Dx(x), "Bounced", "", "")

                    Catch

                    End Try
                Next

                If Dx.Count > 0 Then
                    Try

                        If My.MySettings.Default.AutoRemoveFromServer Then ae.Delete()

                    Catch

                    End Try

                End If
NextEmail:
                I += 1
                ' Same 0 to 1 fraction as the POP3 loop, based on the number of kept folder items.
                Me.PercComplete = (I / OutlookMails.Count())
                RaiseEvent PComplete(PercComplete)

            Next

        End If


        ' Replaces any earlier table, so BounceBacks holds only this run's rows; older rows live
        ' in the XML file.
        BounceBacks = ba
        'Add bounced addresses
        If EmailsArr.Count > 0 Then
            For Each bi In EmailsArr
                ' Only keys that contain an @ and pass IsValidEmail become Bounced rows; Details
                ' is left unset on them.
                If (bi.IndexOf("@") > -1) And IsValidEmail(bi) Then

                    dr = BounceBacks.NewRow
                    dr("Email") = bi
                    dr("Action") = "Bounced"
                    dr("Mailing List") = ""
                    BounceBacks.Rows.Add(dr)
                End If
            Next
        End If
        ' Appends this run's rows to the stored file with no check for rows already stored, so
        ' repeated runs can store the same address more than once.
        AddBounceBacks(BounceBacks)
        RaiseEvent BouncesAddedComplete()


    End Sub

    ''' <summary>
    ''' M is either a POP3 EMail or a SafeMailItem wrapper, used late-bound. Returns a Collection
    ''' keyed by each address, so every address appears once; the bounce's sender is excluded
    ''' everywhere and its To address in the body scan.
    ''' </summary>
    Private Function GetArrEmails(ByVal M As Object) As Collection

        Dim Emails As New Collection
        Dim Po As String
        Dim Amail As String
        Dim Lines As Object
        Dim ThisLine As Object
        Dim x As Integer
        Dim y As Integer
        Dim SenderEmail As String = ""
        Dim CleanMail As String
        Dim AttachPath As String
        Dim ISSEnder As Boolean

        If My.MySettings.Default.RetrievalMethod = "POP3" Then


            Try
                'Find Original Sender
                ThisLine = Split(M.From.ToString, " ")

                ' The first space-separated token that passes IsValidEmail after removing angle
                ' brackets becomes the sender: "Mail Daemon <a@b>" gives "a@b".
                For x = 0 To UBound(ThisLine)
                    CleanMail = ThisLine(x).ToString.Replace("<", "").Replace(">", "")
                    If IsValidEmail(CleanMail) And CleanMail.Trim <> "" Then
                        SenderEmail = CleanMail
                        ' Skips the remaining tokens; the Outlook branch also arrives at this
                        ' label.
                        GoTo foundsender
                    End If
                Next
            Catch
            End Try
        Else
            Try
                If M.SenderEmailAddress.ToString.Trim.IndexOf("@") > -1 And IsValidEmail(M.SenderEmailAddress.ToString.Trim) Then
                    SenderEmail = M.SenderEmailAddress
                End If
            Catch
            End Try

        End If

foundsender:


        ' Body lines are split on CRLF; lines naming message-id are skipped because message
        ' identifiers contain an @ and would otherwise look like addresses.
        Lines = Split(M.Body, vbCrLf)

        For x = 0 To UBound(Lines)
            Try
                ISSEnder = True

                If Lines(x).ToString.ToLower.IndexOf("message-id") > -1 Then GoTo ContinueNext

                ThisLine = Split(Lines(x), " ")

                For y = 0 To UBound(ThisLine)
                    ' Punctuation is stripped from each token: "<a@b>:" becomes "a@b", while other
                    ' characters such as a trailing comma stay for IsValidEmail to judge.
                    Amail = ThisLine(y).ToString
                    Amail = Replace(Amail, "<", "")
                    Amail = Replace(Amail, ">", "")
                    Amail = Replace(Amail, "...", "")
                    Amail = Replace(Amail, ":", "")
                    Amail = Replace(Amail, vbCrLf, "")
                    If IsValidEmail(Amail) Then
                        If Amail.Trim.IndexOf("@") > -1 Then
                            ' An exception on any token, such as reading M.To, skips the rest of
                            ' that line through the outer Catch.
                            If Not Amail.Trim.ToLower = M.To.Trim.ToLower Then
                                If Not Amail.Trim.ToLower = SenderEmail.Trim.ToLower Then
                                    Try
                                        ' A repeated address throws on the duplicate key and is
                                        ' ignored.
                                        Emails.Add(Amail, Amail)
                                    Catch

                                    End Try
                                End If
                            End If
                        End If
                    End If

                Next

ContinueNext:
            Catch

            End Try
        Next




        'Check Attachments
        AttachPath = System.IO.Path.GetTempPath & "\garmeria\temp\"
        ' Attachments are saved under this temp folder so they can be read back as text and
        ' scanned.
        If Not IO.Directory.Exists(AttachPath) Then
            Try
                IO.Directory.CreateDirectory(AttachPath)

            Catch

            End Try

        End If
        Dim Errfile As String

        ' Count is converted to Boolean, so any nonzero count enters the loop.
        If M.Attachments.Count Then

            For Each Atchx In M.Attachments

                Try
                    ' GetFileName drops any directory part of the attachment name, and the
                    ' StartsWith check skips any name that would still resolve outside the temp
                    ' folder.
                    Errfile = IO.Path.GetFullPath(IO.Path.Combine(AttachPath, IO.Path.GetFileName(CStr(Atchx.Filename))))
                    If Not Errfile.StartsWith(IO.Path.GetFullPath(AttachPath), StringComparison.OrdinalIgnoreCase) Then Continue For

                    ' POP3 attachments are saved with SaveToFile and Outlook ones with SaveAsFile;
                    ' a failed save skips that attachment.
                    If My.MySettings.Default.RetrievalMethod = "POP3" Then
                        Atchx.SaveToFile(Errfile)
                    Else
                        Atchx.SaveAsFile(Errfile)

                    End If

                Catch
                    Continue For
                End Try

                Po = IO.File.ReadAllText(Errfile)
                Lines = Split(Po, vbCrLf)

                For x = 0 To UBound(Lines)
                    Try
                        If Lines(x).ToString.ToLower.IndexOf("message-id") > -1 Then GoTo continuenext2
                        ' Lines containing "from:" are skipped here as well, and unlike the body
                        ' scan the To address is not excluded.
                        If Lines(x).ToString.ToLower.IndexOf("from:") > -1 Then GoTo continuenext2
                        ThisLine = Split(Lines(x), " ")
                        For y = 0 To UBound(ThisLine)
                            Amail = ThisLine(y).ToString
                            Amail = Replace(Amail, "<", "")
                            Amail = Replace(Amail, ">", "")
                            Amail = Replace(Amail, "...", "")
                            Amail = Replace(Amail, ":", "")
                            Amail = Replace(Amail, vbCrLf, "")
                            If IsValidEmail(Amail) Then
                                If Amail.IndexOf("@") > -1 Then
                                    If Not Amail.Trim.ToLower = SenderEmail.Trim.ToLower Then

                                        Try
                                            Emails.Add(Amail, Amail)
                                        Catch

                                        End Try
                                    End If
                                End If
                            End If
                        Next

continuenext2:
                    Catch

                    End Try
                Next

            Next
        End If


        'Remove files in attachment directory

        For Each atdoc In IO.Directory.GetFiles(AttachPath)

            Try
                ' Every file in the folder is removed, including leftovers from earlier calls; a
                ' file that cannot be deleted is ignored.
                IO.File.Delete(atdoc)
            Catch

            End Try
        Next
        Return Emails
    End Function


    Private Function GetBouncePath() As String

        ' Folder under the roaming application-data directory from which bounces.xml and
        ' bounce.lst are built.
        Return System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\garmeria\bouncebacks\"
    End Function

    ''' <summary>
    ''' Creates the folder and an empty table on first use, returns Nothing if the folder cannot be
    ''' created, and falls back to an empty table when the schema or XML cannot be read, so an
    ''' unreadable file is overwritten on the next save.
    ''' </summary>
    Public Function GetBounceBacks() As DataTable
        Dim r As DataTable
        If Not IO.Directory.Exists(GetBouncePath) Then
            Try
                IO.Directory.CreateDirectory(GetBouncePath)
                r = NewBouncesTable()
            Catch ex As Exception

                Return Nothing
            End Try

        Else
            Try
                r = New DataTable
                ' The schema is loaded first so ReadXml fills the stored columns with their names
                ' and types.
                r.ReadXmlSchema(GetSchema(GetBounceFile))

                r.ReadXml(GetBounceFile)

            Catch x As Exception


                r = NewBouncesTable()
            End Try

        End If
        r.DefaultView.Sort = "Email"
        ' ToTable copies the rows in Email order, so callers work on a detached table rather than
        ' the one read from disk.
        Return r.DefaultView.ToTable
    End Function

    ''' <summary>
    ''' Reads the stored table fresh, appends every new row and writes the whole table back.
    ''' </summary>
    Private Sub AddBounceBacks(ByVal NewBounces As DataTable)
        Dim b As DataTable = GetBounceBacks()
        Dim dr As DataRow

        For Each dr In NewBounces.Rows
            b.ImportRow(dr)
        Next
        SaveBounceBacks(b)

    End Sub

    Public Sub SaveBounceBacks(ByVal Bounces As DataTable)
        Try
            ' Data and schema are written as separate files, and GetBounceBacks needs both to
            ' restore the table; errors are shown to the user rather than returned.
            Bounces.WriteXml(GetBounceFile)
            Bounces.WriteXmlSchema(GetSchema(GetBounceFile))

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information)
        End Try

    End Sub

    Private Function NewBouncesTable() As DataTable
        ' DataTable.WriteXml requires a table name, so new tables are named here.
        Dim bn As New DataTable("Bounces")
        bn.Columns.Add("Email")
        bn.Columns.Add("Action")
        bn.Columns.Add("Mailing List")
        bn.Columns.Add("Details")
        Return bn

    End Function
    Private Function GetBounceFile() As String

        Return GetBouncePath() & "bounces.xml"
    End Function
    ''' <summary>
    ''' Moves Bounced rows from the stored table into the blocked list and returns the sum of
    ''' AddEmail results. Every Bounced row visited is removed, including addresses already blocked;
    ''' other rows are kept.
    ''' </summary>
    Function AddBouncesToBlocked() As Integer
        Dim Blockedlist As New frmBlocked
        Dim ds As New DataSet


        Dim BounceTable As DataTable = GetBounceBacks()

        If BounceTable.Rows.Count < 1 Then Return 0

        Dim x As Integer
        Dim added As Integer
        Dim y As Integer
        Dim EmailAddress As String

        Blockedlist.LoadData()

        ' x only counts passes; y is the live index. Removing a row shifts the rest down, so y
        ' steps back once: with rows Bounced then Subscribe, row 0 is removed, y goes to -1 then
        ' 0, and the next pass reads the Subscribe row at 0.
        For x = 0 To BounceTable.Rows.Count - 1

            Dim dr As DataRow = BounceTable.Rows(y)

            If dr("Action").ToString.ToLower = "bounced" Then

                EmailAddress = dr("Email").ToString

                If Not Blockedlist.EmailExists(EmailAddress) Then


                    ' The function name serves as a temporary variable; the total is kept in added
                    ' and returned at the end.
                    AddBouncesToBlocked = Blockedlist.AddEmail(EmailAddress)

                    added += AddBouncesToBlocked
                End If
                BounceTable.Rows.Remove(dr)

                y = y - 1
            End If
            y = y + 1
            ' Stopping early still saves the blocked list and keeps the rows not yet visited for a
            ' later call.
            If Me.StopNow Then Exit For
        Next

        Blockedlist.SaveFile()
        Try
            Blockedlist.Close()
            Blockedlist.Dispose()

        Catch

        End Try
        SaveBounceBacks(BounceTable)

        Return added
    End Function

    ''' <summary>
    ''' Applies stored Subscribe rows with AddContact and Unsubscribe rows with RemoveItems to the
    ''' named list file, returning the sum of their results. Rows whose list does not exist, or
    ''' whose handling throws, stay in the stored table.
    ''' </summary>
    Public Function ProcessSubscriptions() As Integer


        Dim Subscriptions As New frmMailing
        Dim BounceTable As DataTable = GetBounceBacks()

        Dim x As Integer
        Dim added As Integer
        Dim y As Integer
        Dim EmailAddress As String
        Dim listname As String
        Dim thisadd As Integer


        If BounceTable.Rows.Count < 1 Then Return 0
        Subscriptions.LoadMailings()

        ' Same indexing as AddBouncesToBlocked: y drops back by one after each removed row, so the
        ' row that moves into its place is read next.
        For x = 0 To BounceTable.Rows.Count - 1
            Dim dr As DataRow = BounceTable.Rows(y)
            Try
                If dr("Action").ToString.ToLower = "subscribe" Then

                    'Add email, parse out listname
                    listname = dr("Mailing List").ToString
                    ' Exit Try skips removal, so the row survives and y still advances past it.
                    If Not Subscriptions.MailingListExists(listname) Then Exit Try

                    ' The file comes from the row's list name: a list name of "news" loads
                    ' GetMailingListPath() & "news.lst".
                    Subscriptions.LoadList(GetMailingListPath() & listname & ".lst")
                    Subscriptions.ActiveMailingList = GetMailingListPath() & listname & ".lst"
                    EmailAddress = dr("Email").ToString

                    thisadd = Subscriptions.AddContact(EmailAddress, dr("Details").ToString)
                    added += thisadd
                    BounceTable.Rows.Remove(dr)

                    y = y - 1
                ElseIf dr("Action").ToString.ToLower = "unsubscribe" Then

                    'remove email

                    listname = dr("Mailing List").ToString
                    If Not Subscriptions.MailingListExists(listname) Then Exit Try
                    Subscriptions.LoadList(GetMailingListPath() & listname & ".lst")
                    Subscriptions.ActiveMailingList = GetMailingListPath() & listname & ".lst"
                    EmailAddress = dr("Email").ToString

                    thisadd = Subscriptions.RemoveItems(EmailAddress, dr("Details").ToString)
                    added += thisadd
                    BounceTable.Rows.Remove(dr)

                    y = y - 1

                End If

            Catch

            End Try
            y = y + 1
            ' The mailing data is saved after every row, whether or not it changed.
            Subscriptions.SaveMailing()
            If Me.StopNow Then Exit For
        Next
        Try
            Subscriptions.Close()
            Subscriptions.Dispose()

        Catch

        End Try


        ' Writes back the unprocessed rows together with all other stored rows.
        SaveBounceBacks(BounceTable)
        Return added
    End Function

    Public Function GetBounceListPath() As String
        ' Path of bounce.lst in the same folder as bounces.xml.
        Return GetBouncePath() & "bounce.lst"
    End Function

    ''' <summary>
    ''' Returns the first space-separated token that contains an @ and passes IsValidEmail once
    ''' angle brackets are removed, or Nothing: "Name &lt;a@b&gt;" gives "a@b".
    ''' </summary>
    Public Function GetEmail(ByVal Txt As String) As String
        Dim ThisLine As Object = Split(Txt, " ")
        Dim Amail As String
        Dim y As Integer

        Try
            For y = 0 To UBound(ThisLine)
                Amail = ThisLine(y).ToString.Replace("<", "").Replace(">", "").Trim
                If Amail.IndexOf("@") > -1 Then
                    If IsValidEmail(Amail) Then
                        Return Amail

                    End If
                End If
            Next
        Catch
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Splits on CR; the LF of each CRLF pair is removed by Trim. A line counts only when it splits
    ''' into exactly two parts on ":", so "Mailing List: news" gives "news" while a value containing
    ''' a colon is ignored. The key ignores case and accepts four spellings; the first match wins.
    ''' </summary>
    Public Function GetMailingList(ByVal Body As String) As String
        Dim str As String()
        Dim thing As String
        Dim params As String()
        Dim param As String
        Dim value As String


        If Body Is Nothing Then

            Return Nothing
        End If

        str = Body.Split(vbCr)

        For Each thing In str
            params = thing.ToString.Split(":")
            If params.Length <> 2 Then
                Continue For
            End If
            param = params(0).ToString.Trim
            value = params(1).ToString.Trim

            Select Case param.Trim.ToLower
                Case "mailing list", "mailinglist", "mailing_list", "mailing.list"
                    Return value
            End Select
        Next
        Return Nothing
    End Function

End Class
