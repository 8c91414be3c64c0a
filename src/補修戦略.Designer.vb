Partial Class 補修戦略
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    Friend WithEvents tab As System.Windows.Forms.TabControl
    Friend WithEvents tab推移 As System.Windows.Forms.TabPage
    Friend WithEvents bt結果 As System.Windows.Forms.Button
    Friend WithEvents bt計算 As System.Windows.Forms.Button
    Friend WithEvents btP読込 As System.Windows.Forms.Button
    Friend WithEvents btR読込 As System.Windows.Forms.Button
    Friend WithEvents bt保存 As System.Windows.Forms.Button
    Friend WithEvents rb最適 As System.Windows.Forms.RadioButton
    Friend WithEvents rb事後 As System.Windows.Forms.RadioButton
    Friend WithEvents rb予防 As System.Windows.Forms.RadioButton
    Friend WithEvents rb割引 As System.Windows.Forms.RadioButton
    Friend WithEvents rb平均 As System.Windows.Forms.RadioButton
    Friend WithEvents bt_ret As System.Windows.Forms.Button
    Friend WithEvents tab補修工法 As System.Windows.Forms.TabPage
    Friend WithEvents tab結果 As System.Windows.Forms.TabPage
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents tx割引率 As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents rb_sinario As System.Windows.Forms.RadioButton
    Friend WithEvents rb最適化 As System.Windows.Forms.RadioButton
    Friend WithEvents gp2 As System.Windows.Forms.GroupBox
    Friend WithEvents gp3 As System.Windows.Forms.GroupBox
    Friend WithEvents gp4 As System.Windows.Forms.GroupBox
    Friend WithEvents gp5 As System.Windows.Forms.GroupBox
    Friend WithEvents gp1 As System.Windows.Forms.GroupBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.tab = New System.Windows.Forms.TabControl
        Me.tab推移 = New System.Windows.Forms.TabPage
        Me.tab補修工法 = New System.Windows.Forms.TabPage
        Me.tab結果 = New System.Windows.Forms.TabPage
        Me.btP読込 = New System.Windows.Forms.Button
        Me.bt結果 = New System.Windows.Forms.Button
        Me.bt計算 = New System.Windows.Forms.Button
        Me.gp1 = New System.Windows.Forms.GroupBox
        Me.gp2 = New System.Windows.Forms.GroupBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.tx割引率 = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.rb_sinario = New System.Windows.Forms.RadioButton
        Me.rb最適化 = New System.Windows.Forms.RadioButton
        Me.btR読込 = New System.Windows.Forms.Button
        Me.gp3 = New System.Windows.Forms.GroupBox
        Me.rb事後 = New System.Windows.Forms.RadioButton
        Me.rb予防 = New System.Windows.Forms.RadioButton
        Me.rb最適 = New System.Windows.Forms.RadioButton
        Me.gp4 = New System.Windows.Forms.GroupBox
        Me.rb割引 = New System.Windows.Forms.RadioButton
        Me.rb平均 = New System.Windows.Forms.RadioButton
        Me.gp5 = New System.Windows.Forms.GroupBox
        Me.bt保存 = New System.Windows.Forms.Button
        Me.bt_ret = New System.Windows.Forms.Button
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.tab.SuspendLayout()
        Me.gp1.SuspendLayout()
        Me.gp2.SuspendLayout()
        Me.gp3.SuspendLayout()
        Me.gp4.SuspendLayout()
        Me.gp5.SuspendLayout()
        Me.SuspendLayout()
        '
        'tab
        '
        Me.tab.Controls.Add(Me.tab推移)
        Me.tab.Controls.Add(Me.tab補修工法)
        Me.tab.Controls.Add(Me.tab結果)
        Me.tab.Location = New System.Drawing.Point(280, 0)
        Me.tab.Name = "tab"
        Me.tab.SelectedIndex = 0
        Me.tab.Size = New System.Drawing.Size(632, 408)
        Me.tab.TabIndex = 0
        '
        'tab推移
        '
        Me.tab推移.Location = New System.Drawing.Point(4, 21)
        Me.tab推移.Name = "tab推移"
        Me.tab推移.Size = New System.Drawing.Size(624, 383)
        Me.tab推移.TabIndex = 0
        Me.tab推移.Text = "劣化推移確率"
        '
        'tab補修工法
        '
        Me.tab補修工法.Location = New System.Drawing.Point(4, 21)
        Me.tab補修工法.Name = "tab補修工法"
        Me.tab補修工法.Size = New System.Drawing.Size(624, 383)
        Me.tab補修工法.TabIndex = 1
        Me.tab補修工法.Text = "補修工法候補"
        '
        'tab結果
        '
        Me.tab結果.Location = New System.Drawing.Point(4, 21)
        Me.tab結果.Name = "tab結果"
        Me.tab結果.Size = New System.Drawing.Size(624, 383)
        Me.tab結果.TabIndex = 2
        Me.tab結果.Text = "補修戦略と費用データ"
        '
        'btP読込
        '
        Me.btP読込.Location = New System.Drawing.Point(24, 24)
        Me.btP読込.Name = "btP読込"
        Me.btP読込.Size = New System.Drawing.Size(64, 24)
        Me.btP読込.TabIndex = 4
        Me.btP読込.Text = "読込"
        '
        'bt結果
        '
        Me.bt結果.Location = New System.Drawing.Point(32, 80)
        Me.bt結果.Name = "bt結果"
        Me.bt結果.Size = New System.Drawing.Size(64, 24)
        Me.bt結果.TabIndex = 5
        Me.bt結果.Text = "結果表示"
        '
        'bt計算
        '
        Me.bt計算.Location = New System.Drawing.Point(32, 104)
        Me.bt計算.Name = "bt計算"
        Me.bt計算.Size = New System.Drawing.Size(64, 24)
        Me.bt計算.TabIndex = 6
        Me.bt計算.Text = "計算開始"
        '
        'gp1
        '
        Me.gp1.BackColor = System.Drawing.Color.Gray
        Me.gp1.Controls.Add(Me.btP読込)
        Me.gp1.Location = New System.Drawing.Point(16, 24)
        Me.gp1.Name = "gp1"
        Me.gp1.Size = New System.Drawing.Size(120, 64)
        Me.gp1.TabIndex = 7
        Me.gp1.TabStop = False
        Me.gp1.Text = "step1.推移確率"
        '
        'gp2
        '
        Me.gp2.BackColor = System.Drawing.Color.Gray
        Me.gp2.Controls.Add(Me.Label1)
        Me.gp2.Controls.Add(Me.tx割引率)
        Me.gp2.Controls.Add(Me.Label2)
        Me.gp2.Controls.Add(Me.rb_sinario)
        Me.gp2.Controls.Add(Me.rb最適化)
        Me.gp2.Controls.Add(Me.btR読込)
        Me.gp2.Location = New System.Drawing.Point(16, 104)
        Me.gp2.Name = "gp2"
        Me.gp2.Size = New System.Drawing.Size(120, 200)
        Me.gp2.TabIndex = 8
        Me.gp2.TabStop = False
        Me.gp2.Text = "step2補修戦略"
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.Location = New System.Drawing.Point(8, 128)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(56, 24)
        Me.Label1.TabIndex = 17
        Me.Label1.Text = "割引率"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'tx割引率
        '
        Me.tx割引率.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.tx割引率.Location = New System.Drawing.Point(40, 160)
        Me.tx割引率.Name = "tx割引率"
        Me.tx割引率.Size = New System.Drawing.Size(32, 20)
        Me.tx割引率.TabIndex = 18
        Me.tx割引率.Text = "4"
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label2.Location = New System.Drawing.Point(80, 160)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(24, 24)
        Me.Label2.TabIndex = 19
        Me.Label2.Text = "%"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'rb_sinario
        '
        Me.rb_sinario.Location = New System.Drawing.Point(8, 104)
        Me.rb_sinario.Name = "rb_sinario"
        Me.rb_sinario.Size = New System.Drawing.Size(104, 16)
        Me.rb_sinario.TabIndex = 10
        Me.rb_sinario.Text = "シナリオ"
        '
        'rb最適化
        '
        Me.rb最適化.Location = New System.Drawing.Point(8, 80)
        Me.rb最適化.Name = "rb最適化"
        Me.rb最適化.Size = New System.Drawing.Size(104, 16)
        Me.rb最適化.TabIndex = 9
        Me.rb最適化.Text = "最適化"
        '
        'btR読込
        '
        Me.btR読込.Location = New System.Drawing.Point(24, 32)
        Me.btR読込.Name = "btR読込"
        Me.btR読込.Size = New System.Drawing.Size(64, 24)
        Me.btR読込.TabIndex = 4
        Me.btR読込.Text = "読込"
        '
        'gp3
        '
        Me.gp3.BackColor = System.Drawing.Color.Gray
        Me.gp3.Controls.Add(Me.rb事後)
        Me.gp3.Controls.Add(Me.rb予防)
        Me.gp3.Controls.Add(Me.rb最適)
        Me.gp3.Controls.Add(Me.bt計算)
        Me.gp3.Location = New System.Drawing.Point(144, 24)
        Me.gp3.Name = "gp3"
        Me.gp3.Size = New System.Drawing.Size(128, 144)
        Me.gp3.TabIndex = 10
        Me.gp3.TabStop = False
        Me.gp3.Text = "step3.最適化開始"
        '
        'rb事後
        '
        Me.rb事後.Location = New System.Drawing.Point(16, 72)
        Me.rb事後.Name = "rb事後"
        Me.rb事後.Size = New System.Drawing.Size(104, 16)
        Me.rb事後.TabIndex = 8
        Me.rb事後.Text = "事後補修戦略"
        '
        'rb予防
        '
        Me.rb予防.Location = New System.Drawing.Point(16, 48)
        Me.rb予防.Name = "rb予防"
        Me.rb予防.Size = New System.Drawing.Size(104, 16)
        Me.rb予防.TabIndex = 6
        Me.rb予防.Text = "予防補修戦略"
        '
        'rb最適
        '
        Me.rb最適.Location = New System.Drawing.Point(16, 24)
        Me.rb最適.Name = "rb最適"
        Me.rb最適.Size = New System.Drawing.Size(104, 16)
        Me.rb最適.TabIndex = 5
        Me.rb最適.Text = "最適補修戦略"
        '
        'gp4
        '
        Me.gp4.BackColor = System.Drawing.Color.Gray
        Me.gp4.Controls.Add(Me.rb割引)
        Me.gp4.Controls.Add(Me.rb平均)
        Me.gp4.Controls.Add(Me.bt結果)
        Me.gp4.Location = New System.Drawing.Point(144, 184)
        Me.gp4.Name = "gp4"
        Me.gp4.Size = New System.Drawing.Size(128, 120)
        Me.gp4.TabIndex = 11
        Me.gp4.TabStop = False
        Me.gp4.Text = "step4.結果表示"
        '
        'rb割引
        '
        Me.rb割引.Location = New System.Drawing.Point(16, 48)
        Me.rb割引.Name = "rb割引"
        Me.rb割引.Size = New System.Drawing.Size(104, 16)
        Me.rb割引.TabIndex = 8
        Me.rb割引.Text = "割引現在価値法"
        '
        'rb平均
        '
        Me.rb平均.Location = New System.Drawing.Point(16, 24)
        Me.rb平均.Name = "rb平均"
        Me.rb平均.Size = New System.Drawing.Size(104, 16)
        Me.rb平均.TabIndex = 7
        Me.rb平均.Text = "平均費用法"
        '
        'gp5
        '
        Me.gp5.BackColor = System.Drawing.Color.Gray
        Me.gp5.Controls.Add(Me.bt保存)
        Me.gp5.Location = New System.Drawing.Point(144, 320)
        Me.gp5.Name = "gp5"
        Me.gp5.Size = New System.Drawing.Size(128, 64)
        Me.gp5.TabIndex = 12
        Me.gp5.TabStop = False
        Me.gp5.Text = "step5.結果保存"
        '
        'bt保存
        '
        Me.bt保存.Location = New System.Drawing.Point(32, 24)
        Me.bt保存.Name = "bt保存"
        Me.bt保存.Size = New System.Drawing.Size(64, 24)
        Me.bt保存.TabIndex = 4
        Me.bt保存.Text = "保存"
        '
        'bt_ret
        '
        Me.bt_ret.BackColor = System.Drawing.Color.Gray
        Me.bt_ret.Location = New System.Drawing.Point(24, 336)
        Me.bt_ret.Name = "bt_ret"
        Me.bt_ret.Size = New System.Drawing.Size(112, 24)
        Me.bt_ret.TabIndex = 13
        Me.bt_ret.Text = "はじめから"
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.Gray
        Me.Panel1.Location = New System.Drawing.Point(0, 8)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(280, 400)
        Me.Panel1.TabIndex = 14
        '
        '補修戦略
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.BackColor = System.Drawing.Color.Gray
        Me.ClientSize = New System.Drawing.Size(912, 406)
        Me.Controls.Add(Me.gp4)
        Me.Controls.Add(Me.gp3)
        Me.Controls.Add(Me.gp2)
        Me.Controls.Add(Me.gp1)
        Me.Controls.Add(Me.tab)
        Me.Controls.Add(Me.gp5)
        Me.Controls.Add(Me.bt_ret)
        Me.Controls.Add(Me.Panel1)
        Me.Name = "補修戦略"
        Me.Text = "補修戦略モジュール"
        Me.tab.ResumeLayout(False)
        Me.gp1.ResumeLayout(False)
        Me.gp2.ResumeLayout(False)
        Me.gp3.ResumeLayout(False)
        Me.gp4.ResumeLayout(False)
        Me.gp5.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
