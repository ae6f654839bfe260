' Shows the titles of a locally stored RSS feed in a list and shows the selected item's shortened
' description in the status bar. On load it reads settings from Form3 and picks the source and
' cache paths, with agent mode moving the cache into the agent file's folder. It then copies the
' feed XML, weather image and content file into the cache, purging stale downloads when the source
' is newer, and fills ListBox1 and Form2.ComboBox1 in the same order from the shared doc. Window
' activation repeats that freshness check. Menu commands set a registry update flag, download each
' eligible item's linked page into a numbered .txt file, or clear cached files.
Option Strict On

Imports System.Xml
Imports System.Net
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Reflection
Imports System.Windows.Forms
Imports System.Runtime.InteropServices
Imports Microsoft.VisualBasic
Imports Microsoft.Win32
Imports System.ComponentModel
Imports System.Threading

Public Class Form1
    Inherits System.Windows.Forms.Form

    Public VersionInfo As New System.Version(1, 9, 2, 0)
    Public ReleaseType As String = "beta"

#Region " Windows フォーム デザイナで生成されたコード "

    Public Sub New()
        MyBase.New()

        'この呼び出しは Windows フォーム デザイナで必要です。
        InitializeComponent()

        'InitializeComponent() 呼び出しの後で初期化を追加します。

    End Sub

    ''' <summary>
    ''' Form2 is shown modally from this form's list, so it is hidden whenever the main window
    ''' closes, including through MenuItem1 and MenuItem11.
    ''' </summary>
    Private Sub Form1_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Form2.Hide()
    End Sub

#End Region

    ''' <summary>
    ''' Holds the feed last loaded by ReadXmlTitle, replaced on each Load. Statusbar_WriteLine
    ''' queries it by 1-based item position, so its item order must match the rows of ListBox1, and
    ''' it is changed in place when a description is shortened for the status bar.
    ''' </summary>
    Public doc As New System.Xml.XmlDocument

    ''' <summary>
    ''' The org* fields are the source side that is only read and copied from. In agent mode
    ''' Form1_Load repoints orgXmlPass to the agent's file, while the weather image and content
    ''' source paths stay under FBDir.
    ''' </summary>
    Public FBDir As String = "\Application Data\FeedBase"
    Public orgXmlPass As String = FBDir & "\Tmp\recv.rss"
    Public orgWeatherImg As String = FBDir & "\Tmp\weather_large.jpg"
    Public orgContent As String = FBDir & "\Tmp\contents.eml"
    Public orgData As String = FBDir & "\Accounts\Server\Storage\DATA"
    Public orgStatus As String = orgData & "\Status.txt"

    Private asm As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly
    ''' <summary>
    ''' Folder of the running assembly; the cache folder, the helper executables and the readme are
    ''' all resolved against it.
    ''' </summary>
    Private stCurrentDir As String = System.IO.Path.GetDirectoryName(asm.Location)

    ''' <summary>
    ''' Default cache folder. Form1_Load may repoint it, together with the six cache paths below, to
    ''' the agent file's folder. Downloads, purges and MenuItem12 all act on whatever it names at
    ''' the time.
    ''' </summary>
    Public WorkDir As String = stCurrentDir & "\cache"
    Public ForceUpdater As String = stCurrentDir & "\Winfo-ForceUpdate.exe"
    ''' <summary>
    ''' Started after a bulk download in MenuItem9 when Form3.AutoDisconnect is set.
    ''' </summary>
    Public Disconnecter As String = stCurrentDir & "\disconnect.exe"
    Public ReadmePass As String = stCurrentDir & "\readme.txt"
    ''' <summary>
    ''' Cached copy of the feed. Its last write time is compared with orgXmlPass to decide whether
    ''' downloaded files are stale.
    ''' </summary>
    Public XmlPass As String = WorkDir & "\w-info.xml"
    Public WeatherImg As String = WorkDir & "\weather.jpg"
    Public Content As String = WorkDir & "\willcom.eml"
    Public ContentHtml As String = WorkDir & "\contents.eht"
    Public ContentHtml2 As String = WorkDir & "\contents.htm"
    Public DownloadCache As String = WorkDir & "\dlcache.htm"

    ''' <summary>
    ''' Armed by F20 so that the next Up/Down release jumps by Form3.XcrawlScrollAmount
    ''' instead of one step. Timer1 clears it 500 ms later.
    ''' </summary>
    Private XcrawlFlag As Boolean = False

    ''' <summary>
    ''' Runs the default instance My.Forms.Form1, so the Form1 shown here is the same object that
    ''' default-instance references reach. STAThread is needed for Windows Forms dialogs and
    ''' controls.
    ''' </summary>
    <STAThread()> Public Shared Sub Main()
        Application.Run(My.Forms.Form1)
    End Sub

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Detaches the Activated handler for the whole of Load, because the message boxes shown
        ' here reactivate the form and would otherwise run the freshness prompt in the middle of
        ' loading. It is reattached as the last step.
        RemoveHandler Me.Activated, New System.EventHandler(AddressOf Me.Form1_Activated)
        ' First run only: the cache folder is created after telling the user, so later GetFiles
        ' and Copy calls have a folder to act on.
        If System.IO.Directory.Exists(WorkDir) = False Then
            MessageBox.Show("カレントディレクトリに作業フォルダを作成します。" & vbLf & _
           "メニューからreadme.txtを開けますので、ご使用前に必ずお読みください。", "初回起動時のおしらせ", _
           MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            System.IO.Directory.CreateDirectory(WorkDir)
        End If
        '設定をロード
        Form3.LoadSettings()

        ' In agent mode with an existing agent file, the source becomes that file and every cache
        ' path is rebuilt under its folder. If the file is missing, agent mode is switched off in
        ' Form3, and the default paths set above stay in use.
        If Form3.UseWInfoAgent Then
            '使用するパスを変更
            If System.IO.File.Exists(Form3.WInfoAgentPath) Then
                orgXmlPass = Form3.WInfoAgentPath
                WorkDir = System.IO.Path.GetDirectoryName(Form3.WInfoAgentPath)
                XmlPass = WorkDir & "\w-info.xml"
                WeatherImg = WorkDir & "\weather.jpg"
                Content = WorkDir & "\willcom.eml"
                ContentHtml = WorkDir & "\contents.eht"
                ContentHtml2 = WorkDir & "\contents.htm"
                DownloadCache = WorkDir & "\dlcache.htm"
            Else
                '見つからない場合、そもそも存在しないので復元だの起動だのもできない。
                '設定を補正
                MessageBox.Show("W+Infoの記事ファイルが見つかりませんでした。" & vbLf & _
               "W+Info Agentを利用する場合はパスを正確に設定してください。", "おしらせ", _
               MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                Form3.UseWInfoAgent = False
            End If
        End If

        'W+Info記事の存在をチェック
        If System.IO.Directory.Exists(FBDir & "\Tmp") = False And Form3.UseWInfoAgent = False Then
            If MessageBox.Show("純正W+Infoの記事がないか、完全に破損しています。" & vbLf & _
           "記事が更新できるように今すぐ再起動して修復しますか？", "W+Infoトラブルシュータ", _
           MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) _
           = Windows.Forms.DialogResult.Yes Then
                ' Yes passes the reset to PowerState.SystemReset. No only warns that updates wait
                ' until a restart, and loading continues with whatever cache exists.
                Dim PS As New PowerState
                PS.SystemReset()
            Else
                MessageBox.Show("再起動するまで純正W+Infoの記事の更新はできませんのでご注意ください。", _
               "W+Infoトラブルシュータ", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, _
               MessageBoxDefaultButton.Button1)
            End If
        ElseIf Not System.IO.File.Exists(orgXmlPass) Then
            'XMLの存在をチェック
            If MessageBox.Show("最新の記事ファイルが見つかりませんでした。" & vbLf & _
           "今すぐサーバに接続して更新しますか？" & vbLf & "（「いいえ」で前回取得済みの記事で表示します）", "W+Infoトラブルシュータ", _
           MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) _
           = Windows.Forms.DialogResult.Yes Then
                ' ReloadWinfo only sets the registry flag, so there is nothing new to show yet.
                ' The application is asked to exit, and Exit Sub stops the rest of Load from
                ' running in the meantime.
                ReloadWinfo()
                MessageBox.Show("更新が終わってから改めて起動しなおしてください。", "W+Infoトラブルシュータ", _
               MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                Application.Exit()
                Exit Sub
            End If
        Else
            ' The comparison needs both files. On a first run the cache file is absent, so control
            ' goes straight to the unconditional copies below.
            If System.IO.File.Exists(orgXmlPass) And System.IO.File.Exists(XmlPass) Then
                '最新のXMLがキャッシュよりも新しいかチェック
                Dim LastModified As System.DateTime
                Dim files() As String
                Dim file As String
                LastModified = System.IO.File.GetLastWriteTime(orgXmlPass)
                ' Strictly newer only. For example, a source written at 10:05 against a cache
                ' written at 10:00 purges downloads. Equal times purge nothing. In agent mode
                ' WorkDir is the agent's own folder, so only .txt downloads are removed there.
                If LastModified.Ticks > System.IO.File.GetLastWriteTime(XmlPass).Ticks Then
                    '新しいなら、基本情報以外のファイルをwork directoryから消してコピー
                    '全てのtxtファイルを削除
                    files = System.IO.Directory.GetFiles(WorkDir, "*.txt")
                    For Each file In files
                        System.IO.File.Delete(file)
                    Next
                    If Form3.UseWInfoAgent = False Then
                        '画像ファイルも削除
                        files = System.IO.Directory.GetFiles(WorkDir, "*.jpg")
                        For Each file In files
                            System.IO.File.Delete(file)
                        Next
                        files = System.IO.Directory.GetFiles(WorkDir, "*.gif")
                        For Each file In files
                            System.IO.File.Delete(file)
                        Next
                        files = System.IO.Directory.GetFiles(WorkDir, "*.png")
                        For Each file In files
                            System.IO.File.Delete(file)
                        Next
                        files = System.IO.Directory.GetFiles(WorkDir, "*.eml")
                        For Each file In files
                            System.IO.File.Delete(file)
                        Next
                    End If
                    'Xmlと天気図と本文をコピー
                    System.IO.File.Copy(orgXmlPass, XmlPass, True)
                    System.IO.File.Copy(orgWeatherImg, WeatherImg, True)
                    System.IO.File.Copy(orgContent, Content, True)
                    '再起動時にも情報処理が終わるようにしておく
                End If
            End If
            ' Runs on every launch that reaches this branch, whether or not the source was newer,
            ' so the cache mirrors the source each time. Overwrite True replaces existing targets,
            ' and File.Copy throws if a source file is missing.
            System.IO.File.Copy(orgXmlPass, XmlPass, True)
            System.IO.File.Copy(orgWeatherImg, WeatherImg, True)
            System.IO.File.Copy(orgContent, Content, True)
        End If

        'XMLをキャッシュにコピーした後処理
        If Not System.IO.File.Exists(XmlPass) Then
            '記事ファイルが存在しなければメニューを無効化
            ListBox1.Hide()
            ' With no cached feed, every command that needs a listed item is disabled along with
            ' the hidden list.
            MenuItem14.Enabled = False
            MenuItem4.Enabled = False
            MenuItem9.Enabled = False
            MenuItem5.Enabled = False
            MenuItem12.Enabled = False
        Else
            ' Fills both lists. Focus lets the arrow-key handlers receive keys at once.
            ReadXmlTitle(XmlPass)
            ListBox1.Focus()
            ' Setting the index raises SelectedIndexChanged, which fills the status bar. A feed
            ' that could not be read leaves the list empty, with nothing to select.
            If ListBox1.Items.Count > 0 Then
                ListBox1.SelectedIndex = 0
            End If
        End If

        AddHandler Me.Activated, New System.EventHandler(AddressOf Me.Form1_Activated)
    End Sub

    ''' <summary>
    ''' Repeats the freshness check from Load each time the window is activated, for example after
    ''' returning from Form2 or another program.
    ''' </summary>
    Private Sub Form1_Activated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        If System.IO.File.Exists(orgXmlPass) And System.IO.File.Exists(XmlPass) Then
            '最新のXMLがキャッシュよりも新しいかチェック
            Dim LastModified As System.DateTime
            Dim files() As String
            Dim file As String
            LastModified = System.IO.File.GetLastWriteTime(orgXmlPass)
            If LastModified.Ticks > System.IO.File.GetLastWriteTime(XmlPass).Ticks Then
                ' Detached before the message box, because closing the dialog reactivates the form
                ' and would re-enter this handler. It is reattached whatever the answer, so
                ' answering No brings the prompt back on a later activation while the source stays
                ' newer.
                RemoveHandler Me.Activated, New System.EventHandler(AddressOf Me.Form1_Activated)
                '新しいなら、基本情報以外のファイルをwork directoryから消してコピー
                If MessageBox.Show("最新の記事が見つかりました。" & vbLf & _
               "ダウンロード済みファイルを削除して、記事一覧を更新します。", _
               "おしらせ", MessageBoxButtons.YesNo, MessageBoxIcon.Question, _
               MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then
                    '全てのtxtファイルを削除
                    files = System.IO.Directory.GetFiles(WorkDir, "*.txt")
                    For Each file In files
                        System.IO.File.Delete(file)
                    Next
                    If Form3.UseWInfoAgent = False Then
                        '画像ファイルも削除
                        files = System.IO.Directory.GetFiles(WorkDir, "*.jpg")
                        For Each file In files
                            System.IO.File.Delete(file)
                        Next
                        files = System.IO.Directory.GetFiles(WorkDir, "*.gif")
                        For Each file In files
                            System.IO.File.Delete(file)
                        Next
                        files = System.IO.Directory.GetFiles(WorkDir, "*.png")
                        For Each file In files
                            System.IO.File.Delete(file)
                        Next
                        files = System.IO.Directory.GetFiles(WorkDir, "*.eml")
                        For Each file In files
                            System.IO.File.Delete(file)
                        Next
                    End If
                    ' Unlike Load, no copy happens here; RegetTitle does the copying itself before
                    ' it reloads the lists.
                    RegetTitle()
                    If ListBox1.Items.Count > 0 Then
                        ListBox1.SelectedIndex = 0
                    End If
                End If
                AddHandler Me.Activated, New System.EventHandler(AddressOf Me.Form1_Activated)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Down and Up wrap around: with 10 items, Down at index 9 gives 0 and Up at 0 gives 9. When
    ''' XcrawlFlag is armed they do nothing here, and the jump happens on KeyUp. Handled stops the
    ''' ListBox's own one-step move, so each press moves once.
    ''' </summary>
    Private Sub ListBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ListBox1.KeyDown
        ' A feed that could not be read leaves the list empty, with nothing to move to.
        If ListBox1.Items.Count = 0 Then
            Exit Sub
        End If
        Select Case e.KeyCode
            Case Keys.Down
                If XcrawlFlag = False Then
                    If ListBox1.SelectedIndex = ListBox1.Items.Count - 1 Then
                        ListBox1.SelectedIndex = 0
                    Else
                        ListBox1.SelectedIndex = ListBox1.SelectedIndex + 1
                    End If
                End If
                e.Handled = True
            Case Keys.Up
                If XcrawlFlag = False Then
                    If ListBox1.SelectedIndex = 0 Then
                        ListBox1.SelectedIndex = ListBox1.Items.Count - 1
                    Else
                        ListBox1.SelectedIndex = ListBox1.SelectedIndex - 1
                    End If
                End If
                e.Handled = True
            ' With RLChangeFlag, Right opens Form2 on the current item. Otherwise it pages by
            ' RLScrollAmount and clamps to the end: with 20 items and an amount of 5, index 10
            ' (below 14) gives 15, and index 14 gives 19.
            Case Keys.Right
                If Form3.RLChangeFlag = True Then
                    Form2.ComboBox1.SelectedIndex = ListBox1.SelectedIndex
                    Form2.ShowDialog()
                ElseIf ListBox1.SelectedIndex < ListBox1.Items.Count - (Form3.RLScrollAmount + 1) Then
                    ListBox1.SelectedIndex = ListBox1.SelectedIndex + Form3.RLScrollAmount
                Else
                    ListBox1.SelectedIndex = ListBox1.Items.Count - 1
                End If
                e.Handled = True
            ' Left pages back only when RLChangeFlag is off. With an amount of 5, index 6 gives 1
            ' and index 5 gives 0. With the flag on, Left is swallowed without moving.
            Case Keys.Left
                If Form3.RLChangeFlag = False Then
                    If ListBox1.SelectedIndex > Form3.RLScrollAmount Then
                        ListBox1.SelectedIndex = ListBox1.SelectedIndex - Form3.RLScrollAmount
                    Else
                        ListBox1.SelectedIndex = 0
                    End If
                End If
                e.Handled = True
        End Select
        ' A separate Select on KeyValue, since F20 is not among the KeyCode cases above. Arming
        ' here does not start Timer1; KeyUp does.
        Select Case e.KeyValue
            Case Keys.F20
                '２つ目のAsteriskキー
                If Form3.XcrawlScrollFlag = True Then
                    XcrawlFlag = True
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Performs the jump that F20 armed. With 30 items and XcrawlScrollAmount 10, Down at index 5
    ''' (below 19) gives 15, and Down at 20 gives 29. Up at 12 gives 2, and Up at 10 gives 0.
    ''' </summary>
    Private Sub ListBox1_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ListBox1.KeyUp
        ' A feed that could not be read leaves the list empty, with nothing to move to.
        If ListBox1.Items.Count = 0 Then
            Exit Sub
        End If
        Select Case e.KeyCode
            Case Keys.Down
                If XcrawlFlag = True Then
                    If ListBox1.SelectedIndex < ListBox1.Items.Count - _
                    (Form3.XcrawlScrollAmount + 1) Then
                        ListBox1.SelectedIndex = ListBox1.SelectedIndex + _
                        Form3.XcrawlScrollAmount
                    Else
                        ListBox1.SelectedIndex = ListBox1.Items.Count - 1
                    End If
                End If
                ' Any Up/Down release disarms the flag, so one F20 press gives at most one jump.
                XcrawlFlag = False
                e.Handled = True
            Case Keys.Up
                If XcrawlFlag = True Then
                    If ListBox1.SelectedIndex > Form3.XcrawlScrollAmount Then
                        ListBox1.SelectedIndex = ListBox1.SelectedIndex - _
                        Form3.XcrawlScrollAmount
                    Else
                        ListBox1.SelectedIndex = 0
                    End If
                End If
                XcrawlFlag = False
                e.Handled = True
        End Select
        Select Case e.KeyValue
            Case Keys.F20
                ' As in KeyDown, only with XcrawlScrollFlag. Timer1 limits the window to 500 ms.
                If Form3.XcrawlScrollFlag = True Then
                    XcrawlFlag = True
                    ' Starting Timer1 on F20 release puts a time limit on the armed state, which
                    ' Timer1_Tick ends.
                    Timer1.Enabled = True
                End If
                e.Handled = True
        End Select
    End Sub

    ''' <summary>
    ''' Enter opens Form2 on the same row. ComboBox1 was filled in the same order as ListBox1, so
    ''' the indices line up.
    ''' </summary>
    Private Sub ListBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ListBox1.KeyPress
        If e.KeyChar = ControlChars.Cr Then
            Form2.ComboBox1.SelectedIndex = ListBox1.SelectedIndex
            Form2.ShowDialog()
        End If
    End Sub

    Private Sub MenuItem14_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem14.Click
        Form2.ComboBox1.SelectedIndex = ListBox1.SelectedIndex
        Form2.ShowDialog()
    End Sub

    ''' <summary>
    ''' Changes the caller's string through ByRef. "\r\n" here is the literal backslash text, which
    ''' becomes a real line break. %25 is turned into a full-width percent before unescaping, so
    ''' "100%2541" ends as "100％41" rather than being read again as an escape. Any unescape failure
    ''' replaces the whole text with a fixed failure message.
    ''' </summary>
    Public Sub StrConv(ByRef Str As String)
        Dim orgStr As New StringBuilder
        orgStr.Insert(0, Str, 1)
        orgStr.Replace("\r\n", ControlChars.CrLf)
        orgStr.Replace("&amp;", "＆")
        orgStr.Replace("''", "'")
        orgStr.Replace("%25", "％")
        Try
            Str = Uri.UnescapeDataString(orgStr.ToString)
        Catch ex As System.Exception
            Str = "記事の展開に失敗しました。"
        End Try
    End Sub

    ''' <summary>
    ''' Loads RssPass into the shared doc and appends every item title, in document order, to both
    ''' ListBox1 and Form2.ComboBox1. It never clears them, so callers that reload must clear first.
    ''' On malformed XML it offers RepairXml and then one reload. Any other load error ends the
    ''' application.
    ''' </summary>
    Public Sub ReadXmlTitle(ByVal RssPass As String)
        'W+Info1.5のXMLをロードしてタイトル部分を抽出する
        'もしエラー終端が出たら、停止して今すぐ動作してはならない旨を表示
        Try
            doc.Load(RssPass)
        Catch ex As System.Xml.XmlException
            If MessageBox.Show("記事ファイルが破損しているみたいです。" & _
           vbLf & "暫定的に修復して表示しますか？", "W+Infoトラブルシュータ", MessageBoxButtons.YesNo, MessageBoxIcon.Error, _
           MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then
                ' RepairXml always rewrites XmlPass, which is what every caller here passes as
                ' RssPass.
                RepairXml()
                MessageBox.Show("記事を修復してみました。" & _
               "正確な記事を表示する為には、メニューからW+Infoを更新してください。", _
               "W+Infoトラブルシュータ", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                ' A file that the cut does not make well-formed is not listed.
                Try
                    doc.Load(RssPass)
                Catch ex2 As System.Xml.XmlException
                    MessageBox.Show("修復をしないと記事の取得はできません。" & vbLf & _
                   "W+Infoを更新してみてください。", "W+Infoトラブルシュータ", _
                   MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                    Exit Sub
                End Try
            Else
                MessageBox.Show("修復をしないと記事の取得はできません。" & vbLf & _
               "W+Infoを更新してみてください。", "W+Infoトラブルシュータ", _
               MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                Exit Sub
            End If
        Catch ex As System.Exception
            MessageBox.Show("不明なエラーのため、終了します。")
            Application.Exit()
            Exit Sub
        End Try
        'eamaResource用に改造
        'rss/channel/item/title
        Dim nodes As Xml.XmlNodeList = doc.SelectNodes("/rss/channel/item/title")
        Dim ss As String
        ListBox1.BeginUpdate()
        Dim node As Xml.XmlNode
        For Each node In nodes
            ss = node.InnerText
            'ASCIIを全角変換
            ss = ss.Replace("ｽﾎﾟｰﾂ", "スポーツ")
            ss = ss.Replace("ｺﾝﾃﾝﾂ", "コンテンツ")
            ListBox1.Items.Add(Uri.UnescapeDataString(ss))
            '同時に設定画面のコンボボックスにもタイトルを追加
            Form2.ComboBox1.Items.Add(Uri.UnescapeDataString(ss))
        Next node
        ListBox1.EndUpdate()

    End Sub

    ''' <summary>
    ''' Reads the whole cache file in code page 932 and keeps only the text before the first
    ''' "HTTP/1.0", compared case-insensitively. For example, "&lt;rss&gt;…&lt;/rss&gt;HTTP/1.0 200"
    ''' becomes "&lt;rss&gt;…&lt;/rss&gt;". If the marker is absent, Split returns the whole text
    ''' and the file is rewritten unchanged.
    ''' </summary>
    Private Sub RepairXml()
        'W+InfoのXMLに発生したエラーを修復する。
        'エラー文をそのまま切り捨てるのみ。
        'まず読み込み
        Dim sr As New System.IO.StreamReader(XmlPass, System.Text.Encoding.GetEncoding(932))
        Dim sw As StreamWriter
        Dim vntSplitStrs As String()
        '全て読み込む
        Dim allTexts As String = sr.ReadToEnd()
        Dim RepairText As String
        'HTTP/1.0までで切断
        vntSplitStrs = Split(allTexts, "HTTP/1.0", -1, CompareMethod.Text)
        RepairText = vntSplitStrs(0)
        sr.Close()
        '読み込み終了
        '書き出し開始
        sw = New System.IO.StreamWriter(XmlPass, False, System.Text.Encoding.GetEncoding(932))
        sw.Write(RepairText)
        sw.Close()
    End Sub

    ''' <summary>
    ''' Opens the key writable so it can set PushExec. A missing key only produces a message.
    ''' </summary>
    Public Sub ReloadWinfo()
        'W+InfoのPushExecを1にする(force updatorから起動し直す必要がある)
        Dim Reg As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\Sharp\FeedBase", True)
        If Reg Is Nothing Then
            MessageBox.Show("そもそも設定が存在しません。")
            Exit Sub
        End If
        ' GetValue gives Nothing for an absent value, which CInt turns into 0. An absent flag
        ' therefore counts as not pending and is set to 1.
        Dim Value As Integer = CInt(Reg.GetValue("PushExec"))
        If Value = 1 Then
            MessageBox.Show("W+Infoは現在更新待ち状態です。")
        Else
            Reg.SetValue("PushExec", 1, RegistryValueKind.DWord)
        End If
        Reg.Close()
    End Sub

    ''' <summary>
    ''' Clears both lists first because ReadXmlTitle only appends. It then copies the three source
    ''' files over the cache, reloads, and selects the first row so the status bar is refilled.
    ''' </summary>
    Private Sub RegetTitle()
        ListBox1.Items.Clear()
        '同時に設定画面のコンボボックスにもタイトルを追加
        Form2.ComboBox1.Items.Clear()
        '空っぽにする
        System.IO.File.Copy(orgXmlPass, XmlPass, True)
        System.IO.File.Copy(orgWeatherImg, WeatherImg, True)
        System.IO.File.Copy(orgContent, Content, True)
        ReadXmlTitle(XmlPass)
        ListBox1.Focus()
        If ListBox1.Items.Count > 0 Then
            ListBox1.SelectedIndex = 0
        End If
    End Sub

    Private Sub MenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem1.Click
        Me.Close()
    End Sub


    Private Sub MenuItem4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem4.Click
        If Form3.UseWInfoAgent = True Then
            MessageBox.Show("W+Info Agentを利用している場合は、直接実行することで記事を取得できます。", "おしらせ", _
           MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
        Else
            ReloadWinfo()
            StatusBar1.Text = "W+Infoを更新します。更新完了までお待ちください"
        End If
    End Sub

    Private Sub MenuItem5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem5.Click
        RegetTitle()
        ' The description posted by the selection change runs later on the message loop, so it
        ' replaces this text once RegetTitle has selected a row.
        StatusBar1.Text = "記事一覧を再取得しています..."
    End Sub

    Private Sub MenuItem6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem6.Click
        Form3.ShowDialog()
    End Sub

    ''' <summary>
    ''' Ends the F20 window: it disarms the jump and stops the timer, so each arming gives one tick.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        XcrawlFlag = False
        Timer1.Enabled = False
    End Sub

    Private Sub Timer2_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer2.Tick

    End Sub

    ''' <summary>
    ''' Starts the readme by file name, which leaves the choice of program to the shell's file
    ''' association.
    ''' </summary>
    Private Sub MenuItem7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem7.Click
        'ReadMeを開く
        Dim psi As New System.Diagnostics.ProcessStartInfo()
        psi.FileName = ReadmePass
        System.Diagnostics.Process.Start(psi)
    End Sub

    Private Sub MenuItem8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem8.Click
        'バージョン情報
        MessageBox.Show("W+Info Snatcher Ex: " & VersionInfo.ToString & " " & ReleaseType, _
        "バージョン情報", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
    End Sub

    ''' <summary>
    ''' Runs entirely on the UI thread and blocks it until done. The list is disabled and repainted
    ''' first so that it visibly stays inactive during the loop, and it is re-enabled after the Try
    ''' whatever the outcome.
    ''' </summary>
    Private Sub MenuItem9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem9.Click
        '全ての記事を一括ダウンロードする
        If MessageBox.Show("除外されていない全ての記事を一括ダウンロードします。" & vbLf & _
       "低速環境や設定件数が多い場合、完了まで数分掛かる場合があります。" & vbLf & _
       "ダウンロードを開始してよろしいですか？", "おしらせ", _
       MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = DialogResult.No Then
            Exit Sub
        End If
        'リストボックスをいったん無効にする
        ListBox1.Enabled = False
        ListBox1.Refresh()
        Dim SkipFlag As Match
        ' Built once per run from Form3.SkipRegex. An item whose description matches is not
        ' downloaded.
        Dim SkipRegex As New Regex(Form3.SkipRegex)
        Dim Str As String = Nothing
        Dim i, PerCentage As Integer
        Dim enc As System.Text.Encoding
        Dim LinkURI, URIStr As String
        Dim Request As System.Net.WebRequest
        Dim Response As System.Net.WebResponse
        Dim ResStream As System.IO.Stream
        Dim sr As System.IO.StreamReader
        Dim sw As System.IO.StreamWriter
        Dim psi As System.Diagnostics.ProcessStartInfo
        Try
            'XMLから記事を取得、保存
            For i = 0 To ListBox1.Items.Count
                enc = System.Text.Encoding.GetEncoding("Shift_JIS")
                LinkURI = Uri.UnescapeDataString(Form2.GetXMLText("link", i))
                ' Integer division: with 40 items, i = 10 shows 25%.
                PerCentage = (i * 100) \ ListBox1.Items.Count
                StatusBar1.Text = "ダウンロードしています...(" & PerCentage & "%)"
                StatusBar1.Refresh()
                ' An item is fetched only if it has a link, no category, a pubDate and a
                ' description. Fields come from Form2.GetXMLText by element name and row index.
                If LinkURI <> "" AndAlso (Form2.GetXMLText("category", i) = "" And Form2.GetXMLText("pubDate", i) <> "") AndAlso Form2.GetXMLText("description", i) <> "" Then
                    SkipFlag = SkipRegex.Match(Form2.GetXMLText("description", i))
                    If SkipFlag.Success = False Then
                        'リクエストを作成する
                        Request = System.Net.WebRequest.Create(LinkURI)
                        Response = Request.GetResponse()
                        ResStream = Response.GetResponseStream()
                        sr = New System.IO.StreamReader(ResStream, enc)
                        'すべての内容を読み込む
                        URIStr = sr.ReadToEnd()
                        sr.Close()
                        ResStream.Close()
                        ' The file is named after the row index (the first row gives 0.txt). The
                        ' response is decoded as Shift_JIS and written in code page 932. The .txt
                        ' purges elsewhere remove these files.
                        sw = New System.IO.StreamWriter(WorkDir & "\" & i & ".txt", False, System.Text.Encoding.GetEncoding(932))
                        'すべての内容を書き込む
                        sw.Write(URIStr)
                        sw.Close()
                    End If
                End If
            Next
            '所定の間隔を空けて切断
            If Form3.AutoDisconnect = True Then
                psi = New System.Diagnostics.ProcessStartInfo()
                psi.FileName = Disconnecter
                System.Diagnostics.Process.Start(psi)
            End If
            '完了
            MessageBox.Show("ダウンロードが完了しました。", "おしらせ", _
             MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            StatusBar1.Text = "ダウンロード終了"
        Catch ex As System.Net.WebException
            '例外が発生した時はエラーメッセージを表示する
            MessageBox.Show("ネットワークエラーです:" & ex.Message, _
               "おしらせ", MessageBoxButtons.OK, MessageBoxIcon.Error, _
               MessageBoxDefaultButton.Button1)
            StatusBar1.Text = "ダウンロード中止"
        Catch ex As System.Exception
            '例外が発生した時はエラーメッセージを表示する
            MessageBox.Show("ダウンロードに失敗しました:" & ex.Message, _
                "おしらせ", MessageBoxButtons.OK, MessageBoxIcon.Error, _
                MessageBoxDefaultButton.Button1)
            StatusBar1.Text = "ダウンロード失敗"
        End Try
        '無効にしたリストボックスを有効にする
        ListBox1.Enabled = True
        ListBox1.Focus()
    End Sub

    ''' <summary>
    ''' The status update is not made here. A background thread posts it back through BeginInvoke,
    ''' so it runs after this event finishes. The Is Nothing check matters because a thread's Name
    ''' can be set only once. IsBackground keeps the thread from holding the process open.
    ''' </summary>
    Private Sub ListBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBox1.SelectedIndexChanged
        '選択を変更したときも非同期で呼び出し
        If Thread.CurrentThread.Name Is Nothing Then
            Thread.CurrentThread.Name = "MainThread"
        End If
        Dim subThread As Threading.Thread
        'サブスレッドを作成
        subThread = New System.Threading.Thread(AddressOf StatusBar_Multithread)
        '名前を付けます。
        subThread.Name = "SubThread"
        'デタッチスレッドに設定
        subThread.IsBackground = True
        'スタート
        subThread.Start()
    End Sub

    ''' <summary>
    ''' Gives BeginInvoke a delegate type that matches Statusbar_WriteLine.
    ''' </summary>
    Public Delegate Function Statusbar_Write(ByVal str As String) As Integer

    ''' <summary>
    ''' Runs on the sub thread and only queues Statusbar_WriteLine on the UI thread, since controls
    ''' must be touched from the thread that created them. It returns without waiting for the write.
    ''' </summary>
    Private Sub StatusBar_Multithread()
        Dim TaskNum As String = Thread.CurrentThread.Name
        Dim WriteDel As New Statusbar_Write(AddressOf Statusbar_WriteLine)
        Me.BeginInvoke(WriteDel, New Object() {TaskNum})
    End Sub

    ''' <summary>
    ''' Reads the selected item's description from doc. XPath positions start at 1, so SelectedIndex
    ''' 0 queries item[1]. With no selection, item[0] matches nothing, the status bar is left as it
    ''' was, and the current text length is returned.
    ''' </summary>
    Private Function Statusbar_WriteLine(ByVal str As String) As Integer
        Dim NodeNum As Integer = ListBox1.SelectedIndex + 1
        If NodeNum = (ListBox1.SelectedIndex + 1) Then
            'テストルーチン
            Dim nodes As Xml.XmlNodeList = doc.SelectNodes("/rss/channel/item[" & NodeNum & "]/description")
            Dim node As Xml.XmlNode
            For Each node In nodes
                ' Keeps the first 64 characters: a 100-character description loses 36. Passing
                ' InnerText ByRef to StrConv copies the result back, so doc's node keeps the
                ' shortened, decoded text for later reads of the same item.
                If node.InnerText.Length > 64 Then
                    node.InnerText = node.InnerText.Remove(64, node.InnerText.Length - 64)
                End If
                StrConv(node.InnerText)
                StatusBar1.Text = node.InnerText
            Next node
            Statusbar_WriteLine = StatusBar1.Text.Length
        End If
    End Function

    ''' <summary>
    ''' Removes only the downloaded .txt pages from WorkDir, which is the agent's folder in agent
    ''' mode. Cached feed, image and mail files stay.
    ''' </summary>
    Private Sub MenuItem12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem12.Click
        If MessageBox.Show("ダウンロード済みの記事を全て削除しますか？" & vbLf & _
       "（通常この操作は必要ありません。元記事とダウンロードした記事が一致しない場合などに使います。）", _
       "おしらせ", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
            Dim files() As String
            Dim file As String
            '全てのtxtファイルを削除
            files = System.IO.Directory.GetFiles(WorkDir, "*.txt")
            For Each file In files
                System.IO.File.Delete(file)
            Next
            StatusBar1.Text = "ダウンロード済みのファイルは全て削除されました。"
        End If
    End Sub

    ''' <summary>
    ''' Deletes the cache folder and everything in it, then closes the window.
    ''' </summary>
    Private Sub MenuItem11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem11.Click
        If MessageBox.Show("アンインストールのために、作成した作業ファイルを全て削除します。" & vbLf & _
       "設定は残りますが、設定した内容は一時的にデフォルトに戻されます。" & vbLf & _
       "本当に実行してもよろしいですか？", "おしらせ", _
       MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
            ' Deletes the cache folder beside the program, never the agent's own folder that
            ' WorkDir names in agent mode.
            System.IO.Directory.Delete(stCurrentDir & "\cache", True)
            MessageBox.Show("アプリケーションを終了します。" & vbLf & _
           "今後このソフトが不要な場合は、別途アンインストールしてください。", "おしらせ", _
           MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            Me.Close()
        End If
    End Sub
End Class
