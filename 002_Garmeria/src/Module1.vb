''' <summary>
''' Shared helpers for a mail-sending program: checking and splitting addresses, parsing file paths,
''' reading keys from a settings.ini beside the executable, writing logs, templates and CSV files,
''' and keeping mailing lists as XML data with a matching XSD schema. CombineMailing loads a list
''' through GetSchema and ReadXml, finds its address column with GetEmailField, skips addresses that
''' EmailExists already finds, and has AddMailing rewrite both files. Logs, templates, mailing lists
''' and the blocked list live in folders under the user's ApplicationData folder. Many routines
''' catch exceptions and return a default value instead of raising them.
''' </summary>
Module Module1

#Region "Vars"
    Public Enum eStaticContentAllowed
        'This enum is used to track user preferences as to what to do when emails 
        'have images from an untrusted source(either once or all the time)

        NotSet = 0
        Yes = 1
        No = 2
        YesOnce = 4
        NoOnce = 5
        Cancel = 6
    End Enum

#End Region

#Region "Functions"

    ''' <summary>
    ''' An empty or blank address returns True. Otherwise it needs exactly one "@", a non-empty part
    ''' on each side, and only letters, digits, "_", "-" and "." in each part. Neither part may
    ''' start or end with ".", the domain must contain a ".", the last label must be 2 to 4
    ''' characters, and ".." may not appear anywhere.
    ''' </summary>
    Public Function IsValidEmail(ByVal strEmail As String) As Boolean
        strEmail = strEmail.Trim()
        If Trim(strEmail) = "" Then Return True

        Dim bln As Boolean


        Dim s As Integer
        Dim iAt As Object
        Dim strName As String
        bln = True

        Dim stringArray() As String
        Dim iPretest As String
        Dim iCount As Integer
        iPretest = strEmail
        'userName@domainName.topLevelDomainSuffix

        stringArray = Split(iPretest, "@")

        ' Split gives one more piece than there are "@" signs, so UBound is 1 only for exactly
        ' one. "a@b@c" gives 2 and "abc" gives 0, and both fail.
        If UBound(stringArray) <> 1 Then
            bln = False
            Return bln
        End If

        For Each iAt In stringArray
            If Len(iAt) <= 0 Then
                bln = False
                Return bln
            End If

            ' Mid is 1-based, so s runs from 1 to the length of the part.
            For s = 1 To Len(iAt)

                strName = LCase(Mid(iAt, s, 1))

                ' Each character is lowercased first, so capital letters pass. Digits pass through
                ' the IsNumeric check.
                If InStr("abcdefghijklmnopqrstuvwxyz_-.", strName) <= 0 And Not IsNumeric(strName) Then
                    bln = False
                    Return bln
                End If
            Next s

            If Left(iAt, 1) = "." Or Right(iAt, 1) = "." Then
                bln = False
                Return bln
            End If
        Next

        If InStr(stringArray(1), ".") <= 0 Then
            bln = False
            Return bln
        End If

        ' This is the number of characters after the last ".". For "mail.example.com", Len is 16
        ' and InStrRev finds the last dot at 13, giving 3, which passes.
        iCount = Len(stringArray(1)) - InStrRev(stringArray(1), ".")

        If iCount <> 2 And iCount <> 3 And iCount <> 4 Then
            bln = False
            Return False
        End If

        If InStr(strEmail, "..") > 0 Then
            bln = False
            Return False
        End If

        Return True
    End Function

    Public Function GetRecipients(ByVal strTo As String) As Collection
        Dim col As New Collection
        Dim val
        Dim s As Integer
        Dim bln As Boolean
        col = New Collection
        ' A key that is already in the collection makes col.Add raise an error, and Resume Next
        ' skips it. A repeated address is therefore kept once, with its first spelling.
        On Error Resume Next
        ' Spaces and semicolons are read as commas, so "a@x.com, b@y.com" gives two addresses.
        strTo = Replace(Replace(strTo, ";", ","), " ", ",")
        ' InStr returns a position, and any position above 0 counts as True here.
        If InStr(strTo, ",") Then
            val = Split(strTo, ",")
            For s = 0 To UBound(val)
                If Trim(val(s)) <> "" Then col.Add(Trim(val(s)), Trim(val(s)))

            Next s
            bln = True
        End If
        ' With no comma, space or semicolon, the input is added once as it stands, without a key.
        If Not bln Then
            col.Add(strTo)
        End If
        Err.Clear()
        Return col

    End Function

    ''' <summary>
    ''' The return type is Object. The result is the whole file text, or the literal text "Error" if
    ''' opening or reading fails, so a file whose content is "Error" looks the same to callers.
    ''' </summary>
    Public Function ReadFile(ByVal FileName As String)
        Dim sr As System.IO.StreamReader

        Try
            sr = System.IO.File.OpenText(FileName)
            ReadFile = sr.ReadToEnd()
            sr.Close()
        Catch ex As Exception
            ReadFile = "Error"
        End Try
    End Function

    Public Function WriteFile(ByVal FileName As String, ByVal Txt As String) As Boolean

        Try
            System.IO.File.WriteAllText(FileName, Txt)

            Return True
        Catch ex As Exception
            Return False
        End Try


    End Function

    ''' <summary>
    ''' The result is the text after whichever of "\" or "/" comes last. "C:\a\b.txt" gives "b.txt".
    ''' With neither separator, both LastIndexOf calls give -1, and the Else branch returns the
    ''' whole name.
    ''' </summary>
    Public Function GetFile(ByVal FileName As String) As String
        If FileName.LastIndexOf("\") > FileName.LastIndexOf("/") Then
            GetFile = FileName.Substring(FileName.LastIndexOf("\") + 1, Len(FileName) - FileName.LastIndexOf("\") - 1)
        Else
            GetFile = FileName.Substring(FileName.LastIndexOf("/") + 1, Len(FileName) - FileName.LastIndexOf("/") - 1)
        End If


    End Function

    ''' <summary>
    ''' The name is stripped of its folder as in GetFile, then cut at its last ".".
    ''' "report.final.csv" gives "report.final". With no ".", Substring(0, -1) throws, the empty
    ''' Catch swallows it, and the function returns Nothing.
    ''' </summary>
    Public Function GetFileNoExt(ByVal FileName As String) As String
        Dim TmpFileName As String
        If FileName.LastIndexOf("\") > FileName.LastIndexOf("/") Then
            TmpFileName = FileName.Substring(FileName.LastIndexOf("\") + 1, Len(FileName) - FileName.LastIndexOf("\") - 1)
        Else
            TmpFileName = FileName.Substring(FileName.LastIndexOf("/") + 1, Len(FileName) - FileName.LastIndexOf("/") - 1)
        End If

        Try
            GetFileNoExt = TmpFileName.Substring(0, TmpFileName.LastIndexOf("."))
        Catch ex As Exception

        End Try

    End Function

    Public Function GetPath(ByVal FileName As String) As String
        ' The last "\" or "/" ends the folder (a dialog under Mono gives "/" paths); a bare file
        ' name has neither and no folder: "".
        GetPath = FileName.Substring(0, Math.Max(0, Math.Max(FileName.LastIndexOf("\"), FileName.LastIndexOf("/"))))
    End Function

    ''' <summary>
    ''' Each non-blank line that does not start with "//" is split on "=". The trimmed text before
    ''' the first "=" is compared to strSetting without regard to case, and the trimmed text between
    ''' the first and second "=" is returned. "Server = mail.example.com" returns "mail.example.com"
    ''' for "server". A missing file makes ReadFile return "Error", which matches no key, so the
    ''' result is Nothing.
    ''' </summary>
    Public Function GetUserSetting(ByVal strSetting As String) As String

        Dim FileName As String = String.Empty
        FileName = System.Windows.Forms.Application.StartupPath & "\settings.ini"

        Dim s As String
        Dim strdata
        Dim strid As String
        Dim c As Integer

        Try
            s = ReadFile(FileName)
        Catch endException As Exception
            MsgBox(endException.Message, MsgBoxStyle.Information)
            Return Nothing
        End Try

        Try
            strdata = Split(s, vbNewLine)
        Catch endException As Exception
            Return Nothing
        End Try

        Try

            For c = 0 To UBound(strdata)
                Try
                    ' A line shorter than two characters makes Substring throw. It is marked "No"
                    ' so that it is not taken for a "//" comment.
                    strid = Trim(strdata(c)).Substring(0, 2)
                Catch endException As Exception
                    strid = "No"
                End Try

                If Trim(strdata(c)) <> "" And Not strid = "//" Then
                    Dim iArray
                    ' A non-comment line with no "=" has no iArray(1). If its key matches, the
                    ' index error reaches the outer Catch and ends the search with Nothing.
                    iArray = Split(strdata(c), "=")
                    If LCase(Trim(iArray(0))) = LCase(strSetting) Then
                        Return Trim(iArray(1))
                    End If
                End If

            Next c
        Catch endException As Exception
            Return Nothing
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' Reversing the name puts the last "." first, so the text before it, reversed back, is the
    ''' final extension. "a.tar.gz" gives "gz". A name with no "." makes IndexOf return -1, and
    ''' Substring then throws to the caller.
    ''' </summary>
    Public Function GetExtension(ByVal FileName As String)
        Dim TmpName As String
        Dim TmpExt As String

        TmpName = StrReverse(FileName)
        TmpExt = TmpName.Substring(0, TmpName.IndexOf("."))
        GetExtension = StrReverse(TmpExt)
    End Function

    ''' <summary>
    ''' All four saved settings must be non-empty for the account to count as usable.
    ''' </summary>
    Public Function ValidUserSettings() As Boolean
        With My.Settings
            If .Password = "" Then Return False
            If .SenderEmail = "" Then Return False
            If .Server = "" Then Return False
            If .Username = "" Then Return False
        End With

        Return True
    End Function

    ''' <summary>
    ''' A DataTable can belong to only one DataSet, so Add throws if ResTbl is already in another
    ''' one. The file name has minute precision, so a second log saved in the same minute replaces
    ''' the first. Folder and write errors are ignored.
    ''' </summary>
    Public Sub SaveLog(ByVal ResTbl As DataTable)
        Dim ds As New DataSet
        ds.Tables.Add(ResTbl)
        Dim LogName As String = GetLogPath() & GetTimeStamp() & ".log"

        If Not System.IO.Directory.Exists(GetLogPath()) Then
            Try
                System.IO.Directory.CreateDirectory(GetLogPath())
            Catch ex As Exception

            End Try
        End If

        Try
            ds.WriteXml(LogName)
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' This uses the same folder and timestamp as SaveLog, with ".tpl" files. The write is not
    ''' wrapped in Try, so an I/O error reaches the caller.
    ''' </summary>
    Public Sub SaveTemplate(ByVal Body As String)
        Dim LogName As String = GetLogPath() & GetTimeStamp() & ".tpl"

        If Not System.IO.Directory.Exists(GetLogPath()) Then
            Try
                System.IO.Directory.CreateDirectory(GetLogPath())
            Catch ex As Exception

            End Try
        End If

        System.IO.File.WriteAllText(LogName, Body)

    End Sub

    Public Function GetTimeStamp() As String
        ' The year, month and day are joined without zero padding, while HHmm is always four
        ' digits. The result changes once a minute.
        Return Now.Year & "_" & Now.Month & "_" & Now.Day & "_" & Format(Now, "HHmm")
    End Function
    Public Function GetUniqueImgName() As String
        ' The minute it was made, then a new GUID, so every call gives a name of its own.
        Return Now.Year & Now.Month & Now.Day & Format(Now, "HHmm") & Guid.NewGuid().ToString("N") & ".png"
    End Function

    Public Function GetLogPath() As String
        ' The path ends with "\", so callers append a file name straight onto it.
        Return System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\Garmeria\logs\"
    End Function
    Public Function GetMailingListPath() As String
        Return System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\Garmeria\mailinglists\"
    End Function
    ''' <summary>
    ''' Only the first table is written. Header names are joined unquoted, and each row's trailing
    ''' comma is cut before the line break. The result is True when the file is written and False
    ''' when the write fails.
    ''' </summary>
    Public Function ConvertToCSV(ByVal Ds As DataSet, ByVal FileName As String) As Boolean
        Dim dt As DataTable = Ds.Tables(0)
        Dim Buffer As String
        Dim s As String

        For Each dc As DataColumn In dt.Columns
            Buffer = dc.ColumnName
            s = s & Buffer & ","
        Next
        ' This removes the last comma added by the loop above.
        s = s.Substring(0, s.Length - 1) & vbNewLine

        For Each Dr As DataRow In dt.Rows
            For Each dc As DataColumn In dt.Columns
                Try
                    Buffer = Dr.Item(dc.ColumnName).ToString()
                Catch ex As Exception
                    Buffer = ""
                End Try

                ' Numbers without a comma are written bare. Other values are quoted with inner
                ' quotes doubled, so He said "hi" becomes "He said ""hi""".
                If Not IsNumeric(Buffer) OrElse Buffer.Contains(",") Then
                    Buffer = Replace(Buffer, """", """""")
                    Buffer = """" & Buffer & """"
                End If
                s = s & Buffer & ","
            Next
            s = s.Substring(0, s.Length - 1) & vbNewLine
        Next
        Try
            System.IO.File.WriteAllText(FileName, s)
            Return True
        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' Disk ID is the only hardware source turned off. The fingerprint text must parse as a number,
    ''' or CDbl throws.
    ''' </summary>
    Public Function GetFingerPrint() As String
        Dim ip As New JCS.FingerPrint
        ip.UseCpuID = True
        ip.UseBiosID = True
        ip.UseBaseID = True
        ip.UseDiskID = False
        ip.UseVideoID = True
        ip.UseMacID = True
        ip.ReturnLength = 10

        ' The product is stored in a Single, which keeps about seven significant digits, and CLng
        ' then rounds it to a whole number.
        Dim FpValue As Single = CDbl(ip.Value()) * 14.234565
        Return CLng(FpValue).ToString()

    End Function

    Public Function GetBlockedPath() As String
        Return System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\garmeria\blocked\"
    End Function
    Public Function GetBlockedFile() As String
        Return GetBlockedPath() & "blocked.xml"
    End Function

    ''' <summary>
    ''' The first table of blocked.xml is filtered on its Email column, with quotes doubled so that
    ''' an address containing "'" stays inside the filter literal. A missing file, table or column
    ''' lands in the empty Catch, and the result is the default False.
    ''' </summary>
    Public Function IsEmailBlocked(ByVal Email As String) As Boolean
        Dim ds As New DataSet
        Try
            ds.ReadXml(GetBlockedFile)
            With ds.Tables(0).DefaultView
                .RowFilter = "Email = '" & Replace(Email, "'", "''") & "'"

                If .Count > 0 Then
                    Return True
                End If
            End With

        Catch ex As Exception

        End Try


    End Function

    ''' <summary>
    ''' The argument may be a bare list name, looked up as a ".lst" file in the mailing-list folder,
    ''' or a full path that already exists.
    ''' </summary>
    Public Function MailingExists(ByVal MailingList As String) As Boolean
        Return (System.IO.File.Exists(GetMailingListPath() & MailingList & ".lst") Or System.IO.File.Exists(MailingList))
    End Function

    ''' <summary>
    ''' MailingList is a file path here. The function returns how many contacts were appended, or 0
    ''' if the list or its schema cannot be loaded.
    ''' </summary>
    Public Function CombineMailing(ByVal MailingList As String, ByVal NewContacts As DataTable, ByVal EmailField As String) As Integer

        Dim Ldt As New DataTable
        Dim Iloop As Integer
        Dim dr As DataRow
        Dim drn As DataRow
        Dim dc As DataColumn
        Dim EmailCol As String
        Dim NewRec As Integer
        Try
            Ldt.ReadXmlSchema(GetSchema(MailingList))
            Ldt.ReadXml(MailingList)
        Catch ex As Exception
            Exit Function
        End Try

        EmailCol = GetEmailField(Ldt)

        For Each drn In NewContacts.Rows

            If drn.RowState <> DataRowState.Deleted Then
                dr = Ldt.NewRow
                Iloop = 0
                ' Columns are copied by name. A column that the list lacks throws and is skipped,
                ' and Iloop counts only the values copied.
                For Each dc In NewContacts.Columns
                    Try
                        dr(dc.ColumnName) = drn(dc.ColumnName).ToString
                        Iloop = Iloop + 1
                    Catch ex As Exception

                    End Try
                Next


                Try
                    ' The address is also copied into the list's own address column, which may
                    ' have a different name from EmailField.
                    dr(EmailCol) = drn(EmailField).ToString
                    Iloop = Iloop + 1
                Catch ex As Exception

                End Try
                If Iloop > 0 Then
                    ' Ldt already holds the rows added earlier in this loop, so an address
                    ' repeated within NewContacts is added once.
                    If Not EmailExists(drn(EmailField).ToString, Ldt) Then
                        Ldt.Rows.Add(dr)
                        NewRec = NewRec + 1
                    End If
                End If
            End If

        Next
        ' A failed write, which AddMailing has reported, returns 0.
        If AddMailing(Ldt, MailingList) Then Return NewRec
    End Function

    ''' <summary>
    ''' Addresses are compared trimmed and lowercased. GetEmailField is called again for every row.
    ''' With no match, the result is the default False.
    ''' </summary>
    Public Function EmailExists(ByVal Email As String, ByVal Tbl As DataTable) As Boolean
        For Each drin As DataRow In Tbl.Rows
            If drin(GetEmailField(Tbl)).ToString.Trim.ToLower = Email.Trim.ToLower Then Return True
        Next
    End Function

    Public Function AddMailing(ByVal Contacts As DataTable, ByVal MailingList As String) As Boolean
        Try
            ' The old list and schema are removed before the new ones are written. If a write
            ' fails, the user is told and the result is False; the caller still holds the rows.
            System.IO.File.Delete(MailingList)
        Catch ex As Exception

        End Try

        Try
            System.IO.File.Delete(GetSchema(MailingList))
        Catch ex As Exception

        End Try

        Try
            ' The schema is written first so that the ReadXmlSchema call in CombineMailing can
            ' load column types before the data.
            Contacts.WriteXmlSchema(GetSchema(MailingList))
            Contacts.WriteXml(MailingList)
        Catch ex As Exception
            MsgBox("Could not save the mailing list: " & ex.Message, MsgBoxStyle.Exclamation)
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' "C:\lists\club.lst" gives "C:\lists\club.xsd". A path with no "." just gets ".xsd" appended.
    ''' </summary>
    Public Function GetSchema(ByVal MailingList As String) As String
        If MailingList.LastIndexOf(".") > -1 Then
            Return MailingList.Substring(0, MailingList.LastIndexOf(".")) & ".xsd"
        Else
            Return MailingList & ".xsd"
        End If
    End Function


    ''' <summary>
    ''' A column scores a hit when a live row holds a value with "@" that passes IsValidEmail. It is
    ''' returned after two hits, or after one when the table has fewer than two rows. Otherwise the
    ''' first column whose name contains "email" is returned, and failing that, "Email Address".
    ''' </summary>
    Public Function GetEmailField(ByVal Tbl As DataTable) As String
        Dim dc As DataColumn
        Dim EmailField As String
        Dim Fndcount As Integer
        Dim ReqCount As Integer
        If Tbl.Rows.Count >= 2 Then
            ReqCount = 2
        Else
            ReqCount = 1
        End If

        For Each dr As DataRow In Tbl.Rows
            If Not dr.RowState = DataRowState.Detached And Not dr.RowState = DataRowState.Deleted Then
                For Each dc In Tbl.Columns
                    If dr(dc.ColumnName).ToString.IndexOf("@") > -1 And IsValidEmail(dr(dc.ColumnName).ToString) Then
                        If EmailField = "" Then
                            EmailField = dc.ColumnName
                            Fndcount = Fndcount + 1
                        ElseIf EmailField = dc.ColumnName Then
                            Fndcount = Fndcount + 1
                        Else
                            ' The hit count is not reset on a switch, so after a switch one more
                            ' hit in the new column can reach ReqCount.
                            EmailField = dc.ColumnName
                        End If
                        If Fndcount >= ReqCount Then
                            Return EmailField
                        End If
                    End If
                Next
            End If
        Next

        For Each dc In Tbl.Columns
            If dc.ColumnName.ToLower.IndexOf("email") > -1 Then
                Return dc.ColumnName
            End If
        Next


        Return "Email Address"
    End Function

    Public Function GetOutlookContactsTable() As DataTable
        ' Columns added by name alone get the String type.
        Dim RetVal As New DataTable("Contacts")
        RetVal.Columns.Add("Birthday")
        RetVal.Columns.Add("BusinessAddress")
        RetVal.Columns.Add("BusinessAddressCity")
        RetVal.Columns.Add("BusinessAddressCountry")
        RetVal.Columns.Add("BusinessAddressPostalCode")
        RetVal.Columns.Add("BusinessAddressState")
        RetVal.Columns.Add("BusinessAddressStreet")
        RetVal.Columns.Add("BusinessTelephoneNumber")
        RetVal.Columns.Add("CompanyMainTelephoneNumber")
        RetVal.Columns.Add("CompanyName")
        RetVal.Columns.Add("Department")
        RetVal.Columns.Add("Email1Address")
        RetVal.Columns.Add("Email1DisplayName")
        RetVal.Columns.Add("Email2Address")
        RetVal.Columns.Add("Email2DisplayName")
        RetVal.Columns.Add("FirstName")
        RetVal.Columns.Add("FullName")
        RetVal.Columns.Add("Gender")
        RetVal.Columns.Add("Hobby")
        RetVal.Columns.Add("Home2TelephoneNumber")
        RetVal.Columns.Add("HomeAddress")
        RetVal.Columns.Add("HomeAddressCity")
        RetVal.Columns.Add("HomeAddressCountry")
        RetVal.Columns.Add("HomeAddressPostalCode")
        RetVal.Columns.Add("HomeAddressState")
        RetVal.Columns.Add("HomeAddressStreet")
        RetVal.Columns.Add("HomeTelephoneNumber")
        RetVal.Columns.Add("Initials")
        RetVal.Columns.Add("JobTitle")
        RetVal.Columns.Add("LastName")
        RetVal.Columns.Add("MailingAddress")
        RetVal.Columns.Add("MailingAddressCity")
        RetVal.Columns.Add("MailingAddressCountry")
        RetVal.Columns.Add("MailingAddressPostalCode")
        RetVal.Columns.Add("MailingAddressPostOfficeBox")
        RetVal.Columns.Add("MailingAddressState")
        RetVal.Columns.Add("MailingAddressStreet")
        RetVal.Columns.Add("MobileTelephoneNumber")
        RetVal.Columns.Add("Title")
        RetVal.Columns.Add("WebPage")
        Return RetVal
    End Function

    ''' <summary>
    ''' Outlook is late-bound. The "Work Offline" command switches the current state, so it runs
    ''' only when Session.Offline differs from bVal. Any COM error is ignored.
    ''' </summary>
    Public Sub OutlookOffline(ByVal Outlook As Object, ByVal bVal As Boolean)
        Try
            If Outlook.Session.Offline <> bVal Then
                Outlook.ActiveExplorer.CommandBars("File").Controls("Work Offline").Execute()

            End If
        Catch ex As Exception

        End Try
    End Sub
#End Region

End Module
