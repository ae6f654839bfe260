Imports System.IO
Imports System.Linq
Imports System.Windows.Forms
Imports Microsoft.Win32
Imports Xunit

''' <summary>The main window's jobs (Form1), each run from Form1.Main on the sample feed.</summary>
Public Class MainWindowTests

    <Fact>
    Public Sub Start_CopiesTheFeedIntoANewCacheAndListsItsTitles()
        Program.LayOut()
        Dim titles As String() = Nothing, combo As String() = Nothing, status As String = Nothing
        Dim boxes = Program.Run({},
            Sub()
                titles = Program.Form1.ListBox1.Items.Cast(Of String).ToArray()
                combo = Program.Form2.ComboBox1.Items.Cast(Of String).ToArray()
                Program.Form1.ListBox1.SelectedIndex = 1
            End Sub,
            Sub() status = Program.Form1.StatusBar1.Text)

        Assert.Contains("作業フォルダを作成します", Assert.Single(boxes))
        Assert.Equal({"天気予報(東京)", "スポーツ: 首位攻防は引き分け", "経済: 新しい駅が開業",
                      "今日は何の日: 12月15日", "お知らせ: リンクのない記事", "ウィルコムからのお知らせ"}, titles)
        Assert.Equal(titles, combo)
        Dim tmp = Path.Combine(Program.FeedBase, "Tmp")
        Assert.Equal(File.ReadAllBytes(Path.Combine(tmp, "recv.rss")), File.ReadAllBytes(Path.Combine(Program.Cache, "w-info.xml")))
        Assert.Equal(File.ReadAllBytes(Path.Combine(tmp, "weather_large.jpg")), File.ReadAllBytes(Path.Combine(Program.Cache, "weather.jpg")))
        Assert.Equal(File.ReadAllBytes(Path.Combine(tmp, "contents.eml")), File.ReadAllBytes(Path.Combine(Program.Cache, "willcom.eml")))
        ' The description is cut to 64 characters before StrConv converts it.
        Assert.Equal("首位攻防 A＆B '決着' 勝率50％" & vbCrLf & "延", status)
    End Sub

    <Fact>
    Public Sub TroubleshootingWithoutTmp_OffersTheDeviceResetOrWarns()
        Program.LayOut()
        Directory.Delete(Path.Combine(Program.FeedBase, "Tmp"), True)
        Dim boxes = Program.Run({DialogResult.Yes},
            Sub()
                ' The reset goes through the coredll stand-in; with no feed the menus stay off.
                Assert.False(Program.Form1.ListBox1.Visible)
                Assert.False(Program.Form1.MenuItem14.Enabled Or Program.Form1.MenuItem4.Enabled Or
                             Program.Form1.MenuItem9.Enabled Or Program.Form1.MenuItem5.Enabled Or Program.Form1.MenuItem12.Enabled)
            End Sub)
        Assert.Equal(2, boxes.Count)
        Assert.Contains("今すぐ再起動して修復しますか", boxes(1))
        boxes = Program.Run({DialogResult.No})
        Assert.Equal("再起動するまで純正W+Infoの記事の更新はできませんのでご注意ください。", boxes.Last())
    End Sub

    <Fact>
    Public Sub UpdateRequest_SetsPushExecAndTellsWhenPendingOrMissing()
        Program.LayOut()
        Const FeedBaseKey = "Software\Sharp\FeedBase"
        Registry.CurrentUser.CreateSubKey(FeedBaseKey).SetValue("PushExec", 0, RegistryValueKind.DWord)
        Dim boxes = Program.Run({},
            Sub() Program.Form1.MenuItem4.PerformClick(),
            Sub()
                Assert.Equal(1, Registry.CurrentUser.OpenSubKey(FeedBaseKey).GetValue("PushExec"))
                Assert.Equal("W+Infoを更新します。更新完了までお待ちください", Program.Form1.StatusBar1.Text)
                Program.Form1.MenuItem4.PerformClick()
            End Sub,
            Sub()
                Registry.CurrentUser.DeleteSubKeyTree(FeedBaseKey)
                Program.Form1.MenuItem4.PerformClick()
            End Sub)
        Assert.Equal({"W+Infoは現在更新待ち状態です。", "そもそも設定が存在しません。"}, boxes.Skip(1))
    End Sub

    <Fact>
    Public Sub BulkDownload_FetchesTheItemsNotSkippedOrReportsTheNetworkError()
        Program.LayOut()
        Dim boxes As List(Of String)
        Using Program.ServePages()
            boxes = Program.Run({DialogResult.Yes},
                Sub() Program.Form1.MenuItem9.PerformClick(),
                Sub() Assert.Equal("ダウンロード終了", Program.Form1.StatusBar1.Text))
        End Using
        Assert.Equal("ダウンロードが完了しました。", boxes.Last())
        ' Item 1 is weather, 4 matches SkipRegex, 5 has no link and 6 is willcom.
        Assert.Equal({"2.txt", "3.txt"}, Directory.GetFiles(Program.Cache, "*.txt").Select(AddressOf Path.GetFileName).OrderBy(Function(n) n))
        Assert.Equal(File.ReadAllBytes(Path.Combine(Program.Stubs, "pages", "article3.html")), File.ReadAllBytes(Path.Combine(Program.Cache, "3.txt")))
        boxes = Program.Run({DialogResult.Yes}, Sub() Program.Form1.MenuItem9.PerformClick())
        Assert.StartsWith("ネットワークエラーです:", boxes.Last())
    End Sub

    <Fact>
    Public Sub ListKeys_WrapStepJumpAndClampAtBothEnds()
        Program.LayOut()
        Program.Configure("RLChangeFlag", "False", "RLScrollAmount", "2", "XcrawlScrollAmount", "3")
        Dim list = Function() Program.Form1.ListBox1
        Dim seen As New List(Of Integer)
        Dim press = Sub(key As Keys)
                        Program.Press(list(), key)
                        seen.Add(list().SelectedIndex)
                    End Sub
        Program.Run({},
            Sub()
                For Each key In {Keys.Up, Keys.Down, Keys.Left, Keys.Right, Keys.Right, Keys.Right, Keys.Left, Keys.Left, Keys.Left}
                    press(key)
                Next
                ' Key value 131 arms one jump by XcrawlScrollAmount for the next Up or Down.
                For Each key In {Keys.F20, Keys.Down, Keys.Down, Keys.F20, Keys.Down, Keys.F20, Keys.Up, Keys.F20, Keys.Up}
                    press(key)
                Next
            End Sub)
        Assert.Equal({5, 0, 0, 2, 4, 5, 3, 1, 0, 0, 3, 4, 4, 5, 5, 2, 2, 0}, seen)
    End Sub

End Class
