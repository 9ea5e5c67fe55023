Imports System.IO
Imports MailgaMail

''' <summary>The settings window's jobs, run in this process through frmMailgaMail and its dialogs.</summary>
Public Class WindowTests
    Implements IDisposable

    Private ReadOnly Dir As String = NewProgramFolder()
    Private ReadOnly Db As String = Path.Combine(Dir, "MailgaMail.mgm")
    Private Window As frmMailgaMail

    Public Sub New()
        DataArea.APPath = Dir
        DataArea.DBPath = Db
        ModeStatus = 0
        RegAccess.SetReg("Software\MailgaMail", "ModeStatus", "0")
    End Sub

    ''' <summary>Stores the addresses, reads them back as the start does, and opens the window.</summary>
    Private Sub Open(ByVal Watched As ReceiveAddr_STR(), ByVal Notices As SendAddr_STR())
        Store(Db, Watched, Notices)
        DBFunctionMailgaMail.DBOpen(DBFunctionMailgaMail.cn1, Db, "1")
        WatchTableRead()
        NoticeTableRead()
        DBFunctionMailgaMail.DBClose(DBFunctionMailgaMail.cn1, "2")
        Window = New frmMailgaMail()
        Window.Show()
        Application.DoEvents()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If Window IsNot Nothing AndAlso Not Window.IsDisposed Then Window.Close()
    End Sub

    Private Function Rows(ByVal Sql As String) As List(Of Object())
        Return Query(Db, Sql)
    End Function

    Private Shared Sub FillReceive(ByVal f As Form, ByVal User As String, Optional ByVal Intvl As String = "5",
                                   Optional ByVal Sender As Boolean = False, Optional ByVal Smtp As String = "localhost",
                                   Optional ByVal Crypt As Boolean = False, Optional ByVal CryptText As String = "")
        Dim d As frmReceive = DirectCast(f, frmReceive)
        d.txtMAddr.Text = User & "@localhost" : d.txtAcct.Text = User : d.txtPWD.Text = User & "pw"
        d.txtPOP.Text = "localhost" : d.txtIntvl.Text = Intvl : d.chkSender.Checked = Sender
        d.txtSMTP.Text = Smtp : d.RBCrypt.Checked = Crypt : d.RBRe.Checked = Not Crypt : d.txtCrypt.Text = CryptText
        d.Button1.PerformClick()
        If d.Visible Then d.Button2.PerformClick()
    End Sub

    <Fact>
    Public Sub AddWatchedAddress()
        Open({}, {})
        Dim dialogs As New Dialogs()
        dialogs.Fill(Sub(f) FillReceive(f, "mgwatch", Sender:=True)).Run(Sub() Window.ButtonRAdd.PerformClick())
        Assert.Equal({"mgwatch@localhost(通知元)"}, Window.CLBReceive.Items.Cast(Of String)().ToArray())
        Assert.Equal(1, ReceiveCnt)
        Dim row As Object() = Rows("SELECT MAddr, Acct, Pwd, POP, Intvl, SenderAddr, SMTP, ReceiveStatus FROM WatchTable").Single()
        Assert.Equal(New Object() {"mgwatch@localhost", "mgwatch", "mgwatchpw", "localhost", 5L, 1L, "localhost", 0L}, row)
    End Sub

    <Fact>
    Public Sub WatchedAddressInputIsChecked()
        Open({Watch("mgwatch")}, {Notice("mgnotice", 1)})
        Dim dialogs As New Dialogs()
        dialogs.Fill(Sub(f) FillReceive(f, "mgother", Intvl:="0")).Fill(Sub(f) FillReceive(f, "mgother", Intvl:="1.5")) _
               .Fill(Sub(f) FillReceive(f, "mgother", Sender:=True, Smtp:="")) _
               .Fill(Sub(f) FillReceive(f, "mgother", Sender:=True, Crypt:=True)) _
               .Fill(Sub(f) FillReceive(f, "mgwatch")).Fill(Sub(f) FillReceive(f, "mgnotice"))
        dialogs.Run(Sub()
                        For i As Integer = 1 To 6
                            Window.ButtonRAdd.PerformClick()
                        Next
                    End Sub)
        Assert.Equal({Msg8, Msg8, Msg9, Msg10, Msg3, Msg13}, dialogs.Messages.ToArray())
        Assert.Single(Rows("SELECT * FROM WatchTable"))
        Assert.Equal(1, ReceiveCnt)
    End Sub

    <Fact>
    Public Sub SecondSenderTakesOverOnlyOnYes()
        Open({Watch("mgwatch", Sender:=True)}, {})
        Dim dialogs As New Dialogs()
        dialogs.Answer(DialogResult.No).Fill(Sub(f) FillReceive(f, "mgother", Sender:=True)).Run(Sub() Window.ButtonRAdd.PerformClick())
        Assert.Equal({Msg11}, dialogs.Messages.ToArray())
        Assert.Single(Rows("SELECT * FROM WatchTable"))
        dialogs.Answer(DialogResult.Yes).Fill(Sub(f) FillReceive(f, "mgother", Sender:=True)).Run(Sub() Window.ButtonRAdd.PerformClick())
        Assert.Equal({"mgwatch@localhost", "mgother@localhost(通知元)"}, Window.CLBReceive.Items.Cast(Of String)().ToArray())
        Assert.Equal(New Object() {"mgother@localhost"}, Rows("SELECT MAddr FROM WatchTable WHERE SenderAddr").Single())
    End Sub

    <Fact>
    Public Sub EditWatchedAddress()
        Open({Watch("mgwatch", Sender:=True), Watch("mgother")}, {})
        Window.CLBReceive.SelectedIndex = 1
        Dim dialogs As New Dialogs()
        dialogs.Fill(Sub(f)
                         Dim d As frmReceiveEdit = DirectCast(f, frmReceiveEdit)
                         Assert.Equal("mgother@localhost", d.txtMAddr.Text)
                         d.txtIntvl.Text = "9" : d.chkSender.Checked = True : d.txtSMTP.Text = "localhost"
                         d.RBCrypt.Checked = True : d.txtCrypt.Text = "open sesame"
                         d.Button1.PerformClick()
                     End Sub).Run(Sub() Window.ButtonREdit.PerformClick())
        Assert.Equal({Msg11}, dialogs.Messages.ToArray())
        Assert.Equal({"mgwatch@localhost", "mgother@localhost(通知元)"}, Window.CLBReceive.Items.Cast(Of String)().ToArray())
        Assert.Equal(New Object() {9L, 1L, 0L, "open sesame"}, Rows("SELECT Intvl, SenderAddr, SendMethod, SendSentence FROM WatchTable WHERE MAddr = 'mgother@localhost'").Single())
        Assert.Equal(New Object() {0L}, Rows("SELECT SenderAddr FROM WatchTable WHERE MAddr = 'mgwatch@localhost'").Single())
    End Sub

    <Fact>
    Public Sub DeleteWatchedAddressOnlyOnYes()
        Open({Watch("mgwatch"), Watch("mgother")}, {})
        Window.CLBReceive.SelectedIndex = 0
        Dim dialogs As New Dialogs()
        dialogs.Answer(DialogResult.No).Run(Sub() Window.ButtonRDel.PerformClick())
        Assert.Equal(2, Rows("SELECT * FROM WatchTable").Count)
        Window.CLBReceive.SelectedIndex = -1
        Window.CLBReceive.SelectedIndex = 0
        dialogs.Answer(DialogResult.Yes).Run(Sub() Window.ButtonRDel.PerformClick())
        Assert.Equal({Msg12, Msg12}, dialogs.Messages.ToArray())
        Assert.Equal({"mgother@localhost"}, Window.CLBReceive.Items.Cast(Of String)().ToArray())
        Assert.Equal("mgother@localhost", ReceiveAddr(1).MAddr)
        Assert.Equal(New Object() {"mgother@localhost"}, Rows("SELECT MAddr FROM WatchTable").Single())
    End Sub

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
        dialogs.Fill(Sub(f) FillSend(f, "")).Fill(Sub(f) FillSend(f, "mgnotice")).Fill(Sub(f) FillSend(f, "mgwatch")) _
               .Fill(Sub(f) FillSend(f, "mgnotice2", Kind:=2))
        dialogs.Run(Sub()
                        For i As Integer = 1 To 4
                            Window.ButtonSAdd.PerformClick()
                        Next
                    End Sub)
        Assert.Equal({Msg4, Msg3, Msg13}, dialogs.Messages.ToArray())
        Assert.Equal({"mgnotice@localhost", "mgnotice2@localhost"}, Window.CLBSend.Items.Cast(Of String)().ToArray())
        Assert.Equal(2, SendCnt)
        Assert.Equal(New Object() {0L, 2L, 0L}, Rows("SELECT SendStatus, Kind, NoticeNo FROM NoticeTable WHERE MAddr = 'mgnotice2@localhost'").Single())
    End Sub

    <Fact>
    Public Sub EditNoticeKind()
        Open({}, {Notice("mgnotice", 1), Notice("mgnotice2", 1)})
        Window.CLBSend.SelectedIndex = 1
        Dim dialogs As New Dialogs()
        dialogs.Fill(Sub(f)
                         Dim d As frmSendEdit = DirectCast(f, frmSendEdit)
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
        dialogs.Answer(DialogResult.Yes).Run(Sub() Window.ButtonSDel.PerformClick())
        Assert.Equal({"mgnotice2@localhost"}, Window.CLBSend.Items.Cast(Of String)().ToArray())
        Assert.Equal(1, SendCnt)
        Assert.Equal(New Object() {"mgnotice2@localhost"}, Rows("SELECT MAddr FROM NoticeTable").Single())
    End Sub

    <Fact>
    Public Sub CheckedItemsAreSavedOnClose()
        Open({Watch("mgwatch", Checked:=False)}, {Notice("mgnotice", 1, Checked:=False), Notice("mgnotice2", 1, Checked:=False)})
        Window.CLBReceive.SetItemChecked(0, True)
        Window.CLBSend.SetItemChecked(1, True)
        Window.ButtonClose.PerformClick()
        Assert.True(Window.IsDisposed)
        Assert.True(ReceiveAddr(1).ReceiveStatus)
        Assert.Equal(New Object() {1L}, Rows("SELECT ReceiveStatus FROM WatchTable").Single())
        Assert.Equal(New Object() {"mgnotice2@localhost"}, Rows("SELECT MAddr FROM NoticeTable WHERE SendStatus").Single())
    End Sub
End Class
