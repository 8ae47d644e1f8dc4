<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Setting
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Setting))
        Me.grpBox1 = New System.Windows.Forms.GroupBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtTelNo = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtContext = New System.Windows.Forms.TextBox()
        Me.grpBox2 = New System.Windows.Forms.GroupBox()
        Me.rdoMenu1 = New System.Windows.Forms.RadioButton()
        Me.rdoMenu2 = New System.Windows.Forms.RadioButton()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.grpBox3 = New System.Windows.Forms.GroupBox()
        Me.rdoCheck1 = New System.Windows.Forms.RadioButton()
        Me.rdoCheck2 = New System.Windows.Forms.RadioButton()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.txtPrefix = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.grpBox4 = New System.Windows.Forms.GroupBox()
        Me.chkTel = New System.Windows.Forms.CheckBox()
        Me.chkCallto = New System.Windows.Forms.CheckBox()
        Me.tabCtl = New System.Windows.Forms.TabControl()
        Me.tabBasic = New System.Windows.Forms.TabPage()
        Me.grpBox5 = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtAlertInfo = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.txtSipPort = New System.Windows.Forms.TextBox()
        Me.txtSipIp = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtSipPass = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.txtSipUser = New System.Windows.Forms.TextBox()
        Me.btnBasicApply = New System.Windows.Forms.Button()
        Me.tabExten = New System.Windows.Forms.TabPage()
        Me.btnExtenApply = New System.Windows.Forms.Button()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.grpBox1.SuspendLayout()
        Me.grpBox2.SuspendLayout()
        Me.grpBox3.SuspendLayout()
        Me.grpBox4.SuspendLayout()
        Me.tabCtl.SuspendLayout()
        Me.tabBasic.SuspendLayout()
        Me.grpBox5.SuspendLayout()
        Me.tabExten.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpBox1
        '
        Me.grpBox1.Controls.Add(Me.Label5)
        Me.grpBox1.Controls.Add(Me.txtTelNo)
        Me.grpBox1.Controls.Add(Me.Label2)
        Me.grpBox1.Controls.Add(Me.txtContext)
        Me.grpBox1.Location = New System.Drawing.Point(6, 15)
        Me.grpBox1.Name = "grpBox1"
        Me.grpBox1.Size = New System.Drawing.Size(235, 75)
        Me.grpBox1.TabIndex = 0
        Me.grpBox1.TabStop = False
        Me.grpBox1.Text = "電話機情報"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(11, 24)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(42, 12)
        Me.Label5.TabIndex = 0
        Me.Label5.Text = "チャネル"
        '
        'txtTelNo
        '
        Me.txtTelNo.Location = New System.Drawing.Point(113, 21)
        Me.txtTelNo.MaxLength = 15
        Me.txtTelNo.Name = "txtTelNo"
        Me.txtTelNo.Size = New System.Drawing.Size(109, 19)
        Me.txtTelNo.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(11, 49)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(58, 12)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "コンテキスト"
        '
        'txtContext
        '
        Me.txtContext.Location = New System.Drawing.Point(113, 46)
        Me.txtContext.MaxLength = 15
        Me.txtContext.Name = "txtContext"
        Me.txtContext.Size = New System.Drawing.Size(109, 19)
        Me.txtContext.TabIndex = 3
        '
        'grpBox2
        '
        Me.grpBox2.Controls.Add(Me.rdoMenu1)
        Me.grpBox2.Controls.Add(Me.rdoMenu2)
        Me.grpBox2.Controls.Add(Me.Label3)
        Me.grpBox2.Location = New System.Drawing.Point(6, 339)
        Me.grpBox2.Name = "grpBox2"
        Me.grpBox2.Size = New System.Drawing.Size(235, 52)
        Me.grpBox2.TabIndex = 3
        Me.grpBox2.TabStop = False
        Me.grpBox2.Text = "コンテキストメニュー(Excel用)"
        '
        'rdoMenu1
        '
        Me.rdoMenu1.AutoSize = True
        Me.rdoMenu1.Location = New System.Drawing.Point(113, 22)
        Me.rdoMenu1.Name = "rdoMenu1"
        Me.rdoMenu1.Size = New System.Drawing.Size(35, 16)
        Me.rdoMenu1.TabIndex = 1
        Me.rdoMenu1.TabStop = True
        Me.rdoMenu1.Text = "上"
        Me.rdoMenu1.UseVisualStyleBackColor = True
        '
        'rdoMenu2
        '
        Me.rdoMenu2.AutoSize = True
        Me.rdoMenu2.Location = New System.Drawing.Point(154, 22)
        Me.rdoMenu2.Name = "rdoMenu2"
        Me.rdoMenu2.Size = New System.Drawing.Size(35, 16)
        Me.rdoMenu2.TabIndex = 2
        Me.rdoMenu2.TabStop = True
        Me.rdoMenu2.Text = "下"
        Me.rdoMenu2.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(11, 24)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(53, 12)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "表示位置"
        '
        'grpBox3
        '
        Me.grpBox3.Controls.Add(Me.rdoCheck1)
        Me.grpBox3.Controls.Add(Me.rdoCheck2)
        Me.grpBox3.Controls.Add(Me.Label10)
        Me.grpBox3.Controls.Add(Me.txtPrefix)
        Me.grpBox3.Controls.Add(Me.Label4)
        Me.grpBox3.Location = New System.Drawing.Point(6, 256)
        Me.grpBox3.Name = "grpBox3"
        Me.grpBox3.Size = New System.Drawing.Size(235, 77)
        Me.grpBox3.TabIndex = 2
        Me.grpBox3.TabStop = False
        Me.grpBox3.Text = "ダイヤルプラン"
        '
        'rdoCheck1
        '
        Me.rdoCheck1.AutoSize = True
        Me.rdoCheck1.Location = New System.Drawing.Point(113, 46)
        Me.rdoCheck1.Name = "rdoCheck1"
        Me.rdoCheck1.Size = New System.Drawing.Size(35, 16)
        Me.rdoCheck1.TabIndex = 3
        Me.rdoCheck1.TabStop = True
        Me.rdoCheck1.Text = "無"
        Me.rdoCheck1.UseVisualStyleBackColor = True
        '
        'rdoCheck2
        '
        Me.rdoCheck2.AutoSize = True
        Me.rdoCheck2.Location = New System.Drawing.Point(154, 46)
        Me.rdoCheck2.Name = "rdoCheck2"
        Me.rdoCheck2.Size = New System.Drawing.Size(35, 16)
        Me.rdoCheck2.TabIndex = 4
        Me.rdoCheck2.TabStop = True
        Me.rdoCheck2.Text = "有"
        Me.rdoCheck2.UseVisualStyleBackColor = True
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(11, 48)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(89, 12)
        Me.Label10.TabIndex = 2
        Me.Label10.Text = "発信前確認表示"
        '
        'txtPrefix
        '
        Me.txtPrefix.Location = New System.Drawing.Point(113, 21)
        Me.txtPrefix.MaxLength = 3
        Me.txtPrefix.Name = "txtPrefix"
        Me.txtPrefix.Size = New System.Drawing.Size(53, 19)
        Me.txtPrefix.TabIndex = 1
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(11, 24)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(86, 12)
        Me.Label4.TabIndex = 0
        Me.Label4.Text = "追加プレフィックス"
        '
        'grpBox4
        '
        Me.grpBox4.Controls.Add(Me.chkTel)
        Me.grpBox4.Controls.Add(Me.chkCallto)
        Me.grpBox4.Location = New System.Drawing.Point(6, 15)
        Me.grpBox4.Name = "grpBox4"
        Me.grpBox4.Size = New System.Drawing.Size(235, 80)
        Me.grpBox4.TabIndex = 0
        Me.grpBox4.TabStop = False
        Me.grpBox4.Text = "プロトコル関連付け"
        '
        'chkTel
        '
        Me.chkTel.AutoSize = True
        Me.chkTel.Location = New System.Drawing.Point(34, 48)
        Me.chkTel.Name = "chkTel"
        Me.chkTel.Size = New System.Drawing.Size(37, 16)
        Me.chkTel.TabIndex = 1
        Me.chkTel.Text = "tel"
        Me.chkTel.UseVisualStyleBackColor = True
        '
        'chkCallto
        '
        Me.chkCallto.AutoSize = True
        Me.chkCallto.Location = New System.Drawing.Point(34, 26)
        Me.chkCallto.Name = "chkCallto"
        Me.chkCallto.Size = New System.Drawing.Size(52, 16)
        Me.chkCallto.TabIndex = 0
        Me.chkCallto.Text = "callto"
        Me.chkCallto.UseVisualStyleBackColor = True
        '
        'tabCtl
        '
        Me.tabCtl.Controls.Add(Me.tabBasic)
        Me.tabCtl.Controls.Add(Me.tabExten)
        Me.tabCtl.Location = New System.Drawing.Point(2, 2)
        Me.tabCtl.Name = "tabCtl"
        Me.tabCtl.SelectedIndex = 0
        Me.tabCtl.Size = New System.Drawing.Size(256, 457)
        Me.tabCtl.TabIndex = 1
        '
        'tabBasic
        '
        Me.tabBasic.Controls.Add(Me.grpBox5)
        Me.tabBasic.Controls.Add(Me.btnBasicApply)
        Me.tabBasic.Controls.Add(Me.grpBox1)
        Me.tabBasic.Controls.Add(Me.grpBox3)
        Me.tabBasic.Controls.Add(Me.grpBox2)
        Me.tabBasic.Location = New System.Drawing.Point(4, 22)
        Me.tabBasic.Name = "tabBasic"
        Me.tabBasic.Padding = New System.Windows.Forms.Padding(3)
        Me.tabBasic.Size = New System.Drawing.Size(248, 431)
        Me.tabBasic.TabIndex = 0
        Me.tabBasic.Text = "基本設定"
        Me.tabBasic.UseVisualStyleBackColor = True
        '
        'grpBox5
        '
        Me.grpBox5.Controls.Add(Me.Label1)
        Me.grpBox5.Controls.Add(Me.txtAlertInfo)
        Me.grpBox5.Controls.Add(Me.Label9)
        Me.grpBox5.Controls.Add(Me.txtSipPort)
        Me.grpBox5.Controls.Add(Me.txtSipIp)
        Me.grpBox5.Controls.Add(Me.Label6)
        Me.grpBox5.Controls.Add(Me.txtSipPass)
        Me.grpBox5.Controls.Add(Me.Label7)
        Me.grpBox5.Controls.Add(Me.Label8)
        Me.grpBox5.Controls.Add(Me.txtSipUser)
        Me.grpBox5.Location = New System.Drawing.Point(6, 96)
        Me.grpBox5.Name = "grpBox5"
        Me.grpBox5.Size = New System.Drawing.Size(235, 154)
        Me.grpBox5.TabIndex = 1
        Me.grpBox5.TabStop = False
        Me.grpBox5.Text = "AMI情報"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(11, 127)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(81, 12)
        Me.Label1.TabIndex = 8
        Me.Label1.Text = "Alert-Infoヘッダ"
        '
        'txtAlertInfo
        '
        Me.txtAlertInfo.Location = New System.Drawing.Point(113, 124)
        Me.txtAlertInfo.MaxLength = 15
        Me.txtAlertInfo.Name = "txtAlertInfo"
        Me.txtAlertInfo.Size = New System.Drawing.Size(109, 19)
        Me.txtAlertInfo.TabIndex = 9
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(11, 101)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(57, 12)
        Me.Label9.TabIndex = 6
        Me.Label9.Text = "ポート番号"
        '
        'txtSipPort
        '
        Me.txtSipPort.Location = New System.Drawing.Point(113, 98)
        Me.txtSipPort.MaxLength = 15
        Me.txtSipPort.Name = "txtSipPort"
        Me.txtSipPort.Size = New System.Drawing.Size(53, 19)
        Me.txtSipPort.TabIndex = 7
        '
        'txtSipIp
        '
        Me.txtSipIp.Location = New System.Drawing.Point(113, 21)
        Me.txtSipIp.MaxLength = 15
        Me.txtSipIp.Name = "txtSipIp"
        Me.txtSipIp.Size = New System.Drawing.Size(109, 19)
        Me.txtSipIp.TabIndex = 1
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(11, 75)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(52, 12)
        Me.Label6.TabIndex = 4
        Me.Label6.Text = "パスワード"
        '
        'txtSipPass
        '
        Me.txtSipPass.Location = New System.Drawing.Point(113, 72)
        Me.txtSipPass.MaxLength = 15
        Me.txtSipPass.Name = "txtSipPass"
        Me.txtSipPass.Size = New System.Drawing.Size(109, 19)
        Me.txtSipPass.TabIndex = 5
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(11, 24)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(81, 12)
        Me.Label7.TabIndex = 0
        Me.Label7.Text = "サーバIPアドレス"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(11, 50)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(35, 12)
        Me.Label8.TabIndex = 2
        Me.Label8.Text = "ユーザ"
        '
        'txtSipUser
        '
        Me.txtSipUser.Location = New System.Drawing.Point(113, 47)
        Me.txtSipUser.MaxLength = 15
        Me.txtSipUser.Name = "txtSipUser"
        Me.txtSipUser.Size = New System.Drawing.Size(109, 19)
        Me.txtSipUser.TabIndex = 3
        '
        'btnBasicApply
        '
        Me.btnBasicApply.Location = New System.Drawing.Point(167, 397)
        Me.btnBasicApply.Name = "btnBasicApply"
        Me.btnBasicApply.Size = New System.Drawing.Size(74, 23)
        Me.btnBasicApply.TabIndex = 4
        Me.btnBasicApply.Text = "適用"
        Me.btnBasicApply.UseVisualStyleBackColor = True
        '
        'tabExten
        '
        Me.tabExten.Controls.Add(Me.btnExtenApply)
        Me.tabExten.Controls.Add(Me.grpBox4)
        Me.tabExten.Location = New System.Drawing.Point(4, 22)
        Me.tabExten.Name = "tabExten"
        Me.tabExten.Padding = New System.Windows.Forms.Padding(3)
        Me.tabExten.Size = New System.Drawing.Size(248, 431)
        Me.tabExten.TabIndex = 1
        Me.tabExten.Text = "拡張設定"
        Me.tabExten.UseVisualStyleBackColor = True
        '
        'btnExtenApply
        '
        Me.btnExtenApply.Location = New System.Drawing.Point(167, 101)
        Me.btnExtenApply.Name = "btnExtenApply"
        Me.btnExtenApply.Size = New System.Drawing.Size(74, 23)
        Me.btnExtenApply.TabIndex = 1
        Me.btnExtenApply.Text = "適用"
        Me.btnExtenApply.UseVisualStyleBackColor = True
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel1})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 460)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(258, 22)
        Me.StatusStrip1.TabIndex = 12
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.AutoSize = False
        Me.ToolStripStatusLabel1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(243, 17)
        Me.ToolStripStatusLabel1.Spring = True
        Me.ToolStripStatusLabel1.Text = "提供 : 株式会社デジット"
        Me.ToolStripStatusLabel1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Setting
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(258, 482)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.tabCtl)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Setting"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "ダイヤラー設定"
        Me.grpBox1.ResumeLayout(False)
        Me.grpBox1.PerformLayout()
        Me.grpBox2.ResumeLayout(False)
        Me.grpBox2.PerformLayout()
        Me.grpBox3.ResumeLayout(False)
        Me.grpBox3.PerformLayout()
        Me.grpBox4.ResumeLayout(False)
        Me.grpBox4.PerformLayout()
        Me.tabCtl.ResumeLayout(False)
        Me.tabBasic.ResumeLayout(False)
        Me.grpBox5.ResumeLayout(False)
        Me.grpBox5.PerformLayout()
        Me.tabExten.ResumeLayout(False)
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents grpBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtContext As System.Windows.Forms.TextBox
    Friend WithEvents grpBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents rdoMenu1 As System.Windows.Forms.RadioButton
    Friend WithEvents rdoMenu2 As System.Windows.Forms.RadioButton
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents grpBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents txtPrefix As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents grpBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents chkCallto As System.Windows.Forms.CheckBox
    Friend WithEvents tabCtl As System.Windows.Forms.TabControl
    Friend WithEvents tabBasic As System.Windows.Forms.TabPage
    Friend WithEvents tabExten As System.Windows.Forms.TabPage
    Friend WithEvents btnBasicApply As System.Windows.Forms.Button
    Friend WithEvents btnExtenApply As System.Windows.Forms.Button
    Friend WithEvents chkTel As System.Windows.Forms.CheckBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtTelNo As System.Windows.Forms.TextBox
    Friend WithEvents grpBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents txtSipPort As System.Windows.Forms.TextBox
    Friend WithEvents txtSipIp As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtSipPass As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txtSipUser As System.Windows.Forms.TextBox
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents ToolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents rdoCheck1 As System.Windows.Forms.RadioButton
    Friend WithEvents rdoCheck2 As System.Windows.Forms.RadioButton
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtAlertInfo As System.Windows.Forms.TextBox

End Class
