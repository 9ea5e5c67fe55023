''' <summary>
''' The mail tables and work areas of the module, one copy for the whole program as the rest of it
''' is.
''' </summary>
Partial Module DataArea

    Public Structure RMail_STR
        Public ReceiveNo As Integer    '受信項目番号
        Public MAddr As String      '宛先アドレス
        Public Sender As String     '送信者
        Public SendDate As Date     '送信時刻
        Public ReceiveDate As Date      '受信時刻
        Public Subject As String        '件名
        Public Contents As String       '本文
        Public AttachCount As Integer   '添付ファイル数
        Public AttachFolderName As String   'フォルダー名
        Public WatchTarget As Boolean   '監視対象か

    End Structure

    Public Structure SMail_STR
        Public MAddr As String           '宛先アドレス
        Public SendNo As Integer
    End Structure

    Public TimerCnt() As Date    'アドレスごとのタイマーカウンタ
    Public KeepLimit As Integer    '保存限界
    ''' <summary>
    ''' RMail and TempRMail are Nothing until they are ReDimmed, and the counters beside them are
    ''' separate variables that a ReDim leaves unchanged.
    ''' </summary>
    Public RMail() As RMail_STR '基本のメール
    ''' <summary>
    ''' Assigning a structure copies every field, so filling RMailWk leaves RMail unchanged until it
    ''' is stored into an element.
    ''' </summary>
    Public RMailWk As RMail_STR 'メール格納ワーク
    Public RMailCnt As Integer  'メールカウント
    Public TempRMail() As RMail_STR '仮メール  
    Public TempRMailCnt As Integer '仮メールカウント
    Public SendMailWk As RMail_STR  '稼働中メール（送信）
    Public SMail() As SMail_STR '送信中の本文の宛先Noを入れる
    Public SMailWk As SMail_STR
    Public SMailCnt As Integer
    Public AttachFileTable() As AttachFile_STR   '選択された添付ファイルのテーブル
    Public AttachCnt As Integer  '選択された添付ファイル数
    Public AttachFolder As String    'フォルダーネーム

    Public Structure AttachFile_STR '添付ファイルテーブル
        Public ReceiveNo As Integer '受信No
        Public FileName As String   '添付ファイル名
    End Structure

    Public Const NoticeTitle As String = "MailgaMail通知"     '件名はこれにして検索は件名階層にして見る
    Public Const RequestSendingTitle As String = "MailgaMail本文"     '件名はこれにして検索は件名階層にして見る
    Public RecvNoWk As Integer
    Public bobj As Object
    Public NewAttachDir As String
    Public WkAttachDir As String
    Public MailQueue As String

End Module
