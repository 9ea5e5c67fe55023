Imports System.IO
Imports System.Threading
Imports MailKit.Net.Pop3
Imports MailKit.Net.Smtp
Imports MailKit.Security
Imports Microsoft.Data.Sqlite
Imports MimeKit
Imports MailgaMail

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>Folders of the programs: a copy of the built programs with a database made from the schema.</summary>
Friend Module Programs
    Public ReadOnly Root As String = FindRoot()
    Public ReadOnly BinDir As String = Path.Combine(Root, "bin")

    Private Function FindRoot() As String
        Dim dir As String = AppDomain.CurrentDomain.BaseDirectory
        Do Until File.Exists(Path.Combine(dir, "MailgaMail.slnx"))
            dir = Path.GetDirectoryName(dir.TrimEnd("/"c))
        Loop
        Return dir
    End Function

    ''' <summary>Makes an empty database from the schema that ships with the programs.</summary>
    Public Sub NewDatabase(ByVal DbFile As String)
        If File.Exists(DbFile) Then File.Delete(DbFile)
        Using cn As New SqliteConnection("Data Source=" & DbFile)
            cn.Open()
            Using cmd As New SqliteCommand(File.ReadAllText(Path.Combine(Root, "MailgaMailY", "src", "MailgaMail.sql")), cn)
                cmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ''' <summary>A new folder holding the programs, an empty database, the mail queue and a registry of its own.</summary>
    Public Function NewProgramFolder() As String
        Dim dir As String = Path.Combine(Path.GetTempPath(), "mailgamail-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Path.Combine(dir, "MailQueue", "err"))
        Directory.CreateDirectory(Path.Combine(dir, "reg"))
        For Each f As String In Directory.GetFiles(BinDir)
            If Not f.EndsWith(".mgm") Then File.Copy(f, Path.Combine(dir, Path.GetFileName(f)))
        Next
        NewDatabase(Path.Combine(dir, "MailgaMail.mgm"))
        Return dir
    End Function

    ''' <summary>Starts one of the programs with mono in its folder, with that folder's registry.</summary>
    Public Function Start(ByVal Dir As String, ByVal Exe As String) As Process
        Dim info As New ProcessStartInfo("mono", Exe) With {.WorkingDirectory = Dir, .UseShellExecute = False}
        info.EnvironmentVariables("MONO_IOMAP") = "all"
        info.EnvironmentVariables("MONO_REGISTRY_PATH") = Path.Combine(Dir, "reg")
        Return Process.Start(info)
    End Function

    Private Function ValuesFile(ByVal Dir As String) As String
        Return Path.Combine(Dir, "reg", "LocalMachine", "software", "mailgamail", "values.xml")
    End Function

    ''' <summary>Reads a value of Software\MailgaMail from the folder's registry, as Mono stores it.</summary>
    Public Function RegValue(ByVal Dir As String, ByVal Name As String) As String
        If Not File.Exists(ValuesFile(Dir)) Then Return Nothing
        For Each v As XElement In XElement.Load(ValuesFile(Dir)).Elements("value")
            If v.Attribute("name").Value = Name Then Return v.Value
        Next
        Return Nothing
    End Function

    ''' <summary>Writes ModeStatus into the folder's registry, as the window does.</summary>
    Public Sub SetModeStatus(ByVal Dir As String, ByVal Value As Integer)
        Directory.CreateDirectory(Path.GetDirectoryName(ValuesFile(Dir)))
        Dim values As New XElement("values", New XElement("value", New XAttribute("name", "ModeStatus"), New XAttribute("type", "string"), Value.ToString()))
        values.Save(ValuesFile(Dir))
    End Sub

    Public Function WaitUntil(ByVal Condition As Func(Of Boolean), ByVal Seconds As Integer) As Boolean
        Dim limit As Date = Now.AddSeconds(Seconds)
        Do Until Condition()
            If Now > limit Then Return False
            Application.DoEvents()
            Thread.Sleep(200)
        Loop
        Return True
    End Function

    Public Sub StopProcess(ByVal P As Process)
        If Not P.HasExited Then P.Kill()
        P.WaitForExit()
    End Sub

    ''' <summary>The running monitors, found by their command lines as Mono shows them.</summary>
    Public Function Monitors() As List(Of Process)
        Dim found As New List(Of Process)
        For Each pid As String In Directory.GetDirectories("/proc").Select(Function(d) Path.GetFileName(d)).Where(Function(d) d.All(AddressOf Char.IsDigit))
            Try
                If File.ReadAllText("/proc/" & pid & "/cmdline").Contains("MailgaMailY.exe") Then found.Add(Process.GetProcessById(CInt(pid)))
            Catch ex As Exception
            End Try
        Next
        Return found
    End Function

    ''' <summary>Runs a query on a database for checking what the programs stored.</summary>
    Public Function Query(ByVal DbFile As String, ByVal Sql As String) As List(Of Object())
        Dim rows As New List(Of Object())
        Using cn As New SqliteConnection("Data Source=" & DbFile & ";Pooling=False")
            cn.Open()
            Using cmd As New SqliteCommand(Sql, cn), reader As SqliteDataReader = cmd.ExecuteReader()
                While reader.Read()
                    Dim row(reader.FieldCount - 1) As Object
                    reader.GetValues(row)
                    rows.Add(row)
                End While
            End Using
        End Using
        Return rows
    End Function

    ''' <summary>A watched address as the window's forms fill it in.</summary>
    Public Function Watch(ByVal User As String, Optional ByVal Sender As Boolean = False, Optional ByVal Checked As Boolean = True) As ReceiveAddr_STR
        Dim r As New ReceiveAddr_STR With {.MAddr = User & "@localhost", .POP = "localhost", .Acct = User, .Pwd = User & "pw",
            .ReceiveStatus = Checked, .Intvl = 1, .SenderAddr = Sender, .SendMethod = True, .SendSentence = "", .SenderName = "", .WatchTime = Now}
        If Sender Then r.SMTP = "localhost" Else r.SMTP = ""
        Return r
    End Function

    ''' <summary>Stores watched and notice addresses through the window's own database code.</summary>
    Public Sub Store(ByVal DbFile As String, ByVal Watched As ReceiveAddr_STR(), ByVal Notices As SendAddr_STR())
        Dim fields As String = "", values As String
        Assert.True(DBFunctionMailgaMail.DBOpen(DBFunctionMailgaMail.cn1, DbFile, "t1"))
        For Each r As ReceiveAddr_STR In Watched
            values = ""
            SetRFieldsValues(fields, values, r)
            Assert.True(DBFunctionMailgaMail.RecordInsert(DBFunctionMailgaMail.cn1, DBFunctionMailgaMail.cmd1, DBFunctionMailgaMail.dr1, DbFile, "WatchTable", fields, values, "t2"))
        Next
        For Each s As SendAddr_STR In Notices
            values = ""
            SetsFieldsValues(fields, values, s)
            Assert.True(DBFunctionMailgaMail.RecordInsert(DBFunctionMailgaMail.cn1, DBFunctionMailgaMail.cmd1, DBFunctionMailgaMail.dr1, DbFile, "NoticeTable", fields, values, "t3"))
        Next
        Assert.True(DBFunctionMailgaMail.DBClose(DBFunctionMailgaMail.cn1, "t4"))
    End Sub

    Public Function Notice(ByVal User As String, ByVal Kind As Integer, Optional ByVal Checked As Boolean = True) As SendAddr_STR
        Return New SendAddr_STR With {.MAddr = User & "@localhost", .SendStatus = Checked, .Kind = Kind, .NoticeTime = Now}
    End Function
End Module

''' <summary>The test mailboxes on this machine's exim (SMTP) and dovecot (POP3); each user's password is its name and "pw".</summary>
Friend Module Mailboxes
    Public Sub Send(ByVal FromUser As String, ByVal ToUser As String, ByVal Subject As String, ByVal Body As String,
                    Optional ByVal Attachment As String = Nothing, Optional ByVal SentAt As Date = Nothing)
        Dim message As New MimeMessage()
        message.From.Add(MailboxAddress.Parse(FromUser & "@localhost"))
        message.To.Add(MailboxAddress.Parse(ToUser & "@localhost"))
        message.Subject = Subject
        If SentAt <> Nothing Then message.Date = SentAt
        Dim builder As New BodyBuilder With {.TextBody = Body}
        If Attachment IsNot Nothing Then builder.Attachments.Add(Attachment, System.Text.Encoding.UTF8.GetBytes("attached " & Attachment))
        message.Body = builder.ToMessageBody()
        Using client As New SmtpClient()
            client.Connect("localhost", 25, SecureSocketOptions.None)
            client.Send(message)
            client.Disconnect(True)
        End Using
    End Sub

    Public Function Inbox(ByVal User As String) As List(Of MimeMessage)
        Dim messages As New List(Of MimeMessage)
        Using client As New Pop3Client()
            client.Connect("localhost", 110, SecureSocketOptions.None)
            client.Authenticate(User, User & "pw")
            For i As Integer = 0 To client.Count - 1
                messages.Add(client.GetMessage(i))
            Next
            client.Disconnect(True)
        End Using
        Return messages
    End Function

    ''' <summary>Waits until a message with that subject is in the mailbox, and answers it.</summary>
    Public Function WaitFor(ByVal User As String, ByVal Subject As String, ByVal Seconds As Integer) As MimeMessage
        Dim found As MimeMessage = Nothing
        WaitUntil(Function()
                      found = Inbox(User).FirstOrDefault(Function(m) m.Subject = Subject)
                      Return found IsNot Nothing
                  End Function, Seconds)
        Return found
    End Function

    Public Sub ClearAll()
        For Each user As String In {"mgwatch", "mgnotice", "mgnotice2", "mgother"}
            Using client As New Pop3Client()
                client.Connect("localhost", 110, SecureSocketOptions.None)
                client.Authenticate(user, user & "pw")
                If client.Count > 0 Then client.DeleteMessages(0, client.Count)
                client.Disconnect(True)
            End Using
        Next
    End Sub
End Module

''' <summary>
''' Answers the modal dialogs that appear while an action runs: each message box with the next
''' answer given (Yes when none is left), keeping its text, and each other dialog with the next
''' action given (Mono's printing progress box is left alone).
''' </summary>
Friend Class Dialogs
    Public ReadOnly Messages As New List(Of String)
    Private ReadOnly Answers As New Queue(Of DialogResult)
    Private ReadOnly Actions As New Queue(Of Action(Of Form))
    Private ReadOnly Seen As New HashSet(Of Form)
    Private Pending As Form

    Public Function Answer(ByVal ParamArray Results As DialogResult()) As Dialogs
        For Each r As DialogResult In Results
            Answers.Enqueue(r)
        Next
        Return Me
    End Function

    Public Function Fill(ByVal Action As Action(Of Form)) As Dialogs
        Actions.Enqueue(Action)
        Return Me
    End Function

    Public Sub Run(ByVal Action As Action)
        Using timer As New System.Windows.Forms.Timer With {.Interval = 100}
            AddHandler timer.Tick, AddressOf Tick
            timer.Start()
            Action()
            timer.Stop()
        End Using
    End Sub

    Private Sub Tick(ByVal sender As Object, ByVal e As EventArgs)
        Seen.RemoveWhere(Function(f) Not f.Visible)
        If Pending IsNot Nothing AndAlso Not Pending.Visible Then
            Actions.Dequeue()
            Pending = Nothing
        End If
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If Not f.Visible OrElse Seen.Contains(f) Then Continue For
            If f.GetType().Name = "MessageBoxForm" Then
                Seen.Add(f)
                Messages.Add(CStr(f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f)))
                f.DialogResult = If(Answers.Count > 0, Answers.Dequeue(), DialogResult.Yes)
            ElseIf f.GetType().Assembly Is GetType(frmMailgaMail).Assembly AndAlso f.Modal AndAlso Actions.Count > 0 Then
                ' Run from the dialog's own loop, so that the message boxes it raises are answered too.
                Seen.Add(f)
                Dim act As Action(Of Form) = Actions.Dequeue()
                f.BeginInvoke(Sub() act(f))
            ElseIf f.Modal AndAlso Actions.Count > 0 AndAlso f.GetType().Name <> "PrintingDialog" Then
                ' A library's dialog may still be starting its loop: its action is repeated until it has gone.
                Pending = f
                Actions.Peek()(f)
            End If
        Next
    End Sub
End Class
