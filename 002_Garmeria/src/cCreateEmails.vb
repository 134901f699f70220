' Sends one mail per selected contact row, either through the SMTP mailer object or through a
' late-bound Outlook application, after filling %%Column%% placeholders in the body from that row.
' CreateEmails drives the run: it walks Contacts and decides for each row whether to skip it, fail
' it, ask about an unchanged (static) body, or send it through SendSMTPMail or SendOutlookMail.
' The counters iSuccess and iFail and the local success and error tables feed the progress labels,
' the closing summary, the error dialog and the log; under SMTP the counts and error tables come
' from cMailer instead. Form updates go through MainForm.Invoke with the delegates declared here,
' and every run that gets past the table setup ends at UserCancel, which resets StartStop,
' AllowStaticContent and the form. Contacts (with a Select column), NameField, EmailField,
' Subject, Body and Attachments must be set before CreateEmails is called.
Imports Garmeria.cMailer
Public Class cCreateEmails

#Region "Declarations"
    ''' <summary>
    ''' CreateEmails checks for Finish before each contact and jumps to result collection, and it
    ''' sets Finish itself on every exit.
    ''' </summary>
    Enum eStartStop
        Start = 1
        Finish = 0
    End Enum
    Enum eEmailFormat
        HTML
        PlainText
    End Enum
    ''' <summary>
    ''' NotSet makes CreateEmails ask through a dialog the first time a contact's body is unchanged
    ''' by substitution. Yes and No stay in force for the rest of the run. YesOnce and NoOnce are
    ''' reset to NotSet after one use, so the next static contact asks again. Cancel ends the run.
    ''' UserCancel resets the value to NotSet, so each run asks afresh.
    ''' </summary>
    Public Enum eStaticContentAllowed
        NotSet = 0
        Yes = 1
        No = 2
        YesOnce = 4
        NoOnce = 5
        Cancel = 6
    End Enum
    ''' <summary>
    ''' Snapshot passed through MainForm.Invoke to UpdateProgress; Progress is already scaled by
    ''' Max.
    ''' </summary>
    Structure oProgress
        Dim iSuccess As Integer
        Dim iFail As Integer
        Dim Progress As Single
    End Structure
    ''' <summary>
    ''' Recreated by EmbedImagesOutlook and UploadImagesLocal for their load timeouts; its Tick
    ''' handler advances T once per second.
    ''' </summary>
    Private WithEvents _Timer1 As System.Windows.Forms.Timer
    Private Property Timer1() As System.Windows.Forms.Timer
        Get
            Return _Timer1
        End Get
        Set(ByVal value As System.Windows.Forms.Timer)
            _Timer1 = value
        End Set
    End Property
    Private _MainForm As frmMain
    Private Property MainForm() As frmMain
        Get
            Return Me._MainForm
        End Get
        Set(ByVal value As frmMain)
            Me._MainForm = value
        End Set
    End Property
    Private _bPreview As Boolean
    Public Property bPreview() As Boolean
        Get
            Return Me._bPreview
        End Get
        Set
            Me._bPreview = Value
        End Set
    End Property

    Private _StartStop As eStartStop
    Public Property StartStop() As eStartStop
        Get
            Return Me._StartStop
        End Get
        Set(ByVal value As eStartStop)
            Me._StartStop = value
        End Set
    End Property
    Private _EmailFormat As eEmailFormat
    Public Property EmailFormat() As eEmailFormat
        Get
            Return Me._EmailFormat
        End Get
        Set(ByVal value As eEmailFormat)
            Me._EmailFormat = value
        End Set
    End Property
    Private _Subject As String
    Public Property Subject() As String
        Get
            Return Me._Subject
        End Get
        Set(ByVal value As String)
            Me._Subject = value
        End Set
    End Property
    Private _Body As String
    Public Property Body() As String
        Get
            Return Me._Body
        End Get
        Set(ByVal value As String)
            Me._Body = value
        End Set
    End Property
    Private _Contacts As DataTable
    Public Property Contacts() As DataTable
        Get
            Return Me._Contacts
        End Get
        Set(ByVal value As DataTable)
            Me._Contacts = value
        End Set
    End Property
    Private _NameField As String
    Public Property NameField() As String
        Get
            Return Me._NameField
        End Get
        Set(ByVal value As String)
            Me._NameField = value
        End Set
    End Property
    Private _EmailField As String
    Public Property EmailField() As String
        Get
            Return Me._EmailField
        End Get
        Set(ByVal value As String)
            Me._EmailField = value
        End Set
    End Property
    Private _bStatic As Boolean
    Public Property bStatic() As Boolean
        Get
            Return Me._bStatic
        End Get
        Set(ByVal value As Boolean)
            Me._bStatic = value
        End Set
    End Property
    ''' <summary>
    ''' Built by EmbedImagesOutlook, one for each img tag; ContentId is what the tag's src points to
    ''' after "cid:".
    ''' </summary>
    Structure EmbeddedImage
        Dim Path As String
        Dim ContentId As String
    End Structure
    Structure Attachment
        Dim FileName As String
        Dim Path As String
    End Structure

    Private _AllowStaticContent As eStaticContentAllowed
    Public Property AllowStaticContent() As eStaticContentAllowed
        Get
            Return Me._AllowStaticContent
        End Get
        Set(ByVal value As eStaticContentAllowed)
            Me._AllowStaticContent = value
        End Set
    End Property
    ''' <summary>
    ''' Built by CreateMailer only when the SMTP settings pass ValidUserSettings; otherwise it keeps
    ''' whatever value it had.
    ''' </summary>
    Private _cMailer As cMailer
    Public Property cMailer() As cMailer
        Get
            Return Me._cMailer
        End Get
        Set(ByVal value As cMailer)
            Me._cMailer = value
        End Set
    End Property
    ''' <summary>
    ''' Late-bound Outlook application, created on first need and reused for every later send, in
    ''' this run and in later ones.
    ''' </summary>
    Private _Outlook As Object
    Public Property Outlook() As Object
        Get
            Return Me._Outlook
        End Get
        Set(ByVal value As Object)
            Me._Outlook = value
        End Set
    End Property
    ''' <summary>
    ''' Copied unchanged onto each Outlook item; the SMTP path does not read it.
    ''' </summary>
    Private _Importance As Integer
    Public Property Importance() As Integer
        Get
            Return Me._Importance
        End Get
        Set(ByVal value As Integer)
            Me._Importance = value
        End Set
    End Property
    ''' <summary>
    ''' Scale for the progress value, which is the share of rows reached times Max; UpdateProgress
    ''' ignores values the progress bar rejects.
    ''' </summary>
    Private _Max As Integer
    Public Property Max() As Integer
        Get
            Return Me._Max
        End Get
        Set(ByVal value As Integer)
            Me._Max = value
        End Set
    End Property
    ''' <summary>
    ''' When True, SMTP sends pass Images to the mailer, and Outlook sends turn img tags into hidden
    ''' inline attachments.
    ''' </summary>
    Private _EmbedImages As Boolean
    Public Property EmbedImages() As Boolean
        Get
            Return Me._EmbedImages
        End Get
        Set(ByVal value As Boolean)
            Me._EmbedImages = value
        End Set
    End Property
    ''' <summary>
    ''' Read with Count and For Each on every send without a Nothing check, so it must be set before
    ''' CreateEmails; the Outlook path expects frmMain.Attachment items.
    ''' </summary>
    Private _Attachments As Collection
    Public Property Attachments() As Collection
        Get
            Return Me._Attachments
        End Get
        Set(ByVal value As Collection)
            Me._Attachments = value
        End Set
    End Property
    ''' <summary>
    ''' EmbedImagesOutlook replaces this collection with the images found in the last body it
    ''' handled.
    ''' </summary>
    Private _Images As Collection
    Public Property Images() As Collection
        Get
            Return Me._Images
        End Get
        Set(ByVal value As Collection)
            Me._Images = value
        End Set
    End Property
    Private WithEvents Web As WebBrowser
    Private bNavigated As Boolean
    ''' <summary>
    ''' Run totals shown on the form and in DisplayResults; under SMTP they are copied from cMailer
    ''' rather than counted here.
    ''' </summary>
    Private iSuccess As Integer
    Private iFail As Integer
#End Region


    ''' <summary>
    ''' Runs one send job over Contacts. Control moves by GoTo: NextOne ends a contact and updates
    ''' progress, Preview jumps to the send step, FullStop collects results after the loop or a
    ''' stop, and UserCancel is the shared exit that resets state and the form.
    ''' </summary>
    Public Sub CreateEmails()

        Dim bMsgDisplayed As Boolean
        Dim dr As DataRow
        Dim oC As DataColumn
        ' dtSuccess logs every Outlook contact, failures included. Result holds Success or Fail
        ' and Status holds the reason. It is saved only when delivery is not SMTP.
        Dim dtSuccess As New DataTable
        Dim dtErrors As New DataTable
        Dim ErrContacts As New DataTable("Contacts")
        Dim strResult As String
        Dim Body As String
        dtErrors.Columns.Add("Subject")
        dtErrors.Columns.Add("Name")
        dtErrors.Columns.Add("Email")
        dtErrors.Columns.Add("Result")

        dtSuccess.Columns.Add("Subject")
        dtSuccess.Columns.Add("Name")
        dtSuccess.Columns.Add("Email")
        dtSuccess.Columns.Add("Result")
        dtSuccess.Columns.Add("Status")
        dtSuccess.Columns.Add("Body")
        '//Clone errors table
        ErrContacts = Contacts.Clone
        ' Result holds the failure reason beside the contact's own columns, so the error dialog
        ' can show the full row. Clone copied only the schema, so ErrContacts starts empty.
        ErrContacts.Columns.Add("Result")
        ' Contacts must have a Select column: this runs before the Try, so a missing one throws
        ' out of CreateEmails instead of reaching its handler.
        ErrContacts.Columns.Remove("Select")
        ' i counts every non-deleted row reached, selected or not, and drives the progress value.
        Dim i As Integer = 0

        '//Create email type
        Dim EmailType As cMailer.eEmailType
        If EmailFormat = eEmailFormat.HTML Then
            EmailType = cMailer.eEmailType.HTML
        Else
            EmailType = cMailer.eEmailType.Text
        End If
        ' CreateMailer builds a mailer only when ValidUserSettings passes. If no mailer exists
        ' afterwards, the assignment below throws into the outer Catch, which shows the message
        ' and ends the run.
        If My.Settings.DeliveryMethod = "SMTP" Then
            CreateMailer()
        End If
        Try
            If My.Settings.DeliveryMethod = "SMTP" Then
                cMailer.ErrContacts = ErrContacts
            Else
                If My.Settings.OutlookOffline = True Then
                    ' Outlook is made here when no send has made it yet; otherwise offline mode was skipped.
                    If Outlook Is Nothing Then Outlook = CreateObject("Outlook.Application")

                    OutlookOffline(Outlook, True)

                End If
            End If
            For Each drCont As DataRow In Contacts.Rows
                ' Deleted rows are skipped without being counted, which matches GetRowCount, so i
                ' reaches GetRowCount only when every remaining row has been reached.
                If drCont.RowState <> DataRowState.Deleted Then

                    ' A stop still goes to FullStop, so mails already sent are collected and
                    ' reported.
                    If Me.StartStop = eStartStop.Finish Then
                        GoTo FullStop
                    End If
                    ' Unselected rows go to NextOne, so they still advance i and the progress bar.
                    If Not drCont("Select") = True Then
                        GoTo NextOne
                    End If

                    ' Each contact starts from the template in Me.Body; the local Body hides the
                    ' property and is what gets sent.
                    Body = Me.Body
                    '//Make dynamic content substitions
                    For Each col As DataColumn In Contacts.Columns
                        If col.ColumnName <> "Select" Then
                            ' Replace is case-sensitive: with a column named Code holding 42,
                            ' %%Code%% becomes 42 but %%code%% stays and trips the leftover check
                            ' below.
                            Body = Body.Replace("%%" & col.ColumnName & "%%", drCont(col.ColumnName).ToString)
                        End If
                    Next

                    Try

                        ' The first word of the name field fills %%Fname%% and %%fname%%, the only
                        ' two spellings handled. If the name column can't be read, the Catch stops
                        ' the run only when NameField is empty. Otherwise the placeholders stay,
                        ' and the check below catches them.
                        Body = Body.Replace("%%Fname%%", GetFName(drCont(NameField).ToString))
                        Body = Body.Replace("%%fname%%", GetFName(drCont(NameField).ToString))
                    Catch ex As Exception
                        If NameField = "" Then
                            MsgBox("Please select the name field", MsgBoxStyle.Information)

                            GoTo UserCancel
                        End If
                    End Try

                    ' The column loop doesn't change the test. With at least one non-Select
                    ' column, any %% left in the body sets bPreview and jumps straight to Preview,
                    ' skipping the blocked-address and static-content checks. The send then runs
                    ' as a preview, the preview block ends the run, and bPreview stays True on
                    ' this object afterwards. Once bMsgDisplayed is set, the notice is not shown.
                    For Each col As DataColumn In Contacts.Columns
                        If col.ColumnName <> "Select" Then
                            If Body.IndexOf("%%") <> -1 Then
                                If Not bMsgDisplayed Then
                                    MsgBox("Some dynamic content could not be udpated, terminating job...", MsgBoxStyle.Information)
                                End If
                                Me.bPreview = True
                                GoTo Preview
                            End If
                        End If
                    Next

                    ' Outlook runs refuse blocked addresses before any mail is built. The contact
                    ' is counted as a failure and written to ErrContacts, dtErrors and the
                    ' dtSuccess log, each with Email Blocked as the reason.
                    If My.Settings.DeliveryMethod = "Outlook" AndAlso IsEmailBlocked(drCont(EmailField).ToString) Then
                        iFail += 1
                        Dim errCont As DataRow
                        ' A failure while copying the contact's columns only drops it from
                        ' ErrContacts; the dtErrors and log rows are still added.
                        Try
                            errCont = ErrContacts.NewRow
                            For Each oC In Contacts.Columns
                                If oC.ColumnName <> "Select" Then errCont(oC.ColumnName) = drCont(oC.ColumnName).ToString
                            Next
                            errCont("Result") = "Email Blocked"
                            ErrContacts.Rows.Add(errCont)
                        Catch
                        End Try
                        '//Add to list of failures
                        dr = dtErrors.NewRow
                        ' A missing name column leaves Name empty in the dtErrors row rather than
                        ' stopping the record.
                        Try
                            dr("Name") = (drCont(NameField).ToString)
                        Catch
                        End Try
                        dr("Subject") = Subject
                        dr("Email") = drCont(EmailField).ToString
                        dr("Result") = "Email Blocked"
                        dtErrors.Rows.Add(dr)

                        '//Add to log table
                        dr = dtSuccess.NewRow
                        dr("Subject") = Subject
                        dr("Name") = drCont(NameField).ToString
                        dr("Email") = drCont(EmailField).ToString
                        dr("Status") = "Email Blocked"
                        dr("Result") = "Fail"
                        Try
                            ' UploadImagesLocal copies the body's images to local storage and
                            ' points the img tags at those copies. If it throws, for example on
                            ' its load timeout, the unchanged body is logged.
                            dr("Body") = UploadImagesLocal(Body)
                        Catch ex As Exception
                            dr("Body") = Body
                        End Try
                        dtSuccess.Rows.Add(dr)

                        GoTo NextOne
                    End If

                    ' An unchanged body means no placeholder applied to this contact, so the
                    ' recipient would get the bare template text. Unless bStatic is set,
                    ' AllowStaticContent decides what happens.
                    If Body = Me.Body AndAlso bStatic = False Then
                        If Me.AllowStaticContent = eStaticContentAllowed.NotSet Then
                            ' The dialog is given this object and shown modally; the Select below
                            ' reads whatever AllowStaticContent holds after it closes.
                            GetAllowStaticContent()
                        End If
                        Select Case AllowStaticContent
                            Case eStaticContentAllowed.Cancel
                                ' Cancel is reset so the next run asks again. The run then ends
                                ' without showing any results.
                                Me.AllowStaticContent = eStaticContentAllowed.NotSet
                                GoTo UserCancel
                            ' No isn't reset, so every later static contact in this run fails
                            ' without another prompt. During a preview it ends the run instead.
                            Case eStaticContentAllowed.No
                                If bPreview = True Then
                                    GoTo UserCancel
                                End If
                                If My.Settings.DeliveryMethod = "Outlook" Then
                                    iFail += 1
                                    Dim errCont As DataRow
                                    Try
                                        errCont = ErrContacts.NewRow
                                        For Each oC In Contacts.Columns
                                            If oC.ColumnName <> "Select" Then errCont(oC.ColumnName) = drCont(oC.ColumnName).ToString
                                        Next
                                        errCont("Result") = "Static Content"
                                        ErrContacts.Rows.Add(errCont)
                                    Catch
                                    End Try
                                    '//Add to list of failures
                                    Dim failCont As DataRow
                                    failCont = dtErrors.NewRow
                                    Try
                                        failCont("Name") = (drCont(NameField).ToString)
                                    Catch
                                    End Try
                                    failCont("Subject") = Subject
                                    failCont("Email") = drCont(EmailField).ToString
                                    failCont("Result") = "Static Content"
                                    dtErrors.Rows.Add(failCont)

                                    '//Add to log table
                                    dr = dtSuccess.NewRow
                                    dr("Subject") = Subject
                                    dr("Name") = drCont(NameField).ToString
                                    dr("Email") = drCont(EmailField).ToString
                                    dr("Status") = "Static Content"
                                    dr("Result") = "Fail"
                                    Try
                                        dr("Body") = UploadImagesLocal(Body)

                                    Catch
                                        dr("Body") = Body
                                    End Try
                                    dtSuccess.Rows.Add(dr)
                                    GoTo NextOne
                                Else
                                    ' Under SMTP the refusal is counted in cMailer, and iMailCount
                                    ' rises with iFail so that the totals compared at FullStop
                                    ' include this contact.
                                    cMailer.iFail += 1
                                    cMailer.iMailCount += 1
                                    Me.cMailer.AddError(Subject, drCont(NameField).ToString, drCont(EmailField).ToString, "Fail", String.Empty, Nothing)
                                    GoTo NextOne
                                End If

                            Case eStaticContentAllowed.NoOnce
                                ' Reset before acting, so only this contact is refused and the
                                ' next static contact prompts again.
                                AllowStaticContent = eStaticContentAllowed.NotSet
                                If bPreview = True Then
                                    GoTo UserCancel
                                End If
                                If My.Settings.DeliveryMethod = "Outlook" Then
                                    iFail += 1
                                    Dim errCont As DataRow
                                    Try
                                        errCont = ErrContacts.NewRow
                                        For Each oC In Contacts.Columns
                                            If oC.ColumnName <> "Select" Then errCont(oC.ColumnName) = drCont(oC.ColumnName).ToString
                                        Next
                                        errCont("Result") = "Static Content"
                                        ErrContacts.Rows.Add(errCont)
                                    Catch
                                    End Try
                                    '//Add to list of failures
                                    Dim failCont As DataRow
                                    failCont = dtErrors.NewRow
                                    Try
                                        failCont("Name") = (drCont(NameField).ToString)
                                    Catch
                                    End Try
                                    failCont("Subject") = Subject
                                    failCont("Email") = drCont(EmailField).ToString
                                    failCont("Result") = "Static Content"
                                    dtErrors.Rows.Add(failCont)

                                    '//Add to log table
                                    dr = dtSuccess.NewRow
                                    dr("Subject") = Subject
                                    dr("Name") = drCont(NameField).ToString
                                    dr("Email") = drCont(EmailField).ToString
                                    dr("Status") = "Static Content"
                                    dr("Result") = "Fail"
                                    Try
                                        dr("Body") = UploadImagesLocal(Body)

                                    Catch
                                        dr("Body") = Body
                                    End Try
                                    dtSuccess.Rows.Add(dr)
                                    GoTo NextOne

                                Else
                                    cMailer.iFail += 1
                                    cMailer.iMailCount += 1
                                    Me.cMailer.AddError(Subject, drCont(NameField).ToString, drCont(EmailField).ToString, "Fail", String.Empty, Nothing)
                                    GoTo NextOne
                                End If

                            Case eStaticContentAllowed.YesOnce
                                ' Reset, then falls through to send this contact. Yes has no case
                                ' here, so it sends without a reset and stays in force.
                                Me.AllowStaticContent = eStaticContentAllowed.NotSet
                        End Select
                    End If
' Send step, reached in order or by the jump for unfilled placeholders.
Preview:
                    Select Case My.Settings.DeliveryMethod
                        Case "SMTP"
                            ' Name is passed as String.Empty. In a preview, SendSMTPMail sends to
                            ' SenderEmail instead of the contact's address.
                            strResult = SendSMTPMail(String.Empty, drCont(EmailField).ToString.Trim, Subject, Body, EmailType, drCont, bPreview)
                            If bPreview = True Then
                                ' bMsgDisplayed limits the test-mail notice to one showing per run
                                ' and also suppresses the unfilled-placeholder notice after that.
                                If bMsgDisplayed = False Then
                                    MsgBox("A test email has been sent to " & My.Settings.SenderEmail, MsgBoxStyle.Information)
                                    bMsgDisplayed = True
                                End If
                            End If

                        Case Else
                            strResult = SendOutlookMail(drCont(EmailField).ToString.Trim, Subject, Body, EmailType, bPreview)
                    End Select

                    Select Case My.Settings.DeliveryMethod
                        Case "SMTP"
                            ' SMTP sends are counted by cMailer, so the local totals only mirror
                            ' its counters.
                            iSuccess = cMailer.iSuccess
                            iFail = cMailer.iFail
                        Case Else
                            ' Only the exact string Success counts as a success. Any other return,
                            ' including Nothing when Outlook could not be created, counts as a
                            ' failure, and the returned value is stored as the reason.
                            If strResult = "Success" Then
                                iSuccess += 1
                                dr = dtSuccess.NewRow
                                dr("Subject") = Subject
                                dr("Name") = drCont(NameField).ToString
                                dr("Email") = drCont(EmailField).ToString
                                dr("Status") = ""
                                dr("Result") = "Success"
                                Try
                                    dr("Body") = UploadImagesLocal(Body)
                                Catch ex As Exception
                                    dr("Body") = Body
                                End Try
                                dtSuccess.Rows.Add(dr)

                            Else
                                iFail += 1
                                '//Add to log
                                Dim errCont As DataRow
                                Try
                                    errCont = ErrContacts.NewRow
                                    For Each oC In Contacts.Columns
                                        If oC.ColumnName <> "Select" Then errCont(oC.ColumnName) = drCont(oC.ColumnName).ToString
                                    Next
                                    errCont("Result") = strResult
                                    ErrContacts.Rows.Add(errCont)
                                Catch
                                End Try
                                '//Add to list of failures
                                Dim failCont As DataRow
                                failCont = dtErrors.NewRow
                                Try
                                    failCont("Name") = (drCont(NameField).ToString)
                                Catch
                                End Try
                                failCont("Subject") = Subject
                                failCont("Email") = drCont(EmailField).ToString
                                failCont("Result") = strResult
                                dtErrors.Rows.Add(failCont)

                                '//Add to success table
                                dr = dtSuccess.NewRow
                                dr("Subject") = Subject
                                dr("Name") = drCont(NameField).ToString
                                dr("Email") = drCont(EmailField).ToString
                                dr("Status") = strResult
                                dr("Result") = "Fail"
                                Try
                                    dr("Body") = UploadImagesLocal(Body)

                                Catch
                                    dr("Body") = Body
                                End Try
                                dtSuccess.Rows.Add(dr)
                            End If

                    End Select


                    '//If we're just previewing
                    If bPreview = True Then

                        ' Under SMTP the counters are read, shown on the form, messages are
                        ' pumped, and the counters are read again, so the decision below sees the
                        ' values as they stand after DoEvents.
                        Select Case My.Settings.DeliveryMethod
                            Case "SMTP"
                                iSuccess = cMailer.iSuccess
                                iFail = cMailer.iFail
                                MainForm.lblSuccess.Text = Me.iSuccess & " sent"
                                MainForm.lblFail.Text = Me.iFail & " failed"
                                Application.DoEvents()
                                iSuccess = cMailer.iSuccess
                                iFail = cMailer.iFail
                        End Select

                        ' A preview stops at the first success. While nothing has succeeded, it
                        ' moves on to the next selected contact and gives up once iFail reaches 5.
                        ' With three failures and then a success, the run ends after the fourth
                        ' contact previewed.
                        If iSuccess < 1 Then
                            If iFail < 5 Then
                                GoTo NextOne
                            Else
                                GoTo UserCancel
                            End If
                        End If
                        ' Previews leave through UserCancel, so FullStop's summary, error dialog
                        ' and log are skipped.
                        GoTo UserCancel
                    End If
NextOne:
                    ' Progress is the share of non-deleted rows reached, times Max: with 200 rows
                    ' and Max at 100, the 50th row gives 25.
                    i = i + 1
                    Dim P As New oProgress
                    P.Progress = (i / GetRowCount) * Max
                    P.iSuccess = iSuccess
                    P.iFail = iFail
                    ' Invoke runs UpdateProgress on the thread that owns MainForm and waits for it
                    ' to finish before the next contact.
                    MainForm.Invoke(New UpdateProgressCallback(AddressOf UpdateProgress), P)
                    ' While MainForm.Activated is False, the run is cut off once i reaches 10.
                    ' frmWarning is shown first, and no results are displayed.
                    If MainForm.Activated = False Then
                        If i >= 10 Then
                            Dim n As New NotActiveatedCallback(AddressOf NotActivated)
                            MainForm.Invoke(n)
                            GoTo UserCancel
                        End If

                    End If
                End If

            Next
        Catch ex As Exception
            ' Any error in the loop that isn't handled shows its message and skips FullStop, so
            ' this run gets no summary, error dialog or log.
            MsgBox(ex.Message)
            GoTo UserCancel
        End Try
        '//If we're using SMTP, wait for the process to finish
FullStop:
        Try
            If My.Settings.DeliveryMethod = "SMTP" Then
                Try
                    ' A failure to set the status text is ignored; result collection goes on.
                    MainForm.Invoke(New SetStatusCallback(AddressOf SetStatus), "Retrieving results...")

                Catch ex As Exception

                End Try

                ' Contacts refused before a mail was built end no send: when they end the run, or
                ' every send has already answered, the run is complete here.
                SyncLock cMailer
                    If cMailer.MailsProcessed() >= cMailer.iMailCount Then
                        cMailer.State = eState.Ready
                        cMailer.SaveLog(cMailer.ResTbl)
                    End If
                End SyncLock


                ' Polls until the mailer reports Ready, updating the labels directly and pumping
                ' messages. A stop has already set StartStop to Finish, which ends the wait at
                ' once and leaves the mailer's state unchanged, so DisplayResults then points the
                ' user to the log file.
                Do Until cMailer.State = eState.Ready Or StartStop = eStartStop.Finish
                    iSuccess = cMailer.iSuccess
                    iFail = cMailer.iFail
                    MainForm.lblSuccess.Text = Me.iSuccess & " sent"
                    MainForm.lblFail.Text = Me.iFail & " failed"
                    Application.DoEvents()
                Loop

                iSuccess = cMailer.iSuccess
                iFail = cMailer.iFail

            End If

            '//Display Results
            Dim d As New DisplayResultsCallback(AddressOf DisplayResults)
            Try
                ' DisplayResults runs on the form's thread; any error it raises is ignored.
                MainForm.Invoke(d)
            Catch ex As Exception

            End Try

            '//Diplay errors if any

            '//Check if mailer has failures
            If iFail > 0 Then
                ' Under SMTP the failures were recorded by cMailer, so its tables replace the
                ' local ones, which get no rows in that mode.
                If My.Settings.DeliveryMethod = "SMTP" Then
                    dtErrors = Me.cMailer.ErrTbl
                    ErrContacts = Me.cMailer.ErrContacts
                End If
                Dim efrm As New frmErrors

                Try
                    efrm.FullData = ErrContacts
                Catch ex As Exception

                End Try
                ' The first two columns size to their contents; in the local table these are
                ' Subject and Name.
                efrm.dgErrs.DataSource = dtErrors
                efrm.dgErrs.Columns(0).AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
                efrm.dgErrs.Columns(1).AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
                efrm.ShowDialog()
            End If

            ' Only Outlook runs save dtSuccess here, and failures to save are ignored.
            If My.Settings.DeliveryMethod <> "SMTP" Then
                '//Log success msgs
                Try
                    Module1.SaveLog(dtSuccess)
                Catch
                End Try
            End If


        Catch
        End Try
UserCancel:
        ' Reset so that the next run asks about static content again.
        Me.AllowStaticContent = eStaticContentAllowed.NotSet
        Dim updateCallback As New UpdateFormCallback(AddressOf UpdateForm)
        ' Finish is set on every exit. While it is still Finish, a later run's loop stops at its
        ' first row.
        StartStop = eStartStop.Finish
        ' Undoes the offline switch made before the loop. It runs on every exit, SMTP runs
        ' included.
        OutlookOffline(Outlook, False)
        Try
            ' UpdateForm resets the main form on its own thread; failures are ignored.
            MainForm.Invoke(updateCallback)
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Shown through Invoke when a run is cut off because the form is not activated. It is modal,
    ''' so the run waits until it closes.
    ''' </summary>
    Public Sub NotActivated()
        Dim dlg As New frmWarning

        dlg.ShowDialog()
    End Sub
    Public Delegate Sub NotActiveatedCallback()
    ''' <summary>
    ''' Assigning the Single to the progress bar rounds it to an Integer. A value outside the bar's
    ''' range throws and is ignored, leaving the bar where it was, while the labels still update.
    ''' Refresh and DoEvents repaint the form at once.
    ''' </summary>
    Public Sub UpdateProgress(ByVal P As oProgress)
        Try
            MainForm.ProgressBar1.Value = P.Progress
        Catch ex As Exception
        End Try
        MainForm.lblSuccess.Text = P.iSuccess & " sent"
        MainForm.lblFail.Text = P.iFail & " failed"
        MainForm.lblTotal.Text = " of " & GetRowCount()
        MainForm.Refresh()
        Application.DoEvents()

    End Sub

    ''' <summary>
    ''' Counts rows not marked Deleted. The implicit return variable starts at 0, so an empty table
    ''' gives 0. It walks the whole table on each call, and each contact's progress step triggers
    ''' two calls.
    ''' </summary>
    Public Function GetRowCount() As Integer
        For Each dr As DataRow In Contacts.Rows
            If dr.RowState <> DataRowState.Deleted Then
                GetRowCount += 1
            End If
        Next
    End Function

    Public Delegate Sub UpdateProgressCallback(ByVal P As oProgress)
    ''' <summary>
    ''' Under SMTP, a mailer that is not yet Ready, as after a stop, means the counts may be
    ''' incomplete, so the user is pointed to the log. The summary picks singular or plural per
    ''' count: 1 success and 3 failures give "1 email sent successfully" and then "3 emails failed".
    ''' Failures are left out at zero; successes always appear.
    ''' </summary>
    Public Sub DisplayResults()
        MainForm.lblStatus.Text = "Ready"
        If My.Settings.DeliveryMethod = "SMTP" Then
            If Me.cMailer.State <> eState.Ready Then
                MsgBox("To retireve the full mailing results, please see the log file", MsgBoxStyle.Information)
            End If

        End If
        ' str starts as Nothing, which &= treats as an empty string.
        Dim str As String
        If iSuccess = 1 Then
            str &= iSuccess & " email sent successfully" + vbCrLf
        Else
            str &= iSuccess & " emails sent successfully" + vbCrLf
        End If
        If iFail > 0 Then
            If iFail = 1 Then
                str &= iFail & " email failed"
            Else
                str &= iFail & " emails failed"
            End If

        End If
        MsgBox(str, MsgBoxStyle.Information)

    End Sub
    Public Delegate Sub DisplayResultsCallback()

    '//This needs to do to the main form
    Public Sub UpdateForm()
        ' Returns the main form to its idle state after any run: labels cleared, Send text
        ' restored, pause disabled, progress bar zeroed and hidden, and the default cursor back.
        With MainForm
            .lblSuccess.Text = " "
            .lblFail.Text = " "
            .lblTotal.Text = " "
            .btnSend.Text = "Send"
            .lblStatus.Text = "Ready"

            Me.MainForm.btnPause.Enabled = False
            .ProgressBar1.Value = 0
            .ProgressBar1.Visible = False
            .Cursor = Cursors.Default
            Application.DoEvents()
        End With

    End Sub
    Public Delegate Sub UpdateFormCallback()

    ''' <summary>
    ''' Every form update and Invoke goes through F, so it must be the form that owns the progress
    ''' bar, labels and buttons used here.
    ''' </summary>
    Public Sub New(ByVal F As frmMain)
        MainForm = F
    End Sub
    ''' <summary>
    ''' Returns the text before the first space. "A B" gives "A", a name with no space comes back
    ''' whole, and a leading space gives an empty string. Customer is the fallback if Split throws.
    ''' </summary>
    Public Function GetFName(ByVal Name As String) As String
        Try
            GetFName = Split(Name, " ")(0)
        Catch ex As Exception
            GetFName = "Customer"
        End Try

    End Function
    ''' <summary>
    ''' Builds one mail through cMailer and returns its result text. Every refusal before the send
    ''' raises both cMailer.iFail and cMailer.iMailCount and records the row with AddError, so the
    ''' mailer's totals include contacts that never reached SendMail.
    ''' </summary>
    Public Function SendSMTPMail(ByVal Name As String, ByVal strTo As String, ByVal Subject As String, ByVal Body As String, ByVal EmailType As cMailer.eEmailType, ByVal r As DataRow, Optional ByVal bPreview As Boolean = False) As String

        ' Builds the mailer on first use if CreateEmails has not already done so.
        If Me.cMailer Is Nothing Then
            CreateMailer()
        End If

        If Not IsValidEmail(strTo) Then
            cMailer.iFail += 1
            cMailer.iMailCount += 1
            Me.cMailer.AddError(Subject, Name, strTo, "Invalid email address", Body, r)
            Return "Invalid email address"

        End If
        If Trim(strTo) = "" Then
            cMailer.iFail += 1
            cMailer.iMailCount += 1
            Me.cMailer.AddError(Subject, Name, strTo, "Blank email address", Body, r)
            Return "Blank email sddress"

        End If
        Try
            ' A preview goes to SenderEmail instead of the contact, so the sender receives the
            ' test mail.
            If bPreview Then
                Me.cMailer.NewMail(My.Settings.SenderName.ToString, My.Settings.SenderEmail.ToString, Name, My.Settings.SenderEmail.ToString, Subject, Body, EmailType)
            Else
                Me.cMailer.NewMail(My.Settings.SenderName.ToString, My.Settings.SenderEmail.ToString, Name, strTo, Subject, Body, EmailType)
            End If
        Catch ex As Exception
            cMailer.iFail += 1
            cMailer.iMailCount += 1
            Me.cMailer.AddError(Subject, Name, strTo, "Error creating SMTP mail", Body, r)
            Return "Error creating SMTP mail"

        End Try
        ' Attachments is read without a Nothing check, so a Nothing collection throws here,
        ' outside any Try, into CreateEmails' handler.
        If Not Me.Attachments.Count = 0 Then
            Me.cMailer.AddAttachments(Attachments)
        End If
        ' Errors while embedding images are ignored, and the send goes on.
        If Me.EmbedImages = True Then
            Try
                If Me.Images.Count <> 0 Then
                    Me.cMailer.EmbedImages(Images)
                End If

            Catch ex As Exception

            End Try

        End If
        ' From here, the mailer's SendMail decides the result text and the counts.
        Return Me.cMailer.SendMail(r)

    End Function
    ''' <summary>
    ''' Builds one mail through late-bound Outlook, wrapped in a Redemption SafeMailItem, then shows
    ''' it for a preview or sends it. Returns Success, an error text, or Nothing when Outlook cannot
    ''' be created.
    ''' </summary>
    Public Function SendOutlookMail(ByVal strTo As String, ByVal strSubject As String, ByVal strBody As String, ByVal EmailType As cMailer.eEmailType, Optional ByVal bPreview As Boolean = False) As String
        Dim strResult As String
        If Outlook Is Nothing Then
            Try
                Outlook = CreateObject("Outlook.Application")
            Catch ex As Exception
                GoTo FN
            End Try

        End If
        If Not Outlook Is Nothing Then
            Dim oMailItem, oSafeItem, oMAPI
            ' An invalid address skips the build and falls through to CleanUp with its reason set.
            If Not IsValidEmail(strTo) Then
                strResult = "Invalid email address"
            Else
                If Trim(strTo) = "" Then
                    Return "Blank email address"
                End If
                oMailItem = Outlook.createitem(0)

                '/// Create a SafeMailItem object from the Outlook mail item
                Try
                    ' Each later step that fails sets strResult and jumps to CleanUp, so the
                    ' caller gets a reason text rather than an exception.
                    oSafeItem = CreateObject("Redemption.SafeMailItem")
                    oSafeItem.Item = oMailItem
                Catch ex As Exception
                    strResult = "Error creating SafeMailItem: " & ex.Message
                    GoTo CleanUp
                End Try

                '/// Add attachments
                For Each a As frmMain.Attachment In Attachments
                    ' This loop is outside any Try and casts each item to frmMain.Attachment, so
                    ' an item of another type throws into CreateEmails' handler.
                    oSafeItem.Attachments.Add(a.Path)
                Next

                '//Embed Images
                Try
                    If Me.EmbedImages = True Then
                        ' EmbedImagesOutlook rewrites the img tags, and it may point the wrapper
                        ' at a saved copy of the item, so the fields below are set on that copy.
                        strBody = EmbedImagesOutlook(strBody, oSafeItem)
                    End If

                Catch ex As Exception
                    strResult = "Error embedding imageds: " & ex.Message
                    GoTo CleanUp
                End Try

                '/// Set email fields and body text 
                Try
                    With oSafeItem
                        .To = strTo
                        .Subject = strSubject
                        .Importance = Importance
                        If EmailType = eEmailType.HTML Then
                            .HTMLBody = strBody
                        Else
                            .Body = strBody

                        End If
                    End With
                Catch ex As Exception
                    strResult = "Error settings Email Fields and Body Text: " & ex.Message
                    GoTo CleanUp
                End Try

                ' A preview only shows the item and counts as Success; nothing is sent.
                If bPreview = True Then
                    'Display if previewing
                    Try
                        oSafeItem.display()
                        strResult = "Success"
                    Catch ex As Exception
                        strResult = "Error previewing email"
                    End Try
                Else
                    Try
                        ' If this fails, oMAPI stays Nothing. DeliverNow below then throws and is
                        ' ignored, and the mail still counts as sent.
                        oMAPI = CreateObject("Redemption.MAPIUtils")
                    Catch ex As Exception

                    End Try
                    '/// Send the item
                    Try
                        oSafeItem.send()
                        strResult = "Success"
                    Catch ex As Exception
                        strResult = "Error sending mail: " & ex.Message
                        GoTo CleanUp
                    End Try
                    Try
                        oMAPI.DeliverNow()
                    Catch ex As Exception
                    End Try
                End If
            End If
' The references are dropped and GC.Collect runs so the late-bound wrappers can be collected
' between contacts; strResult holds whatever the steps above set.
CleanUp:
            Try
                oMailItem = Nothing
            Catch ex As Exception
            End Try
            Try
                oSafeItem = Nothing
            Catch ex As Exception
            End Try
            Try
                oMAPI = Nothing
            Catch ex As Exception
            End Try
            Try
                GC.Collect()
            Catch ex As Exception
            End Try
            Return strResult
        End If
FN:
        Return Nothing

    End Function
    ''' <summary>
    ''' Val reads the leading number of the Port setting: "587" gives 587, and text that doesn't
    ''' start with a digit gives 0. If ValidUserSettings fails, cMailer keeps its previous value.
    ''' </summary>
    Public Sub CreateMailer()
        If ValidUserSettings() Then
            Me.cMailer = New cMailer(My.Settings.Server, My.Settings.Username, My.Settings.Password, My.Settings.Domain)
            Me.cMailer.Port = Val(My.Settings.Port)
        End If
    End Sub
    ''' <summary>
    ''' The modal dialog receives this object. CreateEmails reads AllowStaticContent after it
    ''' closes.
    ''' </summary>
    Public Sub GetAllowStaticContent()
        Dim dlgMsg As New frmMsgbox(Me)
        dlgMsg.StartPosition = FormStartPosition.CenterScreen
        dlgMsg.ShowDialog()
    End Sub
    ''' <summary>
    ''' Loads the HTML into a document, then for each img tag attaches the file of the same name
    ''' from the temp images folder to the item as a hidden attachment and points the tag at cid
    ''' plus its content id. Returns the rewritten body, or throws TimeoutException when the
    ''' document does not load.
    ''' </summary>
    Public Function EmbedImagesOutlook(ByVal HTML As String, ByRef sItem As Object) As String


        Dim Attachment As Object
        Dim EntryID As Object
        Dim doc As New HTMLDOM(HTML)

        ' Images is rebuilt from this body on each call.
        Images = New Collection

        ' T is reset before the new timer starts, so each call gets its own full wait.
        T = 0
        Timer1 = New Timer
        Timer1.Interval = 1000
        Timer1.Enabled = True
        ' The Forms timer only ticks while messages are pumped, so the DoEvents here is what lets
        ' T advance. T counts one per second, so the wait gives up once T reaches 11. On that
        ' timeout it throws, and the mail fails.
        While doc.DocStatus <> HTMLDOM.eDocStatus.Complete
            Application.DoEvents()
            If T > 10 Then
                MsgBox("Unable to embed images", MsgBoxStyle.Information)
                Timer1.Enabled = False
                Throw New TimeoutException("The document did not load")
            End If
        End While
        Timer1.Enabled = False
        Dim objImg As mshtml.HTMLImg
        For Each objImg In doc.Document.getElementsByTagName("img")
            ' Only the file name is kept from src, so the image must already be in the temp images
            ' folder under that name.
            Dim sFile As String = System.IO.Path.GetTempPath() & "images\" & GetFile(objImg.getAttribute("src", 0))
            Dim EmbImage As EmbeddedImage
            EmbImage.Path = sFile
            ' The content id comes from the file path, so two tags naming the same file get the
            ' same id.
            EmbImage.ContentId = GetFileNoExt(sFile)
            Images.Add(EmbImage)
            Dim PR_ATTACH_HIDDEN, PT_BOOLEAN As Object
            With objImg
                .src = "cid:" & EmbImage.ContentId
            End With
            Attachment = sItem.Attachments.add(sFile)
            PT_BOOLEAN = 11
            ' The hidden flag is set on the item, and the attachment's fields get image/jpeg and
            ' the content id, whatever the file's real type.
            PR_ATTACH_HIDDEN = sItem.GetIDsFromNames("{00062008-0000-0000-C000-000000000046}", 34068) Or PT_BOOLEAN

            sItem.Fields(PR_ATTACH_HIDDEN) = True
            Attachment.Fields(923664414) = "image/jpeg"
            Attachment.Fields(923926558) = EmbImage.ContentId
            ' The item is saved and fetched again by EntryID after each image, and the wrapper is
            ' pointed at the saved copy before the next image is added.
            sItem.Save()
            EntryID = sItem.EntryID
            Dim oSavedItem As Object = Outlook.Session.GetItemFromID(EntryID)
            sItem.Item = oSavedItem

        Next
        ' Returns only the body's inner HTML, not the whole document.
        Return doc.docBodyInnerHtml
    End Function
    ''' <summary>
    ''' Runs only while messages are pumped, which the wait loops do with DoEvents.
    ''' </summary>
    Private Sub _Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles _Timer1.Tick
        T = T + 1
    End Sub
    Private T As Integer
    ''' <summary>
    ''' Returns a copy of the body whose img tags point at local copies of its images; CreateEmails
    ''' uses it for log entries. It uses the same ten-second load wait as EmbedImagesOutlook.
    ''' </summary>
    Public Function UploadImagesLocal(ByVal HTML As String) As String

        Dim doc As New HTMLDOM(HTML)
        T = 0
        Timer1 = New Timer
        Timer1.Interval = 1000
        Timer1.Enabled = True

        While doc.DocStatus <> HTMLDOM.eDocStatus.Complete
            Application.DoEvents()
            If T > 10 Then
                MsgBox("Unable to embed imags", MsgBoxStyle.Information)
                Timer1.Enabled = False
                Throw New TimeoutException("The document did not load")
            End If
        End While
        Timer1.Enabled = False
        Dim objImg As mshtml.HTMLImg
        For Each objImg In doc.Document.getElementsByTagName("img")
            Dim sFile As String = System.IO.Path.GetTempPath() & "images\" & GetFile(objImg.getAttribute("src", 0))

            Dim sImage As String
            Dim sUploadDir As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\garmeria\images\"
            ' Collapses doubled separators, such as one that appears when the folder path already
            ' ends with a backslash.
            sUploadDir = sUploadDir.Replace("\\", "\")
            Dim sTargetPath As String
            ' A failure to create the folder is ignored; the copy below then fails and is ignored
            ' too.
            If Not System.IO.Directory.Exists(sUploadDir) Then
                Try
                    System.IO.Directory.CreateDirectory(sUploadDir)
                Catch ex As Exception

                End Try
            End If

            ' Each image gets a name from GetUniqueImgName appended to the folder path.
            sUploadDir &= GetUniqueImgName()
            sTargetPath = sUploadDir

            Try

                ' A failed copy is ignored, and the tag is still pointed at the target path below.
                System.IO.File.Copy(sFile, sTargetPath)
            Catch ex As Exception

            End Try

            '//URL to upload images
            sImage = My.Settings.UploadURL.Trim() & GetFile(sTargetPath)

            '/// Set src attribute of images
            With objImg
                ' Rewrites src as a file URL to the local copy, so the logged body refers to the
                ' copied image.
                .setAttribute("src", "File:///" & sTargetPath, 1)
            End With
        Next

        Return doc.docBodyInnerHtml
    End Function
    ''' <summary>
    ''' Called through Invoke with SetStatusCallback so that the label changes on the form's thread.
    ''' </summary>
    Public Sub SetStatus(ByVal Msg As String)
        MainForm.lblStatus.Text = Msg
    End Sub
    Public Delegate Sub SetStatusCallback(ByVal Msg As String)


End Class
