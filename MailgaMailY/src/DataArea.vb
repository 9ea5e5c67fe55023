' Holds the program-wide account tables and settings. There is one array of watched receiving
' accounts, with their POP and SMTP details, and one array of notification target addresses. Each
' array is paired with a single work record and a count. The module also holds user-facing message
' constants, a registry path and window and state fields. Being module-level, every form reads and
' writes the same single copy.
Partial Module DataArea

    ''' <summary>
    ''' One watched mailbox: its POP login and check interval, plus the SMTP and sender settings
    ''' kept alongside it; the Reserve fields are spare slots of each basic type.
    ''' </summary>
    Public Structure ReceiveAddr_STR   '受信アドレス
        Public MAddr As String         'メールアドレス
        Public POP As String           'POPサーバー
        Public Acct As String          'アカウント
        Public Pwd As String           'パスワード
        Public ReceiveStatus As Boolean     '受信状態
        Public Intvl As Integer         '受信間隔
        Public SenderAddr As Boolean      '差出人をアドレスにする
        Public SMTP As String           'SMTPサーバー
        Public SendMethod As Boolean     '送信オプション
        Public SendSentence As String      '送信暗号文
        Public SenderName As String     '送信名
        Public AttachSend As Boolean    '添付ファイル    
        Public WatchTime As Date        '受信時刻
        Public ReserveS1 As String      '予備
        Public ReserveS2 As String      '予備
        Public ReserveI1 As Integer     '予備
        Public ReserveI2 As Integer     '予備
        Public ReserveB1 As Boolean     '予備
        Public ReserveB2 As Boolean     '予備
        Public ReserveD1 As Date        '予備
        Public ReserveD2 As Date        '予備
    End Structure

    ''' <summary>
    ''' One notification target; its own comment gives Kind's range as 0 to 1, and the Reserve
    ''' fields mirror those of the receiving record.
    ''' </summary>
    Public Structure SendAddr_STR '送信アドレス
        Public MAddr As String        'メールアドレス
        Public SendStatus As Boolean      '送信状態
        Public Kind As Integer         '0-1
        Public NoticeTime As Date        '通知時刻
        Public NoticeNo As Integer      '通知No
        Public ReserveS1 As String    '予備
        Public ReserveS2 As String    '予備
        Public ReserveI1 As Integer     '予備
        Public ReserveI2 As Integer     '予備
        Public ReserveB1 As Boolean     '予備
        Public ReserveB2 As Boolean     '予備
        Public ReserveD1 As Date        '予備
        Public ReserveD2 As Date        '予備
    End Structure

    ''' <summary>
    ''' The array, its work record and its count are separate fields, so code that adds or removes
    ''' an entry must update the array and its count together to keep them in step.
    ''' </summary>
    Public ReceiveAddr() As ReceiveAddr_STR
    Public ReceiveAddrWk As ReceiveAddr_STR
    Public ReceiveCnt As Integer
    Public SendAddr() As SendAddr_STR
    Public SendAddrWk As SendAddr_STR
    Public SendCnt As Integer

    Public ReceiveAddrSet As Boolean
    Public SendAddrSet As Boolean

    ''' <summary>
    ''' Msg11 asks whether to replace an address already chosen as the notifying source, and Msg13
    ''' warns that an address listed both as watched and as a target would loop endlessly.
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

    Public Const Title As String = "メールが参る！"
    ''' <summary>
    ''' This is a relative subkey path, so the hive it lives under is chosen by whichever code opens
    ''' it.
    ''' </summary>
    Public Const RegKey As String = "Software\MailgaMail"
    Public RegMode As Boolean
    Public PWDSeed() As Integer = {0, 0, 0, 0}
    Public RegName As String
    Public XPOS As Integer
    Public YPOS As Integer
    Public SHeight As Integer
    Public IYear As Integer
    Public IMonth As Integer
    Public IDay As Integer
    Public SWidth As Integer
    Public OverDue As Boolean
    Public ModeStatus As Integer

    Public Title1 As String
    Public DBPath As String
    Public APPath As String
    Public CLBRSelect As Integer
    Public CLBSSelect As Integer

    Public PrintData As String


End Module
