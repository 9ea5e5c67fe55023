Imports System.IO
Imports MailgaMail

''' <summary>The settings window's jobs, run in this process through frmMailgaMail and its dialogs.</summary>
Public Class WindowTests
    Implements IDisposable

    ''' <summary>
    ''' Each test object gets its own folder and database, and the window's paths point at them.
    ''' </summary>
    Private ReadOnly Dir As String = NewProgramFolder()
    Private ReadOnly Db As String = Path.Combine(Dir, "MailgaMail.mgm")
    Private Window As frmMailgaMail

    ''' <summary>
    ''' Resets ModeStatus both in memory and in this process's registry, so every fact starts with
    ''' monitoring stopped.
    ''' </summary>
    Public Sub New()
        DataArea.APPath = Dir
        DataArea.DBPath = Db
        ModeStatus = 0
        RegAccess.SetReg("Software\MailgaMail", "ModeStatus", "0")
    End Sub

    ''' <summary>Stores the addresses, reads them back as the start does, and opens the window.</summary>
    Private Sub Open(ByVal Watched As ReceiveAddr_STR(), ByVal Notices As SendAddr_STR())
        ' Follows the program's start: store, read both tables into ReceiveAddr and SendAddr
        ' through cn1, then build the window from those arrays.
        Store(Db, Watched, Notices)
        DBFunctionMailgaMail.DBOpen(DBFunctionMailgaMail.cn1, Db, "1")
        WatchTableRead()
        NoticeTableRead()
        DBFunctionMailgaMail.DBClose(DBFunctionMailgaMail.cn1, "2")
        Window = New frmMailgaMail()
        Window.Show()
        ' DoEvents lets Show finish loading before the fact clicks anything.
        Application.DoEvents()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Facts that close or exit the window have already disposed it.
        If Window IsNot Nothing AndAlso Not Window.IsDisposed Then Window.Close()
    End Sub

    Private Function Rows(ByVal Sql As String) As List(Of Object())
        Return Query(Db, Sql)
    End Function

    ''' <summary>
    ''' The interval is text, so invalid input such as "1.5" can be typed. RBCrypt and RBRe are set
    ''' as a pair.
    ''' </summary>
    Private Shared Sub FillReceive(ByVal f As Form, ByVal User As String, Optional ByVal Intvl As String = "5",
                                   Optional ByVal Sender As Boolean = False, Optional ByVal Smtp As String = "localhost",
                                   Optional ByVal Crypt As Boolean = False, Optional ByVal CryptText As String = "")
        Dim d As frmReceive = DirectCast(f, frmReceive)
        d.txtMAddr.Text = User & "@localhost" : d.txtAcct.Text = User : d.txtPWD.Text = User & "pw"
        d.txtPOP.Text = "localhost" : d.txtIntvl.Text = Intvl : d.chkSender.Checked = Sender
        d.txtSMTP.Text = Smtp : d.RBCrypt.Checked = Crypt : d.RBRe.Checked = Not Crypt : d.txtCrypt.Text = CryptText
        ' Button1 submits. If the dialog is still visible, the input was refused, so Button2
        ' closes it and the next click opens a new dialog.
        d.Button1.PerformClick()
        If d.Visible Then d.Button2.PerformClick()
    End Sub

    <Fact>
    Public Sub AddWatchedAddress()
        Open({}, {})
        Dim dialogs As New Dialogs()
        ' Fill queues the action for the modal dialog that ButtonRAdd opens; Dialogs runs it from
        ' that dialog's own loop.
        dialogs.Fill(Sub(f) FillReceive(f, "mgwatch", Sender:=True)).Run(Sub() Window.ButtonRAdd.PerformClick())
        ' A sender address is listed with the (通知元) suffix.
        Assert.Equal({"mgwatch@localhost(通知元)"}, Window.CLBReceive.Items.Cast(Of String)().ToArray())
        Assert.Equal(1, ReceiveCnt)
        Dim row As Object() = Rows("SELECT MAddr, Acct, Pwd, POP, Intvl, SenderAddr, SMTP, ReceiveStatus FROM WatchTable").Single()
        ' Booleans come back as 0 or 1. A new address is stored unchecked, with ReceiveStatus 0.
        Assert.Equal(New Object() {"mgwatch@localhost", "mgwatch", "mgwatchpw", "localhost", 5L, 1L, "localhost", 0L}, row)
    End Sub

    <Fact>
    Public Sub WatchedAddressInputIsChecked()
        Open({Watch("mgwatch")}, {Notice("mgnotice", 1)})
        Dim dialogs As New Dialogs()
        ' Six refused inputs, in order: interval 0, interval 1.5, sender without SMTP, cipher text
        ' with no sentence, an existing watched address, and a notice address.
        dialogs.Fill(Sub(f) FillReceive(f, "mgother", Intvl:="0")).Fill(Sub(f) FillReceive(f, "mgother", Intvl:="1.5")) _
               .Fill(Sub(f) FillReceive(f, "mgother", Sender:=True, Smtp:="")) _
               .Fill(Sub(f) FillReceive(f, "mgother", Sender:=True, Crypt:=True)) _
               .Fill(Sub(f) FillReceive(f, "mgwatch")).Fill(Sub(f) FillReceive(f, "mgnotice"))
        dialogs.Run(Sub()
                        For i As Integer = 1 To 6
                            Window.ButtonRAdd.PerformClick()
                        Next
                    End Sub)
        ' Each refusal leaves one message, in the order of the inputs above.
        Assert.Equal({Msg8, Msg8, Msg9, Msg10, Msg3, Msg13}, dialogs.Messages.ToArray())
        ' Only the row stored by Open remains.
        Assert.Single(Rows("SELECT * FROM WatchTable"))
        Assert.Equal(1, ReceiveCnt)
    End Sub

    <Fact>
    Public Sub SecondSenderTakesOverOnlyOnYes()
        Open({Watch("mgwatch", Sender:=True)}, {})
        Dim dialogs As New Dialogs()
        ' A second sender asks Msg11; No keeps mgwatch as the only sender and adds nothing.
        dialogs.Answer(DialogResult.No).Fill(Sub(f) FillReceive(f, "mgother", Sender:=True)).Run(Sub() Window.ButtonRAdd.PerformClick())
        Assert.Equal({Msg11}, dialogs.Messages.ToArray())
        Assert.Single(Rows("SELECT * FROM WatchTable"))
        ' Yes moves the sender role to mgother, and mgwatch loses its suffix.
        dialogs.Answer(DialogResult.Yes).Fill(Sub(f) FillReceive(f, "mgother", Sender:=True)).Run(Sub() Window.ButtonRAdd.PerformClick())
        Assert.Equal({"mgwatch@localhost", "mgother@localhost(通知元)"}, Window.CLBReceive.Items.Cast(Of String)().ToArray())
        Assert.Equal(New Object() {"mgother@localhost"}, Rows("SELECT MAddr FROM WatchTable WHERE SenderAddr").Single())
    End Sub

    <Fact>
    Public Sub EditWatchedAddress()
        Open({Watch("mgwatch", Sender:=True), Watch("mgother")}, {})
        ' Index 1 is mgother, the address the edit dialog must show.
        Window.CLBReceive.SelectedIndex = 1
        Dim dialogs As New Dialogs()
        dialogs.Fill(Sub(f)
                         Dim d As frmReceiveEdit = DirectCast(f, frmReceiveEdit)
                         Assert.Equal("mgother@localhost", d.txtMAddr.Text)
                         d.txtIntvl.Text = "9" : d.chkSender.Checked = True : d.txtSMTP.Text = "localhost"
                         d.RBCrypt.Checked = True : d.txtCrypt.Text = "open sesame"
                         d.Button1.PerformClick()
                     End Sub).Run(Sub() Window.ButtonREdit.PerformClick())
        ' Making mgother a sender raises Msg11. With no answers queued it gets Yes, so mgwatch
        ' stops being the sender.
        Assert.Equal({Msg11}, dialogs.Messages.ToArray())
        Assert.Equal({"mgwatch@localhost", "mgother@localhost(通知元)"}, Window.CLBReceive.Items.Cast(Of String)().ToArray())
        ' RBCrypt stores SendMethod as 0, together with its sentence.
        Assert.Equal(New Object() {9L, 1L, 0L, "open sesame"}, Rows("SELECT Intvl, SenderAddr, SendMethod, SendSentence FROM WatchTable WHERE MAddr = 'mgother@localhost'").Single())
        Assert.Equal(New Object() {0L}, Rows("SELECT SenderAddr FROM WatchTable WHERE MAddr = 'mgwatch@localhost'").Single())
    End Sub

    <Fact>
    Public Sub DeleteWatchedAddressOnlyOnYes()
        Open({Watch("mgwatch"), Watch("mgother")}, {})
        Window.CLBReceive.SelectedIndex = 0
        Dim dialogs As New Dialogs()
        ' No leaves both rows.
        dialogs.Answer(DialogResult.No).Run(Sub() Window.ButtonRDel.PerformClick())
        Assert.Equal(2, Rows("SELECT * FROM WatchTable").Count)
        ' Going through -1 makes the list see a change of selection again before the second
        ' delete.
        Window.CLBReceive.SelectedIndex = -1
        Window.CLBReceive.SelectedIndex = 0
        dialogs.Answer(DialogResult.Yes).Run(Sub() Window.ButtonRDel.PerformClick())
        ' The confirmation appears for both deletes.
        Assert.Equal({Msg12, Msg12}, dialogs.Messages.ToArray())
        Assert.Equal({"mgother@localhost"}, Window.CLBReceive.Items.Cast(Of String)().ToArray())
        ' After the delete, ReceiveAddr is renumbered, so the remaining address sits at 1.
        Assert.Equal("mgother@localhost", ReceiveAddr(1).MAddr)
        Assert.Equal(New Object() {"mgother@localhost"}, Rows("SELECT MAddr FROM WatchTable").Single())
    End Sub

    ''' <summary>
    ''' Kind 1 selects RBTitle, 2 RBContents and 3 RBAttach. A refused dialog is closed with
    ''' Button2, as in FillReceive.
    ''' </summary>
    Private Shared Sub FillSend(ByVal f As Form, ByVal User As String, Optional ByVal Kind As Integer = 1)
        Dim d As frmSend = DirectCast(f, frmSend)
        d.txtMAddr.Text = If(User = "", "", User & "@localhost")
        d.RBContents.Checked = (Kind = 2) : d.RBAttach.Checked = (Kind = 3) : d.RBTitle.Checked = (Kind = 1)
        d.Button1.PerformClick()
        If d.Visible Then d.Button2.PerformClick()
    End Sub

    <Fact>
    Public Sub AddNoticeAddressWithItsChecks()
        Open({Watch("mgwatch")}, {Notice("mgnotice", 1)})
        Dim dialogs As New Dialogs()
        ' Four inputs: empty, an existing notice address, a watched address, and a valid mgnotice2
        ' of kind 2.
        dialogs.Fill(Sub(f) FillSend(f, "")).Fill(Sub(f) FillSend(f, "mgnotice")).Fill(Sub(f) FillSend(f, "mgwatch")) _
               .Fill(Sub(f) FillSend(f, "mgnotice2", Kind:=2))
        dialogs.Run(Sub()
                        For i As Integer = 1 To 4
                            Window.ButtonSAdd.PerformClick()
                        Next
                    End Sub)
        ' Only the first three inputs are refused; the fourth adds mgnotice2.
        Assert.Equal({Msg4, Msg3, Msg13}, dialogs.Messages.ToArray())
        Assert.Equal({"mgnotice@localhost", "mgnotice2@localhost"}, Window.CLBSend.Items.Cast(Of String)().ToArray())
        Assert.Equal(2, SendCnt)
        ' A new notice address starts unchecked, with NoticeNo 0.
        Assert.Equal(New Object() {0L, 2L, 0L}, Rows("SELECT SendStatus, Kind, NoticeNo FROM NoticeTable WHERE MAddr = 'mgnotice2@localhost'").Single())
    End Sub

    <Fact>
    Public Sub EditNoticeKind()
        Open({}, {Notice("mgnotice", 1), Notice("mgnotice2", 1)})
        Window.CLBSend.SelectedIndex = 1
        Dim dialogs As New Dialogs()
        dialogs.Fill(Sub(f)
                         Dim d As frmSendEdit = DirectCast(f, frmSendEdit)
                         ' RBAttach stores Kind 3.
                         d.RBAttach.Checked = True
                         d.Button1.PerformClick()
                     End Sub).Run(Sub() Window.ButtonSEdit.PerformClick())
        Assert.Equal(3, SendAddr(2).Kind)
        Assert.Equal(New Object() {"mgnotice2@localhost", 3L}, Rows("SELECT MAddr, Kind FROM NoticeTable WHERE Kind <> 1").Single())
    End Sub

    <Fact>
    Public Sub DeleteNoticeAddress()
        Open({}, {Notice("mgnotice", 1), Notice("mgnotice2", 2)})
        Window.CLBSend.SelectedIndex = 0
        Dim dialogs As New Dialogs()
        ' Yes confirms the delete of mgnotice, at index 0.
        dialogs.Answer(DialogResult.Yes).Run(Sub() Window.ButtonSDel.PerformClick())
        Assert.Equal({"mgnotice2@localhost"}, Window.CLBSend.Items.Cast(Of String)().ToArray())
        Assert.Equal(1, SendCnt)
        Assert.Equal(New Object() {"mgnotice2@localhost"}, Rows("SELECT MAddr FROM NoticeTable").Single())
    End Sub

    <Fact>
    Public Sub CheckedItemsAreSavedOnClose()
        ' Every item starts unchecked, so only the checks set below can reach the database.
        Open({Watch("mgwatch", Checked:=False)}, {Notice("mgnotice", 1, Checked:=False), Notice("mgnotice2", 1, Checked:=False)})
        Window.CLBReceive.SetItemChecked(0, True)
        Window.CLBSend.SetItemChecked(1, True)
        ' Closing saves the check states to both tables and disposes the window.
        Window.ButtonClose.PerformClick()
        Assert.True(Window.IsDisposed)
        Assert.True(ReceiveAddr(1).ReceiveStatus)
        Assert.Equal(New Object() {1L}, Rows("SELECT ReceiveStatus FROM WatchTable").Single())
        Assert.Equal(New Object() {"mgnotice2@localhost"}, Rows("SELECT MAddr FROM NoticeTable WHERE SendStatus").Single())
    End Sub

    <Fact>
    Public Sub MonitoringAndSenderAreRequiredWhereTheCodeSaysSo()
        ' The only watched address is not a sender. Both start and the notification test refuse
        ' with Msg14, and ModeStatus stays 0.
        Open({Watch("mgwatch")}, {})
        Dim dialogs As New Dialogs()
        dialogs.Run(Sub()
                        Window.ButtonStart.PerformClick()
                        Window.通知テストTToolStripMenuItem.PerformClick()
                    End Sub)
        Assert.Equal({Msg14, Msg14}, dialogs.Messages.ToArray())
        Assert.Equal("0", RegAccess.GetReg("Software\MailgaMail", "ModeStatus"))
        ' A log file is written so that error clear would have something to delete.
        File.WriteAllText(Path.Combine(Dir, "MailgaMail.log"), "error")
        RegAccess.SetReg("Software\MailgaMail", "ModeStatus", "2")
        ' While monitoring (2), initialize, error clear and the notification test are each refused
        ' with Msg15 and change nothing.
        ModeStatus = 2
        dialogs.Messages.Clear()
        dialogs.Run(Sub()
                        Window.初期化IToolStripMenuItem.PerformClick()
                        Window.エラークリアLToolStripMenuItem.PerformClick()
                        Window.通知テストTToolStripMenuItem.PerformClick()
                    End Sub)
        Assert.Equal({Msg15, Msg15, Msg15}, dialogs.Messages.ToArray())
        Assert.True(File.Exists(Path.Combine(Dir, "MailgaMail.log")))
        Assert.Single(Rows("SELECT * FROM WatchTable"))
    End Sub

    <Fact>
    Public Sub StartAndStopMonitoringFromTheWindow()
        ' The window starts MailgaMailY from its own program folder, so the exe, its config and a
        ' database with a sender are placed there.
        Dim programDir As String = Global.MailgaMail.My.MyProject.Application.Info.DirectoryPath
        For Each f As String In {"MailgaMailY.exe", "MailgaMailY.exe.config"}
            File.Copy(Path.Combine(BinDir, f), Path.Combine(programDir, f), True)
        Next
        NewDatabase(Path.Combine(programDir, "MailgaMail.mgm"))
        Store(Path.Combine(programDir, "MailgaMail.mgm"), {Watch("mgwatch", Sender:=True)}, {})
        Open({Watch("mgwatch", Sender:=True)}, {})
        Try
            Window.ButtonStart.PerformClick()
            ' Once started, the caption turns to 停止 and adding is disabled.
            Assert.Equal("停止", Window.ButtonStart.Text)
            Assert.False(Window.ButtonRAdd.Enabled)
            ' The label follows ModeStatus, which reaches 2 only when the monitor is monitoring.
            Assert.True(WaitUntil(Function() Window.lblStatus.Text = "監視状態：監視中", 40))
            Assert.Equal("2", RegAccess.GetReg("Software\MailgaMail", "ModeStatus"))
            Window.ButtonStart.PerformClick()
            Assert.Equal("開始", Window.ButtonStart.Text)
            Assert.True(WaitUntil(Function() Window.lblStatus.Text = "監視状態：停止中", 40))
            Assert.True(Window.ButtonRAdd.Enabled)
            ' Starting again must bring monitoring back, with exactly one monitor process running.
            Window.ButtonStart.PerformClick()
            Assert.True(WaitUntil(Function() Window.lblStatus.Text = "監視状態：監視中", 40))
            Assert.Single(Monitors())
        Finally
            ' The window starts the monitor itself, so the processes are found through /proc and
            ' killed.
            Monitors().ForEach(AddressOf StopProcess)
        End Try
    End Sub

    <Fact>
    Public Sub InitializeEmptiesFoldersLogAndTablesAndCompacts()
        Open({Watch("mgwatch")}, {Notice("mgnotice", 1)})
        ' 300000 random bytes stored as hex give 600000 characters, so compaction must halve the
        ' file.
        Query(Db, "INSERT INTO ReceiveTable (Contents, AttachCount, WatchTarget) VALUES (hex(randomblob(300000)), 1, 1)")
        Query(Db, "INSERT INTO AttachFile VALUES (1, 'a.txt')")
        Query(Db, "INSERT INTO SendTable VALUES ('x', 1)")
        Directory.CreateDirectory(Path.Combine(Dir, "AttachFolder", "mail1"))
        File.WriteAllText(Path.Combine(Dir, "AttachFolder", "mail1", "a.txt"), "a")
        File.WriteAllText(Path.Combine(Dir, "MailQueue", "err", "e.eml"), "e")
        File.WriteAllText(Path.Combine(Dir, "MailgaMail.log"), "error")
        Dim sizeBefore As Long = New FileInfo(Db).Length
        Dim dialogs As New Dialogs()
        ' Yes confirms the initialization.
        dialogs.Answer(DialogResult.Yes).Run(Sub() Window.初期化IToolStripMenuItem.PerformClick())
        For Each table As String In {"WatchTable", "NoticeTable", "ReceiveTable", "AttachFile", "SendTable"}
            Assert.Empty(Rows("SELECT * FROM " & table))
        Next
        Assert.True(New FileInfo(Db).Length < sizeBefore / 2)
        ' AttachFolder is emptied but stays.
        Assert.Empty(Directory.GetFileSystemEntries(Path.Combine(Dir, "AttachFolder")))
        Assert.Empty(Directory.GetFileSystemEntries(Path.Combine(Dir, "MailQueue", "err")))
        Assert.False(File.Exists(Path.Combine(Dir, "MailgaMail.log")))
        Assert.Empty(Window.CLBReceive.Items)
        Assert.Empty(Window.CLBSend.Items)
    End Sub

    <Fact>
    Public Sub ErrorClearEmptiesErrFolderAndDeletesLog()
        Open({}, {})
        ' Error clear empties the err folder under Application.StartupPath, while the log it
        ' deletes lies in Dir, which APPath points to.
        Dim errDir As String = Path.Combine(Application.StartupPath, "MailQueue", "err")
        Directory.CreateDirectory(errDir)
        File.WriteAllText(Path.Combine(errDir, "e.eml"), "e")
        File.WriteAllText(Path.Combine(Dir, "MailgaMail.log"), "error")
        Window.エラークリアLToolStripMenuItem.PerformClick()
        Assert.Empty(Directory.GetFileSystemEntries(errDir))
        Assert.False(File.Exists(Path.Combine(Dir, "MailgaMail.log")))
    End Sub

    ''' <summary>
    ''' 41 watched addresses make the output run past one page; one sender uses cipher text, and the
    ''' notices cover kinds 1 to 3.
    ''' </summary>
    Private Function PrintableWindow() As Dialogs
        Dim crypt As ReceiveAddr_STR = Watch("mgwatch", Sender:=True)
        crypt.SendMethod = False
        crypt.SendSentence = "open sesame"
        Dim many As New List(Of ReceiveAddr_STR) From {crypt}
        For i As Integer = 1 To 40
            many.Add(Watch("user" & i.ToString()))
        Next
        Open(many.ToArray(), {Notice("mgnotice", 1), Notice("mgnotice2", 2), Notice("mgother", 3)})
        Return New Dialogs()
    End Function

    <Fact>
    Public Sub PreviewListsBothListsAndTheLogOnlyWhenThere()
        Dim dialogs As Dialogs = PrintableWindow()
        ' The preview dialog is closed with Cancel, and PrintData keeps the text that was built.
        dialogs.Fill(Sub(f) f.DialogResult = DialogResult.Cancel).Run(Sub() Window.プレビューVToolStripMenuItem.PerformClick())
        For Each text As String In {"監視元アドレス：mgwatch@localhost", "通知元に指定", "本文指定方法 = 暗号文", "暗号文：open sesame",
                                    "監視元アドレス：user40@localhost", "通知内容:タイトルのみ", "通知内容:本文も送信", "通知内容:添付も送信"}
            Assert.Contains(text, PrintData)
        Next
        ' Without a log file, no log section is written.
        Assert.DoesNotContain("--- エラーログ ---", PrintData)
        File.WriteAllLines(Path.Combine(Dir, "MailgaMail.log"), {"first error", "second error"})
        dialogs.Fill(Sub(f) f.DialogResult = DialogResult.Cancel).Run(Sub() Window.プレビューVToolStripMenuItem.PerformClick())
        ' Each log line is appended after the heading, each one ending with a newline.
        Assert.EndsWith("--- エラーログ ---" & vbNewLine & "first error" & vbNewLine & "second error" & vbNewLine, PrintData)
        Assert.Empty(dialogs.Messages)
    End Sub

    <Fact>
    Public Sub PrintWritesEveryPageToThePdfPrinter()
        Dim dialogs As Dialogs = PrintableWindow()
        ' The output is looked for in the PDF folder of the user profile. Only files written after
        ' started, less one second of slack, count.
        Dim pdfDir As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "PDF")
        Dim started As Date = Now.AddSeconds(-1)
        dialogs.Fill(Sub(f) f.DialogResult = DialogResult.Cancel).Run(Sub() Window.プレビューVToolStripMenuItem.PerformClick())
        dialogs.Fill(Sub(f) f.DialogResult = DialogResult.OK).Run(Sub() Window.印刷PToolStripMenuItem.PerformClick())
        Dim pdf As String = Nothing
        Assert.True(WaitUntil(Function()
                                  pdf = If(Directory.Exists(pdfDir), Directory.GetFiles(pdfDir, "*.pdf").FirstOrDefault(Function(p) File.GetLastWriteTime(p) > started), Nothing)
                                  Return pdf IsNot Nothing
                              End Function, 60))
        ' Two more seconds let the file finish writing before it is read.
        Threading.Thread.Sleep(2000)
        ' Counts page objects; [^s] leaves out the /Pages tree node.
        Dim pages As Integer = Text.RegularExpressions.Regex.Matches(File.ReadAllText(pdf, Text.Encoding.ASCII), "/Type\s*/Page[^s]").Count
        Assert.True(pages >= 2, pages.ToString() & " pages")
    End Sub

    <Fact>
    Public Sub PreviewThatCannotBeShownGivesM050()
        ' Under Mono a missing printer is reported by the preview itself; a preview dialog that
        ' can't be shown takes the program's own error path.
        Dim dialogs As Dialogs = PrintableWindow()
        ' A disposed preview dialog can't be shown, so the menu takes the error path with an
        ' (M050) message.
        Window.PrintPreviewDialog1.Dispose()
        dialogs.Run(Sub() Window.プレビューVToolStripMenuItem.PerformClick())
        Assert.StartsWith("(M050)", dialogs.Messages.Single())
    End Sub

    <Fact>
    Public Sub NotificationTestMailReachesTheSender()
        ' This class doesn't clear mailboxes in its constructor, so the fact does it here.
        ClearAll()
        Open({Watch("mgwatch", Sender:=True)}, {})
        Dim dialogs As New Dialogs()
        ' Yes confirms the test mail; the last message reports success.
        dialogs.Answer(DialogResult.Yes).Run(Sub() Window.通知テストTToolStripMenuItem.PerformClick())
        Assert.Equal("テストは正常に行われました", dialogs.Messages.Last())
        Dim mail As MimeKit.MimeMessage = WaitFor("mgwatch", "メール送信テスト(メールが参る！)", 30)
        Assert.NotNull(mail)
        Assert.Contains("メール送信テスト(メールが参る！)", mail.TextBody)
        Assert.Equal("mgwatch@localhost", mail.From.Mailboxes.Single().Address)
    End Sub

    <Fact>
    Public Sub VersionHelpAndExit()
        Open({}, {})
        Dim shown As Form = Nothing
        Dim dialogs As New Dialogs()
        dialogs.Fill(Sub(f)
                         shown = f
                         ' The About label must begin with Title; the action closes the dialog so
                         ' that Run returns.
                         Assert.StartsWith(Title, DirectCast(f, frmAbout).lblAbout.Text)
                         f.Close()
                     End Sub).Run(Sub() Window.バージョン情報AToolStripMenuItem.PerformClick())
        Assert.IsType(Of frmAbout)(shown)
        ' Exit must dispose the window.
        Window.メールが参るのヘルプHToolStripMenuItem.PerformClick()
        Window.終了XToolStripMenuItem.PerformClick()
        Assert.True(Window.IsDisposed)
    End Sub

    <Fact>
    Public Sub StoredSWidthThatFailsTheCheckIsDeleted()
        RegAccess.SetReg("Software\MailgaMail", "SWidth", "0")
        Dim dialogs As New Dialogs()
        ' RegCheck is a private Shared method in the window's assembly, so it is reached by
        ' reflection.
        Dim regCheck As Reflection.MethodInfo = GetType(DataArea).Assembly.GetType("MailgaMail.MailgaMail").GetMethod("RegCheck", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static)
        dialogs.Run(Sub() regCheck.Invoke(Nothing, Nothing))
        ' SWidth "0" fails the check: Msg2 is shown, SWidth is deleted and RegMode ends False,
        ' while XPOS keeps a value.
        Assert.Equal({Msg2}, dialogs.Messages.ToArray())
        Assert.Equal("", RegAccess.GetReg("Software\MailgaMail", "SWidth"))
        Assert.False(RegMode)
        Assert.NotEqual("", RegAccess.GetReg("Software\MailgaMail", "XPOS"))
    End Sub
End Class
