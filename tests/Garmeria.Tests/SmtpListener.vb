Imports System.Net
Imports System.Net.Sockets
Imports System.Text.RegularExpressions

''' <summary>
''' A small SMTP server on 127.0.0.1 for the tests: it accepts every message and keeps its
''' envelope (MAIL FROM, RCPT TO) and DATA, so that a test can read what the program sent.
''' </summary>
Public Class SmtpListener
    Implements IDisposable

    ''' <summary>
    ''' A Message holds one mail's envelope and body, taken from one DATA block.
    ''' </summary>
    Public Class Message
        Public From As String
        Public Recipients As New List(Of String)
        Public Data As String
    End Class

    ''' <summary>
    ''' Port 0 lets the system pick a free port. Tests read it through Port.
    ''' </summary>
    Private ReadOnly Listener As New TcpListener(IPAddress.Loopback, 0)
    ''' <summary>
    ''' The connection threads add to this list while tests read it, so every access goes through
    ''' SyncLock on it.
    ''' </summary>
    Private ReadOnly Received As New List(Of Message)

    Public Sub New()
        Listener.Start()
        ' A background thread does not keep the test process alive after the tests end.
        Dim t As New Threading.Thread(AddressOf AcceptAll) With {.IsBackground = True}
        t.Start()
    End Sub

    Public ReadOnly Property Port As Integer
        Get
            Return CType(Listener.LocalEndpoint, IPEndPoint).Port
        End Get
    End Property

    Public ReadOnly Property Messages As List(Of Message)
        Get
            SyncLock Received
                ' A copy is made under the lock, so callers can enumerate a snapshot while new
                ' mails are still being added.
                Return Received.ToList()
            End SyncLock
        End Get
    End Property

    Private Sub AcceptAll()
        Try
            Do
                ' AcceptTcpClient blocks until a client connects. Each client is served on its own
                ' thread, so several connections can be open at once.
                Dim client As TcpClient = Listener.AcceptTcpClient()
                Dim t As New Threading.Thread(Sub() Serve(client)) With {.IsBackground = True}
                t.Start()
            Loop
        Catch ex As Exception
            ' The listener was stopped.
        End Try
    End Sub

    Private Sub Serve(ByVal client As TcpClient)
        Using r As New StreamReader(client.GetStream()), w As New StreamWriter(client.GetStream())
            ' SMTP replies end in CRLF, and AutoFlush sends each reply to the client at once.
            w.NewLine = vbCrLf
            w.AutoFlush = True
            w.WriteLine("220 localhost ready")
            ' One Message gathers MAIL FROM and RCPT TO until DATA ends it.
            Dim m As New Message
            Do
                Dim line As String = r.ReadLine()
                If line Is Nothing Then Exit Do
                ' Commands match in any case, but the address is taken from the original line.
                Dim cmd As String = line.ToUpperInvariant()
                If cmd.StartsWith("MAIL FROM:") Then
                    m.From = Address(line)
                ElseIf cmd.StartsWith("RCPT TO:") Then
                    m.Recipients.Add(Address(line))
                ElseIf cmd = "DATA" Then
                    w.WriteLine("354 end with <CRLF>.<CRLF>")
                    Dim data As New Text.StringBuilder
                    line = r.ReadLine()
                    Do Until line Is Nothing OrElse line = "."
                        ' A lone "." ends the data. A line starting with ".." had an extra dot
                        ' added by the client, and that dot is removed here.
                        data.AppendLine(If(line.StartsWith(".."), line.Substring(1), line))
                        line = r.ReadLine()
                    Loop
                    m.Data = data.ToString()
                    SyncLock Received
                        Received.Add(m)
                    End SyncLock
                    ' A new Message gives the next mail on the same connection its own envelope.
                    m = New Message
                ElseIf cmd = "QUIT" Then
                    w.WriteLine("221 bye")
                    Exit Do
                End If
                ' Any other command, such as EHLO, gets 250, and so does the end of DATA. QUIT
                ' leaves the loop before this line.
                w.WriteLine("250 OK")
            Loop
        End Using
        client.Close()
    End Sub

    Private Shared Function Address(ByVal line As String) As String
        Return Regex.Match(line, "<([^>]*)>").Groups(1).Value
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Stopping the listener makes the blocked AcceptTcpClient throw, which ends AcceptAll.
        ' Connections that are already open keep their threads.
        Listener.Stop()
    End Sub
End Class
