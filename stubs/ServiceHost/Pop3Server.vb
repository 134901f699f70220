' Stand-in for a POP3 server (RFC 1939), for the bounce backs: on 127.0.0.1:1110 it serves the
' .eml files of mailbox/<user>/ beside the host (sorted by name; the UIDL is the file name). A
' user without a folder is refused; the password is not checked. DELE removes the file at QUIT.
Imports System.Net.Sockets

Module Pop3Server
    ReadOnly Mailboxes As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "mailbox")

    Sub Start()
        Dim listener As New TcpListener(Net.IPAddress.Loopback, 1110)
        listener.Start()
        Dim accept As New Threading.Thread(Sub()
                                               Do
                                                   Dim client As TcpClient = listener.AcceptTcpClient()
                                                   Call New Threading.Thread(Sub() Serve(client)) With {.IsBackground = True}.Start()
                                               Loop
                                           End Sub) With {.IsBackground = True}
        accept.Start()
    End Sub

    Private Sub Serve(ByVal client As TcpClient)
        Using stream As NetworkStream = client.GetStream(),
              reader As New IO.StreamReader(stream, Text.Encoding.ASCII),
              writer As New IO.StreamWriter(stream, Text.Encoding.ASCII) With {.NewLine = vbCrLf, .AutoFlush = True}
            Dim folder As String = Nothing
            Dim files() As String = Nothing
            Dim deleted As New HashSet(Of Integer)
            ' The message of number n (1-based), or Nothing when there is none or it is deleted.
            Dim message = Function(n As Integer) If(n >= 1 AndAlso n <= files.Length AndAlso Not deleted.Contains(n), IO.File.ReadAllLines(files(n - 1)), Nothing)
            Dim size = Function(lines() As String) lines.Sum(Function(l) l.Length + 2)
            Dim live = Function() Enumerable.Range(1, files.Length).Where(Function(n) Not deleted.Contains(n))
            writer.WriteLine("+OK POP3 server ready")
            Do
                Dim line As String = reader.ReadLine()
                If line Is Nothing Then Exit Do
                Dim args() As String = line.Split(" "c)
                Dim n As Integer = If(args.Length > 1, Val(args(1)), 0)
                Dim command As String = args(0).ToUpperInvariant()
                ' Before PASS, this stub answers -ERR to every command except CAPA, USER, PASS,
                ' NOOP and QUIT. After login it still accepts USER and PASS, and before login NOOP
                ' gets +OK. RFC 1939 allows USER and PASS only before login and NOOP only after
                ' it.
                If files Is Nothing AndAlso Not {"CAPA", "USER", "PASS", "NOOP", "QUIT"}.Contains(command) Then command = "-"
                Select Case command
                    Case "CAPA"
                        writer.Write("+OK" & vbCrLf & "USER" & vbCrLf & "UIDL" & vbCrLf & "TOP" & vbCrLf & "." & vbCrLf)
                    Case "USER"
                        folder = If(args.Length > 1, IO.Path.Combine(Mailboxes, IO.Path.GetFileName(args(1))), "")
                        writer.WriteLine(If(IO.Directory.Exists(folder), "+OK", "-ERR no such mailbox"))
                    Case "PASS"
                        If folder Is Nothing OrElse Not IO.Directory.Exists(folder) Then
                            writer.WriteLine("-ERR USER first")
                        Else
                            files = IO.Directory.GetFiles(folder, "*.eml").OrderBy(Function(f) f, StringComparer.Ordinal).ToArray()
                            writer.WriteLine("+OK " & files.Length & " messages")
                        End If
                    Case "STAT"
                        writer.WriteLine("+OK " & live().Count() & " " & live().Sum(Function(i) size(message(i))))
                    Case "LIST", "UIDL"
                        Dim answer = Function(i As Integer) i & " " & If(command = "LIST", CStr(size(message(i))), IO.Path.GetFileNameWithoutExtension(files(i - 1)))
                        If args.Length > 1 Then
                            writer.WriteLine(If(message(n) Is Nothing, "-ERR no such message", "+OK " & answer(n)))
                        Else
                            writer.WriteLine("+OK")
                            For Each i As Integer In live()
                                writer.WriteLine(answer(i))
                            Next
                            writer.WriteLine(".")
                        End If
                    Case "RETR", "TOP"
                        Dim lines() As String = message(n)
                        If lines Is Nothing Then
                            writer.WriteLine("-ERR no such message")
                        Else
                            ' TOP n k: the header and the first k lines of the body.
                            If command = "TOP" Then lines = lines.Take(Array.IndexOf(lines, "") + 1 + CInt(Val(args(2)))).ToArray()
                            writer.WriteLine("+OK")
                            For Each l As String In lines
                                writer.WriteLine(If(l.StartsWith("."), "." & l, l))
                            Next
                            writer.WriteLine(".")
                        End If
                    Case "DELE"
                        Dim found As Boolean = message(n) IsNot Nothing
                        If found Then deleted.Add(n)
                        writer.WriteLine(If(found, "+OK", "-ERR no such message"))
                    Case "RSET"
                        deleted.Clear()
                        writer.WriteLine("+OK")
                    Case "NOOP"
                        writer.WriteLine("+OK")
                    Case "QUIT"
                        For Each i As Integer In deleted
                            IO.File.Delete(files(i - 1))
                        Next
                        writer.WriteLine("+OK bye")
                        Exit Do
                    Case Else
                        writer.WriteLine("-ERR")
                End Select
            Loop
        End Using
    End Sub
End Module
