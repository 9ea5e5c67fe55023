' Starts the program: it stops if another copy is already running, records the startup paths, and
' loads registration and trial state from the registry. It then shows a splash screen, copies the
' WatchTable and NoticeTable rows into the ReceiveAddr and SendAddr arrays, and runs the main
' form. Order matters here. RegCheck sets IYear, IMonth and IDay before PwdChk reads them, and the
' database is opened, read and closed before the main form is created. A failing database helper
' ends the process with End. The module also builds SQL column and value lists for both tables,
' and starts or stops an external process, waiting until its running state matches.
Option Explicit On

Module MailgaMail

    ''' <summary>
    ''' STAThread is required for Windows Forms. GetProcessesByName also returns this process, so
    ''' UBound is 0 (False) when only one copy runs. With a second copy it is 1 or more, which
    ''' counts as True, so the message is shown and startup ends.
    ''' </summary>
    <STAThread()> _
    Sub main()
        '多重起動チェック
        ' Under Mono the other copy is found by its command line (CmdLineAliveCheck).
        If UBound(System.Diagnostics.Process.GetProcessesByName(System.Diagnostics.Process.GetCurrentProcess.ProcessName)) OrElse CmdLineAliveCheck("MailgaMail.exe") Then
            MsgBox(DataArea.Msg1, MsgBoxStyle.OkOnly, DataArea.Title)
            End
        End If

        DataArea.Title1 = DataArea.Title
        DataArea.APPath = System.Windows.Forms.Application.StartupPath
        ' DBPath is the .mgm file in the program folder and is the path passed to every database
        ' helper below.
        DataArea.DBPath = System.Windows.Forms.Application.StartupPath & "\" & "MailgaMail.mgm"

        '登録状況のチェック
        RegCheck()

        ' The splash is shown before the database reads, so it stays visible while the tables
        ' load.
        Splash.Show()
        ' Under Mono a form is painted only once its window's events are handled, which Refresh
        ' does not do, and main has no message loop yet.
        System.Windows.Forms.Application.DoEvents()
        Splash.Refresh()

        ' データベースを開く
        If Not DBOpen(cn1, DBPath, "1") Then
            End
        End If

        '監視テーブルの問い合わせ (DBPATH/MailgaMail.mgm/WatchTable)
        WatchTableRead()
        '送信テーブルの問い合わせ (DBPATH/MailgaMail.mgm/NoticeTable)
        NoticeTableRead()

        ' データベースを閉じる
        If Not DBClose(cn1, "2") Then
            End
        End If

        'メインフォーム作成
        Dim MainForm As New frmMailgaMail
        ' Once the main form has been built, the splash stays up two more seconds. Application.Run
        ' then blocks until the main form closes.
        Threading.Thread.Sleep(2000)
        Splash.Close()
        System.Windows.Forms.Application.Run(MainForm)
    End
End Sub

#Region "初期化関連"
    '#########################################################################################################
    Sub WatchTableRead()
        ' Fills ReceiveAddr from WatchTable. ReceiveCnt comes from RecordCountGet, and each row
        ' comes through dr1 from RecordGet. Any helper failure ends the program.
        Dim RecNo As Integer, Idx As Integer

        '監視テーブルの問い合わせ (DBPATH/MailgaMail.mgm/WatchTable)
        If Not RecordCountGet(cn1, cmd1, dr1, DBPath, "WatchTable", "", ReceiveCnt, "3") Then
            End
        End If
        ' With zero records the array is not resized and is left as it was.
        If ReceiveCnt > 0 Then
            ' ReDim to ReceiveCnt gives indices 0 to ReceiveCnt, and the loop fills 1 to
            ' ReceiveCnt, so slot 0 is not filled. For example, 3 records give 4 slots, and
            ' entries 1 to 3 are used.
            ReDim ReceiveAddr(ReceiveCnt)
            RecNo = 0
            For Idx = 1 To ReceiveCnt
                If Not RecordGet(cn1, cmd1, dr1, DBPath, "WatchTable", "", RecNo, "4") Then
                    End
                End If
                With ReceiveAddr(Idx)
                    ' Column ordinals 0 to 12 must match the field order written by
                    ' SetRFieldsValues. Nullable text columns become "" on DBNull, which mirrors
                    ' the writers turning "" into NULL.
                    If Not dr1.IsDBNull(0) Then .MAddr = dr1.GetString(0) Else .MAddr = ""
                    If Not dr1.IsDBNull(1) Then .POP = dr1.GetString(1) Else .POP = ""
                    If Not dr1.IsDBNull(2) Then .Acct = dr1.GetString(2) Else .Acct = ""
                    If Not dr1.IsDBNull(3) Then .Pwd = dr1.GetString(3) Else .Pwd = ""
                    ' Boolean, integer and date columns are read without a DBNull check.
                    .ReceiveStatus = dr1.GetBoolean(4)
                    .Intvl = dr1.GetInt32(5)
                    .SenderAddr = dr1.GetBoolean(6)
                    If Not dr1.IsDBNull(7) Then .SMTP = dr1.GetString(7) Else .SMTP = ""
                    .SendMethod = dr1.GetBoolean(8)
                    If Not dr1.IsDBNull(9) Then .SendSentence = dr1.GetString(9) Else .SendSentence = ""
                    If Not dr1.IsDBNull(10) Then .SenderName = dr1.GetString(10) Else .SenderName = ""
                    .WatchTime = dr1.GetDateTime(11)
                    .AttachSend = dr1.GetBoolean(12)
                    ' The reserve fields are not loaded from the row. They are reset, and the two
                    ' date fields take the current time.
                    .ReserveS1 = "" : .ReserveS2 = "" : .ReserveI1 = 0 : .ReserveI2 = 0
                    .ReserveB1 = False : .ReserveB2 = False : .ReserveD1 = Now : .ReserveD2 = Now
                End With
            Next
        End If
    End Sub

    '#########################################################################################################
    Sub NoticeTableRead()
        ' Same pattern as WatchTableRead, for NoticeTable into SendAddr. Slot 0 is again not
        ' filled, and columns 0 to 4 follow the order in SetsFieldsValues.
        Dim RecNo As Integer, Idx As Integer

        '送信テーブルの問い合わせ (DBPATH/MailgaMail.mgm/NoticeTable)
        If Not RecordCountGet(cn1, cmd1, dr1, DBPath, "NoticeTable", "", SendCnt, "5") Then
            End
        End If
        If SendCnt > 0 Then
            ReDim SendAddr(SendCnt)
            RecNo = 0
            For Idx = 1 To SendCnt
                If Not RecordGet(cn1, cmd1, dr1, DBPath, "NoticeTable", "", RecNo, "6") Then
                    End
                End If
                With SendAddr(Idx)
                    ' Only MAddr is nullable here. The other four columns are read directly by
                    ' type.
                    If Not dr1.IsDBNull(0) Then .MAddr = dr1.GetString(0) Else .MAddr = ""
                    .SendStatus = dr1.GetBoolean(1)
                    .Kind = dr1.GetInt32(2)
                    .NoticeTime = dr1.GetDateTime(3)
                    .NoticeNo = dr1.GetInt32(4)
                    .ReserveS1 = "" : .ReserveS2 = "" : .ReserveI1 = 0 : .ReserveI2 = 0
                    .ReserveB1 = False : .ReserveB2 = False : .ReserveD1 = Now : .ReserveD2 = Now
                End With
            Next
        End If
    End Sub
#End Region

#Region "登録マニュアル関連"
    '#########################################################################################################
    Private Sub RegCheck()
        ' Reads registration state from HKLM\Software\MailgaMail. On first run it stores the
        ' current year, month and day spread across XPOS, YPOS and SHeight, and later recovers
        ' them as IYear, IMonth and IDay. If no valid code is stored in SWidth, it sets OverDue
        ' once 30 days have passed since that stored day.
        Dim strTmp As String, Day As Integer, Month As Integer, Year As Integer, strTmp2 As String, wDate As Date
        ' The flags are reset first, so every path below starts unregistered and not overdue.
        OverDue = False
        RegMode = False
        RegName = ""
        ModeStatus = 0
        '登録状況のチェック
        strTmp = GetReg("Software\MailgaMail", "ModeStatus")
        ' If ModeStatus is missing, the default 0 is written so later reads find it.
        If strTmp <> "" Then
            ModeStatus = Integer.Parse(strTmp)
        Else
            SetReg("Software\MailgaMail", "ModeStatus", ModeStatus.ToString)
        End If
        strTmp = GetReg("Software\MailgaMail", "XPOS")
        If strTmp <> "" Then
            XPOS = Integer.Parse(strTmp)
        Else
            XPOS = Now.Year * 3 + 1357
            SetReg("Software\MailgaMail", "XPOS", XPOS.ToString)
        End If
        IYear = (XPOS - 1357) / 3
        strTmp = GetReg("Software\MailgaMail", "YPOS")
        If strTmp <> "" Then
            YPOS = Integer.Parse(strTmp)
        Else
            ' The month is stored as Month*&H89 (137) plus XPOS. For month 4, 548 is added to
            ' XPOS, and the line after recovers (YPOS-XPOS)/137 = 4.
            YPOS = Now.Month * &H89 + XPOS
            SetReg("Software\MailgaMail", "YPOS", YPOS.ToString)
        End If
        IMonth = (YPOS - XPOS) / &H89
        strTmp = GetReg("Software\MailgaMail", "SHeight")
        If strTmp <> "" Then
            SHeight = Integer.Parse(strTmp)
        Else
            ' The day is stored the same way with &H89 replaced by &H59 (89). For day 10, SHeight
            ' is XPOS+890, and IDay recovers 10.
            SHeight = Now.Day * &H59 + XPOS
            SetReg("Software\MailgaMail", "SHeight", SHeight.ToString)
        End If
        IDay = (SHeight - XPOS) / &H59
        strTmp = GetReg("Software\MailgaMail", "SWidth")
        If strTmp <> "" Then
            SWidth = Integer.Parse(strTmp)
            ' SWidth holds the registration code. A stored code that fails PwdChk is cleared and
            ' deleted, which returns the program to unregistered. A matching code marks it
            ' registered under the UID name.
            If PwdChk(SWidth) = False Then
                SWidth = 0
                MsgBox("登録情報が一致しません。壊れている可能性がありますので一度未登録に戻します。申し訳ありませんが再度登録をお願いします(M002)", MsgBoxStyle.OkOnly, "メールが参る！")
                DeleteReg("Software\MailgaMail", "SWidth")
            Else
                RegName = GetReg("Software\MailgaMail", "UID")
                RegMode = True
            End If
        Else
            SWidth = 0
        End If
        ' The trial check runs only when no valid code is present, whether the code was absent,
        ' rejected or stored as 0.
        If SWidth = 0 Then
            Year = (XPOS - 1357) / 3
            Month = (YPOS - XPOS) / &H89
            Day = (SHeight - XPOS) / &H59
            strTmp2 = Year.ToString & "/" & Month.ToString & "/" & Day.ToString
            wDate = Date.Parse(strTmp2)
            ' The stored day is rebuilt as "Y/M/D" text and parsed. Example: on the 29th day after
            ' it, day+30 is still later than today, so it is not overdue. On the 30th day the
            ' dates are equal, so OverDue becomes True.
            If wDate.AddDays(30).Date > Now.Date Then
                OverDue = False
            Else
                OverDue = True
            End If
            ' ModeStatus 3 is set only in memory here and is not written back to the registry.
            If OverDue Then ModeStatus = 3
        End If
    End Sub
    ''' <summary>
    ''' Accepts the code if it matches any of the four candidates built from PWDSeed(0) to
    ''' PWDSeed(3). Each candidate depends on IDay, IMonth and XPOS, so RegCheck must have set them
    ''' first.
    ''' </summary>
    Private Function PwdChk(ByVal SWidth As Integer) As Boolean
        Dim CorrectPWD As Integer, Idx As Integer
        PwdChk = False
        Idx = 0
        Do
            ' This is ((seed+IDay)*IMonth) Mod XPOS + 1, written with integer division \, so a
            ' candidate lies between 1 and XPOS. Example: seed+IDay = 10, IMonth = 3 and XPOS = 7
            ' give 30-28+1 = 3.
            CorrectPWD = (PWDSeed(Idx) + IDay) * IMonth - ((PWDSeed(Idx) + IDay) * IMonth \ XPOS) * XPOS + 1
            If SWidth = CorrectPWD Then
                PwdChk = True : Exit Do
            End If
            Idx = Idx + 1
        Loop Until Idx > 3
    End Function
#End Region

#Region "データベース関連"
    '#########################################################################################################
    Private Function SqlStr(ByVal Value As String) As String
        ' Doubles each single quote so the value can sit inside a '...' SQL literal. For example,
        ' it's becomes it''s.
        SqlStr = Replace(Value, "'", "''")
    End Function

    '#########################################################################################################
    Public Sub SetRFieldsValues(ByRef RFields As String, ByRef RValues As String, ByVal RAddr As ReceiveAddr_STR)
        ' Produces the 21-name column list for a WatchTable INSERT and appends the 21 matching
        ' values to RValues in the same order. RValues is appended to, so the caller must pass it
        ' empty.
        RFields = "MAddr, POP, Acct, Pwd, ReceiveStatus, Intvl, SenderAddr, SMTP, SendMethod, SendSentence, SenderName, WatchTime, AttachSend" & ", ReserveS1, ReserveS2, ReserveI1, ReserveI2, ReserveB1, ReserveB2, ReserveD1, ReserveD2"
        ' An empty string is written as NULL, and WatchTableRead turns NULL back into "".
        If RAddr.MAddr <> "" Then RValues = RValues & "'" & SqlStr(RAddr.MAddr) & "', " Else RValues = RValues & "NULL, "
        If RAddr.POP <> "" Then RValues = RValues & "'" & SqlStr(RAddr.POP) & "', " Else RValues = RValues & "NULL, "
        If RAddr.Acct <> "" Then RValues = RValues & "'" & SqlStr(RAddr.Acct) & "', " Else RValues = RValues & "NULL, "
        If RAddr.Pwd <> "" Then RValues = RValues & "'" & SqlStr(RAddr.Pwd) & "', " Else RValues = RValues & "NULL, "
        If RAddr.ReceiveStatus Then RValues = RValues & "TRUE, " Else RValues = RValues & "FALSE, "
        RValues = RValues & RAddr.Intvl.ToString & ", "
        If RAddr.SenderAddr Then RValues = RValues & "TRUE, " Else RValues = RValues & "FALSE, "
        If RAddr.SMTP <> "" Then RValues = RValues & "'" & SqlStr(RAddr.SMTP) & "', " Else RValues = RValues & "NULL, "
        If RAddr.SendMethod Then RValues = RValues & "TRUE, " Else RValues = RValues & "FALSE, "
        If RAddr.SendSentence <> "" Then RValues = RValues & "'" & SqlStr(RAddr.SendSentence) & "', " Else RValues = RValues & "NULL, "
        If RAddr.SenderName <> "" Then RValues = RValues & "'" & SqlStr(RAddr.SenderName) & "', " Else RValues = RValues & "NULL, "
        ' Format with an empty style gives the general date/time text, which is quoted as a
        ' literal.
        RValues = RValues & "'" & Format(RAddr.WatchTime, "") & "', "
        If RAddr.AttachSend Then RValues = RValues & "TRUE, " Else RValues = RValues & "FALSE, "
        ' The eight reserve columns always get NULL, 0, FALSE and the current time, whatever the
        ' record holds.
        RValues = RValues & "NULL, NULL, 0, 0, FALSE, FALSE, '" & Format(Now, "") & "', '" & Format(Now, "") & "'"
    End Sub

    '#########################################################################################################
    Public Sub RepRFieldsValues(ByRef RFields As String, ByRef RValues As String, ByVal RAddr As ReceiveAddr_STR)
        ' Builds a SET list of "column = value" pairs for updating a WatchTable row, with the same
        ' value rules as SetRFieldsValues. It also appends to RValues, so the caller passes it
        ' empty.
        RFields = "MAddr, POP, Acct, Pwd, ReceiveStatus, Intvl, SenderAddr, SMTP, SendMethod, SendSentence, SenderName, WatchTime, AttachSend" & ", ReserveS1, ReserveS2, ReserveI1, ReserveI2, ReserveB1, ReserveB2, ReserveD1, ReserveD2"
        RValues = RValues & "MAddr = "
        If RAddr.MAddr <> "" Then RValues = RValues & "'" & SqlStr(RAddr.MAddr) & "', " Else RValues = RValues & "NULL, "
        RValues = RValues & "POP = "
        If RAddr.POP <> "" Then RValues = RValues & "'" & SqlStr(RAddr.POP) & "', " Else RValues = RValues & "NULL, "
        RValues = RValues & "Acct = "
        If RAddr.Acct <> "" Then RValues = RValues & "'" & SqlStr(RAddr.Acct) & "', " Else RValues = RValues & "NULL, "
        RValues = RValues & "Pwd = "
        If RAddr.Pwd <> "" Then RValues = RValues & "'" & SqlStr(RAddr.Pwd) & "', " Else RValues = RValues & "NULL, "
        RValues = RValues & "ReceiveStatus = "
        If RAddr.ReceiveStatus Then RValues = RValues & "TRUE, " Else RValues = RValues & "FALSE, "
        RValues = RValues & "Intvl = "
        RValues = RValues & RAddr.Intvl.ToString & ", "
        RValues = RValues & "SenderAddr = "
        If RAddr.SenderAddr Then RValues = RValues & "TRUE, " Else RValues = RValues & "FALSE, "
        RValues = RValues & "SMTP = "
        If RAddr.SMTP <> "" Then RValues = RValues & "'" & SqlStr(RAddr.SMTP) & "', " Else RValues = RValues & "NULL, "
        RValues = RValues & "SendMethod = "
        If RAddr.SendMethod Then RValues = RValues & "TRUE, " Else RValues = RValues & "FALSE, "
        RValues = RValues & "SendSentence = "
        If RAddr.SendSentence <> "" Then RValues = RValues & "'" & SqlStr(RAddr.SendSentence) & "', " Else RValues = RValues & "NULL, "
        RValues = RValues & "SenderName = "
        If RAddr.SenderName <> "" Then RValues = RValues & "'" & SqlStr(RAddr.SenderName) & "', " Else RValues = RValues & "NULL, "
        RValues = RValues & "WatchTime = "
        RValues = RValues & "'" & Format(RAddr.WatchTime, "") & "', "
        RValues = RValues & "AttachSend = "
        If RAddr.AttachSend Then RValues = RValues & "TRUE, " Else RValues = RValues & "FALSE, "
        ' The reserve columns are overwritten with fixed values on every update.
        RValues = RValues & "ReserveS1= NULL, ReserveS2= NULL, ReserveI1= 0, ReserveI2= 0, ReserveB1= FALSE, ReserveB2= FALSE"
        RValues = RValues & ", ReserveD1= '" & Format(Now, "") & "', ReserveD2= '" & Format(Now, "") & "'"
    End Sub

    '#########################################################################################################
    Public Sub SetsFieldsValues(ByRef SFields As String, ByRef SValues As String, ByVal SAddr As SendAddr_STR)
        ' Builds the INSERT lists for NoticeTable, 13 columns and 13 values in matching order.
        ' Five come from SAddr, and the eight reserve values are fixed.
        SFields = "MAddr, SendStatus, Kind, NoticeTime, NoticeNo, ReserveS1, ReserveS2, ReserveI1, ReserveI2, ReserveB1, ReserveB2, ReserveD1, ReserveD2"
        If SAddr.MAddr <> "" Then SValues = SValues & "'" & SqlStr(SAddr.MAddr) & "', " Else SValues = SValues & "NULL, "
        If SAddr.SendStatus Then SValues = SValues & "TRUE, " Else SValues = SValues & "FALSE, "
        SValues = SValues & SAddr.Kind.ToString & ", "
        SValues = SValues & "'" & Format(SAddr.NoticeTime, "") & "', "
        SValues = SValues & SAddr.NoticeNo.ToString
        SValues = SValues & ", NULL, NULL, 0, 0, FALSE, FALSE, '" & Format(Now, "") & "', '" & Format(Now, "") & "'"
    End Sub
#End Region
#Region "Process操作"
    '#########################################################################################################
    Public Function ProcessAliveCheck(ByRef myName As String, ByVal ExeLength As Integer, ByRef ProcessID As Integer) As Boolean
        ' Looks for a running process whose name is myName without its last four characters. It
        ' returns True and sets ProcessID to the first match. If no name matches, it falls back to
        ' CmdLineAliveCheck.
        Dim myProcess As Process
        Dim GetProcesses As Process() = Process.GetProcesses()
        ProcessAliveCheck = False
        For Each myProcess In GetProcesses
            ' ExeLength is expected to be the length of myName. For example, "MailgaMail.exe" has
            ' length 14, so Mid keeps 10 characters, "MailgaMail", which is compared to
            ' ProcessName.
            If myProcess.ProcessName = Mid(myName, 1, ExeLength - 4) Then
                ProcessID = myProcess.Id
                ProcessAliveCheck = True : Exit For
            End If
        Next myProcess
        ' Under Mono the process is found by its command line instead (CmdLineAliveCheck).
        If Not ProcessAliveCheck Then ProcessAliveCheck = CmdLineAliveCheck(myName, ProcessID)

    End Function
    ''' <summary>
    ''' Brings the named program to the running state given by Fork. True starts Dvn, and False
    ''' kills the process found by ProcessAliveCheck.
    ''' </summary>
    Public Sub ProcessFork(ByVal Fork As Boolean, ByVal Dvn As String, ByVal ExeName As String)
        Dim I As Integer, JID As Integer

        ' If the process is already in the wanted state, nothing is done.
        If ProcessAliveCheck(ExeName, ExeName.Length, JID) = Fork Then Exit Sub

        If Fork Then
            Process.Start(Dvn)
        Else
            ' If the process cannot be found by its ID or cannot be killed, the error jumps past
            ' the kill to the waiting loop.
            On Error GoTo ErrSkip
            Dim myProcess As Process = Process.GetProcessById(JID)
            myProcess.Kill()
        End If
ErrSkip:

        ' Polls up to 10 times, 100 ms apart (about one second). It returns early once the state
        ' matches, and returns silently if it never does.
        For I = 1 To 10
            If ProcessAliveCheck(ExeName, ExeName.Length, JID) = Fork Then Exit Sub
            System.Threading.Thread.Sleep(100)
        Next
    End Sub
#End Region
End Module

Namespace My.Resources

    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "2.0.0.0"), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(), _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        '<summary>
        '  Returns the cached ResourceManager instance used by this class.
        '</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                ' The ResourceManager is created on first access and cached. Later calls return
                ' the same instance.
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("MailgaMail.Resources", GetType(Resources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property

        '<summary>
        '  Overrides the current thread's CurrentUICulture property for all
        '  resource lookups using this strongly typed resource class.
        '</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                ' A null culture makes lookups use the current thread's UI culture.
                Return resourceCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property
    End Module
End Namespace


Namespace My

    <Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "8.0.0.0"), _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        ''' <summary>
        ''' The single shared settings instance is wrapped by Synchronized for use from several
        ''' threads.
        ''' </summary>
        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings), MySettings)

#Region "My.Settings Auto-Save Functionality"
#If _MyType = "WindowsForms" Then
        Private Shared addedHandler As Boolean

        Private Shared addedHandlerLockObject As New Object

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Private Shared Sub AutoSaveSettings(ByVal sender As Global.System.Object, ByVal e As Global.System.EventArgs)
            If My.Application.SaveMySettingsOnExit Then
                My.Settings.Save()
            End If
        End Sub
#End If
#End Region

        Public Shared ReadOnly Property [Default]() As MySettings
            Get

#If _MyType = "WindowsForms" Then
                   ' Double-checked locking adds the Shutdown handler once, even if Default is
                   ' first read on two threads together.
                   If Not addedHandler Then
                        SyncLock addedHandlerLockObject
                            If Not addedHandler Then
                                AddHandler My.Application.Shutdown, AddressOf AutoSaveSettings
                                addedHandler = True
                            End If
                        End SyncLock
                    End If
#End If
                Return defaultInstance
            End Get
        End Property
    End Class
End Namespace

Namespace My

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()> _
    Friend Module MySettingsProperty

        <Global.System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")> _
        Friend ReadOnly Property Settings() As Global.MailgaMail.My.MySettings
            Get
                ' My.Settings always returns the same shared instance from MySettings.Default.
                Return Global.MailgaMail.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
