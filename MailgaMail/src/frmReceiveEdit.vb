' Edits one receive-address entry, ReceiveAddr(CLBRSelect + 1). The Load handler copies the
' entry's fields into the controls, and the OK handler validates them, rebuilds the record in
' ReceiveAddrWk, writes it back to the array and updates its WatchTable row. The chkSender
' checkbox switches the notification group on and off. Only one entry may hold SenderAddr, so
' saving with the box checked offers to clear that flag on every other entry, both in memory and
' in the database. Any failed DBOpen, RecordUpdate or DBClose call ends the application with End.
Option Explicit On 

Public Class frmReceiveEdit

    Private Sub frmReceiveEdit_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim lngI As Integer

        ' The entry edited is one past CLBRSelect; e.g. CLBRSelect 2 loads ReceiveAddr(3), and the
        ' OK handler writes back to the same slot.
        lngI = CLBRSelect + 1

        '--- データ表示 ---
        txtMAddr.Text = ReceiveAddr(lngI).MAddr                 'メールアドレス
        txtAcct.Text = ReceiveAddr(lngI).Acct                   'ユーザーアカウント
        txtPWD.Text = ReceiveAddr(lngI).Pwd                     'パスワード
        txtPOP.Text = ReceiveAddr(lngI).POP                     'POPサーバー
        txtIntvl.Text = ReceiveAddr(lngI).Intvl.ToString        '監視間隔
        ' If the box was unchecked, setting Checked to True raises chkSender_CheckedChanged, which
        ' applies the same enabled state and colours; the lines below also set them directly.
        If ReceiveAddr(lngI).SenderAddr = True Then             '受信通知元アドレスかつ本文送信リクエスト受信アドレス
            chkSender.Checked = True
            GroupBox3.Enabled = True
            txtSMTP.BackColor = Color.Cyan
            txtCrypt.BackColor = Color.Cyan
            txtName.BackColor = Color.Cyan
        End If
        txtSMTP.Text = ReceiveAddr(lngI).SMTP                   'SMTPサーバー
        ' Only the False case is applied here, and the OK handler stores RBRe.Checked as
        ' SendMethod, so the radio buttons carry the value both ways.
        If ReceiveAddr(lngI).SendMethod = False Then            '本文送信方法
            RBCrypt.Checked = True
        End If
        txtCrypt.Text = ReceiveAddr(lngI).SendSentence          '本文送信暗号文
        txtName.Text = ReceiveAddr(lngI).SenderName             '会社名、個人名
        If ReceiveAddr(lngI).AttachSend = True Then             '添付ファイル送信
            chkAttach.Checked = True
        End If

        txtAcct.Select()

    End Sub

    Private Sub chkSender_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSender.CheckedChanged

        ' The disabled look is set first and re-enabled only when checked, so every toggle leaves
        ' the group and the three colours matching the checkbox.
        GroupBox3.Enabled = False           '受信通知設定情報グループ
        txtSMTP.BackColor = Color.LightGray
        txtCrypt.BackColor = Color.LightGray
        txtName.BackColor = Color.LightGray

        If chkSender.Checked = True Then
            GroupBox3.Enabled = True
            txtSMTP.BackColor = Color.Cyan
            txtCrypt.BackColor = Color.Cyan
            txtName.BackColor = Color.Cyan
        End If

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub Button2_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        '--- キャンセルボタン ---

        '--- 画面をクローズ ---
        Me.Close()

    End Sub

    Private Sub Button1_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        '--- OKボタン ---

        Dim i As Integer
        Dim strErrMsg As String
        Dim strfld As String                    '代入フィールド名用
        Dim intIntvl As Integer

        ' Each failed check overwrites strErrMsg, so only the message for the last failing field
        ' is shown; e.g. an empty address together with an empty POP server shows Msg7.
        strErrMsg = ""

        '--- エラーチェック ---
        'メールアドレス
        If txtMAddr.Text = "" Then
            strErrMsg = Msg4
        End If

        'アカウント
        If txtAcct.Text = "" Then
            strErrMsg = Msg5
        End If

        'パスワード
        If txtPWD.Text = "" Then
            strErrMsg = Msg6
        End If

        'POPサーバー
        If txtPOP.Text = "" Then
            strErrMsg = Msg7
        End If

        '監視間隔
        If (txtIntvl.Text = "") Or (Not Integer.TryParse(txtIntvl.Text, intIntvl)) Then
            strErrMsg = Msg8
        End If

        If strErrMsg = "" Then
            ' This is reached with an empty message only if TryParse succeeded, so Parse cannot
            ' throw here; a value such as 0 parses but is below 1 and gets Msg8.
            If Integer.Parse(txtIntvl.Text) < 1 Then
                strErrMsg = Msg8
            End If
        End If

        ' A failure in the basic fields stops here, before the notification fields are checked, so
        ' Msg9 or Msg10 appear only once those fields pass.
        If strErrMsg <> "" Then
            MsgBox(strErrMsg, MsgBoxStyle.OkOnly, Title)
            Exit Sub
        End If

        '--- 受信通知設定情報----
        If chkSender.Checked = True Then

            'SMTPサーバー
            If txtSMTP.Text = "" Then
                strErrMsg = Msg9
            End If

            '本文送信暗号文
            If RBCrypt.Checked = True Then
                If txtCrypt.Text = "" Then
                    strErrMsg = Msg10
                End If
            End If

            If strErrMsg <> "" Then
                MsgBox(strErrMsg, MsgBoxStyle.OkOnly, Title)
                Exit Sub
            End If

            ' Only one entry may be the notification sender. Each other entry flagged SenderAddr,
            ' found by comparing address text, prompts Msg11. Yes clears its flag in the array and
            ' in its WatchTable row; No leaves the form open without saving, while flags already
            ' cleared for earlier entries in this loop stay cleared.
            If ReceiveCnt > 0 Then
                For i = 1 To ReceiveCnt
                    '指定中のメールアドレスを除き、送信先としてセットされているものがあれば、解消する
                    If ReceiveAddr(i).SenderAddr = True Then
                        If (chkSender.Checked = True) Then  '受信通知文の設定ボタンに対し、現在チェックがついていることを確認
                            If ReceiveAddr(i).MAddr <> txtMAddr.Text Then
                                If MsgBox(Msg11, _
                                            MsgBoxStyle.YesNo, Title) = MsgBoxResult.Yes Then
                                    ReceiveAddr(i).SenderAddr = False
                                Else
                                    Exit Sub
                                End If
                                'レコード更新
                                '--- DB接続オープン ---
                                If DBOpen(cn1, DBPath, "14") = False Then
                                    End
                                End If

                                strfld = ""

                                ' The row is found by address, and single quotes are doubled so
                                ' the address stays a single SQL string literal.
                                If RecordUpdate(cn1, cmd1, dr1, DBPath, "WatchTable", _
                                            "MAddr = '" & Replace(ReceiveAddr(i).MAddr, "'", "''") & "'", _
                                            "SenderAddr = FALSE", "", "15") = False Then
                                    End
                                End If

                                '--- DB接続クローズ ---
                                If DBClose(cn1, "16") = False Then
                                    End
                                End If
                            End If
                        End If
                    End If
                Next
            End If

        End If

        '--- 確定時の処理 ---
        ReceiveAddrWk.MAddr = txtMAddr.Text
        ReceiveAddrWk.Acct = txtAcct.Text
        ReceiveAddrWk.Pwd = txtPWD.Text
        ReceiveAddrWk.POP = txtPOP.Text
        ' The form does not edit ReceiveStatus, so it is carried over from the current entry; the
        ' reserve fields below are reset on every save.
        ReceiveAddrWk.ReceiveStatus = ReceiveAddr(CLBRSelect + 1).ReceiveStatus
        ReceiveAddrWk.Intvl = Integer.Parse(txtIntvl.Text)              '監視間隔
        ReceiveAddrWk.SenderAddr = chkSender.Checked                    '受信通知元アドレスかつ本文送信リクエスト受信アドレスに指定
        ReceiveAddrWk.ReserveS1 = ""
        ReceiveAddrWk.ReserveS2 = ""
        ReceiveAddrWk.ReserveI1 = 0
        ReceiveAddrWk.ReserveI2 = 0
        ReceiveAddrWk.ReserveB1 = False
        ReceiveAddrWk.ReserveB2 = False
        ReceiveAddrWk.ReserveD1 = Now()
        ReceiveAddrWk.ReserveD2 = Now()

        ' Without the sender flag, the SMTP server, sentence and name are blanked, but SendMethod
        ' and AttachSend are stored from the controls in both branches.
        If ReceiveAddrWk.SenderAddr = True Then             '受信通知元アドレスかつ本文送信リクエスト受信アドレス
            ReceiveAddrWk.SMTP = txtSMTP.Text               '受信通知元SMTPサーバー
            ReceiveAddrWk.SendMethod = RBRe.Checked         '本文送信方法（True:返信可、False:暗号文可）
            ReceiveAddrWk.SendSentence = txtCrypt.Text      '本文送信暗号文
            ReceiveAddrWk.SenderName = txtName.Text         '会社名、個人名等（受信通知メールに使用）
            '添付ファイル送信
            ReceiveAddrWk.AttachSend = chkAttach.Checked
        Else
            ReceiveAddrWk.SMTP = ""                         '受信通知元SMTPサーバー
            ReceiveAddrWk.SendMethod = RBRe.Checked         '本文送信方法（True:返信可、False:暗号文可）
            ReceiveAddrWk.SendSentence = ""                 '本文送信暗号文
            ReceiveAddrWk.SenderName = ""                   '会社名、個人名等（受信通知メールに使用）
            '添付ファイル送信
            ReceiveAddrWk.AttachSend = chkAttach.Checked    '送信する場合、True
        End If

        'チェック更新時刻
        ReceiveAddrWk.WatchTime = Now()

        'セット
        ReceiveAddr(CLBRSelect + 1) = ReceiveAddrWk

        'データチェンジフラグをONに
        ReceiveAddrSet = True

        '--- DBへの反映 ---
        'ＤＢ接続
        If DBOpen(cn1, DBPath, "41") = False Then
            End
        End If

        ' RepRFieldsValues fills strSet from ReceiveAddrWk. The row is then located by the address
        ' as currently typed, so an edited address is matched against the new text rather than the
        ' one that was loaded.
        strfld = ""
        Dim strSet As String = ""               '代入フィールド句用

        'レコード更新値をセット
        RepRFieldsValues(strfld, strSet, ReceiveAddrWk)

        'レコード更新
        If RecordUpdate(cn1, cmd1, dr1, DBPath, "WatchTable", _
                    "MAddr = '" & Replace(ReceiveAddrWk.MAddr, "'", "''") & "'", _
                    strSet, "", "42") = False Then
            End
        End If

        'ＤＢ切断
        If DBClose(cn1, "43") = False Then
            End
        End If

        '画面をクローズ
        Me.Close()

    End Sub

End Class
