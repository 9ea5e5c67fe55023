''' <summary>
''' Edits one entry of the shared SendAddr array, chosen by CLBSSelect plus one, covering its mail
''' address and a Kind of 1, 2 or 3 set by three radio buttons. Loading fills the controls from that
''' entry. OK writes the entry back, sets SendAddrSet, and updates Kind in the NoticeTable rows
''' whose MAddr equals the edited address.
''' </summary>
Public Class frmSendEdit
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        SendAddrWk.MAddr = txtMAddr.Text
        ' SendStatus is carried over unchanged from the existing entry.
        SendAddrWk.SendStatus = SendAddr(CLBSSelect + 1).SendStatus
        ' Kind stays 1 unless RBContents or RBAttach is checked.
        SendAddrWk.Kind = 1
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
        SendAddr(CLBSSelect + 1) = SendAddrWk
        SendAddrSet = True

        'データベースオープン
        If DBOpen(cn1, DBPath, "51") = False Then End

        ' Single quotes are doubled so the address fits inside the SQL literal, e.g. O'Neil
        ' becomes O''Neil.
        If RecordUpdate(cn1, cmd1, dr1, DBPath, _
                        "NoticeTable", _
                        "MAddr = '" & Replace(SendAddrWk.MAddr, "'", "''") & "'", _
                        "Kind = " & SendAddrWk.Kind.ToString, "", "52") = False Then End

        'データベースクローズ
        If DBClose(cn1, "53") = False Then End

        Me.Close()

    End Sub

    Private Sub frmSendEdit_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim lngI As Integer
        ' A CLBSSelect of 0 maps to SendAddr(1).
        lngI = CLBSSelect + 1

        txtMAddr.Text = SendAddr(lngI).MAddr
        ' Any Kind other than 1, 2 or 3 leaves the radio buttons as they were.
        Select Case SendAddr(lngI).Kind
            Case 1 : RBTitle.Checked = True
            Case 2 : RBContents.Checked = True
            Case 3 : RBAttach.Checked = True
        End Select
        GroupBox6.Select()

    End Sub
End Class
