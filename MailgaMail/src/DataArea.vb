' Holds the program's shared data in one module: message texts, a registry path, registration and
' window values, and two record layouts, each with an array, a count and a working record. Because
' everything is Public in a Module, any code can read or change these values without naming the
' module. Nothing here keeps the arrays and their counts in step.
Option Strict Off
Option Explicit On
Module DataArea
    'メッセージへの埋め込み情報
    Public Const Title As String = "メールが参る！"
    ''' <summary>
    ''' Only Msg1 and Msg2 end in a bracketed message code; the other messages are plain text.
    ''' </summary>
    Public Const Msg1 As String = "「メールが参る！」は既に起動されています。(M001)"
    Public Const Msg2 As String = "登録情報が一致しません。壊れている可能性がありますので一度未登録に戻します。申し訳ありませんが再度登録をお願いします(M002)"
    Public Const Msg3 As String = "メールアドレスが重複しています。"
    Public Const Msg4 As String = "メールアドレスが入力されていません。"
    Public Const Msg5 As String = "アカウントが入力されていません。"
    Public Const Msg6 As String = "パスワードが入力されていません。"
    Public Const Msg7 As String = "POPサーバーが入力されていません。"
    Public Const Msg8 As String = "監視間隔が正しく入力されていません。"
    Public Const Msg9 As String = "SMTPサーバーが入力されていません。"
    Public Const Msg10 As String = "暗号文が入力されていません。"
    Public Const Msg11 As String = "他に通知元アドレスとして指定されているものがあります。置き換えますか？"
    Public Const Msg12 As String = "指定されたアドレスを削除しますか？"
    Public Const Msg13 As String = "監視元と通知先に同じアドレスがあり、無限ループします。"
    Public Const Msg14 As String = "通知元アドレスが指定されていません。"
    Public Const Msg15 As String = "本機能はオフラインの場合のみ使用できます。"

    ''' <summary>
    ''' This is a subkey path only, with no root hive, so the code that opens the key decides which
    ''' hive it sits under.
    ''' </summary>
    Public Const RegKey As String = "Software\MailgaMail"

    Public RegMode As Boolean '登録完了の時True
    Public RegName As String
    Public XPOS As Integer
    Public YPOS As Integer
    Public SHeight As Integer
    Public IYear As Integer
    Public IMonth As Integer
    Public IDay As Integer
    Public SWidth As Integer

    '受信データ
    Public Structure ReceiveAddr_STR
        Public MAddr As String
        Public POP As String
        Public Acct As String
        Public Pwd As String
        Public ReceiveStatus As Boolean
        Public Intvl As Integer
        Public SenderAddr As Boolean
        Public SMTP As String
        Public SendMethod As Boolean
        Public SendSentence As String
        Public SenderName As String
        Public AttachSend As Boolean
        Public WatchTime As Date
        Public ReserveS1 As String
        Public ReserveS2 As String
        Public ReserveI1 As Integer
        Public ReserveI2 As Integer
        Public ReserveB1 As Boolean
        Public ReserveB2 As Boolean
        Public ReserveD1 As Date
        Public ReserveD2 As Date
    End Structure
    Public OverDue As Boolean
    ''' <summary>
    ''' An array declared without bounds is Nothing until ReDim sizes it, and ReceiveCnt is kept
    ''' apart from its length.
    ''' </summary>
    Public ReceiveAddr() As ReceiveAddr_STR
    ''' <summary>
    ''' Because a Structure is a value type, assigning this working record to or from an array
    ''' element copies its fields.
    ''' </summary>
    Public ReceiveAddrWk As ReceiveAddr_STR
    Public ReceiveCnt As Integer
    '送信データ
    Public Structure SendAddr_STR
        Public MAddr As String
        Public SendStatus As Boolean
        Public Kind As Integer
        Public NoticeTime As Date
        Public NoticeNo As Integer
        Public ReserveS1 As String
        Public ReserveS2 As String
        Public ReserveI1 As Integer
        Public ReserveI2 As Integer
        Public ReserveB1 As Boolean
        Public ReserveB2 As Boolean
        Public ReserveD1 As Date
        Public ReserveD2 As Date
    End Structure
    ''' <summary>
    ''' Like ReceiveAddr, this array starts as Nothing, and SendCnt is not tied to its length.
    ''' </summary>
    Public SendAddr() As SendAddr_STR
    Public SendAddrWk As SendAddr_STR
    Public SendCnt As Integer
    'パスワード生成の際に使用するシード
    Public PWDSeed() As Integer = New Integer() {111111, 222222, 333333, 444444}
    'チェックアドレスが存在する
    Public ReceiveAddrSet As Boolean
    'チェックアドレスが存在する
    Public SendAddrSet As Boolean
    'モードステータス(1:送信、2:受信、3:アドレス)
    Public ModeStatus As Integer
    Public Title1 As String
    Public DBPath As String
    Public APPath As String
    '受信  CLBRSelect.Addr;CLBRSelect.Unit
    Public CLBRSelect As Integer
    '送信  CLBSSelect.Addr;CLBSSelect.Unit
    Public CLBSSelect As Integer
    Public PrintData As String
End Module
