' Stand-in for the mail server: a tiny SMTP receiver on 127.0.0.1 that keeps every message it is sent.
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

Public Class SmtpServer
    Private ReadOnly listener As TcpListener
    ' One entry per message: its MAIL FROM / RCPT TO lines, then the DATA text
    Public ReadOnly Messages As New List(Of String)

    Public Sub New(port As Integer)
        listener = New TcpListener(IPAddress.Loopback, port)
        listener.Start()
        Dim worker As New Thread(AddressOf Serve) With {.IsBackground = True}
        worker.Start()
    End Sub

    Public Sub [Stop]()
        listener.Stop()
    End Sub

    Private Sub Serve()
        Try
            Do
                Using client = listener.AcceptTcpClient(), stream = client.GetStream(),
                      reader As New StreamReader(stream), writer As New StreamWriter(stream) With {.AutoFlush = True, .NewLine = vbCrLf}
                    Try
                        Talk(reader, writer)
                    Catch ex As IOException ' the client hung up
                    End Try
                End Using
            Loop
        Catch ex As SocketException ' the listener was stopped
        Catch ex As ObjectDisposedException
        End Try
    End Sub

    Private Sub Talk(reader As StreamReader, writer As StreamWriter)
        Dim mail As New Text.StringBuilder()
        writer.WriteLine("220 localhost SMTP stand-in")
        Do
            Dim line As String = reader.ReadLine()
            If line Is Nothing Then Exit Sub
            Dim command As String = line.ToUpperInvariant()
            If command.StartsWith("DATA") Then
                writer.WriteLine("354 End data with <CR><LF>.<CR><LF>")
                line = reader.ReadLine()
                Do Until line Is Nothing OrElse line = "."
                    mail.AppendLine(If(line.StartsWith(".."), line.Substring(1), line))
                    line = reader.ReadLine()
                Loop
                SyncLock Messages
                    Messages.Add(mail.ToString())
                End SyncLock
                mail.Clear()
                writer.WriteLine("250 OK")
            ElseIf command.StartsWith("QUIT") Then
                writer.WriteLine("221 Bye")
                Exit Sub
            Else
                ' Every other command, unknown ones included, gets 250 OK here, while an SMTP
                ' server that follows the standard answers an unrecognised command with 500.
                If command.StartsWith("MAIL") OrElse command.StartsWith("RCPT") Then mail.AppendLine(line)
                writer.WriteLine("250 OK")
            End If
        Loop
    End Sub
End Class
