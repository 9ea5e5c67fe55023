Imports System.IO
Imports MailgaMail

''' <summary>The monitor's jobs, with MailgaMailY.exe run as a process in a folder of its own.</summary>
Public Class MonitorTests
    Implements IDisposable

    ''' <summary>
    ''' A folder per test object keeps each monitor's database, queue and registry apart from the
    ''' other facts.
    ''' </summary>
    Private ReadOnly Dir As String = NewProgramFolder()
    Private ReadOnly Db As String = Path.Combine(Dir, "MailgaMail.mgm")
    Private Monitor As Process

    ''' <summary>
    ''' Empties all four test mailboxes, so the subjects a fact reads come only from its own mails.
    ''' </summary>
    Public Sub New()
        ClearAll()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Monitor stays Nothing when a fact fails before Start, so it is checked before the
        ' process is killed.
        If Monitor IsNot Nothing Then StopProcess(Monitor)
    End Sub

    ''' <summary>Starts the monitor with ModeStatus 1, as the window's 開始 does, and waits until it is monitoring.</summary>
    Private Sub StartMonitoring(ByVal Watched As ReceiveAddr_STR(), ByVal Notices As SendAddr_STR())
        ' The rows must be in the database before the process starts, because the monitor reads
        ' them when it runs.
        Store(Db, Watched, Notices)
        SetModeStatus(Dir, 1)
        Monitor = Start(Dir, "MailgaMailY.exe")
        ' Writing 1 asks the monitor to start, and it answers with 2 once it is monitoring; the
        ' fact fails if that takes more than 30 seconds.
        Assert.True(WaitUntil(Function() RegValue(Dir, "ModeStatus") = "2", 30))
    End Sub

    ''' <summary>A mail that the monitor stored before, with one attachment.</summary>
    Private Sub SeedStoredMail(ByVal No As Integer, ByVal Body As String, ByVal SentAt As Date, Optional ByVal Padding As Integer = 0)
        ' hex(zeroblob(Padding)) appends two '0' characters per byte, so Padding 300000 lengthens
        ' the body by 600000 characters and makes compaction visible in the file size. Values
        ' follow the table's column order, with one attachment and folderN as its folder name.
        Query(Db, "INSERT INTO ReceiveTable VALUES (" & No & ", 'mgwatch@localhost', 'mgother@localhost', '" & Format(SentAt) & "', '" &
              Format(SentAt) & "', 'stored', '" & Body & "' || hex(zeroblob(" & Padding & ")), 1, 'folder" & No & "', TRUE)")
        ' The AttachFile row and the file under AttachFolder\folderN match the attachment count of
        ' 1 given above.
        Query(Db, "INSERT INTO AttachFile VALUES (" & No & ", 'doc" & No & ".txt')")
        Directory.CreateDirectory(Path.Combine(Dir, "AttachFolder", "folder" & No))
        File.WriteAllText(Path.Combine(Dir, "AttachFolder", "folder" & No, "doc" & No & ".txt"), "document " & No)
    End Sub

    Private Shared Function Subjects(ByVal User As String) As String()
        Return Inbox(User).Select(Function(m) m.Subject).ToArray()
    End Function

    <Fact>
    Public Sub StartsOnModeStatusOneAndStopsOnThree()
        StartMonitoring({Watch("mgwatch", Sender:=True)}, {})
        ' Writing 3 asks for a stop; the monitor answers with 0 and must then stay running, which
        ' the 6-second pause checks.
        SetModeStatus(Dir, 3)
        Assert.True(WaitUntil(Function() RegValue(Dir, "ModeStatus") = "0", 30))
        Threading.Thread.Sleep(6000)
        Assert.False(Monitor.HasExited)
        Assert.Equal("0", RegValue(Dir, "ModeStatus"))
    End Sub

    <Fact>
    Public Sub NewMailIsStoredAndAnnouncedOnceToCheckedNoticeAddresses()
        Dim sender As ReceiveAddr_STR = Watch("mgwatch", Sender:=True)
        sender.SenderName = "Watcher"
        ' Kinds 3, 2 and 1 are mapped as follows: mgnotice gets the attachment too, mgnotice2 gets
        ' only the body, and mgother is unchecked and gets nothing.
        StartMonitoring({sender}, {Notice("mgnotice", 3), Notice("mgnotice2", 2), Notice("mgother", 1, Checked:=False)})
        Send("mgother", "mgwatch", "Quarterly report", "Numbers inside.", Attachment:="report.txt")
        ' This mail is dated 30 days back, and the fact expects it to be neither stored nor left
        ' with an attachment folder.
        Send("mgother", "mgwatch", "Old news", "Long ago.", Attachment:="old.txt", SentAt:=Now.AddDays(-30))

        ' The 150 seconds cover the monitor's first round with an interval of 1.
        Dim full As MimeKit.MimeMessage = WaitFor("mgnotice", "MailgaMail通知1", 150)
        Assert.NotNull(full)
        ' The notice's From name comes from the watched address's SenderName.
        Assert.Equal({"Watcher", "mgwatch@localhost"}, {full.From.Mailboxes.Single().Name, full.From.Mailboxes.Single().Address})
        Assert.Contains("Title：Quarterly report", full.TextBody)
        Assert.Contains("本文：Numbers inside.", full.TextBody)
        Assert.Equal({"report.txt"}, full.Attachments.Select(Function(a) DirectCast(a, MimeKit.MimePart).FileName).ToArray())
        Dim bodyOnly As MimeKit.MimeMessage = WaitFor("mgnotice2", "MailgaMail通知1", 10)
        Assert.Contains("本文：Numbers inside.", bodyOnly.TextBody)
        Assert.Empty(bodyOnly.Attachments)

        Dim stored As Object() = Query(Db, "SELECT ReceiveNo, Sender, AttachCount, AttachFolderName, WatchTarget FROM ReceiveTable").Single()
        ' SQLite returns integers as Long. The row is number 1, from mgother, with one attachment.
        Assert.Equal(New Object() {1L, "mgother@localhost", 1L}, stored.Take(3).ToArray())
        Assert.Equal(1L, stored(4))
        Assert.Equal(New Object() {1L, "report.txt"}, Query(Db, "SELECT * FROM AttachFile").Single())
        Assert.True(File.Exists(Path.Combine(Dir, "AttachFolder", CStr(stored(3)), "report.txt")))
        ' NoticeNo is 1 for the two checked addresses and 0 for the unchecked one. mgnotice2 sorts
        ' first because '2' (0x32) comes before '@' (0x40).
        Assert.Equal({New Object() {"mgnotice2@localhost", 1L}, New Object() {"mgnotice@localhost", 1L}, New Object() {"mgother@localhost", 0L}},
                     Query(Db, "SELECT MAddr, NoticeNo FROM NoticeTable ORDER BY MAddr").ToArray())

        ' The next round reads the same mailbox again: nothing is stored or announced twice.
        Threading.Thread.Sleep(75000)
        ' After a further round of 75 seconds the monitor must still be running.
        Assert.False(Monitor.HasExited)
        Assert.Single(Query(Db, "SELECT * FROM ReceiveTable"))
        Assert.Equal({"MailgaMail通知1"}, Subjects("mgnotice"))
        Assert.Empty(Subjects("mgother"))
        ' The old mail was dropped with its attachment folder.
        Assert.Equal({CStr(stored(3))}, Directory.GetDirectories(Path.Combine(Dir, "AttachFolder")).Select(Function(d) Path.GetFileName(d)).ToArray())
    End Sub

    <Fact>
    Public Sub ReplyFromANoticeAddressBringsTheStoredBody()
        Dim sender As ReceiveAddr_STR = Watch("mgwatch", Sender:=True)
        ' AttachSend makes the answer carry the stored mail's doc5.txt.
        sender.AttachSend = True
        ' The seeded mail has number 5, so a reply whose subject ends in 5 refers to it.
        SeedStoredMail(5, "stored body", Now)
        StartMonitoring({sender}, {Notice("mgnotice", 1)})
        ' Of these three replies, only the last one, from a notice address naming a stored mail,
        ' may be answered.
        Send("mgother", "mgwatch", "Re: MailgaMail通知5", "not a notice address")
        Send("mgnotice", "mgwatch", "Re: MailgaMail通知9", "no such mail")
        Send("mgnotice", "mgwatch", "Re: MailgaMail通知5", "please")

        Dim reply As MimeKit.MimeMessage = WaitFor("mgnotice", "MailgaMail本文5", 150)
        Assert.NotNull(reply)
        Assert.Equal("stored body", reply.TextBody.TrimEnd())
        Assert.Equal({"doc5.txt"}, reply.Attachments.Select(Function(a) DirectCast(a, MimeKit.MimePart).FileName).ToArray())
        Assert.DoesNotContain("MailgaMail本文9", Subjects("mgnotice"))
        Assert.Empty(Subjects("mgother"))
    End Sub

    <Fact>
    Public Sub CipherTextMethodAnswersOnlyRepliesHoldingIt()
        Dim sender As ReceiveAddr_STR = Watch("mgwatch", Sender:=True)
        ' With SendMethod False, only a reply whose body holds SendSentence is answered.
        ' AttachSend is left False, so the answer has no attachment.
        sender.SendMethod = False
        sender.SendSentence = "open sesame"
        SeedStoredMail(5, "stored body", Now)
        StartMonitoring({sender}, {Notice("mgnotice", 1), Notice("mgnotice2", 1)})
        Send("mgnotice", "mgwatch", "Re: MailgaMail通知5", "please")
        Send("mgnotice2", "mgwatch", "Re: MailgaMail通知5", "please, open sesame")

        Dim reply As MimeKit.MimeMessage = WaitFor("mgnotice2", "MailgaMail本文5", 150)
        Assert.NotNull(reply)
        Assert.Equal("stored body", reply.TextBody.TrimEnd())
        Assert.Empty(reply.Attachments)
        Assert.DoesNotContain("MailgaMail本文5", Subjects("mgnotice"))
    End Sub

    <Fact>
    Public Sub SendFailureIsLoggedQueueClearedAndMonitorEnds()
        Dim sender As ReceiveAddr_STR = Watch("mgwatch", Sender:=True)
        ' Notices go to an SMTP host that this fact expects the monitor to fail to connect to.
        sender.SMTP = "127.0.0.2"
        StartMonitoring({sender}, {Notice("mgnotice", 1)})
        Send("mgother", "mgwatch", "Hello", "Anyone?")

        ' A failed send ends the monitor: its log ends with the connect error, MailQueue is left
        ' with only err, and err holds one file.
        Assert.True(WaitUntil(Function() Monitor.HasExited, 150))
        Assert.EndsWith("コネクトエラーです。""", File.ReadAllText(Path.Combine(Dir, "MailgaMail.log")).TrimEnd())
        Assert.Equal({Path.Combine(Dir, "MailQueue", "err")}, Directory.GetFileSystemEntries(Path.Combine(Dir, "MailQueue")))
        Assert.Single(Directory.GetFiles(Path.Combine(Dir, "MailQueue", "err")))
        Assert.Empty(Subjects("mgnotice"))
    End Sub

    <Fact>
    Public Sub NewMailPurgesMailPastReserveDayAndCompacts()
        ' Mail 1 is 10 days old and mail 2 is 8 days old. Only mail 1 is expected to be purged,
        ' and the new mail gets number 3.
        SeedStoredMail(1, "old", Now.AddDays(-10), Padding:=300000)
        SeedStoredMail(2, "kept", Now.AddDays(-8))
        Dim sizeBefore As Long = New FileInfo(Db).Length
        StartMonitoring({Watch("mgwatch", Sender:=True)}, {})
        Send("mgother", "mgwatch", "Hello", "New mail.")

        Assert.True(WaitUntil(Function() Query(Db, "SELECT * FROM ReceiveTable WHERE ReceiveNo = 1").Count = 0, 150))
        ' The extra 3 seconds let compaction finish after the deleted row is seen.
        Threading.Thread.Sleep(3000)
        Assert.Equal({2L, 3L}, Query(Db, "SELECT ReceiveNo FROM ReceiveTable ORDER BY ReceiveNo").Select(Function(r) r(0)).ToArray())
        Assert.Equal(New Object() {2L, "doc2.txt"}, Query(Db, "SELECT * FROM AttachFile").Single())
        Assert.False(Directory.Exists(Path.Combine(Dir, "AttachFolder", "folder1")))
        Assert.True(Directory.Exists(Path.Combine(Dir, "AttachFolder", "folder2")))
        ' About 600000 characters of padding went with mail 1, so the file must shrink to less
        ' than half.
        Assert.True(New FileInfo(Db).Length < sizeBefore / 2)
        Assert.False(Monitor.HasExited)
    End Sub

    <Fact>
    Public Sub RegularRegistrationCheckDeletesAFailingSWidth()
        ' This runs in the test process with its own registry, not a program folder's. SWidth "0"
        ' is expected to fail the check.
        RegAccess.SetReg("Software\MailgaMail", "SWidth", "0")
        ' RegCheck is a private Shared method of the monitor's module, so it is reached by
        ' reflection on the built exe.
        Dim monitorModule As Type = Reflection.Assembly.LoadFrom(Path.Combine(BinDir, "MailgaMailY.exe")).GetType("MailgaMailY.MailgaMailY")
        monitorModule.GetMethod("RegCheck", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).Invoke(Nothing, Nothing)
        Assert.Equal("", RegAccess.GetReg("Software\MailgaMail", "SWidth"))
        Assert.NotEqual("", RegAccess.GetReg("Software\MailgaMail", "SHeight"))
    End Sub
End Class
