' Wraps OLE DB and ODBC connections so a caller can open a spreadsheet, a delimited text file, a
' database file or a server database, then read it into DataSets or list its sheets and tables.
' The Open methods close any current connection, build a connection string from the file
' extension, from explicit server settings or from a data link dialog, and record in
' ConnectionType which of the two connection objects is live. GetData, Sheets and Tables reopen
' that connection when it is closed, read through a data adapter or a schema query, and close it
' again. Each read therefore stands on its own. The spreadsheet reads rebuild their connection
' from FileName, which OpenFile keeps.
Imports System.Data.OleDb
Imports System.Data.Odbc

Public Class cDataReader

    'General
    Private _Connection As Object
    ''' <summary>
    ''' Path given to OpenFile. GetData(Sheet) and Sheets pass it back to OpenConnection to reopen,
    ''' and its extension decides whether the sheet rules and header promotion apply.
    ''' </summary>
    Private _FileName As String
    Private _DataSource As String
    ''' <summary>
    ''' Set by OpenConnection and GetCustomConnString, and read to choose the branch in
    ''' ConnectionState, GetData(Query) and Tables. Until an Open call sets it, it holds 0, which
    ''' matches no branch.
    ''' </summary>
    Private _ConnectionType As eConnectionType
    Private _ConnectionState As eConnectionState

    Private WithEvents _OleConn As OleDb.OleDbConnection
    Private WithEvents _ODBCConn As Odbc.OdbcConnection


    ''' <summary>
    ''' Open is 1, as in System.Data.ConnectionState. CloseConnection depends on this when it
    ''' compares the late-bound connection's State with this enum.
    ''' </summary>
    Enum eConnectionState
        Open = 1
        Closed = 2
    End Enum

    Private Enum eConnectionType
        OleDB = 1
        ODBC = 2
    End Enum

    Public Enum eQueryType
        SQL = 1
        Table = 2
        StoredProc = 3
    End Enum

    Private Enum eDatabase
        XLS = 1
        CSV = 2
        MDB = 3
        SQL = 4
        Custom = 5
    End Enum


    ReadOnly Property ConnectionState() As eConnectionState
        Get

            ' Maps the live connection's state onto the two-value enum. Any error, such as the
            ' matching connection object being Nothing, reads as Closed. If ConnectionType was
            ' never set, no branch runs and the default 0 comes back, which is neither Open nor
            ' Closed.
            Select Case ConnectionType
                Case eConnectionType.OleDB
                    Try
                        Select Case OleConn.State
                            Case System.Data.ConnectionState.Open
                                Return eConnectionState.Open
                            Case Else
                                Return eConnectionState.Closed
                        End Select
                    Catch ex As Exception
                        Return eConnectionState.Closed
                    End Try
                Case eConnectionType.ODBC
                    Try
                        Select Case ODBCConn.State
                            Case System.Data.ConnectionState.Open
                                Return eConnectionState.Open
                            Case Else
                                Return eConnectionState.Closed
                        End Select
                    Catch ex As Exception
                        Return eConnectionState.Closed
                    End Try
            End Select

        End Get
    End Property

    Private Property OleConn() As OleDbConnection
        Get
            Return _OleConn
        End Get
        Set(ByVal Value As OleDbConnection)
            _OleConn = Value
        End Set
    End Property

    Private Property ODBCConn() As OdbcConnection
        Get
            Return _ODBCConn
        End Get
        Set(ByVal Value As OdbcConnection)
            _ODBCConn = Value
        End Set
    End Property


    ''' <summary>
    ''' The connection of the current ConnectionType: OleConn unless an ODBC source was opened last.
    ''' </summary>
    Private ReadOnly Property Connection() As Object
        Get
            Try
                If Not OleConn Is Nothing AndAlso ConnectionType <> eConnectionType.ODBC Then
                    Return OleConn
                End If
            Catch ex As Exception

            End Try
            Try
                If Not ODBCConn Is Nothing Then
                    Return ODBCConn
                End If
            Catch ex As Exception

            End Try
        End Get
    End Property

    Private Property ConnectionType() As eConnectionType
        Get
            Return _ConnectionType
        End Get
        Set(ByVal Value As eConnectionType)
            _ConnectionType = Value
        End Set
    End Property

    Private Property FileName() As String
        Get
            Return _FileName
        End Get
        Set(ByVal Value As String)
            _FileName = Value
        End Set
    End Property

    Private Property DataSource() As String
        Get
            Return _DataSource
        End Get
        Set(ByVal Value As String)
            _DataSource = Value
        End Set
    End Property

    ''' <summary>
    ''' Takes the text after the last dot, in lower case, by reversing the name and cutting at the
    ''' first dot. For "C:\data\Book.XLS" the reverse is "SLX.kooB\atad\:C", the cut gives "SLX",
    ''' and reversing again yields "xls". A name with no dot returns an empty string.
    ''' </summary>
    Private Function GetExtension(ByVal FileName As String) As String
        Dim Ext As String
        Dim RevExt As String
        RevExt = StrReverse(FileName)
        If RevExt.IndexOf(".") < 0 Then Return ""
        Ext = RevExt.Substring(0, RevExt.IndexOf("."))
        Ext = StrReverse(Ext)
        Return Ext.ToLower
    End Function


    Private Function GetConnString(ByVal Database As eDatabase, ByVal Datasource As String, Optional ByVal ServerName As String = "", Optional ByVal UseSSPI As Boolean = True, Optional ByVal UID As String = "", Optional ByVal PWD As String = "") As String
        ' Builds an OLE DB string for the Jet provider or for SQLOLEDB. The workbook string sets
        ' HDR=No, so the first row arrives as data and AddColumnNames later turns it into column
        ' names. The text string points at the folder, because the text driver treats the folder
        ' as the database and each file in it as a table. Custom matches no case, so the result is
        ' Nothing.
        Select Case Database

            Case eDatabase.XLS
                Return "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Datasource & ";Mode=Share Deny None;Extended Properties=""Excel 8.0;Imex=2;HDR=No"";Persist Security Info=False"
            Case eDatabase.CSV
                Return "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & GetPath(Datasource) & ";Mode=Share Deny None;Extended Properties=""Text;HDR=Yes;FMT=Delimited"";Persist Security Info=False"
            Case eDatabase.MDB
                Return "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Datasource & ";Persist Security Info=False"
            Case eDatabase.SQL
                ' With SSPI the current Windows login is used and UID and PWD are ignored.
                ' Otherwise UID and PWD are placed in the string as given.
                If UseSSPI Then
                    Return "Provider=SQLOLEDB.1;Integrated Security=SSPI;Persist Security Info=False;Initial Catalog=" & Datasource & ";Data Source=" & ServerName
                Else
                    Return "Provider=SQLOLEDB.1;Password=" & PWD & ";Persist Security Info=True;User ID=" & UID & ";Initial Catalog=" & Datasource & ";Data Source=" & ServerName
                End If

        End Select

    End Function

    Private Function GetCustomConnString() As String

        ' The data link dialog edits an ADO connection, and PromptEdit returns True only when the
        ' user confirms it.
        Dim Datalinks As New MSDASC.DataLinksClass
        Dim Connection As New ADODB.Connection

        If Datalinks.PromptEdit(Connection) Then
            ' Sets ConnectionType as a side effect, and OpenCustomConnection reads it right after
            ' this call. MSDASQL.1 is the OLE DB bridge to ODBC, so its data source becomes a DSN
            ' string for OdbcConnection. Every other provider keeps its full OLE DB string.
            Select Case Connection.Provider
                Case "MSDASQL.1"
                    ConnectionType = eConnectionType.ODBC
                    Return "DSN=" & Connection.Properties("Data Source").Value
                Case Else
                    ConnectionType = eConnectionType.OleDB
                    Return Connection.ConnectionString
            End Select
        Else
            Return Nothing
        End If

    End Function

    Private Function GetPath(ByVal FileName As String) As String
        Try
            ' Returns the folder without its trailing backslash, so "C:\data\list.csv" gives
            ' "C:\data". With no backslash, LastIndexOf gives -1, Substring throws, and the
            ' function returns Nothing.
            Return FileName.Substring(0, FileName.LastIndexOf("\"))
        Catch ex As Exception
        End Try

    End Function

    ''' <summary>
    ''' Any extension other than xls, csv or mdb is taken as a server database name, all through OLE
    ''' DB. UseSSPI defaults to False here, unlike in GetConnString.
    ''' </summary>
    Private Sub OpenConnection(ByVal DataSource As String, Optional ByVal ServerName As String = "", Optional ByVal UseSSPI As Boolean = False, Optional ByVal UID As String = "", Optional ByVal PWD As String = "")

        ' The extension must match exactly in lower case. Any other value, including a name with
        ' no extension, takes the server branch with the given server, credentials and UseSSPI.
        If GetExtension(DataSource) = "xls" Then
            OleConn = New OleDbConnection(GetConnString(eDatabase.XLS, DataSource))
        ElseIf GetExtension(DataSource) = "csv" Then
            OleConn = New OleDbConnection(GetConnString(eDatabase.CSV, DataSource))
        ElseIf GetExtension(DataSource) = "mdb" Then
            OleConn = New OleDbConnection(GetConnString(eDatabase.MDB, DataSource))
        Else
            OleConn = New OleDbConnection(GetConnString(eDatabase.SQL, DataSource, ServerName, UseSSPI, UID, PWD))
        End If
        ' Set before Open, so a failed open still leaves OleDB selected. Exceptions from Open are
        ' not caught here and reach the caller.
        ConnectionType = eConnectionType.OleDB

        OleConn.Open()

    End Sub

    Private Sub OpenCustomConnection()
        Try
            Dim CustConn As String
            CustConn = GetCustomConnString()
            ' Nothing means the dialog was cancelled. The connection that OpenDb closed beforehand
            ' stays as it was.
            If CustConn = Nothing Then
                Exit Sub
            Else

                ' Open errors on either branch are discarded, so a caller learns of a failure only
                ' by checking ConnectionState afterwards.
                Select Case ConnectionType
                    Case eConnectionType.OleDB
                        OleConn = New OleDbConnection(CustConn)
                        Try
                            OleConn.Open()
                        Catch ex As Exception
                        End Try
                    Case eConnectionType.ODBC
                        ODBCConn = New OdbcConnection(CustConn)
                        Try
                            ODBCConn.Open()
                        Catch ex As Exception
                        End Try
                End Select

            End If
        Catch ex As Exception

        End Try

    End Sub

    Private Sub CloseConnection()
        ' Errors are skipped, and this covers the case where Connection is Nothing. The comparison
        ' works because a System.Data state of Open and eConnectionState.Open are both 1.
        On Error Resume Next
        If Connection.State = eConnectionState.Open Then Connection.Close()
    End Sub

    Public Sub OpenFile(ByVal FileName As String)
        Me.FileName = FileName
        ' Closing first lets one instance move between sources. A failure to close is ignored,
        ' while a failure to open propagates.
        Try : CloseConnection() : Catch ex As Exception : End Try
        OpenConnection(FileName)
    End Sub

    Public Sub OpenDb(ByVal Database As String)
        DataSource = Database
        Try : CloseConnection() : Catch ex As Exception : End Try
        OpenConnection(Database)
    End Sub

    Public Sub OpenDb()
        Try : CloseConnection() : Catch ex As Exception : End Try
        OpenCustomConnection()
    End Sub

    Public Sub OpenDb(ByVal Database As String, ByVal ServerName As String, ByVal UseSSPI As Boolean, ByVal UID As String, ByVal PWD As String)
        DataSource = Database
        Try : CloseConnection() : Catch ex As Exception : End Try
        OpenConnection(DataSource, ServerName, UseSSPI, UID, PWD)
    End Sub

    'Excel Specific
    Public Function GetData(Optional ByVal Sheet As String = "") As DataSet

        ' The connection is rebuilt from FileName rather than reopened, so OpenFile must have been
        ' called first. If the rebuild fails, the error becomes number 909.
        If OleConn Is Nothing OrElse OleConn.State <> System.Data.ConnectionState.Open Then
            Try
                OpenConnection(FileName)
            Catch ex As Exception
                Err.Raise(909, , "Oledb Connection is closed.")
            End Try
        End If
        ' A workbook needs a sheet name and raises 908 without one. Other files are read whole, as
        ' the table named by GetFile.
        If GetExtension(FileName) = "xls" And Sheet = "" Then Err.Raise(908, , "No sheet selected.")


        '$$ does not go down to IVxxxx, but seems to bug out
        Dim strSQL As String
        If Sheet <> "" Then
            ' Reads the sheet's fixed range of 256 columns (A to IV) and 65536 rows. A name from
            ' Sheets such as "'My Sheet$" gives "['My Sheet$$A1:IV65536]", and the two
            ' replacements below leave "[My Sheet$A1:IV65536]".
            strSQL = "SELECT * FROM [" & Sheet & "$A1:IV65536]"
        Else
            strSQL = "SELECT * FROM [" & GetFile(FileName) & "]"
        End If

        strSQL = strSQL.Replace("$$", "$")
        strSQL = strSQL.Replace("'", "")

        Dim da As New OleDbDataAdapter(strSQL, OleConn)


        Dim dt As New DataTable()
        Dim ds As New DataSet()

        Try
            ' An OleDbException returns Nothing before CloseConnection runs. Other exceptions
            ' reach the caller.
            da.Fill(ds)
        Catch ex As OleDbException
            Return Nothing
        End Try

        ' Only workbook data is read with HDR=No, so only workbook data needs its first row
        ' promoted to column names.
        If GetExtension(FileName) = "xls" Then AddColumnNames(ds)


        CloseConnection()

        Return ds
    End Function

    'SQL Specific
    Public Function GetData(ByVal Query As String, ByVal QueryType As eQueryType) As DataSet

        ' Unlike the sheet overload, this reopens the existing connection object with its own
        ' connection string. It returns Nothing if that fails or if ConnectionType was never set.
        Select Case ConnectionType
            'Microsoft.Jet.OLEDB.4
            Case eConnectionType.OleDB

                If OleConn Is Nothing Then
                    Err.Raise(909, , "Oledb Connection is closed.")
                End If

                If OleConn.State <> System.Data.ConnectionState.Open Then
                    Try
                        OleConn.Open()
                    Catch ex As Exception
                        Return Nothing
                    End Try
                End If

                Dim strSQL As String
                ' Table wraps the name in SELECT * FROM. SQL and StoredProc are both sent
                ' unchanged as command text.
                Select Case QueryType
                    Case eQueryType.Table
                        strSQL = "SELECT * FROM " & Query
                    Case Else
                        strSQL = Query
                End Select

                Dim da As New OleDbDataAdapter(strSQL, OleConn)
                Dim dt As New DataTable()
                Dim ds As New DataSet()

                Try
                    da.Fill(ds)
                Catch ex As OleDbException
                    Return Nothing
                End Try


                CloseConnection()

                Return ds

                'ODBC Generic
            Case eConnectionType.ODBC
                If ODBCConn Is Nothing Or ODBCConn.State <> System.Data.ConnectionState.Open Then
                    Try
                        ODBCConn.Open()
                    Catch ex As Exception
                        Return Nothing
                    End Try
                End If

                Dim strSQL As String
                Select Case QueryType
                    Case eQueryType.Table
                        strSQL = "SELECT * FROM " & Query
                    Case Else
                        strSQL = Query
                End Select

                Dim da As New OdbcDataAdapter(strSQL, ODBCConn)
                Dim dt As New DataTable()
                Dim ds As New DataSet()

                Try
                    da.Fill(ds)
                Catch ex As OdbcException
                    Return Nothing
                End Try


                CloseConnection()

                Return ds

        End Select


    End Function

    ''' <summary>
    ''' Default property, so reader(1) returns the first sheet name. SheetNumber counts from 1, as
    ''' in a Collection. A value of 0 or less returns the whole Collection, and a number past the
    ''' end raises an error. The schema is read through the open connection, which is closed again
    ''' before returning.
    ''' </summary>
    Default Public ReadOnly Property Sheets(ByVal SheetNumber As Integer) As Object
        Get
            Dim dtXls As DataTable
            Dim dwXls As DataRow
            Dim strTable As String
            Dim colTables As New Collection

            If OleConn Is Nothing Then
                Err.Raise(909, , "Oledb Connection is closed.")
            ElseIf OleConn.State <> System.Data.ConnectionState.Open Then
                Try : OpenConnection(FileName) : Catch ex As Exception : Err.Raise(909, , "Oledb Connection is closed.") : End Try
            End If

            dtXls = OleConn.GetOleDbSchemaTable(OleDbSchemaGuid.Tables, Nothing)

            For Each dwXls In dtXls.Rows
                ' Jet lists worksheets with a trailing "$", so "Sheet1$" becomes "Sheet1". Names
                ' of sheets with spaces also keep their leading quote, which GetData removes. A
                ' named range has neither and keeps its whole name.
                strTable = dwXls.Item("TABLE_NAME").ToString

                ' For a quoted name such as "'My Sheet$'" only the closing quote is cut, leaving
                ' "'My Sheet$". GetData's replacements finish the cleanup.
                If strTable.EndsWith("$") Or strTable.EndsWith("'") Then strTable = strTable.Substring(0, Len(strTable) - 1)
                colTables.Add(strTable, , , )
            Next

            CloseConnection()
            If SheetNumber > 0 Then Return colTables(SheetNumber) Else Return colTables
        End Get
    End Property

    ReadOnly Property Tables(Optional ByVal iTable As Integer = 0) As Object
        Get

            Dim dtXls As DataTable
            Dim dwXls As DataRow
            Dim strTable As String
            Dim colTables As New Collection

            ' A connection that cannot be opened returns Nothing. If ConnectionType was never set,
            ' dtXls stays Nothing and only the close below runs.
            Select Case ConnectionType
                Case eConnectionType.OleDB
                    If OleConn Is Nothing Or OleConn.State <> System.Data.ConnectionState.Open Then
                        Try : OleConn.Open() : Catch ex As Exception : Return Nothing : End Try
                    End If
                    dtXls = OleConn.GetOleDbSchemaTable(OleDbSchemaGuid.Tables, Nothing)
                Case eConnectionType.ODBC
                    If ODBCConn Is Nothing Or ODBCConn.State <> System.Data.ConnectionState.Open Then
                        Try : ODBCConn.Open() : Catch ex As Exception : Return Nothing : End Try
                    End If
                    Try
                        dtXls = ODBCConn.GetSchema("Tables")
                    Catch ex As Exception
                        ' Mono's System.Data has no ODBC metadata, so the current database's
                        ' tables are read from INFORMATION_SCHEMA through the same connection.
                        dtXls = New DataTable
                        Dim da As New OdbcDataAdapter("SELECT TABLE_NAME, TABLE_TYPE FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_SCHEMA = DATABASE()", ODBCConn)
                        da.Fill(dtXls)
                    End Try
            End Select

            If dtXls Is Nothing Then
                CloseConnection()
            Else
                For Each dwXls In dtXls.Rows
                    ' A row is dropped when its TABLE_TYPE contains "system", "access" or "stored"
                    ' in any case. So "SYSTEM TABLE" and "ACCESS TABLE" are skipped, while "TABLE"
                    ' and "VIEW" are kept.
                    Select Case True
                        Case dwXls("TABLE_TYPE").ToString.ToLower.IndexOf("system") > -1
                            'Ignore JET Tables
                        Case dwXls("TABLE_TYPE").ToString.ToLower.IndexOf("access") > -1
                            'Ignore Access Tables
                        Case dwXls("TABLE_TYPE").ToString.ToLower.IndexOf("stored") > -1
                            'Solomon SQL procs.
                        Case Else
                            strTable = dwXls.Item("TABLE_NAME").ToString
                            colTables.Add(strTable, , , )
                    End Select
                Next

                CloseConnection()
                ' Indexed as in Sheets: counting from 1, with 0 or less returning the whole
                ' Collection.
                If iTable > 0 Then Return colTables(iTable) Else Return colTables

            End If

        End Get
    End Property

    Private Sub AddColumnNames(ByRef Ds As DataSet)
        ' Promotes the first data row to column names and then removes that row. Count follows
        ' each column's position, so cell i of row 0 names column i. When a name is rejected, such
        ' as a second "Total" in the header, that column becomes "Column " plus its 1-based
        ' position. An empty table is left unchanged.
        Dim Dt As DataTable = Ds.Tables(0)
        Dim Count As Integer
        If Dt.Rows.Count = 0 Then Exit Sub
        For Each col As DataColumn In Dt.Columns
            Try
                col.ColumnName = Dt.Rows(0).Item(Count).ToString
            Catch ex As Exception
                col.ColumnName = "Column " & (Count + 1).ToString
            End Try

            Count += 1
        Next
        Dt.Rows.RemoveAt(0)
    End Sub


    ''' <summary>
    ''' Sheets(1) runs first and closes the connection, and GetData then rebuilds it from FileName.
    ''' The row count is taken after the header row is removed, so a sheet with only a header row
    ''' returns False.
    ''' </summary>
    Public Function HasData() As Boolean

        'Guarentees access
        Try
            ' An xls file is read from its first sheet. A Nothing result or any error falls through
            ' to the default False.
            If GetData(If(GetExtension(FileName) = "xls", Sheets(1), "")).Tables(0).Rows.Count > 0 Then Return True
        Catch ex As Exception

        End Try

    End Function

    Private Sub _ODBCConn_StateChange(ByVal sender As Object, ByVal e As System.Data.StateChangeEventArgs) Handles _ODBCConn.StateChange

    End Sub


End Class
