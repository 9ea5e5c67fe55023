''' <summary>
''' Main settings window: it shows the watched (receive) addresses and notification (send) addresses
''' from the 1-based DataArea arrays in two checked list boxes, and writes their checked state back
''' to the database. It also drives the start/stop state of the separate monitoring process.
''' DataArea.ModeStatus is the shared state: the start button writes it to the registry, every timer
''' tick reads it back, and StatusSet turns it into the status label and the enabled state of the
''' editing controls. Array element i is shown at list index i-1, and ChkUpdate must run before
''' anything that reads or replaces the arrays, so unsaved checkbox changes reach the database
''' first. Menu items build and print or preview a text report, send a test mail, clear error data
''' and reinitialize all stored data.
''' </summary>
Public Class frmMailgaMail

    ''' <summary>
    ''' These are WinHelp command codes; of them only HELP_FINDER is passed, by the help menu
    ''' handler.
    ''' </summary>
    Public Const HELP_QUIT As Short = 2
    Public Const HELP_INDEX As Short = 3
    Public Const HELP_HELPONHELP As Short = 4
    Public Const HELP_CONTEXTPOPUP As Integer = 8
    Public Const HELP_KEY As Short = 257
    Public Const HELP_COMMAND As Integer = 258
    Public Const HELP_FINDER As Short = 11
    Public Const HELP_CONTENTS As Integer = 3

    ''' <summary>
    ''' Declares the ANSI WinHelp entry point of user32 with dwData typed as a string, which lets
    ''' the help handler pass an empty string as the data argument.
    ''' </summary>
    Public Declare Ansi Function WinHelpByStr Lib "user32" Alias "WinHelpA" (ByVal hwnd As Integer, ByVal lpHelpFile As String, ByVal wCommand As Integer, ByVal dwData As String) As Integer

    Private Sub ButtonClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonClose.Click

        Me.Close()

    End Sub

    ''' <summary>
    ''' Closing writes any checkbox toggles that no other button has saved yet, so they are not lost
    ''' when the window goes away.
    ''' </summary>
    Private Sub frmMailgaMail_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        'CheckedListBox状態更新
        ChkUpdate()

    End Sub

    ''' <summary>
    ''' When DataArea.OverDue is set only the start button is disabled, so monitoring cannot be
    ''' started here while the lists stay editable.
    ''' </summary>
    Private Sub frmMailgaMail_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If DataArea.OverDue Then
            ButtonStart.Enabled = False
        End If

        'CLB初期化
        CLBInit()

        'Status設定
        Select Case DataArea.ModeStatus
            ' Case 0 (stopped) shows "開始" and unlocks editing; 1 and 2 show "停止" and lock it; 3
            ' shows "開始" but keeps editing locked while the stop is still pending.
            Case 0
                ButtonStart.Text = "開始"
                EditMode(False)
            Case 1
                ButtonStart.Text = "停止"
                EditMode(True)
            Case 2
                ButtonStart.Text = "停止"
                EditMode(True)
            Case 3
                ButtonStart.Text = "開始"
                EditMode(True)
        End Select
        'Status表示
        StatusSet()
        'Timer起動
        Timer1.Enabled = True
        '選択状態クリア
        DataArea.CLBSSelect = -1
        ' Both stored selections start at -1, which the delete and edit handlers treat as nothing
        ' selected.
        DataArea.CLBRSelect = -1

    End Sub

    ''' <summary>
    ''' Rebuilds both list boxes from the DataArea arrays in array order, which is the order
    ''' ChkUpdate and the delete handlers rely on. An address flagged SenderAddr gets "(通知元)"
    ''' appended to its display text only; the array keeps the bare address. With a count of zero
    ''' the box is left empty.
    ''' </summary>
    Private Sub CLBInit()

        Dim i As Integer
        Dim str As String

        'CLB初期化(受信)
        CLBReceive.Items.Clear()
        If DataArea.ReceiveCnt > 0 Then
            For i = 1 To DataArea.ReceiveCnt
                str = DataArea.ReceiveAddr(i).MAddr
                If DataArea.ReceiveAddr(i).SenderAddr = True Then
                    str = str & "(通知元)"
                End If
                CLBReceive.Items.Add(str, _
                                     DataArea.ReceiveAddr(i).ReceiveStatus)
            Next
        End If
        'CLB初期化(送信）
        CLBSend.Items.Clear()
        If DataArea.SendCnt > 0 Then
            For i = 1 To DataArea.SendCnt
                CLBSend.Items.Add(DataArea.SendAddr(i).MAddr, _
                                  DataArea.SendAddr(i).SendStatus)
            Next
        End If

    End Sub

    ''' <summary>
    ''' Sw True locks both list boxes and all six add, edit and delete buttons, and False unlocks
    ''' them; ButtonStart is never changed here.
    ''' </summary>
    Private Sub EditMode(ByVal Sw As Boolean)
        CLBReceive.Enabled = Not (Sw)
        CLBSend.Enabled = Not (Sw)
        ButtonRAdd.Enabled = Not (Sw)
        ButtonREdit.Enabled = Not (Sw)
        ButtonRDel.Enabled = Not (Sw)
        ButtonSAdd.Enabled = Not (Sw)
        ButtonSDel.Enabled = Not (Sw)
        ButtonSEdit.Enabled = Not (Sw)
    End Sub

    ''' <summary>
    ''' ReceiveAddrSet is cleared before frmReceive is shown, so the list is rebuilt only when the
    ''' dialog reports that it changed the array; otherwise the list and its checks stay as they
    ''' are.
    ''' </summary>
    Private Sub ButtonRAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonRAdd.Click
        Dim i As Integer
        Dim str As String

        DataArea.ReceiveAddrSet = False
        frmReceive.ShowDialog()
        frmReceive.Close()

        If DataArea.ReceiveAddrSet Then
            With CLBReceive
                'CLB初期化
                .Items.Clear()
                For i = 1 To DataArea.ReceiveCnt
                    str = DataArea.ReceiveAddr(i).MAddr
                    If DataArea.ReceiveAddr(i).SenderAddr = True Then
                        str = str & "(通知元)"
                    End If
                    .Items.Add(str, _
                               DataArea.ReceiveAddr(i).ReceiveStatus)
                Next
            End With
        End If

    End Sub

    ''' <summary>
    ''' CLBRSelect is a 0-based list index, while the loop walks the 1-based array, compacting it in
    ''' place: each kept entry is copied down to slot j. For the selected entry, its WatchTable row
    ''' is deleted by address and its list item is removed. Example: with three entries and index 1
    ''' selected, entry 1 stays in slot 1, entry 2 is deleted, entry 3 moves to slot 2, and
    ''' ReceiveCnt becomes 2.
    ''' </summary>
    Private Sub ButtonRDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonRDel.Click
        Dim i As Integer, j As Integer

        ' A negative index means nothing is selected, so the handler returns without asking.
        If DataArea.CLBRSelect < 0 Or DataArea.CLBRSelect > DataArea.ReceiveCnt Then
            Exit Sub
        End If

        If MsgBox(DataArea.Msg12, MsgBoxStyle.YesNo, DataArea.Title) = MsgBoxResult.Yes Then

            j = 0
            ' A failing open, delete or close ends the whole application through End. The WHERE
            ' clause doubles every single quote in the address, so the address stays inside the
            ' SQL string literal.
            For i = 1 To DataArea.ReceiveCnt
                If (i - 1) <> DataArea.CLBRSelect Then
                    j = j + 1
                    DataArea.ReceiveAddr(j) = DataArea.ReceiveAddr(i)
                Else
                    'DB
                    'DB open
                    If Not DBFunctionMailgaMail.DBOpen(DBFunctionMailgaMail.cn1, DataArea.DBPath, "31") Then End
                    'データ削除
                    If Not DBFunctionMailgaMail.RecordDelete(DBFunctionMailgaMail.cn1, _
                                                             DBFunctionMailgaMail.cmd1, _
                                                             DBFunctionMailgaMail.dr1, _
                                                             DataArea.DBPath, _
                                                             "WatchTable", _
                                                             "MAddr = '" & Replace(DataArea.ReceiveAddr(i).MAddr, "'", "''") & "'", _
                                                             "32") Then End
                    'DB close
                    If Not DBFunctionMailgaMail.DBClose(DBFunctionMailgaMail.cn1, "33") Then End
                    '内部
                    CLBReceive.Items.RemoveAt(DataArea.CLBRSelect)
                End If
            Next
            ' j is the number of entries kept. ReDim Preserve shrinks the array to that upper
            ' bound and keeps slots 1 to j, with slot 0 still unused.
            DataArea.ReceiveCnt = j
            ReDim Preserve DataArea.ReceiveAddr(DataArea.ReceiveCnt)
        End If
        ' The selection is reset whether or not the user confirmed, so another delete needs a new
        ' selection.
        DataArea.CLBRSelect = -1
    End Sub

    ''' <summary>
    ''' Same flow as ButtonRAdd_Click for frmSend and SendAddr, without the "(通知元)" suffix, since
    ''' send entries carry no sender flag.
    ''' </summary>
    Private Sub ButtonSAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonSAdd.Click
        Dim i As Integer
        Dim str As String

        DataArea.SendAddrSet = False
        frmSend.ShowDialog()
        frmSend.Close()

        If DataArea.SendAddrSet Then
            With CLBSend
                'CLB初期化
                .Items.Clear()
                For i = 1 To DataArea.SendCnt
                    str = DataArea.SendAddr(i).MAddr
                    .Items.Add(str, DataArea.SendAddr(i).SendStatus)
                Next
            End With
        End If

    End Sub

    ''' <summary>
    ''' Same compaction and deletion as ButtonRDel_Click, applied to SendAddr and NoticeTable, with
    ''' its own error codes.
    ''' </summary>
    Private Sub ButtonSDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonSDel.Click
        Dim i As Integer, j As Integer

        If DataArea.CLBSSelect < 0 Or DataArea.CLBSSelect > DataArea.SendCnt Then
            Exit Sub
        End If

        If MsgBox(DataArea.Msg12, MsgBoxStyle.YesNo, DataArea.Title) = MsgBoxResult.Yes Then
            j = 0
            For i = 1 To DataArea.SendCnt
                If (i - 1) <> DataArea.CLBSSelect Then
                    j = j + 1
                    DataArea.SendAddr(j) = DataArea.SendAddr(i)
                Else
                    'DB
                    'DB open
                    If Not DBFunctionMailgaMail.DBOpen(DBFunctionMailgaMail.cn1, DataArea.DBPath, "41") Then End
                    'データ削除
                    If Not DBFunctionMailgaMail.RecordDelete(DBFunctionMailgaMail.cn1, _
                                                             DBFunctionMailgaMail.cmd1, _
                                                             DBFunctionMailgaMail.dr1, _
                                                             DataArea.DBPath, _
                                                             "NoticeTable", _
                                                             "MAddr = '" & Replace(DataArea.SendAddr(i).MAddr, "'", "''") & "'", _
                                                             "42") Then End
                    'DB close
                    If Not DBFunctionMailgaMail.DBClose(DBFunctionMailgaMail.cn1, "43") Then End
                    '内部
                    CLBSend.Items.RemoveAt(DataArea.CLBSSelect)
                End If
            Next
            DataArea.SendCnt = j
            ReDim Preserve DataArea.SendAddr(DataArea.SendCnt)
        End If
        DataArea.CLBSSelect = -1

    End Sub

    ''' <summary>
    ''' Moves the shared ModeStatus flag through its cycle: 0 stopped, 1 start requested, 2
    ''' monitoring, 3 stop requested. Each branch writes the new value to the registry before
    ''' calling ProcessFork, so the stored value is already the new one when the monitor MailgaMailY is started.
    ''' </summary>
    Private Sub ButtonStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonStart.Click
        Dim i As Integer
        Dim rtn As Boolean

        ' Pending checkbox changes are saved first, so the database holds the current checked
        ' states before the monitor process is launched.
        ChkUpdate()

        Select Case DataArea.ModeStatus
            Case 0
                'オフライン
                rtn = False
                ' Starting is refused unless at least one watched address is flagged SenderAddr;
                ' the search stops at the first match.
                If DataArea.ReceiveCnt > 0 Then
                    For i = 1 To DataArea.ReceiveCnt
                        If DataArea.ReceiveAddr(i).SenderAddr = True Then
                            rtn = True
                            Exit For
                        End If
                    Next
                End If
                If Not rtn Then
                    MsgBox(DataArea.Msg14, MsgBoxStyle.OkOnly, DataArea.Title)
                    Exit Sub
                End If

                DataArea.ModeStatus = 1
                '(Reg)
                Call RegAccess.SetReg(DataArea.RegKey, "ModeStatus", DataArea.ModeStatus.ToString)
                '(Proc)
                MailgaMail.ProcessFork(True, System.IO.Path.Combine(My.Application.Info.DirectoryPath, "MailgaMailY.exe"), "MailgaMailY.exe")
                ButtonStart.Text = "停止"
                ' Editing stays locked in every branch. Only StatusSet unlocks it, once a timer
                ' tick reads 0 back from the registry.
                EditMode(True)
            ' Pressing while a start is still pending turns it into a stop request (3) without
            ' waiting for the monitor to reach 2.
            Case 1
                '監視開始要求中
                ButtonStart.Text = "開始"
                DataArea.ModeStatus = 3 '監視停止要求中
                '(Reg)
                Call RegAccess.SetReg(DataArea.RegKey, "ModeStatus", DataArea.ModeStatus.ToString)
                '(Proc)
                MailgaMail.ProcessFork(True, System.IO.Path.Combine(My.Application.Info.DirectoryPath, "MailgaMailY.exe"), "MailgaMailY.exe")
                EditMode(True)
            Case 2
                '監視中
                DataArea.ModeStatus = 3 '監視停止要求中
                '(Reg)
                Call RegAccess.SetReg(DataArea.RegKey, "ModeStatus", DataArea.ModeStatus.ToString)
                '(Proc)
                MailgaMail.ProcessFork(True, System.IO.Path.Combine(My.Application.Info.DirectoryPath, "MailgaMailY.exe"), "MailgaMailY.exe")
                ButtonStart.Text = "開始"
                EditMode(True)
            ' Pressing during a pending stop requests a start again (1), relaunching the monitor
            ' with the new registry value.
            Case 3
                '監視停止要求中
                DataArea.ModeStatus = 1
                '(Reg)
                Call RegAccess.SetReg(DataArea.RegKey, "ModeStatus", DataArea.ModeStatus.ToString)
                '(Proc)
                MailgaMail.ProcessFork(True, System.IO.Path.Combine(My.Application.Info.DirectoryPath, "MailgaMailY.exe"), "MailgaMailY.exe")
                ButtonStart.Text = "停止"
                EditMode(True)
        End Select

    End Sub

    ''' <summary>
    ''' Closing through the menu also raises FormClosed, so ChkUpdate runs here too.
    ''' </summary>
    Private Sub 終了XToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles 終了XToolStripMenuItem.Click

        '終了
        Me.Close()

    End Sub

    Private Sub バージョン情報AToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles バージョン情報AToolStripMenuItem.Click

        'バージョン情報
        frmAbout.ShowDialog()
        frmAbout.Close()

    End Sub

    ''' <summary>
    ''' Polls the registry so the label follows state changes made by the monitor process.
    ''' ModeStatus is reset to 0 first, so a missing value is both used as 0 and written back as 0.
    ''' Integer.Parse throws on a stored value that is not a whole number.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick

        Dim str As String

        DataArea.ModeStatus = 0
        '(Reg)
        str = RegAccess.GetReg(DataArea.RegKey, "ModeStatus")
        If str <> "" Then
            DataArea.ModeStatus = Integer.Parse(str)
        Else
            Call RegAccess.SetReg(DataArea.RegKey, "ModeStatus", DataArea.ModeStatus.ToString)
        End If

        '状態
        StatusSet()

    End Sub

    ''' <summary>
    ''' Only state 0 unlocks editing. A value outside 0 to 3 changes neither the label nor the
    ''' controls.
    ''' </summary>
    Private Sub StatusSet()

        Select Case DataArea.ModeStatus
            Case 0
                '停止中
                lblStatus.Text = "監視状態：停止中"
                EditMode(False)
            Case 1
                '監視開始要求中
                lblStatus.Text = "監視状態：監視開始要求中"
                EditMode(True)
            Case 2
                '監視中
                lblStatus.Text = "監視状態：監視中"
                EditMode(True)
            Case 3
                '監視停止要求中
                lblStatus.Text = "監視状態：停止要求中"
                EditMode(True)
        End Select

    End Sub

    ''' <summary>
    ''' Selecting in one box clears the other box's stored index, so delete and edit act on at most
    ''' one list at a time.
    ''' </summary>
    Private Sub CLBReceive_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CLBReceive.SelectedIndexChanged
        DataArea.CLBRSelect = CLBReceive.SelectedIndex
        DataArea.CLBSSelect = -1
    End Sub

    Private Sub CLBSend_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CLBSend.SelectedIndexChanged
        DataArea.CLBSSelect = CLBSend.SelectedIndex
        DataArea.CLBRSelect = -1
    End Sub

    ''' <summary>
    ''' The index check returns early when nothing is selected. ChkUpdate then saves the current
    ''' checks before frmReceiveEdit is shown, and DataArea.CLBRSelect remains set while the dialog
    ''' is open. The list is rebuilt only when the dialog sets ReceiveAddrSet.
    ''' </summary>
    Private Sub ButtonREdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonREdit.Click
        Dim i As Integer
        Dim str As String

        If DataArea.CLBRSelect < 0 Or DataArea.CLBRSelect > DataArea.ReceiveCnt Then Exit Sub
        'ステータス更新
        ChkUpdate()

        DataArea.ReceiveAddrSet = False
        frmReceiveEdit.ShowDialog()
        frmReceiveEdit.Close()

        If DataArea.ReceiveAddrSet Then
            With CLBReceive
                'CLB初期化
                .Items.Clear()
                For i = 1 To DataArea.ReceiveCnt
                    str = DataArea.ReceiveAddr(i).MAddr
                    If DataArea.ReceiveAddr(i).SenderAddr = True Then
                        str = str & "(通知元)"
                    End If
                    .Items.Add(str, _
                               DataArea.ReceiveAddr(i).ReceiveStatus)
                Next
            End With
        End If

    End Sub

    ''' <summary>
    ''' Same flow as ButtonREdit_Click for the send list, using frmSendEdit, SendAddrSet and
    ''' CLBSSelect.
    ''' </summary>
    Private Sub ButtonSEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonSEdit.Click
        Dim i As Integer
        Dim str As String

        If DataArea.CLBSSelect < 0 Or DataArea.CLBSSelect > DataArea.SendCnt Then Exit Sub
        'ステータス更新
        ChkUpdate()

        DataArea.SendAddrSet = False
        frmSendEdit.ShowDialog()
        frmSendEdit.Close()

        If DataArea.SendAddrSet Then
            With CLBSend
                'CLB初期化
                .Items.Clear()
                For i = 1 To DataArea.SendCnt
                    str = DataArea.SendAddr(i).MAddr
                    .Items.Add(str, _
                               DataArea.SendAddr(i).SendStatus)
                Next
            End With
        End If
    End Sub

    ''' <summary>
    ''' The dialog starts from PrintDocument1's default settings, and those are replaced only when
    ''' the user chooses OK.
    ''' </summary>
    Private Sub プリンタの設定RToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles プリンタの設定RToolStripMenuItem.Click

        With PageSetupDialog1
            .Document = PrintDocument1
            .PageSettings = PrintDocument1.DefaultPageSettings()
        End With

        If PageSetupDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            PrintDocument1.DefaultPageSettings = PageSetupDialog1.PageSettings
        End If

    End Sub

    ''' <summary>
    ''' PrintEdit rebuilds DataArea.PrintData first, because pdoc_PrintPage draws only that string.
    ''' </summary>
    Private Sub プレビューVToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles プレビューVToolStripMenuItem.Click

        PrintEdit()

        Try
            ' Mono's preview leaves its own controller on the document, so a later 印刷 would draw
            ' into a preview again; the document's controller is put back after it, as Windows does.
            Dim Controller As Printing.PrintController = PrintDocument1.PrintController
            PrintPreviewDialog1.Document = PrintDocument1
            PrintPreviewDialog1.ShowDialog()
            PrintDocument1.PrintController = Controller
        Catch ex As Exception
            MsgBox("(M050) プレビュー画面を表示しようとしたときにエラーが発生しました。 " & vbNewLine & "プリンタが接続されているか確認してください。", MsgBoxStyle.OkOnly, DataArea.Title)
        End Try

    End Sub

    ''' <summary>
    ''' Builds the whole report as one string in DataArea.PrintData. It lists each watched address
    ''' with server, account and interval, plus notification details only for entries flagged
    ''' SenderAddr. Next come the notification targets with their Kind, then the log file lines if
    ''' the file exists. An empty section is left out entirely. Because the log section is last,
    ''' returning early when the file is missing leaves the rest intact.
    ''' </summary>
    Private Sub PrintEdit()
        Dim i As Integer

        DataArea.PrintData = ""

        'タイトル
        If DataArea.ReceiveCnt > 0 Then
            DataArea.PrintData = "監視元アドレス" & vbNewLine
            For i = 1 To DataArea.ReceiveCnt
                DataArea.PrintData = DataArea.PrintData & _
                           "--------------------" & vbNewLine
                With DataArea.ReceiveAddr(i)
                    DataArea.PrintData = DataArea.PrintData & _
                                         "監視元アドレス：" & .MAddr & vbNewLine
                    DataArea.PrintData = DataArea.PrintData & _
                                         "POPサーバー：" & .POP & vbNewLine
                    DataArea.PrintData = DataArea.PrintData & _
                                         "Acct:" & .Acct & vbNewLine
                    ' "###0" prints the interval as a whole number with no thousands separator, so
                    ' 15 becomes "15" and 1500 becomes "1500".
                    DataArea.PrintData = DataArea.PrintData & _
                                         "監視間隔(分）" & Format(.Intvl, "###0") & vbNewLine
                    If .SenderAddr = True Then
                        DataArea.PrintData = DataArea.PrintData & _
                                            "通知元に指定" & vbNewLine
                        DataArea.PrintData = DataArea.PrintData & _
                                            "SMTPサーバー：" & .SMTP & vbNewLine
                        ' SendMethod True is printed as the "Re:" method. False prints the 暗号文
                        ' method followed by the SendSentence text.
                        If .SendMethod = True Then
                            DataArea.PrintData = DataArea.PrintData & _
                                                "本文指定方法 = Re:" & vbNewLine
                        Else
                            DataArea.PrintData = DataArea.PrintData & _
                                                "本文指定方法 = 暗号文" & vbNewLine
                            DataArea.PrintData = DataArea.PrintData & _
                                                "暗号文：" & .SendSentence & vbNewLine
                        End If
                        DataArea.PrintData = DataArea.PrintData & _
                                            "送信者名：" & .SenderName & vbNewLine
                    End If

                    DataArea.PrintData = DataArea.PrintData & vbNewLine

                End With

            Next
        End If

        If DataArea.SendCnt > 0 Then
            DataArea.PrintData = DataArea.PrintData & _
                         "==============================================" & vbNewLine & vbNewLine
            DataArea.PrintData = DataArea.PrintData & _
                         "通知先アドレス" & vbNewLine
            For i = 1 To DataArea.SendCnt
                DataArea.PrintData = DataArea.PrintData & _
                                "--------------------" & vbNewLine
                With DataArea.SendAddr(i)
                    DataArea.PrintData = DataArea.PrintData & _
                                        "通知先アドレス:" & .MAddr & vbNewLine
                    DataArea.PrintData = DataArea.PrintData & _
                                        "通知内容:"
                    ' For a Kind outside 1 to 3 only the "通知内容:" label is written, and the blank
                    ' line appended after the block ends that line.
                    Select Case .Kind
                        Case 1
                            DataArea.PrintData = DataArea.PrintData & _
                                                "タイトルのみ" & vbNewLine
                        Case 2
                            DataArea.PrintData = DataArea.PrintData & _
                                                "本文も送信" & vbNewLine
                        Case 3
                            DataArea.PrintData = DataArea.PrintData & _
                                                "添付も送信" & vbNewLine
                    End Select
                End With
                DataArea.PrintData = DataArea.PrintData & vbNewLine
            Next
        End If

        If Not System.IO.File.Exists(DataArea.APPath & "\MailgaMail.log") Then
            Exit Sub
        End If

        DataArea.PrintData = DataArea.PrintData & _
                             "--- エラーログ ---" & vbNewLine
        Try
            ' File number 1 is read with the Visual Basic file functions, one line at a time. Any
            ' exception is swallowed, and the report keeps the lines read before it.
            FileOpen(1, DataArea.APPath & "\MailgaMail.log", OpenMode.Input)

            'ファイル終端まで１行ずつ読み取り
            Do Until EOF(1)
                DataArea.PrintData = DataArea.PrintData & LineInput(1) & vbNewLine
            Loop

            FileClose(1)
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Prints DataArea.PrintData over as many pages as needed. The Static PrintInd keeps the
    ''' character offset between PrintPage calls of one job. MeasureString reports how many
    ''' characters fit in the page area; those characters are drawn, and the offset moves past them.
    ''' Example: for a 5000-character report where 1800 fit, page 1 sets PrintInd to 1800 and asks
    ''' for another page, and page 2 starts at Mid(..., 1801). After the last page PrintInd returns
    ''' to 0 for the next job.
    ''' </summary>
    Private Sub pdoc_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
        Static PrintInd As Integer
        Dim fnt As New Font("ＭＳ ゴシック", 10.5!)
        Dim chars, lines, linesFilled As Integer
        Dim width, height, marginLeft, marginTop As Integer
        With PrintDocument1.DefaultPageSettings
            ' Paper size and margins are in hundredths of an inch, the same as the default unit of
            ' the printer Graphics, so they serve directly as drawing coordinates.
            height = .PaperSize.Height - .Margins.Top - .Margins.Bottom
            width = .PaperSize.Width - .Margins.Left - .Margins.Right
            marginLeft = .Margins.Left
            marginTop = .Margins.Top
        End With
        ' PaperSize keeps its portrait dimensions, so width and height are swapped for a landscape
        ' page.
        If PrintDocument1.DefaultPageSettings.Landscape Then
            Dim t As Integer
            t = height
            height = width
            width = t
        End If
        lines = CInt(height / fnt.Height) 'プリント可能な行数
        Dim bnd As New RectangleF(marginLeft, marginTop, width, height)
        ' LineLimit keeps a partly visible last line from being drawn or counted, so no text is
        ' clipped between pages.
        Dim sf As New StringFormat(StringFormatFlags.LineLimit)

        e.Graphics.MeasureString( _
            Mid(DataArea.PrintData, PrintInd + 1) _
                                 , fnt, New SizeF(width, height), sf, chars, linesFilled)
        e.Graphics.DrawString( _
           Mid(DataArea.PrintData, PrintInd + 1) _
                             , fnt, Brushes.Black, bnd, sf)

        PrintInd += chars
        If PrintInd < DataArea.PrintData.Length Then
            e.HasMorePages = True
        Else
            e.HasMorePages = False
            PrintInd = 0
        End If
        fnt.Dispose()
        sf.Dispose()
    End Sub

    ''' <summary>
    ''' PrintEdit runs first so the report is current; Print then raises PrintPage once per page
    ''' until HasMorePages is False.
    ''' </summary>
    Private Sub 印刷PToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 印刷PToolStripMenuItem.Click

        PrintEdit()

        PrintDialog1.Document = PrintDocument1
        If PrintDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            PrintDocument1.Print()
        End If

    End Sub

    ''' <summary>
    ''' Opens the help file from the Help folder under the application directory in the HELP_FINDER
    ''' view of WinHelp, passing an empty data string.
    ''' </summary>
    Private Sub メールが参るのヘルプHToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles メールが参るのヘルプHToolStripMenuItem.Click
        Dim lngCnt As Integer

        lngCnt = WinHelpByStr(Me.Handle.ToInt32, My.Application.Info.DirectoryPath & _
                                            "\Help\MailgaMail.HLP", HELP_FINDER, "")

    End Sub

    ''' <summary>
    ''' Allowed only while stopped (ModeStatus 0). The first watched address flagged SenderAddr is
    ''' used as both sender and recipient, together with its own SMTP server, so the test mail
    ''' returns to that mailbox.
    ''' </summary>
    Private Sub 通知テストTToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 通知テストTToolStripMenuItem.Click
        Dim i As Integer
        Dim addrInd As Integer
        Dim rtn As Boolean
        Dim rtn2 As Boolean

        If DataArea.ModeStatus <> 0 Then
            MsgBox(DataArea.Msg15, MsgBoxStyle.OkOnly, DataArea.Title)
            Exit Sub
        End If
        ' With no watched addresses the handler returns silently, without the Msg14 warning.
        If DataArea.ReceiveCnt <= 0 Then Exit Sub

        rtn = False
        For i = 1 To DataArea.ReceiveCnt
            If DataArea.ReceiveAddr(i).SenderAddr = True Then
                rtn = True
                addrInd = i
                Exit For
            End If
        Next
        If Not rtn Then
            MsgBox(DataArea.Msg14, MsgBoxStyle.OkOnly, DataArea.Title)
            Exit Sub
        End If

        If MsgBox("通知元設定テストを行います。" & vbNewLine & "テスト時に通知元を監視対象にしているとテストメッセージの受信を通知先へ送信する場合もあります。" & vbNewLine & "よろしいですか？", _
                  MsgBoxStyle.YesNo, DataArea.Title) = MsgBoxResult.Yes Then
            With DataArea.ReceiveAddr(addrInd)
                Call MailSendingTest(.MAddr, .SMTP, .MAddr, rtn2)
            End With
            ' A failure message is already shown inside MailSendingTest, so only success is
            ' reported here.
            If rtn2 Then
                MsgBox("テストは正常に行われました", MsgBoxStyle.OkOnly, DataArea.Title)
            End If
        End If
    End Sub

    ''' <summary>
    ''' rtn is an output: it is False when any of the three strings is empty or when sending throws,
    ''' and True otherwise. Error messages are shown here rather than by the caller. The body starts
    ''' with the send time, whose fields are not zero-padded, so 5 minutes appears as "5分".
    ''' </summary>
    Private Sub MailSendingTest(ByVal SAddr As String, ByVal SMTP As String, ByVal RAddr As String, ByRef rtn As Boolean)
        Dim msg As System.Web.Mail.MailMessage
        Dim dt As Date
        Dim y, m, d As Integer
        Dim ex As Exception

        If SAddr = "" Or SMTP = "" Or RAddr = "" Then
            MsgBox("送信元メールアドレス、通知先メールアドレス、又はSMTPサーバがセットされていません。", MsgBoxStyle.OkOnly, DataArea.Title)
            rtn = False
            Exit Sub
        End If

        msg = New System.Web.Mail.MailMessage()

        rtn = True
        Try
            'MailMessageにメッセージをセット
            msg.From = "メールが参る！ <" & SAddr & ">" 'SMTPサーバで認証切替のため
            msg.To = RAddr  'MailAddress:RAddr
            msg.Bcc = ""
            msg.Subject = "メール送信テスト(メールが参る！)"
            dt = Now
            y = dt.Year
            m = dt.Month
            d = dt.Day
            msg.Body = y.ToString & "年" & m.ToString & "月" & d.ToString & "日 " & dt.Hour & "時" & dt.Minute & "分" & dt.Second & "秒" & vbNewLine
            msg.Body = msg.Body & "メール送信テスト(メールが参る！)"
            msg.BodyEncoding = System.Text.Encoding.GetEncoding(50220) 'ISO-2022JP
            msg.Priority = System.Web.Mail.MailPriority.High
            ' SmtpMail.SmtpServer is a shared property, so this sets the server for every later
            ' Send in the process.
            System.Web.Mail.SmtpMail.SmtpServer = SMTP 'SmtpServer:SMTP 

            '送信する
            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor 'カーソルを砂時計にする
            ' The wait cursor is restored on both the success and the exception path.
            System.Web.Mail.SmtpMail.Send(msg)
            Me.Cursor = System.Windows.Forms.Cursors.Default 'カーソルを元に戻す
        Catch ex
            Me.Cursor = System.Windows.Forms.Cursors.Default
            MsgBox("メール送信テストエラーです。", MsgBoxStyle.OkOnly, DataArea.Title)
            rtn = False
        End Try

    End Sub

    ''' <summary>
    ''' Allowed only while stopped. The err folder under the startup path is deleted and recreated
    ''' empty, and the log under DataArea.APPath is deleted if it exists.
    ''' </summary>
    Private Sub エラークリアLToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles エラークリアLToolStripMenuItem.Click
        If DataArea.ModeStatus <> 0 Then
            MsgBox(DataArea.Msg15, MsgBoxStyle.OkOnly, DataArea.Title)
            Exit Sub
        End If

        'フォルダ削除
        DeleteDirectory(Application.StartupPath & "\MailQueue\err")
        'エラーフォルダ作成
        System.IO.Directory.CreateDirectory(Application.StartupPath & "\MailQueue\err")
        'ログファイル削除
        If System.IO.File.Exists(DataArea.APPath & "\MailgaMail.log") Then
            System.IO.File.Delete(DataArea.APPath & "\MailgaMail.log")
        End If
    End Sub

    ''' <summary>
    ''' Compares each list box check with the matching array status and writes only the changed ones
    ''' to the table, matching rows by address. List item i-1 is paired with array entry i, so the
    ''' list and the array must have the same order and count. The database is opened once per
    ''' table, and only when that list has items. Any failing database call ends the application.
    ''' </summary>
    Private Sub ChkUpdate()
        Dim rtn As Boolean
        Dim cnt As Integer
        Dim i As Integer
        Dim strSetValue As String

        '受信テーブル
        cnt = CLBReceive.Items.Count
        If cnt > 0 Then
            If Not DBFunctionMailgaMail.DBOpen(DBFunctionMailgaMail.cn1, DataArea.DBPath, "160") Then End
            For i = 1 To cnt
                ' Example: if item 0 is checked but ReceiveAddr(1).ReceiveStatus is False, the
                ' flag becomes True and "ReceiveStatus = TRUE" is written to that address's row.
                rtn = CLBReceive.GetItemChecked(i - 1)
                If DataArea.ReceiveAddr(i).ReceiveStatus <> rtn Then
                    DataArea.ReceiveAddr(i).ReceiveStatus = rtn
                    If DataArea.ReceiveAddr(i).ReceiveStatus Then
                        strSetValue = "ReceiveStatus = TRUE"
                    Else
                        strSetValue = "ReceiveStatus = FALSE"
                    End If
                    If Not DBFunctionMailgaMail.RecordUpdate(DBFunctionMailgaMail.cn1, _
                                                             DBFunctionMailgaMail.cmd1, _
                                                             DBFunctionMailgaMail.dr1, _
                                                             DataArea.DBPath, _
                                                             "WatchTable", _
                                                             "MAddr = '" & Replace(DataArea.ReceiveAddr(i).MAddr, "'", "''") & "'", _
                                                             strSetValue, _
                                                             "", _
                                                             "161") Then End
                End If
            Next
            If Not DBFunctionMailgaMail.DBClose(DBFunctionMailgaMail.cn1, "162") Then End
        End If

        '送信テーブル
        cnt = CLBSend.Items.Count
        If cnt > 0 Then
            If Not DBFunctionMailgaMail.DBOpen(DBFunctionMailgaMail.cn1, DataArea.DBPath, "170") Then End
            For i = 1 To cnt
                rtn = CLBSend.GetItemChecked(i - 1)
                If DataArea.SendAddr(i).SendStatus <> rtn Then
                    DataArea.SendAddr(i).SendStatus = rtn
                    If DataArea.SendAddr(i).SendStatus Then
                        strSetValue = "SendStatus = TRUE"
                    Else
                        strSetValue = "SendStatus = FALSE"
                    End If
                    If Not DBFunctionMailgaMail.RecordUpdate(DBFunctionMailgaMail.cn1, _
                                                             DBFunctionMailgaMail.cmd1, _
                                                             DBFunctionMailgaMail.dr1, _
                                                             DataArea.DBPath, _
                                                             "NoticeTable", _
                                                             "MAddr = '" & Replace(DataArea.SendAddr(i).MAddr, "'", "''") & "'", _
                                                             strSetValue, _
                                                             "", _
                                                             "171") Then End
                End If
            Next
            If Not DBFunctionMailgaMail.DBClose(DBFunctionMailgaMail.cn1, "172") Then End
        End If

    End Sub

    ''' <summary>
    ''' Allowed only while stopped and after confirmation. AttachFolder and MailQueue are deleted
    ''' and recreated, with a new empty err folder under MailQueue, and the log is deleted.
    ''' TableInit is then run on five tables, and the database is closed and compacted. Finally the
    ''' arrays are reloaded from the tables and the lists are rebuilt, so the window shows what is
    ''' now stored.
    ''' </summary>
    Private Sub 初期化IToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 初期化IToolStripMenuItem.Click
        If DataArea.ModeStatus <> 0 Then
            MsgBox(DataArea.Msg15, MsgBoxStyle.OkOnly, DataArea.Title)
            Exit Sub
        End If

        If MsgBox("MailgaMailに設定、或いは蓄えられた情報は完全に初期化されます。よろしいですか？", _
               MsgBoxStyle.YesNo, DataArea.Title) = MsgBoxResult.Yes Then
            'フォルダ削除(AttachFolder)
            If System.IO.Directory.Exists(DataArea.APPath & "\AttachFolder") Then
                DeleteDirectory(DataArea.APPath & "\AttachFolder")
            End If
            'フォルダ作成(AttachFolder)
            System.IO.Directory.CreateDirectory(DataArea.APPath & "\AttachFolder")

            'フォルダ削除(MailQueue)
            If System.IO.Directory.Exists(DataArea.APPath & "\MailQueue") Then
                DeleteDirectory(DataArea.APPath & "\MailQueue")
            End If
            'エラーフォルダ作成
            System.IO.Directory.CreateDirectory(DataArea.APPath & "\MailQueue")
            System.IO.Directory.CreateDirectory(DataArea.APPath & "\MailQueue\err")

            'ログファイル削除
            If System.IO.File.Exists(DataArea.APPath & "\MailgaMail.log") Then
                System.IO.File.Delete(DataArea.APPath & "\MailgaMail.log")
            End If

            'データベースの初期化
            'DB Open
            If Not DBFunctionMailgaMail.DBOpen(DBFunctionMailgaMail.cn1, DataArea.DBPath, "900") Then End
            '各テーブルの初期化
            If Not DBFunctionMailgaMail.TableInit(DBFunctionMailgaMail.cn1, _
                                                 DBFunctionMailgaMail.cmd1, _
                                                 DBFunctionMailgaMail.dr1, _
                                                 DataArea.DBPath, _
                                                 "AttachFile", "901") Then End
            ' Each table step uses its own error code, 901 to 905, and ends the application on
            ' failure, so a later table is reached only if every earlier one succeeded.
            If Not DBFunctionMailgaMail.TableInit(DBFunctionMailgaMail.cn1, _
                                                 DBFunctionMailgaMail.cmd1, _
                                                 DBFunctionMailgaMail.dr1, _
                                                 DataArea.DBPath, _
                                                 "NoticeTable", "902") Then End
            If Not DBFunctionMailgaMail.TableInit(DBFunctionMailgaMail.cn1, _
                                                 DBFunctionMailgaMail.cmd1, _
                                                 DBFunctionMailgaMail.dr1, _
                                                 DataArea.DBPath, _
                                                 "ReceiveTable", "903") Then End
            If Not DBFunctionMailgaMail.TableInit(DBFunctionMailgaMail.cn1, _
                                                 DBFunctionMailgaMail.cmd1, _
                                                 DBFunctionMailgaMail.dr1, _
                                                 DataArea.DBPath, _
                                                 "SendTable", "904") Then End
            If Not DBFunctionMailgaMail.TableInit(DBFunctionMailgaMail.cn1, _
                                                 DBFunctionMailgaMail.cmd1, _
                                                 DBFunctionMailgaMail.dr1, _
                                                 DataArea.DBPath, _
                                                 "WatchTable", "905") Then End
            'DB close
            If Not DBFunctionMailgaMail.DBClose(DBFunctionMailgaMail.cn1, "906") Then End
            'Compact
            DBFunctionMailgaMail.CompactDB("907")

            'DB open
            If Not DBFunctionMailgaMail.DBOpen(DBFunctionMailgaMail.cn1, DataArea.DBPath, "1") Then End
            'WatchTable -> WatchAddr
            Call WatchTableRead()
            'NoticeTable -> SendAddr
            Call NoticeTableRead()
            'DB close
            If Not DBFunctionMailgaMail.DBClose(DBFunctionMailgaMail.cn1, "2") Then End


            'CLB初期化
            CLBInit()

        End If

    End Sub

End Class
