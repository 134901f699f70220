' Stand-in for the three web services the program calls (activate, bounceinfo, fileupload: SOAP 1.1,
' namespace http://tempuri.org/): one host on 127.0.0.1:8089 that answers their SOAP envelopes
' with a plain HttpListener, and hands the uploaded files back on GET.
'   activate    ActivateProduct always answers "Fail" (a licence server's stand-in refuses);
'               GetKey gives no key.
'   bounceinfo  GetList(ListType) returns a DataSet whose table has an "item" column, read from
'               bounceinfo/<ListType>.txt beside the host (one subject phrase or sender a line).
'   fileupload  UploadFile(f, fileName, Path) stores the file under the folder Path of files/
'               beside the host and returns its name.
Imports System.Net
Imports System.Xml.Linq
Imports System.Xml.Serialization

Module ServiceHost
    ReadOnly Tempuri As XNamespace = "http://tempuri.org/"
    ReadOnly Soap As XNamespace = "http://schemas.xmlsoap.org/soap/envelope/"
    ReadOnly Here As String = AppDomain.CurrentDomain.BaseDirectory
    ReadOnly UploadDir As String = IO.Path.Combine(Here, "files")

    Sub Main()
        Pop3Server.Start()
        Dim listener As New HttpListener
        listener.Prefixes.Add("http://127.0.0.1:8089/")
        listener.Start()
        Do
            Dim ctx As HttpListenerContext = listener.GetContext()
            Try
                If ctx.Request.HttpMethod = "GET" Then SendFile(ctx) Else Answer(ctx)
            Catch ex As Exception
                Console.Error.WriteLine(ex)
                ctx.Response.StatusCode = 500
            End Try
            ctx.Response.Close()
        Loop
    End Sub

    Private Sub Answer(ByVal ctx As HttpListenerContext)
        Dim request As XElement = XDocument.Load(ctx.Request.InputStream).Root.Element(Soap + "Body").Elements().First()
        Dim arg = Function(name As String) CStr(request.Element(Tempuri + name))
        Dim result As Object = Nothing
        Select Case request.Name.LocalName
            Case "ActivateProduct"
                result = "Fail"
            Case "GetList"
                Dim ds As New DataSet
                Dim table As DataTable = ds.Tables.Add(arg("ListType"))
                table.Columns.Add("item")
                For Each line As String In IO.File.ReadAllLines(IO.Path.Combine(Here, "bounceinfo", arg("ListType") & ".txt"))
                    table.Rows.Add(line)
                Next
                result = ds
            Case "UploadFile"
                Dim folder As String = IO.Path.Combine(UploadDir, arg("Path"))
                IO.Directory.CreateDirectory(folder)
                result = IO.Path.GetFileName(arg("fileName"))
                IO.File.WriteAllBytes(IO.Path.Combine(folder, result), Convert.FromBase64String(arg("f")))
        End Select

        ctx.Response.ContentType = "text/xml; charset=utf-8"
        Using w As Xml.XmlWriter = Xml.XmlWriter.Create(ctx.Response.OutputStream)
            w.WriteStartElement("soap", "Envelope", Soap.NamespaceName)
            w.WriteStartElement("soap", "Body", Soap.NamespaceName)
            w.WriteStartElement(request.Name.LocalName & "Response", Tempuri.NamespaceName)
            ' No result element (GetKey) reads back as Nothing in the proxy.
            If result IsNot Nothing Then
                Dim root As New XmlRootAttribute(request.Name.LocalName & "Result") With {.Namespace = Tempuri.NamespaceName}
                Call New XmlSerializer(result.GetType(), root).Serialize(w, result)
            End If
            w.WriteEndDocument()
        End Using
    End Sub

    Private Sub SendFile(ByVal ctx As HttpListenerContext)
        Dim file As String = IO.Path.Combine(UploadDir, Uri.UnescapeDataString(ctx.Request.Url.AbsolutePath).TrimStart("/"c))
        If Not IO.File.Exists(file) Then
            ctx.Response.StatusCode = 404
            Return
        End If
        Dim bytes() As Byte = IO.File.ReadAllBytes(file)
        ctx.Response.OutputStream.Write(bytes, 0, bytes.Length)
    End Sub
End Module
