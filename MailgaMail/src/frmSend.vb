''' <summary>
''' Form that registers one address for notices. Button1 turns away an empty address or one already
''' held in SendAddr or ReceiveAddr. It then fills the shared work entry SendAddrWk, appends it to
''' SendAddr after raising SendCnt, and writes it to NoticeTable on the shared cn1 and cmd1 through
''' DBOpen, RecordInsert and DBClose, in that order. Button2 closes the form without changing
''' anything.
''' </summary>
Public Class frmSend
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Checks the input as frmReceive does, then adds the entry to SendAddr and inserts it into
    ''' NoticeTable. Any database call that returns False ends the whole program.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim i As Integer

        ' Only an exact empty string is refused; an address made of spaces passes.
        If txtMAddr.Text = "" Then
            MsgBox(Msg4, MsgBoxStyle.OkOnly, Title)
            Exit Sub
        End If
        ' Index 0 is skipped, and with a count of 0 the loop does not run.
        For i = 1 To SendCnt
            If SendAddr(i).MAddr = txtMAddr.Text Then
                MsgBox(Msg3, MsgBoxStyle.OkOnly, Title)
                Exit Sub
            End If
        Next
        For i = 1 To ReceiveCnt
            If ReceiveAddr(i).MAddr = txtMAddr.Text Then
                MsgBox(Msg13, MsgBoxStyle.OkOnly, Title)
                Exit Sub
            End If
        Next

        SendAddrWk.MAddr = txtMAddr.Text
        SendAddrWk.SendStatus = False
        SendAddrWk.Kind = 1
        ' The later test wins, so Kind is 3 if both buttons were checked.
        If RBContents.Checked = True Then SendAddrWk.Kind = 2
        If RBAttach.Checked = True Then SendAddrWk.Kind = 3
        SendAddrWk.NoticeTime = Now
        SendAddrWk.NoticeNo = 0
        SendAddrWk.ReserveS1 = ""
        SendAddrWk.ReserveS2 = ""
        SendAddrWk.ReserveI1 = 0
        SendAddrWk.ReserveI2 = 0
        SendAddrWk.ReserveB1 = False
        SendAddrWk.ReserveB2 = False
        SendAddrWk.ReserveD1 = Now
        SendAddrWk.ReserveD2 = Now

        ' Index 0 stays unused, as in ReceiveAddr.
        SendCnt = SendCnt + 1
        ' With SendCnt 2 this becomes 3, and the array grows to bounds 0 to 3 while keeping
        ' entries 1 and 2.
        ReDim Preserve SendAddr(SendCnt)
        SendAddr(SendCnt) = SendAddrWk
        SendAddrSet = True

        If DBOpen(cn1, DBPath, "21") = False Then End

        Dim wkValues As String = ""
        Dim wkField As String = ""
        SetsFieldsValues(wkField, wkValues, SendAddrWk)
        If RecordInsert(cn1, cmd1, dr1, DBPath, "NoticeTable", wkField, wkValues, "22") = False Then End

        If DBClose(cn1, "23") = False Then End

        Me.Close()
    End Sub
End Class
