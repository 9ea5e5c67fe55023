''' <summary>
''' Dialog that registers a new mail address to watch and, optionally, makes it the sender address.
''' The OK handler validates the fields and rejects addresses already in the shared receive or send
''' lists. It then appends the entry to the shared DataArea.ReceiveAddr array and inserts it into
''' WatchTable. Adding a new sender address first asks to clear the flag on each existing sender
''' entry, in memory and in the database. The checkbox handler enables or greys out the sender-only
''' inputs to match.
''' </summary>
Public Class frmReceive

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click

        ' Closes without touching DataArea or the database, so nothing entered here is kept.
        Me.Close()

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        '**************************************************************
        '*　Button1_Click
        '*　機能：OKボタンサブルーチン
        '**************************************************************
        Dim i As Integer
        ' Stays empty while every check passes; any message text means the input is rejected.
        Dim wkMsg As String = ""
        Dim wkIntvl As Integer

        '　機能：チェック

        If txtMAddr.Text = "" Then
            ' Each empty-field check overwrites wkMsg, so only the last failing check's message is
            ' shown. With both address and interval empty, the user sees Msg8.
            wkMsg = DataArea.Msg4
        End If

        If txtAcct.Text = "" Then
            wkMsg = DataArea.Msg5
        End If

        If txtPWD.Text = "" Then
            wkMsg = DataArea.Msg6
        End If

        If txtPOP.Text = "" Then
            wkMsg = DataArea.Msg7
        End If

        If txtIntvl.Text = "" Or IsNumeric(txtIntvl.Text) = False Then
            wkMsg = DataArea.Msg8
        End If

        If wkMsg = "" Then
            ' Runs only when everything else passed. IsNumeric accepts values that are not valid
            ' positive integers, so "2.5" fails TryParse here and "0" parses but is below 1; both
            ' give Msg8.
            If Integer.TryParse(txtIntvl.Text, wkIntvl) = False OrElse wkIntvl < 1 Then
                wkMsg = DataArea.Msg8
            End If
        End If

        If wkMsg <> "" Then
            MsgBox(wkMsg, MsgBoxStyle.OkOnly, DataArea.Title)
            Exit Sub
        End If

        ' ReceiveAddr is used 1-based from 1 to ReceiveCnt, so index 0 is never read.
        If DataArea.ReceiveCnt > 0 Then
            For i = 1 To DataArea.ReceiveCnt
                If DataArea.ReceiveAddr(i).MAddr = txtMAddr.Text Then
                    MsgBox(DataArea.Msg3, MsgBoxStyle.OkOnly, DataArea.Title)
                    Exit Sub
                End If
            Next
        End If

        ' An address already in the send list cannot also be watched; it is compared by exact
        ' text.
        If DataArea.SendCnt > 0 Then
            For i = 1 To DataArea.SendCnt
                With DataArea.SendAddr(i)
                    If DataArea.SendAddr(i).MAddr = txtMAddr.Text Then
                        MsgBox(DataArea.Msg13, MsgBoxStyle.OkOnly, DataArea.Title)
                        Exit Sub
                    End If
                End With
            Next
        End If

        If chkSender.Checked Then
            '　機能：任意項目以外未入力の場合は、プロシージャを抜ける
            '二段チェックであることに注意

            If txtSMTP.Text = "" Then
                ' Sender-only fields are checked only after the shared checks and duplicate checks
                ' have passed.
                wkMsg = DataArea.Msg9
            End If

            '******************************
            '　機能：暗号文送信の場合、暗号文が未入力ならば、プロシージャを抜ける
            If RBCrypt.Checked Then
                If txtCrypt.Text = "" Then
                    wkMsg = DataArea.Msg10
                End If
            End If

            If wkMsg <> "" Then
                MsgBox(wkMsg, MsgBoxStyle.OkOnly, DataArea.Title)
                Exit Sub
            End If

            ' Every existing entry flagged as sender triggers its own Yes/No prompt. Answering No
            ' to any of them cancels the whole add, though flags cleared by earlier Yes answers
            ' stay cleared.
            If DataArea.ReceiveCnt > 0 Then
                For i = 1 To DataArea.ReceiveCnt
                    With DataArea.ReceiveAddr(i)
                        If .SenderAddr = True AndAlso chkSender.Checked = True Then
                            If MsgBox(DataArea.Msg11, MsgBoxStyle.YesNo, DataArea.Title) = MsgBoxResult.Yes Then
                                .SenderAddr = False
                                '******************************************************************************************
                                '*　罫線　データ更新処理
                                '******************************************************************************************
                                'データテーブル更新
                                If DBOpen(cn1, DataArea.DBPath, "14") = False Then
                                    End
                                End If

                                ' Single quotes in the address are doubled so the text can sit
                                ' inside the quoted SQL condition.
                                If RecordUpdate(cn1, cmd1, dr1, DataArea.DBPath, "WatchTable", _
                                                "MAddr = '" & Replace(DataArea.ReceiveAddr(i).MAddr, "'", "''") & "'", _
                                                "SenderAddr = FALSE", _
                                                "", "15") = False Then
                                    End
                                End If

                                'データベース接続を閉じる
                                If DBClose(cn1, "16") = False Then
                                    End
                                End If

                                '******************************************************************************************
                            Else
                                Exit Sub
                            End If
                        End If
                    End With
                Next
            End If
        End If

        '　機能：ワークを初期化（動的配列の初期化）
        DataArea.ReceiveAddrWk.MAddr = txtMAddr.Text
        DataArea.ReceiveAddrWk.Acct = txtAcct.Text
        DataArea.ReceiveAddrWk.Pwd = txtPWD.Text
        DataArea.ReceiveAddrWk.POP = txtPOP.Text
        DataArea.ReceiveAddrWk.ReceiveStatus = False
        ' Integer.Parse cannot fail here because the TryParse check above already accepted this
        ' text.
        DataArea.ReceiveAddrWk.Intvl = Integer.Parse(txtIntvl.Text)
        DataArea.ReceiveAddrWk.SenderAddr = chkSender.Checked
        DataArea.ReceiveAddrWk.ReserveS1 = ""
        DataArea.ReceiveAddrWk.ReserveS2 = ""
        DataArea.ReceiveAddrWk.ReserveI1 = 0
        DataArea.ReceiveAddrWk.ReserveI2 = 0
        DataArea.ReceiveAddrWk.ReserveB1 = False
        DataArea.ReceiveAddrWk.ReserveB2 = False
        DataArea.ReceiveAddrWk.ReserveD1 = Now
        DataArea.ReceiveAddrWk.ReserveD2 = Now

        '　機能：通知元アドレスである場合
        If DataArea.ReceiveAddrWk.SenderAddr = True Then
            DataArea.ReceiveAddrWk.SMTP = txtSMTP.Text
            ' SendMethod and AttachSend are stored from the controls even when the entry is not a
            ' sender. SMTP, sentence and name are blanked in that case.
            DataArea.ReceiveAddrWk.SendMethod = RBRe.Checked
            DataArea.ReceiveAddrWk.SendSentence = txtCrypt.Text
            DataArea.ReceiveAddrWk.SenderName = txtName.Text
            DataArea.ReceiveAddrWk.AttachSend = chkAttach.Checked
        Else
            DataArea.ReceiveAddrWk.SMTP = ""
            DataArea.ReceiveAddrWk.SendMethod = RBRe.Checked
            DataArea.ReceiveAddrWk.SendSentence = ""
            DataArea.ReceiveAddrWk.SenderName = ""
            DataArea.ReceiveAddrWk.AttachSend = chkAttach.Checked
        End If

        DataArea.ReceiveAddrWk.WatchTime = Now
        ' The count is raised before the array is resized so the new entry lands at index
        ' ReceiveCnt.
        DataArea.ReceiveCnt = DataArea.ReceiveCnt + 1

        '　機能：動的配列で持っているので、値がある場合はデータ領域をワーキングストレージを合成しながら拡張する
        If DataArea.ReceiveCnt = 1 Then
            ' On the first entry, a plain ReDim creates the array. Later entries use ReDim
            ' Preserve: going from 2 to 3 entries gives indices 0 to 3, keeps entries 1 and 2, and
            ' puts the new one at 3.
            ReDim DataArea.ReceiveAddr(DataArea.ReceiveCnt)
        Else
            ReDim Preserve DataArea.ReceiveAddr(DataArea.ReceiveCnt)
        End If

        '　機能：データ領域にワークの値を設定
        DataArea.ReceiveAddr(DataArea.ReceiveCnt) = DataArea.ReceiveAddrWk

        ' Marks that the shared receive list now holds data.
        DataArea.ReceiveAddrSet = True

        '******************************************************************************************
        '*　罫線　レコードの挿入処理
        '******************************************************************************************
        'データテーブル更新
        If DBOpen(cn1, DataArea.DBPath, "11") = False Then
            End
        End If

        Dim wkValues As String = ""
        Dim wkField As String = ""

        ' Builds the field list and values from the entry just stored, so the database row matches
        ' the in-memory record. If opening, inserting or closing fails, End stops the program with
        ' the array already extended.
        SetRFieldsValues(wkField, wkValues, DataArea.ReceiveAddr(DataArea.ReceiveCnt))

        If RecordInsert(cn1, cmd1, dr1, DataArea.DBPath, "WatchTable", wkField, wkValues, "12") = False Then
            End
        End If

        'データベース接続を閉じる
        If DBClose(cn1, "13") = False Then
            End
        End If

        '******************************************************************************************
        Me.Close()

    End Sub

    '#########################################################################################################
    '* 通知元アドレス　チェックボックス変更時処理
    '#########################################################################################################
    Private Sub chkSender_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSender.CheckedChanged

        ' Resets to the disabled grey state first, so unchecking the box always disables and greys
        ' the sender inputs.
        Me.GroupBox3.Enabled = False
        Me.txtSMTP.BackColor = Color.LightGray
        Me.txtCrypt.BackColor = Color.LightGray
        Me.txtName.BackColor = Color.LightGray

        '＃＃＃＃＃＃＃＃＃＃＃＃＃＃＃＃＃＃＃＃＃＃＃＃＃＃＃＃＃＃＃＃＃＃＃＃＃＃＃＃＃＃＃＃＃
        '　罫線　0130:チェックボックスがONである場合
        '＃＃＃＃＃＃＃＃＃＃＃＃＃＃＃＃＃＃＃＃＃＃＃＃＃＃＃＃＃＃＃＃＃＃＃＃＃＃＃＃＃＃＃＃＃
        If Me.chkSender.Checked = True Then
            ' Checking the box re-enables the group and marks the sender fields in cyan.
            Me.GroupBox3.Enabled = True
            Me.txtSMTP.BackColor = Color.Cyan
            Me.txtCrypt.BackColor = Color.Cyan
            Me.txtName.BackColor = Color.Cyan
        End If

    End Sub

End Class
