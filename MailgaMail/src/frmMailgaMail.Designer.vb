<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMailgaMail
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMailgaMail))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ButtonRAdd = New System.Windows.Forms.Button()
        Me.CLBReceive = New System.Windows.Forms.CheckedListBox()
        Me.ButtonRDel = New System.Windows.Forms.Button()
        Me.ButtonSDel = New System.Windows.Forms.Button()
        Me.CLBSend = New System.Windows.Forms.CheckedListBox()
        Me.ButtonSAdd = New System.Windows.Forms.Button()
        Me.ButtonStart = New System.Windows.Forms.Button()
        Me.ButtonClose = New System.Windows.Forms.Button()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.ファイルFToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.プリンタの設定RToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.プレビューVToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.印刷PToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripSeparator()
        Me.通知テストTToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator()
        Me.エラークリアLToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripSeparator()
        Me.終了XToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ヘルプHToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.メールが参るのヘルプHToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.バージョン情報AToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.ButtonREdit = New System.Windows.Forms.Button()
        Me.ButtonSEdit = New System.Windows.Forms.Button()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.PageSetupDialog1 = New System.Windows.Forms.PageSetupDialog()
        Me.PrintDialog1 = New System.Windows.Forms.PrintDialog()
        Me.PrintDocument1 = New System.Drawing.Printing.PrintDocument()
        Me.PrintPreviewDialog1 = New System.Windows.Forms.PrintPreviewDialog()
        Me.初期化IToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem4 = New System.Windows.Forms.ToolStripSeparator()
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Font = New System.Drawing.Font("MS UI Gothic", 11.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.Blue
        Me.Label1.Location = New System.Drawing.Point(12, 29)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(103, 15)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "監視元アドレス"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Font = New System.Drawing.Font("MS UI Gothic", 11.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.Blue
        Me.Label2.Location = New System.Drawing.Point(12, 179)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(103, 15)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "通知先アドレス"
        '
        'ButtonRAdd
        '
        Me.ButtonRAdd.Location = New System.Drawing.Point(15, 144)
        Me.ButtonRAdd.Name = "ButtonRAdd"
        Me.ButtonRAdd.Size = New System.Drawing.Size(97, 21)
        Me.ButtonRAdd.TabIndex = 2
        Me.ButtonRAdd.Text = "追加"
        Me.ToolTip1.SetToolTip(Me.ButtonRAdd, "受信元（監視）メールアドレスを追加します。")
        Me.ButtonRAdd.UseVisualStyleBackColor = True
        '
        'CLBReceive
        '
        Me.CLBReceive.BackColor = System.Drawing.Color.Cyan
        Me.CLBReceive.FormattingEnabled = True
        Me.CLBReceive.Location = New System.Drawing.Point(16, 50)
        Me.CLBReceive.Name = "CLBReceive"
        Me.CLBReceive.Size = New System.Drawing.Size(302, 88)
        Me.CLBReceive.TabIndex = 1
        Me.ToolTip1.SetToolTip(Me.CLBReceive, "受信を監視する場合はチェックボックスをオンにします。")
        '
        'ButtonRDel
        '
        Me.ButtonRDel.Location = New System.Drawing.Point(221, 144)
        Me.ButtonRDel.Name = "ButtonRDel"
        Me.ButtonRDel.Size = New System.Drawing.Size(97, 21)
        Me.ButtonRDel.TabIndex = 4
        Me.ButtonRDel.Text = "削除"
        Me.ToolTip1.SetToolTip(Me.ButtonRDel, "選択されている受信元（監視）メールアドレスを削除します。")
        Me.ButtonRDel.UseVisualStyleBackColor = True
        '
        'ButtonSDel
        '
        Me.ButtonSDel.Location = New System.Drawing.Point(221, 294)
        Me.ButtonSDel.Name = "ButtonSDel"
        Me.ButtonSDel.Size = New System.Drawing.Size(97, 21)
        Me.ButtonSDel.TabIndex = 8
        Me.ButtonSDel.Text = "削除"
        Me.ToolTip1.SetToolTip(Me.ButtonSDel, "選択されている送信先（通知）メールアドレスを削除します。")
        Me.ButtonSDel.UseVisualStyleBackColor = True
        '
        'CLBSend
        '
        Me.CLBSend.BackColor = System.Drawing.Color.Cyan
        Me.CLBSend.FormattingEnabled = True
        Me.CLBSend.Location = New System.Drawing.Point(15, 200)
        Me.CLBSend.Name = "CLBSend"
        Me.CLBSend.Size = New System.Drawing.Size(303, 88)
        Me.CLBSend.TabIndex = 5
        Me.ToolTip1.SetToolTip(Me.CLBSend, "受信を通知する場合はチェックボックスをオンにします。")
        '
        'ButtonSAdd
        '
        Me.ButtonSAdd.Location = New System.Drawing.Point(15, 294)
        Me.ButtonSAdd.Name = "ButtonSAdd"
        Me.ButtonSAdd.Size = New System.Drawing.Size(97, 21)
        Me.ButtonSAdd.TabIndex = 6
        Me.ButtonSAdd.Text = "追加"
        Me.ToolTip1.SetToolTip(Me.ButtonSAdd, "送信先（通知）メールアドレスを追加します。")
        Me.ButtonSAdd.UseVisualStyleBackColor = True
        '
        'ButtonStart
        '
        Me.ButtonStart.Location = New System.Drawing.Point(15, 354)
        Me.ButtonStart.Name = "ButtonStart"
        Me.ButtonStart.Size = New System.Drawing.Size(139, 21)
        Me.ButtonStart.TabIndex = 9
        Me.ButtonStart.Text = "開始"
        Me.ToolTip1.SetToolTip(Me.ButtonStart, "監視を開始します。")
        Me.ButtonStart.UseVisualStyleBackColor = True
        '
        'ButtonClose
        '
        Me.ButtonClose.Location = New System.Drawing.Point(179, 354)
        Me.ButtonClose.Name = "ButtonClose"
        Me.ButtonClose.Size = New System.Drawing.Size(139, 21)
        Me.ButtonClose.TabIndex = 10
        Me.ButtonClose.Text = "閉じる"
        Me.ToolTip1.SetToolTip(Me.ButtonClose, "終了します。")
        Me.ButtonClose.UseVisualStyleBackColor = True
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ファイルFToolStripMenuItem, Me.ヘルプHToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(331, 24)
        Me.MenuStrip1.TabIndex = 16
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'ファイルFToolStripMenuItem
        '
        Me.ファイルFToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.プリンタの設定RToolStripMenuItem, Me.プレビューVToolStripMenuItem, Me.印刷PToolStripMenuItem, Me.ToolStripMenuItem2, Me.通知テストTToolStripMenuItem, Me.ToolStripMenuItem1, Me.エラークリアLToolStripMenuItem, Me.ToolStripMenuItem3, Me.初期化IToolStripMenuItem, Me.ToolStripMenuItem4, Me.終了XToolStripMenuItem})
        Me.ファイルFToolStripMenuItem.Name = "ファイルFToolStripMenuItem"
        Me.ファイルFToolStripMenuItem.Size = New System.Drawing.Size(66, 20)
        Me.ファイルFToolStripMenuItem.Text = "ファイル(&F)"
        '
        'プリンタの設定RToolStripMenuItem
        '
        Me.プリンタの設定RToolStripMenuItem.Name = "プリンタの設定RToolStripMenuItem"
        Me.プリンタの設定RToolStripMenuItem.Size = New System.Drawing.Size(153, 22)
        Me.プリンタの設定RToolStripMenuItem.Text = "ページ設定(&R)"
        '
        'プレビューVToolStripMenuItem
        '
        Me.プレビューVToolStripMenuItem.Name = "プレビューVToolStripMenuItem"
        Me.プレビューVToolStripMenuItem.Size = New System.Drawing.Size(153, 22)
        Me.プレビューVToolStripMenuItem.Text = "プレビュー(&V)"
        '
        '印刷PToolStripMenuItem
        '
        Me.印刷PToolStripMenuItem.Name = "印刷PToolStripMenuItem"
        Me.印刷PToolStripMenuItem.Size = New System.Drawing.Size(153, 22)
        Me.印刷PToolStripMenuItem.Text = "印刷(&P)"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(150, 6)
        '
        '通知テストTToolStripMenuItem
        '
        Me.通知テストTToolStripMenuItem.Name = "通知テストTToolStripMenuItem"
        Me.通知テストTToolStripMenuItem.Size = New System.Drawing.Size(153, 22)
        Me.通知テストTToolStripMenuItem.Text = "通知テスト(&T)"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(150, 6)
        '
        'エラークリアLToolStripMenuItem
        '
        Me.エラークリアLToolStripMenuItem.Name = "エラークリアLToolStripMenuItem"
        Me.エラークリアLToolStripMenuItem.Size = New System.Drawing.Size(153, 22)
        Me.エラークリアLToolStripMenuItem.Text = "エラーログクリア(&L)"
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(150, 6)
        '
        '終了XToolStripMenuItem
        '
        Me.終了XToolStripMenuItem.Name = "終了XToolStripMenuItem"
        Me.終了XToolStripMenuItem.Size = New System.Drawing.Size(153, 22)
        Me.終了XToolStripMenuItem.Text = "終了(&X)"
        '
        'ヘルプHToolStripMenuItem
        '
        Me.ヘルプHToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.メールが参るのヘルプHToolStripMenuItem, Me.バージョン情報AToolStripMenuItem})
        Me.ヘルプHToolStripMenuItem.Name = "ヘルプHToolStripMenuItem"
        Me.ヘルプHToolStripMenuItem.Size = New System.Drawing.Size(62, 20)
        Me.ヘルプHToolStripMenuItem.Text = "ヘルプ(&H)"
        '
        'メールが参るのヘルプHToolStripMenuItem
        '
        Me.メールが参るのヘルプHToolStripMenuItem.Name = "メールが参るのヘルプHToolStripMenuItem"
        Me.メールが参るのヘルプHToolStripMenuItem.ShortcutKeys = System.Windows.Forms.Keys.F1
        Me.メールが参るのヘルプHToolStripMenuItem.Size = New System.Drawing.Size(214, 22)
        Me.メールが参るのヘルプHToolStripMenuItem.Text = "メールが参る！のヘルプ(&H)"
        '
        'バージョン情報AToolStripMenuItem
        '
        Me.バージョン情報AToolStripMenuItem.Name = "バージョン情報AToolStripMenuItem"
        Me.バージョン情報AToolStripMenuItem.Size = New System.Drawing.Size(214, 22)
        Me.バージョン情報AToolStripMenuItem.Text = "バージョン情報(&A)"
        '
        'ButtonREdit
        '
        Me.ButtonREdit.Location = New System.Drawing.Point(118, 144)
        Me.ButtonREdit.Name = "ButtonREdit"
        Me.ButtonREdit.Size = New System.Drawing.Size(97, 21)
        Me.ButtonREdit.TabIndex = 3
        Me.ButtonREdit.Text = "編集"
        Me.ToolTip1.SetToolTip(Me.ButtonREdit, "受信元（監視）メールアドレスを追加します。")
        Me.ButtonREdit.UseVisualStyleBackColor = True
        '
        'ButtonSEdit
        '
        Me.ButtonSEdit.Location = New System.Drawing.Point(118, 294)
        Me.ButtonSEdit.Name = "ButtonSEdit"
        Me.ButtonSEdit.Size = New System.Drawing.Size(97, 21)
        Me.ButtonSEdit.TabIndex = 7
        Me.ButtonSEdit.Text = "編集"
        Me.ToolTip1.SetToolTip(Me.ButtonSEdit, "受信元（監視）メールアドレスを追加します。")
        Me.ButtonSEdit.UseVisualStyleBackColor = True
        '
        'Timer1
        '
        Me.Timer1.Interval = 5000
        '
        'lblStatus
        '
        Me.lblStatus.AutoSize = True
        Me.lblStatus.BackColor = System.Drawing.Color.Transparent
        Me.lblStatus.Location = New System.Drawing.Point(16, 329)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(59, 12)
        Me.lblStatus.TabIndex = 17
        Me.lblStatus.Text = "監視状態："
        '
        'PrintDialog1
        '
        Me.PrintDialog1.UseEXDialog = True
        '
        'PrintPreviewDialog1
        '
        Me.PrintPreviewDialog1.AutoScrollMargin = New System.Drawing.Size(0, 0)
        Me.PrintPreviewDialog1.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        Me.PrintPreviewDialog1.ClientSize = New System.Drawing.Size(400, 300)
        Me.PrintPreviewDialog1.Enabled = True
        Me.PrintPreviewDialog1.Icon = CType(resources.GetObject("PrintPreviewDialog1.Icon"), System.Drawing.Icon)
        Me.PrintPreviewDialog1.Name = "PrintPreviewDialog1"
        Me.PrintPreviewDialog1.Visible = False
        '
        '初期化IToolStripMenuItem
        '
        Me.初期化IToolStripMenuItem.Name = "初期化IToolStripMenuItem"
        Me.初期化IToolStripMenuItem.Size = New System.Drawing.Size(153, 22)
        Me.初期化IToolStripMenuItem.Text = "初期化(&I)"
        '
        'ToolStripMenuItem4
        '
        Me.ToolStripMenuItem4.Name = "ToolStripMenuItem4"
        Me.ToolStripMenuItem4.Size = New System.Drawing.Size(150, 6)
        '
        'frmMailgaMail
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundImage = CType(resources.GetObject("$this.BackgroundImage"), System.Drawing.Image)
        Me.ClientSize = New System.Drawing.Size(331, 384)
        Me.Controls.Add(Me.ButtonSEdit)
        Me.Controls.Add(Me.ButtonREdit)
        Me.Controls.Add(Me.lblStatus)
        Me.Controls.Add(Me.ButtonClose)
        Me.Controls.Add(Me.ButtonStart)
        Me.Controls.Add(Me.ButtonSDel)
        Me.Controls.Add(Me.CLBSend)
        Me.Controls.Add(Me.ButtonSAdd)
        Me.Controls.Add(Me.ButtonRDel)
        Me.Controls.Add(Me.CLBReceive)
        Me.Controls.Add(Me.ButtonRAdd)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.MaximizeBox = False
        Me.Name = "frmMailgaMail"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "メールが参る！"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ButtonRAdd As System.Windows.Forms.Button
    Friend WithEvents CLBReceive As System.Windows.Forms.CheckedListBox
    Friend WithEvents ButtonRDel As System.Windows.Forms.Button
    Friend WithEvents ButtonSDel As System.Windows.Forms.Button
    Friend WithEvents CLBSend As System.Windows.Forms.CheckedListBox
    Friend WithEvents ButtonSAdd As System.Windows.Forms.Button
    Friend WithEvents ButtonStart As System.Windows.Forms.Button
    Friend WithEvents ButtonClose As System.Windows.Forms.Button
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents ファイルFToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ヘルプHToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 印刷PToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents プレビューVToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents プリンタの設定RToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents 終了XToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents メールが参るのヘルプHToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents バージョン情報AToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents ButtonREdit As System.Windows.Forms.Button
    Friend WithEvents ButtonSEdit As System.Windows.Forms.Button
    Friend WithEvents PageSetupDialog1 As System.Windows.Forms.PageSetupDialog
    Friend WithEvents PrintDialog1 As System.Windows.Forms.PrintDialog
    Friend WithEvents PrintDocument1 As System.Drawing.Printing.PrintDocument
    Friend WithEvents PrintPreviewDialog1 As System.Windows.Forms.PrintPreviewDialog
    Friend WithEvents 通知テストTToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents エラークリアLToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents 初期化IToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem4 As System.Windows.Forms.ToolStripSeparator

End Class
