<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class Form1
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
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

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.ListBox1 = New System.Windows.Forms.ListBox
        Me.mainMenu1 = New System.Windows.Forms.MainMenu
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.MenuItem2 = New System.Windows.Forms.MenuItem
        Me.MenuItem14 = New System.Windows.Forms.MenuItem
        Me.MenuItem13 = New System.Windows.Forms.MenuItem
        Me.MenuItem4 = New System.Windows.Forms.MenuItem
        Me.MenuItem9 = New System.Windows.Forms.MenuItem
        Me.MenuItem15 = New System.Windows.Forms.MenuItem
        Me.MenuItem10 = New System.Windows.Forms.MenuItem
        Me.MenuItem5 = New System.Windows.Forms.MenuItem
        Me.MenuItem12 = New System.Windows.Forms.MenuItem
        Me.MenuItem18 = New System.Windows.Forms.MenuItem
        Me.MenuItem11 = New System.Windows.Forms.MenuItem
        Me.MenuItem6 = New System.Windows.Forms.MenuItem
        Me.MenuItem17 = New System.Windows.Forms.MenuItem
        Me.MenuItem3 = New System.Windows.Forms.MenuItem
        Me.MenuItem7 = New System.Windows.Forms.MenuItem
        Me.MenuItem16 = New System.Windows.Forms.MenuItem
        Me.MenuItem8 = New System.Windows.Forms.MenuItem
        Me.Timer1 = New System.Windows.Forms.Timer
        Me.Timer2 = New System.Windows.Forms.Timer
        Me.StatusBar1 = New System.Windows.Forms.StatusBar
        Me.SuspendLayout()
        '
        'ListBox1
        '
        Me.ListBox1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ListBox1.Location = New System.Drawing.Point(0, -2)
        Me.ListBox1.Name = "ListBox1"
        Me.ListBox1.Size = New System.Drawing.Size(480, 669)
        Me.ListBox1.TabIndex = 0
        '
        'mainMenu1
        '
        Me.mainMenu1.MenuItems.Add(Me.MenuItem1)
        Me.mainMenu1.MenuItems.Add(Me.MenuItem2)
        '
        'MenuItem1
        '
        Me.MenuItem1.Text = "終了"
        '
        'MenuItem2
        '
        Me.MenuItem2.MenuItems.Add(Me.MenuItem14)
        Me.MenuItem2.MenuItems.Add(Me.MenuItem13)
        Me.MenuItem2.MenuItems.Add(Me.MenuItem4)
        Me.MenuItem2.MenuItems.Add(Me.MenuItem9)
        Me.MenuItem2.MenuItems.Add(Me.MenuItem15)
        Me.MenuItem2.MenuItems.Add(Me.MenuItem10)
        Me.MenuItem2.MenuItems.Add(Me.MenuItem6)
        Me.MenuItem2.MenuItems.Add(Me.MenuItem17)
        Me.MenuItem2.MenuItems.Add(Me.MenuItem3)
        Me.MenuItem2.Text = "メニュー"
        '
        'MenuItem14
        '
        Me.MenuItem14.Text = "記事を開く" & Global.Microsoft.VisualBasic.ChrW(9) & "(&1)"
        '
        'MenuItem13
        '
        Me.MenuItem13.Text = "-"
        '
        'MenuItem4
        '
        Me.MenuItem4.Text = "W+Infoを更新" & Global.Microsoft.VisualBasic.ChrW(9) & "(&2)"
        '
        'MenuItem9
        '
        Me.MenuItem9.Text = "一括ダウンロード" & Global.Microsoft.VisualBasic.ChrW(9) & "(&3)"
        '
        'MenuItem15
        '
        Me.MenuItem15.Text = "-"
        '
        'MenuItem10
        '
        Me.MenuItem10.MenuItems.Add(Me.MenuItem5)
        Me.MenuItem10.MenuItems.Add(Me.MenuItem12)
        Me.MenuItem10.MenuItems.Add(Me.MenuItem18)
        Me.MenuItem10.MenuItems.Add(Me.MenuItem11)
        Me.MenuItem10.Text = "メンテナンス" & Global.Microsoft.VisualBasic.ChrW(9) & "(&4)"
        '
        'MenuItem5
        '
        Me.MenuItem5.Text = "記事一覧を再取得" & Global.Microsoft.VisualBasic.ChrW(9) & "(&1)"
        '
        'MenuItem12
        '
        Me.MenuItem12.Text = "ダウンロード済みの記事を削除" & Global.Microsoft.VisualBasic.ChrW(9) & "(&2)"
        '
        'MenuItem18
        '
        Me.MenuItem18.Text = "-"
        '
        'MenuItem11
        '
        Me.MenuItem11.Text = "アンインストール用削除" & Global.Microsoft.VisualBasic.ChrW(9) & "(&0)"
        '
        'MenuItem6
        '
        Me.MenuItem6.Text = "設定" & Global.Microsoft.VisualBasic.ChrW(9) & "(&5)"
        '
        'MenuItem17
        '
        Me.MenuItem17.Text = "-"
        '
        'MenuItem3
        '
        Me.MenuItem3.MenuItems.Add(Me.MenuItem7)
        Me.MenuItem3.MenuItems.Add(Me.MenuItem16)
        Me.MenuItem3.MenuItems.Add(Me.MenuItem8)
        Me.MenuItem3.Text = "ヘルプ" & Global.Microsoft.VisualBasic.ChrW(9) & "(&6)"
        '
        'MenuItem7
        '
        Me.MenuItem7.Text = "Readme.txtを読む" & Global.Microsoft.VisualBasic.ChrW(9) & "(&1)"
        '
        'MenuItem16
        '
        Me.MenuItem16.Text = "-"
        '
        'MenuItem8
        '
        Me.MenuItem8.Text = "バージョン情報" & Global.Microsoft.VisualBasic.ChrW(9) & "(&2)"
        '
        'Timer1
        '
        Me.Timer1.Interval = 500
        '
        'Timer2
        '
        Me.Timer2.Interval = 55000
        '
        'StatusBar1
        '
        Me.StatusBar1.Location = New System.Drawing.Point(0, 658)
        Me.StatusBar1.Name = "StatusBar1"
        Me.StatusBar1.Size = New System.Drawing.Size(480, 38)
        Me.StatusBar1.Text = "記事が準備できません"
        '
        'Form1
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.ClientSize = New System.Drawing.Size(480, 696)
        Me.Controls.Add(Me.StatusBar1)
        Me.Controls.Add(Me.ListBox1)
        Me.Location = New System.Drawing.Point(0, 52)
        Me.Menu = Me.mainMenu1
        Me.Name = "Form1"
        Me.Text = "W+Info Snatcher Ex "
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents ListBox1 As System.Windows.Forms.ListBox
    Private WithEvents mainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem4 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem5 As System.Windows.Forms.MenuItem
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents MenuItem6 As System.Windows.Forms.MenuItem
    Friend WithEvents Timer2 As System.Windows.Forms.Timer
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem7 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem8 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem9 As System.Windows.Forms.MenuItem
    Friend WithEvents StatusBar1 As System.Windows.Forms.StatusBar
    Friend WithEvents MenuItem10 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem12 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem11 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem14 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem13 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem15 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem16 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem17 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem18 As System.Windows.Forms.MenuItem

End Class
