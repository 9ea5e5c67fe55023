<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmReceiveEdit
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmReceiveEdit))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.txtIntvl = New System.Windows.Forms.TextBox
        Me.txtPOP = New System.Windows.Forms.TextBox
        Me.txtPWD = New System.Windows.Forms.TextBox
        Me.txtAcct = New System.Windows.Forms.TextBox
        Me.chkAttach = New System.Windows.Forms.CheckBox
        Me.GroupBox6 = New System.Windows.Forms.GroupBox
        Me.txtCrypt = New System.Windows.Forms.TextBox
        Me.RBCrypt = New System.Windows.Forms.RadioButton
        Me.RBRe = New System.Windows.Forms.RadioButton
        Me.txtName = New System.Windows.Forms.TextBox
        Me.txtSMTP = New System.Windows.Forms.TextBox
        Me.txtMAddr = New System.Windows.Forms.TextBox
        Me.chkSender = New System.Windows.Forms.CheckBox
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Button2 = New System.Windows.Forms.Button
        Me.Button1 = New System.Windows.Forms.Button
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.GroupBox6.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtIntvl
        '
        Me.txtIntvl.BackColor = System.Drawing.Color.Cyan
        Me.txtIntvl.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtIntvl.Location = New System.Drawing.Point(93, 138)
        Me.txtIntvl.Name = "txtIntvl"
        Me.txtIntvl.Size = New System.Drawing.Size(49, 19)
        Me.txtIntvl.TabIndex = 40
        Me.txtIntvl.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ToolTip1.SetToolTip(Me.txtIntvl, "メール到着の監視間隔を" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "分で指定します。")
        '
        'txtPOP
        '
        Me.txtPOP.BackColor = System.Drawing.Color.Cyan
        Me.txtPOP.Location = New System.Drawing.Point(93, 112)
        Me.txtPOP.MaxLength = 255
        Me.txtPOP.Name = "txtPOP"
        Me.txtPOP.Size = New System.Drawing.Size(214, 19)
        Me.txtPOP.TabIndex = 35
        Me.ToolTip1.SetToolTip(Me.txtPOP, "受信に使用するPOPサーバーを指定します。")
        '
        'txtPWD
        '
        Me.txtPWD.BackColor = System.Drawing.Color.Cyan
        Me.txtPWD.Location = New System.Drawing.Point(93, 80)
        Me.txtPWD.MaxLength = 255
        Me.txtPWD.Name = "txtPWD"
        Me.txtPWD.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPWD.Size = New System.Drawing.Size(214, 19)
        Me.txtPWD.TabIndex = 32
        Me.ToolTip1.SetToolTip(Me.txtPWD, "パスワードを指定します。")
        '
        'txtAcct
        '
        Me.txtAcct.BackColor = System.Drawing.Color.Cyan
        Me.txtAcct.Location = New System.Drawing.Point(93, 50)
        Me.txtAcct.MaxLength = 255
        Me.txtAcct.Name = "txtAcct"
        Me.txtAcct.Size = New System.Drawing.Size(214, 19)
        Me.txtAcct.TabIndex = 30
        Me.ToolTip1.SetToolTip(Me.txtAcct, "ユーザアカウントを指定します。")
        '
        'chkAttach
        '
        Me.chkAttach.AutoSize = True
        Me.chkAttach.Location = New System.Drawing.Point(36, 196)
        Me.chkAttach.Name = "chkAttach"
        Me.chkAttach.Size = New System.Drawing.Size(115, 16)
        Me.chkAttach.TabIndex = 30
        Me.chkAttach.Text = "添付ファイルも送信"
        Me.ToolTip1.SetToolTip(Me.chkAttach, "添付ファイルも送信する場合、" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "チェックにマークをつけます。")
        Me.chkAttach.UseVisualStyleBackColor = True
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.txtCrypt)
        Me.GroupBox6.Controls.Add(Me.RBCrypt)
        Me.GroupBox6.Controls.Add(Me.RBRe)
        Me.GroupBox6.Location = New System.Drawing.Point(64, 46)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(243, 102)
        Me.GroupBox6.TabIndex = 27
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "本文送信方法"
        Me.ToolTip1.SetToolTip(Me.GroupBox6, "本文リクエスト時の" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "リクエスト方法を指定します。")
        '
        'txtCrypt
        '
        Me.txtCrypt.BackColor = System.Drawing.Color.LightGray
        Me.txtCrypt.Location = New System.Drawing.Point(21, 40)
        Me.txtCrypt.MaxLength = 255
        Me.txtCrypt.Multiline = True
        Me.txtCrypt.Name = "txtCrypt"
        Me.txtCrypt.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtCrypt.Size = New System.Drawing.Size(210, 46)
        Me.txtCrypt.TabIndex = 2
        '
        'RBCrypt
        '
        Me.RBCrypt.AutoSize = True
        Me.RBCrypt.Location = New System.Drawing.Point(87, 17)
        Me.RBCrypt.Name = "RBCrypt"
        Me.RBCrypt.Size = New System.Drawing.Size(116, 16)
        Me.RBCrypt.TabIndex = 1
        Me.RBCrypt.Text = "下記暗号文を送信"
        Me.RBCrypt.UseVisualStyleBackColor = True
        '
        'RBRe
        '
        Me.RBRe.AutoSize = True
        Me.RBRe.Checked = True
        Me.RBRe.Location = New System.Drawing.Point(16, 16)
        Me.RBRe.Name = "RBRe"
        Me.RBRe.Size = New System.Drawing.Size(69, 16)
        Me.RBRe.TabIndex = 0
        Me.RBRe.TabStop = True
        Me.RBRe.Text = "返信で可"
        Me.RBRe.UseVisualStyleBackColor = True
        '
        'txtName
        '
        Me.txtName.BackColor = System.Drawing.Color.LightGray
        Me.txtName.Location = New System.Drawing.Point(93, 161)
        Me.txtName.MaxLength = 255
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(214, 19)
        Me.txtName.TabIndex = 18
        Me.ToolTip1.SetToolTip(Me.txtName, "送信先へメールの受信を通知する際の" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "送信者名（省略可）を指定します。")
        '
        'txtSMTP
        '
        Me.txtSMTP.BackColor = System.Drawing.Color.LightGray
        Me.txtSMTP.Location = New System.Drawing.Point(93, 21)
        Me.txtSMTP.MaxLength = 255
        Me.txtSMTP.Name = "txtSMTP"
        Me.txtSMTP.Size = New System.Drawing.Size(214, 19)
        Me.txtSMTP.TabIndex = 24
        Me.ToolTip1.SetToolTip(Me.txtSMTP, "送信に使用するSMTPサーバーを指定します。")
        '
        'txtMAddr
        '
        Me.txtMAddr.BackColor = System.Drawing.Color.Cyan
        Me.txtMAddr.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtMAddr.Location = New System.Drawing.Point(93, 18)
        Me.txtMAddr.MaxLength = 255
        Me.txtMAddr.Name = "txtMAddr"
        Me.txtMAddr.ReadOnly = True
        Me.txtMAddr.Size = New System.Drawing.Size(214, 19)
        Me.txtMAddr.TabIndex = 29
        '
        'chkSender
        '
        Me.chkSender.AutoSize = True
        Me.chkSender.BackColor = System.Drawing.Color.Transparent
        Me.chkSender.Location = New System.Drawing.Point(13, 181)
        Me.chkSender.Name = "chkSender"
        Me.chkSender.Size = New System.Drawing.Size(310, 16)
        Me.chkSender.TabIndex = 36
        Me.chkSender.Text = "受信通知元アドレスと本文送信リクエスト受信アドレスに指定"
        Me.chkSender.UseVisualStyleBackColor = False
        '
        'GroupBox2
        '
        Me.GroupBox2.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox2.Controls.Add(Me.txtIntvl)
        Me.GroupBox2.Controls.Add(Me.Label9)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.txtPOP)
        Me.GroupBox2.Controls.Add(Me.txtPWD)
        Me.GroupBox2.Controls.Add(Me.txtAcct)
        Me.GroupBox2.Controls.Add(Me.txtMAddr)
        Me.GroupBox2.Controls.Add(Me.Label8)
        Me.GroupBox2.Controls.Add(Me.Label7)
        Me.GroupBox2.Controls.Add(Me.Label6)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Location = New System.Drawing.Point(13, 9)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(321, 166)
        Me.GroupBox2.TabIndex = 35
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "受信元設定情報"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(148, 141)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(29, 12)
        Me.Label9.TabIndex = 39
        Me.Label9.Text = "分毎"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(34, 141)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(53, 12)
        Me.Label5.TabIndex = 37
        Me.Label5.Text = "監視間隔"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(58, 83)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(29, 12)
        Me.Label8.TabIndex = 36
        Me.Label8.Text = "PWD"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(38, 53)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(49, 12)
        Me.Label7.TabIndex = 34
        Me.Label7.Text = "アカウント"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(60, 115)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(27, 12)
        Me.Label6.TabIndex = 33
        Me.Label6.Text = "POP"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(18, 21)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(69, 12)
        Me.Label4.TabIndex = 31
        Me.Label4.Text = "メールアドレス"
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(192, 439)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(114, 20)
        Me.Button2.TabIndex = 39
        Me.Button2.Text = "キャンセル"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(41, 439)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(114, 20)
        Me.Button1.TabIndex = 38
        Me.Button1.Text = "OK"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox3.Controls.Add(Me.chkAttach)
        Me.GroupBox3.Controls.Add(Me.Label3)
        Me.GroupBox3.Controls.Add(Me.Label10)
        Me.GroupBox3.Controls.Add(Me.GroupBox6)
        Me.GroupBox3.Controls.Add(Me.txtName)
        Me.GroupBox3.Controls.Add(Me.txtSMTP)
        Me.GroupBox3.Enabled = False
        Me.GroupBox3.Location = New System.Drawing.Point(12, 206)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(321, 227)
        Me.GroupBox3.TabIndex = 37
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "受信通知設定情報"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(52, 24)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(35, 12)
        Me.Label3.TabIndex = 21
        Me.Label3.Text = "SMTP"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(34, 164)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(53, 12)
        Me.Label10.TabIndex = 29
        Me.Label10.Text = "通知者名"
        '
        'frmReceiveEdit
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundImage = CType(resources.GetObject("$this.BackgroundImage"), System.Drawing.Image)
        Me.ClientSize = New System.Drawing.Size(347, 469)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.chkSender)
        Me.Controls.Add(Me.GroupBox2)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "frmReceiveEdit"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "監視元編集"
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents chkSender As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents txtIntvl As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtPOP As System.Windows.Forms.TextBox
    Friend WithEvents txtPWD As System.Windows.Forms.TextBox
    Friend WithEvents txtAcct As System.Windows.Forms.TextBox
    Friend WithEvents txtMAddr As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents chkAttach As System.Windows.Forms.CheckBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents txtCrypt As System.Windows.Forms.TextBox
    Friend WithEvents RBCrypt As System.Windows.Forms.RadioButton
    Friend WithEvents RBRe As System.Windows.Forms.RadioButton
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents txtSMTP As System.Windows.Forms.TextBox
End Class
