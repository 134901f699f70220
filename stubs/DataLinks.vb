' Stand-ins for Windows' data-link dialog (MSDASC.DataLinksClass) and ADO's Connection. PromptEdit
' asks the user for a connection string (e.g. "Provider=MSDASQL.1;Data Source=<ODBC DSN>") and
' returns False on cancel; Provider, ConnectionString and Properties come from that string.
Namespace ADODB
    Public Class Connection
        Public Property ConnectionString As String = ""

        Public ReadOnly Property Provider As String
            Get
                Return Properties("Provider").Value
            End Get
        End Property

        Public ReadOnly Property Properties(ByVal Name As String) As [Property]
            Get
                Dim builder As New Data.Common.DbConnectionStringBuilder With {.ConnectionString = ConnectionString}
                Dim value As Object = Nothing
                builder.TryGetValue(Name, value)
                Return New [Property] With {.Value = If(value, "").ToString()}
            End Get
        End Property
    End Class

    Public Class [Property]
        Public Property Value As String
    End Class
End Namespace

Namespace MSDASC
    Public Class DataLinksClass
        Public Function PromptEdit(ByRef Connection As Object) As Boolean
            Dim answer As String = InputBox("Connection string (e.g. Provider=MSDASQL.1;Data Source=<ODBC DSN>)", "Data Link Properties", Connection.ConnectionString)
            If answer = "" Then Return False
            Connection.ConnectionString = answer
            Return True
        End Function
    End Class
End Namespace
