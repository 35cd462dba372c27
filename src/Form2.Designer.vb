<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form2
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
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.btnAll_1000 = New System.Windows.Forms.RadioButton()
        Me.btnAll_300 = New System.Windows.Forms.RadioButton()
        Me.btnAll_500 = New System.Windows.Forms.RadioButton()
        Me.btnAll_200 = New System.Windows.Forms.RadioButton()
        Me.btnAll_100 = New System.Windows.Forms.RadioButton()
        Me.btnAll_20 = New System.Windows.Forms.RadioButton()
        Me.btnAll_50 = New System.Windows.Forms.RadioButton()
        Me.btnAll_10 = New System.Windows.Forms.RadioButton()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.btnPage_100 = New System.Windows.Forms.RadioButton()
        Me.btnPage_20 = New System.Windows.Forms.RadioButton()
        Me.btnPage_50 = New System.Windows.Forms.RadioButton()
        Me.btnPage_10 = New System.Windows.Forms.RadioButton()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.NumericUpDown1 = New System.Windows.Forms.NumericUpDown()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.CheckBox2 = New System.Windows.Forms.CheckBox()
        Me.CheckBox6 = New System.Windows.Forms.CheckBox()
        Me.CheckBox4 = New System.Windows.Forms.CheckBox()
        Me.CheckBox3 = New System.Windows.Forms.CheckBox()
        Me.CheckBox5 = New System.Windows.Forms.CheckBox()
        Me.CheckBox7 = New System.Windows.Forms.CheckBox()
        Me.NumericUpDown2 = New System.Windows.Forms.NumericUpDown()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.NumericUpDown1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Button2
        '
        Me.Button2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button2.Location = New System.Drawing.Point(183, 507)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(75, 23)
        Me.Button2.TabIndex = 12
        Me.Button2.Text = "キャンセル"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button1.Location = New System.Drawing.Point(102, 507)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(75, 23)
        Me.Button1.TabIndex = 11
        Me.Button1.Text = "OK"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.btnAll_1000)
        Me.GroupBox1.Controls.Add(Me.btnAll_300)
        Me.GroupBox1.Controls.Add(Me.btnAll_500)
        Me.GroupBox1.Controls.Add(Me.btnAll_200)
        Me.GroupBox1.Controls.Add(Me.btnAll_100)
        Me.GroupBox1.Controls.Add(Me.btnAll_20)
        Me.GroupBox1.Controls.Add(Me.btnAll_50)
        Me.GroupBox1.Controls.Add(Me.btnAll_10)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(240, 74)
        Me.GroupBox1.TabIndex = 132
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "取得対象"
        '
        'btnAll_1000
        '
        Me.btnAll_1000.AutoSize = True
        Me.btnAll_1000.Location = New System.Drawing.Point(169, 40)
        Me.btnAll_1000.Name = "btnAll_1000"
        Me.btnAll_1000.Size = New System.Drawing.Size(59, 16)
        Me.btnAll_1000.TabIndex = 138
        Me.btnAll_1000.Text = "1000件"
        Me.btnAll_1000.UseVisualStyleBackColor = True
        '
        'btnAll_300
        '
        Me.btnAll_300.AutoSize = True
        Me.btnAll_300.Location = New System.Drawing.Point(61, 40)
        Me.btnAll_300.Name = "btnAll_300"
        Me.btnAll_300.Size = New System.Drawing.Size(53, 16)
        Me.btnAll_300.TabIndex = 137
        Me.btnAll_300.Text = "300件"
        Me.btnAll_300.UseVisualStyleBackColor = True
        '
        'btnAll_500
        '
        Me.btnAll_500.AutoSize = True
        Me.btnAll_500.Location = New System.Drawing.Point(114, 40)
        Me.btnAll_500.Name = "btnAll_500"
        Me.btnAll_500.Size = New System.Drawing.Size(53, 16)
        Me.btnAll_500.TabIndex = 135
        Me.btnAll_500.Text = "500件"
        Me.btnAll_500.UseVisualStyleBackColor = True
        '
        'btnAll_200
        '
        Me.btnAll_200.AutoSize = True
        Me.btnAll_200.Location = New System.Drawing.Point(6, 40)
        Me.btnAll_200.Name = "btnAll_200"
        Me.btnAll_200.Size = New System.Drawing.Size(53, 16)
        Me.btnAll_200.TabIndex = 136
        Me.btnAll_200.Text = "200件"
        Me.btnAll_200.UseVisualStyleBackColor = True
        '
        'btnAll_100
        '
        Me.btnAll_100.AutoSize = True
        Me.btnAll_100.Location = New System.Drawing.Point(169, 18)
        Me.btnAll_100.Name = "btnAll_100"
        Me.btnAll_100.Size = New System.Drawing.Size(53, 16)
        Me.btnAll_100.TabIndex = 134
        Me.btnAll_100.Text = "100件"
        Me.btnAll_100.UseVisualStyleBackColor = True
        '
        'btnAll_20
        '
        Me.btnAll_20.AutoSize = True
        Me.btnAll_20.Location = New System.Drawing.Point(61, 18)
        Me.btnAll_20.Name = "btnAll_20"
        Me.btnAll_20.Size = New System.Drawing.Size(47, 16)
        Me.btnAll_20.TabIndex = 133
        Me.btnAll_20.Text = "20件"
        Me.btnAll_20.UseVisualStyleBackColor = True
        '
        'btnAll_50
        '
        Me.btnAll_50.AutoSize = True
        Me.btnAll_50.Location = New System.Drawing.Point(114, 18)
        Me.btnAll_50.Name = "btnAll_50"
        Me.btnAll_50.Size = New System.Drawing.Size(47, 16)
        Me.btnAll_50.TabIndex = 131
        Me.btnAll_50.Text = "50件"
        Me.btnAll_50.UseVisualStyleBackColor = True
        '
        'btnAll_10
        '
        Me.btnAll_10.AutoSize = True
        Me.btnAll_10.Checked = True
        Me.btnAll_10.Location = New System.Drawing.Point(6, 18)
        Me.btnAll_10.Name = "btnAll_10"
        Me.btnAll_10.Size = New System.Drawing.Size(47, 16)
        Me.btnAll_10.TabIndex = 132
        Me.btnAll_10.TabStop = True
        Me.btnAll_10.Text = "10件"
        Me.btnAll_10.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.btnPage_100)
        Me.GroupBox2.Controls.Add(Me.btnPage_20)
        Me.GroupBox2.Controls.Add(Me.btnPage_50)
        Me.GroupBox2.Controls.Add(Me.btnPage_10)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 101)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(240, 52)
        Me.GroupBox2.TabIndex = 133
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "ページング対象"
        '
        'btnPage_100
        '
        Me.btnPage_100.AutoSize = True
        Me.btnPage_100.Location = New System.Drawing.Point(169, 18)
        Me.btnPage_100.Name = "btnPage_100"
        Me.btnPage_100.Size = New System.Drawing.Size(53, 16)
        Me.btnPage_100.TabIndex = 134
        Me.btnPage_100.Text = "100件"
        Me.btnPage_100.UseVisualStyleBackColor = True
        '
        'btnPage_20
        '
        Me.btnPage_20.AutoSize = True
        Me.btnPage_20.Location = New System.Drawing.Point(61, 18)
        Me.btnPage_20.Name = "btnPage_20"
        Me.btnPage_20.Size = New System.Drawing.Size(47, 16)
        Me.btnPage_20.TabIndex = 133
        Me.btnPage_20.Text = "20件"
        Me.btnPage_20.UseVisualStyleBackColor = True
        '
        'btnPage_50
        '
        Me.btnPage_50.AutoSize = True
        Me.btnPage_50.Location = New System.Drawing.Point(114, 18)
        Me.btnPage_50.Name = "btnPage_50"
        Me.btnPage_50.Size = New System.Drawing.Size(47, 16)
        Me.btnPage_50.TabIndex = 131
        Me.btnPage_50.Text = "50件"
        Me.btnPage_50.UseVisualStyleBackColor = True
        '
        'btnPage_10
        '
        Me.btnPage_10.AutoSize = True
        Me.btnPage_10.Checked = True
        Me.btnPage_10.Location = New System.Drawing.Point(6, 18)
        Me.btnPage_10.Name = "btnPage_10"
        Me.btnPage_10.Size = New System.Drawing.Size(47, 16)
        Me.btnPage_10.TabIndex = 132
        Me.btnPage_10.TabStop = True
        Me.btnPage_10.Text = "10件"
        Me.btnPage_10.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 172)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(74, 12)
        Me.Label1.TabIndex = 134
        Me.Label1.Text = "処理待ち時間"
        '
        'NumericUpDown1
        '
        Me.NumericUpDown1.Location = New System.Drawing.Point(102, 170)
        Me.NumericUpDown1.Maximum = New Decimal(New Integer() {99999999, 0, 0, 0})
        Me.NumericUpDown1.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumericUpDown1.Name = "NumericUpDown1"
        Me.NumericUpDown1.Size = New System.Drawing.Size(149, 19)
        Me.NumericUpDown1.TabIndex = 135
        Me.NumericUpDown1.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'CheckBox1
        '
        Me.CheckBox1.AutoSize = True
        Me.CheckBox1.Location = New System.Drawing.Point(12, 229)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(190, 16)
        Me.CheckBox1.TabIndex = 136
        Me.CheckBox1.Text = "処理終了時にメッセージを表示する"
        Me.CheckBox1.UseVisualStyleBackColor = True
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(9, 352)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(239, 19)
        Me.TextBox1.TabIndex = 137
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(9, 334)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(225, 12)
        Me.Label2.TabIndex = 138
        Me.Label2.Text = "処理終了時に起動するプログラムのファイルパス"
        '
        'CheckBox2
        '
        Me.CheckBox2.AutoSize = True
        Me.CheckBox2.Location = New System.Drawing.Point(12, 251)
        Me.CheckBox2.Name = "CheckBox2"
        Me.CheckBox2.Size = New System.Drawing.Size(148, 16)
        Me.CheckBox2.TabIndex = 139
        Me.CheckBox2.Text = "エラーメッセージを表示する"
        Me.CheckBox2.UseVisualStyleBackColor = True
        '
        'CheckBox6
        '
        Me.CheckBox6.AutoSize = True
        Me.CheckBox6.Location = New System.Drawing.Point(12, 478)
        Me.CheckBox6.Name = "CheckBox6"
        Me.CheckBox6.Size = New System.Drawing.Size(200, 16)
        Me.CheckBox6.TabIndex = 150
        Me.CheckBox6.Text = "FTP送信時にPASVモードを使用する"
        Me.CheckBox6.UseVisualStyleBackColor = True
        '
        'CheckBox4
        '
        Me.CheckBox4.AutoSize = True
        Me.CheckBox4.Location = New System.Drawing.Point(12, 456)
        Me.CheckBox4.Name = "CheckBox4"
        Me.CheckBox4.Size = New System.Drawing.Size(234, 16)
        Me.CheckBox4.TabIndex = 154
        Me.CheckBox4.Text = "一番低い数字からFTPディレクトリを生成する"
        Me.CheckBox4.UseVisualStyleBackColor = True
        '
        'CheckBox3
        '
        Me.CheckBox3.AutoSize = True
        Me.CheckBox3.Location = New System.Drawing.Point(12, 434)
        Me.CheckBox3.Name = "CheckBox3"
        Me.CheckBox3.Size = New System.Drawing.Size(227, 16)
        Me.CheckBox3.TabIndex = 153
        Me.CheckBox3.Text = "FTPディレクトリ自動生成機能を有効にする"
        Me.CheckBox3.UseVisualStyleBackColor = True
        '
        'CheckBox5
        '
        Me.CheckBox5.AutoSize = True
        Me.CheckBox5.Location = New System.Drawing.Point(12, 412)
        Me.CheckBox5.Name = "CheckBox5"
        Me.CheckBox5.Size = New System.Drawing.Size(217, 16)
        Me.CheckBox5.TabIndex = 152
        Me.CheckBox5.Text = "使用済みキーワードは自動的に削除する"
        Me.CheckBox5.UseVisualStyleBackColor = True
        '
        'CheckBox7
        '
        Me.CheckBox7.AutoSize = True
        Me.CheckBox7.Location = New System.Drawing.Point(12, 390)
        Me.CheckBox7.Name = "CheckBox7"
        Me.CheckBox7.Size = New System.Drawing.Size(205, 16)
        Me.CheckBox7.TabIndex = 151
        Me.CheckBox7.Text = "キーワード重複防止機能を有効にする"
        Me.CheckBox7.UseVisualStyleBackColor = True
        '
        'NumericUpDown2
        '
        Me.NumericUpDown2.Location = New System.Drawing.Point(102, 195)
        Me.NumericUpDown2.Maximum = New Decimal(New Integer() {2147483647, 0, 0, 0})
        Me.NumericUpDown2.Minimum = New Decimal(New Integer() {1, 0, 0, -2147483648})
        Me.NumericUpDown2.Name = "NumericUpDown2"
        Me.NumericUpDown2.Size = New System.Drawing.Size(149, 19)
        Me.NumericUpDown2.TabIndex = 156
        Me.NumericUpDown2.Value = New Decimal(New Integer() {100000, 0, 0, 0})
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 197)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(71, 12)
        Me.Label3.TabIndex = 155
        Me.Label3.Text = "FTP待ち時間"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(10, 281)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(186, 12)
        Me.Label4.TabIndex = 158
        Me.Label4.Text = "キーワードファイルの取得先ファイルパス"
        '
        'TextBox2
        '
        Me.TextBox2.Location = New System.Drawing.Point(11, 299)
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New System.Drawing.Size(239, 19)
        Me.TextBox2.TabIndex = 157
        '
        'Button3
        '
        Me.Button3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button3.Location = New System.Drawing.Point(9, 507)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(85, 23)
        Me.Button3.TabIndex = 159
        Me.Button3.Text = "処理履歴クリア"
        Me.Button3.UseVisualStyleBackColor = True
        '
        'Form2
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(263, 533)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.TextBox2)
        Me.Controls.Add(Me.NumericUpDown2)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.CheckBox4)
        Me.Controls.Add(Me.CheckBox3)
        Me.Controls.Add(Me.CheckBox5)
        Me.Controls.Add(Me.CheckBox7)
        Me.Controls.Add(Me.CheckBox6)
        Me.Controls.Add(Me.CheckBox2)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.CheckBox1)
        Me.Controls.Add(Me.NumericUpDown1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "Form2"
        Me.Text = "設定変更"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.NumericUpDown1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents btnAll_100 As System.Windows.Forms.RadioButton
    Friend WithEvents btnAll_20 As System.Windows.Forms.RadioButton
    Friend WithEvents btnAll_50 As System.Windows.Forms.RadioButton
    Friend WithEvents btnAll_10 As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents btnPage_100 As System.Windows.Forms.RadioButton
    Friend WithEvents btnPage_20 As System.Windows.Forms.RadioButton
    Friend WithEvents btnPage_50 As System.Windows.Forms.RadioButton
    Friend WithEvents btnPage_10 As System.Windows.Forms.RadioButton
    Friend WithEvents btnAll_1000 As System.Windows.Forms.RadioButton
    Friend WithEvents btnAll_300 As System.Windows.Forms.RadioButton
    Friend WithEvents btnAll_500 As System.Windows.Forms.RadioButton
    Friend WithEvents btnAll_200 As System.Windows.Forms.RadioButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents NumericUpDown1 As System.Windows.Forms.NumericUpDown
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents CheckBox2 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox6 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox4 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox3 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox5 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox7 As System.Windows.Forms.CheckBox
    Friend WithEvents NumericUpDown2 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents Button3 As System.Windows.Forms.Button
End Class
