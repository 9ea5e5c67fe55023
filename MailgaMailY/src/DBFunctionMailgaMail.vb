Imports System.IO

Module DBFunctionMailgaMail

    ''' <summary>
    ''' Command and reader pairs, numbered to match the connections below and shared by the whole
    ''' program. Each function here takes a pair ByRef and stores the command it builds back into
    ''' the caller's variable; RecordGet and RecordDistinctGet also store the open reader there.
    ''' </summary>
    Public cmd1 As OleDb.OleDbCommand
    Public dr1 As OleDb.OleDbDataReader
    Public cmd2 As OleDb.OleDbCommand
    Public dr2 As OleDb.OleDbDataReader
    Public cmd3 As OleDb.OleDbCommand
    Public dr3 As OleDb.OleDbDataReader
    Public cmd4 As OleDb.OleDbCommand
    Public dr4 As OleDb.OleDbDataReader

    Public cmd22 As OleDb.OleDbCommand
    Public dr22 As OleDb.OleDbDataReader

    ''' <summary>
    ''' Each connection object exists from module start and is reused. DBOpen sets its connection
    ''' string and opens it, the functions below run their commands on it, and DBClose closes it, so
    ''' the open must come first.
    ''' </summary>
    Public cn1 As New OleDb.OleDbConnection
    Public cn2 As New OleDb.OleDbConnection
    Public cn3 As New OleDb.OleDbConnection
    Public cn4 As New OleDb.OleDbConnection

    Public cn22 As New OleDb.OleDbConnection

    Private MsgDB200 As String = "MsgDB200 データベースを開けませんでした。"
    Private MsgDB201 As String = "MsgDB201 データベースをクローズ出来ませんでした。"
    Private MsgDB202 As String = "MsgDB202 データベースにアクセス出来ませんでした。"

    '-------------------------------------------------------------------------------
    '　機　能：データベースをオープンする関数
    '　引　数：Arg1 （　）：OleDbConnectionオブジェクト
    '　　　　：Arg2 （　）：データベース名称
    '　　　　：Arg3 （　）：処理名称
    '　戻り値：True=正常, False=異常
    '-------------------------------------------------------------------------------
    Function DBOpen(ByRef cn As OleDb.OleDbConnection,
                    ByVal DBName As String, ByVal Sno As String) As Boolean
        ' A failure gives only False, and the exception itself is dropped; frmSend, for one, ends
        ' the program on False.
        Try
            cn.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Jet OLEDB:Database Password='YOUR_DB_PASSWORD';Data Source=" & DBName
            cn.Open()
            DBOpen = True
        Catch
            ' Every function below ends its Catch the same way: the cursor goes back to the
            ' default arrow, pending window messages are handled, and False is returned.
            Cursor.Current = Cursors.Default
            Application.DoEvents()
            DBOpen = False
        End Try
    End Function
    '-------------------------------------------------------------------------------
    '　機　能：データベースをクローズする関数
    '　引　数：Arg1 （　）：OleDbConnectionオブジェクト
    '　　　　：Arg2 （　）：処理名称
    '　戻り値：True=正常, False=異常
    '-------------------------------------------------------------------------------
    Function DBClose(ByRef cn As OleDb.OleDbConnection, ByVal Sno As String) As Boolean
        Try
            cn.Close()
            DBClose = True
        Catch
            Cursor.Current = Cursors.Default
            Application.DoEvents()
            DBClose = False
        End Try
    End Function
    '-------------------------------------------------------------------------------
    '　機　能：テーブルのレコード数を取得する
    '　引　数：Arg1 （　）：OleDbConnectionオブジェクト
    '　　　　：Arg2 （　）：OleDbCommandオブジェクト
    '　　　　：Arg3 （　）：OleDbDataReaderオブジェクト
    '　　　　：Arg4 （　）：データベース名称
    '　　　　：Arg5 （　）：テーブル名
    '　　　　：Arg6 （　）：Where句(最初のWHEREは不要)
    '　　　　：Arg7 （Ｏ）：レコード数
    '　　　　：Arg8 （　）：処理名称
    '　戻り値：True=正常, False=異常
    '-------------------------------------------------------------------------------
    Function RecordCountGet(ByRef cn As OleDb.OleDbConnection,
                            ByRef cmd As OleDb.OleDbCommand,
                            ByRef dr As OleDb.OleDbDataReader,
                            ByVal DBName As String, ByVal TableName As String,
                            ByVal Where As String, ByRef RecordCount As Integer,
                            ByVal Sno As String) As Boolean
        Try
            Dim SqlStr As String

            ' For TableName NoticeTable and Where "Kind = 2" this builds SELECT COUNT(*) FROM
            ' NoticeTable WHERE Kind = 2. Where is pasted in as given, so any text values in it
            ' must carry their own quotes.
            SqlStr = "SELECT COUNT(*) FROM "
            SqlStr = SqlStr & TableName
            If Where <> "" Then
                SqlStr = SqlStr & " WHERE " & Where
            End If
            cmd = New OleDb.OleDbCommand(SqlStr, cn)
            ' RecordCount changes only when the scalar converts; on any failure it keeps the value
            ' the caller passed in.
            RecordCount = CInt(cmd.ExecuteScalar())
            RecordCountGet = True
        Catch
            Cursor.Current = Cursors.Default
            Application.DoEvents()
            RecordCountGet = False
        End Try
    End Function
    '-------------------------------------------------------------------------------
    '　機　能：テーブルを初期化する
    '　引　数：Arg1 （　）：OleDbConnectionオブジェクト
    '　　　　：Arg2 （　）：OleDbCommandオブジェクト
    '　　　　：Arg3 （　）：OleDbDataReaderオブジェクト
    '　　　　：Arg4 （　）：データベース名称
    '　　　　：Arg5 （　）：テーブル名
    '　　　　：Arg6 （　）：処理名称
    '　戻り値：True=正常, False=異常
    '-------------------------------------------------------------------------------
    Function TableInit(ByRef cn As OleDb.OleDbConnection,
                       ByRef cmd As OleDb.OleDbCommand,
                       ByRef dr As OleDb.OleDbDataReader,
                       ByVal DBName As String,
                       ByVal TableName As String, ByVal Sno As String) As Boolean
        Try
            ' With no WHERE every row goes and the table itself stays, the same as RecordDelete
            ' with an empty Where.
            cmd = New OleDb.OleDbCommand("DELETE FROM " & TableName, cn)
            cmd.ExecuteNonQuery()
            TableInit = True
        Catch
            Cursor.Current = Cursors.Default
            Application.DoEvents()
            TableInit = False
        End Try
    End Function


#Region "データベース圧縮処理"
    Function CompactDB(ByVal Sno As String) As Boolean
        Dim jetEngine As New JRO.JetEngine
        Dim TempDBPath As String
        Dim DBPath As String 'データベースの格納されている場所
        Dim RepDB As String  '復元するデータベース
        Dim TmpRepDB As String '一時的にバックアップを行う復元データベース

        ' Starts True, and only the Catch sets it to False. Unlike the functions above, it leaves
        ' the cursor alone and takes no connection object, since the engine works from the two
        ' connection strings.
        CompactDB = True

        Try

            ' The local DBPath hides the module-level one, so the path is read from DataArea by
            ' name.
            DBPath = DataArea.DBPath '宛先データベース
            ' The temp file sits in the program folder. The steps run in order: delete any old
            ' temp file, compact the database into it, copy it over the original, then delete it.
            ' The original is therefore replaced only after a compact has succeeded.
            TempDBPath = Application.StartupPath & "\" & "Temp_MailgaMail.mgm"
            RepDB = "Provider=Microsoft.Jet.OLEDB.4.0;Jet OLEDB:Database Password='YOUR_DB_PASSWORD';Data Source=" & DBPath
            TmpRepDB = "Provider=Microsoft.Jet.OLEDB.4.0;Jet OLEDB:Database Password='YOUR_DB_PASSWORD';Data Source=" & TempDBPath

            '一時ファイルの取得（存在していれば削除）
            File.Delete(TempDBPath)

            '圧縮処理
            jetEngine.CompactDatabase(RepDB, TmpRepDB)

            '圧縮したDB（テンポラリ）を本来のDBパスへコピー
            File.Copy(TempDBPath, DBPath, True)

            '一時ファイルの削除
            File.Delete(TempDBPath)

        Catch
            ' A failure at any step lands here. A failed compact leaves the original as it was,
            ' and a failed copy or final delete leaves the temp file for the next run's first
            ' delete to remove.
            CompactDB = False
        End Try

    End Function

#End Region
    '-------------------------------------------------------------------------------
    '　機　能：レコードを削除する
    '　引　数：Arg1 （　）：OleDbConnectionオブジェクト
    '　　　　：Arg2 （　）：OleDbCommandオブジェクト
    '　　　　：Arg3 （　）：OleDbDataReaderオブジェクト
    '　　　　：Arg4 （　）：データベース名称
    '　　　　：Arg5 （　）：テーブル名
    '　　　　：Arg6 （　）：Where句(最初のWHEREは不要)
    '　　　　：Arg7 （　）：処理名称
    '　戻り値：True=正常, False=異常
    '-------------------------------------------------------------------------------
    Function RecordDelete(ByRef cn As OleDb.OleDbConnection,
                          ByRef cmd As OleDb.OleDbCommand,
                          ByRef dr As OleDb.OleDbDataReader,
                          ByVal DBName As String, ByVal TableName As String,
                          ByVal Where As String, ByVal Sno As String) As Boolean
        Try
            ' An empty Where deletes every row, as TableInit does. Otherwise, for Where "NoticeNo
            ' = 5", the text is DELETE FROM NoticeTable WHERE NoticeNo = 5, and matching no rows
            ' still counts as success.
            If Where <> "" Then
                cmd = New OleDb.OleDbCommand("DELETE FROM " & TableName & " WHERE " & Where, cn)
            Else
                cmd = New OleDb.OleDbCommand("DELETE FROM " & TableName, cn)
            End If
            cmd.ExecuteNonQuery()
            RecordDelete = True
        Catch
            Cursor.Current = Cursors.Default
            Application.DoEvents()
            RecordDelete = False
        End Try
    End Function
    '-------------------------------------------------------------------------------
    '　機　能：レコードを追加する
    '　引　数：Arg1 （　）：OleDbConnectionオブジェクト
    '　　　　：Arg2 （　）：OleDbCommandオブジェクト
    '　　　　：Arg3 （　）：OleDbDataReaderオブジェクト
    '　　　　：Arg4 （　）：データベース名称
    '　　　　：Arg5 （　）：テーブル名
    '　　　　：Arg6 （　）：フィールド
    '　　　　：Arg7 （　）：レコード
    '　　　　：Arg8 （　）：処理名称
    '　戻り値：True=正常, False=異常
    '-------------------------------------------------------------------------------
    Function RecordInsert(ByRef cn As OleDb.OleDbConnection,
                          ByRef cmd As OleDb.OleDbCommand,
                          ByRef dr As OleDb.OleDbDataReader,
                          ByVal DBName As String, ByVal TableName As String,
                          ByVal Fields As String, ByVal Values As String,
                          ByVal Sno As String) As Boolean
        Try
            ' Without Fields, the values must cover every column in table order. With Fields
            ' "MAddr,Kind" and Values "'x',2" the text is INSERT INTO NoticeTable (MAddr,Kind)
            ' values('x',2). Values are pasted in as given, so quoting is left to the caller.
            If Fields = "" Then
                cmd = New OleDb.OleDbCommand(
                        "INSERT INTO " & TableName & " values(" & Values & ")", cn)
            Else
                cmd = New OleDb.OleDbCommand(
                        "INSERT INTO " & TableName & " (" & Fields & ")" & " values(" & Values & ")", cn)
            End If
            cmd.ExecuteNonQuery()
            RecordInsert = True
        Catch
            Cursor.Current = Cursors.Default
            Application.DoEvents()
            RecordInsert = False
        End Try
    End Function
    '-------------------------------------------------------------------------------
    '　機　能：レコードを更新する
    '　引　数：Arg1 （　）：OleDbConnectionオブジェクト
    '　　　　：Arg2 （　）：OleDbCommandオブジェクト
    '　　　　：Arg3 （　）：OleDbDataReaderオブジェクト
    '　　　　：Arg4 （　）：データベース名称
    '　　　　：Arg5 （　）：テーブル名
    '　　　　：Arg6 （　）：Where句(最初のWHEREは不要)
    '　　　　：Arg7 （　）：セット値(最初のSETは不要)
    '　　　　：Arg8 （　）：Values(全て変更する時に使用)
    '　　　　：Arg9 （　）：処理名称
    '　戻り値：True=正常, False=異常
    '-------------------------------------------------------------------------------
    Function RecordUpdate(ByRef cn As OleDb.OleDbConnection,
                          ByRef cmd As OleDb.OleDbCommand,
                          ByRef dr As OleDb.OleDbDataReader,
                          ByVal DBName As String, ByVal TableName As String,
                          ByVal Where As String, ByVal SetValues As String,
                          ByVal Values As String,
                          ByVal Sno As String) As Boolean
        ' Starts as Nothing so that the Catch can tell whether a transaction was begun.
        Dim tran As OleDb.OleDbTransaction = Nothing
        Try
            ' An empty Where makes the table hold exactly the one row given in Values, and
            ' SetValues is not read. Otherwise Values is not read, and for SetValues "SendStatus =
            ' True" and Where "NoticeNo = 5" the text is UPDATE NoticeTable SET SendStatus = True
            ' WHERE NoticeNo = 5.
            If Where = "" Then
                '削除と追加は一つのトランザクションで行い、追加に失敗すれば元のレコードを残す
                tran = cn.BeginTransaction()
                cmd = New OleDb.OleDbCommand("DELETE FROM " & TableName, cn, tran)
                cmd.ExecuteNonQuery()
                cmd = New OleDb.OleDbCommand(
                        "INSERT INTO " & TableName & " values(" & Values & ")", cn, tran)
                cmd.ExecuteNonQuery()
                tran.Commit()
            Else
                cmd = New OleDb.OleDbCommand(
                        "UPDATE " & TableName & " SET " & SetValues & " WHERE " & Where, cn)
                cmd.ExecuteNonQuery()
            End If
            RecordUpdate = True
        Catch
            ' Only the delete-and-insert branch has a transaction. If BeginTransaction itself
            ' threw, tran is still Nothing and no rollback is tried.
            If tran IsNot Nothing Then tran.Rollback()
            Cursor.Current = Cursors.Default
            Application.DoEvents()
            RecordUpdate = False
        End Try
    End Function
    '-------------------------------------------------------------------------------
    '　機　能：データベースをレコード取得する
    '　引　数：Arg1 （　）：OleDbConnectionオブジェクト
    '　　　　：Arg2 （　）：OleDbCommandオブジェクト
    '　　　　：Arg3 （　）：OleDbDataReaderオブジェクト
    '　　　　：Arg4 （　）：データベース名称
    '　　　　：Arg5 （　）：テーブル名
    '　　　　：Arg6 （　）：Where句　(未使用の場合="")
    '　　　　：Arg7 （Ｏ）：レコードカウント
    '　　　　：Arg8 （　）：処理名称
    '　戻り値：True=正常, False=異常
    '-------------------------------------------------------------------------------
    Function RecordGet(ByRef cn As OleDb.OleDbConnection,
                       ByRef cmd As OleDb.OleDbCommand,
                       ByRef dr As OleDb.OleDbDataReader,
                       ByVal DBName As String, ByVal TableName As String,
                       ByVal Where As String, ByRef RecCnt As Integer,
                       ByVal Sno As String) As Boolean
        Try
            ' RecCnt works as a cursor position: 0 runs the query and keeps the reader in the
            ' caller's dr, and any other value reuses that reader. The first call reads row 1 and
            ' leaves RecCnt at 1; the next reads row 2 and leaves 2.
            If RecCnt = 0 Then
                If Where = "" Then
                    cmd = New OleDb.OleDbCommand("SELECT * FROM " & TableName, cn)
                Else
                    cmd = New OleDb.OleDbCommand(
                         "SELECT * FROM " & TableName & " WHERE " & Where, cn)
                End If
                dr = cmd.ExecuteReader()
            End If

            ' The result of Read is not passed on, so True means only that nothing threw. Past the
            ' last row RecCnt still rises, so the caller must find the end by other means. The
            ' reader stays open after this call.
            dr.Read()
            RecCnt = RecCnt + 1
            RecordGet = True
        Catch
            Cursor.Current = Cursors.Default
            Application.DoEvents()
            RecordGet = False
        End Try
    End Function
    '-------------------------------------------------------------------------------
    '　機　能：レコードのサムを取る
    '　引　数：Arg1 （　）：OleDbConnectionオブジェクト
    '　　　　：Arg2 （　）：OleDbCommandオブジェクト
    '　　　　：Arg3 （　）：OleDbDataReaderオブジェクト
    '　　　　：Arg4 （　）：データベース名称
    '　　　　：Arg5 （　）：テーブル名
    '　　　　：Arg6 （　）：Where句　(未使用の場合="")
    '　　　　：Arg7 （Ｏ）：計
    '　　　　：Arg8 （　）：フィールド名称
    '　　　　：Arg9 （　）：処理名称
    '　戻り値：True=正常, False=異常
    '-------------------------------------------------------------------------------
    Function RecordSum(ByRef cn As OleDb.OleDbConnection,
                       ByRef cmd As OleDb.OleDbCommand,
                       ByRef dr As OleDb.OleDbDataReader,
                       ByVal DBName As String, ByVal TableName As String,
                       ByVal Where As String, ByRef Gokei As Integer,
                       ByRef Fld As String,
                       ByVal Sno As String) As Boolean
        Try
            If Where = "" Then
                cmd = New OleDb.OleDbCommand("SELECT SUM(" & Fld & ") FROM " & TableName, cn)
            Else
                cmd = New OleDb.OleDbCommand(
                         "SELECT SUM(" & Fld & ") FROM " & TableName & " WHERE " & Where, cn)
            End If
            ' Set before the query, so a failed query, or a SUM over no rows (which gives NULL),
            ' leaves 0.
            Gokei = 0
            ' The query runs twice, once for the NULL test and once for the value. CInt rounds a
            ' fractional sum to the nearest integer, taking the even one at .5, and throws past
            ' the Integer range, which returns False.
            If Not IsDBNull(cmd.ExecuteScalar()) Then
                Gokei = CInt(cmd.ExecuteScalar())
            End If
            RecordSum = True
        Catch
            Cursor.Current = Cursors.Default
            Application.DoEvents()
            RecordSum = False
        End Try
    End Function

    '-------------------------------------------------------------------------------
    '　機　能：テーブルの重複を排除したレコード数を取得する
    '　引　数：Arg1 （　）：OleDbConnectionオブジェクト
    '　　　　：Arg2 （　）：OleDbCommandオブジェクト
    '　　　　：Arg3 （　）：OleDbDataReaderオブジェクト
    '　　　　：Arg4 （　）：データベース名称
    '　　　　：Arg5 （　）：テーブル名
    '　　　　：Arg6 （　）：Where句(最初のWHEREは不要)
    '　　　　：Arg7 （　）：Field　ここで指定したFieldの重複排除した件数を返す
    '　　　　：Arg8 （Ｏ）：レコード数
    '　　　　：Arg9 （　）：処理名称
    '　戻り値：True=正常, False=異常
    '-------------------------------------------------------------------------------
    Function RecordDistinctCountGet(ByRef cn As OleDb.OleDbConnection,
                            ByRef cmd As OleDb.OleDbCommand,
                            ByRef dr As OleDb.OleDbDataReader,
                            ByVal DBName As String, ByVal TableName As String,
                            ByVal Where As String, ByVal Fld As String,
                            ByRef RecordCount As Integer, ByVal Sno As String) As Boolean
        Try
            Dim SqlStr As String

            ' For Fld MAddr with values a, a, b and NULL, the inner query gives a, b and NULL.
            ' COUNT(MAddr) skips the NULL, giving 2.
            SqlStr = "SELECT COUNT(" & Fld & ") FROM (SELECT DISTINCT "
            SqlStr = SqlStr & Fld & " FROM " & TableName
            If Where <> "" Then
                SqlStr = SqlStr & " WHERE " & Where
            End If
            ' The closing parenthesis ends the subquery, so Where filters the rows before DISTINCT
            ' is applied.
            cmd = New OleDb.OleDbCommand(SqlStr & ")", cn)
            RecordCount = CInt(cmd.ExecuteScalar())
            RecordDistinctCountGet = True
        Catch
            Cursor.Current = Cursors.Default
            Application.DoEvents()
            RecordDistinctCountGet = False
        End Try
    End Function


    '-------------------------------------------------------------------------------
    '　機　能：テーブルのDistinctレコードを取得する
    '　引　数：Arg1 （　）：OleDbConnectionオブジェクト
    '　　　　：Arg2 （　）：OleDbCommandオブジェクト
    '　　　　：Arg3 （　）：OleDbDataReaderオブジェクト
    '　　　　：Arg4 （　）：データベース名称
    '　　　　：Arg5 （　）：テーブル名
    '　　　　：Arg6 （　）：Where句　(未使用の場合="")
    '　　　　：Arg7 （　）：Field
    '　　　　：Arg8 （　）：レコードカウント
    '　　　　：Arg9 （　）：処理名称
    '　戻り値：True=正常, False=異常
    '-------------------------------------------------------------------------------
    Function RecordDistinctGet(ByRef cn As OleDb.OleDbConnection,
                       ByRef cmd As OleDb.OleDbCommand,
                       ByRef dr As OleDb.OleDbDataReader,
                       ByVal DBName As String, ByVal TableName As String,
                       ByVal Where As String, ByVal Fld As String, ByRef RecCnt As Integer,
                       ByVal Sno As String) As Boolean
        Try
            ' Follows the same cursor rule as RecordGet: RecCnt 0 opens the reader into dr, and
            ' later calls advance it by one row. Each row holds the single column Fld, once per
            ' distinct value, in no set order, since no ORDER BY is given.
            If RecCnt = 0 Then
                Dim SqlStr As String
                SqlStr = "SELECT " & Fld & " FROM (SELECT DISTINCT "
                SqlStr = SqlStr & Fld & " FROM " & TableName
                If Where = "" Then
                    cmd = New OleDb.OleDbCommand(SqlStr & ")", cn)
                Else
                    cmd = New OleDb.OleDbCommand(SqlStr &
                         " WHERE " & Where & ")", cn)
                End If

                dr = cmd.ExecuteReader()
            End If

            ' As in RecordGet, the result of Read is not passed on and the reader is left open.
            dr.Read()
            RecCnt = RecCnt + 1
            RecordDistinctGet = True
        Catch
            Cursor.Current = Cursors.Default
            Application.DoEvents()
            RecordDistinctGet = False
        End Try
    End Function
    '********************************************************************
    '　機能：ディレクトリの削除。ただし読み取り専用ファイルも対象
    '　引数：String dir:削除したいディレクトリへのパス。「\」で終わってもOK
    '　戻値：なし
    'ディレクトリ内の「読み取り専用属性」をなくしてから削除。
    Sub DeleteDirectory(ByVal dir As String)
        Dim dirInfo As DirectoryInfo

        'ディレクトリが存在しないときは何もしない
        If System.IO.Directory.Exists(dir) = False Then
            Exit Sub
        End If

        ' Read-only attributes are cleared over the whole tree before the recursive Delete, which
        ' would otherwise stop at a read-only file.
        dirInfo = New System.IO.DirectoryInfo(dir)

        'ReadOnly属性を消す
        RemoveReadonlyAttribute(dirInfo)

        'ディレクトリを削除
        dirInfo.Delete(True)
    End Sub
    '********************************************************************
    '　機能　：指定されたディレクトリにある読み取り専用ファイルの
    '        　読み取り専用属性を消す
    '　引数　：System.IO.DirectoryInfo dirInfo（読み取り専用属性を
    '        　消したいファイルを含むDirectoryInfo）
    '　戻り値：なし
    'ディレクトリ内の「読み取り専用属性」をなくす
    Sub RemoveReadonlyAttribute(ByVal dirInfo As DirectoryInfo)
        Dim fileInfo As FileInfo
        Dim subDirInfo As DirectoryInfo

        'ReadOnly属性を消す
        If (dirInfo.Attributes And FileAttributes.ReadOnly) = FileAttributes.ReadOnly Then
            ' Setting Normal replaces every attribute, not only ReadOnly, so a read-only item that
            ' was also hidden loses Hidden too. Items that are not read-only keep their
            ' attributes.
            dirInfo.Attributes = FileAttributes.Normal
        End If

        'ファイルの読み取り専用属性を消す
        For Each fileInfo In dirInfo.GetFiles()
            If (fileInfo.Attributes And FileAttributes.ReadOnly) = FileAttributes.ReadOnly Then
                fileInfo.Attributes = FileAttributes.Normal
            End If
        Next fileInfo

        '下位のディレクトリのReadOnly属性を消す
        For Each subDirInfo In dirInfo.GetDirectories()
            ' Recurses depth first into each subdirectory, so files at every depth are reached
            ' before DeleteDirectory deletes the tree.
            RemoveReadonlyAttribute(subDirInfo)
        Next subDirInfo

    End Sub

    ''' <summary>
    ''' Cuts a substring by Shift_JIS bytes. Start is the 1-based first byte and Length the byte
    ''' count, with 0 meaning to the end.
    ''' </summary>
    Function MidB(ByVal str As String, ByVal Start As Integer, Optional ByVal Length As Integer = 0) As String
        Dim b As Byte()
        Dim byteLen As Integer
        Dim newStr As String
        Dim newByteLen As Integer

        If str = "" Then
            Return ""
        End If

        ' Counts the bytes from Start to the end. For "ABCDE" (5 bytes) and Start 2 this is 5 - 2
        ' + 1 = 4, so a Length of 0 or of 10 becomes 4, and the copy takes bytes 2 to 5, giving
        ' "BCDE". A Start past the last byte leaves 0 or less, and the call then throws.
        byteLen = System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(str) - Start + 1
        If Length = 0 OrElse Length > byteLen Then Length = byteLen

        '部分文字列の取り出し
        With System.Text.Encoding.GetEncoding("Shift-JIS")
            '文字列をバイト配列にする
            b = .GetBytes(str)
            'Lengthバイトの配列を用意する
            Dim b2(Length - 1) As Byte
            '指定されたカウント分だけ中間にコピー
            Array.Copy(b, Start - 1, b2, 0, Length)
            'バイト配列をShiftJISとし、文字列（部分文字列）に戻す
            newStr = .GetString(b2)
        End With

        newByteLen = System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(newStr)
        ' Drops the last character when its code is 0, or when the result re-encodes to exactly
        ' one byte more than Length, which can happen when the cut splits a two-byte character.
        If Asc(Right(newStr, 1)) = 0 Then
            Return newStr.Substring(0, newStr.Length - 1)
        ElseIf Length = newByteLen - 1 Then
            Return newStr.Substring(0, newStr.Length - 1)
        End If

        Return newStr
    End Function
    '********************************************************************
    '　機能：ExeNameを実行中の他のプロセスの有無（自身は数えない）
    '　戻値：True=実行中, ProcessID=見つかったプロセスのID
    'Under Mono every other managed process is named "mono-sgen", not after its assembly as under
    'Windows, so a running copy is found by its command line, which names its .exe. Windows has no
    '/proc, so nothing is found there and the ProcessName checks stay as they are.
    Function CmdLineAliveCheck(ByVal ExeName As String, Optional ByRef ProcessID As Integer = 0) As Boolean
        ' Checks every process the system lists, skipping this one. A read failure, such as for a
        ' process that has already ended or where /proc does not exist, is caught, and the next
        ' process is tried.
        For Each myProcess As Process In Process.GetProcesses()
            Try
                ' NUL separators become slashes and a slash is put in front. For the command line
                ' mono, /opt/x/App.exe the text is /mono//opt/x/App.exe/, which contains
                ' /App.exe/, while a process of MyApp.exe would not match. The match is ordinal,
                ' so case counts.
                If myProcess.Id <> Process.GetCurrentProcess.Id AndAlso ("/" & File.ReadAllText("/proc/" & myProcess.Id & "/cmdline").Replace(Chr(0), "/")).Contains("/" & ExeName & "/") Then
                    ' ProcessID is set only on a match and otherwise keeps the caller's value; the
                    ' first match ends the search.
                    ProcessID = myProcess.Id
                    Return True
                End If
            Catch
            End Try
        Next
        Return False
    End Function


End Module
