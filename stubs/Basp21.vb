' Stand-in for the basp21 mail component (COM, not to be had here): the four members that the
' monitor calls, handing on to MailKit and MimeKit. CreateObject("basp21") finds it by its ProgId.
Imports System.IO
Imports System.Runtime.InteropServices
Imports MailKit.Net.Pop3
Imports MailKit.Net.Smtp
Imports MailKit.Security
Imports MimeKit

<ProgId("basp21")>
Public Class Basp21

    ' Writes one message into the queue folder. Attachments are full paths separated by tabs.
    Public Function SendMail(ByVal QueueFolder As String, ByVal MailTo As String, ByVal MailFrom As String,
                             ByVal Subject As String, ByVal Body As String, ByVal Attachments As String) As String
        Try
            Dim message As New MimeMessage()
            message.From.Add(MailboxAddress.Parse(MailFrom))
            message.To.Add(MailboxAddress.Parse(MailTo))
            message.Subject = Subject
            Dim builder As New BodyBuilder With {.TextBody = Body}
            For Each attachment As String In Attachments.Split(ControlChars.Tab)
                If attachment <> "" Then builder.Attachments.Add(attachment.Replace("\", "/"))
            Next
            message.Body = builder.ToMessageBody()
            message.WriteTo(Path.Combine(QueueFolder, Guid.NewGuid().ToString("N") & ".eml"))
            Return ""
        Catch ex As Exception
            Return ex.Message
        End Try
    End Function

    ' Sends every queued message through the server and removes it; answers how many went,
    ' -18 when the queue folder is missing and -26 when the server can't be reached. A message
    ' that could not go is moved to the queue's err folder.
    Public Function FlushMail(ByVal SmtpServer As String, ByVal QueueFolder As String) As Integer
        If Not Directory.Exists(QueueFolder) Then Return -18
        Dim queued As String() = Directory.GetFiles(QueueFolder, "*.eml")
        Dim sent As Integer = 0
        Using client As New SmtpClient()
            Try
                client.Connect(SmtpServer, 25, SecureSocketOptions.None)
            Catch
                For Each file As String In queued
                    MoveToErr(QueueFolder, file)
                Next
                Return -26
            End Try
            For Each file As String In queued
                Try
                    client.Send(MimeMessage.Load(file))
                    System.IO.File.Delete(file)
                    sent += 1
                Catch
                    MoveToErr(QueueFolder, file)
                End Try
            Next
            client.Disconnect(True)
        End Using
        Return sent
    End Function

    Private Sub MoveToErr(ByVal QueueFolder As String, ByVal File As String)
        Directory.CreateDirectory(Path.Combine(QueueFolder, "err"))
        System.IO.File.Move(File, Path.Combine(QueueFolder, "err", Path.GetFileName(File)))
    End Sub

    ' Saves every message of the POP3 mailbox into the folder, leaving them on the server, and
    ' answers the paths of the files.
    Public Function RcvMail(ByVal PopServer As String, ByVal Account As String, ByVal Password As String,
                            ByVal Command As String, ByVal Folder As String) As String()
        Using client As New Pop3Client()
            client.Connect(PopServer, 110, SecureSocketOptions.None)
            client.Authenticate(Account, Password)
            Dim files(client.Count - 1) As String
            For i As Integer = 0 To client.Count - 1
                files(i) = Path.Combine(Folder, i.ToString() & ".eml")
                client.GetMessage(i).WriteTo(files(i))
            Next
            client.Disconnect(True)
            Return files
        End Using
    End Function

    ' Answers "Subject: ", "From: " and "Date: " lines and the text body behind "Body: ", and saves
    ' each attachment into the folder under its own file name.
    Public Function ReadMail(ByVal File As String, ByVal Headers As String, ByVal AttachFolder As String) As String()
        Dim message As MimeMessage = MimeMessage.Load(File)
        Dim count As Integer = 0
        For Each part As MimePart In message.Attachments.OfType(Of MimePart)()
            count += 1
            Using stream As FileStream = System.IO.File.Create(Path.Combine(AttachFolder, If(part.FileName, "attach" & count.ToString())))
                part.Content.DecodeTo(stream)
            End Using
        Next
        Return New String() {"Subject: " & message.Subject, "From: " & message.From.ToString(),
                             "Date: " & message.Date.LocalDateTime.ToString("yyyy/MM/dd HH:mm:ss"),
                             "Body: " & If(message.TextBody, "")}
    End Function

End Class
