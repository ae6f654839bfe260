Imports System.IO
Imports System.Linq
Imports System.Windows.Forms
Imports Microsoft.Win32
Imports Xunit

''' <summary>The main window's jobs (Form1), each run from Form1.Main on the sample feed.</summary>
Public Class MainWindowTests

    <Fact>
    Public Sub Start_CopiesTheFeedIntoANewCacheAndListsItsTitles()
        ' LayOut removes the cache folder, so this run is the program's first start and builds the
        ' cache from the FeedBase Tmp files.
        Program.LayOut()
        Dim titles As String() = Nothing, combo As String() = Nothing, status As String = Nothing
        Dim boxes = Program.Run({},
            Sub()
                ' Read in the first step, once Form1 is shown and the start-up box is answered, so
                ' both lists are already filled.
                titles = Program.Form1.ListBox1.Items.Cast(Of String).ToArray()
                combo = Program.Form2.ComboBox1.Items.Cast(Of String).ToArray()
                ' Selecting the second item here lets the next step read that item's description
                ' from the status bar.
                Program.Form1.ListBox1.SelectedIndex = 1
            End Sub,
            Sub() status = Program.Form1.StatusBar1.Text)

        ' With no cache folder, the work-folder box is the only box shown; Assert.Single fails if
        ' any other box appeared.
        Assert.Contains("作業フォルダを作成します", Assert.Single(boxes))
        Assert.Equal({"天気予報(東京)", "スポーツ: 首位攻防は引き分け", "経済: 新しい駅が開業",
                      "今日は何の日: 12月15日", "お知らせ: リンクのない記事", "ウィルコムからのお知らせ"}, titles)
        ' The viewer's combo box holds the same titles in the same order as the main list, so an
        ' index names the same item on both windows.
        Assert.Equal(titles, combo)
        Dim tmp = Path.Combine(Program.FeedBase, "Tmp")
        ' The cache keeps byte-for-byte copies of the Tmp files under its own names: recv.rss as
        ' w-info.xml, weather_large.jpg as weather.jpg and contents.eml as willcom.eml.
        Assert.Equal(File.ReadAllBytes(Path.Combine(tmp, "recv.rss")), File.ReadAllBytes(Path.Combine(Program.Cache, "w-info.xml")))
        Assert.Equal(File.ReadAllBytes(Path.Combine(tmp, "weather_large.jpg")), File.ReadAllBytes(Path.Combine(Program.Cache, "weather.jpg")))
        Assert.Equal(File.ReadAllBytes(Path.Combine(tmp, "contents.eml")), File.ReadAllBytes(Path.Combine(Program.Cache, "willcom.eml")))
        ' The description is cut to 64 characters before StrConv converts it.
        Assert.Equal("首位攻防 A＆B '決着' 勝率50％" & vbCrLf & "延", status)
    End Sub

    <Fact>
    Public Sub TroubleshootingWithoutTmp_OffersTheDeviceResetOrWarns()
        Program.LayOut()
        ' Without the Tmp folder there is no feed to copy, so Form1 takes its troubleshooting path
        ' before the main window can be used.
        Directory.Delete(Path.Combine(Program.FeedBase, "Tmp"), True)
        Dim boxes = Program.Run({DialogResult.Yes},
            Sub()
                ' The reset goes through the coredll stand-in; with no feed the menus stay off.
                Assert.False(Program.Form1.ListBox1.Visible)
                ' Or, unlike OrElse, evaluates all five menu items, and the assertion fails if any
                ' one of them is enabled.
                Assert.False(Program.Form1.MenuItem14.Enabled Or Program.Form1.MenuItem4.Enabled Or
                             Program.Form1.MenuItem9.Enabled Or Program.Form1.MenuItem5.Enabled Or Program.Form1.MenuItem12.Enabled)
            End Sub)
        ' The first box is the work-folder one; the second is the reset offer, answered Yes from
        ' the queue.
        Assert.Equal(2, boxes.Count)
        Assert.Contains("今すぐ再起動して修復しますか", boxes(1))
        ' No LayOut comes before this run, so Tmp is still missing and the first run's cache
        ' remains; answering No ends in the warning box.
        boxes = Program.Run({DialogResult.No})
        Assert.Equal("再起動するまで純正W+Infoの記事の更新はできませんのでご注意ください。", boxes.Last())
    End Sub

    <Fact>
    Public Sub UpdateRequest_SetsPushExecAndTellsWhenPendingOrMissing()
        Program.LayOut()
        Const FeedBaseKey = "Software\Sharp\FeedBase"
        ' PushExec starts at 0, so the first click of MenuItem4 has something to change.
        Registry.CurrentUser.CreateSubKey(FeedBaseKey).SetValue("PushExec", 0, RegistryValueKind.DWord)
        Dim boxes = Program.Run({},
            Sub() Program.Form1.MenuItem4.PerformClick(),
            Sub()
                ' The first click set PushExec to 1 and wrote the status text; the second click,
                ' still in this step, finds 1 already there and shows the pending box.
                Assert.Equal(1, Registry.CurrentUser.OpenSubKey(FeedBaseKey).GetValue("PushExec"))
                Assert.Equal("W+Infoを更新します。更新完了までお待ちください", Program.Form1.StatusBar1.Text)
                Program.Form1.MenuItem4.PerformClick()
            End Sub,
            Sub()
                ' With the whole FeedBase key gone, the third click shows the box saying the
                ' setting does not exist.
                Registry.CurrentUser.DeleteSubKeyTree(FeedBaseKey)
                Program.Form1.MenuItem4.PerformClick()
            End Sub)
        ' Skip(1) drops the start-up work-folder box, leaving the boxes from the second and third
        ' clicks in order.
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
        ' The queued Yes answers the confirmation that MenuItem9 asks for before it downloads.
        Assert.Equal("ダウンロードが完了しました。", boxes.Last())
        ' Item 1 is weather, 4 matches SkipRegex, 5 has no link and 6 is willcom.
        Assert.Equal({"2.txt", "3.txt"}, Names(Program.Cache).Where(Function(n) n.EndsWith(".txt")))
        ' The saved 3.txt is the served page unchanged, not text taken out of it.
        Assert.Equal(File.ReadAllBytes(Path.Combine(Program.Stubs, "pages", "article3.html")), File.ReadAllBytes(Path.Combine(Program.Cache, "3.txt")))
        ' This run is outside the Using block, so the listener is closed and the first request
        ' fails with the network-error box.
        boxes = Program.Run({DialogResult.Yes}, Sub() Program.Form1.MenuItem9.PerformClick())
        Assert.StartsWith("ネットワークエラーです:", boxes.Last())
    End Sub

    <Fact>
    Public Sub ListKeys_WrapStepJumpAndClampAtBothEnds()
        Program.LayOut()
        ' With RLChangeFlag False, Left and Right step by RLScrollAmount (2) and stop at the ends,
        ' while a plain Up or Down moves by one and wraps.
        Program.Configure("RLChangeFlag", "False", "RLScrollAmount", "2", "XcrawlScrollAmount", "3")
        Dim list = Function() Program.Form1.ListBox1
        Dim seen As New List(Of Integer)
        Dim press = Sub(key As Keys)
                        Program.Press(list(), key)
                        seen.Add(list().SelectedIndex)
                    End Sub
        Program.Run({},
            Sub()
                ' Starting from item 0 of six: Up wraps to 5 and Down wraps to 0. Left stays at 0.
                ' Right goes to 2, then 4, then clamps at 5. Left goes to 3, then 1, then clamps
                ' at 0.
                For Each key In {Keys.Up, Keys.Down, Keys.Left, Keys.Right, Keys.Right, Keys.Right, Keys.Left, Keys.Left, Keys.Left}
                    press(key)
                Next
                ' F20 arms one jump by XcrawlScrollAmount for the next Up or Down.
                For Each key In {Keys.F20, Keys.Down, Keys.Down, Keys.F20, Keys.Down, Keys.F20, Keys.Up, Keys.F20, Keys.Up}
                    ' F20 leaves the index where it is. Down then jumps from 0 to 3, and the next
                    ' Down steps only to 4. F20 Down clamps 4+3 at 5. F20 Up gives 5-3 = 2. F20 Up
                    ' clamps 2-3 at 0.
                    press(key)
                Next
            End Sub)
        ' Eighteen entries, one per press in the order pressed, including the F20 presses that
        ' leave the index unchanged.
        Assert.Equal({5, 0, 0, 2, 4, 5, 3, 1, 0, 0, 3, 4, 4, 5, 5, 2, 2, 0}, seen)
    End Sub

    ''' <summary>
    ''' Ordinal sorting keeps the file lists comparable with the fixed arrays in the assertions,
    ''' whatever order the file system returns.
    ''' </summary>
    Private Shared Function Names(ByVal folder As String) As String()
        Return Directory.GetFiles(folder).Select(AddressOf Path.GetFileName).OrderBy(Function(n) n, StringComparer.Ordinal).ToArray()
    End Function

    <Fact>
    Public Sub Start_WithANewerFeed_RemovesDownloadsPicturesAndMailsFirst()
        Program.LayOut()
        ' The first run creates the cache with its three copied files, so the files written next
        ' sit beside them.
        Program.Run({})
        For Each name In {"2.txt", "photo3.jpg", "a.gif", "b.png", "old.eml", "keep.htm"}
            File.WriteAllText(Path.Combine(Program.Cache, name), "")
        Next
        ' A write time one minute ahead makes the Tmp feed newer than the cache's copy, and that
        ' is what makes the second start clear the cache first.
        File.SetLastWriteTime(Path.Combine(Program.FeedBase, "Tmp", "recv.rss"), Date.Now.AddMinutes(1))
        Program.Run({})
        ' Of the six files written, only keep.htm is left. The .txt, .jpg, .gif, .png and .eml
        ' files are gone, while the three start-up copies are present again.
        Assert.Equal({"keep.htm", "w-info.xml", "weather.jpg", "willcom.eml"}, Names(Program.Cache))
    End Sub

    <Fact>
    Public Sub AgentModeStart_ReadsTheAgentsFolderOrFallsBackWhenItsFileIsMissing()
        Program.LayOut()
        ' LayOutAgent copies the feed into the agent's folder, stamps it with the current time and
        ' turns agent mode on in the settings file.
        Dim agent = Program.LayOutAgent()
        Dim feed = Path.Combine(agent, "recv.rss")
        For Each name In {"w-info.xml", "2.txt", "photo3.jpg"}
            File.WriteAllText(Path.Combine(agent, name), "")
            ' Set a minute back, these files are older than the agent's recv.rss, so the agent's
            ' feed counts as newer at start.
            File.SetLastWriteTime(Path.Combine(agent, name), Date.Now.AddMinutes(-1))
        Next
        Dim boxes = Program.Run({},
            Sub()
                ' All six items are listed, read from the agent's recv.rss.
                Assert.Equal(6, Program.Form1.ListBox1.Items.Count)
                Program.Form1.MenuItem4.PerformClick()
            End Sub)
        ' In agent mode only the downloads are removed from the agent's folder.
        Assert.Equal({"photo3.jpg", "recv.rss", "w-info.xml", "weather.jpg", "willcom.eml"}, Names(agent))
        ' In agent mode the feed is copied to w-info.xml inside the agent's own folder.
        Assert.Equal(File.ReadAllBytes(feed), File.ReadAllBytes(Path.Combine(agent, "w-info.xml")))
        ' MenuItem4 in agent mode answers with the box about running the agent directly.
        Assert.Equal({"W+Info Agentを利用している場合は、直接実行することで記事を取得できます。"}, boxes.Skip(1))
        ' The normal cache gets no w-info.xml while the agent's file is found.
        Assert.False(File.Exists(Path.Combine(Program.Cache, "w-info.xml")))

        ' With the agent's recv.rss gone, the program falls back to the FeedBase feed and still
        ' lists six items.
        File.Delete(feed)
        boxes = Program.Run({}, Sub() Assert.Equal(6, Program.Form1.ListBox1.Items.Count))
        Assert.Contains("W+Infoの記事ファイルが見つかりませんでした。", boxes.Single())
        ' The fallback copies the FeedBase feed into the normal cache.
        Assert.True(File.Exists(Path.Combine(Program.Cache, "w-info.xml")))
    End Sub

    <Fact>
    Public Sub TroubleshootingWithoutTheFeed_RequestsAnUpdateAndExits()
        Program.LayOut()
        ' Only recv.rss is removed; the Tmp folder stays, which leads to a different
        ' troubleshooting branch than a missing Tmp.
        File.Delete(Path.Combine(Program.FeedBase, "Tmp", "recv.rss"))
        Registry.CurrentUser.CreateSubKey("Software\Sharp\FeedBase").SetValue("PushExec", 0, RegistryValueKind.DWord)
        ' Mono may end Form1.Main with an exception when Form1_Load calls Application.Exit.
        Record.Exception(Sub() Program.Run({DialogResult.Yes}))
        ' True means the program ended before the script began closing windows.
        Assert.True(Program.EndedByItself)
        ' Answering Yes requested an update by setting PushExec to 1.
        Assert.Equal(1, Registry.CurrentUser.OpenSubKey("Software\Sharp\FeedBase").GetValue("PushExec"))
        Assert.Equal("更新が終わってから改めて起動しなおしてください。", Program.Boxes.Last())
    End Sub

    <Fact>
    Public Sub TroubleshootingABrokenFeed_CutsItAtTheHttpLineOrWarns()
        Program.LayOut()
        Dim feed = Path.Combine(Program.FeedBase, "Tmp", "recv.rss")
        Dim good = File.ReadAllBytes(feed)
        ' An HTTP status line after the XML makes the feed fail to parse, and the repair cuts the
        ' file at that line.
        File.AppendAllText(feed, "HTTP/1.0 500 Internal Server Error" & vbCrLf)
        Dim count = 0
        ' Yes accepts the repair offer, which is the run's second box.
        Dim boxes = Program.Run({DialogResult.Yes}, Sub() count = Program.Form1.ListBox1.Items.Count)
        Assert.Equal(6, count)
        Assert.Contains("暫定的に修復して表示しますか", boxes(1))
        ' The repaired copy equals the feed as it was before the line was appended, so the cut
        ' removed exactly what was added.
        Assert.Equal(good, File.ReadAllBytes(Path.Combine(Program.Cache, "w-info.xml")))

        ' Declined, or cut and still not well-formed: the program runs on with an empty list,
        ' where the list keys have nothing to move to.
        For Each answer In {DialogResult.No, DialogResult.Yes}
            ' LayOut runs on each pass, since the previous pass left its own cache behind.
            Program.LayOut()
            ' Dropping the last 100 bytes leaves XML that is not well-formed and has no HTTP line
            ' to cut at.
            File.WriteAllBytes(feed, good.Take(good.Length - 100).ToArray())
            boxes = Program.Run({answer},
                Sub()
                    count = Program.Form1.ListBox1.Items.Count
                    ' These keys must not throw on an empty list, because any exception would
                    ' become the run's failure.
                    For Each key In {Keys.Down, Keys.Up, Keys.F20, Keys.Up}
                        Program.Press(Program.Form1.ListBox1, key)
                    Next
                End Sub)
            ' The list is empty both when the repair is declined and when it is tried and fails.
            Assert.Equal(0, count)
            Assert.StartsWith("修復をしないと記事の取得はできません。", boxes.Last())
        Next
    End Sub

    <Fact>
    Public Sub NewerFeedOnActivation_RemovesDownloadsAndReloadsTheList()
        Program.LayOut()
        Dim boxes = Program.Run({DialogResult.Yes},
            Sub()
                ' Selecting the third item and writing 2.txt set up a selection and a download
                ' that the reload has to discard.
                Program.Form1.ListBox1.SelectedIndex = 2
                File.WriteAllText(Path.Combine(Program.Cache, "2.txt"), "")
                ' Moving the feed's time a minute ahead makes it newer than the cache's copy while
                ' the program is running.
                File.SetLastWriteTime(Path.Combine(Program.FeedBase, "Tmp", "recv.rss"), Date.Now.AddMinutes(1))
                ' The user clicks the desktop, then the main window again.
                Process.Start("xdotool", "mousemove 1000 750 click 1").WaitForExit()
            End Sub,
            Sub() Program.Click(Program.Form1.StatusBar1),
            Sub()
                ' The reloaded list starts again at its first item.
                Program.WaitFor(Program.Form1.ListBox1.SelectedIndex = 0)
                ' Both lists are filled again with the six items.
                Assert.Equal(6, Program.Form1.ListBox1.Items.Count)
                Assert.Equal(6, Program.Form2.ComboBox1.Items.Count)
            End Sub)
        ' The queued Yes answered the box announcing the newer articles.
        Assert.Contains("最新の記事が見つかりました。", boxes.Last())
        ' The download goes along with the reload.
        Assert.False(File.Exists(Path.Combine(Program.Cache, "2.txt")))
    End Sub

    <Fact>
    Public Sub OpenArticle_ByMenuEnterOrRightShowsTheViewerAtTheSelectedItem()
        Program.LayOut()
        Dim labels As New List(Of String)
        ' Records the viewer's position label, then closes the viewer through its MenuItem1, so
        ' the next step starts from the main window again.
        Dim close = Sub()
                        labels.Add(Program.Form2.Label1.Text)
                        Program.Form2.MenuItem1.PerformClick()
                    End Sub
        Program.Run({},
            Sub()
                ' Index 2 stays selected through all three openings, so each time the viewer shows
                ' position 3 of 6.
                Program.Form1.ListBox1.SelectedIndex = 2
                Program.Form1.MenuItem14.PerformClick()
            End Sub,
            close,
            Sub() Program.Press(Program.Form1.ListBox1, Keys.Enter),
            close,
            Sub() Program.Press(Program.Form1.ListBox1, Keys.Right),
            close)
        ' MenuItem14, Enter and Right each open the viewer at the selected item.
        Assert.Equal({"[ 3 / 6 ]", "[ 3 / 6 ]", "[ 3 / 6 ]"}, labels)
    End Sub

    <Fact>
    Public Sub Maintenance_ReloadsTheListDeletesDownloadsOrTheWorkFolder()
        Program.LayOut()
        Dim boxes = Program.Run({DialogResult.Yes, DialogResult.Yes},
            Sub()
                Program.Form1.MenuItem5.PerformClick()
                ' MenuItem5 refills the main list and the viewer's combo box with the same six
                ' items and leaves its progress text on the status bar.
                Assert.Equal(6, Program.Form1.ListBox1.Items.Count)
                Assert.Equal(6, Program.Form2.ComboBox1.Items.Count)
                Assert.Equal("記事一覧を再取得しています...", Program.Form1.StatusBar1.Text)
                File.WriteAllText(Path.Combine(Program.Cache, "2.txt"), "")
                ' MenuItem12 removes the download 2.txt and keeps the three files copied at start.
                Program.Form1.MenuItem12.PerformClick()
                Assert.Equal({"w-info.xml", "weather.jpg", "willcom.eml"}, Names(Program.Cache))
                ' MenuItem11 deletes the whole cache folder and ends the program, which the last
                ' box announces.
                Program.Form1.MenuItem11.PerformClick()
            End Sub)
        Assert.True(Program.EndedByItself)
        Assert.False(Directory.Exists(Program.Cache))
        Assert.StartsWith("アプリケーションを終了します。", boxes.Last())

        ' In agent mode the clean-up leaves the agent's own folder alone.
        Dim agent = Program.LayOutAgent()
        ' In agent mode MenuItem11 still deletes the normal cache, and recv.rss stays in the
        ' agent's folder.
        Program.Run({DialogResult.Yes}, Sub() Program.Form1.MenuItem11.PerformClick())
        Assert.False(Directory.Exists(Program.Cache))
        Assert.True(File.Exists(Path.Combine(agent, "recv.rss")))
    End Sub

    <Fact>
    Public Sub Help_HandsOnTheReadmeBesideWisExAndShowsTheVersion()
        Program.LayOut()
        Dim boxes = Program.Run({},
            Sub()
                ' GetFullPath resolves ReadmePass against the current folder, so it can be
                ' compared with the readme beside the program.
                Assert.Equal(Path.Combine(Program.Folder, "readme.txt"), Path.GetFullPath(Program.Form1.ReadmePass))
                Assert.True(File.Exists(Program.Form1.ReadmePass))
                ' Mono hands no document to the desktop: the program's part ends at the hand-off.
                Assert.Throws(Of System.ComponentModel.Win32Exception)(Sub() Program.Form1.MenuItem7.PerformClick())
                ' MenuItem8 shows the version box, whose text ends with the version string.
                Program.Form1.MenuItem8.PerformClick()
            End Sub)
        Assert.EndsWith(": 1.9.2.0 beta", boxes.Last())
    End Sub

    <Fact>
    Public Sub Exit_ClosesTheProgram()
        Program.LayOut()
        ' MenuItem1 closes Form1 from inside a step, so the program ends before the script starts
        ' closing windows.
        Program.Run({}, Sub() Program.Form1.MenuItem1.PerformClick())
        Assert.True(Program.EndedByItself)
    End Sub

End Class
