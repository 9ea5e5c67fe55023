Imports System.Configuration
Imports System.IO

Module MailgaMailY

    ''' <summary>
    ''' Runs forever as a polling loop: each pass reads the mode from the registry, acts on it,
    ''' sleeps five seconds and jumps back to Main. The process only ends through End, which is
    ''' reached on a second running copy, on any database call that fails, or when the mail queue
    ''' cannot be flushed. A second copy is detected when more than one process has this name
    ''' (UBound of the array is then above 0) or when CmdLineAliveCheck reports one.
    ''' </summary>
    <STAThread()> _
    Public Sub main()
        ' Read only in the purge step after new mail has been stored, to fetch ReserveDay.
        Dim appSettings As AppSettingsReader = New AppSettingsReader  'reserveday

        ' Counts the attachment paths added so far, so the tab separator can be left off after the
        ' last one.
        Dim rAttach As Integer
        Dim strBody, strReserveDay, strAttach As String
        Dim addrIdx As Integer
        ' Becomes True only after this process has finished mode 1 itself. A ModeStatus of 2 left
        ' in the registry by an earlier run is therefore sent back through initialisation first.
        Dim Modekeep As Boolean
        Dim dupMail, idx, attachIdx As Integer
        Dim strFrom As String
        ' Sender address for every outgoing mail. It is filled in mode 1 and stays empty when no
        ' watched address is marked as the sender, which turns notifications off.
        Dim strMailFrom As String = ""
        Dim sToAddress As String
        Dim queueRtn As Integer
        ' CFlg counts passes so RegCheck runs only every 120th pass.
        Dim recIdx, CFlg As Integer
        Dim value As String
        Dim SendChk As Boolean
        ' SMTP server name passed to FlushMail, taken from the same row as strMailFrom.
        Dim strMailSend As String = ""
        Dim strSubject As String
        Dim tmpMailReceive, dupFlg As Boolean
        Dim cntDB As Integer
        Dim strRtn As String
        Dim strNo As String
        Dim DDate As DateTime
        Dim ErrMsg As String
        Dim delRecord, watchFlg As Boolean
        Dim recCnt As Integer
        Dim myDate As Date
        Dim attachRecCnt As Integer
        Dim subFolder As String
        Dim RecordIdx As Integer


        '自身の二重起動をチェック
        If UBound(System.Diagnostics.Process.GetProcessesByName( _
        System.Diagnostics.Process.GetCurrentProcess.ProcessName)) _
        <> 0 OrElse CmdLineAliveCheck("MailgaMailY.exe") Then
            'すでに起動していると判断する
            End
        End If

        'ファイルパスのセット
        APPath = System.Windows.Forms.Application.StartupPath
        ' The database file sits beside the executable, and every DBOpen below uses this path.
        DBPath = APPath & "\MailgaMail.mgm"

        ' Each stored mail with attachments owns one subfolder here, named by its
        ' AttachFolderName.
        AttachFolder = System.Windows.Forms.Application.StartupPath & "\AttachFolder"
        ' SendMail only writes into this queue folder, and nothing goes out until FlushMail is
        ' called on it.
        MailQueue = System.Windows.Forms.Application.StartupPath & "\MailQueue"

        ' Reset so that mode 2 is not trusted until mode 1 has loaded the tables in this process.
        Modekeep = False
        CFlg = 0

        ' A missing registry value is treated as mode 0 (idle) and written back, so the key exists
        ' afterwards.
        value = RegAccess.GetReg(RegKey, "ModeStatus")
        If value <> "" Then
            ModeStatus = Integer.Parse(value)
        Else
            'レジストリに書き込み
            ModeStatus = 0
            RegAccess.SetReg(RegKey, "ModeStatus", ModeStatus.ToString)
        End If

        'メール送受信コンポーネント
        bobj = CreateObject("basp21")

' Target of the GoTo at the end of main; each pass from here to the Sleep is one polling tick.
Main:
        '処理インターバルリセット
        CFlg = CFlg + 1
        ' With the five-second sleep, 120 passes means RegCheck runs at most about every ten
        ' minutes. RegCheck rewrites ModeStatus and can set it to 3 when the trial has run out.
        If CFlg >= 120 Then
            CFlg = 0

            'モード・キー等のチェック
            Call RegCheck()
        End If

        ' Mode 3 is set in memory by RegCheck and is not reread here, so it reaches the Select
        ' Case below. There it is turned into 0 and stored. Any other mode is refreshed from the
        ' registry on every pass, so a change written by another program takes effect within one
        ' tick.
        If ModeStatus <> 3 Then
            value = RegAccess.GetReg(RegKey, "ModeStatus")
            If value <> "" Then
                ModeStatus = Integer.Parse(value)
            Else
                'レジストリに書き込み
                ModeStatus = 0
                RegAccess.SetReg(RegKey, "ModeStatus", ModeStatus.ToString)

            End If
        End If

        'init中に中途終了した場合の対応
        If ModeStatus = 2 And Modekeep = False Then
            'Initモード未完了
            ModeStatus = 1

        End If

        ' Mode 0 idles. Mode 1 loads all tables once and switches to 2. Mode 2 polls the mailboxes
        ' and purges old mail. Mode 3 switches to 0.
        Select Case ModeStatus
            Case 0
                'なんもせん
            Case 1
                '初期化(スタート時の1回のみ)
                If DBOpen(cn1, DBPath, "101") = False Then
                    End
                End If

                ' Fills ReceiveAddr(1..ReceiveCnt) from WatchTable. It and the three reads below
                ' use cn1, so they must stay between this DBOpen and the DBClose that follows.
                WatchTableRead()

                ' Cleared first so that a reload with no sender row leaves both empty instead of
                ' keeping old values.
                strMailFrom = ""
                strMailSend = ""

                ' Only the first watched address flagged as SenderAddr supplies the From line and
                ' the SMTP server; later flagged rows are ignored because of Exit For.
                For addrIdx = 1 To ReceiveCnt
                    If ReceiveAddr(addrIdx).SenderAddr = True Then
                        '送信アドレス
                        If ReceiveAddr(addrIdx).SenderName <> "" Then
                            strMailFrom = ReceiveAddr(addrIdx).SenderName & "<" & ReceiveAddr(addrIdx).MAddr & ">"
                        Else
                            strMailFrom = ReceiveAddr(addrIdx).MAddr
                        End If
                        'SMTP
                        strMailSend = ReceiveAddr(addrIdx).SMTP
                        Exit For

                    End If
                Next addrIdx

                ' Fills SendAddr(1..SendCnt), the notice targets with their Kind and last
                ' NoticeNo/NoticeTime.
                NoticeTableRead()


                ' Fills RMail(1..RMailCnt) with every stored mail; the duplicate check and the
                ' reply handling in mode 2 search this array.
                ReceiveTableRead()


                ' Fills AttachFileTable(1..AttachCnt), the file names of each mail's attachments,
                ' keyed by ReceiveNo.
                AttachFileTableRead()

                If DBClose(cn1, "102") = False Then
                    'DB切断失敗の場合
                    End
                End If

                'Timer起動デフォルト
                If ReceiveCnt > 0 Then
                    ' TimerCnt is 1-based like ReceiveAddr. Setting it to Now makes the first poll
                    ' of each address wait one full Intvl instead of running at once.
                    ReDim TimerCnt(ReceiveCnt)
                    For addrIdx = 1 To ReceiveCnt
                        TimerCnt(addrIdx) = Now()
                        ReceiveAddr(addrIdx).WatchTime = Now()
                    Next addrIdx
                End If

                '送信先アドレスの一斉通知時間をチェック
                If SendCnt > 0 Then
                    ' A notice target that matches any watched receive address is disabled for
                    ' this run, so no notice is ever mailed into a mailbox this program itself
                    ' reads.
                    For addrIdx = 1 To SendCnt
                        '受信アドレスと同じ通知先はstateをfalseにする
                        If ReceiveCnt > 0 Then
                            For dupMail = 1 To ReceiveCnt
                                If SendAddr(addrIdx).MAddr = ReceiveAddr(dupMail).MAddr Then
                                    SendAddr(addrIdx).SendStatus = False
                                    Exit For
                                End If
                            Next dupMail
                        End If
                        '直前の時間を通知時間にセット
                        SendAddr(addrIdx).NoticeTime = Now()

                    Next addrIdx
                End If
                ' Stored in the registry so the next pass, which rereads the mode at the top,
                ' continues with polling.
                ModeStatus = 2
                RegAccess.SetReg(RegKey, "ModeStatus", "2")

                Modekeep = True

            Case 2
                ' Set when any address returned mail in this pass; only then are the retention
                ' setting and the purge step run.
                tmpMailReceive = False

                'メール受信
                If ReceiveCnt > 0 Then
                    For addrIdx = 1 To ReceiveCnt
                        ' An address is due when its last poll time plus Intvl minutes has passed.
                        ' Example: last poll at 10:00 with Intvl 15 makes it due from 10:15 on,
                        ' checked every five seconds.
                        If TimerCnt(addrIdx).AddMinutes(ReceiveAddr(addrIdx).Intvl) <= Now() Then
                            ' Downloads and parses the mailbox into TempRMail(1..cntDB); cntDB is
                            ' 0 when nothing could be read.
                            Call MailGet(cntDB, addrIdx)

                            If cntDB > 0 Then
                                tmpMailReceive = True

                                '受信メール全件チェック
                                For dupMail = 1 To cntDB

                                    '保持日数チェック
                                    If TempRMail(dupMail).SendDate.Date >= Now.AddDays(-KeepLimit).Date Then

                                        '同じメッセージがすでにDB内に存在していればスキップ
                                        dupFlg = False
                                        ' Stored copies were widened with StrConv before saving,
                                        ' so subject and contents match either as they are or
                                        ' after both are widened. Sender, receiving address and
                                        ' send date must match exactly.
                                        If RMailCnt > 0 Then
                                            For idx = 1 To RMailCnt
                                                If (RMail(idx).Subject = TempRMail(dupMail).Subject Or StrConv(RMail(idx).Subject, VbStrConv.Wide) = StrConv(TempRMail(dupMail).Subject, VbStrConv.Wide)) And (RMail(idx).Contents = TempRMail(dupMail).Contents Or StrConv(RMail(idx).Contents, VbStrConv.Wide) = StrConv(TempRMail(dupMail).Contents, VbStrConv.Wide)) And RMail(idx).Sender = TempRMail(dupMail).Sender And RMail(idx).MAddr = TempRMail(dupMail).MAddr And RMail(idx).SendDate = TempRMail(dupMail).SendDate Then
                                                    dupFlg = True
                                                    Exit For
                                                End If
                                            Next idx
                                        End If

                                        If dupFlg = False Then
                                            ' Recheck fills RecvNoWk with the mail number parsed
                                            ' from a reply subject; it starts at 0 so a failed
                                            ' parse leaves no number from an earlier mail.
                                            RecvNoWk = 0
                                            ' Set by any SendMail call below and decides whether
                                            ' the queue is flushed for this mail.
                                            SendChk = False

                                            ' And binds tighter than Or. The reply path is taken
                                            ' for the sender address when SendMethod is True and
                                            ' Recheck passes, or when SendMethod is False and
                                            ' CryptCheck passes. The body must then also contain
                                            ' SendSentence. These And/Or operators do not
                                            ' short-circuit, so Recheck and CryptCheck are both
                                            ' evaluated every time and both set RecvNoWk the same
                                            ' way.
                                            If ReceiveAddr(addrIdx).SenderAddr And (ReceiveAddr(addrIdx).SendMethod And Recheck(addrIdx, dupMail) Or Not ReceiveAddr(addrIdx).SendMethod And CryptCheck(addrIdx, dupMail)) Then
                                                '通知への返信を元の送信者へ再送
                                                If RMailCnt > 0 Then
                                                    ' Finds the stored mail whose number was quoted in
                                                    ' the reply and sends its full contents back to the
                                                    ' sender of the reply.
                                                    For idx = 1 To RMailCnt
                                                        If RMail(idx).ReceiveNo = RecvNoWk Then
                                                            sToAddress = TempRMail(dupMail).Sender
                                                            strFrom = strMailFrom
                                                            ' The number is written in hexadecimal; example:
                                                            ' RecvNoWk 26 gives the suffix "1a".
                                                            strSubject = RequestSendingTitle & Convert.ToString(RecvNoWk, 16)
                                                            strBody = RMail(idx).Contents
                                                            strAttach = ""
                                                            ' Attachments are added only when the receive
                                                            ' address allows it and the matching files are
                                                            ' listed in AttachFileTable. Their full paths are
                                                            ' joined with tabs for SendMail.
                                                            If ReceiveAddr(addrIdx).AttachSend AndAlso RMail(idx).AttachCount > 0 AndAlso AttachCnt > 0 Then
                                                                rAttach = 0
                                                                For attachIdx = 1 To AttachCnt
                                                                    If AttachFileTable(attachIdx).ReceiveNo = RecvNoWk Then
                                                                        rAttach = rAttach + 1
                                                                        strAttach = strAttach & AttachFolder & "\" & RMail(idx).AttachFolderName & "\" & AttachFileTable(attachIdx).FileName
                                                                        ' The tab is left off after the AttachCount-th
                                                                        ' match. Example: two files give "path1" & vbTab &
                                                                        ' "path2" with no trailing tab.
                                                                        If RMail(idx).AttachCount <> rAttach Then
                                                                            strAttach = strAttach & vbTab
                                                                        End If
                                                                    End If
                                                                Next attachIdx
                                                            End If
                                                            Try
                                                                ' Errors from SendMail are ignored, and SendChk is
                                                                ' still set, so the queue flush below is attempted
                                                                ' anyway.
                                                                strRtn = bobj.SendMail(MailQueue, sToAddress, strFrom, strSubject, strBody, strAttach)
                                                            Catch ex As Exception
                                                            End Try
                                                            SendChk = True
                                                            Exit For
                                                        End If
                                                    Next idx
                                                End If
                                                ' The reply itself is stored widened and as not
                                                ' watched, so it never triggers notices of its own.
                                                If TempRMail(dupMail).Subject <> "" Then
                                                    TempRMail(dupMail).Subject = StrConv(TempRMail(dupMail).Subject, VbStrConv.Wide)
                                                End If
                                                If TempRMail(dupMail).Contents <> "" Then
                                                    TempRMail(dupMail).Contents = StrConv(TempRMail(dupMail).Contents, VbStrConv.Wide)
                                                End If
                                                TempRMail(dupMail).WatchTarget = False
                                                ' Appends the mail to RMail and to the database; the
                                                ' new row gets its ReceiveNo there.
                                                DBUpdate(dupMail)

                                            ElseIf ReceiveAddr(addrIdx).ReceiveStatus Then
                                                '監視対象メール
                                                TempRMail(dupMail).WatchTarget = True
                                                ' Keeps the text as received for the notice body
                                                ' before the subject and contents are widened for
                                                ' storage.
                                                SendMailWk = TempRMail(dupMail)
                                                TempRMail(dupMail).Subject = StrConv(TempRMail(dupMail).Subject, VbStrConv.Wide)
                                                TempRMail(dupMail).Contents = StrConv(TempRMail(dupMail).Contents, VbStrConv.Wide)
                                                ' After this call RMail(RMailCnt) is this mail with
                                                ' its database ReceiveNo, which the notice loop
                                                ' below reads.
                                                DBUpdate(dupMail)

                                                '通知先に通知メールを送信
                                                If SendCnt > 0 And strMailFrom <> "" And strMailSend <> "" Then
                                                    For idx = 1 To SendCnt
                                                        ' A target is notified only when it is enabled, its
                                                        ' last notice is not newer than this mail's receive
                                                        ' time, and its last notified number is below this
                                                        ' mail's number, so the same mail is never reported
                                                        ' twice to one target.
                                                        If SendAddr(idx).SendStatus AndAlso SendAddr(idx).NoticeTime <= TempRMail(dupMail).ReceiveDate AndAlso SendAddr(idx).NoticeNo < RMail(RMailCnt).ReceiveNo Then
                                                            sToAddress = SendAddr(idx).MAddr
                                                            strFrom = strMailFrom
                                                            ' Recheck later reads this hexadecimal number back
                                                            ' from the subject of a reply; example: ReceiveNo
                                                            ' 255 gives "ff".
                                                            strNo = Convert.ToString(RMail(RMailCnt).ReceiveNo, 16)
                                                            strSubject = NoticeTitle & strNo
                                                            strBody = "送信者：" & RMail(RMailCnt).Sender & vbCrLf
                                                            strBody = strBody & "受信アドレス：" & RMail(RMailCnt).MAddr & vbCrLf
                                                            strBody = strBody & "受信日時：" & Format(RMail(RMailCnt).ReceiveDate) & vbCrLf
                                                            strBody = strBody & "Title：" & SendMailWk.Subject & vbCrLf
                                                            If RMail(RMailCnt).AttachCount > 0 Then
                                                                strBody = strBody & "添付ファイル数：" & RMail(RMailCnt).AttachCount.ToString & vbCrLf
                                                                If AttachCnt > 0 Then
                                                                    For attachIdx = 1 To AttachCnt
                                                                        If AttachFileTable(attachIdx).ReceiveNo = RMail(RMailCnt).ReceiveNo Then
                                                                            strBody = strBody & "添付ファイル名：" & AttachFileTable(attachIdx).FileName & vbCrLf
                                                                        End If
                                                                    Next attachIdx
                                                                End If
                                                            End If
                                                            strBody = strBody & "のメールを受信しました。" & vbCrLf
                                                            ' Kind 1 sends only the header lines. Kind 2 or
                                                            ' higher adds the body, and Kind 3 also attaches the
                                                            ' files.
                                                            If SendAddr(idx).Kind > 1 Then
                                                                strBody = strBody & "本文：" & SendMailWk.Contents & vbCrLf
                                                            End If
                                                            strAttach = ""
                                                            If SendAddr(idx).Kind = 3 AndAlso RMail(RMailCnt).AttachCount > 0 AndAlso AttachCnt > 0 Then
                                                                rAttach = 0
                                                                For attachIdx = 1 To AttachCnt
                                                                    If AttachFileTable(attachIdx).ReceiveNo = RMail(RMailCnt).ReceiveNo Then
                                                                        rAttach = rAttach + 1
                                                                        strAttach = strAttach & AttachFolder & "\" & RMail(RMailCnt).AttachFolderName & "\" & AttachFileTable(attachIdx).FileName
                                                                        If RMail(RMailCnt).AttachCount <> rAttach Then
                                                                            strAttach = strAttach & vbTab
                                                                        End If
                                                                    End If
                                                                Next attachIdx
                                                            End If
                                                            Try
                                                                strRtn = bobj.SendMail(MailQueue, sToAddress, strFrom, strSubject, strBody, strAttach)
                                                            Catch ex As Exception
                                                            End Try
                                                            SendChk = True
                                                            ' Remembered in memory and saved to NoticeTable at
                                                            ' once, so the check above still holds after a
                                                            ' restart.
                                                            SendAddr(idx).NoticeNo = RMail(RMailCnt).ReceiveNo
                                                            SendAddr(idx).NoticeTime = RMail(RMailCnt).ReceiveDate

                                                            ' DBUpdate closed the connection, so it is opened
                                                            ' again just for this update and closed right after.
                                                            If DBOpen(cn1, DBPath, "350") = False Then
                                                                End
                                                            End If
                                                            ' Targets are matched by address, with single quotes
                                                            ' doubled for the SQL literal.
                                                            If RecordUpdate(cn1, cmd1, dr1, DBPath, "NoticeTable", "MAddr = '" & Replace(SendAddr(idx).MAddr, "'", "''") & "'", "NoticeNo =" & SendAddr(idx).NoticeNo.ToString & ", NoticeTime = '" & Format(SendAddr(idx).NoticeTime) & "'", "", "351") = False Then
                                                                End
                                                            End If
                                                            If DBClose(cn1, "352") = False Then
                                                                End
                                                            End If
                                                        End If
                                                    Next idx
                                                End If
                                            Else
                                                ' Mail from an address that is neither the sender
                                                ' address nor watched is stored without any notice.
                                                DBUpdate(dupMail)
                                            End If

                                            'キューのメールを送信
                                            If SendChk = True Then
                                                ' Sends everything queued through the SMTP server
                                                ' from mode 1; an exception counts as result 0.
                                                Try
                                                    queueRtn = bobj.FlushMail(strMailSend, MailQueue)
                                                Catch ex As Exception
                                                    queueRtn = 0
                                                End Try
                                                ' Any result of 0 or less is fatal. The message is
                                                ' picked from the known codes, and other negative
                                                ' codes keep the general message. The error is
                                                ' logged and the queue is cleared before the process
                                                ' ends.
                                                If queueRtn <= 0 Then
                                                    DDate = Now()
                                                    ErrMsg = "送信出来ませんでした。メールサーバの設定が正しくない可能性があります。"
                                                    If queueRtn = -1 Then
                                                        ErrMsg = "Busy｡同一メールキューでMail送信中｡"
                                                    End If
                                                    If queueRtn = -18 Then
                                                        ErrMsg = "メールキューが見つかりません。"
                                                    End If
                                                    If queueRtn = -26 Then
                                                        ErrMsg = "コネクトエラーです。"
                                                    End If
                                                    If queueRtn = -67 Then
                                                        ErrMsg = "バックグラウンド（別プロセス）モードが実行出来ません。"
                                                    End If
                                                    If queueRtn = 0 Then
                                                        ErrMsg = "送信出来ませんでした。メールサーバの設定が正しくない可能性があります。"
                                                    End If
                                                    ErrLog(DDate, ErrMsg)
                                                    MailQueueClear()
                                                    End
                                                End If
                                            End If
                                        ElseIf TempRMail(dupMail).AttachCount > 0 Then
                                            '重複メールの添付ファイルフォルダを削除
                                            DeleteDirectory(AttachFolder & "\" & TempRMail(dupMail).AttachFolderName)
                                        End If
                                    ElseIf TempRMail(dupMail).AttachCount > 0 Then
                                        '保持期間外メールの添付ファイルフォルダを削除
                                        DeleteDirectory(AttachFolder & "\" & TempRMail(dupMail).AttachFolderName)
                                    End If

                                Next dupMail
                            End If
                            ' The poll timer restarts only after a due address has been fully
                            ' handled, so the next poll waits another Intvl from now.
                            TimerCnt(addrIdx) = Now()
                        End If
                    Next addrIdx
                End If
                'DB更新上チェック
                If tmpMailReceive = True Then

                    'メール保持期間パラメータ取得(config/AppSettings)
                    KeepLimit = 7 'Initセット
                    ' A missing or non-numeric ReserveDay keeps the default of 7. The value
                    ' applies to the purge below and to the age check in later passes.
                    Try
                        strReserveDay = appSettings.GetValue("ReserveDay", GetType(String)).ToString
                        KeepLimit = Integer.Parse(strReserveDay)
                    Catch
                        '取得できなかった場合はデフォルト
                    End Try

                    '日付チェック
                    myDate = Now.AddDays(-KeepLimit - 2).Date
                    ' Set once any row is deleted, so RMail is reloaded and the database compacted
                    ' after the loop.
                    delRecord = False

                    If DBOpen(cn1, DBPath, "301") = False Then
                        End
                    End If

                    ' Each pass scans ReceiveTable from the start and deletes at most one old
                    ' mail, then starts over because the rows have changed. The loop ends after a
                    ' full scan finds nothing older than myDate. The cutoff is KeepLimit + 2 days;
                    ' example: KeepLimit 7 on the 20th deletes mail sent before the 11th.
                    Do

                        watchFlg = False

                        '件数チェック
                        If RecordCountGet(cn1, cmd1, dr1, DBPath, "ReceiveTable", "", recCnt, "301") = False Then
                            End
                        End If
                        '1レコードも該当が無ければ次の処理へ
                        If recCnt > 0 Then

                            ' Starts at 0 for every scan and is passed to each RecordGet call of
                            ' that scan.
                            recIdx = 0

                            'レコードの見出し(Index)を1から最大数まで回す
                            For idx = 1 To recCnt
                                'レコード単位のデータ取得
                                If RecordGet(cn1, cmd1, dr1, DBPath, "ReceiveTable", "", recIdx, "302") = False Then
                                    End
                                End If

                                'DBデータセット
                                ReceiveDataGet()

                                '送信日付をチェック
                                If RMailWk.SendDate.Date < myDate.Date Then
                                    ' Removes the mail row by its ReceiveNo before its attachment
                                    ' rows and folder.
                                    If RecordDelete(cn1, cmd1, dr1, DBPath, "ReceiveTable", "ReceiveNo = " & RMailWk.ReceiveNo.ToString, "303") = False Then
                                        End
                                    End If

                                    '添付ファイルのチェック
                                    If RMailWk.AttachCount > 0 Then
                                        'AttachFileファイルレコードですでに削除されていればスキップ
                                        If RecordCountGet(cn1, cmd1, dr1, DBPath, "AttachFile", "ReceiveNo = " & RMailWk.ReceiveNo.ToString, attachRecCnt, "304") = False Then
                                            End
                                        End If
                                        ' Attachment rows are deleted only if any exist. When rows
                                        ' are still counted after the first delete, the delete is
                                        ' repeated once per remaining row.
                                        If attachRecCnt > 0 Then
                                            '該当レコードを削除
                                            If RecordDelete(cn1, cmd1, dr1, DBPath, "AttachFile", "ReceiveNo = " & RMailWk.ReceiveNo.ToString, "3") = False Then
                                                End
                                            End If
                                            '削除確認
                                            If RecordCountGet(cn1, cmd1, dr1, DBPath, "AttachFile", "ReceiveNo = " & RMailWk.ReceiveNo.ToString, attachRecCnt, "305") = False Then
                                                End
                                            End If
                                            If attachRecCnt > 0 Then
                                                For RecordIdx = 1 To attachRecCnt
                                                    If RecordDelete(cn1, cmd1, dr1, DBPath, "AttachFile", "ReceiveNo = " & RMailWk.ReceiveNo.ToString, "306") = False Then
                                                        End
                                                    End If
                                                Next RecordIdx
                                            End If
                                        End If

                                        'フォルダ削除処理
                                        subFolder = AttachFolder & "\" & RMailWk.AttachFolderName
                                        ' The folder holds the attachment files themselves and
                                        ' goes with the mail.
                                        Call DeleteDirectory(subFolder)

                                    End If
                                    ' Exit For ends this scan after a delete; watchFlg makes the
                                    ' Do loop scan again.
                                    delRecord = True
                                    watchFlg = True
                                    Exit For
                                End If

                            Next idx

                        End If
                    Loop While watchFlg = True

                    ' The purge loop shares this one connection from its DBOpen above up to here.
                    If DBClose(cn1, "307") = False Then
                        End
                    End If

                    ' RMail is reloaded from the database so the in-memory list no longer holds
                    ' the deleted mail.
                    If delRecord = True Then
                        'レコード更新
                        If DBOpen(cn1, DBPath, "309") = False Then End
                        ReceiveTableRead()
                        If DBClose(cn1, "310") = False Then End

                        'コンパクト
                        Try
                            ' Compaction errors are ignored, since the deletes are already saved.
                            Call CompactDB("308")

                        Catch
                        End Try

                    End If

                End If

            ' Mode 3 comes from RegCheck. It is stored as 0, so the next pass reads 0 and does
            ' nothing.
            Case 3
                ModeStatus = 0
                RegAccess.SetReg(RegKey, "ModeStatus", "0")

        End Select

        ' Fixes the tick length that the poll intervals and the 120-pass RegCheck count depend on.
        System.Threading.Thread.Sleep(5000) '5秒間スリープ

        'ループ
        GoTo Main

    End Sub
    ''' <summary>
    ''' Empties the mail queue but keeps its err subfolder. The subfolder is moved out to
    ''' APPath\err, the queue is deleted and recreated, and the subfolder is moved back.
    ''' Directory.Move throws if APPath\err already exists, so that folder must be absent when this
    ''' runs.
    ''' </summary>
    Private Sub MailQueueClear()

        'エラーディレクトリがある場合退避してからキューを消す
        If System.IO.Directory.Exists(MailQueue & "\err") = True Then
            System.IO.Directory.Move(MailQueue & "\err", APPath & "\err")

            Call DeleteDirectory(MailQueue)

            System.IO.Directory.CreateDirectory(MailQueue)
            System.IO.Directory.Move(APPath & "\err", MailQueue & "\err")

        Else
            'なければキューを消して作り直す
            Call DeleteDirectory(MailQueue)
            System.IO.Directory.CreateDirectory(MailQueue)

        End If

    End Sub
    ''' <summary>
    ''' Appends TempRMail(j) to RMail, inserts it into ReceiveTable and reads back the ReceiveNo the
    ''' database assigned. It then records each attachment file in AttachFile and AttachFileTable.
    ''' It opens and closes cn1 itself.
    ''' </summary>
    Private Sub DBUpdate(ByVal j As Integer)

        'RMailテーブルに追加
        RMailCnt = RMailCnt + 1

        ' RMail is 1-based with index 0 unused. The first mail creates the array and later ones
        ' grow it with ReDim Preserve.
        If RMailCnt = 1 Then
            ReDim RMail(RMailCnt)
        Else
            ReDim Preserve RMail(RMailCnt)
        End If

        'TempRMailから追加分を取得
        RMail(RMailCnt) = TempRMail(j)

        Dim RSQL As String = ""
        Dim DData As String
        DData = ""

        ' Builds the column list and matching values for the insert from the new RMail entry.
        Call ReceiveDataSQL(RMail(RMailCnt), RSQL, DData)

        'DBオープン
        If DBOpen(cn1, DBPath, "370") = False Then
            End
        End If

        If RecordInsert(cn1, cmd1, dr1, DBPath, "ReceiveTable", RSQL, DData, "371") = False Then
            End
        End If

        Dim cnt As Integer
        cnt = 0
        'ReceiveNoを特定
        If RecordGet(cn1, cmd1, dr1, DBPath, "ReceiveTable", "AttachFolderName = '" & Replace(RMail(RMailCnt).AttachFolderName, "'", "''") & "'", cnt, "372") = False Then
            End
        End If

        ' The row is found by AttachFolderName, which MailGet makes distinct per mail, and its
        ' first column is the ReceiveNo.
        RMail(RMailCnt).ReceiveNo = dr1.GetInt32(0)

        'AttachFileテーブルに追加
        If RMail(RMailCnt).AttachCount > 0 Then
            ' The table is grown by this mail's AttachCount before the loop fills the new slots.
            If AttachCnt + RMail(RMailCnt).AttachCount = 1 Then
                ReDim AttachFileTable(AttachCnt + RMail(RMailCnt).AttachCount)
            Else
                ReDim Preserve AttachFileTable(AttachCnt + RMail(RMailCnt).AttachCount)
            End If

            '添付ファイルフォルダをセット
            NewAttachDir = AttachFolder & "\" & RMail(RMailCnt).AttachFolderName

            'フォルダ内のファイルを追加
            Dim strFile As String
            ' Walks the files actually saved in the mail's folder, which is the same count MailGet
            ' stored in AttachCount.
            For Each strFile In Directory.GetFiles(NewAttachDir)
                AttachCnt = AttachCnt + 1
                AttachFileTable(AttachCnt).ReceiveNo = RMail(RMailCnt).ReceiveNo
                ' Keeps only the file name by skipping the folder path and its separator. Example:
                ' folder "C:\A" (length 4) and file "C:\A\x.txt" start at character 6, giving
                ' "x.txt".
                AttachFileTable(AttachCnt).FileName = Mid(strFile, Len(NewAttachDir) + 2)
                If RecordInsert(cn1, cmd1, dr1, DBPath, "AttachFile", "ReceiveNo, AttachFileName", AttachFileTable(AttachCnt).ReceiveNo.ToString & ", '" & Replace(AttachFileTable(AttachCnt).FileName, "'", "''") & "'", "374") = False Then
                    End
                End If

            Next

        End If

        'DBクローズ
        If DBClose(cn1, "373") = False Then
            End
        End If

    End Sub
    ''' <summary>
    ''' Fills RSQL with the nine insert columns and appends to DData their values in the same order,
    ''' so callers pass DData empty. Text fields have single quotes doubled and become NULL when
    ''' empty; example: subject It's gives 'It''s'.
    ''' </summary>
    Private Sub ReceiveDataSQL(ByVal RM As RMail_STR, ByRef RSQL As String, ByRef DData As String)

        RSQL = "MAddr, Sender, SendDate, ReceiveDate, Subject, Contents, AttachCount, AttachFolderName, WatchTarget"

        If RM.MAddr <> "" Then
            DData = DData + "'" & Replace(RM.MAddr, "'", "''") & "', "
        Else
            DData = DData + "NULL" & ", "
        End If
        If RM.Sender <> "" Then
            DData = DData + "'" & Replace(RM.Sender, "'", "''") & "', "
        Else
            DData = DData + "NULL" & ", "
        End If
        ' Dates are always written, formatted by Format with no pattern, and quoted.
        DData = DData + "'" & Format(RM.SendDate) & "', "
        DData = DData + "'" & Format(RM.ReceiveDate) & "', "
        If RM.Subject <> "" Then
            DData = DData + "'" & Replace(RM.Subject, "'", "''") & "', "
        Else
            DData = DData + "NULL" & ", "
        End If
        If RM.Contents <> "" Then
            DData = DData + "'" & Replace(RM.Contents, "'", "''") & "', "
        Else
            DData = DData + "NULL" & ", "
        End If
        DData = DData + RM.AttachCount.ToString & ", "
        If RM.AttachFolderName <> "" Then
            DData = DData + "'" & Replace(RM.AttachFolderName, "'", "''") & "', "
        Else
            DData = DData + "NULL" & ", "
        End If
        ' The last value has no trailing comma, closing the list for RecordInsert.
        If RM.WatchTarget = True Then
            DData = DData + "TRUE"
        Else
            DData = DData + "FALSE"
        End If

    End Sub

    ''' <summary>
    ''' Empties the work folder and lets RcvMail save every message of the account there. Each saved
    ''' file is then parsed with ReadMail into TempRMail(1..Mcnt), and its attachments are saved in
    ''' a new folder under AttachFolder. Mcnt returns the number of messages parsed without error.
    ''' </summary>
    Private Sub MailGet(ByRef Mcnt As Integer, ByVal ReceiveAddrIndex As Integer)
        Dim host As String
        Dim acct As String
        Dim pwd As String
        Dim cbrtn As Object
        Dim Counter As Integer
        Dim msgfile As String

        Dim receiveFolder As String
        Dim receiveDate As DateTime

        'テンポラリディレクトリを空にする
        If Directory.Exists(System.Windows.Forms.Application.StartupPath & "\MailgaMailWk") = True Then
            ' The work folder is deleted and recreated so files from the previous poll are never
            ' parsed again.
            Call DeleteDirectory(System.Windows.Forms.Application.StartupPath & "\MailgaMailWk")
        End If
        Directory.CreateDirectory(System.Windows.Forms.Application.StartupPath & "\MailgaMailWk")

        ' Zeroed first so the caller sees 0 when RcvMail fails or returns nothing.
        Mcnt = 0

        host = ReceiveAddr(ReceiveAddrIndex).POP
        acct = ReceiveAddr(ReceiveAddrIndex).Acct
        pwd = ReceiveAddr(ReceiveAddrIndex).Pwd

        Try
            '一時テンポラリディレクトリにファイル受信
            receiveFolder = System.Windows.Forms.Application.StartupPath & "\MailgaMailWk"

            ' SAVEALL saves every message to receiveFolder. An array of saved file paths means
            ' success, and any other result means there is nothing to parse.
            cbrtn = bobj.RcvMail(host, acct, pwd, "SAVEALL", receiveFolder)


            If IsArray(cbrtn) = True Then
                Counter = 0
                ' For Each takes the array once at the start, so reusing cbrtn for ReadMail's
                ' result below does not change which files are walked.
                For Each msgfile In cbrtn
                    Try
                        Mcnt = Mcnt + 1
                        If Mcnt = 1 Then
                            ReDim TempRMail(1)
                        Else
                            ReDim Preserve TempRMail(Mcnt)
                        End If

                        receiveDate = Now()
                        ' Folder name = year, two-digit month, day, hour, minute, second,
                        ' three-digit millisecond, then Counter, "_" and the receiving address.
                        ' Counter keeps names apart for messages read in the same millisecond, and
                        ' DBUpdate relies on that.
                        WkAttachDir = receiveDate.Year.ToString & Format(receiveDate.Month, "00") & Format(receiveDate.Day, "00") & Format(receiveDate.Hour, "00") & Format(receiveDate.Minute, "00") & Format(receiveDate.Second, "00") & Format(receiveDate.Millisecond, "000") & Counter.ToString & "_" & ReceiveAddr(ReceiveAddrIndex).MAddr
                        NewAttachDir = AttachFolder & "\" & WkAttachDir

                        Directory.CreateDirectory(NewAttachDir)

                        ' Saves attachments into NewAttachDir and returns the subject, from and
                        ' date headers followed by the body, read below as items 0 to 3.
                        cbrtn = bobj.ReadMail(msgfile, "subject:from:date:", NewAttachDir)

                        TempRMail(Mcnt).MAddr = ReceiveAddr(ReceiveAddrIndex).MAddr

                        ' Mid drops the leading header label: 6 characters for From, Date and
                        ' body, 9 for Subject.
                        TempRMail(Mcnt).Sender = Mid(cbrtn(1), 7)
                        ' A date that cannot be parsed throws, and the message goes to the Catch
                        ' below.
                        TempRMail(Mcnt).SendDate = DateTime.Parse(Mid(cbrtn(2), 7))
                        TempRMail(Mcnt).ReceiveDate = receiveDate
                        TempRMail(Mcnt).Subject = Mid(cbrtn(0), 10)
                        TempRMail(Mcnt).Contents = Mid(cbrtn(3), 7)
                        TempRMail(Mcnt).AttachFolderName = WkAttachDir
                        ' The attachment count is the number of files ReadMail saved; with none,
                        ' the folder is removed and AttachFolderName points nowhere.
                        TempRMail(Mcnt).AttachCount = Directory.GetFiles(NewAttachDir).Length
                        '添付ファイルが無い場合にディレクトリもなし
                        If TempRMail(Mcnt).AttachCount <= 0 Then
                            Call DeleteDirectory(NewAttachDir)
                        End If
                        ' Mail from an address that is not watched gets False here.
                        TempRMail(Mcnt).WatchTarget = ReceiveAddr(ReceiveAddrIndex).ReceiveStatus

                        Counter = Counter + 1
                    Catch ex As Exception
                        '読めないメールは数えず、その添付ファイルフォルダを削除して次のメールへ
                        Mcnt = Mcnt - 1
                        ' Mcnt was decremented, so the next message reuses the same TempRMail
                        ' slot.
                        Call DeleteDirectory(NewAttachDir)
                    End Try

                Next
            End If
        Catch ex As Exception
        End Try

        '一時テンポラリディレクトリを削除
        Call DeleteDirectory(System.Windows.Forms.Application.StartupPath & "\MailgaMailWk")

    End Sub
    ''' <summary>
    ''' Returns True only for a reply to one of this program's notices. That means the receive
    ''' address is the sender address, the subject starts with RE, Re or re (case-sensitive), and
    ''' NoticeTitle appears from character 3 on. The hexadecimal number after it must parse, must
    ''' name a stored watched mail, and the sender must be a notice target. RecvNoWk is set as soon
    ''' as the number parses, even when a later check fails.
    ''' </summary>
    Private Function Recheck(ByVal addrIdx As Integer, ByVal RecvIdx As Integer) As Boolean
        '必要条件を満たしているか
        Dim idx As Integer
        Dim chk As Boolean

        Recheck = False

        If ReceiveAddr(addrIdx).SenderAddr = False Then
            '再送判定が必要な条件でない
            Exit Function
        End If


        '件名がRE: or Re: or re: の場合のみ
        If Mid(TempRMail(RecvIdx).Subject, 1, 2) <> "RE" And Mid(TempRMail(RecvIdx).Subject, 1, 2) <> "Re" And Mid(TempRMail(RecvIdx).Subject, 1, 2) <> "re" Then
            '再送判定が必要な条件でない
            Exit Function

        End If

        Dim p As Integer
        Dim strNo As String

        ' CompareMethod.Text makes the search for NoticeTitle case-insensitive.
        p = InStr(3, TempRMail(RecvIdx).Subject, NoticeTitle, CompareMethod.Text)
        If p <> 0 Then
            ' The number is taken from 12 characters after the start of the match, and the subject
            ' must reach that far.
            If Len(TempRMail(RecvIdx).Subject) >= p + 12 Then

                strNo = Mid(TempRMail(RecvIdx).Subject, p + 12)

                Try
                    ' Base 16 parse; example: "1a" gives 26, and text that is not hexadecimal
                    ' throws and returns False.
                    RecvNoWk = Convert.ToInt32(strNo, 16)

                Catch exp As Exception
                    Exit Function

                End Try

                'そのメールNoが監視対象としてメールテーブルに存在するか
                chk = True

                If RMailCnt > 0 Then
                    For idx = 1 To RMailCnt
                        ' Only mails stored as watched qualify, so replies to a resent mail or to
                        ' a non-watched mail are never resent.
                        If RMail(idx).ReceiveNo = RecvNoWk AndAlso RMail(idx).WatchTarget = True Then
                            chk = False
                            Exit For
                        End If
                    Next
                End If

                If chk = True Then
                    '再送判定が必要な条件でない
                    Exit Function
                End If

                '通知先アドレスからの返信か
                chk = True
                If SendCnt > 0 Then
                    For idx = 1 To SendCnt
                        ' The sender matches a notice target either exactly or as "Name <addr>";
                        ' the angle-bracket form is compared case-sensitively.
                        If TempRMail(RecvIdx).Sender = SendAddr(idx).MAddr Then
                            chk = False
                            Exit For
                        End If
                        If InStr(TempRMail(RecvIdx).Sender, "<" & SendAddr(idx).MAddr & ">", CompareMethod.Binary) > 0 Then
                            '名前を入れてるアドレスの場合
                            chk = False
                            Exit For
                        End If

                    Next
                End If

                If chk = True Then
                    '再送判定が必要な条件でない
                    Exit Function
                End If
                Recheck = True

            End If

        End If

    End Function
    ''' <summary>
    ''' Checked for addresses whose SendMethod is False. The body must contain SendSentence,
    ''' compared case-insensitively, before the same reply checks as Recheck are applied.
    ''' </summary>
    Private Function CryptCheck(ByVal addrIdx As Integer, ByVal RecvIdx As Integer) As Boolean
        CryptCheck = False

        If InStr(1, TempRMail(RecvIdx).Contents, ReceiveAddr(addrIdx).SendSentence, CompareMethod.Text) > 0 Then
            '添付文字列あり
            If Recheck(addrIdx, RecvIdx) = True Then

                CryptCheck = True

            End If
        End If
    End Function
    ''' <summary>
    ''' Copies the current dr1 row into RMailWk. Column 0 is ReceiveNo, and columns 1 to 9 follow
    ''' the order of ReceiveDataSQL's column list. Nullable text columns become "" and the dates,
    ''' count and flag are read directly.
    ''' </summary>
    Private Sub ReceiveDataGet()
        RMailWk.ReceiveNo = dr1.GetInt32(0)
        RMailWk.MAddr = ""
        If dr1.IsDBNull(1) = False Then
            RMailWk.MAddr = dr1.GetString(1)
        End If
        RMailWk.Sender = ""
        If dr1.IsDBNull(2) = False Then
            RMailWk.Sender = dr1.GetString(2)
        End If
        RMailWk.SendDate = dr1.GetDateTime(3)
        RMailWk.ReceiveDate = dr1.GetDateTime(4)
        RMailWk.Subject = ""
        If dr1.IsDBNull(5) = False Then
            RMailWk.Subject = dr1.GetString(5)
        End If
        RMailWk.Contents = ""
        If dr1.IsDBNull(6) = False Then
            RMailWk.Contents = dr1.GetString(6)
        End If
        RMailWk.AttachCount = dr1.GetInt32(7)
        RMailWk.AttachFolderName = ""
        If dr1.IsDBNull(8) = False Then
            RMailWk.AttachFolderName = dr1.GetString(8)
        End If
        If dr1.GetBoolean(9) = True Then
            RMailWk.WatchTarget = True
        Else
            RMailWk.WatchTarget = False
        End If
    End Sub
    ''' <summary>
    ''' Counts WatchTable into ReceiveCnt and reads that many rows into ReceiveAddr(1..ReceiveCnt),
    ''' one RecordGet per row with RecNo starting at 0. With no rows the array is left as it was and
    ''' only the count is 0.
    ''' </summary>
    Private Sub WatchTableRead()
        Dim RecNo As Integer

        If RecordCountGet(cn1, cmd1, dr1, DBPath, "WatchTable", "", ReceiveCnt, "3") = False Then
            End
        End If

        If ReceiveCnt > 0 Then
            ReDim ReceiveAddr(ReceiveCnt)
            Dim intWkReceiveAddr As Integer
            RecNo = 0
            For intWkReceiveAddr = 1 To ReceiveCnt
                If RecordGet(cn1, cmd1, dr1, DBPath, "WatchTable", "", RecNo, "4") = False Then
                    End
                End If
                With ReceiveAddr(intWkReceiveAddr)
                    If dr1.IsDBNull(0) = False Then
                        .MAddr = dr1.GetString(0)
                    Else
                        .MAddr = ""
                    End If
                    If dr1.IsDBNull(1) = False Then
                        .POP = dr1.GetString(1)
                    Else
                        .POP = ""
                    End If
                    If dr1.IsDBNull(2) = False Then
                        .Acct = dr1.GetString(2)
                    Else
                        .Acct = ""
                    End If
                    If dr1.IsDBNull(3) = False Then
                        .Pwd = dr1.GetString(3)
                    Else
                        .Pwd = ""
                    End If
                    ' ReceiveStatus marks an address as watched. Intvl is its poll interval in
                    ' minutes, and SenderAddr marks the row that supplies From and SMTP.
                    .ReceiveStatus = dr1.GetBoolean(4)
                    .Intvl = dr1.GetInt32(5)
                    .SenderAddr = dr1.GetBoolean(6)
                    If dr1.IsDBNull(7) = False Then
                        .SMTP = dr1.GetString(7)
                    Else
                        .SMTP = ""
                    End If
                    .SendMethod = dr1.GetBoolean(8)
                    If dr1.IsDBNull(9) = False Then
                        .SendSentence = dr1.GetString(9)
                    Else
                        .SendSentence = ""
                    End If

                    If dr1.IsDBNull(10) = False Then
                        .SenderName = dr1.GetString(10)
                    Else
                        .SenderName = ""
                    End If
                    .WatchTime = dr1.GetDateTime(11)
                    .AttachSend = dr1.GetBoolean(12)

                    ' The reserve fields are not read from the table and are set to fixed
                    ' defaults.
                    .ReserveS1 = ""
                    .ReserveS2 = ""
                    .ReserveI1 = 0
                    .ReserveI2 = 0
                    .ReserveB1 = False
                    .ReserveB2 = False
                    .ReserveD1 = Now()
                    .ReserveD2 = Now()
                End With

            Next

        End If

    End Sub
    ''' <summary>
    ''' Same pattern as WatchTableRead for NoticeTable: SendCnt rows go into SendAddr(1..SendCnt).
    ''' </summary>
    Private Sub NoticeTableRead()
        Dim RecNo As Integer

        If RecordCountGet(cn1, cmd1, dr1, DBPath, "NoticeTable", "", SendCnt, "5") = False Then
            End
        End If

        If SendCnt > 0 Then
            ReDim SendAddr(SendCnt)
            Dim intWkSendAddr As Integer
            RecNo = 0
            For intWkSendAddr = 1 To SendCnt
                If RecordGet(cn1, cmd1, dr1, DBPath, "NoticeTable", "", RecNo, "6") = False Then
                    End
                End If
                With SendAddr(intWkSendAddr)
                    If dr1.IsDBNull(0) = False Then
                        .MAddr = dr1.GetString(0)
                    Else
                        .MAddr = ""
                    End If
                    .SendStatus = dr1.GetBoolean(1)
                    ' Kind chooses the notice content in main: 1 for header lines only, 2 or
                    ' higher for the body, 3 for the attachments too.
                    .Kind = dr1.GetInt32(2)
                    .NoticeTime = dr1.GetDateTime(3)
                    .NoticeNo = dr1.GetInt32(4)
                    .ReserveS1 = ""
                    .ReserveS2 = ""
                    .ReserveI1 = 0
                    .ReserveI2 = 0
                    .ReserveB1 = False
                    .ReserveB2 = False
                    .ReserveD1 = Now()
                    .ReserveD2 = Now()
                End With

            Next

        End If

    End Sub
    ''' <summary>
    ''' Rebuilds RMail(1..RMailCnt) from ReceiveTable through ReceiveDataGet. Because RMailCnt is
    ''' reread, mail deleted by the purge drops out of the list.
    ''' </summary>
    Private Sub ReceiveTableRead()
        Dim RecNo As Integer

        If RecordCountGet(cn1, cmd1, dr1, DBPath, "ReceiveTable", "", RMailCnt, "311") = False Then
            End
        End If

        If RMailCnt > 0 Then
            ReDim RMail(RMailCnt)
            Dim intWkMail As Integer
            RecNo = 0
            For intWkMail = 1 To RMailCnt
                If RecordGet(cn1, cmd1, dr1, DBPath, "ReceiveTable", "", RecNo, "312") = False Then
                    End
                End If
                Call ReceiveDataGet()
                RMail(intWkMail) = RMailWk

            Next

        End If

    End Sub
    ''' <summary>
    ''' Reads AttachFile into AttachFileTable(1..AttachCnt); a NULL file name becomes "".
    ''' </summary>
    Private Sub AttachFileTableRead()
        Dim RecNo As Integer


        If RecordCountGet(cn1, cmd1, dr1, DBPath, "AttachFile", "", AttachCnt, "361") = False Then
            End
        End If

        If AttachCnt > 0 Then
            ReDim AttachFileTable(AttachCnt)
            Dim intWkAttachFileTable As Integer
            RecNo = 0
            For intWkAttachFileTable = 1 To AttachCnt
                If RecordGet(cn1, cmd1, dr1, DBPath, "AttachFile", "", RecNo, "362") = False Then
                    End
                End If
                With AttachFileTable(intWkAttachFileTable)
                    .ReceiveNo = dr1.GetInt32(0)

                    .FileName = ""
                    If dr1.IsDBNull(1) = False Then
                        .FileName = dr1.GetString(1)
                    End If
                End With

            Next

        End If

    End Sub
    ''' <summary>
    ''' Same pattern for SendTable into SMail(1..SMailCnt), using SendDataGet for each row.
    ''' </summary>
    Private Sub SendTableRead()
        Dim RecNo As Integer

        If RecordCountGet(cn1, cmd1, dr1, DBPath, "SendTable", "", SMailCnt, "321") = False Then
            End
        End If

        If SMailCnt > 0 Then
            ReDim SMail(SMailCnt)
            Dim intWkMail As Integer
            RecNo = 0
            For intWkMail = 1 To SMailCnt
                If RecordGet(cn1, cmd1, dr1, DBPath, "SendTable", "", RecNo, "322") = False Then
                    End
                End If
                Call SendDataGet()
                SMail(intWkMail) = SMailWk

            Next

        End If

    End Sub
    ''' <summary>
    ''' Column 0 is the address, which may be NULL, and column 1 is SendNo.
    ''' </summary>
    Private Sub SendDataGet()
        SMailWk.MAddr = ""
        If dr1.IsDBNull(0) = False Then
            SMailWk.MAddr = dr1.GetString(0)
        End If
        SMailWk.SendNo = dr1.GetInt32(1)
    End Sub
    ''' <summary>
    ''' Clears the registration flags and rereads ModeStatus, XPOS, YPOS, SHeight and SWidth from
    ''' the registry. Missing values are created from the current date. IYear, IMonth and IDay are
    ''' derived back from the stored numbers. Without a valid SWidth, the trial is checked and
    ''' ModeStatus is set to 3 once it has run out; main then turns 3 into 0.
    ''' </summary>
    Private Sub RegCheck()

        Dim value As String
        Dim wkDay, wkMonth As Integer
        Dim myDate As Date
        Dim wkYear As Integer
        Dim strDate As String
        Dim wkDate As DateTime


        OverDue = False
        RegMode = False
        RegName = ""
        ' Reset so a missing registry value leaves mode 0; otherwise the stored mode is kept
        ' unless the trial check below sets 3.
        ModeStatus = 0

        value = RegAccess.GetReg("Software\MailgaMail", "ModeStatus")
        If value <> "" Then
            ModeStatus = Integer.Parse(value)
        Else
            'レジストリに書き込み
            RegAccess.SetReg("Software\MailgaMail", "ModeStatus", ModeStatus.ToString)
        End If

        value = RegAccess.GetReg("Software\MailgaMail", "XPOS")
        If value <> "" Then
            XPOS = Integer.Parse(value)
        Else
            wkDate = Now()
            ' On first run XPOS is built from the current year and saved; the line below inverts
            ' the formula.
            XPOS = wkDate.Year * 3 + 1357
            'レジストリに書き込み
            RegAccess.SetReg("Software\MailgaMail", "XPOS", XPOS.ToString)
        End If
        ' Inverse of the formula above; CInt rounds, so an untouched value gives back the exact
        ' year.
        IYear = CInt((XPOS - 1357) / 3)

        value = RegAccess.GetReg("Software\MailgaMail", "YPOS")
        If value <> "" Then
            YPOS = Integer.Parse(value)
        Else
            wkDate = Now()
            ' YPOS is built from the month and XPOS. Example: month 5 adds 685, and (YPOS - XPOS)
            ' / 137 gives 5 again.
            YPOS = wkDate.Month * 137 + XPOS
            'レジストリに書き込み
            RegAccess.SetReg("Software\MailgaMail", "YPOS", YPOS.ToString)
        End If
        IMonth = CInt((YPOS - XPOS) / 137)

        value = RegAccess.GetReg("Software\MailgaMail", "SHeight")
        If value <> "" Then
            SHeight = Integer.Parse(value)
        Else
            wkDate = Now()
            SHeight = wkDate.Day * 89 + XPOS
            'レジストリに書き込み
            RegAccess.SetReg("Software\MailgaMail", "SHeight", SHeight.ToString)
        End If
        ' The day is recovered in the same way from SHeight, with the factor 89.
        IDay = CInt((SHeight - XPOS) / 89)

        value = RegAccess.GetReg("Software\MailgaMail", "SWidth")
        If value <> "" Then
            SWidth = Integer.Parse(value)
            ' PwdChk needs IDay, IMonth and XPOS, which must already be set above. A failing value
            ' is removed from the registry, and a passing one loads the user name and sets
            ' RegMode.
            If PwdChk(SWidth) = False Then
                SWidth = 0
                RegAccess.DeleteReg("Software\MailgaMail", "SWidth")
            Else
                RegName = RegAccess.GetReg("Software\MailgaMail", "UID")
                RegMode = True
            End If
        Else
            '製品版キーが未登録の場合の処理
            SWidth = 0

        End If

        ' The trial check runs only without a valid SWidth; a valid one skips it.
        If SWidth = 0 Then
            '試用期間が切れているかチェック
            wkYear = CInt((XPOS - 1357) / 3)
            wkMonth = CInt((YPOS - XPOS) / 137)
            wkDay = CInt((SHeight - XPOS) / 89)
            strDate = wkYear.ToString & "/" & wkMonth.ToString & "/" & wkDay.ToString
            ' The recovered year, month and day are joined as "y/m/d" and parsed back into a date.
            myDate = DateTime.Parse(strDate)

            wkDate = myDate.AddDays(30)
            ' The trial holds while the start date plus 30 days is still after today. Example:
            ' starting on day 1 of a 31-day month, it becomes overdue on day 31.
            If wkDate.Date > Now.Date Then
                OverDue = False
            Else
                OverDue = True
            End If
            If OverDue = True Then
                ModeStatus = 3
            End If

        End If

    End Sub

    ''' <summary>
    ''' Accepts SWidth when it equals any of four values built from PWDSeed(0..3). For a
    ''' non-negative a, a - a \ XPOS * XPOS is a Mod XPOS, so each value is (PWDSeed(i) + IDay) *
    ''' IMonth Mod XPOS, plus 1. It relies on IDay, IMonth and XPOS from RegCheck.
    ''' </summary>
    Private Function PwdChk(ByVal SWidth As Integer) As Boolean
        Dim i As Integer
        Dim w As Integer

        PwdChk = False

        For i = 0 To 3
            w = ((PWDSeed(i) + IDay) * IMonth - (PWDSeed(i) + IDay) * IMonth \ XPOS * XPOS) + 1
            If SWidth = w Then
                PwdChk = True
                Exit For
            End If
        Next

    End Function
    ''' <summary>
    ''' Clears read-only flags through the whole tree first, because DirectoryInfo.Delete(True)
    ''' fails on read-only entries. The folder must exist, since both the flag pass and Delete throw
    ''' otherwise.
    ''' </summary>
    Private Sub DeleteDirectory(ByVal dir As String)

        Dim di As System.IO.DirectoryInfo = _
        New System.IO.DirectoryInfo(dir)

        '読み取り専用属性があればなくす
        RemoveReadonlyAttribute(di)
        '削除する
        di.Delete(True)
    End Sub

    Private Sub RemoveReadonlyAttribute(ByVal dirInfo As System.IO.DirectoryInfo)
        '基のディレクトリが読み取り専用なら、読み取り専用を解除する
        If (dirInfo.Attributes And _
            IO.FileAttributes.ReadOnly) = _
            IO.FileAttributes.ReadOnly Then
            ' Setting Normal clears every other attribute as well, not just ReadOnly.
            dirInfo.Attributes = IO.FileAttributes.Normal
        End If
        'ディレクトリ内のすべてのファイルの読み取り専用属性を解除する
        Dim fi As IO.FileInfo
        For Each fi In dirInfo.GetFiles()
            If (fi.Attributes And _
            IO.FileAttributes.ReadOnly) = _
            IO.FileAttributes.ReadOnly Then
                fi.Attributes = IO.FileAttributes.Normal
            End If
        Next
        'サブディレクトリも同じように処理する
        Dim di As IO.DirectoryInfo
        ' Recursion goes through every subfolder, so Delete(True) meets no read-only entry
        ' anywhere in the tree.
        For Each di In dirInfo.GetDirectories()
            RemoveReadonlyAttribute(di)
        Next
    End Sub
    ''' <summary>
    ''' Adds every folder below folderName to subFolders depth-first, each parent before its own
    ''' subfolders.
    ''' </summary>
    Private Sub GetSubfolders(ByVal folderName As String, ByRef subFolders As _
        System.Collections.ArrayList)
        'フォルダ内のすべてのサブフォルダを検索
        '見つかったサブフォルダを返す

        'サブフォルダを探す
        Dim strSubfolder As String
        For Each strSubfolder In Directory.GetDirectories(folderName)
            'サブフォルダが見つかった時の処理
            subFolders.Add(strSubfolder)
            'このサブフォルダ内を探す
            GetSubfolders(strSubfolder, subFolders)
        Next

    End Sub

    ''' <summary>
    ''' Adds the files matching searchPattern in folder, then recurses into each subfolder, so a
    ''' folder's own files come before those of its subfolders.
    ''' </summary>
    Private Sub GetAllFiles(ByVal folder As String, _
        ByVal searchPattern As String, ByRef files As _
        ArrayList)
        'フォルダ内のすべてのファイルを検索する
        '見つかったファイルを返す
        Dim strSubfolder As String

        'フォルダ内のすべてのファイルを返し、追加する
        Dim strFiles As String() = _
            Directory.GetFiles(folder, searchPattern)

        files.AddRange(strFiles)

        'サブフォルダ内も探す
        For Each strSubfolder In _
            Directory.GetDirectories(folder)

            GetAllFiles(strSubfolder, searchPattern, files)
        Next strSubfolder
    End Sub
    ''' <summary>
    ''' Appends one line to MailgaMail.log beside the executable, using file number 1 and closing it
    ''' again at once. Time parts are not zero-padded; example: 9:05:03 is written as 9時5分3秒.
    ''' WriteLine puts the string in double quotes in the file.
    ''' </summary>
    Sub ErrLog(ByVal Ddd As DateTime, ByVal Msg As String)

        FileOpen(1, APPath & "\MailgaMail.log", OpenMode.Append)

        WriteLine(1, Ddd.Year.ToString & "年" & Ddd.Month.ToString & "月" & Ddd.Day.ToString & "日 " & Ddd.Hour.ToString & "時" & Ddd.Minute.ToString & "分" & Ddd.Second.ToString & "秒:" & Msg)

        FileClose(1)

    End Sub
End Module
