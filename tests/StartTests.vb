Imports System.IO
Imports MailgaMail

Public Class StartTests

    <Fact>
    Public Sub WindowStartWritesTrialValuesAndStaysUp()
        ' Each fact uses a new program folder with its own registry.
        Dim dir As String = NewProgramFolder()
        Dim p As Process = Start(dir, "MailgaMail.exe")
        Try
            ' SHeight appearing shows that the window has written its start values.
            Assert.True(WaitUntil(Function() RegValue(dir, "SHeight") IsNot Nothing, 30))
            Assert.Equal("0", RegValue(dir, "ModeStatus"))
            ' The expected values depend only on the current year and month. &H89 is 137, so each
            ' month adds 137 to YPOS.
            Assert.Equal((Now.Year * 3 + 1357).ToString(), RegValue(dir, "XPOS"))
            Assert.Equal((Now.Month * &H89 + Now.Year * 3 + 1357).ToString(), RegValue(dir, "YPOS"))
            ' The window must still be open after 8 seconds.
            Threading.Thread.Sleep(8000)
            Assert.False(p.HasExited)
        Finally
            StopProcess(p)
        End Try
    End Sub

    <Fact>
    Public Sub MonitorStartsIdleWithModeStatusZero()
        Dim dir As String = NewProgramFolder()
        ' With ModeStatus 0 the monitor stays idle: after 12 seconds it is running and the value
        ' is unchanged.
        SetModeStatus(dir, 0)
        Dim p As Process = Start(dir, "MailgaMailY.exe")
        Try
            Threading.Thread.Sleep(12000)
            Assert.False(p.HasExited)
            Assert.Equal("0", RegValue(dir, "ModeStatus"))
        Finally
            StopProcess(p)
        End Try
    End Sub

    <Fact>
    Public Sub SecondMonitorEndsByItself()
        Dim dir As String = NewProgramFolder()
        SetModeStatus(dir, 0)
        Dim first As Process = Start(dir, "MailgaMailY.exe")
        Try
            ' The first monitor gets 5 seconds to come up; the second must then end by itself
            ' within 30 seconds while the first keeps running.
            Threading.Thread.Sleep(5000)
            Dim second As Process = Start(dir, "MailgaMailY.exe")
            Assert.True(second.WaitForExit(30000))
            Assert.False(first.HasExited)
        Finally
            StopProcess(first)
        End Try
    End Sub

    <Fact>
    Public Sub DatabaseStandInReadsBackAWatchTableRow()
        Dim dir As String = NewProgramFolder()
        DataArea.DBPath = Path.Combine(dir, "MailgaMail.mgm")
        Dim row As ReceiveAddr_STR = Watch("mgwatch", Sender:=True)
        ' A password holding a quote checks that the value survives storing and reading back.
        row.Pwd = "it's"
        row.SenderName = ""
        row.SendSentence = "secret"
        row.AttachSend = True
        Store(DataArea.DBPath, {row}, {})
        Assert.True(DBFunctionMailgaMail.DBOpen(DBFunctionMailgaMail.cn1, DataArea.DBPath, "1"))
        ' Reads from the open cn1 into ReceiveAddr and ReceiveCnt; ReceiveAddr counts from 1.
        WatchTableRead()
        DBFunctionMailgaMail.DBClose(DBFunctionMailgaMail.cn1, "2")
        Assert.Equal(1, ReceiveCnt)
        With ReceiveAddr(1)
            Assert.Equal({row.MAddr, row.POP, row.Acct, "it's", "localhost", "secret", ""}, {.MAddr, .POP, .Acct, .Pwd, .SMTP, .SendSentence, .SenderName})
            Assert.Equal({True, True, True, True}, {.ReceiveStatus, .SenderAddr, .SendMethod, .AttachSend})
            Assert.Equal(1, .Intvl)
            ' The times are compared through ToString, so only what that string shows must match.
            Assert.Equal(row.WatchTime.ToString(), .WatchTime.ToString())
        End With
    End Sub

    <Fact>
    Public Sub OpeningAMissingDatabaseFails()
        ' The file lies under a folder that doesn't exist, so DBOpen returns False.
        Assert.False(DBFunctionMailgaMail.DBOpen(DBFunctionMailgaMail.cn1, Path.Combine(Path.GetTempPath(), "missing\none.mgm"), "1"))
    End Sub
End Class
