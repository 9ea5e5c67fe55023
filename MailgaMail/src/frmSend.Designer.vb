<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSend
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSend))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Button2 = New System.Windows.Forms.Button
        Me.Button1 = New System.Windows.Forms.Button
        Me.txtMAddr = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.GroupBox6 = New System.Windows.Forms.GroupBox
        Me.RBAttach = New System.Windows.Forms.RadioButton
        Me.RBContents = New System.Windows.Forms.RadioButton
        Me.RBTitle = New System.Windows.Forms.RadioButton
        Me.GroupBox6.SuspendLayout()
        Me.SuspendLayout()
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(176, 97)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(114, 20)
        Me.Button2.TabIndex = 38
        Me.Button2.Text = "キャンセル"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(25, 97)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(114, 20)
        Me.Button1.TabIndex = 37
        Me.Button1.Text = "OK"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'txtMAddr
        '
        Me.txtMAddr.BackColor = System.Drawing.Color.Cyan
        Me.txtMAddr.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtMAddr.Location = New System.Drawing.Point(89, 15)
        Me.txtMAddr.MaxLength = 255
        Me.txtMAddr.Name = "txtMAddr"
        Me.txtMAddr.Size = New System.Drawing.Size(214, 19)
        Me.txtMAddr.TabIndex = 35
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Location = New System.Drawing.Point(14, 18)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(69, 12)
        Me.Label4.TabIndex = 39
        Me.Label4.Text = "メールアドレス"
        '
        'GroupBox6
        '
        Me.GroupBox6.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox6.Controls.Add(Me.RBAttach)
        Me.GroupBox6.Controls.Add(Me.RBContents)
        Me.GroupBox6.Controls.Add(Me.RBTitle)
        Me.GroupBox6.Location = New System.Drawing.Point(15, 45)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(287, 42)
        Me.GroupBox6.TabIndex = 40
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "本文送信方法"
        Me.ToolTip1.SetToolTip(Me.GroupBox6, "通知内容を指定します。")
        '
        'RBAttach
        '
        Me.RBAttach.AutoSize = True
        Me.RBAttach.Location = New System.Drawing.Point(200, 16)
        Me.RBAttach.Name = "RBAttach"
        Me.RBAttach.Size = New System.Drawing.Size(80, 16)
        Me.RBAttach.TabIndex = 2
        Me.RBAttach.Text = "添付も送信"
        Me.RBAttach.UseVisualStyleBackColor = True
        '
        'RBContents
        '
        Me.RBContents.AutoSize = True
        Me.RBContents.Location = New System.Drawing.Point(114, 16)
        Me.RBContents.Name = "RBContents"
        Me.RBContents.Size = New System.Drawing.Size(80, 16)
        Me.RBContents.TabIndex = 1
        Me.RBContents.Text = "本文も送信"
        Me.RBContents.UseVisualStyleBackColor = True
        '
        'RBTitle
        '
        Me.RBTitle.AutoSize = True
        Me.RBTitle.Checked = True
        Me.RBTitle.Location = New System.Drawing.Point(6, 16)
        Me.RBTitle.Name = "RBTitle"
        Me.RBTitle.Size = New System.Drawing.Size(102, 16)
        Me.RBTitle.TabIndex = 0
        Me.RBTitle.TabStop = True
        Me.RBTitle.Text = "送信者とタイトル"
        Me.RBTitle.UseVisualStyleBackColor = True
        '
        'frmSend
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundImage = CType(resources.GetObject("$this.BackgroundImage"), System.Drawing.Image)
        Me.ClientSize = New System.Drawing.Size(316, 133)
        Me.Controls.Add(Me.GroupBox6)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.txtMAddr)
        Me.Controls.Add(Me.Label4)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "frmSend"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "通知先追加"
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents txtMAddr As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents RBAttach As System.Windows.Forms.RadioButton
    Friend WithEvents RBContents As System.Windows.Forms.RadioButton
    Friend WithEvents RBTitle As System.Windows.Forms.RadioButton
End Class
