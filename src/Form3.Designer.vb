<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form3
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
    Private mainMenu1 As System.Windows.Forms.MainMenu

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.mainMenu1 = New System.Windows.Forms.MainMenu
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.MenuItem2 = New System.Windows.Forms.MenuItem
        Me.Label3 = New System.Windows.Forms.Label
        Me.NumericUpDown1 = New System.Windows.Forms.NumericUpDown
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.NumericUpDown2 = New System.Windows.Forms.NumericUpDown
        Me.Label7 = New System.Windows.Forms.Label
        Me.ComboBox1 = New System.Windows.Forms.ComboBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.CheckBox4 = New System.Windows.Forms.CheckBox
        Me.Label10 = New System.Windows.Forms.Label
        Me.CheckBox5 = New System.Windows.Forms.CheckBox
        Me.Label11 = New System.Windows.Forms.Label
        Me.NumericUpDown5 = New System.Windows.Forms.NumericUpDown
        Me.Label12 = New System.Windows.Forms.Label
        Me.Label13 = New System.Windows.Forms.Label
        Me.NumericUpDown6 = New System.Windows.Forms.NumericUpDown
        Me.Label14 = New System.Windows.Forms.Label
        Me.Label15 = New System.Windows.Forms.Label
        Me.Label16 = New System.Windows.Forms.Label
        Me.NumericUpDown7 = New System.Windows.Forms.NumericUpDown
        Me.Label17 = New System.Windows.Forms.Label
        Me.Label18 = New System.Windows.Forms.Label
        Me.NumericUpDown8 = New System.Windows.Forms.NumericUpDown
        Me.Label19 = New System.Windows.Forms.Label
        Me.CheckBox6 = New System.Windows.Forms.CheckBox
        Me.Label20 = New System.Windows.Forms.Label
        Me.CheckBox7 = New System.Windows.Forms.CheckBox
        Me.Label21 = New System.Windows.Forms.Label
        Me.TextBox1 = New System.Windows.Forms.TextBox
        Me.Button2 = New System.Windows.Forms.Button
        Me.Label22 = New System.Windows.Forms.Label
        Me.CheckBox8 = New System.Windows.Forms.CheckBox
        Me.TextBox2 = New System.Windows.Forms.TextBox
        Me.Button1 = New System.Windows.Forms.Button
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.SuspendLayout()
        '
        'mainMenu1
        '
        Me.mainMenu1.MenuItems.Add(Me.MenuItem1)
        Me.mainMenu1.MenuItems.Add(Me.MenuItem2)
        '
        'MenuItem1
        '
        Me.MenuItem1.Text = "OK"
        '
        'MenuItem2
        '
        Me.MenuItem2.Text = "キャンセル"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(3, 188)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(193, 40)
        Me.Label3.Tag = ""
        Me.Label3.Text = "フォントサイズ:"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'NumericUpDown1
        '
        Me.NumericUpDown1.Location = New System.Drawing.Point(202, 188)
        Me.NumericUpDown1.Maximum = New Decimal(New Integer() {72, 0, 0, 0})
        Me.NumericUpDown1.Minimum = New Decimal(New Integer() {3, 0, 0, 0})
        Me.NumericUpDown1.Name = "NumericUpDown1"
        Me.NumericUpDown1.Size = New System.Drawing.Size(107, 36)
        Me.NumericUpDown1.TabIndex = 3
        Me.NumericUpDown1.Tag = ""
        Me.NumericUpDown1.Value = New Decimal(New Integer() {9, 0, 0, 0})
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(315, 188)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(102, 40)
        Me.Label5.Tag = ""
        Me.Label5.Text = "pt"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(3, 394)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(193, 40)
        Me.Label4.Tag = ""
        Me.Label4.Text = "フォントサイズ:"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(315, 394)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(102, 40)
        Me.Label6.Tag = ""
        Me.Label6.Text = "pt"
        '
        'NumericUpDown2
        '
        Me.NumericUpDown2.Location = New System.Drawing.Point(202, 394)
        Me.NumericUpDown2.Maximum = New Decimal(New Integer() {72, 0, 0, 0})
        Me.NumericUpDown2.Minimum = New Decimal(New Integer() {3, 0, 0, 0})
        Me.NumericUpDown2.Name = "NumericUpDown2"
        Me.NumericUpDown2.Size = New System.Drawing.Size(107, 36)
        Me.NumericUpDown2.TabIndex = 10
        Me.NumericUpDown2.Tag = ""
        Me.NumericUpDown2.Value = New Decimal(New Integer() {9, 0, 0, 0})
        '
        'Label7
        '
        Me.Label7.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.Label7.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.Label7.Location = New System.Drawing.Point(3, 15)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(445, 40)
        Me.Label7.Text = "　W+Info Snatcher Exの設定"
        '
        'ComboBox1
        '
        Me.ComboBox1.Location = New System.Drawing.Point(222, 55)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(223, 41)
        Me.ComboBox1.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(3, 55)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(208, 40)
        Me.Label2.Text = "フォントファミリ:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label9
        '
        Me.Label9.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.Label9.Location = New System.Drawing.Point(3, 888)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(448, 40)
        Me.Label9.Text = "　＜W+Infoの設定＞"
        '
        'CheckBox4
        '
        Me.CheckBox4.Location = New System.Drawing.Point(36, 102)
        Me.CheckBox4.Name = "CheckBox4"
        Me.CheckBox4.Size = New System.Drawing.Size(399, 40)
        Me.CheckBox4.TabIndex = 2
        Me.CheckBox4.Text = "Xcrawlを有効にする"
        '
        'Label10
        '
        Me.Label10.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.Label10.Location = New System.Drawing.Point(0, 148)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(445, 40)
        Me.Label10.Text = "　＜記事一覧＞"
        '
        'CheckBox5
        '
        Me.CheckBox5.Location = New System.Drawing.Point(36, 231)
        Me.CheckBox5.Name = "CheckBox5"
        Me.CheckBox5.Size = New System.Drawing.Size(396, 40)
        Me.CheckBox5.TabIndex = 4
        Me.CheckBox5.Text = "[→]で詳細記事へ移動する"
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(315, 274)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(102, 40)
        Me.Label11.Tag = ""
        Me.Label11.Text = "行移動"
        '
        'NumericUpDown5
        '
        Me.NumericUpDown5.Location = New System.Drawing.Point(202, 274)
        Me.NumericUpDown5.Maximum = New Decimal(New Integer() {20, 0, 0, 0})
        Me.NumericUpDown5.Minimum = New Decimal(New Integer() {2, 0, 0, 0})
        Me.NumericUpDown5.Name = "NumericUpDown5"
        Me.NumericUpDown5.Size = New System.Drawing.Size(107, 36)
        Me.NumericUpDown5.TabIndex = 5
        Me.NumericUpDown5.Tag = ""
        Me.NumericUpDown5.Value = New Decimal(New Integer() {9, 0, 0, 0})
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(3, 274)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(193, 40)
        Me.Label12.Tag = ""
        Me.Label12.Text = "左右カーソルで:"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label13
        '
        Me.Label13.Location = New System.Drawing.Point(315, 314)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(102, 40)
        Me.Label13.Tag = ""
        Me.Label13.Text = "行移動"
        '
        'NumericUpDown6
        '
        Me.NumericUpDown6.Location = New System.Drawing.Point(202, 314)
        Me.NumericUpDown6.Maximum = New Decimal(New Integer() {30, 0, 0, 0})
        Me.NumericUpDown6.Minimum = New Decimal(New Integer() {2, 0, 0, 0})
        Me.NumericUpDown6.Name = "NumericUpDown6"
        Me.NumericUpDown6.Size = New System.Drawing.Size(107, 36)
        Me.NumericUpDown6.TabIndex = 6
        Me.NumericUpDown6.Tag = ""
        Me.NumericUpDown6.Value = New Decimal(New Integer() {9, 0, 0, 0})
        '
        'Label14
        '
        Me.Label14.Location = New System.Drawing.Point(3, 314)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(193, 40)
        Me.Label14.Tag = ""
        Me.Label14.Text = "Xcrawlで:"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label15
        '
        Me.Label15.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.Label15.Location = New System.Drawing.Point(3, 354)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(442, 40)
        Me.Label15.Text = "　＜詳細記事＞"
        '
        'Label16
        '
        Me.Label16.Location = New System.Drawing.Point(315, 474)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(130, 40)
        Me.Label16.Tag = ""
        Me.Label16.Text = "文字移動"
        '
        'NumericUpDown7
        '
        Me.NumericUpDown7.Location = New System.Drawing.Point(202, 474)
        Me.NumericUpDown7.Maximum = New Decimal(New Integer() {512, 0, 0, 0})
        Me.NumericUpDown7.Minimum = New Decimal(New Integer() {2, 0, 0, 0})
        Me.NumericUpDown7.Name = "NumericUpDown7"
        Me.NumericUpDown7.Size = New System.Drawing.Size(107, 36)
        Me.NumericUpDown7.TabIndex = 12
        Me.NumericUpDown7.Tag = ""
        Me.NumericUpDown7.Value = New Decimal(New Integer() {9, 0, 0, 0})
        '
        'Label17
        '
        Me.Label17.Location = New System.Drawing.Point(3, 474)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(193, 40)
        Me.Label17.Tag = ""
        Me.Label17.Text = "Xcrawlで:"
        Me.Label17.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label18
        '
        Me.Label18.Location = New System.Drawing.Point(315, 434)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(130, 40)
        Me.Label18.Tag = ""
        Me.Label18.Text = "文字移動"
        '
        'NumericUpDown8
        '
        Me.NumericUpDown8.Location = New System.Drawing.Point(202, 434)
        Me.NumericUpDown8.Maximum = New Decimal(New Integer() {256, 0, 0, 0})
        Me.NumericUpDown8.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumericUpDown8.Name = "NumericUpDown8"
        Me.NumericUpDown8.Size = New System.Drawing.Size(107, 36)
        Me.NumericUpDown8.TabIndex = 11
        Me.NumericUpDown8.Tag = ""
        Me.NumericUpDown8.Value = New Decimal(New Integer() {9, 0, 0, 0})
        '
        'Label19
        '
        Me.Label19.Location = New System.Drawing.Point(3, 434)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(193, 40)
        Me.Label19.Tag = ""
        Me.Label19.Text = "上下カーソルで:"
        Me.Label19.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'CheckBox6
        '
        Me.CheckBox6.Location = New System.Drawing.Point(36, 516)
        Me.CheckBox6.Name = "CheckBox6"
        Me.CheckBox6.Size = New System.Drawing.Size(396, 40)
        Me.CheckBox6.TabIndex = 13
        Me.CheckBox6.Text = "IEコンポーネントを使用しない"
        '
        'Label20
        '
        Me.Label20.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.Label20.Location = New System.Drawing.Point(0, 559)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(445, 40)
        Me.Label20.Text = "　＜その他＞"
        '
        'CheckBox7
        '
        Me.CheckBox7.Location = New System.Drawing.Point(36, 602)
        Me.CheckBox7.Name = "CheckBox7"
        Me.CheckBox7.Size = New System.Drawing.Size(360, 40)
        Me.CheckBox7.TabIndex = 14
        Me.CheckBox7.Text = "通信終了時に切断を試みる"
        '
        'Label21
        '
        Me.Label21.Location = New System.Drawing.Point(33, 665)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(363, 60)
        Me.Label21.Text = "記事本文が以下にマッチしたら" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "一括ダウンロードから除外する"
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(33, 728)
        Me.TextBox1.Multiline = True
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(363, 111)
        Me.TextBox1.TabIndex = 15
        Me.TextBox1.Text = ".*"
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(252, 845)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(144, 40)
        Me.Button2.TabIndex = 16
        Me.Button2.Text = "デフォルト"
        '
        'Label22
        '
        Me.Label22.Location = New System.Drawing.Point(33, 845)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(200, 40)
        Me.Label22.Text = "（正規表現で）"
        '
        'CheckBox8
        '
        Me.CheckBox8.Location = New System.Drawing.Point(36, 931)
        Me.CheckBox8.Name = "CheckBox8"
        Me.CheckBox8.Size = New System.Drawing.Size(409, 40)
        Me.CheckBox8.TabIndex = 38
        Me.CheckBox8.Text = "W+Info Agent を使う"
        '
        'TextBox2
        '
        Me.TextBox2.Enabled = False
        Me.TextBox2.Location = New System.Drawing.Point(83, 977)
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.ReadOnly = True
        Me.TextBox2.Size = New System.Drawing.Size(253, 41)
        Me.TextBox2.TabIndex = 39
        Me.TextBox2.Text = "\recv.rss"
        '
        'Button1
        '
        Me.Button1.Enabled = False
        Me.Button1.Location = New System.Drawing.Point(342, 978)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(103, 40)
        Me.Button1.TabIndex = 40
        Me.Button1.Text = "参照..."
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'Form3
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(192.0!, 192.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(480, 696)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.TextBox2)
        Me.Controls.Add(Me.CheckBox8)
        Me.Controls.Add(Me.Label22)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.Label21)
        Me.Controls.Add(Me.CheckBox7)
        Me.Controls.Add(Me.Label20)
        Me.Controls.Add(Me.CheckBox6)
        Me.Controls.Add(Me.Label16)
        Me.Controls.Add(Me.NumericUpDown7)
        Me.Controls.Add(Me.Label17)
        Me.Controls.Add(Me.Label18)
        Me.Controls.Add(Me.NumericUpDown8)
        Me.Controls.Add(Me.Label19)
        Me.Controls.Add(Me.Label15)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.NumericUpDown6)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.NumericUpDown5)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.CheckBox5)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.CheckBox4)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.NumericUpDown2)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.NumericUpDown1)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.ComboBox1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label7)
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(0, 52)
        Me.Menu = Me.mainMenu1
        Me.MinimizeBox = False
        Me.Name = "Form3"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents NumericUpDown1 As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumericUpDown2 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents CheckBox4 As System.Windows.Forms.CheckBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents CheckBox5 As System.Windows.Forms.CheckBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents NumericUpDown5 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents NumericUpDown6 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents NumericUpDown7 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents NumericUpDown8 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents CheckBox6 As System.Windows.Forms.CheckBox
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents CheckBox7 As System.Windows.Forms.CheckBox
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents CheckBox8 As System.Windows.Forms.CheckBox
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
End Class
